' Shows a DataTable in a details-style ListView, with one column per table column and one item per
' row. Assigning DataSource clears the list, adds the headers and then adds the rows. Each
' column's width starts at the measured width of its upper-cased header and grows to fit the
' widest cell text. Every step catches its own errors and shows them in a message box instead of
' throwing them, so a failed build can leave the list partly filled.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Controls
Public Class CTRL_LISTVIEW_DETAILS

    Private _DataSource As DataTable
    Public Property DataSource() As DataTable
        Get
            Return _DataSource
        End Get
        Set(ByVal Value As DataTable)
            _DataSource = Value
            ' Each assignment replaces the columns and rows the list already holds.
            lstvDetails.Clear()
            ' Assigning Nothing leaves the list empty, because AddControl skips both steps when no
            ' table is set.
            AddControl()
        End Set
    End Property

    Public ReadOnly Property FocusedItem() As ListViewItem
        Get
            Return lstvDetails.FocusedItem
        End Get
    End Property

    Public Sub AddControl()
        Try
            Dim xColumnas As Boolean = (_DataSource IsNot Nothing)
            If (xColumnas) Then
                ' Columns must exist before rows are added, since AddRows widens columns by index
                ' and skips any index that has no column yet.
                AddColumns()
                AddRows()
            End If
        Catch ex As Exception
            MessageBox.Show("HUFFF, " & ex.TargetSite.Name & " - Err: " & ex.Message, "Mansajeria", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AddColumns()
        Try
            Dim xDataColumn As DataColumn
            For Each xDataColumn In _DataSource.Columns
                lstvDetails.Columns.Add(xDataColumn.ColumnName.Trim.ToUpper, SetColumnWidth(xDataColumn.ColumnName.Trim.ToUpper), HorizontalAlignment.Left)
            Next
        Catch ex As Exception
            MessageBox.Show("Err, " & ex.TargetSite.Name & " - Err: " & ex.Message, "Mansajeria", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function SetColumnWidth(str As String) As Integer
        Dim xReturn As Integer = 0
        Try
            Using xgraphic As Graphics = Graphics.FromHwnd(lstvDetails.Handle), sf As New StringFormat(StringFormat.GenericTypographic)
                ' The width is the typographic text width, wrapped at 500, plus 20 pixels of
                ' padding, converted to Integer; for example, 73.6 becomes 93.6, which rounds to
                ' 94.
                xReturn = xgraphic.MeasureString(str, lstvDetails.Font, 500, sf).Width + 20
            End Using
            Return xReturn
        Catch ex As Exception
            MessageBox.Show("Err, " & ex.TargetSite.Name & " - Err: " & ex.Message, "Mansajeria", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached only after an exception, so the width is 0.
        Return xReturn
    End Function

    Private Sub AddRows()
        Dim xItem As ListViewItem = Nothing
        'Se recorren las filas del DatatTable
        Try
            Dim drFila As DataRow
            For Each drFila In _DataSource.Rows
                'Se recorren las columnas
                Dim Index As Integer = 0
                If _DataSource.Columns.Count > 0 Then
                    Dim dcColumna As DataColumn
                    For Each dcColumna In _DataSource.Columns
                        ' The first column's value becomes the item text and later values become
                        ' subitems, in the same order as the headers.
                        Dim Inicio As Boolean = (Index = 0)
                        If Inicio Then
                            xItem = New ListViewItem(drFila(dcColumna.ColumnName).ToString().Trim())
                        Else
                            xItem.SubItems.Add(drFila(dcColumna.ColumnName).ToString().Trim())
                        End If
                        Dim xColumnWidth As Double = SetColumnWidth(drFila(dcColumna.ColumnName).ToString().Trim())
                        ' Widths only grow, so each column ends at the largest of its header width
                        ' and its cell widths.
                        Dim xMayorWidth As Boolean = (Index < lstvDetails.Columns.Count) AndAlso (lstvDetails.Columns(Index).Width < xColumnWidth)
                        If xMayorWidth Then lstvDetails.Columns(Index).Width = xColumnWidth
                        Index = Index + 1
                    Next
                End If
                lstvDetails.Items.Add(xItem)
            Next
        Catch ex As Exception
            MessageBox.Show("Err, " & ex.TargetSite.Name & " - Err: " & ex.Message, "Mansajeria", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
