' Holds the Excel import column settings of a template, stored in CNF_EXCEL_IMPORT as one row per
' column with an include flag, a name and a type, plus the sheet name, the book name and the last
' file imported. The constructors read the rows of one template and book into three parallel
' arrays in NUM_COLUMNA_EI order, then derive ColumnCode as the positions of the included columns.
' saveConf writes the instance back as one batch: a delete of the matching rows, then one insert
' per array slot. The shared functions read, or wholly replace, every row of a template as a
' DataTable. Errors are shown in a message box and not rethrown, so callers see defaults or
' Nothing instead of an exception.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Namespace eBook.BusinessLayer
Public Class CLS_EXCEL_IMPORT_CNF

#Region " Atributos "
    ''' <summary>
    ''' Set only by the constructors from FECHA_ULTIMA_CARGA; saveConf's insert has no date column,
    ''' so this value is not written back.
    ''' </summary>
    Private _lastImportDate As Date
    Private _lastFileImported As String
    Private _bookCode As Integer
    Private _templateCode As Integer
    Private _importStatus As Integer
    Private _workSheetName As String
    Private _bookName As String
    ''' <summary>
    ''' _IncludeColumn, _columnName and _columnType are parallel: slot k of each describes the same
    ''' column, the k-th in NUM_COLUMNA_EI order, and saveConf indexes all three with one counter.
    ''' </summary>
    Private _IncludeColumn() As String
    Private _columnName() As String
    Private _columnType() As String
    ''' <summary>
    ''' Ascending slot numbers of the columns whose INCLUIR text equals "True" exactly. The
    ''' parameterless constructor never sets it, and it stays Nothing when no loaded row is "True".
    ''' </summary>
    Private _ColumnCode() As Integer
#End Region

#Region " Constructores "
    ''' <summary>
    ''' Starts with one-element arrays holding Nothing, and with -1 codes that mark nothing as
    ''' loaded. saveConf on such an instance inserts one row of empty strings, because SqlText turns
    ''' Nothing into an empty string.
    ''' </summary>
    Public Sub New()
        Me._workSheetName = String.Empty
        Me._bookName = String.Empty
        Me._IncludeColumn = New String(0) {}
        Me._columnName = New String(0) {}
        Me._columnType = New String(0) {}
        Me._bookCode = -1
        Me._templateCode = -1
        Me._importStatus = 1
    End Sub
    ''' <summary>
    ''' Loads the columns of one book, matched by template, book code and book name. When no row
    ''' matches, every field keeps the defaults set just below, so a bookCode of -1 afterwards means
    ''' nothing was found.
    ''' </summary>
    Public Sub New(ByVal bookCode As Integer, ByVal templatecode As Integer, ByVal bookname As String)
        Dim oData As New CLS_SQL_DATA(CONFIG.SystemConnectionString)
        Dim oDs As New DataSet("Cnf_Excel_Import")
        Dim cSql As String
        Dim nRowCount As Integer
        Dim nRowControl As Integer
        Dim i As Integer
        nRowControl = 0

        Me._workSheetName = String.Empty
        Me._bookName = String.Empty
        Me._IncludeColumn = New String(0) {}
        Me._columnName = New String(0) {}
        Me._columnType = New String(0) {}
        Me._bookCode = -1
        Me._templateCode = -1
        Me._importStatus = 1
        Try
            ' Compares CVE_PLANTILLA_EI with templatecode and CVE_LIBRO_EI with bookCode. saveConf
            ' uses the same pairing in its Delete and Insert, so a set loaded here is the one a
            ' later save replaces. Sorting by NUM_COLUMNA_EI fixes each column's array position.
            cSql = "Select * from CNF_EXCEL_IMPORT where CVE_PLANTILLA_EI = " + CStr(templatecode) + " and CVE_LIBRO_EI = " + CStr(bookCode) + " and NOM_LIBRO_EI ='" + SqlText(bookname) + "' Order by NUM_COLUMNA_EI"
            oData.SetDataAdapter_(cSql)
            oData.DataAdapter.Fill(oDs, "Cnf_Excel_Import")
            nRowCount = oDs.Tables("Cnf_Excel_Import").Rows.Count
            If nRowCount > 0 Then
                Me._workSheetName = (oDs.Tables("Cnf_Excel_Import").Rows(0).Item("NOM_HOJA_LIBRO")).ToString.Trim
                Me._bookName = (oDs.Tables("Cnf_Excel_Import").Rows(0).Item("NOM_LIBRO_EI")).ToString.Trim
                Me._bookCode = bookCode
                Me._templateCode = templatecode
                ' A NULL FECHA_ULTIMA_CARGA leaves lastImportDate at its default value.
                If Not IsDBNull(oDs.Tables("Cnf_Excel_Import").Rows(0).Item("FECHA_ULTIMA_CARGA")) Then
                    Me._lastImportDate = CDate(oDs.Tables("Cnf_Excel_Import").Rows(0).Item("FECHA_ULTIMA_CARGA"))
                End If
                ' Unlike the date, a NULL here makes CType throw. The catch then shows the
                ' message, with the sheet, book and codes already set and the arrays still at
                ' their one-element defaults.
                Me._lastFileImported = CType(oDs.Tables("Cnf_Excel_Import").Rows(0).Item("ARCHIVO_ULTIMA_CARGA"), String)

                ' Each array is sized to the row count, so row i-1 fills slot i-1.
                ReDim Me._IncludeColumn(nRowCount - 1)
                ReDim Me._columnName(nRowCount - 1)
                ReDim Me._columnType(nRowCount - 1)

                For i = 1 To nRowCount
                    Me._IncludeColumn(i - 1) = CType(oDs.Tables("Cnf_Excel_Import").Rows(i - 1).Item("INCLUIR"), String)
                    Me._columnName(i - 1) = CType(oDs.Tables("Cnf_Excel_Import").Rows(i - 1).Item("NOM_COLUMNA"), String)
                    Me._columnType(i - 1) = CType(oDs.Tables("Cnf_Excel_Import").Rows(i - 1).Item("TIPO_COLUMNA"), String)
                Next i

                nRowControl = 0
                ' A second pass that grows ColumnCode by one slot per included column. For
                ' example, INCLUIR values "True", "False", "True" give ColumnCode {0, 2}.
                For i = 1 To nRowCount
                    If Me._IncludeColumn(i - 1) = "True" Then
                        ReDim Preserve Me._ColumnCode(nRowControl)
                        Me._ColumnCode(nRowControl) = i - 1
                        nRowControl = nRowControl + 1
                    End If
                Next i
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cargar columnas del libre de EXCEL " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads by template alone. The first query takes CVE_LIBRO_EI from whichever row the server
    ''' returns first, and the second loads that book's columns like the other constructor, without
    ''' filtering on the book name.
    ''' </summary>
    Public Sub New(ByVal templatecode As Integer)
        Dim oData As New CLS_SQL_DATA(CONFIG.SystemConnectionString)
        Dim oDs As New DataSet("Cnf_Excel_Import")
        Dim cSql As String
        Dim nRowCount As Integer
        Dim nRowControl As Integer
        Dim i As Integer
        Dim nBookCode As Integer
        nRowControl = 0

        Me._workSheetName = String.Empty
        Me._bookName = String.Empty
        Me._IncludeColumn = New String(0) {}
        Me._columnName = New String(0) {}
        Me._columnType = New String(0) {}
        Me._bookCode = -1
        Me._templateCode = -1
        Me._importStatus = 1
        Try

            cSql = "Select * from CNF_EXCEL_IMPORT where CVE_PLANTILLA_EI = " + CStr(templatecode) + ""
            oData.SetDataAdapter_(cSql)
            oData.DataAdapter.Fill(oDs, "Cnf_data_template")
            If oDs.Tables("Cnf_data_template").Rows.Count > 0 Then
                ' The value goes through ToString and Trim before the Integer conversion, so a
                ' non-numeric value throws and ends in the catch.
                nBookCode = CType(oDs.Tables("Cnf_data_template").Rows(0).Item("CVE_LIBRO_EI").ToString.Trim, Integer)
            Else
                nRowCount = 0
                ' Leaving here with no rows keeps every default, including bookCode and
                ' templateCode at -1.
                Return
            End If


            cSql = "Select * from CNF_EXCEL_IMPORT where CVE_PLANTILLA_EI = " + CStr(templatecode) + " and CVE_LIBRO_EI = " + CStr(nBookCode) + " Order by NUM_COLUMNA_EI"
            oData.SetDataAdapter_(cSql)
            ' This fills the same DataSet under a different table name, so the first query's rows
            ' stay apart in "Cnf_data_template" and do not mix into this count.
            oData.DataAdapter.Fill(oDs, "Cnf_Excel_Import")
            nRowCount = oDs.Tables("Cnf_Excel_Import").Rows.Count
            If nRowCount > 0 Then
                Me._workSheetName = (oDs.Tables("Cnf_Excel_Import").Rows(0).Item("NOM_HOJA_LIBRO")).ToString.Trim
                Me._bookName = (oDs.Tables("Cnf_Excel_Import").Rows(0).Item("NOM_LIBRO_EI")).ToString.Trim
                Me._bookCode = nBookCode
                Me._templateCode = templatecode
                If Not IsDBNull(oDs.Tables("Cnf_Excel_Import").Rows(0).Item("FECHA_ULTIMA_CARGA")) Then
                    Me._lastImportDate = CDate(oDs.Tables("Cnf_Excel_Import").Rows(0).Item("FECHA_ULTIMA_CARGA"))
                End If
                Me._lastFileImported = CType(oDs.Tables("Cnf_Excel_Import").Rows(0).Item("ARCHIVO_ULTIMA_CARGA"), String)

                ReDim Me._IncludeColumn(nRowCount - 1)
                ReDim Me._columnName(nRowCount - 1)
                ReDim Me._columnType(nRowCount - 1)

                For i = 1 To nRowCount
                    Me._IncludeColumn(i - 1) = CType(oDs.Tables("Cnf_Excel_Import").Rows(i - 1).Item("INCLUIR"), String)
                    Me._columnName(i - 1) = CType(oDs.Tables("Cnf_Excel_Import").Rows(i - 1).Item("NOM_COLUMNA"), String)
                    Me._columnType(i - 1) = CType(oDs.Tables("Cnf_Excel_Import").Rows(i - 1).Item("TIPO_COLUMNA"), String)
                Next i

                nRowControl = 0
                For i = 1 To nRowCount
                    If Me._IncludeColumn(i - 1) = "True" Then
                        ReDim Preserve Me._ColumnCode(nRowControl)
                        Me._ColumnCode(nRowControl) = i - 1
                        nRowControl = nRowControl + 1
                    End If
                Next i
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cargar columnas del libre de EXCEL " + ex.Message)
        End Try
    End Sub
#End Region
    Public Property lastImportDate() As Date
        Get
            Return Me._lastImportDate
        End Get
        Set(ByVal Value As Date)
            Me._lastImportDate = Value
        End Set
    End Property
    Public Property lastFileImported() As String
        Get
            Return Me._lastFileImported
        End Get
        Set(ByVal Value As String)
            Me._lastFileImported = Value
        End Set
    End Property
    Public Property bookCode() As Integer
        Get
            Return Me._bookCode
        End Get
        Set(ByVal value As Integer)
            Me._bookCode = value
        End Set
    End Property
    Public Property templateCode() As Integer
        Get
            Return Me._templateCode
        End Get
        Set(ByVal Value As Integer)
            Me._templateCode = Value
        End Set
    End Property
    Public Property WorkSheetName() As String
        Get
            Return Me._workSheetName
        End Get
        Set(ByVal Value As String)
            Me._workSheetName = Value
        End Set
    End Property
    Public Property BookName() As String
        Get
            Return Me._bookName
        End Get
        Set(ByVal Value As String)
            Me._bookName = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the array itself, so changes made by a caller reach what saveConf writes.
    ''' Setting a new array does not recompute ColumnCode, and ColumnName and ColumnType must be at
    ''' least as long, since saveConf reads them at the same indexes.
    ''' </summary>
    Public Property IncludeColumn() As String()
        Get
            Return Me._IncludeColumn
        End Get
        Set(ByVal Value As String())
            Me._IncludeColumn = Value
        End Set
    End Property
    Public Property ColumnName() As String()
        Get
            Return Me._columnName
        End Get
        Set(ByVal Value As String())
            Me._columnName = Value
        End Set
    End Property
    Public Property ColumnType() As String()
        Get
            Return Me._columnType
        End Get
        Set(ByVal Value As String())
            Me._columnType = Value
        End Set
    End Property
    Public Property ColumnCode() As Integer()
        Get
            Return Me._ColumnCode
        End Get
        Set(ByVal Value As Integer())
            Me._ColumnCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a single command text, a DELETE keyed like the loading constructor followed by one
    ''' INSERT per IncludeColumn slot, and runs it in one call. With three columns, that is one
    ''' delete and three inserts. Sheet name, book name and last file are repeated in every inserted
    ''' row.
    ''' </summary>
    Public Sub saveConf()
        Dim cSql As String = "Delete CNF_EXCEL_IMPORT where CVE_PLANTILLA_EI = " + CStr(Me._templateCode) + " and CVE_LIBRO_EI = " + CStr(Me._bookCode) + " and NOM_LIBRO_EI ='" + SqlText(Me._bookName) + "' " + vbCrLf
        Dim cSqlComp As String = "Insert into CNF_EXCEL_IMPORT (CVE_PLANTILLA_EI, CVE_LIBRO_EI, NOM_HOJA_LIBRO, NOM_LIBRO_EI , ARCHIVO_ULTIMA_CARGA ,INCLUIR, NOM_COLUMNA, TIPO_COLUMNA) values("
        Dim i As Integer
        Try
            ' The row count comes from IncludeColumn alone, so shorter ColumnName or ColumnType
            ' arrays throw here, and nothing is executed.
            For i = 1 To Me._IncludeColumn.Length
                cSql += cSqlComp + CStr(Me._templateCode) + "," + CStr(Me._bookCode) + ",'" + SqlText(Me._workSheetName) + "','" + SqlText(Me._bookName) + "','" + SqlText(Me._lastFileImported) + "','" + SqlText(Me._IncludeColumn(i - 1)) + "','" + SqlText(Me._columnName(i - 1)) + "','" + SqlText(Me._columnType(i - 1)) + "')" + vbCrLf
            Next i
            SqlHelper.ExecuteNonQuery(cSql, CONFIG.SystemConnectionString)
        Catch ex As Exception
            MessageBox.Show("Error al guardar columnas del libro " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every row of the template, sorted by book and then by column, or Nothing after
    ''' showing a message when the query fails.
    ''' </summary>
    Public Shared Function getConfigInfo(ByVal templateId As Integer) As DataTable
        Try
            Dim cSql As String = "select * from CNF_EXCEL_IMPORT where CVE_PLANTILLA_EI = " + CStr(templateId) + " Order by CVE_PLANTILLA_EI,CVE_LIBRO_EI,NUM_COLUMNA_EI"
            Dim dt As DataTable

            dt = SqlHelper.ExecuteDatatable(cSql, CONFIG.SystemConnectionString)

            Return dt
        Catch ex As Exception
            MessageBox.Show("Error al obtener tabla de  " + ex.Message, "Error")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 on success and -1 when dt is Nothing or anything throws. The replacement is
    ''' template-wide, unlike saveConf, which touches one book.
    ''' </summary>
    Public Shared Function replaceConfigInfo(ByVal templateId As Integer, ByVal dt As DataTable) As Integer
        Try
            Dim cSql As String
            Dim cSqlComp As String

            If IsNothing(dt) Then
                Return -1
            End If

            ' Deletes the rows of every book under the template, not only book 0, which is the
            ' only book the inserts below recreate.
            cSql = "delete CNF_EXCEL_IMPORT where CVE_PLANTILLA_EI = " & CStr(templateId) & vbCrLf
            cSqlComp = "Insert into CNF_EXCEL_IMPORT (CVE_PLANTILLA_EI, CVE_LIBRO_EI, NOM_HOJA_LIBRO, NOM_LIBRO_EI , ARCHIVO_ULTIMA_CARGA ,INCLUIR, NOM_COLUMNA, TIPO_COLUMNA) values("

            ' Each row gets templateId in CVE_PLANTILLA_EI, 0 in CVE_LIBRO_EI and an empty
            ' NOM_LIBRO_EI. dt must have NOM_HOJA_LIBRO, ARCHIVO_ULTIMA_CARGA, INCLUIR,
            ' NOM_COLUMNA and TIPO_COLUMNA, or reading it throws and -1 is returned.
            For i As Integer = 1 To dt.Rows.Count
                cSql &= cSqlComp & CStr(templateId) & ",0,'" & SqlText(dt.Rows(i - 1).Item("NOM_HOJA_LIBRO").ToString.Trim) & "','','" _
                       & SqlText(dt.Rows(i - 1).Item("ARCHIVO_ULTIMA_CARGA").ToString.Trim) & "','" & SqlText(dt.Rows(i - 1).Item("INCLUIR").ToString.Trim) & "','" & SqlText(dt.Rows(i - 1).Item("NOM_COLUMNA").ToString.Trim) & "','" _
                       & SqlText(dt.Rows(i - 1).Item("TIPO_COLUMNA").ToString.Trim) & "')" & vbCrLf
            Next

            ' The delete and all inserts run as one command. When dt has no rows, only the delete
            ' runs, and the template is left with no configuration.
            SqlHelper.ExecuteNonQuery(cSql, CONFIG.SystemConnectionString)

            Return 0
        Catch ex As Exception
            MessageBox.Show("Error al obtener tabla de  " + ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, so it's becomes
    ''' it''s. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        Return value.Replace("'", "''")
    End Function
End Class
End Namespace
