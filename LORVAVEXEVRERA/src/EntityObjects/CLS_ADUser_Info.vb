' Holds one directory user's account attributes as settable properties with no logic of its own.
Namespace EntityObjects
Public Class CLS_ADUser_Info

    Public Property Enabled As Boolean
    Public Property Guid As System.Guid
    Public Property SamAccountName As String
    Public Property UserPrincipalName As String
    Public Property Name As String
    Public Property GivenName As String
    Public Property Surname As String
    Public Property DisplayName As String
    Public Property Description As String
    Public Property WhenCreated As DateTime
    Public Property WhenChanged As DateTime
    ''' <summary>
    ''' As non-nullable DateTime values, unset dates read as DateTime.MinValue instead of Nothing.
    ''' </summary>
    Public Property LastLogon As DateTime

End Class
End Namespace
