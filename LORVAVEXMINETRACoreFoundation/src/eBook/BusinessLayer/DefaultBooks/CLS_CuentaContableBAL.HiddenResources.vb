Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The obfuscated build's accessor of the ledger reports' resources (their SQL text and layout
    ''' files). Which resources they were is hidden, so each gives nothing: the reports built from
    ''' them have no statement and no layout.
    ''' </summary>
    Friend NotInheritable Class m
        Private Sub New()
        End Sub

        Friend Shared Function ea() As String
            Return String.Empty
        End Function

        Friend Shared Function ca() As String
            Return String.Empty
        End Function

        Friend Shared Function n() As Byte()
            Return Nothing
        End Function

        Friend Shared Function p() As Byte()
            Return Nothing
        End Function
    End Class
End Namespace
