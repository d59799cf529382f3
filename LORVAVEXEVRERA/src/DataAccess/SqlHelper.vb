' Wraps ADO.NET SqlClient calls for the rest of the program: text queries, scalar and reader
' calls, stored procedures, schema lookups, DDL for tables, views and procedures, and server tasks
' such as backup, restore, log shrink and database creation. Many string-based methods first test
' the shared _CHKConnections field. When it is set, they ask GetCHKConnections for the connection
' and transaction whose catalog matches and forward to an overload that takes that pair. When it
' is unset, they open a new SqlConnection for the single call and release it afterwards. Most
' methods write failures to the console and throw a new Exception carrying only the message text,
' so callers see a plain Exception rather than the underlying SqlException.
Imports System.Text
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Data.Common
Imports LORVAVEX.EVRERA.Clases
Imports System.Net
Imports System.Net.NetworkInformation
Imports LORVAVEX.EVRERA.Data
Imports LORVAVEX.EVRERA.Data.GeneralTablesTableAdapters
Imports System.ComponentModel
Imports LORVAVEX.EVRERA.PROCNASAModule

Namespace DataAccess
    ''' <summary>
    ''' Apart from the _CHKConnections field, the class keeps no state. Every member except
    ''' ViewExists is Shared, so ViewExists alone needs an instance to be called.
    ''' </summary>
    Public Class SqlHelper


        Public Const VWBaseName As String = "uvw_Query_"

        ''' <summary>
        ''' Process-wide switch for the routing. While it holds an object, string-based calls use
        ''' its connections and transactions. While it is Nothing, each call opens its own
        ''' connection. It is public and also reachable through the CHKConnections property, so a
        ''' write through either affects every caller at once. ExecuteNonQuery, ExecuteScalar and
        ''' ExecuteReader need an open connection, and no method here opens the shared ones.
        ''' </summary>
        Public Shared _CHKConnections As CLS_CHKConnections

        ''' <summary>
        ''' Reads and writes the same backing field, so it is interchangeable with _CHKConnections.
        ''' GetSchemaTable tests this property while the other methods test the field directly.
        ''' </summary>
        Public Shared Property CHKConnections As CLS_CHKConnections
            Get
                Return _CHKConnections
            End Get
            Set(value As CLS_CHKConnections)
                _CHKConnections = value
            End Set
        End Property

        ''' <summary>
        ''' Maps a connection string to one of the three shared connection and transaction pairs by
        ''' its catalog name. The test is a plain substring search over each shared connection
        ''' string, checked in the order Ebook, Welravia, Password, so the first string that contains
        ''' the name wins. Returns Nothing when none matches. Most string-based callers then return
        ''' Nothing or 0 without running anything, since they do not fall back to a new connection.
        ''' </summary>
        Public Shared Function GetCHKConnections(ConnectionString As String) As Tuple(Of SqlConnection, SqlTransaction)
            ' SqlConnectionStringBuilder parses the keywords, so a malformed connection string
            ' throws here before any matching happens. _CHKConnections is read below without a
            ' test, so callers check it first. Because the match is a substring test, a catalog
            ' named Data would also match a shared string whose catalog is DataArchive.
            Dim cssb As New SqlConnectionStringBuilder(ConnectionString)
            Dim Catalog As String = Nothing
            If cssb IsNot Nothing Then Catalog = cssb.InitialCatalog
            If Catalog IsNot Nothing Then
                If _CHKConnections.ConnectionEbook.ConnectionString.Contains(Catalog) Then
                    Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionEbook, _CHKConnections.TransactionEbook)
                ElseIf _CHKConnections.ConnectionWelravia.ConnectionString.Contains(Catalog) Then
                    Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionWelravia, _CHKConnections.TransactionWelravia)
                ElseIf _CHKConnections.ConnectionPassword.ConnectionString.Contains(Catalog) Then
                    Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionPassword, _CHKConnections.TransactionPassword)
                End If
            ElseIf ConnectionString.Contains("Initial Catalog=") Then

                ' 16 is the length of "Initial Catalog=", so iIdx lands on the first character of
                ' the name. For "Server=s;Initial Catalog=Db;: x" the keyword starts at 9 and iIdx
                ' is 25. The next ";: " starts at 27, so the substring of length 2 is Db.
                Dim iIdx = ConnectionString.IndexOf("Initial Catalog=") + 16
                Dim StrCatalog As String = ConnectionString.Substring(iIdx, ConnectionString.IndexOf(";: ", iIdx) - iIdx)
                If StrCatalog IsNot Nothing Then
                    If _CHKConnections.ConnectionEbook.ConnectionString.Contains(StrCatalog) Then
                        Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionEbook, _CHKConnections.TransactionEbook)
                    ElseIf _CHKConnections.ConnectionWelravia.ConnectionString.Contains(StrCatalog) Then
                        Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionWelravia, _CHKConnections.TransactionWelravia)
                    ElseIf _CHKConnections.ConnectionPassword.ConnectionString.Contains(StrCatalog) Then
                        Return New Tuple(Of SqlConnection, SqlTransaction)(_CHKConnections.ConnectionPassword, _CHKConnections.TransactionPassword)
                    End If
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The default command timeout here is 90 seconds, compared with 30 seconds for the string
        ''' overloads of ExecuteScalar and ExecuteReader.
        ''' </summary>
        Public Shared Function ExecuteDatatable(SelectStatement As String, ConnectionString As String) As DataTable
            Return ExecuteDatatable(SelectStatement, ConnectionString, 90)
        End Function

        Public Shared Function ExecuteDatatable(SelectStatement As String, ConnectionString As String, CommandTimeout As Integer) As DataTable
            Return ExecuteDatatable(SelectStatement, Nothing, ConnectionString, CommandTimeout)
        End Function

        ''' <summary>
        ''' Central string-based table query. In shared mode it forwards to the
        ''' connection-and-transaction overload, which takes no parameter list and takes its timeout
        ''' from the connection. Parameters and CommandTimeout therefore only take effect when
        ''' _CHKConnections is Nothing. An unmatched catalog falls through to the final Return
        ''' Nothing. The validation Throw is caught by this method's own Catch, so the caller sees
        ''' it prefixed with "ExecuteDataTable Error: ".
        ''' </summary>
        Public Shared Function ExecuteDatatable(SelectStatement As String, Parameters As Hashtable, ConnectionString As String, CommandTimeout As Integer) As DataTable
            Try
                If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    If _CHKConnections IsNot Nothing Then
                        Dim CHKConnections = GetCHKConnections(ConnectionString)
                        If CHKConnections IsNot Nothing Then
                            Return ExecuteDatatable(SelectStatement, CHKConnections.Item1, CHKConnections.Item2)
                        End If
                    Else
                        Dim TempDT As DataTable = New DataTable()
                        Dim Conn As SqlConnection
                        Dim Cmd As SqlCommand
                        Dim DA As SqlDataAdapter


                        ' The connection is opened inside the Try, so the Finally closes it even
                        ' when the command or Fill fails. The three objects are disposed below
                        ' only when the query succeeded.
                        Conn = New SqlConnection(ConnectionString)
                        Try
                            Conn.Open()

                            Cmd = New SqlCommand(SelectStatement, Conn)
                            Cmd.CommandTimeout = CommandTimeout
                            ' AddCommandParameters turns each Hashtable entry into a command
                            ' parameter, with the type inferred from the value.
                            If Parameters IsNot Nothing Then AddCommandParameters(Cmd, Parameters)

                            DA = New SqlDataAdapter(Cmd)
                            DA.Fill(TempDT)
                        Finally
                            Conn.Close()
                        End Try


                        If Conn IsNot Nothing Then Conn.Dispose()
                        If Cmd IsNot Nothing Then Cmd.Dispose()
                        If DA IsNot Nothing Then DA.Dispose()

                        Return TempDT
                    End If

                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = "ExecuteDataTable Error: " & ex.Message
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' The command timeout is the connection's ConnectionTimeout, which is the login timeout in
        ''' seconds (15 unless the connection string sets it). Passing Transaction enlists the
        ''' command, which SqlClient requires while the connection has a pending local transaction.
        ''' Fill opens a closed connection and restores its state afterwards. The connection itself
        ''' stays with the caller.
        ''' </summary>
        Public Shared Function ExecuteDatatable(SelectStatement As String, Connection As SqlConnection, Transaction As SqlTransaction) As DataTable
            Try
                If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Connection.ConnectionString) Then
                    Dim TempDT As DataTable = New DataTable()

                    Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Connection, Transaction)
                    Cmd.CommandTimeout = Connection.ConnectionTimeout

                    Dim DA As SqlDataAdapter = New SqlDataAdapter(Cmd)
                    DA.Fill(TempDT)

                    If Cmd IsNot Nothing Then Cmd.Dispose()
                    If DA IsNot Nothing Then DA.Dispose()

                    Return TempDT
                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = "ExecuteDataTable Error: " & ex.Message
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Same as the transaction overload but without a transaction. SqlClient rejects the
        ''' command if the connection has a pending local transaction.
        ''' </summary>
        Public Shared Function ExecuteDatatable(SelectStatement As String, Connection As SqlConnection) As DataTable
            Try
                If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Connection.ConnectionString) Then
                    Dim TempDT As DataTable = New DataTable()

                    Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Connection)
                    Cmd.CommandTimeout = Connection.ConnectionTimeout

                    Dim DA As SqlDataAdapter = New SqlDataAdapter(Cmd)
                    DA.Fill(TempDT)

                    If Cmd IsNot Nothing Then Cmd.Dispose()
                    If DA IsNot Nothing Then DA.Dispose()

                    Return TempDT
                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = "ExecuteDataTable Error: " & ex.Message
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Differs from the previous overload only in timeout: the caller's TimeOut, in seconds,
        ''' replaces the connection's login timeout, and 0 lets the command run without limit.
        ''' </summary>
        Public Shared Function ExecuteDatatable(SelectStatement As String, Connection As SqlConnection, TimeOut As Integer) As DataTable
            Try
                If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Connection.ConnectionString) Then
                    Dim TempDT As DataTable = New DataTable()

                    Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Connection)
                    Cmd.CommandTimeout = TimeOut

                    Dim DA As SqlDataAdapter = New SqlDataAdapter(Cmd)
                    DA.Fill(TempDT)

                    If Cmd IsNot Nothing Then Cmd.Dispose()
                    If DA IsNot Nothing Then DA.Dispose()

                    Return TempDT
                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = "ExecuteDataTable Error: " & ex.Message
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' The connection is taken from the transaction itself, so the two always agree. After a
        ''' commit or rollback the transaction's Connection is Nothing, and the call ends in the
        ''' wrapped NullReferenceException.
        ''' </summary>
        Public Shared Function ExecuteDatatable(SelectStatement As String, Transaction As SqlTransaction) As DataTable
            Try
                If Not String.IsNullOrEmpty(SelectStatement) AndAlso Not String.IsNullOrEmpty(Transaction.Connection.ConnectionString) Then
                    Dim TempDT As DataTable = New DataTable()

                    Dim Cmd As SqlCommand = New SqlCommand(SelectStatement, Transaction.Connection, Transaction)
                    Cmd.CommandTimeout = Transaction.Connection.ConnectionTimeout

                    Dim DA As SqlDataAdapter = New SqlDataAdapter(Cmd)
                    DA.Fill(TempDT)

                    If Cmd IsNot Nothing Then Cmd.Dispose()
                    If DA IsNot Nothing Then DA.Dispose()

                    Return TempDT
                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = "ExecuteDataTable Error: " & ex.Message
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Adds one AddWithValue parameter per entry, named by CStr of the key. SqlClient infers
        ''' each type from the value's .NET type. Hashtable order is not insertion order, which does
        ''' not matter because parameters bind by name.
        ''' </summary>
        Private Shared Sub AddCommandParameters(ByRef Cmd As SqlClient.SqlCommand, ByVal Parameters As Hashtable)
            If Not Parameters Is Nothing AndAlso Parameters.Keys.Count > 0 Then
                For Each sKey As Object In Parameters.Keys
                    Cmd.Parameters.AddWithValue(CStr(sKey), Parameters(sKey))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Validation throws ArgumentException, which the Catch turns into a plain Exception whose
        ''' message includes the query text. In fresh mode, Using disposes the connection and
        ''' command even when ExecuteNonQuery throws.
        ''' </summary>
        Public Shared Function ExecuteNonQuery(Query As String, Connectionstring As String) As Integer
            Try
                If (String.IsNullOrEmpty(Query)) Then
                    Throw New ArgumentException("SQL query cannot be null.")
                ElseIf (String.IsNullOrEmpty(Connectionstring)) Then
                    Throw New ArgumentException("Connection string cannot be null.")
                ElseIf (_CHKConnections IsNot Nothing) Then
                    Dim CHKConnections = GetCHKConnections(Connectionstring)
                    If CHKConnections IsNot Nothing Then
                        Return ExecuteNonQuery(Query, CHKConnections.Item1, CHKConnections.Item2)
                    End If
                Else
                    Using conn As SqlConnection = New SqlConnection(Connectionstring)
                        conn.Open()

                        ' No CommandTimeout is set, so SqlCommand's default of 30 seconds applies.
                        Using cmd As SqlCommand = New SqlCommand(Query)
                            cmd.Connection = conn
                            Return cmd.ExecuteNonQuery()
                        End Using
                    End Using
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0}  Query: {1}", ex.Message, Query)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Only a nonzero TimeOut replaces the 30-second default, so 0 here keeps the default. In
        ''' the string overload below, 0 goes straight to CommandTimeout and means no limit.
        ''' Connection must already be open, and Transaction must be the connection's pending
        ''' transaction when there is one. Returns the rows affected, or -1 for statements such as
        ''' DDL.
        ''' </summary>
        Public Shared Function ExecuteNonQuery(Query As String, Connection As SqlConnection, Transaction As SqlTransaction, Optional TimeOut As Integer = 0) As Integer
            Try
                If Not String.IsNullOrEmpty(Query) AndAlso Connection IsNot Nothing Then
                    Dim cmd As New SqlCommand(Query, Connection, Transaction)
                    If TimeOut <> 0 Then cmd.CommandTimeout = TimeOut
                    Return cmd.ExecuteNonQuery()
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0}  Query: {1}", ex.Message, Query)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Example with the timeout 999 that ShrinkLogFile and RestoreDatabase pass. With
        ''' _CHKConnections set, the value reaches the overload above and becomes the command
        ''' timeout. With it unset, a new connection is opened and CommandTimeout is set directly. A
        ''' timeout of 0 behaves differently: no limit in fresh mode, the 30-second default in
        ''' shared mode. Unlike the two-argument overload, the error message omits the query text.
        ''' </summary>
        Public Shared Function ExecuteNonQuery(Query As String, Connectionstring As String, Timeout As Integer) As Integer
            Try
                If (Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring)) Then
                    If _CHKConnections IsNot Nothing Then
                        Dim CHKConnections As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                        If CHKConnections IsNot Nothing Then
                            Return ExecuteNonQuery(Query, CHKConnections.Item1, CHKConnections.Item2, Timeout)
                        End If
                    Else
                        Using conn As New SqlConnection(Connectionstring)
                            conn.Open()

                            Using cmd As New SqlCommand(Query)
                                cmd.Connection = conn
                                cmd.CommandTimeout = Timeout

                                Return cmd.ExecuteNonQuery()
                            End Using
                        End Using
                    End If

                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("An error while executing ExecuteNonQuery method: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' In shared mode the command's Connection and Transaction are replaced by the matched
        ''' pair. With _CHKConnections unset the command runs as given, so its own connection must
        ''' already be set and open, and ConnectionString is not used.
        ''' </summary>
        Public Shared Function ExecuteNonQuery(cmd As SqlClient.SqlCommand, Connectionstring As String) As Integer
            Try
                If (cmd IsNot Nothing) Then
                    If (_CHKConnections IsNot Nothing) Then
                        Dim CHKConnections As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                        If CHKConnections IsNot Nothing Then
                            cmd.Connection = CHKConnections.Item1
                            cmd.Transaction = CHKConnections.Item2
                            Return cmd.ExecuteNonQuery()
                        End If
                    Else
                        Return cmd.ExecuteNonQuery()
                    End If
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0} ", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
        ''' <summary>
        ''' Defaults to a 30-second command timeout.
        ''' </summary>
        Public Shared Function ExecuteScalar(Query As String, Connectionstring As String) As Object
            Return ExecuteScalar(Query, Connectionstring, 30)
        End Function
        ''' <summary>
        ''' In shared mode CommandTimeout is not forwarded, and the connection overload leaves the
        ''' command at its 30-second default. ExecuteScalar returns the first column of the first
        ''' row. It gives Nothing when there are no rows and DBNull.Value when that cell is SQL
        ''' NULL, which is why callers below test for both.
        ''' </summary>
        Public Shared Function ExecuteScalar(Query As String, Connectionstring As String, CommandTimeout As Integer) As Object
            Try
                If (Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring)) Then

                    If _CHKConnections IsNot Nothing Then
                        Dim CHKConnections As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                        If CHKConnections IsNot Nothing Then
                            Return ExecuteScalar(Query, CHKConnections.Item1, CHKConnections.Item2)
                        End If
                    Else
                        Using conn As New SqlConnection(Connectionstring)
                            conn.Open()

                            Using cmd As New SqlCommand(Query)
                                cmd.Connection = conn
                                cmd.CommandTimeout = CommandTimeout

                                Return cmd.ExecuteScalar()
                            End Using
                        End Using
                    End If
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0}  Query: {1}", Query, ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
        ''' <summary>
        ''' Supplies the connection for the parameterized lookups below and for
        ''' ExecuteStoredProcedure, which build their commands without one. In fresh mode a
        ''' connection is opened for this call and assigned to cmd. Using disposes it once the value
        ''' is read, so cmd is left pointing at a disposed connection and needs a new one before
        ''' running again. Shared mode overwrites cmd's connection and transaction with the matched
        ''' pair.
        ''' </summary>
        Public Shared Function ExecuteScalar(cmd As SqlClient.SqlCommand, Connectionstring As String) As Object
            Try
                If (cmd IsNot Nothing) Then
                    If (_CHKConnections IsNot Nothing) Then
                        Dim CHKConnections As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                        If CHKConnections IsNot Nothing Then
                            cmd.Connection = CHKConnections.Item1
                            cmd.Transaction = CHKConnections.Item2
                            Return cmd.ExecuteScalar()
                        End If

                    Else
                        Using Conn As New SqlConnection(Connectionstring)
                            Conn.Open()
                            cmd.Connection = Conn
                            Return cmd.ExecuteScalar()
                        End Using
                    End If
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0} ", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
        ''' <summary>
        ''' No timeout is set, so the 30-second default applies. The connection must be open.
        ''' Disposing the command afterwards leaves the connection and transaction untouched.
        ''' </summary>
        Public Shared Function ExecuteScalar(Query As String, Connection As SqlConnection, Transaction As SqlTransaction) As Object
            Try
                If (Not String.IsNullOrEmpty(Query) AndAlso Connection IsNot Nothing) Then
                    Using cmd As New SqlCommand(Query, Connection, Transaction)
                        Return cmd.ExecuteScalar()
                    End Using
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0}  Query: {1}", Query, ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
        ''' <summary>
        ''' Defaults to a 30-second command timeout.
        ''' </summary>
        Public Shared Function ExecuteReader(Query As String, Connectionstring As String) As SqlDataReader
            Return ExecuteReader(Query, Connectionstring, 30)
        End Function
        ''' <summary>
        ''' In fresh mode the caller owns the returned reader. CommandBehavior.CloseConnection makes
        ''' closing the reader also close the connection opened here, so the reader must be closed
        ''' or disposed by the caller. The Catch disposes the connection only on failure, because on
        ''' success the connection has to outlive this method. Disposing the command at End Using
        ''' does not close the reader.
        ''' </summary>
        Public Shared Function ExecuteReader(Query As String, Connectionstring As String, CommandTimeout As Integer) As SqlDataReader
            Try
                If (Not String.IsNullOrEmpty(Query) AndAlso Not String.IsNullOrEmpty(Connectionstring)) Then

                    If _CHKConnections IsNot Nothing Then
                        Dim CHKConnections As Tuple(Of SqlConnection, SqlTransaction) = GetCHKConnections(Connectionstring)
                        If CHKConnections IsNot Nothing Then
                            Return ExecuteReader(Query, CHKConnections.Item1, CHKConnections.Item2)
                        End If
                    Else
                        Dim conn As New SqlConnection(Connectionstring)
                        Try
                            conn.Open()
                            Using cmd As New SqlCommand(Query)

                                cmd.Connection = conn
                                cmd.CommandTimeout = CommandTimeout
                                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
                            End Using
                        Catch
                            conn.Dispose()
                            Throw
                        End Try
                    End If
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0}  Query: {1}", Query, ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try

        End Function

        ''' <summary>
        ''' The reader is returned open on the caller's connection without CloseConnection, so
        ''' closing it leaves the connection open. Until it is closed, that connection cannot run
        ''' another command unless the connection string enables Multiple Active Result Sets. This
        ''' matters in shared mode, where other calls for the same catalog reuse the connection.
        ''' </summary>
        Public Shared Function ExecuteReader(Query As String,
                                              Connection As SqlConnection,
                                              Transaction As SqlTransaction) As SqlDataReader
            Try
                If (Not String.IsNullOrEmpty(Query) AndAlso Connection IsNot Nothing) Then
                    Using cmd As New SqlCommand(Query, Connection, Transaction)
                        Return cmd.ExecuteReader()
                    End Using
                Else
                    Throw New ArgumentException("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred executing the SQL Statement: {0}  Query: {1}", Query, ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        Public Shared Function GetTableFromStoredProcedure(SPName As String, ConnectionString As String) As DataTable
            Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString)
        End Function

        Public Shared Function GetTableFromStoredProcedure(SPName As String, ConnectionString As String, TimeOut As Integer) As DataTable
            Return GetTableFromStoredProcedure(SPName, Nothing, ConnectionString, TimeOut)
        End Function

        ''' <summary>
        ''' Defaults to a 90-second timeout.
        ''' </summary>
        Public Shared Function GetTableFromStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As String) As DataTable
            Return GetTableFromStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
        End Function

        ''' <summary>
        ''' Forwards to the SqlConnection overload further down, which does not consult
        ''' _CHKConnections.
        ''' </summary>
        Public Shared Function GetTableFromStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As SqlConnection) As DataTable
            Return GetTableFromStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
        End Function

        ''' <summary>
        ''' In shared mode the GetCHKConnections result is used without a Nothing test, unlike the
        ''' query helpers. An unmatched catalog therefore ends in a NullReferenceException, rethrown
        ''' with its type name and stack trace in the message. In fresh mode, SqlDataAdapter(String,
        ''' String) creates its own connection, and Fill opens and closes it around the call.
        ''' </summary>
        Public Shared Function GetTableFromStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As String, TimeOut As Integer) As DataTable
            Dim CHKConnections As Tuple(Of SqlConnection, SqlTransaction) = Nothing
            Dim DA As SqlDataAdapter = Nothing
            Try
                If Not String.IsNullOrEmpty(SPName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim dt As New DataTable
                    Dim CustomConnection As Boolean = _CHKConnections IsNot Nothing
                    If CustomConnection Then
                        CHKConnections = GetCHKConnections(ConnectionString)
                        DA = New SqlDataAdapter(New SqlCommand(SPName, CHKConnections.Item1, CHKConnections.Item2))
                    Else
                        DA = New SqlDataAdapter(SPName, ConnectionString)
                    End If

                    ' With CommandType.StoredProcedure, SPName is sent as a procedure name. It
                    ' must be a bare or schema-qualified name without EXEC or argument text, and
                    ' values travel only as parameters.
                    DA.SelectCommand.CommandType = CommandType.StoredProcedure
                    DA.SelectCommand.CommandTimeout = TimeOut
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys

                            DA.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues(key))
                        Next

                    End If
                    ' Fill loads dt from the first result set the procedure returns. The adapter
                    ' is disposed only when Fill succeeds.
                    DA.Fill(dt)
                    DA.Dispose()
                    Return dt

                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim msg As String = "Problem executing procedure: " + ex.GetType.ToString() & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally

            End Try
        End Function


        ''' <summary>
        ''' Routing and parameter handling match the DataTable version. Fill(DataSet) adds one table
        ''' per result set, named Table, Table1, Table2 and so on, so a procedure that returns two
        ''' SELECT results gives ds.Tables.Count = 2.
        ''' </summary>
        Public Shared Function GetDataSetFromStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As String, TimeOut As Integer) As DataSet
            Dim CHKConnections = Nothing
            Dim DA As SqlDataAdapter = Nothing
            Try
                If Not String.IsNullOrEmpty(SPName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim ds As New DataSet
                    Dim CustomConnection As Boolean = _CHKConnections IsNot Nothing
                    If CustomConnection Then
                        CHKConnections = GetCHKConnections(ConnectionString)
                        DA = New SqlDataAdapter(New SqlCommand(SPName, CHKConnections.Item1, CHKConnections.Item2))
                    Else
                        DA = New SqlDataAdapter(SPName, ConnectionString)
                    End If

                    DA.SelectCommand.CommandType = CommandType.StoredProcedure
                    DA.SelectCommand.CommandTimeout = TimeOut
                    If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                        For Each key In ParameterValues.Keys

                            DA.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues(key))
                        Next

                    End If
                    DA.Fill(ds)
                    DA.Dispose()
                    Return ds
                Else
                    Throw New Exception("Insufficient information. Stored procedure name or connection string cannot be null.")
                End If
            Catch ex As Exception
                Dim msg As String = "Problem executing procedure: " + ex.GetType.ToString() & ex.Message & ex.StackTrace
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally

            End Try

            Return Nothing
        End Function

        Public Shared Function ExecuteStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As String) As Object
            Return ExecuteStoredProcedure(SPName, ParameterValues, ConnectionString, 90)
        End Function

        Public Shared Function ExecuteStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As String, Timeout As Integer) As Object
            Return ExecuteStoredProcedure(SPName, ParameterValues, Nothing, ConnectionString, Timeout)
        End Function

        ''' <summary>
        ''' Runs the procedure through ExecuteScalar(cmd, ConnectionString), so that overload's
        ''' routing applies. Returns the first column of the first row of the procedure's first
        ''' result set. Output values come back through the OutputParameters Hashtable: its keys
        ''' name the output parameters, and after the call its values are replaced by what the
        ''' procedure set.
        ''' </summary>
        Public Shared Function ExecuteStoredProcedure(SPName As String, ParameterValues As Hashtable, OutputParameters As Hashtable, ConnectionString As String, Timeout As Integer) As Object
            Try
                If Not String.IsNullOrEmpty(SPName) AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim retVal As Object = Nothing
                    Using cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(SPName)
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.CommandTimeout = Timeout
                        If ParameterValues IsNot Nothing AndAlso ParameterValues.Count > 0 Then
                            For Each key In ParameterValues.Keys
                                cmd.Parameters.AddWithValue(key.ToString(), ParameterValues(key))
                            Next
                        End If

                        'Add output parameters
                        If OutputParameters IsNot Nothing AndAlso OutputParameters.Count > 0 Then
                            For Each key In OutputParameters.Keys
                                ' The SqlDbType and Size set on the next lines take effect, so
                                ' each output key becomes an NVarChar output parameter of up to
                                ' 4000 characters.
                                Dim prm As SqlParameter = New SqlParameter(key.ToString(), SqlDbType.BigInt)
                                prm.Direction = ParameterDirection.Output
                                prm.SqlDbType = SqlDbType.NVarChar
                                prm.Size = 4000
                                cmd.Parameters.Add(prm)
                            Next
                        End If

                        ' Output parameter values are filled in only after the result reader
                        ' closes. ExecuteScalar closes it before returning, so they can be read
                        ' right after this call.
                        retVal = ExecuteScalar(cmd, ConnectionString)

                        'Get the value of output parameters
                        If OutputParameters IsNot Nothing AndAlso OutputParameters.Count > 0 Then
                            ' The loop walks cmd.Parameters rather than the Hashtable's Keys, so
                            ' writing into OutputParameters does not disturb an enumeration.
                            ' Values are stored under ParameterName, which is the key's text. A
                            ' String key is therefore updated in place, while a key of another
                            ' type would get a new String key beside it.
                            For Each prm As SqlParameter In cmd.Parameters
                                If prm.Direction = ParameterDirection.Output Then
                                    OutputParameters(prm.ParameterName) = prm.Value
                                End If
                            Next
                        End If
                    End Using

                    Return retVal
                Else
                    Throw New Exception("Insufficient information to execute the query.")
                End If
            Catch ex As Exception
                Dim sMsg As String = String.Format("Problem executing procedure: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Takes an existing SqlConnection and ignores _CHKConnections. The command carries no
        ''' transaction, so it cannot run on a connection with a pending local transaction. Fill
        ''' opens a closed connection and returns it to its previous state, so a connection passed
        ''' in closed is closed again afterwards.
        ''' </summary>
        Public Shared Function GetTableFromStoredProcedure(SPName As String, ParameterValues As Hashtable, ConnectionString As SqlConnection, TimeOut As Integer) As DataTable


            Dim DA As SqlDataAdapter = Nothing
            Try
                Dim dt As New DataTable
                DA = New SqlDataAdapter(SPName, ConnectionString)
                DA.SelectCommand.CommandType = CommandType.StoredProcedure
                DA.SelectCommand.CommandTimeout = TimeOut
                Dim hasParameters As Boolean
                If ParameterValues Is Nothing Then
                    hasParameters = False
                Else
                    hasParameters = ParameterValues.Count > 0
                End If
                If hasParameters Then
                    For Each key In ParameterValues.Keys
                        DA.SelectCommand.Parameters.AddWithValue(key.ToString(), ParameterValues(key))
                    Next
                End If
                DA.Fill(dt)
                DA.Dispose()
                Return dt
            Catch ex As Exception
                Dim msg As String = "Problem executing procedure: " + ex.GetType.ToString() & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Returns column metadata for a statement: one row per result column, with entries such as
        ''' ColumnName, DataType and ColumnSize. The shared branch closes its reader explicitly so
        ''' the shared connection is free for the next command. The fresh branch opens a connection
        ''' and delegates to the SqlConnection overload. The statement really executes, so a filter
        ''' such as WHERE 1=2 keeps it from returning rows.
        ''' </summary>
        Public Shared Function GetSchemaTable(SelectStatement As String, ConnectionString As String) As DataTable
            Dim ST As DataTable = Nothing

            If CHKConnections IsNot Nothing Then
                Dim CHKConnections = GetCHKConnections(ConnectionString)

                If CHKConnections IsNot Nothing Then
                    Using cmd As SqlCommand = New SqlCommand(SelectStatement, CHKConnections.Item1, CHKConnections.Item2)
                        Dim rdr As SqlDataReader = cmd.ExecuteReader()
                        ST = rdr.GetSchemaTable
                        rdr.Close()
                    End Using
                End If
            Else
                Using conn As SqlConnection = New SqlConnection(ConnectionString)
                    conn.Open()
                    ST = GetSchemaTable(SelectStatement, conn)
                    conn.Close()
                End Using
            End If

            Return ST
        End Function

        ''' <summary>
        ''' The connection must be open. GetSchemaTable builds an independent DataTable, so it stays
        ''' usable after the reader and command are disposed.
        ''' </summary>
        Public Shared Function GetSchemaTable(SQLStatement As String, Connection As SqlConnection) As DataTable
            Using Cmd As SqlCommand = New SqlCommand(SQLStatement, Connection)
                Using rdr As SqlDataReader = Cmd.ExecuteReader()
                    Return rdr.GetSchemaTable()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' INFORMATION_SCHEMA.TABLES lists views as well as base tables across every schema. True
        ''' therefore means some table or view of that name exists in the connection's database.
        ''' COUNT(*) always yields one row. In shared mode with an unmatched catalog the scalar is
        ''' Nothing, CInt gives 0 and the result is False.
        ''' </summary>
        Public Shared Function TableExists(Tablename As String, ConnectionString As String) As Boolean
            Try
                Dim sSQL As New StringBuilder()
                sSQL.Append("select count(*) from information_schema.tables where table_name = @TableName")
                Dim c As Integer
                Using cmd As New SqlCommand(sSQL.ToString())
                    ' The If substitutes String.Empty for Nothing so the parameter always carries
                    ' a value. A null Value would make SqlClient report the parameter as not
                    ' supplied.
                    cmd.Parameters.AddWithValue("@TableName", If(Tablename, String.Empty))
                    c = CInt(ExecuteScalar(cmd, ConnectionString))
                End Using
                Dim exists As Boolean = c > 0
                If exists = True Then Return True
                Return False
            Catch ex As Exception
                Dim msg As String = "Problem checking if table " + ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Joins sys.columns to sys.tables, and ExecuteScalar returns the column name of the first
        ''' match. With no match the scalar is Nothing, CStr gives an empty string and the result is
        ''' False. A match such as Price on Orders returns "Price" and True. There is no Try here,
        ''' so failures arrive as the wrapped exception from ExecuteScalar.
        ''' </summary>
        Public Shared Function TableContainsColumn(TableName As String, Column As String, ConnectionString As String) As Boolean

            Dim QRY As String
            QRY = "SELECT   c.name AS NameColumn,              t.name AS NameTable FROM     sys.columns c JOIN     sys.tables  t   ON c.object_id = t.object_id WHERE    t.name = @TableName AND c.name = @Column"

            Dim resultado As Object
            Using cmd As New SqlCommand(QRY)
                cmd.Parameters.AddWithValue("@TableName", If(TableName, String.Empty))
                cmd.Parameters.AddWithValue("@Column", If(Column, String.Empty))
                resultado = ExecuteScalar(cmd, ConnectionString)
            End Using
            Return Not String.IsNullOrEmpty(CStr(resultado))

        End Function

        ''' <summary>
        ''' LIKE makes % and _ in ViewName act as wildcards. Passing "uvw_Query_%" matches every
        ''' view whose name is uvw, any one character, Query, any one character, then anything.
        ''' SELECT 1 yields 1 when at least one view matches, and no row otherwise.
        ''' </summary>
        Public Function ViewExists(ViewName As String, ConnectionString As String) As Boolean
            If String.IsNullOrEmpty(ViewName) Then
                Throw New ArgumentNullException("View Name cannot be null.")
            ElseIf String.IsNullOrEmpty(ConnectionString) Then
                Throw New ArgumentNullException("Connection String cannot be null.")
            Else
                Dim query As String = "SELECT 1 FROM Sys.views WHERE Name LIKE @ViewName"
                Dim result As Object
                Using cmd As New SqlCommand(query)
                    cmd.Parameters.AddWithValue("@ViewName", ViewName)
                    result = ExecuteScalar(cmd, ConnectionString)
                End Using
                Return result IsNot Nothing AndAlso result = 1
            End If
        End Function

        ''' <summary>
        ''' Opens and closes a connection using SQL authentication built from the four values, and
        ''' returns True. A failure to open is written to the console and rethrown as the same
        ''' exception object, rather than giving False as the single-string overload does. It throws
        ''' when any of the four values is blank.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnection(Server As String, User As String, Password As String, Database As String) As Boolean
            Try

                If Server IsNot Nothing AndAlso Server.Trim() <> String.Empty AndAlso
                    User IsNot Nothing AndAlso User.Trim() <> String.Empty AndAlso
                    Password IsNot Nothing AndAlso Password.Trim() <> String.Empty AndAlso
                    Database IsNot Nothing AndAlso Database.Trim() <> String.Empty Then

                    Using Conn As New SqlConnection()
                        With Conn
                            .ConnectionString = "Data Source=" & Server & ";User id=" & User & ";Password=" &
                                                Password & ";Initial Catalog=" & Database
                            .Open()
                            .Close()
                        End With
                        Return True
                    End Using
                Else
                    Throw New Exception("Connection string is mandatory.")
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Windows authentication variant. Only server and database are needed, and Integrated
        ''' Security=True logs in as the process's Windows account. A failure to open propagates as
        ''' an exception.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnectionWithWindowsAuth(Server As String, Database As String) As Boolean
            Try

                If Server IsNot Nothing AndAlso Server.Trim() <> String.Empty AndAlso
                    Database IsNot Nothing AndAlso Database.Trim() <> String.Empty Then

                    Using Conn As New SqlConnection()
                        With Conn
                            .ConnectionString = String.Format("Database={0};Server={1};Integrated Security=True;", Database, Server)
                            .Open()
                            .Close()
                        End With
                        Return True
                    End Using
                Else
                    Throw New Exception("Connection string is mandatory.")
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' An unreachable server or rejected login gives False. A blank string, or one SqlClient
        ''' cannot parse, throws instead, because ConnectionString is assigned before the inner Try.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnection(ConnectionString As String) As Boolean
            Try

                If ConnectionString IsNot Nothing AndAlso ConnectionString.Trim() <> String.Empty Then

                    Using Conn As New SqlConnection()
                        Conn.ConnectionString = ConnectionString
                        Try
                            Conn.Open()
                            Conn.Close()
                            Return True
                        Catch
                            Return False
                        End Try

                    End Using
                Else
                    Throw New Exception("Connection string is mandatory.")
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Appends a Connection Timeout keyword. When a keyword repeats in a SqlClient connection
        ''' string the last value wins, so with Timeout 5 a string already holding Connect
        ''' Timeout=60 opens with a 5-second limit. As in the overload above, open failures give
        ''' False.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnection(ConnectionString As String, Timeout As Integer) As Boolean
            Try

                If ConnectionString IsNot Nothing AndAlso ConnectionString.Trim() <> String.Empty Then

                    Using Conn As New SqlConnection(ConnectionString & ";Connection Timeout=" & Timeout.ToString() & ";")
                        Try
                            Console.Write("Connection Timeout: " & Conn.ConnectionTimeout)
                            Conn.Open()
                            Conn.Close()
                            Return True
                        Catch
                            Return False
                        End Try
                    End Using
                Else
                    Throw New Exception("Connection string is mandatory.")
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds and runs one CREATE TABLE batch from the schema rows. Rows with a FieldName
        ''' become column definitions joined by a comma and line break. Rows without one contribute
        ''' their InitializeQuery text after the closing parenthesis, so it runs in the same batch
        ''' after the table exists. Example: rows Id int identity not-null and Name nvarchar(50)
        ''' nullable give CREATE TABLE T (Id int Identity(1,1)Not Null, Name nvarchar(50) Null).
        ''' True only means no exception was raised.
        ''' </summary>
        Public Shared Function CreateTable(dtSchema As GeneralTables.DatabaseSchemaDataTable, CurrentConnectionString As String) As Boolean
            Try
                Dim SQLCustomField As String = String.Empty
                Dim strSQLFieldsSchema As String = String.Empty
                Dim strSQLFieldsDefinition As String = String.Empty


                For Each oRow As GeneralTables.DatabaseSchemaRow In dtSchema.Rows
                    If Not String.IsNullOrEmpty(oRow.FieldName.ToString()) Then
                        ' IIf evaluates both result arguments before choosing, which is harmless
                        ' here because all of them are constant strings.
                        Dim strSql As String = vbTab & oRow.FieldName & " " & oRow.SQLTypeName & " " & IIf(oRow.IsIdentity, "Identity(1,1)", String.Empty) & IIf(oRow.AllowNull = False, "Not Null", "Null")
                        strSQLFieldsSchema = strSQLFieldsSchema & IIf(strSQLFieldsSchema.Trim() <> String.Empty, "," & vbCrLf & strSql, strSql)

                    Else
                        ' Texts from several such rows are joined after Trim with nothing between
                        ' them, so "A;" followed by "B" becomes "A;B".
                        strSQLFieldsDefinition = strSQLFieldsDefinition + oRow.InitializeQuery.ToString().Trim
                    End If
                Next

                strSQLFieldsSchema = "CREATE TABLE " & dtSchema.TableName & " (" & strSQLFieldsSchema & vbCrLf & ")" & vbCrLf & IIf(SQLCustomField.Trim() <> String.Empty, SQLCustomField, String.Empty) & strSQLFieldsDefinition

                ExecuteNonQuery(strSQLFieldsSchema, CurrentConnectionString)

                Return True
            Catch ex As Exception
                Throw New Exception("Table creation failure:" & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Adds columns that the schema describes but the live table lacks; existing columns are
        ''' never dropped or altered. Presence is tested on a zero-row DataTable from
        ''' GetTableWithNoData, which opens its own connection even in shared mode. A Nothing schema
        ''' or a blank connection string skips all work and still returns True.
        ''' </summary>
        Public Shared Function VerifyTableDefinition(dtSchema As GeneralTables.DatabaseSchemaDataTable, ConnectionString As String) As Boolean
            Try
                If dtSchema IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
                    Dim dtDB As DataTable = GetTableWithNoData(dtSchema.TableName, ConnectionString)
                    'Mapped allows to get: ColumnName, DataType, MaxLength
                    Dim AddColumnClause As New System.Text.StringBuilder
                    Dim CustomScripList As New System.Text.StringBuilder
                    For Each oRow As GeneralTables.DatabaseSchemaRow In dtSchema.Rows
                        'If the FieldName is missing from the table

                        If dtDB.Columns.Contains(oRow.FieldName) = False Then
                            If Not String.IsNullOrEmpty(oRow.FieldName) AndAlso Not String.IsNullOrEmpty(oRow.SQLTypeName) Then
                                If (Not String.IsNullOrEmpty(AddColumnClause.ToString().Trim())) Then
                                    AddColumnClause.Append(",")
                                End If
                                ' Each missing column contributes "name type Null|Not Null DEFAULT
                                ' (value)", and the DEFAULT part is left out when DefaultValue is
                                ' blank. The fragments are joined by commas into one ADD list. For
                                ' example, a missing Qty int not-null with default 0 gives "Qty
                                ' int Not Null DEFAULT (0)". Adding a Not Null column to a table
                                ' that already has rows fails without a default.
                                AddColumnClause.Append(String.Format("{0} {1} {2} {3}", oRow.FieldName, oRow.SQLTypeName, IIf(oRow.AllowNull, "Null", "Not Null"), IIf(Not String.IsNullOrEmpty(oRow.DefaultValue.ToString().Trim()), String.Format("DEFAULT ({0})", oRow.DefaultValue.ToString().Trim()), String.Empty)))

                                'validar script auxiliar
                                If Not String.IsNullOrEmpty(oRow.InitializeQuery.Trim()) Then
                                    ' Only the scripts of columns actually being added are
                                    ' collected, one per line.
                                    CustomScripList.AppendLine(oRow.InitializeQuery.Trim())
                                End If
                            End If
                        End If
                    Next

                    'Validate for Postcreation script.
                    If Not String.IsNullOrEmpty(AddColumnClause.ToString().Trim()) Then
                        Dim strAddColumnQuery As String = String.Format("ALTER TABLE {0} ADD {1}", dtSchema.TableName, AddColumnClause.ToString())
                        ' The column scripts run as a separate batch after the ALTER. SQL Server
                        ' compiles a batch before running it, so a statement in the same batch
                        ' could not refer to columns the ALTER is about to add. Nothing runs when
                        ' no column is missing.
                        ExecuteNonQuery(strAddColumnQuery, ConnectionString)
                        If Not String.IsNullOrEmpty(CustomScripList.ToString().Trim()) Then
                            ExecuteNonQuery(CustomScripList.ToString(), ConnectionString)
                        End If

                    End If

                End If

                Return True
            Catch ex As Exception
                Dim sMsg As String = String.Format("A problem occurred verifying data table schema:{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty DataTable carrying the table's column names, types, MaxLength,
        ''' AllowDBNull and primary key, as read by FillSchema with SchemaType.Mapped. WHERE 1=2
        ''' keeps the server from returning rows. TableName is inserted unquoted, so a
        ''' schema-qualified name such as dbo.Orders works as written. The connection string is used
        ''' directly, so _CHKConnections plays no part.
        ''' </summary>
        Public Shared Function GetTableWithNoData(TableName As String, ConnectionString As String) As DataTable
            Dim TempDT As DataTable = Nothing
            Try
                TempDT = New DataTable("TempDataTable")


                Using ConfigurationConnection As SqlConnection = New SqlConnection(ConnectionString)
                    ConfigurationConnection.Open()
                    Using CMD As SqlCommand = New SqlCommand(String.Format("SELECT * FROM {0} WHERE 1=2", TableName), ConfigurationConnection)
                        Using DA As SqlDataAdapter = New SqlDataAdapter(CMD)
                            DA.FillSchema(TempDT, SchemaType.Mapped)
                        End Using
                    End Using
                    ConfigurationConnection.Close()
                End Using
                Return TempDT
            Catch ex As Exception
                Dim msg As String = String.Format("Problem getting table with no data:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Works on SystemConnectionString. ALTER is used when the view already exists, CREATE
        ''' otherwise. Errors are shown in a message box, and the function then returns False.
        ''' </summary>
        Public Shared Function CreateView(ViewName As String, ViewQuery As String) As Boolean
            ' The lookup covers views in any schema, and the comparison below ignores case, so a
            ' stored Uvw_Test still selects ALTER for uvw_test. ViewQuery is appended unchanged
            ' after "as" and a line feed, so it must be the view's SELECT. CREATE VIEW and ALTER
            ' VIEW must begin their batch, which holds because the whole text runs as one
            ' ExecuteNonQuery batch.
            Try
                Dim SQL As String
                SQL = "SELECT Table_Name"
                SQL = SQL & " FROM INFORMATION_SCHEMA.VIEWS"
                SQL = SQL & " WHERE Table_Name = @ViewName"
                SQL &= vbLf

                Dim Result As String
                Using cmd As New SqlCommand(SQL)
                    cmd.Parameters.AddWithValue("@ViewName", If(ViewName, String.Empty))
                    Result = CStr(ExecuteScalar(cmd, [GLOBAL].CONFIG.SystemConnectionString))
                End Using

                Dim SPSQL As String

                If Result IsNot Nothing AndAlso String.Equals(Result, ViewName, StringComparison.OrdinalIgnoreCase) Then
                    SPSQL = "ALTER VIEW " + QuoteName(ViewName) + " as" + vbLf
                Else
                    SPSQL = "CREATE VIEW " + QuoteName(ViewName) + " as" + vbLf
                End If

                Dim ViewSQL As String = String.Format("{0}{1}", SPSQL, ViewQuery)

                ExecuteNonQuery(ViewSQL, [GLOBAL].CONFIG.SystemConnectionString)

                Return True
            Catch ex As Exception
                ' ex.TargetSite names the method that threw, usually ExecuteScalar or
                ' ExecuteNonQuery here, since those throw new exceptions of their own.
                MessageBox.Show("Exception At CreateView: " + ex.TargetSite.Name + " - " + ex.Message, "PROCNASA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Drops the view when it exists. For a name that is not a view nothing runs and False is
        ''' returned.
        ''' </summary>
        Public Shared Function DropView(ViewName As String) As Boolean
            Dim result As String
            Dim Res As String = String.Empty
            Dim validar As Boolean
            Try

                Dim SQL As String = "SELECT Table_Name"
                SQL = SQL & " FROM INFORMATION_SCHEMA.VIEWS"
                SQL = SQL & " WHERE Table_Name = @ViewName"
                SQL = SQL & vbLf

                Using cmd As New SqlCommand(SQL)
                    cmd.Parameters.AddWithValue("@ViewName", If(ViewName, String.Empty))
                    result = CStr(ExecuteScalar(cmd, [GLOBAL].CONFIG.SystemConnectionString))
                End Using
                ' Uses the same case-insensitive name comparison as CreateView. The statement
                ' names the view through QuoteName, for example DROP VIEW [uvw_Query_1];.
                If result IsNot Nothing AndAlso String.Equals(result, ViewName, StringComparison.OrdinalIgnoreCase) Then
                    Res = "DROP VIEW " + QuoteName(ViewName) + ";"
                    validar = True
                Else
                    validar = False
                End If

                If validar = True Then
                    ExecuteNonQuery(Res, [GLOBAL].CONFIG.SystemConnectionString)
                    Return True
                End If
            Catch ex As Exception
                MessageBox.Show("Exception At DropView: " + ex.TargetSite.Name + " - " + ex.Message, "PROCNASA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function


        ''' <summary>
        ''' ProcedureName goes into the statement unquoted, so a schema-qualified or bracketed name
        ''' such as dbo.MyProc is used as given. There is no existence check: dropping a missing
        ''' procedure surfaces as the wrapped exception from ExecuteNonQuery, and True means no
        ''' exception occurred.
        ''' </summary>
        Public Shared Function DropProcedure(ProcedureName As String) As Boolean
            Dim SPSQL As String = String.Format("DROP procedure {0}", ProcedureName)
            ExecuteNonQuery(SPSQL, [GLOBAL].CONFIG.SystemConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Follows the DropProcedure pattern for functions: the name is unquoted and there is no
        ''' existence check.
        ''' </summary>
        Public Shared Function DropFunction(FunctionName As String) As Boolean
            Dim SPSQL As String = String.Format("DROP function {0}", FunctionName)
            ExecuteNonQuery(SPSQL, [GLOBAL].CONFIG.SystemConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' OBJECT_ID with type 'U' finds only user tables, and the IF guards the single DROP that
        ''' follows, so a missing table is skipped without error. Example: the name Temp]1 gives IF
        ''' OBJECT_ID (N'Temp]1', 'U') IS NOT NULL followed by DROP TABLE  [Temp]]1].
        ''' </summary>
        Public Shared Function DropTable(TableName As String, ConnectionString As String) As Boolean
            Dim SPSQL As New StringBuilder()
            SPSQL.AppendLine(String.Format("IF OBJECT_ID ({0}, 'U') IS NOT NULL", QuoteLiteral(TableName)))
            SPSQL.AppendLine(String.Format("DROP TABLE  {0}", QuoteName(TableName)))
            ExecuteNonQuery(SPSQL.ToString(), ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Returns the rows of the view; a name that is not a view gives Nothing.
        ''' </summary>
        Public Shared Function SelectView(ViewName As String) As DataTable
            ' The view's rows are read through ExecuteDatatable, so its 90-second default and
            ' shared-connection routing apply. The existence check uses the same case-insensitive
            ' comparison as CreateView, and an exception shows a message box and yields Nothing.
            Dim query As String
            Dim item As String
            Dim sscript As String = String.Empty
            Dim temp As DataTable = Nothing
            Try
                Dim validar As Boolean


                query = "SELECT Table_Name"
                query = query & " FROM INFORMATION_SCHEMA.VIEWS"
                query = query & " WHERE Table_Name = @ViewName"
                query = query & vbLf
                Using cmd As New SqlCommand(query)
                    cmd.Parameters.AddWithValue("@ViewName", If(ViewName, String.Empty))
                    item = CStr(ExecuteScalar(cmd, [GLOBAL].CONFIG.SystemConnectionString))
                End Using
                If item IsNot Nothing AndAlso String.Equals(item, ViewName, StringComparison.OrdinalIgnoreCase) Then
                    sscript = "SELECT * FROM " + QuoteName(ViewName) + ";"
                    validar = True
                Else
                    sscript = CStr(False)
                End If

                If validar = True Then
                    temp = ExecuteDatatable(sscript, [GLOBAL].CONFIG.SystemConnectionString)
                End If
                Return temp
            Catch ex As Exception
                MessageBox.Show("Exception At SelectView: " + ex.TargetSite.Name + " - " + ex.Message, "PROCNASA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Function

        ''' <summary>
        ''' Reads the logical name of the database's log file from sys.database_files, taking the
        ''' first row when there are several. With no row, ExecuteScalar returns Nothing and
        ''' ToString throws, which the Catch rethrows as a log-name problem.
        ''' </summary>
        Public Shared Function GetLogName(ConnectionString As String) As String
            Try
                Return ExecuteScalar("select name from sys.database_files where type_desc = 'LOG'", ConnectionString).ToString()
            Catch ex As Exception
                Dim sMsg As String = String.Format("Problem finding log name:{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' SQL authentication is chosen only when Server, User and Password are all non-empty;
        ''' otherwise Integrated Security is used. VB's = and &lt;&gt; treat Nothing as an empty
        ''' string, so a Nothing User also selects integrated security. Example: srv with no user or
        ''' password and Db gives Data Source=srv;Initial Catalog=Db;Integrated Security=True;.
        ''' </summary>
        Public Shared Function BuildSQLConnectionString(Server As String, User As String, Password As String, Database As String) As String
            Try
                Dim sSQL As New StringBuilder()
                Dim withAuth As Boolean = (Server <> String.Empty AndAlso User <> String.Empty AndAlso Password <> String.Empty)
                If withAuth Then
                    sSQL.AppendFormat("Data Source={0};", Server)
                    sSQL.AppendFormat("User id={0};", User)
                    sSQL.AppendFormat("Password={0};", Password)
                    sSQL.AppendFormat("Initial Catalog={0};", Database)
                Else
                    sSQL.AppendFormat("Data Source={0};", Server)
                    sSQL.AppendFormat("Initial Catalog={0};", Database)
                    sSQL.AppendFormat("Integrated Security=True;")
                End If

                Return sSQL.ToString()
            Catch ex As Exception
                Dim sMsg As String = String.Format("Problem Building SQL Connection String:{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Shrinks the log of Database in three batches, each through ExecuteNonQuery on a string
        ''' from BuildSQLConnectionString. The log's logical name is looked up first because DBCC
        ''' SHRINKFILE needs it.
        ''' </summary>
        Public Shared Function ShrinkLogFile(Server As String, User As String, Password As String, Database As String) As Boolean
            Dim SQLConnectionString As String
            Dim LogName As String
            Dim sSQL As StringBuilder
            Dim sMsg As String
            Try
                SQLConnectionString = SqlHelper.BuildSQLConnectionString(Server, User, Password, Database)
                If Not String.IsNullOrEmpty(SQLConnectionString) Then
                    LogName = SqlHelper.GetLogName(SQLConnectionString)
                    If Not String.IsNullOrEmpty(LogName) Then

                        'Step 1:
                        sSQL = New StringBuilder()
                        ' Under the simple recovery model, a checkpoint lets the inactive part of
                        ' the log be reused before the shrink.
                        sSQL.AppendLine(String.Format("USE {0}", QuoteName(Database)))
                        sSQL.AppendLine("checkpoint")
                        SqlHelper.ExecuteNonQuery(sSQL.ToString(), SQLConnectionString)

                        'Step 2:
                        sSQL = New StringBuilder()
                        ' The log backup runs only when the database already has a log backup
                        ' chain (last_log_backup_lsn is set), which is when BACKUP LOG is allowed.
                        ' Writing to the NUL device discards the backup while still marking the
                        ' inactive log as reusable. This step may run up to 999 seconds.
                        sSQL.AppendLine("IF EXISTS (SELECT 1 FROM sys.database_recovery_status WHERE database_id = DB_ID() AND last_log_backup_lsn IS NOT NULL)")
                        sSQL.AppendLine(String.Format("backup log {0} to disk = N'NUL'", QuoteName(Database)))
                        SqlHelper.ExecuteNonQuery(sSQL.ToString(), SQLConnectionString, 999)

                        'Step 3:
                        sSQL = New StringBuilder()
                        ' The target size 1 is in megabytes. The second line starts with -- and is
                        ' a T-SQL comment, so it does not run.
                        sSQL.AppendLine(String.Format("DBCC shrinkfile ({0}, 1)", QuoteLiteral(LogName)))
                        sSQL.AppendLine("--DBCC shrinkfile ('PDW_LOG', 1)")
                        SqlHelper.ExecuteNonQuery(sSQL.ToString(), SQLConnectionString)
                        Return True
                    Else
                        Throw New Exception("Logfile Name Not Found.")
                    End If
                Else
                    Throw New Exception("Connection String problem.")
                End If
            Catch ex As Exception
                sMsg = String.Format("Problem Building SQL Connection String:{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Connects to master and creates Database with the server's default file settings. A blank
        ''' user or password switches to integrated security, as BuildSQLConnectionString decides.
        ''' </summary>
        Public Shared Function CreateDatabase(Server As String, UserName As String, Password As String, Database As String) As Boolean
            Dim SQLConnectionString As String
            Dim Query As String
            Try
                SQLConnectionString = BuildSQLConnectionString(Server, UserName, Password, "MASTER")
                Query = String.Format("CREATE DATABASE {0}", QuoteName(Database))
                ExecuteNonQuery(Query, SQLConnectionString)
                Return True
            Catch ex As Exception
                Dim sMsg As String = String.Format("Problem Creating Database:{0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Unlike CreateDatabase, this always uses SQL authentication. For Db the batch reads USE
        ''' [Master];ALTER DATABASE [Db] SET OFFLINE WITH ROLLBACK IMMEDIATE;DROP DATABASE [Db].
        ''' ROLLBACK IMMEDIATE rolls back open transactions and disconnects other sessions so they
        ''' cannot block the DROP. SQL Server keeps the data and log files on disk when the dropped
        ''' database is offline.
        ''' </summary>
        Public Shared Function DropDatabase(Server As String, UserName As String, Password As String, Database As String) As Boolean
            Dim SQLConnectionDB As String
            Dim strSql As String
            Try
                SQLConnectionDB = String.Format("Data Source={0};User id={1};Password={2};Initial Catalog=Master;", Server, UserName, Password)
                strSql = String.Format("ALTER DATABASE {0} SET OFFLINE WITH ROLLBACK IMMEDIATE", QuoteName(Database))
                strSql = String.Format("USE  [Master];{0};DROP DATABASE {1}", strSql, QuoteName(Database))
                ExecuteNonQuery(strSql, SQLConnectionDB)
                Return True
            Catch ex As Exception
                Dim msg As String = String.Format("Problem Dropping Database:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' sys.procedures spans all schemas, and the test is for a count of exactly 1. A name
        ''' present in two schemas gives 2 and returns False, as does a missing name with 0.
        ''' </summary>
        Public Shared Function StoreProcedureExists(SPName As String) As Boolean
            Dim query As String
            Dim result As Integer
            Try
                query = "select count(*) from sys.procedures where name = @SPName"
                Using cmd As New SqlCommand(query)
                    cmd.Parameters.AddWithValue("@SPName", If(SPName, String.Empty))
                    result = CInt(ExecuteScalar(cmd, [GLOBAL].CONFIG.SystemConnectionString))
                End Using
                Return (result = 1)
            Catch ex As Exception
                Dim msg As String = String.Format("Stored Procedure Exists:{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Counts UNIQUE constraints covering the column that no other constraint listed in
        ''' CONSTRAINT_COLUMN_USAGE also references on that column. A column with no constraints
        ''' counts 0 and gives True. A column covered only by UQ_Code counts 1, and the function
        ''' ends without Return, giving False. The same column also in a foreign key counts 0 and
        ''' gives True. It throws when any argument is blank.
        ''' </summary>
        Public Shared Function ChechForUniqueColumn(TableName As String, ColumnName As String, ConnectionString As String) As Boolean
            If (Not String.IsNullOrEmpty(TableName)) AndAlso (Not String.IsNullOrEmpty(ColumnName)) AndAlso (ConnectionString IsNot Nothing) AndAlso (ConnectionString.Trim() <> String.Empty) Then
                Dim query As String = "SELECT COUNT(*) FROM      INFORMATION_SCHEMA.TABLE_CONSTRAINTS AS TC" &
                    " INNER JOIN INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE AS KU" &
                    " ON TC.CONSTRAINT_TYPE = 'UNIQUE' AND TC.CONSTRAINT_NAME = KU.CONSTRAINT_NAME" &
                    " WHERE  TC.TABLE_NAME = @TableName AND KU.COLUMN_NAME = @ColumnName" &
                    " AND NOT EXISTS (SELECT    1" &
                    " FROM      INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE as g" &
                    " WHERE     g.COLUMN_NAME = KU.COLUMN_NAME" &
                    " AND g.TABLE_NAME = KU.TABLE_NAME" &
                    " AND g.CONSTRAINT_NAME <> TC.CONSTRAINT_NAME)"
                Dim result As Integer
                Using cmd As New SqlCommand(query)
                    cmd.Parameters.AddWithValue("@TableName", TableName)
                    cmd.Parameters.AddWithValue("@ColumnName", ColumnName)
                    result = CInt(ExecuteScalar(cmd, ConnectionString))
                End Using
                If result = 0 Then Return True
            Else
                Throw New Exception("Insufficient Data To Check For Unique Columns")
            End If
        End Function

        ''' <summary>
        ''' RESTORE HEADERONLY reads the backup file's header without restoring, giving one row per
        ''' backup set in the file. The path is resolved on the server machine, not the client.
        ''' </summary>
        Public Shared Function InfoBackUpToRestore(BakFile As String, ConnectionString As String) As DataTable
            Dim info As String = "RESTORE HEADERONLY FROM DISK = " & QuoteLiteral(BakFile)
            Return ExecuteDatatable(info, ConnectionString)
        End Function

        ''' <summary>
        ''' Wraps a name as a bracketed identifier and doubles any ] so it cannot close the brackets
        ''' early: a]b becomes [a]]b]. A dotted name stays one identifier, so dbo.T becomes [dbo.T]
        ''' rather than a schema and a table.
        ''' </summary>
        Private Shared Function QuoteName(Name As String) As String
            Return "[" & If(Name, String.Empty).Replace("]", "]]") & "]"
        End Function

        ''' <summary>
        ''' Makes an N-prefixed Unicode string literal and doubles single quotes, so it's becomes
        ''' N'it''s'.
        ''' </summary>
        Private Shared Function QuoteLiteral(Value As String) As String
            Return "N'" & If(Value, String.Empty).Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' The logical names come from the first two rows of dtBackUpInfo, row 0 for the data file
        ''' and row 1 for the log, so the table needs at least two rows in that order. If the
        ''' adjusted RestorePath is D:\Data\, a database named Sales gets D:\Data\Sales.mdf and
        ''' D:\Data\Sales_log.ldf. WITH REPLACE overwrites an existing database of that name.
        ''' </summary>
        Public Shared Function RestoreDatabase(NewDataBaseName As String, BakFile As String, RestorePath As String, dtBackUpInfo As DataTable, ConnectionString As String) As Boolean
            Dim NameMDF As String = dtBackUpInfo.Rows(0).Item("LogicalName").ToString.Trim
            Dim NameLDF As String = dtBackUpInfo.Rows(1).Item("LogicalName").ToString.Trim
            RestorePath = Funciones.mod_path_(RestorePath)
            Dim script As String = "RESTORE DATABASE " & QuoteName(NewDataBaseName) & " FROM DISK =" & QuoteLiteral(BakFile) & "WITH REPLACE,MOVE " & QuoteLiteral(NameMDF) & _
                   " TO " & QuoteLiteral(RestorePath & NewDataBaseName & ".mdf") & ",MOVE " & QuoteLiteral(NameLDF) & " TO " & QuoteLiteral(RestorePath & NewDataBaseName & "_log.ldf")
            ExecuteNonQuery(script, ConnectionString, 999)
            Return True
        End Function

        ''' <summary>
        ''' Makes a full backup to a file on the server machine. BACKUP DATABASE appends a new
        ''' backup set to an existing file unless INIT is given. The timeout 0 goes to the string
        ''' overload. With _CHKConnections unset it becomes CommandTimeout 0, meaning no limit. In
        ''' shared mode the connection overload ignores 0 and keeps the 30-second default.
        ''' </summary>
        Public Shared Function BackupDatabase(Database As String, BackupFileFullName As String, ConnectionString As String) As Boolean
            Dim Script As String = String.Format("BACKUP DATABASE {0} TO DISK = {1}", QuoteName(Database), QuoteLiteral(BackupFileFullName))
            ExecuteNonQuery(Script, ConnectionString, 0)
            Return True
        End Function

        ''' <summary>
        ''' Returns the folder of master's data file from sys.master_files, or an empty string when
        ''' no row comes back. FileInfo only parses the path and never touches the disk, so
        ''' C:\SQL\DATA\master.mdf gives C:\SQL\DATA even if the client has no such folder.
        ''' </summary>
        Public Shared Function GetSQLDataDirectory(MasterConnectionString As String) As String
            Dim directory As String = String.Empty
            Dim dt As DataTable = ExecuteDatatable("SELECT f.physical_name AS current_file_location FROM sys.master_files f INNER JOIN sys.databases d ON d.database_id = f.database_id WHERE d.name = 'master' AND f.type_desc = 'ROWS'", MasterConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim dbpath As String = dt.Rows(0).Item("current_file_location").ToString().Trim()
                Dim f As FileInfo = New FileInfo(dbpath)
                directory = f.DirectoryName
            End If
            Return directory
        End Function

        ''' <summary>
        ''' Builds an unquoted SELECT. Blank fields are skipped and the rest joined by commas; an
        ''' absent or empty list means *. Example: fields Id, blank, Name on T with filter Id &gt; 1
        ''' gives "select Id,Name from T  WHERE Id &gt; 1", with two spaces from the format plus
        ''' WHERE's leading space. A blank table name, or a list of only blank entries, gives
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetSelectStatement(Fields As List(Of String), TableName As String, FilterString As String) As String
            Dim SQL As String = Nothing
            If (Not String.IsNullOrEmpty(TableName)) Then
                Dim CSVFields As String = String.Empty
                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                    For Each field In Fields
                        If field IsNot Nothing AndAlso field.Trim() <> String.Empty Then
                            CSVFields = CSVFields & IIf(CSVFields.Trim() <> String.Empty, "," & field, field)
                        End If
                    Next
                Else
                    CSVFields = "*"
                End If

                If Not String.IsNullOrEmpty(CSVFields) Then
                    SQL = String.Format("select {0} from {1} {2}", CSVFields, TableName, IIf((FilterString IsNot Nothing AndAlso FilterString.Trim() <> String.Empty), " WHERE " & FilterString, String.Empty))
                End If

            End If
            Return SQL
        End Function

        ''' <summary>
        ''' Lists database names on the instance behind SystemConnectionString in ascending order.
        ''' It returns Nothing when no rows come back, including when ExecuteDatatable returns
        ''' Nothing in shared mode. Errors are rethrown with only their message.
        ''' </summary>
        Public Shared Function GetAllDataBsesFrominstance() As List(Of String)
            Try
                Dim dt As DataTable = ExecuteDatatable("SELECT NAME FROM sys.databases order by NAME asc", [GLOBAL].CONFIG.SystemConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Databases As New List(Of String)
                    For Each oRow As DataRow In dt.Rows
                        Databases.Add(oRow.Item(0).ToString())
                    Next
                    Return Databases
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing

        End Function

        ''' <summary>
        ''' Returns CHARACTER_MAXIMUM_LENGTH, for example 50 for nvarchar(50) and -1 for max types.
        ''' A non-character column gives DBNull.Value, which fails IsNumeric, so the function ends
        ''' without Return and gives 0; an unknown column also gives 0. Names match in every schema,
        ''' and the first row is taken when several tables share the name.
        ''' </summary>
        Public Shared Function GetDBFieldLength(Tablename As String, FieldName As String, ConnectionString As String) As Double
            Dim query As String = "select CHARACTER_MAXIMUM_LENGTH from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @TableName and COLUMN_NAME = @FieldName"
            Dim result As Object
            Using cmd As New SqlCommand(query)
                cmd.Parameters.AddWithValue("@TableName", If(Tablename, String.Empty))
                cmd.Parameters.AddWithValue("@FieldName", If(FieldName, String.Empty))
                result = ExecuteScalar(cmd, ConnectionString)
            End Using

            If result IsNot Nothing AndAlso IsNumeric(result) Then
                Return CDbl(result)
            End If

        End Function

        ''' <summary>
        ''' The format arguments are ordered length, table, field, so (T, Name, 100) gives ALTER
        ''' TABLE T ALTER COLUMN Name NVARCHAR(100). NVARCHAR(n) accepts 1 to 4000, and shrinking
        ''' below the length of existing data fails with a truncation error.
        ''' </summary>
        Public Shared Function ResizeCharacterDBField(Tablename As String, FieldName As String, CharacterLength As Integer, ConnectionString As String) As Boolean
            'ALTER TABLE TABLENAME ALTER COLUMN FIELDNAME NVARCHAR(255)

            Dim query As String = String.Format("ALTER TABLE {1} ALTER COLUMN {2} NVARCHAR({0})", CharacterLength, Tablename, FieldName)
            ExecuteNonQuery(query, ConnectionString)
            Return True
        End Function

        Public Shared Function IsHostAvailable(Server As String, Optional ByVal Timeout As Integer = 5) As Boolean

            ' InstanceName Is always separated from Server using a Backslash
            Try
                If (isip(Server)) Then
                    ' After the first split, the remaining items In the splitted string are the instance names
                    ' So just Get the first array item as address To ping
                    Dim splitted() As String = Server.Split("\"c)
                    Using PingHost As Ping = New Ping()
                        Dim PingReply As PingReply

                        Dim msTimeOut = Timeout * 1000
                        PingReply = PingHost.Send(If(splitted(0).StartsWith("("), "localhost", splitted(0)), msTimeOut)

                        If PingReply Is Nothing Then
                            Throw New Exception("Host must answer ping a in a lowercase time")
                        End If

                        ' A non-success status becomes an exception so the Catch below produces
                        ' the False result.
                        Dim bResp As Boolean = PingReply.Status <> IPStatus.Success
                        If (bResp) Then Throw New Exception("PROCNASA")
                    End Using
                Else
                    Return VerifyDatabaseConnection([GLOBAL].CONFIG.PassConnectionString)
                End If
                Return True
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns True for the exact prefixes (local), (LocalDB) and (Local), for a host part that
        ''' parses as an IP address, or for a name DNS resolves to at least one address. An
        ''' unresolvable name makes GetHostAddresses throw, which gives False. The prefix
        ''' comparisons are case-sensitive, so other spellings go through the IP and DNS checks.
        ''' </summary>
        Private Shared Function isip(ByVal a As String) As Boolean 'comprobado
            Dim ls_ip() As String
            Dim resultado As Boolean

            Try
                ls_ip = a.Split("\"c)

                If ls_ip(0) = "(local)" OrElse ls_ip(0) = "(LocalDB)" Or ls_ip(0) = "(Local)" Then

                    Return True

                Else
                    Dim ip As IPAddress

                    Dim bR As Boolean = IPAddress.TryParse(ls_ip(0), ip)

                    If bR Then
                        resultado = True
                    Else

                        Dim direcciones() As IPAddress = System.Net.Dns.GetHostAddresses(ls_ip(0))

                        If direcciones IsNot Nothing AndAlso direcciones.Length > 0 Then
                            resultado = True
                        End If

                    End If
                End If

                Return resultado
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Gives the finish time of the latest full backup (type D) recorded in msdb for dbName.
        ''' MAX over no rows yields NULL, which maps to DateTime.MinValue.
        ''' Convert.ToDateTime(Nothing), reached in shared mode with an unmatched catalog, also
        ''' gives MinValue, as does any exception, so MinValue covers both "no backup" and "could
        ''' not check".
        ''' </summary>
        Public Shared Function VerifyLastBackup(dbName As String) As DateTime
            Try
                Dim Query As String = "SELECT Max(backup_finish_date) FROM msdb.dbo.backupset where database_name = @dbName and type='D'"
                Dim result As Object
                Using cmd As New SqlCommand(Query)
                    cmd.Parameters.AddWithValue("@dbName", If(dbName, String.Empty))
                    result = ExecuteScalar(cmd, [GLOBAL].CONFIG.SystemConnectionString)
                End Using
                If result Is DBNull.Value Then Return DateTime.MinValue
                Return Convert.ToDateTime(result)
            Catch
                Return DateTime.MinValue
            End Try
        End Function


    End Class
End Namespace
