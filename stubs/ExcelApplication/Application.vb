' Stand-in for Excel's automation object "Excel.Application" as Funciones.ExportaDataGrid2Excel drives it
' late-bound: SheetsInNewWorkbook, Workbooks.Add, Worksheets(i).Select, Cells(row, column).Formula and
' Visible. The workbooks are ClosedXML workbooks; making the application visible, which shows them to the
' user in Excel, writes each one to the temporary folder as BookN.xlsx (N counts the workbooks added).
Imports System.IO
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly mBooks As New List(Of Workbook)
        Private mActiveBook As Workbook
        Private mVisible As Boolean

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        ''' <summary>How many sheets a workbook gets from Workbooks.Add.</summary>
        Public Property SheetsInNewWorkbook As Integer = 1

        Public ReadOnly Property Workbooks As Workbooks

        ''' <summary>A sheet of the active workbook, numbered from 1.</summary>
        Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
            Get
                Return mActiveBook.Sheets(index - 1)
            End Get
        End Property

        ''' <summary>A cell of the active sheet, row and column numbered from 1.</summary>
        Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
            Get
                Return New Range(mActiveBook.ActiveSheet.Sheet.Cell(row, column))
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                If value Then
                    For Each book As Workbook In mBooks
                        book.Save()
                    Next
                End If
            End Set
        End Property

        Friend Function AddWorkbook() As Workbook
            Dim book As New Workbook(mBooks.Count + 1, SheetsInNewWorkbook)
            mBooks.Add(book)
            mActiveBook = book
            Return book
        End Function
    End Class

    Public Class Workbooks
        Private ReadOnly mApp As Application

        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub

        ''' <summary>A new workbook, which becomes the active one.</summary>
        Public Function Add() As Workbook
            Return mApp.AddWorkbook()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mBook As New XLWorkbook()
        Private ReadOnly mNumber As Integer
        Friend ReadOnly Sheets As New List(Of Worksheet)
        Friend ActiveSheet As Worksheet

        Friend Sub New(ByVal number As Integer, ByVal sheetCount As Integer)
            mNumber = number
            For i As Integer = 1 To Math.Max(1, sheetCount)
                Sheets.Add(New Worksheet(Me, mBook.Worksheets.Add("Sheet" & i)))
            Next
            ActiveSheet = Sheets(0)
        End Sub

        Friend Sub Save()
            mBook.SaveAs(Path.Combine(Path.GetTempPath(), "Book" & mNumber & ".xlsx"))
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly mBook As Workbook
        Friend ReadOnly Sheet As IXLWorksheet

        Friend Sub New(ByVal book As Workbook, ByVal sheet As IXLWorksheet)
            mBook = book
            Me.Sheet = sheet
        End Sub

        ''' <summary>Makes this the active sheet of its workbook.</summary>
        Public Sub [Select]()
            mBook.ActiveSheet = Me
        End Sub
    End Class

    Public Class Range
        Private ReadOnly mCell As IXLCell

        Friend Sub New(ByVal cell As IXLCell)
            mCell = cell
        End Sub

        ''' <summary>
        ''' Text that starts with "=" is a formula; any other value is entered as Excel takes typed input (text
        ''' that reads as a number becomes a number). Nothing or DBNull empties the cell.
        ''' </summary>
        Public Property Formula As Object
            Get
                Return If(mCell.HasFormula, "=" & mCell.FormulaA1, mCell.Value)
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    mCell.Value = String.Empty
                ElseIf TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then
                    mCell.FormulaA1 = CStr(value).Substring(1)
                Else
                    mCell.Value = value
                End If
            End Set
        End Property
    End Class

End Namespace
