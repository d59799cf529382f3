' Reads dBASE files through the Jet 4.0 OLE DB provider. TestConnection and the String overloads
' of ExecuteDataTable and GetSchemaTable turn their path argument into a connection string with
' DBFConnectionString. They open a connection for that one call and pass it to the overload that
' takes an open OleDbConnection. ExecuteDataTable first runs a COUNT(*) built from the query
' through ExecuteScalar to set ProgressMaximum, then copies each reader row into a new DataTable
' while raising ProgressValue. Every method catches any failure, writes a message to the console
' and throws a new plain Exception carrying only that message text.
Imports System.Data.OleDb
Imports System.IO
Namespace Common.DataLayer.DataAccess
    Public Class DBF
        ''' <summary>
        ''' Returns True when the connection opens; it never returns False, because any failure to
        ''' open is rethrown as an Exception with the provider's message appended.
        ''' </summary>
        Public Shared Function TestConnection(ByVal MdbFile As String) As Boolean

            Try
                Using Connection As New OleDbConnection(DBFConnectionString(MdbFile))
                    Connection.Open()
                    Connection.Close()

                    Return True
                End Using
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while testing DBF Connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

        End Function

        ''' <summary>
        ''' The argument goes in unchanged as the data source, with the dBASE III extended property;
        ''' no check is made on the path here, so a wrong path is only reported when a caller opens
        ''' the connection.
        ''' </summary>
        Public Shared Function DBFConnectionString(ByVal DBFFullFileName As String) As String
            Try
                Return String.Format("Provider=Microsoft.jet.oledb.4.0;data source={0};Extended Properties=dBASE III;",
                                     DBFFullFileName)
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while testing DBF Connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function


        ''' <summary>
        ''' The first argument is passed through DBFConnectionString, so callers give the dBASE path
        ''' here, not a ready connection string as ExecuteScalar(String, String) expects; the
        ''' connection lives only for this call.
        ''' </summary>
        Public Shared Function ExecuteDataTable(ByVal ConnectionString As String, ByVal Query As String, ByRef ProgressMaximum As Int32, ByRef ProgressValue As Int32) As DataTable
            Dim _ReturnValue As DataTable = Nothing
            Try
                Using _Connection As New OleDbConnection(DBFConnectionString(ConnectionString))
                    _Connection.Open()
                    Dim _DataTable As DataTable = ExecuteDataTable(_Connection, Query, ProgressMaximum, ProgressValue)
                    _Connection.Close()
                    _ReturnValue = _DataTable
                End Using
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while executing DBF connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            Return _ReturnValue
        End Function



        ''' <summary>
        ''' Needs an already open connection, which it leaves open; the count query runs before the
        ''' main query, so the data is read twice, once for COUNT(*) and once for the rows.
        ''' </summary>
        Public Shared Function ExecuteDataTable(ByVal Connection As OleDbConnection, ByVal Query As String, ByRef ProgressMaximum As Int32, ByRef ProgressValue As Int32) As DataTable
            Dim _ReturnValue As DataTable = Nothing
            Try
                Dim _ResultTable As DataTable
                ' The row count reuses everything from the first FROM onward, less a closing ORDER
                ' BY. For example, "SELECT A, B FROM T WHERE X=1 ORDER BY A" becomes "SELECT
                ' COUNT(*) FROM T WHERE X=1".
                Dim _FromPart As String = Mid(Query, InStr(Query.ToUpper(), "FROM"))
                ' InStrRev finds the last ORDER BY and Left keeps the text before it. A query with
                ' no FROM makes InStr return 0, which Mid rejects, so such a query fails here
                ' before the main query runs.
                Dim _OrderPos As Integer = InStrRev(_FromPart.ToUpper(), "ORDER BY")
                If _OrderPos > 0 Then _FromPart = Left(_FromPart, _OrderPos - 1)
                Dim _PlainCountQuery As String = "SELECT COUNT(*) " & _FromPart

                ' Both progress values are ByRef, so the caller's variables hold the count and the
                ' reset value after the call.
                ProgressMaximum = ExecuteScalar(Connection, _PlainCountQuery)
                ProgressValue = 0

                Using _Command As New OleDbCommand(Query, Connection)
                    Using _DataReader As OleDbDataReader = _Command.ExecuteReader()


                    Dim _SchemaTable As DataTable = _DataReader.GetSchemaTable()
                    Dim _NewRow As DataRow
                    Dim _RowValues() As Object
                    If (_SchemaTable IsNot Nothing) AndAlso _SchemaTable.Rows.Count > 0 Then
                        _ResultTable = New DataTable
                        For Each _SchemaRow As DataRow In _SchemaTable.Rows
                            ' Type.GetType resolves the full type name text from the schema's
                            ' DataType entry, such as System.Int32, so each column is typed like
                            ' the reader's field.
                            _ResultTable.Columns.Add(_SchemaRow("ColumnName").ToString(), Type.GetType(_SchemaRow("DataType").ToString()))
                        Next
                    Else
                        ' Reached when the reader reports no columns; the catch below wraps it as
                        ' "Error while executing DBF connection : Invalid query string."
                        Throw New Exception("Invalid query string.")
                    End If
                    If _DataReader.HasRows Then
                        Do While _DataReader.Read()
                            ' Each row raises ProgressValue by one, capped at ProgressMaximum: if
                            ' the count gave 3 but 5 rows arrive, ProgressValue stops at 3.
                            _NewRow = _ResultTable.NewRow()
                            ' A fresh array per row, sized to the column count, so GetValues fills
                            ' exactly one value per column.
                            ReDim _RowValues(_ResultTable.Columns.Count - 1)
                            _DataReader.GetValues(_RowValues)
                            _NewRow.ItemArray = _RowValues
                            _ResultTable.Rows.Add(_NewRow)
                            'Increase progress'
                            If ProgressValue < ProgressMaximum Then ProgressValue += 1
                        Loop
                    End If
                    _DataReader.Close()
                    End Using
                End Using
                _ReturnValue = _ResultTable
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while executing DBF connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

            Return _ReturnValue
        End Function

        ''' <summary>
        ''' Unlike the other String overloads in this class, the argument is used as a full OLE DB
        ''' connection string and is not passed through DBFConnectionString.
        ''' </summary>
        Public Shared Function ExecuteScalar(ByVal ConnectionString As String, ByVal Query As String) As Int32
            Dim _ReturnValue As Int32 = 0
            Try
                Using _Connection As New OleDbConnection(ConnectionString)
                    _Connection.Open()
                    Dim _DataTable As Int32 = ExecuteScalar(_Connection, Query)
                    _Connection.Close()
                    _ReturnValue = _DataTable
                End Using
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while executing DBF connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            Return _ReturnValue
        End Function

        Public Shared Function ExecuteScalar(ByVal Connection As OleDbConnection, ByVal Query As String) As Int32
            Dim _ReturnValue As Int32 = 0
            Try
                Using _Command As New OleDbCommand(Query, Connection)
                    ' The scalar is converted to Int32; a DBNull result or text that is not a
                    ' number fails the conversion and is rethrown with the message below, while
                    ' COUNT(*) always yields a number.
                    Dim _Count As Int32 = CType(_Command.ExecuteScalar(), Integer)
                    _ReturnValue = _Count
                End Using
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while executing DBF connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

            Return _ReturnValue
        End Function

        ''' <summary>
        ''' Checks only the extension, in any letter case, without opening or finding the file; for
        ''' anything other than .DBF no Return runs, so the function gives its default value False.
        ''' </summary>
        Public Shared Function IsValidDBFFile(ByVal FileFullName As String) As Boolean
            Try
                Dim _Extension As String = UCase(Path.GetExtension(FileFullName))
                Dim _IsDbfExtension As Boolean = (_Extension = ".DBF")
                If _IsDbfExtension Then Return True
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while checking DBF file validity : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' Executes the query on the open connection only to read the reader's column metadata; the
        ''' reader is disposed before the schema table is returned, and the connection stays open.
        ''' </summary>
        Public Shared Function GetSchemaTable(ByVal Connection As OleDbConnection, ByVal Query As String) As DataTable
            Dim _ReturnValue As DataTable = Nothing
            Try
                Using _Command As New OleDbCommand(Query, Connection)
                    Using _Datareader As OleDbDataReader = _Command.ExecuteReader
                        _ReturnValue = _Datareader.GetSchemaTable
                    End Using
                End Using
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while Skema in DBF : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

            Return _ReturnValue
        End Function

        ''' <summary>
        ''' Opens a connection on the dBASE path for this one call and delegates to the
        ''' open-connection overload.
        ''' </summary>
        Public Shared Function GetSchemaTable(ByVal DBFPath As String, ByVal Query As String) As DataTable
            Dim _ReturnValue As DataTable = Nothing
            Try
                Using _Connection As New OleDbConnection(DBFConnectionString(DBFPath))
                    _Connection.Open()
                    Dim _DataTable As DataTable = GetSchemaTable(_Connection, Query)
                    _Connection.Close()
                    _ReturnValue = _DataTable
                End Using
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while Skema in DBF : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            Return _ReturnValue
        End Function
    End Class
End Namespace
