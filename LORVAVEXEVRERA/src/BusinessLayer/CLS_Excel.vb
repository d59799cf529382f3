' Moves tabular data between DataTable or DataSet objects and files. It writes through
' SpreadsheetGear, DevExpress grid export and the DevExpress spreadsheet, and reads through
' ClosedXML, the ODBC text driver or plain StreamReader parsing. The Save2ExcelFile overloads
' chain into one another: the path-plus-name version calls the full-path version, which calls the
' AllText version that actually writes the .xls, while the DataSet overload writes one sheet per
' table on its own. GetExcelDataSet tries the SpreadsheetGear reader first and falls back to the
' ClosedXML reader. Each ODBC CSV reader first writes a schema.ini into the CSV's folder, which
' the driver consults when it opens the file, so the schema writer must run before the connection
' opens. The class keeps no fields, so those files on disk are the only state shared between
' calls.
Imports System.Text.RegularExpressions
Imports ClosedXML
Imports ClosedXML.Excel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports System.Data.Odbc
Imports System.IO
Imports SpreadsheetGear
Imports SpreadsheetGear.Data
Imports System.Text
Imports System.Windows.Forms
Imports System.Data.SqlClient

Namespace BusinessLayer


    Public Class CLS_Excel


#Region "SpreadsheetGear"


        ''' <summary>
        ''' Export a datatable to an excel file
        ''' </summary>
        ''' <param name="dt">the DataTable</param>
        ''' <param name="path">Path where the file is located</param>
        ''' <param name="FileName">Name of the destination file</param>
        ''' <returns>0=succes</returns>
        Public Overloads Shared Function Save2ExcelFile(ByVal dt As DataTable,
                                              ByVal Path As String,
                                              ByVal FileName As String) As Integer
            Try

                ' When any argument is missing or FileName is blank, nothing is written and the
                ' function ends without a Return, yielding Integer's default 0.
                If dt IsNot Nothing AndAlso Path IsNot Nothing AndAlso FileName IsNot Nothing AndAlso FileName.Trim <> String.Empty Then
                    ' ".xls" is always appended, so a FileName that already carries an extension
                    ' ends up with two, e.g. "report.xls" becomes "report.xls.xls".
                    Dim fullpath As String =
                            Funciones.mod_path_(Path) &
                            FileName & ".xls"
                    ' Goes through the full-path overload, which in turn calls the AllText
                    ' overload with False.
                    Save2ExcelFile = Save2ExcelFile(dt, fullpath)
                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("Save2ExcelFile Error: {0}", ex.ToString), "Save2ExcelFile")
                Throw ex
            End Try
        End Function

        Public Shared Function ExportToExcel(ByVal FileName As String, ByVal DataView As GridView, ByVal DataViewDetail As GridView,
                                             ByVal GridC As GridControl, ByVal AutoSize As Boolean) As Object

            Try
                ' The DataView argument is replaced by the grid's default view, so the export
                ' always comes from GridC's main view whatever was passed in.
                Dim GridC1 As GridView = CType(GridC.DefaultView(), GridView)

                DataView = GridC1
                ' The export below uses WYSIWYG mode, which renders the view as it would print, so
                ' these print options decide what lands in the file: no footer, every group and
                ' master-detail row expanded.
                DataView.OptionsPrint.PrintFooter = False
                DataView.OptionsPrint.UsePrintStyles = False
                DataView.OptionsPrint.AutoWidth = False
                DataView.OptionsPrint.ExpandAllDetails = True
                DataView.OptionsPrint.ExpandAllGroups = True
                DataView.OptionsPrint.PrintDetails = True
                DataView.OptionsBehavior.AutoPopulateColumns = True
                'use datagrid column size
                DataView.OptionsView.ColumnAutoWidth = False
                Dim lastColumn As Integer = DataView.Columns.Count

                Dim i As Integer
                ' BestFit sizes each column to its content, giving the exported sheet readable
                ' column widths.
                For i = 0 To lastColumn - 1
                    DataView.Columns(i).BestFit()
                Next i

                DataView.BorderStyle = BorderStyles.Flat

                'Grid Detalle
                DataViewDetail.OptionsPrint.PrintFooter = False
                DataViewDetail.OptionsPrint.UsePrintStyles = False

                DataViewDetail.OptionsPrint.AutoWidth = False
                DataViewDetail.OptionsPrint.ExpandAllDetails = True
                DataViewDetail.OptionsPrint.ExpandAllGroups = True
                DataViewDetail.OptionsPrint.PrintDetails = True
                DataViewDetail.OptionsBehavior.AutoPopulateColumns = True
                'use datagrid column size
                DataViewDetail.OptionsView.ColumnAutoWidth = False
                Dim lastColumnDetail As Integer = DataViewDetail.Columns.Count

                Dim numDetail As Integer

                For numDetail = 0 To lastColumnDetail - 1
                    DataViewDetail.Columns(numDetail).BestFit()
                Next numDetail

                DataViewDetail.BorderStyle = BorderStyles.Flat

                'export
                Dim optionsXLS As New XlsxExportOptionsEx(TextExportMode.Text)
                optionsXLS.ExportType = DevExpress.Export.ExportType.WYSIWYG
                optionsXLS.ExportMode = XlsxExportMode.SingleFile
                optionsXLS.SuppressMaxRowsWarning = True

                Dim exFile As New IO.FileInfo(FileName)
                ' Only the ".xlsx" extension selects the XLSX writer; any other extension, or
                ' none, is written in XLS format with its own WYSIWYG options.
                Select Case exFile.Extension
                    Case ".xlsx"
                        DataView.ExportToXlsx(FileName, optionsXLS)
                    Case Else
                        Dim optXls = New XlsExportOptionsEx()
                        optXls.ExportType = DevExpress.Export.ExportType.WYSIWYG
                        DataView.ExportToXls(FileName, optXls)
                End Select
                'use datagrid column size
                DataView.OptionsView.ColumnAutoWidth = True
                DataViewDetail.OptionsView.ColumnAutoWidth = True


                ' Opens the new file with the application associated with its extension; if this
                ' throws, the success message is not shown and the exception is rethrown.
                Process.Start(FileName)
                MessageBox.Show("Exportado a excel con éxito !!! ", "Mensaje", MessageBoxButtons.OK)

            Catch ex As Exception
                Throw ex
            End Try

        End Function

#End Region

#Region "importacion segun ic version 4.82"

        ''' <summary>
        ''' Export a datatable to an excel file
        ''' </summary>
        ''' <param name="dt">the DataTable</param>
        ''' <param name="FullFileName">Full path and name of the destination file</param>
        ''' <returns>0=succes</returns>
        Public Overloads Shared Function Save2ExcelFile(ByVal dt As DataTable,
                                                        ByVal FullFileName As String) As Integer
            Try

                ' A null table or empty path makes the function end without writing, returning the
                ' default 0.
                If dt IsNot Nothing AndAlso Not String.IsNullOrEmpty(FullFileName) Then

                    ' AllText False lets the values keep their own types instead of being written
                    ' as text.
                    Save2ExcelFile = Save2ExcelFile(dt, FullFileName, False)
                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("Save2ExcelFile Error: {0}", ex.ToString), "Save2ExcelFile")
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Export a datatable to an excel file
        ''' </summary>
        ''' <param name="dt">the DataTable</param>
        ''' <param name="FullFileName">Full path and name of the destination file</param>
        ''' <param name="AllText">If True exports all data as text</param>
        ''' <returns>0=succes</returns>
        Public Overloads Shared Function Save2ExcelFile(ByVal dt As DataTable,
                                                        ByVal FullFileName As String,
                                                        ByVal AllText As Boolean) As Integer
            Try

                If dt IsNot Nothing AndAlso Not String.IsNullOrEmpty(FullFileName) Then
                    Dim myRange As IRange
                    ' A new SpreadsheetGear workbook starts with a sheet named "Sheet1", which is
                    ' why that name can be used directly.
                    Dim myWorkbook As IWorkbook = Factory.GetWorkbook
                    Dim myWorksheet As IWorksheet = myWorkbook.Worksheets("Sheet1")
                    myRange = myWorksheet.Cells("A1")

                    ' With AllText every value is placed as text; otherwise numbers and dates are
                    ' written with their own types.
                    If AllText Then
                        myRange.CopyFromDataTable(dt, SetDataFlags.AllText)
                    Else
                        myRange.CopyFromDataTable(dt, SetDataFlags.None)
                    End If
                    ' Any existing file at the target is deleted first, so SaveAs always creates a
                    ' new file.
                    If IO.File.Exists(FullFileName) Then IO.File.Delete(FullFileName)
                    myWorksheet.UsedRange.Columns.AutoFit()
                    ' FileFormat.Excel8 is the Excel 97-2003 .xls format, used whatever extension
                    ' FullFileName has.
                    myWorkbook.SaveAs(FullFileName, FileFormat.Excel8)
                    myWorkbook.Close()
                    ' 0 is returned here after a successful save; failures throw instead of
                    ' returning a code.
                    Return 0
                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("Save2ExcelFile Error: {0}", ex.ToString), "Save2ExcelFile")
                Throw ex
            End Try
        End Function

#End Region

#Region " Export files datasets "
        '*Export files datasets*(Metodo que recibe un dataSet con
        ' distintas tablas y lo exporta a un formato xls con
        ' distintos sheets)*
        ''' <summary>                    
        ''' Export files datasets.        
        ''' Metodo que recibe un dataSetcon un DataSet con distintas tablas
        ''' y lo exporta a un formato xls con distintos sheets
        '''                               
        ''' </summary>                  
        ''' <param name="dsXls">DataSet a exportar</param>
        ''' <param name="path">Path del archivo</param>
        ''' <param name="fileName">Nombre del archivo</param>
        ''' <returns>      
        ''' True: Exportado
        ''' False: Error             
        ''' </returns>                 
        Public Overloads Shared Function Save2ExcelFile(ByVal dsXls As DataSet,
                                        ByVal path As String, ByVal fileName As String) As Boolean
            Dim workbook As IWorkbook
            Dim myRange As IRange
            Dim workSheet As IWorksheet
            Dim iTbl As Integer
            Try
                ' When an argument is missing or fileName is blank, nothing is written and False
                ' is returned.
                If dsXls IsNot Nothing AndAlso path IsNot Nothing AndAlso fileName IsNot Nothing AndAlso fileName.Trim <> String.Empty Then
                    workbook = Factory.GetWorkbook
                    iTbl = 0

                    ' The first table uses the sheet the new workbook already has, and each later
                    ' table adds a sheet first, so iTbl is also the sheet index: with three
                    ' tables, sheets 0, 1 and 2 are filled.
                    For Each dt As DataTable In dsXls.Tables
                        If iTbl <> 0 Then workbook.Worksheets.Add()
                        workSheet = workbook.Worksheets(iTbl)
                        myRange = workSheet.Cells("A1")
                        myRange.CopyFromDataTable(dt, SetDataFlags.None)
                        workSheet.UsedRange.Columns.AutoFit()
                        ' Each sheet takes its table's TableName, so the DataSet's table names
                        ' become the tab names.
                        workSheet.Name = dt.TableName
                        iTbl = iTbl + 1
                    Next

                    ' Unlike the single-table writer, this overload does not delete an existing
                    ' file before SaveAs.
                    Dim fullpath As String =
                            Funciones.mod_path_(path) &
                            fileName & ".xls"

                    workbook.SaveAs(fullpath, FileFormat.Excel8)
                    workbook.Close()
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Save2ExcelFile Error: {0}", ex.ToString))
                Throw ex
            End Try
        End Function

#End Region

#Region " Open or execute file "
        ''' <summary>                   
        ''' Open or Execute file.        
        ''' Abre un archivo con el programa asociado.
        '''                             
        ''' </summary>                  
        ''' <param name="FileFullName">Archivo a abrir</param>
        ''' <returns>0 si se ejecuta</returns>
        Public Shared Function OpenExcelFile(ByVal FileFullName As String) As Integer
            Dim processExcel As New Process
            Dim myDirectory As String

            Try
                myDirectory = FileFullName
                ' InStrRev gives the 1-based position of the last backslash, and Substring keeps
                ' everything up to and including it: "C:\data\a.xls" gives 8 and "C:\data\". A
                ' name without a backslash gives 0 and an empty working directory.
                myDirectory = myDirectory.Substring(0, InStrRev(myDirectory, "\"))
                processExcel.StartInfo = New ProcessStartInfo(FileFullName)
                processExcel.StartInfo.WorkingDirectory = myDirectory
                processExcel.StartInfo.Arguments = String.Empty
                ' The function has no Return, so it yields Integer's default 0 whenever Start does
                ' not throw.
                processExcel.Start()

            Catch ex As Exception
                Console.WriteLine(String.Format("ExportExcel Error: {0}", ex.Message))
                Throw ex
            End Try
        End Function

#End Region

#Region " Get data of excel "

        ''' <summary>
        ''' Metodo que recibe un archivo excel y lo lee
        ''' retornando un dataset con las pestañas como tablas
        ''' </summary>
        ''' <param name="FileName">Archivo a leer</param>
        ''' <returns>dataset</returns>
        Public Shared Function GetExcelData(ByVal FileName As String) As DataSet
            Try
                Dim workbook As IWorkbook = Factory.GetWorkbook(FileName)
                ' The GetDataFlags value is passed as the raw number 5 cast to the enum.
                Return workbook.GetDataSet(CType(5, GetDataFlags))
            Catch ex As Exception
                Dim msg As String = String.Format("GetExcelData Error: {0}", ex.Message)
                Console.WriteLine(msg)
                ' Only the message is kept, prefixed with the method name; the original exception
                ' is not attached.
                Throw New Exception(msg)
            End Try
        End Function

        Public Shared Function GetExcelDataXLSX(ByVal FileName As String) As DataSet
            Try
                Using workBook As New XLWorkbook(FileName)
                    ' ClosedXML numbers worksheets from 1, so the loop runs from 1 to the count
                    ' inclusive.
                    Dim worksheetCount As Integer = workBook.Worksheets.Count
                    Dim dsXLSXData As New DataSet(Path.GetFileName(FileName))
                    For idxWorksheet As Integer = 1 To worksheetCount
                        Dim ws As IXLWorksheet = workBook.Worksheet(idxWorksheet)
                        Dim firstFila As Boolean = True
                        Dim indexFirstColumn As Integer = 0
                        Dim indexLastColumn As Integer = 0
                        Dim tabla As New DataTable(ws.Name)
                        ' The first pass finds the column span. indexFirstColumn takes the column
                        ' of the first cell met, normally from the first row, while
                        ' indexLastColumn keeps the highest column seen in any row. With data in B
                        ' to D, the span is 2 to 4.
                        For Each IXLRowOfData As IXLRow In ws.Rows
                            For Each IXLCellOfRow As IXLCell In IXLRowOfData.Cells
                                If indexFirstColumn = 0 Then indexFirstColumn = IXLCellOfRow.Address.ColumnNumber
                                If IXLCellOfRow.Address.ColumnNumber > indexLastColumn Then indexLastColumn = IXLCellOfRow.Address.ColumnNumber
                            Next
                        Next

                        ' The second pass turns the first row into headers and every later row
                        ' into data, reading only cells inside the span.
                        For Each IXLRowOfData As IXLRow In ws.Rows
                            If firstFila Then
                                For Each IXLCellOfRow As IXLCell In IXLRowOfData.Cells(indexFirstColumn, indexLastColumn)
                                    ' Header cell text becomes the column name; DataTable assigns
                                    ' a default name to an empty one and throws on a duplicate.
                                    tabla.Columns.Add(IXLCellOfRow.Value.ToString)
                                Next
                                firstFila = False
                            Else
                                ' An empty row is appended first and then filled by position
                                ' through the last-row index, so idxColumn 0 maps to
                                ' indexFirstColumn.
                                tabla.Rows.Add()
                                Dim idxColumn As Integer = 0
                                For Each IXLCellOfRow As IXLCell In IXLRowOfData.Cells(indexFirstColumn, indexLastColumn)
                                    ' Every value is stored as its ToString text, so numbers and
                                    ' dates arrive as strings.
                                    tabla.Rows(tabla.Rows.Count - 1)(idxColumn) = IXLCellOfRow.Value.ToString
                                    idxColumn += 1
                                Next
                            End If
                        Next
                        ' Each worksheet becomes one table named after the sheet; a sheet without
                        ' rows gives a table with no columns.
                        dsXLSXData.Tables.Add(tabla)
                    Next
                    workBook.Dispose()
                    Return dsXLSXData
                End Using
            Catch ex As Exception
                Dim msg As String = String.Format("GetExcelDataXLSX Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Shared Function GetExcelDataSet(ByVal FileName As String) As DataSet
            Try
                Try
                    ' Any failure in the SpreadsheetGear reader, such as a format it cannot open,
                    ' makes the ClosedXML reader try the same file.
                    Return GetExcelData(FileName)
                Catch ex As Exception
                    Try
                        Return GetExcelDataXLSX(FileName)
                    Catch exc As Exception
                        ' The format has a single placeholder, so only the first reader's message
                        ' appears; the outer catch then adds its own prefix around it.
                        Throw New Exception(String.Format("No es posible leer el documento excel. Mensaje original: {0}", ex.Message, exc.Message, vbCrLf))
                    End Try
                End Try
            Catch ex As Exception
                Dim msg As String = String.Format("GetExcelDataSet Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Metodo que recibe una ruta de un archivo csv y retorna su informacion
        ''' en un datatable
        ''' </summary>
        ''' <param name="CSVFilePath">ruta del archivo csv</param>
        Public Shared Function GetCSVFileData(ByVal CSVFilePath As String) As DataTable
            Dim Connection As OdbcConnection = Nothing
            Dim DataAdapter As OdbcDataAdapter = Nothing

            Try
                'genedo el schema
                Call GenerarSchemaIniEnCSV(CSVFilePath)
                Dim info As FileInfo = New FileInfo(CSVFilePath)
                Dim resultTable As DataTable = Nothing

                ' The text driver treats the CSV's folder (Dbq) as the database and each file in
                ' it as a table.
                Connection = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)}; Dbq=" + info.Directory.FullName + ";")
                Connection.Open()
                ' Doubling "]" keeps the bracketed table name intact: "a]b.csv" becomes
                ' "[a]]b.csv]".
                DataAdapter = New OdbcDataAdapter(String.Format("SELECT * FROM [{0}]", info.Name.Replace("]", "]]")), Connection)
                ' Replace removes every occurrence of the extension text, so "datos.csv" gives a
                ' table named "datos".
                resultTable = New DataTable(info.Name.Replace(info.Extension, String.Empty))
                DataAdapter.Fill(resultTable)
                Connection.Close()

                GetCSVFileData = resultTable
            Catch ex As Exception
                Dim msg As String = String.Format("GetCSVFileData Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                ' The Finally block closes and disposes the connection and adapter whether or not
                ' Fill succeeded.
                If Connection IsNot Nothing AndAlso Connection.State = ConnectionState.Open Then
                    Connection.Close()
                End If
                If Connection IsNot Nothing Then
                    Connection.Dispose()
                End If
                If DataAdapter IsNot Nothing Then
                    DataAdapter.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Genera el schema.ini asosciado al archivo CSV con las
        ''' siguientes caracteristicas:
        ''' [nombre de archivo]
        ''' ColNameHeader=True
        ''' Format=Delimited(|)
        ''' Col1=COD_SUBIR_NIVEL Char
        ''' Col2=GLOSA_SUBIR_NIVEL Char
        ''' </summary>
        ''' <param name="strPath">Ruta del archivo</param>
        Private Shared Sub GenerarSchemaIniEnCSV(strPath As String)
            Try
                Dim info As New FileInfo(strPath)
                ' FileMode.Create replaces any schema.ini already in that folder, including
                ' sections written for other files there.
                Using fsSchema As New FileStream(Path.Combine(info.Directory.FullName, "schema.ini"), FileMode.Create, FileAccess.Write)
                    Using swSchema As New StreamWriter(fsSchema)
                        ' The section name must match the CSV file name for the driver to apply
                        ' these settings to it.
                        swSchema.WriteLine(String.Format("[{0}]", info.Name))
                        ' The first line holds column names, fields are separated by "|", and the
                        ' first two columns are forced to text under fixed names.
                        swSchema.WriteLine("ColNameHeader=True")
                        swSchema.WriteLine("Format=Delimited(|)")
                        swSchema.WriteLine("Col1=COD_SUBIR_NIVEL Char")
                        swSchema.WriteLine("Col2=GLOSA_SUBIR_NIVEL Char")
                        swSchema.Close()
                    End Using
                    fsSchema.Close()
                End Using
            Catch ex As Exception
                Dim msg As String = String.Format("GenerarSchemaIniEnCSV Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        'Get data of csv file 69
        Public Shared Function GetCSVFileData69(ByVal CSVFilePath As String, ds As DataSet, Catalogo As String, A69 As String) As DataTable
            Dim Connection As OdbcConnection = Nothing
            Dim DataAdapter As OdbcDataAdapter = Nothing
            Try
                'genedo el schema
                Call GenerarSchemaIniEnCSV69(CSVFilePath, ds, Catalogo, A69) 'genero el schema.ini
                Dim nuevo_archivo As FileInfo = New FileInfo(CSVFilePath) 'nuevo archivo csv
                Dim resultTable As DataTable = Nothing
                ' From here the steps match GetCSVFileData: the folder becomes the database and
                ' the file the table, filled into a DataTable named after the file.
                Connection = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)}; Dbq=" + nuevo_archivo.Directory.FullName + ";")
                Connection.Open()
                DataAdapter = New OdbcDataAdapter(String.Format("SELECT * FROM [{0}]", nuevo_archivo.Name.Replace("]", "]]")), Connection)
                resultTable = New DataTable(nuevo_archivo.Name.Replace(nuevo_archivo.Extension, String.Empty))
                DataAdapter.Fill(resultTable)
                Connection.Close()
                GetCSVFileData69 = resultTable
            Catch ex As Exception
                ' The message carries the same prefix as GetCSVFileData, so the console log does
                ' not tell the two apart.
                Dim msg As String = String.Format("GetCSVFileData Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                If Connection IsNot Nothing AndAlso Connection.State = ConnectionState.Open Then
                    Connection.Close()
                End If
                If Connection IsNot Nothing Then
                    Connection.Dispose()
                End If
                If DataAdapter IsNot Nothing Then
                    DataAdapter.Dispose()
                End If
            End Try
        End Function

        'generar el schema
        Private Shared Sub GenerarSchemaIniEnCSV69(strPath As String, ds As DataSet, Catalogo As String, A69 As String)
            Try
                Dim info As New FileInfo(strPath)
                ' filas_combobox stays 0 unless a combo row supplies an ID_TABLA value.
                Dim filas_combobox As Integer = 0
                Using fsSchema As New FileStream(Path.Combine(info.Directory.FullName, "schema.ini"), FileMode.Create, FileAccess.Write)
                    Using swSchema As New StreamWriter(fsSchema)
                        swSchema.WriteLine(String.Format("[{0}]", info.Name))
                        swSchema.WriteLine("ColNameHeader=True")
                        swSchema.WriteLine("Format=Delimited(|)")
                        swSchema.WriteLine("Col1=COD_SUBIR_NIVEL Char")
                        swSchema.WriteLine("Col2=GLOSA_SUBIR_NIVEL Char")
                        'asigno a la variable dr_variables la consulta de los campos a la tabla tm_variables
                        Dim dr_variables As DataRow() = ds.Tables("tm_variables").Select(String.Format("NOMBRE_IC='{0}'", Catalogo))
                        If dr_variables.Length > 0 Then 'valida si lleva combobox
                            ' The extra columns are written only when tm_combo exists and has
                            ' rows; otherwise the schema keeps just the two fixed columns.
                            If Not ds Is Nothing AndAlso ds.Tables.Contains("tm_combo") AndAlso ds.Tables("tm_combo").Rows.Count > 0 Then
                                ' The combo row whose ID_COMBO equals the first matching
                                ' variable's ID_VARIABLE supplies ID_TABLA. At least one combo row
                                ' must match, or indexing with (0) throws and is reported by the
                                ' catch below.
                                Dim dr_combo() As DataRow = ds.Tables("tm_combo").Select(String.Format("ID_COMBO='{0}'", dr_variables(0)("ID_VARIABLE")))
                                filas_combobox = Convert.ToInt32(dr_combo(0)("ID_TABLA"))
                                'cantidad de filas del A69-----------------------
                                If Not ds Is Nothing AndAlso ds.Tables.Contains("t69_base") AndAlso ds.Tables("t69_base").Rows.Count > 0 Then
                                    ' The ID_TABLA value is used as the ID_VARIABLE filter on
                                    ' t69_base, and the number of matching rows sets how many
                                    ' extra columns the schema declares.
                                    Dim dr_69_campo() As DataRow = ds.Tables("t69_base").Select(String.Format("ID_VARIABLE='{0}'", filas_combobox))
                                    ' One ColN entry is written per matching t69_base row,
                                    ' numbered after Col1 and Col2.
                                    For i = 1 To dr_69_campo.Length
                                        'escribo las columnas
                                        swSchema.WriteLine(String.Format("Col{0}=COL{1} Char", i + 2, i))
                                    Next
                                    ' This is an exact, case-sensitive match. For example, 4
                                    ' matching rows write Col3 to Col6 and then Col7.
                                    If A69 = "Entidad Responsable" Then 'debo agregar una columna extra
                                        swSchema.WriteLine(String.Format("Col{0}=COL{1} Char", dr_69_campo.Length + 3, dr_69_campo.Length + 1))
                                    End If
                                End If
                            End If
                        End If
                        swSchema.Close()
                    End Using
                    fsSchema.Close()
                End Using
            Catch ex As Exception
                Dim msg As String = String.Format("GenerarSchemaIniEnCSV Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
        ''' <summary>
        ''' Metodo que recibe una ruta de un archivo csv y retorna su informacion
        ''' en un datatable
        ''' </summary>
        ''' <param name="CSVFilePath">ruta del archivo csv</param>
        Public Shared Function GetCSVFileData69Local(ByVal CSVFilePath As String, dsDatos As DataSet) As DataTable
            Dim Connection As OdbcConnection = Nothing
            Dim DataAdapter As OdbcDataAdapter = Nothing

            Try
                'genedo el schema
                Call GenerarSchemaIniEnCSV69Local(CSVFilePath, dsDatos)
                Dim info As FileInfo = New FileInfo(CSVFilePath)
                Dim resultTable As DataTable = Nothing

                Connection = New OdbcConnection("Driver={Microsoft Text Driver (*.txt; *.csv)}; Dbq=" + info.Directory.FullName + ";")
                Connection.Open()
                DataAdapter = New OdbcDataAdapter(String.Format("SELECT * FROM [{0}]", info.Name.Replace("]", "]]")), Connection)
                resultTable = New DataTable(info.Name.Replace(info.Extension, String.Empty))
                DataAdapter.Fill(resultTable)
                Connection.Close()

                GetCSVFileData69Local = resultTable
            Catch ex As Exception
                Dim msg As String = String.Format("GetCSVFileData Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                If Connection IsNot Nothing AndAlso Connection.State = ConnectionState.Open Then
                    Connection.Close()
                End If
                If Connection IsNot Nothing Then
                    Connection.Dispose()
                End If
                If DataAdapter IsNot Nothing Then
                    DataAdapter.Dispose()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Unlike the catalog-driven version, this writes one extra column for every row of
        ''' t69_base, with no filtering.
        ''' </summary>
        Private Shared Sub GenerarSchemaIniEnCSV69Local(strPath As String, ds As DataSet)
            Try
                Dim info As New FileInfo(strPath)
                Using fsSchema As New FileStream(Path.Combine(info.Directory.FullName, "schema.ini"), FileMode.Create, FileAccess.Write)
                    Using swSchema As New StreamWriter(fsSchema)
                        swSchema.WriteLine(String.Format("[{0}]", info.Name))
                        swSchema.WriteLine("ColNameHeader=True")
                        swSchema.WriteLine("Format=Delimited(|)")
                        swSchema.WriteLine("Col1=COD_SUBIR_NIVEL Char")
                        swSchema.WriteLine("Col2=GLOSA_SUBIR_NIVEL Char")
                        'cantidad de filas del A69-----------------------                
                        For i = 1 To ds.Tables("t69_base").Rows.Count
                            swSchema.WriteLine(String.Format("Col{0}=COL{1} Char", i + 2, i))
                        Next
                        swSchema.Close()
                    End Using
                    fsSchema.Close()
                End Using
            Catch ex As Exception
                Dim msg As String = String.Format("GenerarSchemaIniEnCSV Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the column layout from the dataset's metadata, then parses the CSV text directly,
        ''' with no ODBC or schema.ini.
        ''' </summary>
        Public Shared Function GetCSVFile69New(ByVal CSVFilePath As String, ds As DataSet, Catalogo As String, A69 As String) As DataTable
            Dim dtResultado As DataTable
            Dim reader As StreamReader
            Try
                Dim dt As New DataTable
                Dim tabla69 As DataTable = Nothing
                Dim comboboxcolum As Integer = 0
                Dim columna69 As Integer = 0

                'TABLA69
                Dim dr_variables As DataRow() = ds.Tables("tm_variables").Select(String.Format("NOMBRE_IC='{0}'", Catalogo))
                If dr_variables.Length > 0 Then 'valida si lleva combobox
                    ' A copy is filtered, so deleting rows below leaves ds untouched.
                    tabla69 = ds.Tables("t69_base").Copy
                    '----------------------------------------------------
                    'validacion
                    Dim encontro_combo69 As Boolean
                    ' Columns are built only when tm_combo exists and has rows.
                    encontro_combo69 = If(ds IsNot Nothing AndAlso ds.Tables.Contains("tm_combo") AndAlso ds.Tables("tm_combo").Rows.Count > 0, True, False)

                    If encontro_combo69 = True Then
                        Dim comboBox_con_valor As Boolean
                        comboBox_con_valor = If(ds IsNot Nothing AndAlso ds.Tables.Contains("t69_combo") AndAlso ds.Tables("t69_combo").Rows.Count > 0, True, False)
                        If comboBox_con_valor = True Then
                            ' The t69_combo row for this variable gives CANT_COLUMNAS, the
                            ' leading-column count, and NUM_COLUMNAS, the blank-row count. At
                            ' least one row must match, or (0) throws.
                            Dim dr_valor_combobox() As DataRow = ds.Tables("t69_combo").Select(String.Format("ID_COMBO='{0}'", dr_variables(0)("ID_VARIABLE")))
                            comboboxcolum = Convert.ToInt32(dr_valor_combobox(0)("CANT_COLUMNAS")) 'cantidad de columnas del combobox
                            columna69 = Convert.ToInt32(dr_valor_combobox(0)("NUM_COLUMNAS"))
                        End If
                        '------------------------------------------------------

                        'elimino las filas que no corresponden a la variable
                        For fila = tabla69.Rows.Count - 1 To 0 Step -1
                            Dim drFila As DataRow = tabla69.Rows(fila)
                            If drFila("ID_TABLA").ToString() <> dr_variables(0)("ID_VARIABLE") Or drFila("ORDEN").ToString() = "0" Then
                                drFila.Delete()
                            End If
                        Next
                        ' AcceptChanges removes the rows marked as deleted, so later loops see
                        ' only kept rows.
                        tabla69.AcceptChanges()

                        ' ORDEN is swapped for an Int32 column so the sort is numeric: "10" comes
                        ' after "9" rather than between "1" and "2". ImportRow matches columns by
                        ' name and converts the values.
                        Dim tablaOrdenada As DataTable = ds.Tables("t69_base").Clone()
                        tablaOrdenada.Columns.Remove(tablaOrdenada.Columns("ORDEN"))
                        tablaOrdenada.Columns.Add("ORDEN", Type.GetType("System.Int32"))
                        For Each filaBase As DataRow In tabla69.Rows
                            Dim filaNueva As DataRow = tablaOrdenada.NewRow
                            filaBase("ORDEN") = Convert.ToInt32(filaBase("ORDEN"))
                            filaNueva = filaBase
                            tablaOrdenada.ImportRow(filaNueva)
                        Next
                        ' ToTable turns the sorted view into a new table whose rows are physically
                        ' in ORDEN order.
                        tablaOrdenada.DefaultView.Sort = "ORDEN ASC"
                        tablaOrdenada = tablaOrdenada.DefaultView.ToTable()

                        If tablaOrdenada IsNot Nothing AndAlso tablaOrdenada.Rows.Count > 0 Then
                            ' ORDEN > 0 also drops any negative values that passed the earlier "0"
                            ' check.
                            Dim filasColumnas As DataRow() = tablaOrdenada.Select("ORDEN > 0")
                            ' CANT_COLUMNAS of 3 adds COL1 and COL2 before the descriptive
                            ' columns; a value of 0 or 1 adds none.
                            If comboboxcolum > 1 Then
                                For col = 1 To comboboxcolum - 1
                                    dt.Columns.Add(String.Format("COL{0}", col))
                                Next
                            End If
                            For Each filaColumna As DataRow In filasColumnas
                                ' Only top-level rows, with ID_PADRE "0" or empty, become columns,
                                ' in ORDEN order and named by GLOSA; a repeated GLOSA throws.
                                If filaColumna("ID_PADRE").ToString() = "0" Or filaColumna("ID_PADRE").ToString() = String.Empty Then
                                    dt.Columns.Add(filaColumna("GLOSA").ToString())
                                End If
                            Next
                        End If
                    End If
                End If

                'read file and remove all blank space
                reader = New StreamReader(CSVFilePath, System.Text.Encoding.Default)
                Dim strPZ As String = reader.ReadToEnd
                ' Every whitespace character except line breaks, and every parenthesis, is
                ' removed. The result is read again below from memory, so the input file on
                ' disk keeps its content.
                Dim str = Regex.Replace(strPZ, "([(\t\f\v)]|[^\S\r\n])+", String.Empty)
                reader.Close()
                reader.Dispose()

                ' The cleaned text is read from memory, so the rest of the method parses the
                ' stripped content rather than the file.
                reader = New StreamReader(New MemoryStream(System.Text.Encoding.Default.GetBytes(str)), System.Text.Encoding.Default)
                Dim text_rango As Boolean = False
                ' Lines are skipped up to and including the first one containing
                ' "glosa_subir_nivel" (case-sensitive, after spaces were removed). If no line has
                ' it, ReadLine returns Nothing at the end and ToString throws.
                Do While Not text_rango
                    If reader.ReadLine().ToString().Contains("glosa_subir_nivel") Then
                        text_rango = True
                    End If
                Loop

                ' NUM_COLUMNAS above 1 puts that many blank rows at the top of the result: a value
                ' of 2 gives two empty rows before the data.
                If columna69 > 1 Then
                    For i = 1 To columna69
                        'insertar una fila vacia por cada columna del combobox
                        Dim dtcolumna As DataRow = dt.NewRow
                        dt.Rows.Add(dtcolumna)
                    Next
                End If

                Do While Not reader.EndOfStream()
                    ' "[|]+" treats a run of pipes as one separator, so empty fields disappear and
                    ' later values shift left: "a||b" gives "a" and "b".
                    Dim Splitter As String() = Regex.Split(reader.ReadLine(), "[|]+") 'me divide en un arreglo cada valor del 1 al ultimo valor de las filas

                    Dim Registro As DataRow = dt.NewRow
                    'va a iniciar en cero contra la cantidad de columnas con un splitter de arreglo
                    For index = 0 To dt.Columns.Count - 1
                        'para empezar hay que porder evaluar si los largos de las lineas son correctos.
                        If Splitter.Length = dt.Columns.Count Then
                            Registro(index) = Splitter(index)

                        Else
                            If index <= Splitter.Length - 1 Then
                                Registro(index) = Splitter(index)
                            End If
                        End If

                    Next

                    dt.Rows.Add(Registro)
                Loop

                reader.Close()
                reader.Dispose()

                dtResultado = dt

            Catch ex As Exception
                Dim msg As String = String.Format("GetCSVFile69New Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                ' The Finally block disposes the reader whether parsing succeeded or failed.
                If reader IsNot Nothing Then reader.Dispose()
            End Try

            Return dtResultado
        End Function

        Public Shared Function GetCSVFile69NewLocal(ByVal CSVFilePath As String) As DataTable
            Dim dtResultado As DataTable
            Dim reader As StreamReader
            Try
                Dim dt As New DataTable

                reader = New StreamReader(CSVFilePath, System.Text.Encoding.Default)
                ' The first line must exist, or ReadLine returns Nothing and Split throws.
                ' Single-character splitting keeps empty fields, so "a||b" gives three names;
                ' DataTable names an empty one by default and throws on a duplicate.
                Dim Splits() As String = reader.ReadLine.Split("|"c)

                For Each nombreColumna As String In Splits
                    ' Apostrophes are stripped from header names only; data values keep them.
                    dt.Columns.Add(nombreColumna.Replace("'", ""))
                Next

                While reader.EndOfStream = False
                    ' Each data line is split on every "|", so empty fields keep their positions,
                    ' unlike GetCSVFile69New.
                    Dim Splitter As String() = reader.ReadLine.Split("|"c)

                    Dim dr = dt.NewRow
                    'va a iniciar en cero contra la cantidad de columnas con un splitter de arreglo
                    For index = 0 To dt.Columns.Count - 1
                        'para empezar hay que porder evaluar si los largos de las lineas son correctos.
                        If Splitter.Length = dt.Columns.Count Then
                            dr(index) = Splitter(index)

                        Else
                            If index <= Splitter.Length - 1 Then
                                dr(index) = Splitter(index)
                            End If
                        End If

                    Next

                    dt.Rows.Add(dr)

                End While

                reader.Close()
                reader.Dispose()

                dtResultado = dt
            Catch ex As Exception
                Dim msg As String = String.Format("GetCSVFile69NewLocal Error: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                If reader IsNot Nothing Then reader.Dispose()
            End Try

            Return dtResultado
        End Function

        Public Shared Function GetDataOfExcel(ByVal FileName As String) As Object
            Dim workbook As DevExpress.Spreadsheet.Workbook = Nothing
            Try
                Dim dst As New DataSet
                workbook = New DevExpress.Spreadsheet.Workbook
                ' FileMode.Open requires an existing file, and the content is always parsed as
                ' XLSX whatever its extension.
                Using stream As New FileStream(FileName, FileMode.Open)
                    workbook.LoadDocument(stream, DevExpress.Spreadsheet.DocumentFormat.Xlsx)
                    For i = 0 To workbook.Worksheets.Count - 1
                        ' LastUsedIndex is zero-based, so both loops below include it as their
                        ' upper bound.
                        Dim intLastRow As Integer = workbook.Worksheets(i).Rows.LastUsedIndex
                        Dim intLastColumn = workbook.Worksheets(i).Columns.LastUsedIndex
                        Dim dt As New DataTable(workbook.Worksheets(i).Name)
                        Dim strColName As String = String.Empty
                        Dim rowdt As DataRow

                        For c = 0 To intLastColumn
                            ' Row 0 supplies the headers. TextValue is Nothing for a non-text
                            ' cell, so a numeric header in column 2 becomes "Otro2".
                            strColName = workbook.Worksheets(i).Columns(c)(0).Value.TextValue
                            dt.Columns.Add(IIf(strColName IsNot Nothing, strColName, String.Format("Otro{0}", c)))
                        Next

                        ' Data starts at row 1 because row 0 held the headers; each sheet becomes
                        ' a table named after the sheet.
                        For r = 1 To intLastRow
                            rowdt = dt.NewRow
                            For c = 0 To intLastColumn
                                rowdt(c) = workbook.Worksheets(i).Columns(c)(r).Value
                            Next
                            dt.Rows.Add(rowdt)
                        Next

                        dst.Tables.Add(dt)
                    Next
                    ' The DataSet is returned typed as Object, so callers must cast it.
                    Return dst
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_Excel --> GetDataOfExcel. Se produjo un error: {0}", ex.Message))
            Finally
                ' The DevExpress workbook is disposed in Finally, after both success and failure.
                workbook.Dispose()
            End Try
        End Function
    End Class
End Namespace
