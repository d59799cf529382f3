Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Data.SqlClient

Namespace Common.DataLayer.DataAccess.SQL

    ''' <summary>
    ''' Provides the mechanism to interact with the database
    ''' </summary>
    Public Class SQLFunctions

        ''' <summary>
        ''' Returns the MAX of FieldName; SQLFilter is inserted verbatim after WHERE. For a table
        ''' with no matching rows, MAX yields NULL and the result is DBNull.Value, not Nothing.
        ''' </summary>
        Public Shared Function GetLastAssignedKey(ByVal TableName As String, ByVal FieldName As String, ByVal SQLFilter As String, ByVal ConnectionString As String) As Object
            Try
                If Not String.IsNullOrEmpty(TableName) AndAlso Not String.IsNullOrEmpty(FieldName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim SQLSentence As String
                    Dim HasFilter As Boolean = Not String.IsNullOrEmpty(SQLFilter)
                    If (HasFilter) Then
                        SQLSentence = String.Format("SELECT MAX({0}) FROM {1} WHERE {2}", FieldName, TableName, SQLFilter)
                    Else
                        SQLSentence = String.Format("SELECT MAX({0}) FROM {1}", FieldName, TableName)
                    End If
                    Return LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(SQLSentence, ConnectionString)
                Else
                    Throw New Exception("Invalid arguments")
                End If
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' A failure inside ExecuteNonQuery is rethrown, so the method only ever returns True; an
        ''' unsuccessful backup surfaces as an exception.
        ''' </summary>
        Public Shared Function BackupDatabase(ByVal BackupFileFullName As String, ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
            Try
                ' Zero turns off the command timeout, so a long backup is not cut off after 30
                ' seconds.
                Const TimeOutDefined As Integer = 0
                Dim strConnect As String = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Server, User, Password, Database)

                ' The database name goes through QuoteIdentifier and the path has single quotes
                ' doubled. WITH INIT overwrites the backup sets already in the target file instead
                ' of appending to them.
                Dim sqltxtBK As String = String.Format("BACKUP DATABASE {0} TO DISK = '{1}' WITH INIT;", QuoteIdentifier(Database), Replace(BackupFileFullName, "'", "''"))

                SQLDisconectedSchema.ExecuteNonQuery(sqltxtBK, strConnect, TimeOutDefined)

                Return True
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' Reads the file list of a .bak file as a table. It connects to master using the globally
        ''' configured server and credentials, and its rows feed RestoreDatabase.
        ''' </summary>
        Public Shared Function InfoBackUpToRestore(ByVal archivoBAK As String) As DataTable
            Try
                Dim Servidor As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.Server
                Dim Usuario As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.Username
                Dim Clave As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.Password

                Dim strConnect As String = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Servidor, Usuario, Clave, "master")

                Dim sqlTxtInfoBK As String = String.Empty
                ' RESTORE FILELISTONLY returns one row per file in the backup, with a LogicalName
                ' column that RestoreDatabase reads.
                sqlTxtInfoBK = "RESTORE FILELISTONLY FROM DISK = '" & Replace(archivoBAK, "'", "''") & "'"

                Return SQLDisconectedSchema.ExecuteDatatable(sqlTxtInfoBK, strConnect)

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        Public Shared Function RestoreDatabase(ByVal nombreBase As String, ByVal archivoBAK As String,
                                                ByVal directRestauro As String, ByVal dtInfoBackUp As DataTable) As Boolean
            Try
                Dim Servidor As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.Server
                Dim Usuario As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.Username
                Dim Clave As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.Password

                Dim strConnect As String = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Servidor, Usuario, Clave, "master")

                ' Requires at least two rows: row 0 is taken as the data file and row 1 as the log
                ' file. With fewer rows the indexer throws, and the Catch rethrows the error.
                Dim LogicalNameMDF As String = dtInfoBackUp.Rows(0).Item("LogicalName").ToString.Trim
                Dim LogicalNameLDF As String = dtInfoBackUp.Rows(1).Item("LogicalName").ToString.Trim

                Dim sqlTxtReestablecer As String = String.Empty

                ' directRestauro is concatenated directly with the database name, so it must end
                ' with a path separator. For "D:\Data\" and "Sales", the files become
                ' D:\Data\Sales.MDF and D:\Data\Sales_log.LDF.
                sqlTxtReestablecer = "RESTORE DATABASE " & QuoteIdentifier(nombreBase) & " From DISK=" & "'" & Replace(archivoBAK, "'", "''") & "'" & " WITH FILE = 1,MOVE '" &
                                Replace(LogicalNameMDF, "'", "''") & "' TO '" & Replace(directRestauro, "'", "''") & Replace(nombreBase, "'", "''") & ".MDF'," & "MOVE '" &
                                Replace(LogicalNameLDF, "'", "''") & "' TO '" & Replace(directRestauro, "'", "''") & Replace(nombreBase, "'", "''") & "_log.LDF'"

                ' No timeout is passed, so the restore runs under SqlCommand's default 30 seconds.
                SQLDisconectedSchema.ExecuteNonQuery(sqlTxtReestablecer, strConnect)

                Return True

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

        End Function

        Private Shared Function QuoteIdentifier(ByVal Name As String) As String
            ' Wraps the name in brackets and doubles any closing bracket, so "a]b" becomes
            ' "[a]]b]" and cannot end the identifier early.
            Return "[" & Replace(Name, "]", "]]") & "]"
        End Function

        ''' <summary>
        ''' Obtiene el nombre del servidor SQL
        ''' </summary>
        ''' <returns>Nombre del servidor</returns>
        Public Shared Function GetSQLServerName(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String

            Dim sqlResult As Object
            Dim sqlResultName As String = Nothing
            Dim ConnectionString As String

            Try

                ConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Server, User, Password, Database)

                ' SERVERPROPERTY('ServerName') reports the server's own instance name, which can
                ' differ from the Server string used to connect.
                sqlResult = SQLDisconectedSchema.ExecuteScalar("SELECT SERVERPROPERTY('ServerName')", ConnectionString)

                ' Nothing is returned when the scalar is Nothing. A DBNull result turns into an
                ' empty string through ToString.
                If Not sqlResult Is Nothing Then
                    sqlResultName = sqlResult.ToString().Trim()
                End If


            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error on ... GetSQLServerName() {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

            Return sqlResultName

        End Function

        ''' <summary>
        ''' Obtiene la estructura de la tabla
        ''' </summary>
        ''' <param name="TableName">Nombre de la tabla</param>
        ''' <param name="ConnectionString">Conexión a la base de datos</param>
        ''' <returns>La estructura de la tabla</returns>
        Public Shared Function GetSchemaColumnTable(ByVal TableName As String, ByVal ConnectionString As String) As DataTable
            ' TOP 0 returns no rows, so only the column layout of the table comes back. TableName
            ' is inserted unquoted, so schema-qualified names such as dbo.Items work.
            Dim SqlSentence As String = String.Format("SELECT TOP 0 * FROM {0}", TableName)
            Dim dtResult As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SqlSentence, ConnectionString)
            ' The returned table takes the queried name so callers can tell which table the
            ' structure belongs to.
            dtResult.TableName = TableName
            Return dtResult
        End Function

        ''' <summary>
        ''' Obtiene la estructura de la tabla
        ''' </summary>
        ''' <param name="TableName">Nombre de la tabla</param>
        ''' <param name="Transaction">Transaccion activa</param>
        ''' <returns>La estructura de la tabla</returns>
        Public Shared Function GetSchemaColumnTable(ByVal TableName As String, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As DataTable
            ' Same TOP 0 structure query, run through the supplied transaction object instead of a
            ' new connection.
            Dim SqlSentence As String = String.Format("SELECT TOP 0 * FROM {0}", TableName)
            Dim dtResult As DataTable = Transaction.ExecuteDatable(SqlSentence)
            dtResult.TableName = TableName
            Return dtResult
        End Function

    End Class

End Namespace
