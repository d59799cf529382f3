' Grid column that draws each cell as an icon chosen by a caller-supplied row-to-index delegate,
' and blocks editing when mapped to Icon.
Imports LORVAVEX.DA
Imports LORVAVEX.BO
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports LORVAVEX.EVRERA.Components

Namespace Controls
	Public Class CLS_ICON_COLUMN
		Inherits System.Windows.Forms.DataGridTextBoxColumn

		Public Sub New(Icons As ImageList, getIconIndex As delegateGetIconIndexForRow)
			MyBase.New()
			Me.IconsImagelist = Icons
			Me._getIconIndex = getIconIndex
		End Sub

		Private WithEvents IconsImagelist As ImageList


		Private _getIconIndex As delegateGetIconIndexForRow

		Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, _
		ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, _
		ByVal foreBrush As Brush, ByVal alignToRight As Boolean)


			Try
				' A bad index or a null delegate throws, and the catch drops the error, which
				' leaves the cell blank.
				Dim iconIndex As Integer = Me._getIconIndex(rowNum)
				g.FillRectangle(backBrush, bounds)
				' The image is stretched to the cell bounds over the freshly filled background.
				g.DrawImage(Me.IconsImagelist.Images.Item(iconIndex), bounds)
			Catch ex As Exception

			End Try

		End Sub


		Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, _
				ByVal bounds As Rectangle, ByVal readOnly1 As Boolean, ByVal instantText As String, _
				ByVal cellIsVisible As Boolean)


			' Any other mapping gets the normal text editor.
			If Me.MappingName = "Icon" Then
				Exit Sub
			End If

			MyBase.Edit(source, rowNum, bounds, readOnly1, instantText, cellIsVisible)


		End Sub

	End Class
End Namespace
