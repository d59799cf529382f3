' Reads Microsoft Access .mdb databases through the Jet 4.0 OLE DB provider with a database
' password. AccessConnectionString builds the connection string used by TestConnection,
' GetTableCatalog and GetTop100DataTable. The String overloads of ExecuteDataTable and
' ExecuteScalar instead take a finished connection string, open it for one call and delegate to
' the overloads that take an open OleDbConnection. GetTableCatalog lists user tables, while
' GetTop100DataTable and ExecuteDataTable copy reader rows into a new DataTable and update ByRef
' progress values. Each method logs failures to the console and rethrows them as a new plain
' Exception, except the row count in ExecuteDataTable, whose failure is ignored.
#Region "Option Statements"

Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports Statements"
Imports System.Data.OleDb
Imports System.IO
#End Region

Namespace Common.DataLayer.DataAccess
    Public Class MSAccess

        ''' <summary>
        ''' Either returns True or throws; a failure to open, such as a missing file or a wrong
        ''' password, surfaces as an Exception whose message starts with the prefix below.
        ''' </summary>
        Public Shared Function TestConnection(ByVal MdbFile As String, ByVal Password As String) As Boolean
            Try
                Using Connection As New OleDbConnection(AccessConnectionString(MdbFile, Password))

                    Connection.Open()
                    Connection.Close()

                    Return True
                End Using
            Catch ex As Exception
                Dim _Message As String = "Error while testing Access Connection : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' Persist Security Info=False keeps the password out of the ConnectionString property once
        ''' the connection is open; the password text is inserted as given.
        ''' </summary>
        Public Shared Function AccessConnectionString(ByVal MdbFile As String, ByVal Password As String) As String
            Try
                Return String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source={0};Jet OLEDB:Database Password={1}",
                                     MdbFile, Password)
            Catch ex As Exception
                Dim _Message As String = String.Format("Error while testing DBF Connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

        End Function

        Public Shared Function GetTableCatalog(ByVal MdbFile As String, ByVal Password As String) As List(Of String)
            ' Four restriction slots for the OLE DB Tables schema: catalog, schema, table name and
            ' table type; only the type slot is set, below.
            Dim _SchemaInformation(3) As String
            Dim _Connection As OleDbConnection = Nothing
            Dim _SchemaTable As DataTable = Nothing
            Dim _TableCatalog As List(Of String) = Nothing
            Try
                Dim _ConnectionString As String = AccessConnectionString(MdbFile, Password)

                _Connection = New OleDbConnection(_ConnectionString)
                Using _Connection
                    _Connection.Open()
                    ' Restricting TABLE_TYPE to TABLE leaves out views and system tables.
                    _SchemaInformation(3) = "TABLE"
                    _SchemaTable = _Connection.GetSchema("TABLES", _SchemaInformation)

                    ' With no matching tables the method returns Nothing rather than an empty
                    ' list, so callers must check for Nothing.
                    If _SchemaTable IsNot Nothing AndAlso _SchemaTable.Rows.Count > 0 Then
                        _TableCatalog = New List(Of String)
                        For Each _SchemaRow As DataRow In _SchemaTable.Rows
                            ' Names are trimmed of surrounding spaces and kept in the order the
                            ' schema table lists them.
                            _TableCatalog.Add(_SchemaRow("TABLE_NAME").ToString.Trim)
                        Next
                        ' Returning inside Using still disposes the connection, so the Close below
                        ' runs only on the empty path.
                        Return _TableCatalog
                    End If
                    _Connection.Close()
                    _Connection = Nothing

                End Using

            Catch ex As Exception
                Dim _Message As String = "Error while getting Table Catalog from MDB : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            Return _TableCatalog
        End Function


        ''' <summary>
        ''' ProgressMaximum is fixed at 100 to match TOP 100 rather than counted, so for a table
        ''' with 30 rows ProgressValue ends at 30 and never reaches the maximum.
        ''' </summary>
        Public Shared Function GetTop100DataTable(ByVal MdbFile As String, ByVal Password As String, ByVal TableName As String, ByRef ProgressMaximum As Int32, ByRef ProgressValue As Int32) As DataTable
            Dim _DataTable As DataTable = Nothing

            Try
                Dim _ResultTable As DataTable
                Using _Connection As New OleDbConnection(AccessConnectionString(MdbFile, Password))
                    _Connection.Open()
                    ProgressMaximum = 100
                    ProgressValue = 0

                    ' The table name is bracket-quoted with each ] doubled, so My]Table becomes
                    ' [My]]Table] and cannot end the bracket early.
                    Dim _SQLString As String = "SELECT TOP 100 * FROM [" & TableName.Replace("]", "]]") & "]"

                    Using _Command As New OleDbCommand(_SQLString, _Connection)
                        ' CloseConnection makes closing the reader also close the connection; the
                        ' surrounding Using disposes the connection in any case.
                        Dim _DataReader As OleDbDataReader = _Command.ExecuteReader(CommandBehavior.CloseConnection)
                        Dim _SchemaTable As DataTable = _DataReader.GetSchemaTable
                        Dim _NewRow As DataRow
                        Dim _RowValues() As Object

                        If _SchemaTable IsNot Nothing AndAlso _SchemaTable.Rows.Count > 0 Then
                            _ResultTable = New DataTable
                            For Each _SchemaRow As DataRow In _SchemaTable.Rows
                                _ResultTable.Columns.Add(_SchemaRow("ColumnName").ToString(), Type.GetType(_SchemaRow("DataType").ToString()))
                            Next
                        Else
                            ' Wrapped by the catch below, the message names the table, such as
                            ' "Error while getting Top 100 rows from Orders : Invalid query
                            ' string."
                            Throw New Exception("Invalid query string.")
                        End If

                        If _DataReader.HasRows Then
                            Do While _DataReader.Read()
                                _NewRow = _ResultTable.NewRow()
                                ' A fresh array per row, sized to the column count, receives
                                ' exactly one value per column from GetValues.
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
                _DataTable = _ResultTable
                Return _DataTable
            Catch ex As Exception
                Dim _Message As String = "Error while getting Top 100 rows from " & TableName & " : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' The string is used directly as a connection string, for example one built by
        ''' AccessConnectionString; the connection is closed when the call ends.
        ''' </summary>
        Public Shared Function ExecuteDataTable(ByVal ConnectionString As String, ByVal Query As String, ByRef ProgressMaximum As Int32, ByRef ProgressValue As Int32) As DataTable
            Dim _ReturnValue As DataTable = Nothing
            Try
                Using _Connection As New OleDbConnection(ConnectionString)
                    _Connection.Open()
                    Dim _DataTable As DataTable = ExecuteDataTable(_Connection, Query, ProgressMaximum, ProgressValue)
                    _Connection.Close()
                    _ReturnValue = _DataTable
                End Using
            Catch ex As Exception
                Dim _Message As String = "Error while executing Access connection : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            Return _ReturnValue
        End Function

        ''' <summary>
        ''' Needs an open connection and leaves it open; the count query and the main query both run
        ''' on it.
        ''' </summary>
        Public Shared Function ExecuteDataTable(ByVal Connection As OleDbConnection, ByVal Query As String, ByRef ProgressMaximum As Int32, ByRef ProgressValue As Int32) As DataTable
            Dim _ReturnValue As DataTable = Nothing

            Try
                Dim _ResultTable As DataTable
                Try
                    ' Counts from the first FROM to the end of the query, keeping any ORDER BY:
                    ' SELECT A FROM T ORDER BY A becomes SELECT COUNT(*) FROM T ORDER BY A.
                    Dim _PlainCountQuery As String = String.Format("SELECT COUNT(*) {0}", Mid(Query, InStr(Query.ToUpper(), "FROM")))

                    ' If the count fails for any reason, ExecuteScalar still writes its console
                    ' message, but the empty catch drops the error: both progress values keep what
                    ' the caller passed in, and the rows are still read.
                    ProgressMaximum = ExecuteScalar(Connection, _PlainCountQuery)
                    ProgressValue = 0
                Catch ex As Exception
                End Try


                Using _Command As New OleDbCommand(Query, Connection)
                    Using _DataReader As OleDbDataReader = _Command.ExecuteReader()
                    Dim _SchemaTable As DataTable = _DataReader.GetSchemaTable()
                    Dim _NewRow As DataRow
                    Dim _RowValues() As Object
                    If (_SchemaTable IsNot Nothing) AndAlso _SchemaTable.Rows.Count > 0 Then
                        _ResultTable = New DataTable
                        For Each _SchemaRow As DataRow In _SchemaTable.Rows
                            ' Each column takes the reader's name and the type resolved from the
                            ' full name in the schema's DataType entry.
                            _ResultTable.Columns.Add(_SchemaRow("ColumnName").ToString(), Type.GetType(_SchemaRow("DataType").ToString()))
                        Next
                    Else
                        ' Wrapped by the outer catch as "Error while executing Access connection :
                        ' Invalid query string."
                        Throw New Exception("Invalid query string.")
                    End If
                    If _DataReader.HasRows Then
                        ' ProgressValue rises by one per row but never past ProgressMaximum; if
                        ' the count failed and the caller passed a maximum of 0, it does not move.
                        Do While _DataReader.Read()
                            _NewRow = _ResultTable.NewRow()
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
                Dim _Message As String = String.Format("Error while executing Access connection : {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

            Return _ReturnValue
        End Function

        ''' <summary>
        ''' Takes a finished connection string, opens it for this one query and closes it afterward.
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
                Dim _Message As String = "Error while executing Access connection : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            Return _ReturnValue
        End Function

        Public Shared Function ExecuteScalar(ByVal Connection As OleDbConnection, ByVal Query As String) As Int32
            Dim _ReturnValue As Int32 = 0
            Try
                Using _Command As New OleDbCommand(Query, Connection)
                    ' Conversion to Int32 fails on a DBNull result or on text that is not a
                    ' number, and that failure is rethrown with the prefix below.
                    Dim _Count As Int32 = CType(_Command.ExecuteScalar(), Integer)
                    _ReturnValue = _Count
                End Using
            Catch ex As Exception
                Dim _Message As String = "Error while executing Access connection : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try

            Return _ReturnValue
        End Function

        ''' <summary>
        ''' Matches only the .mdb extension in any letter case, so .accdb and every other name fall
        ''' through to the default False; the file is not opened or checked to exist.
        ''' </summary>
        Public Shared Function IsValidMSAccessFile(ByVal FileFullName As String) As Boolean
            Try
                Dim _Extension As String = UCase(Path.GetExtension(FileFullName))
                Dim _IsMdbExtension As Boolean = (_Extension = ".MDB")

                If _IsMdbExtension Then Return True
            Catch ex As Exception
                Dim _Message As String = "Error while checking DBF file validity : " & ex.Message
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

    End Class

End Namespace
