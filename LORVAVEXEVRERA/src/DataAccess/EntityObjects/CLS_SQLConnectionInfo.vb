' Carries the four values needed to reach one SQL Server database with a SQL login (server, user
' name, password and database name), as the SMO copy uses them.
Namespace DataAccess.EntityObjects
Public Class CLS_SQLConnectionInfo
    Public Property Server As String
    Public Property UserName As String
    Public Property Password As String
    Public Property Database As String
    Public Sub New(ByVal pServer As String, ByVal pUserName As String, ByVal pPassword As String, ByVal pDatabase As String)
        Me.Server = pServer
        Me.UserName = pUserName
        Me.Password = pPassword
        Me.Database = pDatabase
    End Sub
End Class
End Namespace
