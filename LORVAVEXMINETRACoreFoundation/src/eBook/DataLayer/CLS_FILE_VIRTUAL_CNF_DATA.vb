Imports LORVAVEX.EVRERA.DataAccess
Imports System.Windows.Forms

Namespace eBOOK.DataLayer
''' <summary>
''' Column import settings of one book. The arrays are parallel: index i in IncludeColumn,
''' ColumnName, ColumnType, KeyColumn and OriginalName describes the same column.
''' </summary>
Public Class CLS_FILE_VIRTUAL_CNF_DATA
    ''' <summary>
    ''' The shared initializer runs before the class is first used, so every constructor and method
    ''' takes CONN_STRING_BOOK from this one object and reads or writes through the same connection
    ''' string.
    ''' </summary>
    Shared CONFIG As PROCNASA.BusinessLayer.CLS_Config99 = LORVAVEX.EVRERA.GLOBAL.CONFIG

#Region " Variables Locales "
    ''' <summary>
    ''' Both names start empty. A loading constructor fills them, trimmed, from the first matching
    ''' row only.
    ''' </summary>
    Private strsheet As String
    Private strBookname As String

    ''' <summary>
    ''' Each entry is the include flag of one column. The BookId constructor counts only the exact
    ''' value "X" as included, and saveConf takes its row count from this array's length.
    ''' </summary>
    Private strIncludeColumn() As String

    Private strColumnType() As String
    Private strColumnName() As String
    Private strKeyColumn() As String
    Private strOriginalName() As String

    ''' <summary>
    ''' These are positions into the parallel arrays. The parameterless constructor never assigns
    ''' it, and a load with no rows leaves it unassigned, so it is Nothing and reading its Length
    ''' throws.
    ''' </summary>
    Private idxColumnCode() As Integer

    ''' <summary>
    ''' -1 means no configuration was loaded. The loading constructors replace it only when at least
    ''' one row matched.
    ''' </summary>
    Private Idbook As Integer
    Private Idtemplate As Integer
    Private VersionDb As Integer


    ''' <summary>
    ''' This keeps Date's default value, 1/1/0001, unless a load finds a non-null last_Import_Date.
    ''' </summary>
    Private Importdate As Date

    Private ImportfileName As String

#End Region

    ''' <summary>
    ''' Each array gets one element holding Nothing, so its Length is 1, not 0, until a caller
    ''' assigns real arrays through the properties. Book and template stay -1 until set.
    ''' </summary>
    Public Sub New()

        Me.strsheet = String.Empty
        Me.strBookname = String.Empty

        ReDim strIncludeColumn(0)
        ReDim strColumnName(0)
        ReDim strColumnType(0)
        ReDim strKeyColumn(0)
        ReDim strOriginalName(0)

        Idbook = -1
        Idtemplate = -1
        VersionDb = 1

    End Sub

#Region " New "

    ''' <summary>
    ''' This loads only rows that match the book code, the template code and the book name at
    ''' version 1. Single quotes in the name are doubled so an apostrophe stays inside the SQL
    ''' literal. Any exception is shown in a message box and swallowed, so the object can be left
    ''' with defaults or partly filled.
    ''' </summary>
    Public Sub New(ByVal bookCode As Integer, _
                ByVal templatecode As Integer, _
                ByVal bookname As String)

        Dim dt2Read As DataSet
        Dim totRows As Integer, i As Integer, cont As Integer = 0

        Dim objData As New CLS_SQL_DATA(CONFIG.CONN_STRING_BOOK)
        Dim strSQL As String
        dt2Read = New DataSet("dtReadCampos")

        Me.strsheet = String.Empty
        Me.strBookname = String.Empty

        ReDim strIncludeColumn(0)
        ReDim strColumnName(0)
        ReDim strColumnType(0)
        ReDim strKeyColumn(0)
        ReDim strOriginalName(0)

        Idbook = -1
        Idtemplate = -1
        VersionDb = 1


        Try

            '--  Get header of columns read
            strSQL = _
                "select * from cca_file_virtual_cnf_data_loc where " & _
                "version_id = 1 and " & _
                "book_id = " & CStr(bookCode) & " and template_id    = " & CStr(templatecode) & " and book_name = '" & Replace(bookname, "'", "''") & "' order by id "

            objData.SetDataAdapter_(strSQL)
            ' The rows land in a table named dtReadCampos, which is the name every later lookup in
            ' this constructor uses.
            objData.DataAdapter.Fill(dt2Read, "dtReadCampos")
            totRows = dt2Read.Tables("dtReadCampos").Rows.Count
            ' With no matching rows all fields keep their defaults and ColumnCode stays Nothing.
            If totRows > 0 Then
                Me.strsheet = dt2Read.Tables("dtReadCampos").Rows(0).Item("workSheet_name").ToString().Trim()
                Me.strBookname = dt2Read.Tables("dtReadCampos").Rows(0).Item("book_name").ToString().Trim()
                ' The ids are copied from the arguments rather than read from the row, since the
                ' query already filtered on them.
                Me.Idbook = bookCode
                Me.Idtemplate = templatecode
                ' A null date keeps the default date and a null file name becomes an empty
                ' string.
                If Not IsDBNull(dt2Read.Tables("dtReadCampos").Rows(0).Item("last_Import_Date")) Then Me.Importdate = CDate(dt2Read.Tables("dtReadCampos").Rows(0).Item("last_Import_Date"))
                Me.ImportfileName = dt2Read.Tables("dtReadCampos").Rows(0).Item("last_File_Imported").ToString()
                ' The arrays are resized to exactly totRows, which drops the single placeholder
                ' element set above. For 4 rows the last index is 3.
                ReDim strIncludeColumn(totRows - 1)
                ReDim strColumnName(totRows - 1)
                ReDim strColumnType(totRows - 1)
                ReDim strKeyColumn(totRows - 1)
                ReDim strOriginalName(totRows - 1)
                ' Rows arrive ordered by id, so array position follows that order. Sheet, name,
                ' date and file come from the first row only.
                For i = 1 To totRows

                    ' CStr on a DBNull field throws. The catch then ends the load with earlier
                    ' positions filled and later ones left Nothing.
                    strIncludeColumn(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Include_col"))

                    strColumnName(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Column_col"))

                    strColumnType(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Type_col"))

                    strKeyColumn(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Key_col"))

                    strOriginalName(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("original_col"))

                Next

                cont = 0

                ' Unlike the BookId constructor, every row is listed here whether included or not.
                ' For three rows ColumnCode is {0, 1, 2}.
                For i = 1 To totRows

                    ' ReDim Preserve grows the array by one element and keeps its contents on each
                    ' pass, so after the loop it holds 0 through totRows-1.
                    ReDim Preserve idxColumnCode(cont)

                    idxColumnCode(cont) = i - 1

                    cont += 1

                Next


            End If
        Catch ex As Exception
            ' The failure only reaches the user. The constructor still returns normally, and the
            ' caller gets no other sign that the load failed.
            MessageBox.Show("Problemas al leer informacion de configuracion:" + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' This loads every version-1 row for the book, whatever its template or book name. The
    ''' template, sheet and name come from the lowest-id row. If rows of several templates share the
    ''' book id, the arrays mix all of them while templateCode names only the first.
    ''' </summary>
    Public Sub New(ByVal BookId As Integer)

        Dim dt2Read As DataSet
        Dim totRows As Integer, i As Integer, cont As Integer = 0

        Dim objData As New CLS_SQL_DATA(CONFIG.CONN_STRING_BOOK)
        Dim strSQL As String
        dt2Read = New DataSet("dtReadCampos")

        Me.strsheet = String.Empty
        Me.strBookname = String.Empty

        ReDim strIncludeColumn(0)

        ReDim strColumnName(0)

        ReDim strColumnType(0)

        ReDim strKeyColumn(0)

        ReDim strOriginalName(0)

        Idbook = -1
        Idtemplate = -1
        VersionDb = 1

        Try
            '--  Get header of columns read
            strSQL = _
                "select * from cca_file_virtual_cnf_data_loc where " & _
                "version_id = 1 and " & _
                "Book_Id    = " & CStr(BookId) & " order by id "

            objData.SetDataAdapter_(strSQL)
            objData.DataAdapter.Fill(dt2Read, "dtReadCampos")
            totRows = dt2Read.Tables("dtReadCampos").Rows.Count
            If totRows > 0 Then
                Me.strsheet = dt2Read.Tables("dtReadCampos").Rows(0).Item("workSheet_name").ToString().Trim()
                Me.strBookname = dt2Read.Tables("dtReadCampos").Rows(0).Item("book_name").ToString().Trim()
                Me.Idbook = BookId
                ' CInt on a null template_id throws. Sheet and book name are already set by then,
                ' and the arrays still hold their single placeholder.
                Me.Idtemplate = CInt(dt2Read.Tables("dtReadCampos").Rows(0).Item("template_id"))
                ' A null date is handled the same way as in the other constructor: it keeps the
                ' default.
                If Not IsDBNull(dt2Read.Tables("dtReadCampos").Rows(0).Item("last_Import_Date")) Then Me.Importdate = CDate(dt2Read.Tables("dtReadCampos").Rows(0).Item("last_Import_Date"))
                Me.ImportfileName = dt2Read.Tables("dtReadCampos").Rows(0).Item("last_File_Imported").ToString()
                ReDim strIncludeColumn(totRows - 1)
                ReDim strColumnName(totRows - 1)
                ReDim strColumnType(totRows - 1)
                ReDim strKeyColumn(totRows - 1)
                ReDim strOriginalName(totRows - 1)
                For i = 1 To totRows

                    strIncludeColumn(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Include_col"))

                    strColumnName(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Column_col"))

                    strColumnType(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Type_col"))

                    strKeyColumn(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("Key_col"))

                    strOriginalName(i - 1) = CStr(dt2Read.Tables("dtReadCampos").Rows(i - 1).Item("original_col"))

                Next

                cont = 0

                For i = 1 To totRows

                    ' Only rows whose flag equals "X" are indexed. For flags "X", "", "X"
                    ' ColumnCode is {0, 2}. If no row has "X", ColumnCode stays Nothing.
                    If (Me.strIncludeColumn(i - 1) = "X") Then

                        ReDim Preserve idxColumnCode(cont)

                        idxColumnCode(cont) = i - 1

                        cont += 1

                    End If

                Next


            End If
        Catch ex As Exception
            MessageBox.Show("Problemas al leer informacion de configuracion:" + ex.Message)
        End Try
    End Sub

#End Region

#Region " Get/Set "

    ''' <summary>
    ''' Setting this only changes the value in memory.
    ''' </summary>
    Public Property lastImportDate() As Date
        Get
            lastImportDate = Me.Importdate
        End Get
        Set(ByVal Value As Date)
            Me.Importdate = Value
        End Set
    End Property


    Public Property lastFileImported() As String
        Get
            lastFileImported = Me.ImportfileName
        End Get
        Set(ByVal Value As String)
            Me.ImportfileName = Value
        End Set
    End Property

    ''' <summary>
    ''' bookCode, templateCode and BookName all feed saveConf's delete filter and its inserts. If
    ''' one of them is changed before saving, the rows go under the new key and the rows loaded
    ''' under the old key stay in place.
    ''' </summary>
    Public Property bookCode() As Integer
        Get
            bookCode = Me.Idbook
        End Get
        Set(ByVal Value As Integer)
            Me.Idbook = Value
        End Set
    End Property

    Public Property templateCode() As Integer
        Get
            templateCode = Me.Idtemplate
        End Get
        Set(ByVal Value As Integer)
            Me.Idtemplate = Value
        End Set
    End Property

    Public Property WorkSheetName() As String
        Get
            WorkSheetName = Me.strsheet
        End Get
        Set(ByVal value As String)
            Me.strsheet = value
        End Set
    End Property

    Public Property BookName() As String
        Get
            BookName = Me.strBookname
        End Get
        Set(ByVal value As String)
            Me.strBookname = value
        End Set
    End Property

    ''' <summary>
    ''' The array getters and setters hand over the same array object, so changes made by a caller
    ''' change this object's settings.
    ''' </summary>
    Public Property IncludeColumn() As String()
        Get
            IncludeColumn = Me.strIncludeColumn
        End Get
        Set(ByVal value() As String)
            Me.strIncludeColumn = value
        End Set
    End Property

    Public Property KeyColumn() As String()
        Get
            KeyColumn = Me.strKeyColumn
        End Get
        Set(ByVal value() As String)
            Me.strKeyColumn = value
        End Set
    End Property

    Public Property ColumnName() As String()
        Get
            ColumnName = Me.strColumnName
        End Get
        Set(ByVal value() As String)
            Me.strColumnName = value
        End Set
    End Property

    Public Property OriginalName() As String()
        Get
            OriginalName = Me.strOriginalName
        End Get
        Set(ByVal value() As String)
            Me.strOriginalName = value
        End Set
    End Property

    Public Property ColumnType() As String()
        Get
            ColumnType = Me.strColumnType
        End Get
        Set(ByVal value() As String)
            Me.strColumnType = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing rebuilds this when IncludeColumn changes. Flags edited after loading leave these
    ''' positions describing the old flags until the object is loaded again.
    ''' </summary>
    Public Property ColumnCode() As Integer()
        Get
            ColumnCode = Me.idxColumnCode
        End Get
        Set(ByVal value() As Integer)
            Me.idxColumnCode = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Builds one delete and one insert per array element into a single string. For three columns
    ''' the string holds one delete and three inserts. A failure only shows a message box, and the
    ''' method returns normally either way.
    ''' </summary>
    Public Sub saveConf()
        Dim strSql As String, literal_insert As String, i As Integer

        Try
            ' The delete uses the same filter as the three-argument constructor (book, template,
            ' book name, version 1), so saving replaces exactly the rows that constructor loads.
            strSql = _
                "delete from cca_file_virtual_cnf_data_loc where " & _
                "Book_Id    = " & CStr(Me.Idbook) & " and version_id = 1 and template_id = " & CStr(Me.Idtemplate) & " and book_name = '" & Replace(Me.strBookname, "'", "''") & "';"

            ' The VALUES part built in the loop follows this column order: book, template, sheet,
            ' book name, date, file, the five per-column values, then version 1. Sheet, book name
            ' and file repeat on every row, which matches the constructors reading them from the
            ' first row only.
            literal_insert = "insert into cca_file_virtual_cnf_data_loc (BOOK_ID, TEMPLATE_ID, WORKSHEET_NAME, BOOK_NAME, LAST_IMPORT_DATE, LAST_FILE_IMPORTED, " & _
                             "INCLUDE_COL, COLUMN_COL, TYPE_COL, KEY_COL, ORIGINAL_COL, VERSION_ID) VALUES ("

            ' The row count comes from IncludeColumn. The other four arrays must be at least as
            ' long, or indexing throws and nothing is executed.
            For i = 1 To strIncludeColumn.Length
                ' LAST_IMPORT_DATE is always stored as SYSDATE. The lastImportDate property is
                ' never written.
                strSql = strSql + literal_insert + CStr(Me.Idbook) + "," + CStr(Me.Idtemplate) + ",'" + _
                    Replace(Me.strsheet, "'", "''") + "','" + Replace(Me.strBookname, "'", "''") + "',SYSDATE,'" + Replace(Me.ImportfileName, "'", "''") + "','" + _
                    Replace(Me.strIncludeColumn(i - 1), "'", "''") + "','" + Replace(Me.strColumnName(i - 1), "'", "''") + "','" + _
                    Replace(Me.strColumnType(i - 1), "'", "''") + "','" + Replace(Me.strKeyColumn(i - 1), "'", "''") + "','" + _
                    Replace(Me.strOriginalName(i - 1), "'", "''") + "',1);"
            Next


            ' The delete and all inserts go out as one statement string joined by semicolons.
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)

        Catch ex As Exception
            MessageBox.Show("Problem in Saving: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the shared table without the _loc suffix. It returns Nothing after showing a message
    ''' when the query fails.
    ''' </summary>
    Public Shared Function getConfigInfo(ByVal templateId As Integer) As DataTable

        ' Rows are filtered by template only, with no version filter, and ordered by ID so
        ' positions follow insertion order.
        Try
            Dim sSql As String = _
                    "Select * From cca_file_virtual_cnf_data " & _
                    " where template_id = " & CStr(templateId) & " order by ID"
            getConfigInfo = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sSql, CONFIG.CONN_STRING_BOOK)

        Catch ex As Exception
            ' The product name of the running application is the message box caption.
            MessageBox.Show("Problemas seleccionando datos " & ex.Message, Application.ProductName)
            getConfigInfo = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 on success and -1 when dt is Nothing or the save fails. An empty dt runs only the
    ''' delete and clears the template.
    ''' </summary>
    Public Shared Function replaceConfigInfo(ByVal templateId As Integer, ByVal dt As DataTable) As Integer

        Dim sSql As String, insert As String, i As Integer

        Dim totRows As Integer

        Try

            ' The check comes before any SQL is built, so a Nothing table leaves the stored rows
            ' untouched.
            If IsNothing(dt) Then
                Return -1
            End If

            ' This deletes every row of the template whatever its version, while the inserts below
            ' write version 0. Rows of other versions are therefore removed and not replaced.
            sSql = "delete from cca_file_virtual_cnf_data where template_id = " & CStr(templateId) & ";"

            ' Book id, key and original-name columns are not in this list, so they are not written
            ' here. The creator and updater columns take the SQL expression user, and both dates
            ' take SYSDATE.
            insert = "insert into cca_file_virtual_cnf_data (TEMPLATE_ID, workSheet_name, LAST_FILE_IMPORTED, INCLUDE_COL," & _
                                                            "Column_col,TYPE_COL,VERSION_ID,CREATION_DATE," & _
                                                            "CREATED_BY,LAST_UPDATE_DATE,LAST_UPDATED_BY)"

            ' A table with zero rows leaves only the delete in sSql, so the template ends up with
            ' no rows.
            totRows = dt.Rows.Count

            For i = 1 To totRows

                ' dt must have the columns workSheet_name, last_File_Imported, Include_col,
                ' Column_col and Type_col. A missing column throws and the result is -1. Values
                ' are trimmed before storing.
                sSql = sSql + insert + "VALUES (" & CStr(templateId) & ",'" & Replace(dt.Rows(i - 1).Item("workSheet_name").ToString().Trim(), "'", "''") & "','" & _
                        Replace(dt.Rows(i - 1).Item("last_File_Imported").ToString().Trim(), "'", "''") & "','" & _
                        Replace(dt.Rows(i - 1).Item("Include_col").ToString().Trim(), "'", "''") & "','" & _
                        Replace(dt.Rows(i - 1).Item("Column_col").ToString().Trim(), "'", "''") & "','" & _
                        Replace(dt.Rows(i - 1).Item("Type_col").ToString().Trim(), "'", "''") & "',0,SYSDATE," & _
                        "user, SYSDATE, user); "

            Next

            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sSql, CONFIG.CONN_STRING_BOOK)
            ' 0 is returned only after the combined delete-and-insert string runs without an
            ' exception.
            replaceConfigInfo = 0

        Catch ex As Exception
            MessageBox.Show("Problema salvando la informacion " & ex.Message)
            ' Any exception, including a missing column in dt, gives -1 after the message. The
            ' caller cannot tell which of these causes it was from the return value alone.
            replaceConfigInfo = -1
        End Try


    End Function

#End Region

End Class
End Namespace
