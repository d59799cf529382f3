Namespace Global
    ''' <summary>
    ''' The obfuscator's string decoder that the code calls (p.a, p.GetString). The texts it hid are
    ''' not in the repository and are not decoded: each call returns an opaque value made from its
    ''' arguments, so a job that needs a hidden string stays broken.
    ''' </summary>
    Friend NotInheritable Class p
        Private Sub New()
        End Sub

        Friend Shared Function a(ByVal id As Integer) As String
            Return id.ToString()
        End Function

        Friend Shared Function GetString(ByVal ParamArray args() As String) As String
            Return String.Join("|", args)
        End Function
    End Class
End Namespace
