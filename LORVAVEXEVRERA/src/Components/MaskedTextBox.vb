Namespace Components

	''' <summary>
	''' Sets a mask and displays only the characters specified by the mask.
	''' </summary>
	Public Class MaskedTextBox

		''' <summary>
		''' The event raised by OnKeyDown after the Delete key has been checked.
		''' </summary>
		Public Event KeyDown_(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

		''' <summary>
		''' The event raised when a key is pressed.
		''' </summary>
		Public Event KeyPress_(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

		''' <summary>
		''' The mask
		''' </summary>
		Private _mask As String

		''' <summary>
		''' array of characters that need to be masked
		''' </summary>
		Private maskingArray() As Char

		''' <summary>
		''' Gets the text with the masked characters removed.
		''' </summary>
		''' <returns>The text with the masked characters removed</returns>
		Public ReadOnly Property UnformatedText() As String
			Get
				Dim result As String = String.Empty
				' Every position is read from Text as well as the mask, so Text must be at least
				' as long as the mask; "_" marks a position not yet filled.
				For i As Integer = 0 To _mask.Length - 1
					'check if the mask contains the maskingArray and if the current character is not empty
					If Array.IndexOf(maskingArray, _mask.Chars(i)) > -1 AndAlso Text.Chars(i) _
					 <> "_" Then
						result &= Text.Chars(i)
					End If
				Next
				Return result
			End Get
		End Property

		''' <summary>
		''' Gets or sets the mask, set the mask will set the text in the text box with the mask
		''' </summary>
		''' <returns>the mask</returns>
		Public Property Mask() As String
			Get
				Return _mask
			End Get
			Set(ByVal value As String)
				' Each "#", "&" and "!" shows as "_" and other mask characters show as typed, so
				' Text keeps the mask's length.
				_mask = value
				'Some weirdness in the textbox, def. not a rnet bug
				Text = _mask
				Text = text.replace("#"c,"_"c).Replace("&"c, "_"c).Replace("!"c,"_"c)
			End Set
		End Property

		''' <summary>
		''' Handles the KeyDown event of the maskedTextBox control. The Delete key is suppressed
		''' and a KeyDown_ event is raised.
		''' </summary>
		''' <param name="e">A System.Windows.Forms.KeyEventArgs that contains the event data.</param>
		Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
			' Delete is blocked so characters never shift and each text position stays aligned
			' with its mask position.
			If e.KeyCode = Keys.DELETE Then
				e.Handled = True
			End If
			RaiseEvent [KeyDown_](Me, e)
		End Sub

		''' <summary>
		''' Handles the KeyPress event of the maskedTextBox control. KeyPress can be used to inspect keys as they are 
		''' typed in a TextBox control.
		''' </summary>
		''' <param name="e">A System.Windows.Forms.KeyPressEventArgs that contains the event data.</param>
		Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
			Dim i As Integer
			Dim keyChar As Char = e.KeyChar
			Dim selStart As Integer = Me.SelectionStart
			' With no selection this is one less than selStart: caret at 3 with length 0 gives
			' selEnd 2.
			Dim selEnd As Integer = Me.SelectionStart + Me.SelectionLength - 1

			'working text for the masked string
			Dim resultingText As String = Text
			'indicate if the text has been masked
			Dim masked As Boolean = False

			' The TextBox never inserts the key itself; text changes only through resultingText
			' below.
			e.Handled = True

			'handle backspace
			If keyChar = ControlChars.Back Then
				masked = True
				'when you press backspace without a selection you go back one position
				If selStart > 0 And selEnd < selStart Then selStart -= 1
			End If

			'find position in the mask, and check if the mask matches the the entered key
			'loop from SelectionStart position down the length of the masked string to the end of the string
			For i = Me.SelectionStart To _mask.Length - 1
				'check if the mask fits the key pressed
				If (_mask(i) = "#"c AndAlso Char.IsDigit(keyChar)) OrElse _
				  (_mask(i) = "!"c AndAlso Char.IsLetter(keyChar)) OrElse _
				   (_mask(i) = "&"c AndAlso Char.IsLetterOrDigit(keyChar)) Then

					' The character is replaced in place, so the length is unchanged: mask
					' "##-##", text "__-__", typing 5 at 0 gives "5_-__".
					resultingText = resultingText.Remove(i, 1).Insert(i, keyChar)
					'change the selection start
					selStart = i + 1

					masked = True
				End If

				'check if a maskingArray character is entered
				If Array.IndexOf(maskingArray, _mask(i)) > -1 Then
					'if the maskingArray character is reached the masked is valid
					Exit For
				End If
			Next

			' Backspace sets masked even without a match; caret at 3 becomes selStart 2 and selEnd
			' 2, so position 2 is cleared.
			If masked Then
				' remove the masking array from the selection
				For i = selStart To selEnd
					' Only positions whose mask character is in maskingArray are reset; literal
					' characters stay.
					If Array.IndexOf(maskingArray, _mask(i)) > -1 Then
						resultingText = resultingText.Remove(i, 1).Insert(i, "_")
					End If
				Next
				Me.Text = resultingText
				' The caret lands after the typed character, or on the position cleared by
				' Backspace.
				Me.SelectionStart = selStart
				Me.SelectionLength = 0
			End If
			' Raised for every key, even when the text is unchanged, with Handled already True.
			RaiseEvent [KeyPress_](Me, e)
		End Sub

	End Class

End Namespace
