' Maps rows of the OPER_MINETRA_TASKLIST_LOG table to and from objects of one class, using SQL
' text built by concatenation and run through SqlHelper against the Welravia connection string. An
' instance can be filled from the row matching a tasklist id and event date, or written as a new
' row by Insert. The shared findBy works by example: it compares a probe instance with a freshly
' built default instance and turns each property that differs into a filter. Every data method
' catches exceptions, writes them to the console and returns a fallback result.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Welravia.DataLayer
Public Class CLS_TASKLIST_LOG

    Public Property TaskList_id As Integer
    Public Property TaskList_Name As String = String.Empty

    Public Property Item_Id As Integer
    Public Property Item_Desc As String = String.Empty
    Public Property Item_Order As Integer

    Public Property Event_Type As Integer
    ''' <summary>
    ''' Defaults to the current date; findBy compares against this default, so a probe dated today
    ''' adds no date condition.
    ''' </summary>
    Public Property Event_Date As Date = Today
    Public Property Event_Desc As String = String.Empty
    Public Property Event_Result As Integer
    ''' <summary>
    ''' Read from gUsuario.Iniciales each time an instance is built, including the blank baseline in
    ''' findBy, so a probe carrying the current initials adds no user condition.
    ''' </summary>
    Public Property Event_User As String = gUsuario.Iniciales


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills the new instance from the database; if no row matches, properties keep their declared
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal TaskList_Id As Integer, ByVal Event_Date As Date)
        Load(TaskList_Id, Event_Date)
    End Sub

#Region "Funciones Publicas"
    Public Function Insert() As Integer
        Try
            ' Numeric fields are concatenated as they are, text fields go through sqlEscape, and
            ' Event_Date is concatenated using its default string conversion.
            Dim sql As String = "INSERT INTO OPER_MINETRA_TASKLIST_LOG" _
                                & "(TaskList_Id,TaskList_Name,Item_Id,Item_Desc,Item_Order,Event_Type,Event_Date,Event_Desc,Event_Result,Event_User) " _
                                & "VALUES (" & TaskList_id & "," & PROCNASA.Funciones.sqlEscape(TaskList_Name) & "," & Item_Id & "," & PROCNASA.Funciones.sqlEscape(Item_Desc) _
                                & "," & Item_Order & "," & Event_Type & "," & Event_Date & "," & PROCNASA.Funciones.sqlEscape(Event_Desc) _
                                & "," & Event_Result & "," & PROCNASA.Funciones.sqlEscape(Event_User) & ") "
            ' The result is whatever ExecuteScalar returns for this statement, converted
            ' implicitly to Integer.
            Return SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.WelraviaConnectionString)
        Catch ex As Exception
            Console.WriteLine("Error en " & ex.TargetSite.Name & ": " & ex.Message)
            ' -1 marks that building or running the statement threw; the exception itself is only
            ' written to the console.
            Return -1
        End Try
    End Function

#End Region

#Region "Shared"

    ''' <summary>
    ''' Reads only the first matching row; any further rows with the same id and date are ignored.
    ''' </summary>
    Private Sub Load(ByVal taskListId As Integer, ByVal eventDate As Date)
        Try
            Dim sql As String = "Select * From OPER_MINETRA_TASKLIST_LOG " _
                                & "Where TaskList_Id=" & taskListId & " and Event_Date='" & eventDate & "' "
            Dim tb As DataTable = SqlHelper.ExecuteDataTable(sql, [GLOBAL].CONFIG.WelraviaConnectionString)
            ' A null table or zero rows leaves every property at its current value and raises no
            ' error.
            Dim HasRow As Boolean = (Not tb Is Nothing AndAlso tb.Rows.Count > 0)
            If HasRow Then
                Dim HasTaskListId As Boolean = Not IsDBNull(tb.Rows(0)("TaskList_Id"))
                If HasTaskListId Then
                    TaskList_id = tb.Rows(0)("TaskList_Id")
                End If
                ' Text columns go through ToString, so a DBNull becomes an empty string, while
                ' numeric and date columns are checked with IsDBNull and left unchanged when null.
                TaskList_Name = tb.Rows(0)("TaskList_Name").ToString.Trim()

                Dim HasItemId As Boolean = Not IsDBNull(tb.Rows(0)("Item_Id"))
                If HasItemId Then
                    Item_Id = tb.Rows(0)("Item_Id")
                End If
                Item_Desc = tb.Rows(0)("Item_Desc").ToString.Trim()
                Dim HasItemOrder As Boolean = Not IsDBNull(tb.Rows(0)("Item_Order"))
                If HasItemOrder Then
                    Item_Order = tb.Rows(0)("Item_Order")
                End If

                Dim HasEventType As Boolean = Not IsDBNull(tb.Rows(0)("Event_Type"))
                If HasEventType Then
                    Event_Type = tb.Rows(0)("Event_Type")
                End If

                Dim HasEventDate As Boolean = Not IsDBNull(tb.Rows(0)("Event_Date"))
                If HasEventDate Then
                    ' A null Event_Date leaves the value set at construction, which is today's
                    ' date.
                    Event_Date = tb.Rows(0)("Event_Date")
                End If
                Event_Desc = tb.Rows(0)("Event_Desc").ToString.Trim()

                Dim HasEventResult As Boolean = Not IsDBNull(tb.Rows(0)("Event_Result"))
                If HasEventResult Then
                    Event_Result = tb.Rows(0)("Event_Result")
                End If

                Event_User = tb.Rows(0)("Event_User").ToString.Trim()

            End If
        Catch ex As Exception
            ' Errors, including failed conversions, are only logged, so the instance may be left
            ' partly filled.
            Console.WriteLine("Error en " & ex.TargetSite.Name & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns matching rows newest first, or Nothing when the probe is Nothing, no row matches, or
    ''' an exception occurs, because those paths reach the end of the function without a Return.
    ''' </summary>
    Public Shared Function findBy(ByVal TaskListLog As CLS_TASKLIST_LOG) As CLS_TASKLIST_LOG()
        Dim str As String = String.Empty
        Dim cls_c As CLS_TASKLIST_LOG
        Dim dr As DataRow
        Dim cls As CLS_TASKLIST_LOG
        Dim arr_cls() As CLS_TASKLIST_LOG = Nothing
        Try
            If (Not TaskListLog Is Nothing) Then
                ' Baseline instance: a property becomes a filter only when it differs from what a
                ' new instance holds, so 0 for integers, empty text, today for Event_Date and the
                ' current initials for Event_User all mean any value.
                cls_c = New CLS_TASKLIST_LOG
                If (TaskListLog.Event_Date <> cls_c.Event_Date) Then
                    ' The first condition is added bare and later ones get an " and " prefix; for
                    ' example, a probe with only Event_Type=2 and TaskList_id=5 set yields
                    ' "Event_Type=2 and TaskList_id=5", because the checks run in this fixed
                    ' order.
                    If str.Trim = String.Empty Then
                        str &= "Event_Date='" & TaskListLog.Event_Date & "' "
                    Else
                        str &= " and Event_Date='" & TaskListLog.Event_Date & "' "
                    End If
                End If
                ' Inclusion is decided on trimmed, upper-cased text, but the filter value is
                ' embedded untrimmed with its single quotes doubled.
                If TaskListLog.Event_Desc.Trim.ToUpper <> cls_c.Event_Desc.Trim.ToUpper Then
                    If str.Trim = String.Empty Then
                        str &= "Event_Desc='" & TaskListLog.Event_Desc.Replace("'", "''") & "' "
                    Else
                        str &= " and Event_Desc='" & TaskListLog.Event_Desc.Replace("'", "''") & "' "
                    End If
                End If
                If TaskListLog.Event_Result <> cls_c.Event_Result Then
                    If str.Trim = String.Empty Then
                        str &= "Event_Result=" & TaskListLog.Event_Result
                    Else
                        str &= " and Event_Result=" & TaskListLog.Event_Result
                    End If
                End If
                If TaskListLog.Event_Type <> cls_c.Event_Type Then
                    If str.Trim = String.Empty Then
                        str &= "Event_Type=" & TaskListLog.Event_Type
                    Else
                        str &= " and Event_Type=" & TaskListLog.Event_Type
                    End If
                End If
                If TaskListLog.Event_User.Trim.ToUpper <> cls_c.Event_User.Trim.ToUpper Then
                    If str.Trim = String.Empty Then
                        str &= "Event_User='" & TaskListLog.Event_User.Replace("'", "''") & "' "
                    Else
                        str &= " and Event_User='" & TaskListLog.Event_User.Replace("'", "''") & "' "
                    End If
                End If
                If TaskListLog.Item_Desc.Trim.ToUpper <> cls_c.Item_Desc.Trim.ToUpper Then
                    If str.Trim = String.Empty Then
                        str &= "Item_Desc='" & TaskListLog.Item_Desc.Replace("'", "''") & "' "
                    Else
                        str &= " and Item_Desc='" & TaskListLog.Item_Desc.Replace("'", "''") & "' "
                    End If
                End If
                If TaskListLog.Item_Id <> cls_c.Item_Id Then
                    If str.Trim = String.Empty Then
                        str &= "Item_Id=" & TaskListLog.Item_Id
                    Else
                        str &= " and Item_Id=" & TaskListLog.Item_Id
                    End If
                End If
                If TaskListLog.Item_Order <> cls_c.Item_Order Then
                    If str.Trim = String.Empty Then
                        str &= "Item_Order=" & TaskListLog.Item_Order
                    Else
                        str &= " and Item_Order=" & TaskListLog.Item_Order
                    End If
                End If
                If TaskListLog.TaskList_id <> cls_c.TaskList_id Then
                    If str.Trim = String.Empty Then
                        str &= "TaskList_Id=" & TaskListLog.TaskList_id
                    Else
                        str &= " and TaskList_id=" & TaskListLog.TaskList_id
                    End If
                End If
                If TaskListLog.TaskList_Name.Trim.ToUpper <> cls_c.TaskList_Name.Trim.ToUpper Then
                    If str.Trim = String.Empty Then
                        str &= "TaskList_Name='" & TaskListLog.TaskList_Name.Replace("'", "''") & "' "
                    Else
                        str &= " and TaskList_Name='" & TaskListLog.TaskList_Name.Replace("'", "''") & "' "
                    End If
                End If

                ' With no conditions the query has no where clause and returns the whole table.
                If str.Trim <> String.Empty Then
                    str = " where " & str
                End If
                Dim sql As String = "SELECT * FROM OPER_MINETRA_TASKLIST_LOG " & str & " order by Event_Date desc"

                Dim tb As DataTable = SqlHelper.ExecuteDataTable(sql, [GLOBAL].CONFIG.WelraviaConnectionString)
                Dim HasRows As Boolean = (Not tb Is Nothing AndAlso tb.Rows.Count > 0)
                If HasRows Then
                    ' Starts from a zero-length array; each row grows it by one with ReDim
                    ' Preserve and fills the new last slot, so after the first row Length is 1 and
                    ' the object sits at index 0.
                    ReDim arr_cls(-1)
                    For Each dr In tb.Rows
                        ReDim Preserve arr_cls(arr_cls.Length)
                        arr_cls(arr_cls.Length - 1) = New CLS_TASKLIST_LOG
                        cls = arr_cls(arr_cls.Length - 1)

                        ' Same null handling as Load: numeric and date columns keep the instance
                        ' defaults when null, and text columns become empty strings.
                        If Not IsDBNull(dr("TaskList_Id")) Then
                            cls.TaskList_id = dr("TaskList_Id")
                        End If
                        cls.TaskList_Name = dr("TaskList_Name").ToString.Trim()

                        If Not IsDBNull(dr("Item_Id")) Then
                            cls.Item_Id = dr("Item_Id")
                        End If
                        cls.Item_Desc = dr("Item_Desc").ToString.Trim()
                        If Not IsDBNull(dr("Item_Order")) Then
                            cls.Item_Order = dr("Item_Order")
                        End If

                        If Not IsDBNull(dr("Event_Type")) Then
                            cls.Event_Type = dr("Event_Type")
                        End If

                        If Not IsDBNull(dr("Event_Date")) Then
                            cls.Event_Date = dr("Event_Date")
                        End If
                        cls.Event_Desc = dr("Event_Desc").ToString.Trim()

                        If Not IsDBNull(dr("Event_Result")) Then
                            cls.Event_Result = dr("Event_Result")
                        End If

                        cls.Event_User = dr("Event_User").ToString.Trim()
                        ' Only clears the local reference; the object stays in the array.
                        cls = Nothing
                    Next
                    Return arr_cls
                End If
            Else
                ' Reached only when the probe is Nothing, not when the query finds no rows.
                Console.WriteLine("No se encontraron resultados")
            End If

        Catch ex As Exception
            ' After logging, the function returns Nothing and discards any rows already mapped.
            Console.WriteLine("Error en " & ex.TargetSite.Name & ": " & ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
