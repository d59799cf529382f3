' Two grid text-box column types raise a parameterless EnterDown event from a key-down handler
' when the key is F10, and both behave the same way.
Option Strict On
Option Explicit On 
Option Compare Binary

Imports System.Windows.Forms

Namespace Components

	Public Class TextBoxCelda
		Inherits System.Windows.Forms.DataGridTextBoxColumn
		Public Event EnterDown()

		''' <summary>
		''' Any key other than F10 is ignored and raises nothing.
		''' </summary>
		Private Sub TextBoxCell_KeyDown(sender As System.Object, e As KeyEventArgs)
			If (e.KeyCode = Keys.F10) Then
				RaiseEvent EnterDown()

			End If
		End Sub
	End Class

	Public Class txtEnterEvent
		Inherits System.Windows.Forms.DataGridTextBoxColumn
		Public Event EnterDown()

		Private Sub myTextBoxColumn_KeyDown(sender As System.Object, e As KeyEventArgs)


			If (e.KeyCode = Keys.F10) Then
				RaiseEvent EnterDown()
			End If
		End Sub

	End Class

End Namespace
