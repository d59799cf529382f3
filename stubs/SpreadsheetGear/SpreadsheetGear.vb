' Stand-in for SpreadsheetGear (Factory, IWorkbook, IWorksheets, ISheets, IWorksheet, IRange, FileFormat and
' SpreadsheetGear.Data's flags) as CLS_Excel, CLS_BookVirtual and CLS_EXCEL_SUPPORT_DATA use them. Workbooks
' are read and written through ClosedXML, which knows only the Open XML format: a workbook saved as Excel8
' (.xls) holds Open XML, and an old binary .xls file cannot be opened.
Imports System.IO
Imports ClosedXML.Excel

Namespace SpreadsheetGear

    Public Enum FileFormat
        Excel8 = 0
    End Enum

    Public NotInheritable Class Factory
        Private Sub New()
        End Sub

        ''' <summary>A new workbook with one empty sheet, "Sheet1".</summary>
        Public Shared Function GetWorkbook() As IWorkbook
            Return New Workbook(Nothing)
        End Function

        ''' <summary>Opens a workbook file; a file that is no Open XML workbook throws.</summary>
        Public Shared Function GetWorkbook(ByVal fileName As String) As IWorkbook
            Return New Workbook(fileName)
        End Function

        ''' <summary>Workbook sets group workbooks for calculation; the stand-in keeps none.</summary>
        Public Shared Sub GetWorkbookSet()
        End Sub
    End Class

    Public Interface IWorkbook
        ReadOnly Property Worksheets As IWorksheets
        ReadOnly Property Sheets As ISheets
        Sub SaveAs(ByVal fileName As String, ByVal fileFormat As FileFormat)
        Sub Close()
        Function GetDataSet(ByVal flags As Data.GetDataFlags) As DataSet
    End Interface

    Public Interface IWorksheets
        Default ReadOnly Property Item(ByVal index As Integer) As IWorksheet
        Default ReadOnly Property Item(ByVal name As String) As IWorksheet
        Function Add() As IWorksheet
    End Interface

    Public Interface ISheets
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As IWorksheet
    End Interface

    Public Interface IWorksheet
        Property Name As String
        ReadOnly Property Cells(ByVal address As String) As IRange
        ReadOnly Property UsedRange As IRange
    End Interface

    Public Interface IRange
        ReadOnly Property Columns As IRange
        Sub CopyFromDataTable(ByVal dataTable As DataTable, ByVal flags As Data.SetDataFlags)
        Sub AutoFit()
    End Interface

    ' A workbook over a ClosedXML workbook; sheet indexes count from 0.
    Friend Class Workbook
        Implements IWorkbook, IWorksheets, ISheets

        Private mBook As XLWorkbook

        Friend Sub New(ByVal fileName As String)
            If fileName Is Nothing Then
                mBook = New XLWorkbook()
                mBook.Worksheets.Add("Sheet1")
            Else
                ' Read from memory, so that the file's extension (.xls) does not matter.
                mBook = New XLWorkbook(New MemoryStream(File.ReadAllBytes(fileName)))
            End If
        End Sub

        Public ReadOnly Property Worksheets As IWorksheets Implements IWorkbook.Worksheets
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Sheets As ISheets Implements IWorkbook.Sheets
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ISheets.Count
            Get
                Return mBook.Worksheets.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As IWorksheet Implements IWorksheets.Item, ISheets.Item
            Get
                Return New Worksheet(mBook.Worksheet(index + 1))
            End Get
        End Property

        Public ReadOnly Property Item(ByVal name As String) As IWorksheet Implements IWorksheets.Item
            Get
                Return New Worksheet(mBook.Worksheet(name))
            End Get
        End Property

        ''' <summary>Adds a sheet at the end, named "Sheet" and the next free number.</summary>
        Public Function Add() As IWorksheet Implements IWorksheets.Add
            Dim n As Integer = mBook.Worksheets.Count + 1
            While mBook.Worksheets.Contains("Sheet" & n)
                n += 1
            End While
            Return New Worksheet(mBook.Worksheets.Add("Sheet" & n))
        End Function

        Public Sub SaveAs(ByVal fileName As String, ByVal fileFormat As FileFormat) Implements IWorkbook.SaveAs
            Using ms As New MemoryStream()
                mBook.SaveAs(ms)
                File.WriteAllBytes(fileName, ms.ToArray())
            End Using
        End Sub

        Public Sub Close() Implements IWorkbook.Close
            If mBook IsNot Nothing Then mBook.Dispose()
            mBook = Nothing
        End Sub

        ''' <summary>
        ''' One table per sheet, named after it: the first used row gives the column names, each later row a
        ''' data row with the cells' values (numbers, dates, booleans, text; DBNull for empty cells).
        ''' </summary>
        Public Function GetDataSet(ByVal flags As Data.GetDataFlags) As DataSet Implements IWorkbook.GetDataSet
            Dim ds As New DataSet()
            For Each ws As IXLWorksheet In mBook.Worksheets
                Dim dt As New DataTable(ws.Name)
                Dim used As IXLRange = ws.RangeUsed()
                If used IsNot Nothing Then
                    Dim colCount As Integer = used.ColumnCount()
                    For c As Integer = 1 To colCount
                        dt.Columns.Add(used.Cell(1, c).GetFormattedString(), GetType(Object))
                    Next
                    For r As Integer = 2 To used.RowCount()
                        Dim row As DataRow = dt.NewRow()
                        For c As Integer = 1 To colCount
                            Dim cell As IXLCell = used.Cell(r, c)
                            row(c - 1) = If(cell.IsEmpty(), DBNull.Value, cell.Value)
                        Next
                        dt.Rows.Add(row)
                    Next
                End If
                ds.Tables.Add(dt)
            Next
            Return ds
        End Function
    End Class

    Friend Class Worksheet
        Implements IWorksheet

        Private ReadOnly mSheet As IXLWorksheet

        Friend Sub New(ByVal sheet As IXLWorksheet)
            mSheet = sheet
        End Sub

        Public Property Name As String Implements IWorksheet.Name
            Get
                Return mSheet.Name
            End Get
            Set(ByVal value As String)
                mSheet.Name = value
            End Set
        End Property

        ''' <summary>The range at an A1-style address ("A1", "B2:D9").</summary>
        Public ReadOnly Property Cells(ByVal address As String) As IRange Implements IWorksheet.Cells
            Get
                Return New Range(mSheet.Range(address))
            End Get
        End Property

        ''' <summary>The range from the first to the last cell that holds something (A1 on an empty sheet).</summary>
        Public ReadOnly Property UsedRange As IRange Implements IWorksheet.UsedRange
            Get
                Return New Range(If(mSheet.RangeUsed(), mSheet.Range("A1")))
            End Get
        End Property
    End Class

    Friend Class Range
        Implements IRange

        Private ReadOnly mRange As IXLRange

        Friend Sub New(ByVal range As IXLRange)
            mRange = range
        End Sub

        ''' <summary>The same cells, taken as whole columns (for AutoFit).</summary>
        Public ReadOnly Property Columns As IRange Implements IRange.Columns
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Fits the width of each of the range's columns to its contents.</summary>
        Public Sub AutoFit() Implements IRange.AutoFit
            mRange.Worksheet.Columns(mRange.RangeAddress.FirstAddress.ColumnNumber, mRange.RangeAddress.LastAddress.ColumnNumber).AdjustToContents()
        End Sub

        ''' <summary>
        ''' Writes the column names in the range's first row and the rows below them. With AllText every value is
        ''' written as text; otherwise numbers, dates and booleans keep their type. DBNull leaves the cell empty.
        ''' </summary>
        Public Sub CopyFromDataTable(ByVal dataTable As DataTable, ByVal flags As Data.SetDataFlags) Implements IRange.CopyFromDataTable
            Dim ws As IXLWorksheet = mRange.Worksheet
            Dim top As Integer = mRange.RangeAddress.FirstAddress.RowNumber
            Dim left As Integer = mRange.RangeAddress.FirstAddress.ColumnNumber
            Dim allText As Boolean = (flags And Data.SetDataFlags.AllText) = Data.SetDataFlags.AllText
            For c As Integer = 0 To dataTable.Columns.Count - 1
                ws.Cell(top, left + c).SetValue(Of String)(dataTable.Columns(c).ColumnName)
            Next
            For r As Integer = 0 To dataTable.Rows.Count - 1
                For c As Integer = 0 To dataTable.Columns.Count - 1
                    Dim value As Object = dataTable.Rows(r)(c)
                    If IsDBNull(value) Then Continue For
                    Dim cell As IXLCell = ws.Cell(top + 1 + r, left + c)
                    If allText OrElse TypeOf value Is String Then
                        cell.SetValue(Of String)(Convert.ToString(value))
                    Else
                        cell.Value = value
                        ' Dates keep a date format (Excel's short date, or date and time).
                        If TypeOf value Is Date Then cell.Style.NumberFormat.NumberFormatId = If(CDate(value).TimeOfDay = TimeSpan.Zero, 14, 22)
                    End If
                Next
            Next
        End Sub
    End Class

End Namespace

Namespace SpreadsheetGear.Data

    ''' <summary>How GetDataSet reads; the stand-in reads every workbook the one way its callers need.</summary>
    <Flags>
    Public Enum GetDataFlags
        None = 0
    End Enum

    <Flags>
    Public Enum SetDataFlags
        None = 0
        AllText = 1
    End Enum

End Namespace
