' Stand-in for DevExpress.Spreadsheet.Workbook as CLS_Excel.GetDataOfExcel uses it: loads an xlsx workbook
' (through ClosedXML) and reads its sheets cell by cell, with 0-based row and column indexes.
Imports System.IO
Imports ClosedXML.Excel

Namespace DevExpress.Spreadsheet

    Public Enum DocumentFormat
        Xlsx = 0
    End Enum

    Public Class Workbook
        Implements IDisposable

        Private mBook As XLWorkbook
        Private ReadOnly mSheets As New List(Of Worksheet)

        Public ReadOnly Property Worksheets As IList(Of Worksheet)
            Get
                Return mSheets
            End Get
        End Property

        Public Sub LoadDocument(ByVal stream As Stream, ByVal format As DocumentFormat)
            Dispose()
            mBook = New XLWorkbook(stream)
            For Each ws As IXLWorksheet In mBook.Worksheets
                mSheets.Add(New Worksheet(ws))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mSheets.Clear()
            If mBook IsNot Nothing Then mBook.Dispose()
            mBook = Nothing
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly mSheet As IXLWorksheet

        Friend Sub New(ByVal sheet As IXLWorksheet)
            mSheet = sheet
            Rows = New RowCollection(sheet)
            Columns = New ColumnCollection(sheet)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mSheet.Name
            End Get
        End Property

        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Columns As ColumnCollection
    End Class

    Public Class RowCollection
        Private ReadOnly mSheet As IXLWorksheet

        Friend Sub New(ByVal sheet As IXLWorksheet)
            mSheet = sheet
        End Sub

        ''' <summary>Index of the last row that holds something; -1 on an empty sheet.</summary>
        Public ReadOnly Property LastUsedIndex As Integer
            Get
                Dim last As IXLRow = mSheet.LastRowUsed()
                Return If(last Is Nothing, -1, last.RowNumber() - 1)
            End Get
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly mSheet As IXLWorksheet

        Friend Sub New(ByVal sheet As IXLWorksheet)
            mSheet = sheet
        End Sub

        ''' <summary>Index of the last column that holds something; -1 on an empty sheet.</summary>
        Public ReadOnly Property LastUsedIndex As Integer
            Get
                Dim last As IXLColumn = mSheet.LastColumnUsed()
                Return If(last Is Nothing, -1, last.ColumnNumber() - 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return New Column(mSheet, index)
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly mSheet As IXLWorksheet
        Private ReadOnly mIndex As Integer

        Friend Sub New(ByVal sheet As IXLWorksheet, ByVal index As Integer)
            mSheet = sheet
            mIndex = index
        End Sub

        ''' <summary>The cell of this column in the row at rowIndex.</summary>
        Default Public ReadOnly Property Item(ByVal rowIndex As Integer) As Cell
            Get
                Return New Cell(mSheet.Cell(rowIndex + 1, mIndex + 1))
            End Get
        End Property
    End Class

    Public Class Cell
        Private ReadOnly mCell As IXLCell

        Friend Sub New(ByVal cell As IXLCell)
            mCell = cell
        End Sub

        Public ReadOnly Property Value As CellValue
            Get
                Return New CellValue(mCell)
            End Get
        End Property
    End Class

    ''' <summary>A cell's value; as text it reads as the cell shows it.</summary>
    Public Class CellValue
        Private ReadOnly mCell As IXLCell

        Friend Sub New(ByVal cell As IXLCell)
            mCell = cell
        End Sub

        ''' <summary>The text of a text cell; Nothing for numbers, dates, booleans and empty cells.</summary>
        Public ReadOnly Property TextValue As String
            Get
                If mCell.IsEmpty() OrElse mCell.DataType <> XLDataType.Text Then Return Nothing
                Return mCell.GetString()
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' ClosedXML keeps no format text for Excel's built-in date formats, so dates are written out here.
            If mCell.DataType = XLDataType.DateTime Then
                Dim d As Date = mCell.GetDateTime()
                Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString(), d.ToString())
            End If
            Return mCell.GetFormattedString()
        End Function
    End Class

End Namespace
