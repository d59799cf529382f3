Imports System.Text
Imports System.Data.SqlClient

Namespace Common.DataLayer.DataAccess.SQL

    ''' <summary>
    ''' Provides the mechanism to execute disconnected statements to the database
    ''' </summary>
    Public Class SQLDisconectedSchema

        ''' <summary>
        ''' Executes a disconnected select statement
        ''' </summary>
        Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, _
            ByVal ConnectionString As String) As DataTable

            ' Every failure inside, including the argument and schema checks, lands in the Catch
            ' below and is rethrown as a plain Exception carrying only the prefixed message text.
            Try

                ' Trim makes whitespace-only statements or connection strings count as missing, so
                ' "   " is rejected the same as Nothing.
                If Not SelectStatement Is Nothing AndAlso SelectStatement.Trim() <> String.Empty AndAlso _
                  Not ConnectionString Is Nothing AndAlso ConnectionString.Trim() <> String.Empty Then

                    ' The Using block closes the connection even when an exception leaves the
                    ' block early, before the explicit Close further down is reached.
                    Using Connection As SqlConnection = New SqlConnection(ConnectionString)
                    Connection.Open()
                    Dim Command As New SqlCommand(SelectStatement, Connection)
                    ' The reader stays open on this connection while the table is built and
                    ' filled, so no other command can run on it until the reader is closed.
                    Dim Datareader As SqlDataReader = Command.ExecuteReader()

                    ' Create its structure the same as query result
                    Dim dtreturn As DataTable
                    ' GetSchemaTable returns one row per result column, in ordinal order, with the
                    ' column's name under "ColumnName" and its .NET type under "DataType".
                    Dim dtSchema As DataTable = Datareader.GetSchemaTable()
                    Dim rowSchema As DataRow

                    ' A statement that yields no result set, such as a plain UPDATE, gives no
                    ' schema rows and ends here with an exception rather than an empty table.
                    If Not dtSchema Is Nothing AndAlso dtSchema.Rows.Count > 0 Then
                        dtreturn = New DataTable
                        For Each rowSchema In dtSchema.Rows
                            ' Columns are added in schema order, so column i of the table matches
                            ' field i of the reader. For SELECT a.Id, b.Id the first becomes "Id"
                            ' and the second "Column1". The DataType's full name, such as
                            ' "System.Int32", is resolved back to a Type by Type.GetType.
                            dtreturn.Columns.Add(ResultColumnName(dtreturn, rowSchema("ColumnName").ToString()), System.Type.GetType(rowSchema("DataType").ToString()))
                        Next
                    Else
                        Throw New Exception("LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable: The schema table retrieved does not contains any field definitions")
                    End If

                    Dim rowreturn As DataRow

                    While Datareader.Read()
                        rowreturn = dtreturn.NewRow
                        ' The array length equals the column count, which equals the reader's
                        ' field count because one column was added per schema row.
                        Dim Values(0 To dtreturn.Columns.Count - 1) As Object
                        ' GetValues fills the array by ordinal and puts DBNull.Value for SQL
                        ' NULLs, which ItemArray accepts as-is.
                        Datareader.GetValues(Values)
                        rowreturn.ItemArray = Values
                        'Copy values from Datareader To dtreturn
                        dtreturn.Rows.Add(rowreturn)
                    End While

                    ' The reader is closed before the connection; the Using block would still
                    ' dispose the connection if these lines were skipped.
                    Datareader.Close()
                    Connection.Close()
                    Connection.Dispose()

                    ' Returning from inside Using still runs its disposal, so the caller gets a
                    ' fully loaded table with no open connection behind it.
                    Return dtreturn
                    End Using

                Else
                    ' This message is caught just below and reaches the caller as
                    ' "…ExecuteDatatable: Invalid arguments".
                    Throw New Exception("Invalid arguments")
                End If

            Catch ex As Exception
                ' The method-name prefix is added once here, so messages thrown inside the Try
                ' arrive with the prefix in front of their own text.
                Dim ErrorMessage As String = "LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable: " & ex.Message
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

        End Function

        ''' <summary>
        ''' Executes a disconnected select statement using progress controls
        ''' </summary>
        Public Shared Function ExecuteDatatable(ByVal SelectStatement As String, _
            ByVal ConnectionString As String, ByRef ProgressMaximum As Integer, ByRef ProgressValue As Integer) As DataTable

            ' Same loading path as the two-argument overload, with a counting pass first so a
            ' caller can size a progress range before the rows arrive.
            Try

                If Not SelectStatement Is Nothing AndAlso SelectStatement.Trim() <> String.Empty AndAlso _
                  Not ConnectionString Is Nothing AndAlso ConnectionString.Trim() <> String.Empty Then

                    Using Connection As SqlConnection = New SqlConnection(ConnectionString)
                    Connection.Open()
                    Dim Command As New SqlCommand(SelectStatement, Connection)

                    ' The statement is executed twice on each call: once here only to count rows
                    ' into ProgressMaximum, and again below to load them.
                    ProgressMaximum = 0
                    ' The counting reader is disposed at End Using; without that, the second
                    ' ExecuteReader on the same connection would fail while a reader is still
                    ' open.
                    Using CountReader As SqlDataReader = Command.ExecuteReader()
                        While CountReader.Read()
                            ProgressMaximum += 1
                        End While
                    End Using
                    ProgressValue = 0
                    ' A fresh command runs the same text for the loading pass. Rows added between
                    ' the two passes are why the increment below is capped.
                    Command = New SqlCommand(SelectStatement, Connection)
                    Dim Datareader As SqlDataReader = Command.ExecuteReader()

                    ' Create its structure the same as query result
                    Dim dtreturn As DataTable
                    Dim dtSchema As DataTable = Datareader.GetSchemaTable()
                    Dim rowSchema As DataRow

                    If Not dtSchema Is Nothing AndAlso dtSchema.Rows.Count > 0 Then
                        dtreturn = New DataTable
                        For Each rowSchema In dtSchema.Rows
                            dtreturn.Columns.Add(ResultColumnName(dtreturn, rowSchema("ColumnName").ToString()), System.Type.GetType(rowSchema("DataType").ToString()))
                        Next
                    Else
                        Throw New Exception("LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable: The schema table retrieved does not contains any field definitions")
                    End If

                    Dim rowreturn As DataRow

                    While Datareader.Read()
                        rowreturn = dtreturn.NewRow
                        Dim Values(0 To dtreturn.Columns.Count - 1) As Object
                        Datareader.GetValues(Values)
                        rowreturn.ItemArray = Values
                        'Copy values from Datareader To dtreturn
                        dtreturn.Rows.Add(rowreturn)
                        ' ProgressValue never exceeds ProgressMaximum. If 10 rows were counted but
                        ' 12 are read, it stops at 10 while all 12 rows are still added.
                        If ProgressValue < ProgressMaximum Then
                            ProgressValue += 1
                        End If

                    End While

                    Datareader.Close()
                    Connection.Close()
                    Connection.Dispose()

                    Return dtreturn
                    End Using

                Else
                    Throw New Exception("Invalid arguments")
                End If

            Catch ex As Exception
                Dim ErrorMessage As String = "LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable: " & ex.Message
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

        End Function

        ''' <summary>
        ''' Executes a disconnected function that returns a single value
        ''' </summary>
        ''' <param name="Query">Disconnected SQL sentence to execute in scalar mode</param>
        ''' <param name="Connectionstring">Connectionstring to the SQL database</param>
        ''' <returns>Single value</returns>
        Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String) As Object
            ' Passes 30 seconds, the same value SqlCommand uses by default.
            Return ExecuteScalar(Query, Connectionstring, 30)
        End Function

        ''' <summary>
        ''' Executes a disconnected function that returns a single value
        ''' </summary>
        ''' <param name="Query">Disconnected SQL sentence to execute in scalar mode</param>
        ''' <param name="Connectionstring">Connectionstring to the SQL database</param>
        ''' <returns>Single value</returns>
        Public Shared Function ExecuteScalar(ByVal Query As String, ByVal Connectionstring As String, ByVal CommandTimeout As Integer) As Object
            Dim Connection As SqlConnection = Nothing
            Dim Command As SqlCommand

            Try

                ' Unlike ExecuteDatatable, this check does not trim, so a whitespace-only query
                ' passes and fails at the server instead.
                If Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring) Then

                    Connection = New SqlClient.SqlConnection(Connectionstring)
                    Connection.Open()

                    Command = New SqlCommand(Query)

                    Using (Command)
                        Command.Connection = Connection
                        Command.CommandTimeout = CommandTimeout
                        ' Returns the first column of the first row, Nothing when there are no
                        ' rows, and DBNull.Value when that value is NULL. The Finally block still
                        ' runs after this Return.
                        Return Command.ExecuteScalar()
                    End Using


                Else
                    Throw New ArgumentException("Invalid arguments")
                End If

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("Error on TraxToolsCommon.DisconnectedSchema.ExecuteScalar(Query = {0})\n{1}", Query, ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)

            Finally
                ' The check on State skips cleanup when Open itself failed, since the connection
                ' never reached the Open state.
                If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then
                    Connection.Close()
                    Connection.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Executes a disconnected stored procedure that does not returns any result
        ''' </summary>
        ''' <param name="Query">Disconnected SQL sentence to execute in scalar mode</param>
        ''' <param name="Connectionstring">Connectionstring to the SQL database</param>
        ''' <returns>Number of rows affected by the operation</returns>
        Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String) As Integer
            ' Same shape as the timeout overload, but the command keeps SqlCommand's default
            ' 30-second timeout.
            Dim Connection As SqlConnection = Nothing
            Dim Command As SqlCommand

            Try

                If Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring) Then

                    Connection = New SqlClient.SqlConnection(Connectionstring)
                    Connection.Open()

                    Command = New SqlCommand(Query)

                    Using (Command)
                        Command.Connection = Connection
                        ' Returns rows affected for INSERT, UPDATE and DELETE; statements such as
                        ' BACKUP or RESTORE report -1.
                        Return Command.ExecuteNonQuery()
                    End Using


                Else
                    Throw New ArgumentException("Invalid arguments")
                End If

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.DisconnectedSchema.ExecuteNonQuery(): {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)

            Finally
                If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then
                    Connection.Close()
                    Connection.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Executes a disconnected stored procedure that does not returns any result
        ''' </summary>
        ''' <param name="Query">Disconnected SQL sentence to execute in scalar mode</param>
        ''' <param name="Connectionstring">Connectionstring to the SQL database</param>
        ''' <returns>Number of rows affected by the operation</returns>
        Public Shared Function ExecuteNonQuery(ByVal Query As String, ByVal Connectionstring As String, ByVal Timeout As Integer) As Integer
            ' A Timeout of 0 lets the command wait without limit, which BackupDatabase relies on
            ' for long backups.
            Dim Connection As SqlConnection = Nothing
            Dim Command As SqlCommand

            Try

                If Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring) Then

                    Connection = New SqlClient.SqlConnection(Connectionstring)
                    Connection.Open()

                    Command = New SqlCommand(Query)

                    Using (Command)
                        Command.Connection = Connection
                        Command.CommandTimeout = Timeout
                        Return Command.ExecuteNonQuery()
                    End Using


                Else
                    Throw New ArgumentException("Invalid arguments")
                End If

            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.DisconnectedSchema.ExecuteNonQuery(): {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)

            Finally
                If Not Connection Is Nothing AndAlso Connection.State = ConnectionState.Open Then
                    Connection.Close()
                    Connection.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Execute a stored procedure and returns the resultset as a datatable
        ''' </summary>
        ''' <param name="SPName">Storedd procedure's name</param>
        ''' <param name="ConnectionString">Connection string to Database</param>
        ''' <returns>Datatable with the Stored Procedure results</returns>
        Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ConnectionString As String) As DataTable
            ' Nothing for ParameterValues makes the overload below add no parameters.
            Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString)
        End Function

        ''' <summary>
        ''' Execute a stored procedure and returns the resultset as a datatable
        ''' </summary>
        ''' <param name="SPName">Stored procedure's name</param>
        ''' <param name="ParameterValues">Parameters required by the stored procedure</param>
        ''' <param name="ConnectionString">Connection string to Database</param>
        ''' <returns>Datatable with the Stored Procedure results</returns>
        Public Shared Function GetTableFromStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As DataTable

            Try

                If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then

                    Using Connection As SqlConnection = New SqlConnection(ConnectionString)
                    Connection.Open()
                    Dim Command As SqlCommand = New SqlCommand(SPName, Connection)
                    ' With StoredProcedure, SPName is only the procedure name and the parameters
                    ' are passed by name. The timeout here is 120 seconds, longer than the
                    ' 30-second default.
                    Command.CommandType = CommandType.StoredProcedure
                    Command.CommandTimeout = 120   'Two minutes

                    'Referred parameters passed as arguments
                    Dim HasParameters As Boolean = (Not ParameterValues Is Nothing AndAlso ParameterValues.Count > 0)

                    If (HasParameters) Then
                        For Each Parameter In ParameterValues.Keys
                            ' Each key's ToString becomes the parameter name, for example "@Id".
                            ' AddWithValue infers the SQL type from the value's .NET type. The
                            ' Hashtable's enumeration order does not matter, because parameters
                            ' are matched by name.
                            Command.Parameters.AddWithValue(Parameter.ToString(), ParameterValues(Parameter))
                        Next
                    End If

                    Dim Datareader As SqlDataReader = Command.ExecuteReader()

                    ' Create its structure the same as query result
                    Dim dt As DataTable = Datareader.GetSchemaTable()
                    Dim dtreturn As DataTable
                    ' A procedure that returns no result set leaves this False, and the call ends
                    ' with the exception below instead of an empty table.
                    Dim IsValidReader As Boolean = (Not dt Is Nothing AndAlso dt.Rows.Count > 0)

                    If (IsValidReader) Then
                        dtreturn = New DataTable
                        For Each rowSchema As DataRow In dt.Rows
                            dtreturn.Columns.Add(ResultColumnName(dtreturn, rowSchema("ColumnName").ToString()), System.Type.GetType(rowSchema("DataType").ToString()))
                        Next
                    Else
                        ' This message and the Catch prefix use the ExecuteDatatable name, so
                        ' failures from this method are reported under that name.
                        Throw New Exception("LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable: The schema table retrieved does not contains any field definitions")
                    End If

                    'Copy values from datareader into dtreturn
                    Dim rowreturn As DataRow
                    While Datareader.Read()
                        rowreturn = dtreturn.NewRow
                        ' The value array is sized from the table's columns, built one per schema
                        ' row, so it lines up with the reader's fields.
                        Dim Values(0 To dtreturn.Columns.Count - 1) As Object
                        Datareader.GetValues(Values)
                        rowreturn.ItemArray = Values
                        dtreturn.Rows.Add(rowreturn)
                    End While

                    Datareader.Close()
                    Connection.Close()
                    Connection.Dispose()

                    ' Returning inside Using still disposes the connection. The reader was closed
                    ' just above.
                    Return dtreturn
                    End Using

                Else
                    Throw New Exception("Invalid arguments")
                End If


            Catch ex As Exception
                Dim ErrorMessage As String = "LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable: " & ex.Message
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

        End Function

        ''' <summary>
        ''' Executes the Stored Procedure named as SPName into the ConnectionString connection. Returns
        ''' the first column of the first row of the result.
        ''' </summary>
        Public Shared Function ExecuteStoredProcedure(ByVal SPName As String, ByVal ParameterValues As Hashtable, ByVal ConnectionString As String) As Object
            ' Runs a stored procedure for a single value rather than a table; errors are reported
            ' with an "ExecuteStoredProcedure" prefix.
            Try
                If (Not String.IsNullOrEmpty(SPName)) AndAlso (Not String.IsNullOrEmpty(ConnectionString)) Then

                    Using Connection As SqlConnection = New SqlConnection(ConnectionString)
                    Connection.Open()

                    Dim Command As SqlCommand = New SqlCommand(SPName, Connection)
                    Dim Result As Object
                    Using (Command)
                        Command.CommandType = CommandType.StoredProcedure
                        ' The 90-second timeout sits between ExecuteScalar's 30 and
                        ' GetTableFromStoredProcedure's 120.
                        Command.CommandTimeout = 90


                        Dim HasParameters As Boolean = (Not ParameterValues Is Nothing AndAlso ParameterValues.Count > 0)

                        If (HasParameters) Then
                            For Each Parameter In ParameterValues.Keys
                                ' Keys are used as parameter names through ToString, the same way
                                ' as in GetTableFromStoredProcedure.
                                Command.Parameters.AddWithValue(Parameter.ToString(), ParameterValues(Parameter))
                            Next
                        End If

                        ' Only the first column of the first row of the first result set is kept.
                        ' This is Nothing when the procedure returns no rows.
                        Result = Command.ExecuteScalar()
                    End Using

                    ' The command is already disposed by its own Using; the outer Using disposes
                    ' the connection again on return.
                    Connection.Close()
                    Connection.Dispose()
                    Return Result
                    End Using

                Else
                    Throw New Exception("Invalid arguments")
                End If


            Catch ex As Exception
                ' Any failure, including missing arguments, reaches the caller as a plain
                ' Exception with this text.
                Dim ErrorMessage As String = String.Format("Error on ... ExecuteStoredProcedure: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try

        End Function

        ''' <summary>
        ''' Determines wether the required table exists in the current database
        ''' </summary>
        ''' <summary>The name a result column is added under: an exact repeat of a name already in the table
        ''' gets an empty name, which Columns.Add turns into Column1, Column2 and so on.</summary>
        Friend Shared Function ResultColumnName(ByVal Table As DataTable, ByVal ColumnName As String) As String
            Return If(Table.Columns.Cast(Of DataColumn)().Any(Function(c) c.ColumnName = ColumnName), String.Empty, ColumnName)
        End Function

        ''' <summary>
        ''' Checks a table name against the catalog of the database named in the connection string.
        ''' </summary>
        Public Shared Function TableExists(ByVal Tablename As String, ByVal ConnectionString As String) As Boolean
            Try
                Dim Query As New StringBuilder

                'Takes the current DB from ConnectionString

                Query.AppendFormat("SELECT COUNT(Name) FROM dbo.SysObjects WHERE Name = '{0}' AND xtype = 'U'", Replace(Tablename, "'", "''"))

                ' COUNT always returns a number, never NULL, so converting the scalar Object to
                ' Integer does not meet DBNull.
                Dim Result As Integer = ExecuteScalar(Query.ToString, ConnectionString)
                Dim HasValue As Boolean = (Result > 0)

                If (HasValue) Then
                    Return True
                End If

                Return False

            Catch ex As Exception
                Dim ErrorMessage As String = "DisconnectedSchema object Error: " & ex.Message
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

    End Class


End Namespace
