' Reads all rows of a dBASE table into a DataTable through the Jet OLE DB provider. QueryDBF
' builds the connection and query, and GetTsql fills the table; either one writes the error to the
' console and returns Nothing on failure.
Imports System.Data.OleDb
Namespace eBook.DataLayer
    Public Class CLS_DBFQUERY
        Public Shared Function QueryDBF(ByVal TablaDBF As String, ByVal path As String) As DataTable
            Dim myDbfConnection As OleDbConnection
            Dim connStr As String
            Dim Salida As New DataTable
            ' An empty path falls back to the root of drive C.
            If path.Length = 0 Then
                path = "C:\"
            End If
            Try
                ' Data Source is a folder, and each dBASE file in it is queried as a table by
                ' name.
                myDbfConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Trim(path) & ";Extended Properties=DBASE IV;")
                connStr = "SELECT * FROM " & Trim(TablaDBF) & ""
                Salida = GetTsql(myDbfConnection, connStr)
                ' GetTsql returns Nothing on failure, so the table name is set only on success.
                If Salida IsNot Nothing Then Salida.TableName = Trim(TablaDBF)
                Return Salida
            Catch e As Exception
                Console.WriteLine("Error: " & e.Message)
                Return Nothing
            End Try

        End Function

        Private Shared Function GetTsql(dbfConnection As OleDbConnection, pSQL As String) As DataTable
            Dim Salida As New DataTable
            Try
                Dim tmpAdapter As OleDbDataAdapter = New OleDbDataAdapter(pSQL, dbfConnection)
                ' Fill opens a closed connection itself and closes it again, so no explicit Open
                ' is needed.
                tmpAdapter.Fill(Salida)
                Return Salida
            Catch dbfException As Exception
                Console.WriteLine("Error: " & dbfException.Message)
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
