Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.V4005
Imports LORVAVEX.EVRERA.GLOBAL
Imports System
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_BitacoraInfo


Namespace Welravia.DataLayer
    ''' <summary>
    ''' Writes log rows to the Bitacora table and reads them back through SqlHelper. Every method
    ''' runs against ConnectionString, and the read methods build their SQL text inline, with each
    ''' date turned into a literal by Format.
    ''' </summary>
    Public Class CLS_Bitacora

        Public Property ConnectionString As String

        ''' <summary>
        ''' ConnectionString is filled only when CONFIG exists and carries a non-empty
        ''' WelraviaConnectionString. Otherwise it stays Nothing, and the caller must set it before
        ''' any query.
        ''' </summary>
        Public Sub New()

            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.WelraviaConnectionString) Then
                _ConnectionString = CONFIG.WelraviaConnectionString
            End If

        End Sub

        ''' <summary>
        ''' Inserts one log row and returns the identity of the new row. It returns 0 when the
        ''' connection check fails or any step throws, because result keeps its default and the
        ''' Catch swallows the exception.
        ''' </summary>
        Public Function PushBitacora(ByVal UserId As Integer, _
                                     ByVal LogType As eType, _
                                     ByVal LogMessage As String, _
                                     ByVal StationName As String) As Integer

            Dim IsDbConnected As Boolean
            Dim SqlSentence As Text.StringBuilder
            Dim result As Integer
            Try

                ' The database is checked first, so an unreachable database skips the insert
                ' instead of raising an error.
                IsDbConnected = SqlHelper.VerifyDatabaseConnection(ConnectionString)
                If IsDbConnected Then

                    ' The leading "--INSERT BITACORA" line is a SQL comment, so it only labels the
                    ' batch.
                    SqlSentence = New Text.StringBuilder("--INSERT BITACORA")
                    SqlSentence.AppendLine()
                    ' The insert template receives five values in this order: the user id, the
                    ' current time as a short time string, the log type as an integer, and the
                    ' escaped message and station. The template's placeholders must follow that
                    ' order.
                    SqlSentence.AppendLine(String.Format(SqlBitcZone.Sql.Bitacora._insert, _
                                                         UserId, _
                                                         Now.ToShortTimeString, _
                                                         CInt(LogType), _
                                                         PROCNASA.Funciones.sqlEscape(LogMessage), _
                                                         PROCNASA.Funciones.sqlEscape(StationName)))
                    ' SCOPE_IDENTITY in the same batch yields the identity generated by the insert
                    ' above, so it must stay after that statement.
                    SqlSentence.AppendLine("SELECT SCOPE_IDENTITY()")
                    ' If the scalar comes back as DBNull, CInt throws. The Catch then swallows the
                    ' error and the method returns 0.
                    result = CInt(SqlHelper.ExecuteScalar(SqlSentence.ToString, ConnectionString))
                End If

            Catch ex As Exception
                'Se captura esta excepción por si está en algún módulo del sistema donde no hay tal tabla
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns the rows whose CreationDate lies between the two dates, with both ends included
        ''' by BETWEEN, newest first. The user's initials are added from V_USER_LOGGED. The LEFT
        ''' OUTER JOIN keeps rows without a matching user, and their INICIALES is null.
        ''' </summary>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable

            Dim sentencia As String
            Dim dt As DataTable

            sentencia = "--REPORTE BITACORA" & vbCrLf & _
                        "  SELECT Bitacora.CreationDate" & _
                        "        ,Bitacora.Id" & _
                        "        ,Bitacora.LogType" & _
                        "        ,Bitacora.[Message]" & _
                        "        ,Bitacora.Station" & _
                        "        ,V_USER_LOGGED.INICIALES" & _
                        "    FROM Bitacora LEFT OUTER JOIN [" & CONFIG.DbPass & "].dbo.V_USER_LOGGED" & _
                        "      ON Bitacora.UserId = V_USER_LOGGED.USID" & _
                        "   WHERE Bitacora.CreationDate between '" & Format(InitialDate, FormatoSqlDate) & "'" & _
                        "     AND '" & Format(FinalDate, FormatoSqlDate) & "'" & _
                        "ORDER BY CreationDate DESC"

            ' Query errors are not caught here, so they reach the caller.
            dt = SqlHelper.ExecuteDatatable(sentencia, ConnectionString)

            Return dt
        End Function

        ''' <summary>
        ''' Runs the same report as the two-date overload, narrowed to one user. UserId is compared
        ''' as a quoted literal with its single quotes doubled, so a'b becomes 'a''b'.
        ''' </summary>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date, _
                                                 ByVal UserId As String) As DataTable

            Dim sentencia As String
            Dim dt As DataTable

            sentencia = "--REPORTE BITACORA" & vbCrLf & _
                        "  SELECT Bitacora.CreationDate" & _
                        "        ,Bitacora.Id" & _
                        "        ,Bitacora.LogType" & _
                        "        ,Bitacora.[Message]" & _
                        "        ,Bitacora.Station" & _
                        "        ,V_USER_LOGGED.INICIALES" & _
                        "    FROM Bitacora LEFT OUTER JOIN [" & CONFIG.DbPass & "].dbo.V_USER_LOGGED" & _
                        "      ON Bitacora.UserId = V_USER_LOGGED.USID" & _
                        "   WHERE Bitacora.CreationDate between '" & Format(InitialDate, FormatoSqlDate) & "'" & _
                        "     AND '" & Format(FinalDate, FormatoSqlDate) & "'" & _
                        "     AND Bitacora.UserId = '" & Replace(UserId, "'", "''") & "'" & _
                        "ORDER BY CreationDate DESC"

            dt = SqlHelper.ExecuteDatatable(sentencia, ConnectionString)

            Return dt
        End Function

        ''' <summary>
        ''' Returns True only when at least one row of the given log type falls in the date range. A
        ''' Nothing, non-numeric or zero count gives False.
        ''' </summary>
        Public Function ExisteEnBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As eType) As Boolean

            Dim sentencia As String
            Dim obj As Object
            Dim result As Boolean

            sentencia = String.Format("--SELECT COUNT FROM BITACORA" & vbCrLf & _
                     "  SELECT COUNT(*)" & _
                     "    FROM Bitacora" & _
                     "   WHERE CreationDate between '" & Format(InitialDate, FormatoSqlDate) & "'" & _
                     "     AND '" & Format(FinalDate, FormatoSqlDate) & "'" & _
                     "     AND LogType = {0}", CInt(TipoBitacora))

            obj = SqlHelper.ExecuteScalar(sentencia, ConnectionString)
            ' AndAlso stops at the first failing test, so CInt only runs on a non-null numeric
            ' value.
            result = (obj IsNot Nothing AndAlso IsNumeric(obj) AndAlso CInt(obj) > 0)

            Return result
        End Function

        ''' <summary>
        ''' Filters rows by log type, date range and a message substring, orders them by UserId and
        ''' maps each row through the DataRow overload. When nothing matches it returns Nothing
        ''' rather than an empty list.
        ''' </summary>
        Public Function GetBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, _
                                    ByVal TipoBitacora As eType, ByVal Mensaje As String) As Generic.List(Of CLS_BitacoraInfo)
            Dim sql As String
            Dim dt As DataTable
            Dim list As Generic.List(Of CLS_BitacoraInfo)
            Dim result As Generic.List(Of CLS_BitacoraInfo) = Nothing

            ' The placeholder numbers differ from the argument order: {0} is the type, {1} and {2}
            ' are the dates in FormatoSqlShortDate, and {3} is the message. An empty Mensaje gives
            ' '%%', which matches every non-null message. Only quotes are doubled, so % or _
            ' inside Mensaje still act as wildcards.
            sql = String.Format("--SELECT ROWS FROM BITACORA" & vbCrLf & _
                                "  SELECT * " & _
                                "    FROM Bitacora" & _
                                "   WHERE CreationDate Between '{1}' And '{2}' " & _
                                "     AND LogType = {0}" & _
                                "     AND Message Like '%{3}%' " & _
                                "ORDER BY UserId", _
                                CInt(TipoBitacora), Format(InitialDate, FormatoSqlShortDate), _
                                                       Format(FinalDate, FormatoSqlShortDate), _
                                                             Replace(Mensaje, "'", "''"))
            dt = SqlHelper.ExecuteDatatable(sql, ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                list = New Generic.List(Of CLS_BitacoraInfo)
                For Each row As DataRow In dt.Rows
                    ' SELECT * supplies every column the DataRow overload reads, including UserId.
                    list.Add(GetBitacora(row))
                Next
                result = list
            End If

            Return result
        End Function

        ''' <summary>
        ''' Copies one row into a CLS_BitacoraInfo. The Id, date, type and user columns are assigned
        ''' only when they are not DBNull, so otherwise the entity keeps its own defaults. A Nothing
        ''' row throws.
        ''' </summary>
        Public Function GetBitacora(ByVal Row As DataRow) As CLS_BitacoraInfo

            If Row IsNot Nothing Then
                Dim result As New CLS_BitacoraInfo
                With result
                    If Not IsDBNull(Row.Item("CreationDate")) Then .CreationDate = Row.Item("CreationDate")
                    If Not IsDBNull(Row.Item("Id")) Then .Id = Row.Item("Id")
                    If Not IsDBNull(Row.Item("LogType")) Then .LogType = Row.Item("LogType")
                    ' A DBNull Message or Station becomes an empty string, because DBNull.ToString
                    ' returns one.
                    .Message = Row.Item("Message").ToString.Trim
                    .Station = Row.Item("Station").ToString.Trim
                    ' The row must contain a UserId column. Rows from GetSimpleReport do not
                    ' select that column, so passing one of them here throws.
                    If Not IsDBNull(Row.Item("UserId")) Then .UserId = Row.Item("UserId")
                End With
                Return result
            Else
                Throw New Exception("The parameter Row is Nothing")
            End If

        End Function
    End Class

End Namespace
