' Reads and writes message records for a user through SqlHelper. Each statement text is built with
' String.Format from p.a format strings, and it runs against the ConnectionString set in the
' constructor. Query methods either return raw DataTables, sometimes with extra computed columns,
' or turn each row into a CLS_MessageInfo through GetMessageObjectFromDataRow, which relies on the
' private text-to-enum converters near the end. Insert and Update first build their statement with
' GetInsertScript or GetUpdateString and then append a fixed suffix before running it. Most
' methods log a failure to the console and throw a new Exception that carries only the formatted
' message, so nested calls wrap the text twice.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.EVRERA

Namespace ABCP.DataLayer
''' <summary>
''' Holds no state besides ConnectionString, and every method reads that property when it is called,
''' so changing it redirects all later calls.
''' </summary>
Public Class CLS_Message

    Public Property ConnectionString() As String
    ''' <summary>
    ''' ConnectionString is copied only when GLOBAL.CONFIG exists and its PassConnectionString is
    ''' non-empty; otherwise it stays Nothing until a caller assigns it, and that must happen before
    ''' any query method runs.
    ''' </summary>
    Public Sub New()
        If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing _
        AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString
        End If
    End Sub
    Public Function GetNewMessageCount(UserId As Integer) As Integer
        Try
            ' UserId goes into the format text as a plain number through composite formatting; the
            ' scalar from SqlHelper is returned as the Integer result.
            Dim Sql = String.Format(p.a(112634563), UserId)
            Return SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        Catch ex As Exception
            ' The same formatted text goes to the console and into the new exception; only
            ' ex.Message survives, not the original exception type or its stack trace.
            Console.WriteLine(String.Format(p.a(112634540), ex.Message))
            Throw New Exception(String.Format(p.a(112634540), ex.Message))
        End Try

    End Function

    Public Function GetNewFlagsCount(UserId As Integer) As Integer
        Try
            Dim Sql As String
            Dim Hour As String
            ' Hours, minutes and seconds of the current time are each formatted separately with
            ' the same format before being combined. For 9:05:07, the values 9, 5 and 7 each pass
            ' through p.a(112634464).
            Hour = String.Format(p.a(112634450), Format(DateTime.Now.TimeOfDay.Hours, p.a(112634464)), Format(DateTime.Now.TimeOfDay.Minutes, p.a(112634464)), Format(DateTime.Now.TimeOfDay.Seconds, p.a(112634464)))
            ' Today's date and the Hour text built above are both substituted next to UserId, so
            ' the count depends on the moment of the call.
            Sql = String.Format(p.a(112634487), UserId, Format(DateTime.Now, p.a(112634753)), Hour)
            Return SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        Catch ex As Exception
            Console.WriteLine(String.Format(p.a(112634540), ex.Message))
            Throw New Exception(String.Format(p.a(112634540), ex.Message))
        End Try

    End Function

    Public Function GetNewFlags(UserId As Integer) As List(Of EntityObjects.CLS_MessageInfo)
        Try
            ' The current date uses the format key p.a(112634635), the same one GetInsertScript
            ' and GetUpdateString use for InitialDate and FinalDate.
            Dim Sql = String.Format(p.a(112634768), UserId, Format(DateTime.Now, p.a(112634635)))
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            Dim ret As New List(Of EntityObjects.CLS_MessageInfo)
            ' A Nothing or empty table yields an empty list, never Nothing.
            If Not Dt Is Nothing AndAlso Dt.Rows.Count > 0 Then
                For Each row As DataRow In Dt.Rows
                    ret.Add(Me.GetMessageObjectFromDataRow(row))
                Next
            End If
            Return ret
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112634540), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

#Region "Get"
    ''' <summary>
    ''' Returns Nothing when no row matches; when several rows come back, only the first is mapped.
    ''' </summary>
    Public Function GetMessage(Id As Integer) As EntityObjects.CLS_MessageInfo
        Dim Ret As EntityObjects.CLS_MessageInfo = Nothing
        Try
            Dim Sql = String.Format(p.a(112634657), Id)
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)

            If Not Dt Is Nothing AndAlso Dt.Rows.Count > 0 Then
                'Existe
                Ret = Me.GetMessageObjectFromDataRow(Dt.Rows(0))
            End If
        Catch ex As Exception
            ' Mapping failures were already wrapped once with this same format inside
            ' GetMessageObjectFromDataRow, so such a message carries the prefix twice.
            Dim Msj = String.Format(p.a(112634067), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Converts one DataRow into a CLS_MessageInfo. Columns guarded by IsDBNull leave the property
    ''' at its default when empty. Unguarded columns go through ToString, which turns DBNull into an
    ''' empty string.
    ''' </summary>
    Private Function GetMessageObjectFromDataRow(row As DataRow) As EntityObjects.CLS_MessageInfo
        Try
            If Not row Is Nothing Then
                Dim Ret As New EntityObjects.CLS_MessageInfo
                With Ret
                    If Not IsDBNull(row.Item(p.a(112634097))) Then .CreationDate = row.Item(p.a(112634097))
                    ' CreationHour is never guarded: a DBNull value becomes an empty string after
                    ' ToString and Trim instead of failing.
                    .CreationHour = row.Item(p.a(112633985)).ToString.Trim
                    If Not IsDBNull(row.Item(p.a(112634001))) Then .DestinationId = row.Item(p.a(112634001))
                    If Not IsDBNull(row.Item(p.a(112634017))) Then .FinalDate = row.Item(p.a(112634017))
                    If Not IsDBNull(row.Item(p.a(112634033))) Then .InitialDate = row.Item(p.a(112634033))
                    If Not IsDBNull(row.Item(p.a(112633921))) Then .Id = row.Item(p.a(112633921))
                    ' The text is rebuilt from three columns, matching the three 80-character
                    ' pieces written by GetInsertScript and GetUpdateString. A 200-character
                    ' message is stored as 80, 80 and 40 characters and joined back here before
                    ' going through the p.a(112633928) format.
                    .Message = String.Format(p.a(112633928), row.Item(p.a(112633950)).ToString & row.Item(p.a(112634319)).ToString & row.Item(p.a(112634350)).ToString)
                    ' A DBNull type column becomes an empty string, which makes
                    ' GetActionTypeFromString throw, so the whole row fails to map.
                    .MessageType = Me.GetActionTypeFromString(row.Item(p.a(112633966)).ToString)
                    If Not IsDBNull(row.Item(p.a(112633982))) Then .NeedReadConfirmation = row.Item(p.a(112633982))
                    If Not IsDBNull(row.Item(p.a(112633869))) Then .SenderId = row.Item(p.a(112633869))
                    .SenderName = row.Item(p.a(112633885)).ToString
                    ' An empty status column does not throw here, unlike the type column above.
                    .Status = Me.GetMessageStatusFromString(row.Item(p.a(112633901)).ToString)
                    ' Subject and location are each read from a single column.
                    .Asunto = row.Item(p.a(112633917)).ToString
                    .Ubicacion = row.Item(p.a(112634335)).ToString
                    .ScheduleCode = row.Item(p.a(112634366)).ToString
                    If Not IsDBNull(row.Item(p.a(112634251))) Then .HTMLField = row.Item(p.a(112634251))
                    If Not IsDBNull(row.Item(p.a(112634267))) Then .ActivityId = row.Item(p.a(112634267))
                    If Not IsDBNull(row.Item(p.a(112634282))) Then .IdConfirmationMessage = row.Item(p.a(112634282))
                    If Not IsDBNull(row.Item(p.a(112634182))) Then .DestinoMails = row.Item(p.a(112634182))
                    If Not IsDBNull(row.Item(p.a(112634195))) Then .InitialHour = row.Item(p.a(112634195))
                End With
                Return Ret
            End If
            ' Reached only when row is Nothing; the Catch below catches this throw and wraps it
            ' like any other failure.
            Throw New Exception(p.a(112634212))
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112634067), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Builds a filter only from fields that differ from a freshly constructed CLS_MessageInfo,
    ''' then maps every returned row. A Nothing argument returns Nothing rather than an empty list.
    ''' </summary>
    Public Function FindBy(MessageInfo As EntityObjects.CLS_MessageInfo) As List(Of EntityObjects.CLS_MessageInfo)
        Dim Ret As List(Of EntityObjects.CLS_MessageInfo) = Nothing
        If Not MessageInfo Is Nothing Then
            Dim Clause As String = p.a(112634158)
            ' Tmp supplies the default value of each field. A field equal to that default adds no
            ' condition, so a search for exactly the default value cannot be expressed.
            Dim Tmp As New EntityObjects.CLS_MessageInfo
            With MessageInfo
                If .ActivityId <> Tmp.ActivityId Then
                    Clause += String.Format(p.a(112634175), p.a(112634267), .ActivityId)
                End If
                ' Text fields compare case-insensitively against the default and are passed
                ' through Funciones.sqlEscape with format p.a(112635594). Numeric fields use
                ' p.a(112634175) and are inserted unescaped.
                If String.Compare(.Asunto, Tmp.Asunto, True) <> 0 Then
                    Clause += String.Format(p.a(112635594), p.a(112633917), Funciones.sqlEscape(.Asunto))
                End If
                If .DestinationId <> Tmp.DestinationId Then
                    Clause += String.Format(p.a(112634175), p.a(112634001), .DestinationId)
                End If
                If .Id <> Tmp.Id Then
                    Clause += String.Format(p.a(112634175), p.a(112633921), .Id)
                End If
                If String.Compare(.Message, Tmp.Message, True) <> 0 Then
                    Clause += String.Format(p.a(112635594), p.a(112633950), Funciones.sqlEscape(.Message))
                End If
                If .MessageType <> Tmp.MessageType Then
                    Clause += String.Format(p.a(112634175), p.a(112633966), .MessageType)
                End If
                If .SenderId <> Tmp.SenderId Then
                    Clause += String.Format(p.a(112634175), p.a(112633869), .SenderId)
                End If
                If .Status <> Tmp.Status Then
                    Clause += String.Format(p.a(112634175), p.a(112633901), .Status)
                End If
                If String.Compare(.ScheduleCode, Tmp.ScheduleCode, True) <> 0 Then
                    Clause += String.Format(p.a(112635594), p.a(112634366), Funciones.sqlEscape(.ScheduleCode))
                End If
                If String.Compare(.HTMLField, Tmp.HTMLField, True) <> 0 Then
                    Clause += String.Format(p.a(112635594), p.a(112634251), Funciones.sqlEscape(.HTMLField))
                End If
            End With
            ' If no field differs, Clause holds only its starting text and the query runs with no
            ' added condition.
            Dim Sql = String.Format(p.a(112635619), p.a(112635521), Clause)
            ' This method has no Try block, so SqlHelper errors reach the caller unwrapped; only
            ' mapping errors arrive wrapped.
            Dim Dt = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            Ret = New List(Of EntityObjects.CLS_MessageInfo)
            If Not Dt Is Nothing AndAlso Dt.Rows.Count > 0 Then
                For Each row As DataRow In Dt.Rows
                    Ret.Add(Me.GetMessageObjectFromDataRow(row))
                Next
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Returns the user's messages as a table with three extra Integer columns computed per row,
    ''' without mapping them to CLS_MessageInfo.
    ''' </summary>
    Public Function GetAllMessageByUser(UserId As Integer) As DataTable
        Dim Ret As DataTable = Nothing
        Try
            Dim SQL = String.Format(p.a(112635536), UserId)
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            Dim ColumnIsRead As New DataColumn(p.a(112635400), GetType(Integer))
            Dim ColumnAttach As New DataColumn(p.a(112635418), GetType(Integer))
            Dim ColumnIsFlag As New DataColumn(p.a(112635439), GetType(Integer))
            ' Only the attachment column gets a default. The loop below assigns the other two on
            ' every row.
            ColumnAttach.DefaultValue = 0
            Dim Row As DataRow
            Dt.Columns.Add(ColumnIsRead)
            Dt.Columns.Add(ColumnAttach)
            Dt.Columns.Add(ColumnIsFlag)
            For Each Row In Dt.Rows
                ' Compares against p.a(112635452), the same text GetStringFromMessageStatus writes
                ' for eStatus.Read, so read rows get 1 and all others 0.
                If Row(p.a(112633901)) = p.a(112635452) Then
                    Row(p.a(112635400)) = 1
                Else
                    Row(p.a(112635400)) = 0
                End If
                ' Tests the column that GetMessageObjectFromDataRow reads into
                ' NeedReadConfirmation; a match against p.a(112635844) sets the flag column to 1.
                If Row(p.a(112633982)) = p.a(112635844) Then
                    Row(p.a(112635439)) = 1
                Else
                    Row(p.a(112635439)) = 0
                End If
            Next
            Ret = Dt
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112635848), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function


    Public Function GetAllSendedMessageByUser(ByVal SenderId As Integer) As DataTable
        Dim Ret As DataTable = Nothing
        Try
            Dim SQL = String.Format(p.a(112635901), SenderId)
            Dim Dt As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            ' The extra column is added only when rows exist, so an empty result table lacks it.
            If Not Dt Is Nothing AndAlso Dt.Rows.Count() <> 0 Then
                ' A DataColumn created without a type holds strings. Its name is the one
                ' GetAllMessageByUser gives its read-state column, whatever the variable is
                ' called.
                Dim ColumnAttach As New DataColumn(p.a(112635400))
                ColumnAttach.DefaultValue = 0
                Dt.Columns.Add(ColumnAttach)
            End If
            Ret = Dt
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112635848), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' The table from SqlHelper is returned unchanged, with no added columns.
    ''' </summary>
    Public Function GetAllFlagsByUser(UserId As Integer) As DataTable
        Dim Ret As DataTable = Nothing
        Try
            Dim Sql = String.Format(p.a(112635766), UserId)
            Ret = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112635097), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Maps the GetAllFlagsByUser table row by row. It returns an empty list when there are no
    ''' rows, and any row that fails to map aborts the whole call.
    ''' </summary>
    Public Function GetFlagsByUser(UserId As Integer) As List(Of EntityObjects.CLS_MessageInfo)
        Dim list As List(Of EntityObjects.CLS_MessageInfo) = Nothing
        Dim Dt As DataTable = GetAllFlagsByUser(UserId)
        Dim ret As New List(Of EntityObjects.CLS_MessageInfo)
        If Not Dt Is Nothing AndAlso Dt.Rows.Count > 0 Then
            For Each row As DataRow In Dt.Rows
                ret.Add(Me.GetMessageObjectFromDataRow(row))
            Next
        End If
        list = ret
        Return list
    End Function

#End Region
#Region "Insert"

    ''' <summary>
    ''' Returns String.Empty for a Nothing argument; otherwise builds one statement line whose
    ''' argument positions must match the placeholders in p.a(112635315).
    ''' </summary>
    Public Function GetInsertScript(MessageInfo As EntityObjects.CLS_MessageInfo) As String
        Dim Ret As String = String.Empty
        Try

            If Not MessageInfo Is Nothing Then
                With MessageInfo
                    Dim sql As New Text.StringBuilder(p.a(112635008))
                    sql.AppendLine()
                    ' Message is cut by Mid into pieces starting at 1, 81 and 161, each up to 80
                    ' characters, and text past 240 characters is dropped. A date counts as set
                    ' only when strictly later than 1950-01-01 00:00; an unset DateTime, or
                    ' exactly that midnight, gets the fallback text p.a(112632569). The time text
                    ' comes from the current culture's short time pattern.
                    sql.AppendLine(String.Format(p.a(112635315), Me.GetStringFromMessageType(MessageInfo.MessageType), MessageInfo.DestinationId, Funciones.sqlEscape(MessageInfo.SenderName), DateAndTime.Now.ToShortTimeString, MessageInfo.SenderId, IIf(MessageInfo.NeedReadConfirmation, 1, 0), Funciones.sqlEscape(Mid(MessageInfo.Message, 1, 80)), Funciones.sqlEscape(Mid(MessageInfo.Message, 81, 80)), Funciones.sqlEscape(Mid(MessageInfo.Message, 161, 80)), IIf(MessageInfo.InitialDate > New DateTime(1950, 1, 1), String.Format(p.a(112632565), Format(MessageInfo.InitialDate, p.a(112634635))), p.a(112632569)), IIf(MessageInfo.FinalDate > New DateTime(1950, 1, 1), String.Format(p.a(112632565), Format(MessageInfo.FinalDate, p.a(112634635))), p.a(112632569)), Funciones.sqlEscape(MessageInfo.Asunto), Funciones.sqlEscape(MessageInfo.Ubicacion), Funciones.sqlEscape(MessageInfo.ScheduleCode),
                                               MessageInfo.ActivityId, Funciones.sqlEscape(MessageInfo.HTMLField), MessageInfo.IdConfirmationMessage, Funciones.sqlEscape(MessageInfo.DestinoMails), MessageInfo.IdHelp1, MessageInfo.IdHelp2, MessageInfo.IdHelp3, Funciones.sqlEscape(MessageInfo.Ayuda1), Funciones.sqlEscape(MessageInfo.Ayuda2), Funciones.sqlEscape(MessageInfo.Ayuda3), Funciones.sqlEscape(MessageInfo.CreationHour)))
                    Ret = sql.ToString
                End With
            End If
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632462), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

    Public Function Insert(MessageInfo As EntityObjects.CLS_MessageInfo) As Integer
        Dim Ret As Integer
        Try
            ' The suffix is appended to the script and the scalar from SqlHelper becomes the
            ' return value; a Nothing argument sends the suffix alone.
            Dim Sql As String = Me.GetInsertScript(MessageInfo) & p.a(112632503)
            Ret = SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)

        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632392), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function
#End Region

#Region "Update"

    ''' <summary>
    ''' Returns Nothing for a Nothing argument. Otherwise each line assigns one column, and a final
    ''' line carries only Id.
    ''' </summary>
    Public Function GetUpdateString(MessageInfo As EntityObjects.CLS_MessageInfo) As String
        Dim Ret As String = Nothing
        Try

            If Not MessageInfo Is Nothing Then
                With MessageInfo
                    Dim sql As New Text.StringBuilder(p.a(112632426))
                    sql.AppendLine()
                    ' eStatus values other than Read and New give an empty status text.
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112633901), Me.GetStringFromMessageStatus(.Status)))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112633950), Funciones.sqlEscape(Mid(.Message, 1, 80))))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112634319), Funciones.sqlEscape(Mid(.Message, 81, 80))))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112634350), Funciones.sqlEscape(Mid(.Message, 161, 80))))
                    ' Date values use format p.a(112632345) and skip sqlEscape, because each is
                    ' already the formatted date or the fallback text under the same 1950 rule as
                    ' insert.
                    sql.AppendLine(String.Format(p.a(112632345), p.a(112634033), IIf(MessageInfo.InitialDate > New DateTime(1950, 1, 1), String.Format(p.a(112632565), Format(MessageInfo.InitialDate, p.a(112634635))), p.a(112632569))))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112633917), Funciones.sqlEscape(.Asunto)))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112634335), Funciones.sqlEscape(.Ubicacion)))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112634366), Funciones.sqlEscape(.ScheduleCode)))
                    ' ActivityId, NeedReadConfirmation and IdConfirmationMessage are non-text
                    ' values, yet they still pass through Funciones.sqlEscape.
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112634267), Funciones.sqlEscape(.ActivityId)))
                    sql.AppendLine(String.Format(p.a(112632345), p.a(112634017), IIf(MessageInfo.FinalDate > New DateTime(1950, 1, 1), String.Format(p.a(112632565), Format(MessageInfo.FinalDate, p.a(112634635))), p.a(112632569))))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112634251), Funciones.sqlEscape(.HTMLField)))
                    sql.AppendLine(String.Format(p.a(112632333), p.a(112633982), Funciones.sqlEscape(.NeedReadConfirmation)))
                    ' The last assigned column uses format p.a(112632375) instead of
                    ' p.a(112632333).
                    sql.AppendLine(String.Format(p.a(112632375), p.a(112634282), Funciones.sqlEscape(.IdConfirmationMessage)))


                    ' SenderId, DestinationId, DestinoMails, InitialHour and CreationHour are not
                    ' read by this method.
                    sql.AppendLine(String.Format(p.a(112632772), .Id))
                    Ret = sql.ToString
                End With
            End If
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632798), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

    Public Function Update(MessageInfo As EntityObjects.CLS_MessageInfo) As Integer
        Dim Ret As Integer
        Try
            ' If GetUpdateString returned Nothing, the + operator yields just the suffix.
            Dim Sql As String = Me.GetUpdateString(MessageInfo) + p.a(112632711)
            Ret = SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632734), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function
#End Region
#Region "Delete"

    Public Function Delete(MessageId As Integer) As Integer
        Dim Ret As Integer
        Try
            ' MessageId is inserted as a plain number, and the scalar SqlHelper returns is passed
            ' back to the caller.
            Dim Sql As String = String.Format(p.a(112632752), MessageId)
            Ret = SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632693), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

#End Region
#Region "Sub And Functions"
    ''' <summary>
    ''' Only Read and New map to text; any other value returns String.Empty. The Read text also
    ''' drives the read-state column in GetAllMessageByUser.
    ''' </summary>
    Private Function GetStringFromMessageStatus(Status As EntityObjects.CLS_MessageInfo.eStatus) As String
        Dim Ret As String
        Try
            Ret = String.Empty
            Select Case Status
                Case EntityObjects.CLS_MessageInfo.eStatus.Read
                    Ret = p.a(112635452)
                Case EntityObjects.CLS_MessageInfo.eStatus.[New]
                    Ret = p.a(112632599)
            End Select
            Return Ret
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632607), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Despite the parameter name, this maps the message type. It uses the same two texts
    ''' GetActionTypeFromString accepts, so Message and Flag convert both ways.
    ''' </summary>
    Private Function GetStringFromMessageType(Status As EntityObjects.CLS_MessageInfo.eMessageType) As String
        Dim Ret As String
        Try
            Ret = String.Empty
            Select Case Status
                Case EntityObjects.CLS_MessageInfo.eMessageType.Message
                    Ret = p.a(112632002)
                Case EntityObjects.CLS_MessageInfo.eMessageType.Flag
                    Ret = p.a(112632634)
            End Select
            Return Ret
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632607), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Null or empty text throws, and the Catch below catches that and wraps it with
    ''' p.a(112632059).
    ''' </summary>
    Private Function GetActionTypeFromString(Status As String) As EntityObjects.CLS_MessageInfo.eMessageType
        Try
            If Not String.IsNullOrEmpty(Status) Then
                Select Case Status
                    Case p.a(112632002)
                        Return EntityObjects.CLS_MessageInfo.eMessageType.Message
                    Case p.a(112632634)
                        Return EntityObjects.CLS_MessageInfo.eMessageType.Flag
                End Select
            Else
                Throw New Exception(p.a(112632010))
            End If
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632059), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetActionTypeFromString, null or empty text does not throw here.
    ''' </summary>
    Private Function GetMessageStatusFromString(Status As String) As EntityObjects.CLS_MessageInfo.eStatus
        Try
            If Not String.IsNullOrEmpty(Status) Then
                Select Case Status
                    Case p.a(112632599)
                        Return EntityObjects.CLS_MessageInfo.eStatus.[New]
                    Case p.a(112635452)
                        Return EntityObjects.CLS_MessageInfo.eStatus.Read
                End Select
            End If
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112631980), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function


    ''' <summary>
    ''' Uses the same status column key that GetMessageObjectFromDataRow reads Status from, and
    ''' reuses Update's error format p.a(112632734).
    ''' </summary>
    Public Function SetNotReaded(Id As Integer) As Integer
        Dim Ret As Integer
        Try
            Dim Sql As String = String.Format(p.a(112631890), p.a(112633901), Id)
            Ret = SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632734), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' String.Format runs with no arguments, so no filter value is supplied, and the result of
    ''' ExecuteScalar is discarded.
    ''' </summary>
    Public Sub DeleteAllMessage()
        Dim sql As String
        Try
            sql = String.Format(p.a(112631820))
            SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
        Catch ex As Exception
            Dim Msj = String.Format(p.a(112632734), ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other methods, this one writes nothing to the console; it rethrows with the bare
    ''' message only.
    ''' </summary>
    Public Function DeleteSendedMail(ByVal Id As Integer) As Integer
        Dim sql As String
        Dim ret As Integer
        Try
            sql = String.Format(p.a(112631851), Id)
            ret = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return ret
    End Function

#End Region

End Class
End Namespace
