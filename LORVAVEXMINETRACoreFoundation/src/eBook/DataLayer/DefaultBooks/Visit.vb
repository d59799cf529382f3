' Reads and writes visit records in the "eVisit" book, resolving the header table and id column
' from the book name at runtime. FindBy builds a WHERE clause from the properties of a filter
' Visit that differ from a new Visit, joins the header rows to SEC_LOGINS, and turns each returned
' row into a Visit through GetData(Row). Insert writes the IP and user columns through
' Functions.InsertinBook.
Option Explicit On
Option Strict On

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBOOK.DataLayer.DefaultBooks
    Public Class Visit
        Public Const BookName As String = "eVisit"
        ''' <summary>
        ''' These column names are shared and not constant, so reassigning either one changes the
        ''' queries, row mapping and inserts of every Visit.
        ''' </summary>
        Public Shared UserField As String = "HDR_USER_07"
        Public Shared IPField As String = "HDR_IP_07"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills the properties from an existing row; GetData throws if Row is Nothing or if the
        ''' user column cannot be converted to an integer.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            GetData(Row)
        End Sub

        Public Overloads Shared Function FindBy(ByVal Visit As Visit) As List(Of Visit)
            Try
                If Visit Is Nothing Then Throw New Exception("Debe proporcionar un filtro")
                Dim TableName As String = Functions.GetHeaderTableName(BookName)
                Dim strsql As String = Nothing
                If TableName Is Nothing OrElse TableName.Trim() = String.Empty Then Throw New Exception("Debe proporcionar un nombre de entidad")
                Dim Where As New StringBuilder
                ' A new Visit is the baseline: Id 0, UserId07 0 and an empty IpAddress07. Only
                ' properties that differ from it become filters. For example, a filter with only
                ' UserId07 = 5 produces "H.HDR_USER_07='5'" followed by the join condition.
                Dim DefaultVisit As New Visit
                With Visit
                    If .Id <> DefaultVisit.Id Then
                        If Where.ToString.Trim <> String.Empty Then Where.Append(" AND ")
                        Where.AppendFormat("H.{0}= {1}", ModEnums.GetFieldFromBookString(BookName, ModEnums.UFC_BOOK.HDR_ID), .Id)
                    End If
                    ' The IP is compared trimmed and upper-cased, so a whitespace-only IP adds no
                    ' filter, but the untrimmed value is the one written into the clause.
                    If .IpAddress07.Trim.ToUpper <> DefaultVisit.IpAddress07.Trim.ToUpper Then
                        If Where.ToString.Trim <> String.Empty Then Where.Append(" AND ")
                        ' Single quotes are doubled so the value stays inside the SQL string
                        ' literal.
                        Where.AppendFormat("H.{0}='{1}'", IPField, .IpAddress07.Replace("'", "''"))
                    End If
                    If .UserId07 <> DefaultVisit.UserId07 Then
                        If Where.ToString.Trim <> String.Empty Then Where.Append(" AND ")
                        Where.AppendFormat("H.{0}='{1}'", UserField, .UserId07)
                    End If
                End With
                ' The join condition is always appended, so the WHERE clause is never empty. It
                ' keeps only header rows whose DER_USER, FEC_USER and TIM_USER match a login's ID,
                ' DATE_IN and HOUR_IN.
                If Where.ToString.Trim <> String.Empty Then Where.Append(" AND ")
                Where.Append("H.DER_USER=S.ID AND H.FEC_USER=S.DATE_IN AND  H.TIM_USER=S.HOUR_IN")
                strsql = String.Format("SELECT H.* FROM {0} H, SEC_LOGINS S WHERE {1}", TableName, Where)
                Dim dtHeader As DataTable = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strsql, CONFIG.SystemConnectionString)
                If dtHeader IsNot Nothing AndAlso dtHeader.Rows.Count > 0 Then
                    Dim results As New List(Of Visit)
                    For Each headerRow As DataRow In dtHeader.Rows
                        ' Rows with a null id are skipped, so the list can be empty even when rows
                        ' were returned.
                        If Not IsDBNull(headerRow.Item(ModEnums.GetFieldFromBookString(BookName, ModEnums.UFC_BOOK.HDR_ID))) Then
                            results.Add(New Visit(headerRow))
                        End If
                    Next
                    FindBy = results
                Else
                    ' An empty result gives Nothing rather than an empty list, so callers must
                    ' check for Nothing.
                    FindBy = Nothing
                End If
            Catch ex As Exception
                Console.WriteLine("[ERROR]: Al consultar los registros del Header" & ex.Message)
                Throw ex
            End Try
        End Function

        Public Property Id As Integer
        Public Property UserId07 As Integer
        Public Property IpAddress07 As String = String.Empty

        ''' <summary>
        ''' Loads the first header row with the given id. If no row matches, or the table name is
        ''' blank, the properties keep their current values.
        ''' </summary>
        Protected Overridable Sub GetData(ByVal Id As Integer)
            Try
                Dim strHeader As String = Functions.GetHeaderTableName(BookName)
                If strHeader IsNot Nothing AndAlso strHeader.Trim() <> String.Empty Then
                    Dim strSQLHeader As String = String.Format("SELECT * FROM {0} WHERE {1}={2}", strHeader, ModEnums.GetFieldFromBookString(BookName, ModEnums.UFC_BOOK.HDR_ID), Id)
                    Dim dtHeader As DataTable = SQLDisconectedSchema.ExecuteDatatable(strSQLHeader, CONFIG.SystemConnectionString)
                    If dtHeader IsNot Nothing AndAlso dtHeader.Rows.Count > 0 Then
                        GetData(dtHeader.Rows(0))
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine("[ERROR]: Al consultar el registro del Header" & ex.Message)
                Throw ex
            End Try
        End Sub
        Protected Overridable Sub GetData(ByVal Row As DataRow)
            Try
                If Row IsNot Nothing Then
                    If Not IsDBNull(Row.Item(ModEnums.GetFieldFromBookString(BookName, ModEnums.UFC_BOOK.HDR_ID))) Then
                        Id = CInt(Row.Item(ModEnums.GetFieldFromBookString(BookName, ModEnums.UFC_BOOK.HDR_ID)))
                    End If
                    With Row
                        IpAddress07 = .Item(IPField).ToString.Trim
                        ' A null or non-numeric user column makes CInt throw, and the Catch below
                        ' turns that into a new exception.
                        UserId07 = CInt(.Item(UserField).ToString.Trim)
                    End With
                Else
                    Throw New Exception("Debe proporcionar una fila con datos.")
                End If
            Catch ex As Exception
                Dim _message As String = "Al cargar la información:" & ex.Message
                Console.WriteLine(_message)
                ' The new exception carries only the prefixed message, not the original exception.
                Throw New Exception(_message)
            End Try
        End Sub

        ''' <summary>
        ''' Only the IP (as text) and the user id (as a number) are passed; Id is not sent, and the
        ''' method returns whatever Functions.InsertinBook returns.
        ''' </summary>
        Public Overridable Function Insert() As Integer
            Try
                Dim _parameters As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                _parameters.Add(New CLS_FieldValues(IPField, IpAddress07, ModEnums.FieldType.Texto))
                _parameters.Add(New CLS_FieldValues(UserField, CStr(UserId07), ModEnums.FieldType.Numero))
                Insert = Functions.InsertinBook(BookName, _parameters, Nothing)
            Catch ex As Exception
                Console.WriteLine(String.Format("Al insertar el registro: {0}, en el metodo {1}", ex.Message, ex.TargetSite.Name))
                Throw ex
            End Try

        End Function
    End Class
End Namespace
