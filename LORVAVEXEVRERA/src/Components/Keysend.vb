Namespace Components
    ''' <summary>
    ''' Sends keystrokes to the focused control, in the notation of SendKeys ("{TAB}", "{ENTER}"...).
    ''' Wait = 0 posts them and returns at once; any other value waits until they are processed.
    ''' </summary>
    Public NotInheritable Class Keysend
        Private Sub New()
        End Sub

        Public Shared Sub Sendkey(ByVal Keys As String, ByVal Wait As Short)
            If Wait = 0 Then
                SendKeys.Send(Keys)
            Else
                SendKeys.SendWait(Keys)
            End If
        End Sub
    End Class
End Namespace
