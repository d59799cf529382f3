' Business-layer pass-throughs for user queries: each method forwards its argument to the matching
' CLS_User_DAL method and returns that result unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.Corp.DataLayer

Namespace Corp.BusinessLayer
Public Class CLS_User_BAL

    Public Shared Function GetAllUsers() As DataTable
        GetAllUsers = CLS_User_DAL.GetAllUsers
    End Function

    ''' <summary>
    ''' There is no As clause, so the return type is Object and callers must cast it;
    ''' GetUserByInitials below is the same.
    ''' </summary>
    Public Shared Function GetUserByLogin(ByVal Login As String)
        Try
            GetUserByLogin = CLS_User_DAL.GetUserByLogin(Login)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Shared Function GetUserByInitials(ByVal Initials As String)
        GetUserByInitials = CLS_User_DAL.GetUserByInitials(Initials)
    End Function

    Public Shared Function GetUsersByGroup(ByVal GroupCode As String) As List(Of PROCNASA.Classes.CLS_USUARIO)
        GetUsersByGroup = CLS_User_DAL.GetUsersByGroup(GroupCode)
    End Function

End Class
End Namespace
