' Stand-in for DevExpress.XtraGrid (grid control and its grid view), DevExpress.XtraPrinting (Excel export
' options) and DevExpress.Export, as CLS_Excel.ExportToExcel uses them. The grid is a WinForms DataGridView;
' the view's export writes its rows to an Excel workbook through ClosedXML.
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports ClosedXML.Excel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraGrid

    Public Class GridControl
        Inherits DataGridView

        Private mDefaultView As Views.Grid.GridView

        ''' <summary>The view that shows the grid's data source.</summary>
        Public ReadOnly Property DefaultView As Views.Grid.GridView
            Get
                If mDefaultView Is Nothing Then mDefaultView = New Views.Grid.GridView(Me)
                Return mDefaultView
            End Get
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class GridColumn
        Private ReadOnly mColumn As DataGridViewColumn

        Friend Sub New(ByVal column As DataGridViewColumn)
            mColumn = column
        End Sub

        ''' <summary>Widens or narrows the column to fit its header and cells.</summary>
        Public Sub BestFit()
            mColumn.DataGridView.AutoResizeColumn(mColumn.Index, DataGridViewAutoSizeColumnMode.AllCells)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Class GridView
        Inherits Component

        Private ReadOnly mGrid As GridControl
        Private mBorderStyle As BorderStyles

        Friend Sub New(ByVal grid As GridControl)
            mGrid = grid
            OptionsPrint = New GridOptionsPrint()
            OptionsBehavior = New GridOptionsBehavior(grid)
            OptionsView = New GridOptionsView(grid)
        End Sub

        Public ReadOnly Property OptionsPrint As GridOptionsPrint
        Public ReadOnly Property OptionsBehavior As GridOptionsBehavior
        Public ReadOnly Property OptionsView As GridOptionsView

        ''' <summary>The grid's columns, once its data source is bound.</summary>
        Public ReadOnly Property Columns As IList(Of GridColumn)
            Get
                EnsureBound()
                Return mGrid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) New GridColumn(c)).ToList()
            End Get
        End Property

        ''' <summary>Flat is drawn as a single line.</summary>
        Public Property BorderStyle As BorderStyles
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As BorderStyles)
                mBorderStyle = value
                mGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            End Set
        End Property

        Public Sub ExportToXlsx(ByVal filePath As String, ByVal options As XlsxExportOptionsEx)
            Export(filePath, options)
        End Sub

        ''' <summary>ClosedXML writes only the Open XML format, so the .xls file holds an Open XML workbook.</summary>
        Public Sub ExportToXls(ByVal filePath As String, ByVal options As XlsExportOptionsEx)
            Export(filePath, options)
        End Sub

        ' As shown (WYSIWYG): the visible columns in display order under their header text, then every row;
        ' values as their shown text when the options ask for text.
        Private Sub Export(ByVal filePath As String, ByVal options As XlExportOptionsBase)
            EnsureBound()
            Dim cols = mGrid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            Using wb As New XLWorkbook()
                Dim ws As IXLWorksheet = wb.Worksheets.Add("Sheet1")
                For c As Integer = 0 To cols.Count - 1
                    ws.Cell(1, c + 1).SetValue(Of String)(cols(c).HeaderText)
                Next
                Dim r As Integer = 2
                For Each row As DataGridViewRow In mGrid.Rows
                    If row.IsNewRow Then Continue For
                    For c As Integer = 0 To cols.Count - 1
                        Dim cell As DataGridViewCell = row.Cells(cols(c).Index)
                        Dim value As Object = If(options.AsText, cell.FormattedValue, cell.Value)
                        If value Is Nothing OrElse IsDBNull(value) Then Continue For
                        If TypeOf value Is String Then
                            ws.Cell(r, c + 1).SetValue(Of String)(CStr(value))
                        Else
                            ws.Cell(r, c + 1).Value = value
                            ' Dates keep a date format (Excel's short date, or date and time).
                            If TypeOf value Is Date Then ws.Cell(r, c + 1).Style.NumberFormat.NumberFormatId = If(CDate(value).TimeOfDay = TimeSpan.Zero, 14, 22)
                        End If
                    Next
                    r += 1
                Next
                ws.Columns().AdjustToContents()
                Using ms As New MemoryStream()
                    wb.SaveAs(ms)
                    File.WriteAllBytes(filePath, ms.ToArray())
                End Using
            End Using
        End Sub

        ' A grid that is on no form yet binds its data source once it has a binding context.
        Private Sub EnsureBound()
            If mGrid.BindingContext Is Nothing Then mGrid.BindingContext = New BindingContext()
        End Sub
    End Class

    ''' <summary>Print settings; the code prints nothing through them, so they are only kept.</summary>
    Public Class GridOptionsPrint
        Public Property PrintFooter As Boolean
        Public Property UsePrintStyles As Boolean
        Public Property AutoWidth As Boolean
        Public Property ExpandAllDetails As Boolean
        Public Property ExpandAllGroups As Boolean
        Public Property PrintDetails As Boolean
    End Class

    Public Class GridOptionsBehavior
        Private ReadOnly mGrid As GridControl

        Friend Sub New(ByVal grid As GridControl)
            mGrid = grid
        End Sub

        ''' <summary>Whether the grid makes its columns from the data source.</summary>
        Public Property AutoPopulateColumns As Boolean
            Get
                Return mGrid.AutoGenerateColumns
            End Get
            Set(ByVal value As Boolean)
                mGrid.AutoGenerateColumns = value
            End Set
        End Property
    End Class

    Public Class GridOptionsView
        Private ReadOnly mGrid As GridControl

        Friend Sub New(ByVal grid As GridControl)
            mGrid = grid
        End Sub

        ''' <summary>True stretches the columns over the grid's width; False leaves each column its own width.</summary>
        Public Property ColumnAutoWidth As Boolean
            Get
                Return mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End Get
            Set(ByVal value As Boolean)
                mGrid.AutoSizeColumnsMode = If(value, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.Export

    Public Enum ExportType
        WYSIWYG = 0
    End Enum

End Namespace

Namespace DevExpress.XtraPrinting

    Public Enum TextExportMode
        Text = 0
    End Enum

    Public Enum XlsxExportMode
        SingleFile = 0
    End Enum

    Public MustInherit Class XlExportOptionsBase
        Public Property ExportType As DevExpress.Export.ExportType
        Public Property SuppressMaxRowsWarning As Boolean

        ' Whether values are written as the text the grid shows.
        Friend Overridable ReadOnly Property AsText As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class XlsxExportOptionsEx
        Inherits XlExportOptionsBase

        Private ReadOnly mTextExportMode As TextExportMode

        Public Sub New(ByVal textExportMode As TextExportMode)
            mTextExportMode = textExportMode
        End Sub

        Public Property ExportMode As XlsxExportMode

        Friend Overrides ReadOnly Property AsText As Boolean
            Get
                Return mTextExportMode = TextExportMode.Text
            End Get
        End Property
    End Class

    Public Class XlsExportOptionsEx
        Inherits XlExportOptionsBase
    End Class

End Namespace
