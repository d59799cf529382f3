Namespace Global
    ''' <summary>
    ''' The obfuscator's string decoders that the code calls (p.a, n.a, StringTable.GetString/Read/Lookup).
    ''' The texts they hid are not in the repository and are not decoded: each call returns an opaque
    ''' value made from its argument, so a job that needs a hidden string stays broken.
    ''' </summary>
    Friend NotInheritable Class p
        Private Sub New()
        End Sub

        Friend Shared Function a(ByVal id As Integer) As String
            Return id.ToString()
        End Function
    End Class

    Friend NotInheritable Class n
        Private Sub New()
        End Sub

        Friend Shared Function a(ByVal id As Integer) As String
            Return id.ToString()
        End Function
    End Class

    Friend NotInheritable Class StringTable
        Private Sub New()
        End Sub

        Friend Shared Function GetString(ByVal id As Integer) As String
            Return id.ToString()
        End Function

        Friend Shared Function Read(ByVal id As Integer) As String
            Return id.ToString()
        End Function

        Friend Shared Function Lookup(ByVal id As Integer) As String
            Return id.ToString()
        End Function
    End Class
End Namespace
