' Helpers for loading spreadsheet and dBase data: doubling single quotes for SQL literals,
' checking a file's extension and openability, checking that a file exists and getting its size,
' and reading a whole dBase table into a DataTable. QueryDBF builds a Jet OLE DB connection and a
' SELECT, then hands both to FillDataTable. Errors in either are written to the console and give
' Nothing instead of an exception.
Option Strict Off

Imports System.IO
Imports System.Windows.Forms

Namespace eBOOK.DataLayer
Public Class CLS_EXCEL_SUPPORT_DATA

    'Protección de Caracteres
    Public Shared Function sqlEscape(ByVal s As String) As String
        Dim pos As Integer = 0, ss As String
        If s Is Nothing OrElse IsDBNull(s) Then
            Return String.Empty
        Else
            ss = s
        End If

        Do
            pos = ss.IndexOf("'", pos)
            If (pos < 0) Then
                Exit Do
            End If
            ' This leaves two quotes, and the search resumes after both so the added one is not
            ' found again.
            ss = ss.Insert(pos, "'")
            'skip the next one
            pos += 2
        Loop
        Return ss
    End Function


    ''' <summary>
    ''' Case is ignored; only .XLS files are opened to check them, .DBF is accepted unopened, and
    ''' anything else, .XLSX included, is rejected.
    ''' </summary>
    Public Shared Function isValidExcelOrDbfFile(ByVal fileName As String) As Boolean
        Dim ext As String = UCase(Path.GetExtension(fileName))

        If (ext = ".XLS") Then
            ' Retorna True si es Libro de Excel valido, False si otro
            isValidExcelOrDbfFile = IsValidExcelFile(fileName)

        ElseIf (Not ext = ".DBF") Then
            isValidExcelOrDbfFile = False
        Else
            isValidExcelOrDbfFile = True
        End If

    End Function

    Private Shared Function IsValidExcelFile(ByVal fileName As String) As Boolean

        ' Valid means SpreadsheetGear can open the file; any exception gives False.
        Try
            SpreadsheetGear.Factory.GetWorkbookSet()
            SpreadsheetGear.Factory.GetWorkbook(fileName)
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try


    End Function

    ''' <summary>
    ''' A blank name returns True with length 0; a missing file or any exception, such as a Nothing
    ''' name, returns False.
    ''' </summary>
    Public Shared Function ValidaArchivoExista(ByVal fileName As String, ByRef length As Long) As Boolean
        Try
            length = 0
            If fileName.Trim() <> String.Empty Then
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(fileName.Trim())
                If ((fi.Exists) = False) Then
                    Return False
                End If
                length = fi.Length
            End If
            Return True
        Catch
            Return False
        End Try
    End Function
    Public Shared Function QueryDBF(ByVal TablaDBF As String, ByVal path As String) As DataTable

        Dim _DataTable As New DataTable
        Dim sqlQuery As String
        If path.Length = 0 Then

            ' With no folder given, the temp folder under the application directory is used.
            path = My.Application.Info.DirectoryPath + "\temp\"

        End If

        Try

            ' With the dBase IV driver the Data Source is a folder, and the table in the query
            ' names a file in it.
            Dim DbConnection As New OleDb.OleDbConnection("Provider=" & Chr(34) & "Microsoft.Jet.Oledb.4.0" + Chr(34) + ";Data Source=" + Trim(path) + ";Extended Properties=dBase IV;")

            sqlQuery = "SELECT * FROM " + Trim(TablaDBF) + ";"

            _DataTable = FillDataTable(DbConnection, sqlQuery)

            If Not (_DataTable Is Nothing) Then
                _DataTable.TableName = Trim(TablaDBF)
            End If

        Catch ex As Exception
            Console.WriteLine("Error de conexion {0} {1}", ex.Message, Application.ProductName)
            Return Nothing
        End Try

        Return _DataTable

    End Function


    Private Shared Function FillDataTable(sqlConnection As OleDb.OleDbConnection, queryString As String) As DataTable

        Dim _DataTable As New DataTable

        ' If Fill throws, Nothing stays the result; the adapter opens and closes the connection
        ' itself.
        FillDataTable = Nothing

        Try

            Dim dataAdapter As New OleDb.OleDbDataAdapter(queryString, sqlConnection)
            dataAdapter.Fill(_DataTable)

            FillDataTable = _DataTable

        Catch ex As Exception

            Console.WriteLine("Error solicitando datos " + ex.Message)

        End Try

    End Function


End Class
End Namespace
