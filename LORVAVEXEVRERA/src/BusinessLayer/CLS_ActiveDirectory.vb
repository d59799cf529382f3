' Looks up Active Directory users through the AccountManagement API and copies their attributes
' into CLS_ADUser_Info objects. The public methods differ only in how they open the
' PrincipalContext. Some use the running machine's domain with the process's own credentials.
' Others use a named server with an explicit user and password. Every lookup and listing path ends
' in InternalGetUserInfo, the one place that filters to user objects and fills the info object.
' Connection and credential checks report their outcome as a Boolean or a message string, while
' the Using blocks dispose contexts and principals before the result is returned.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports LORVAVEX.EVRERA.EntityObjects
Imports System.Web

Namespace BusinessLayer
    Public Class CLS_ActiveDirectory

        ''' <summary>
        ''' A thrown bind error also yields False, so callers cannot tell a rejected password from
        ''' an unreachable server. An exception while creating the context itself is outside the Try
        ''' and still propagates.
        ''' </summary>
        Public Shared Function ValidateCredentials(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Using context As New PrincipalContext(ContextType.Domain, ServerName)
                Try
                    Return context.ValidateCredentials(UserName, Password)
                Catch
                    Return False
                End Try
            End Using
        End Function

        ''' <summary>
        ''' A null or empty UserName binds to rootDse with the process's own credentials; otherwise
        ''' the given name and password are used.
        ''' </summary>
        Public Shared Function CheckConnection(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String) As String

            If String.IsNullOrEmpty(UserName) Then
                Using MyDirectoryEntry As New DirectoryEntry(String.Format("LDAP://{0}/rootDse", ServerName))
                    Return InternalCheckConnection(MyDirectoryEntry)
                End Using
            Else
                Using MyDirectoryEntry As New DirectoryEntry(String.Format("LDAP://{0}/rootDse", ServerName), UserName, Password)
                    Return InternalCheckConnection(MyDirectoryEntry)
                End Using
            End If
        End Function

        ''' <summary>
        ''' FindOne forces a real bind and search on the entry. Any failure is returned as the
        ''' exception's message instead of being thrown, so callers must compare the result with the
        ''' success text.
        ''' </summary>
        Private Shared Function InternalCheckConnection(ByVal MyDirectoryEntry As DirectoryEntry) As String
            Try
                Using MydirectorySearcher As New DirectorySearcher(MyDirectoryEntry)
                    MydirectorySearcher.FindOne()
                    Return "AD Connection OK!"
                End Using

            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' UserPrincipal.Current resolves the identity the code runs under. The outer context and
        ''' CurrentContext are only opened to be disposed with it.
        ''' </summary>
        Public Shared Function GetCurrentUser() As CLS_ADUser_Info

            Using context As New PrincipalContext(ContextType.Domain)
                Using CurrentUser As UserPrincipal = UserPrincipal.Current
                    Using CurrentContext As PrincipalContext = If(CurrentUser Is Nothing, Nothing, CurrentUser.Context)
                        Return InternalGetUserInfo(CurrentUser)
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Matches by SAM account name on the named server. Nothing comes back when no object
        ''' matches or the match is not a user.
        ''' </summary>
        Public Shared Function GetUserInfo(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String, ByVal UserToSearch As String) As CLS_ADUser_Info

            Using context As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
                Using YourUser As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.SamAccountName, UserToSearch)

                    Return InternalGetUserInfo(YourUser)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Same lookup as the name overload, but by object GUID, passed in its string form.
        ''' </summary>
        Public Shared Function GetUserInfo(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String, ByVal GuidToSearch As Guid) As CLS_ADUser_Info

            Using context As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
                Using YourUser As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.Guid, GuidToSearch.ToString)
                    Return InternalGetUserInfo(YourUser)
                End Using
            End Using
        End Function
        ''' <summary>
        ''' Uses the running machine's domain with the process's own credentials.
        ''' </summary>
        Public Shared Function GetUserInfo(ByVal UserToSearch As String) As CLS_ADUser_Info

            Using context As New PrincipalContext(ContextType.Domain)
                Using YourUser As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.SamAccountName, UserToSearch)
                    Return InternalGetUserInfo(YourUser)
                End Using
            End Using
        End Function

        Public Shared Function GetUserInfo(ByVal GuidToSearch As Guid) As CLS_ADUser_Info

            Using context As New PrincipalContext(ContextType.Domain)
                Using YourUser As UserPrincipal = UserPrincipal.FindByIdentity(context, IdentityType.Guid, GuidToSearch.ToString)
                    Return InternalGetUserInfo(YourUser)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Returns Nothing for a missing principal, or for one whose structural class, once trimmed
        ''' and upper-cased, is not "USER". An unset Enabled flag is stored as False.
        ''' </summary>
        Private Shared Function InternalGetUserInfo(ByVal YourUser As UserPrincipal) As CLS_ADUser_Info
            If YourUser Is Nothing OrElse YourUser.StructuralObjectClass Is Nothing OrElse YourUser.StructuralObjectClass.Trim.ToUpper <> "USER" Then
                Return Nothing
            Else
                Dim Info As New CLS_ADUser_Info
                Info.Enabled = If(YourUser.Enabled.HasValue, YourUser.Enabled.Value, False)
                Info.Guid = YourUser.Guid
                Info.SamAccountName = YourUser.SamAccountName
                Info.Name = YourUser.Name
                Info.GivenName = YourUser.GivenName
                Info.Surname = YourUser.Surname
                Info.DisplayName = YourUser.DisplayName
                Info.Description = YourUser.Description
                Info.LastLogon = If(YourUser.LastLogon.HasValue, YourUser.LastLogon, Nothing)
                Info.UserPrincipalName = YourUser.UserPrincipalName
                ' whenCreated and whenChanged are read from the raw directory entry. A missing or
                ' DBNull value leaves that field untouched.
                Using MyDirectoryEntry As DirectoryEntry = TryCast(YourUser.GetUnderlyingObject, DirectoryEntry)
                    Dim PropValue As Object = Nothing
                    PropValue = MyDirectoryEntry.Properties("whenCreated").Value
                    If PropValue IsNot Nothing AndAlso Not IsDBNull(PropValue) Then
                        Info.WhenCreated = CDate(PropValue)
                    End If
                    PropValue = MyDirectoryEntry.Properties("whenChanged").Value
                    If PropValue IsNot Nothing AndAlso Not IsDBNull(PropValue) Then
                        Info.WhenChanged = CDate(PropValue)
                    End If
                End Using
                Return Info
            End If
        End Function


        ''' <summary>
        ''' An empty UserPrincipal acts as a query-by-example filter, so the search returns every
        ''' user in the context. Each result is disposed right after mapping. Results that
        ''' InternalGetUserInfo rejects are still added as Nothing, so the list can hold null
        ''' entries.
        ''' </summary>
        Private Shared Function InternalGetAllUsers(ByVal ctx As PrincipalContext) As List(Of CLS_ADUser_Info)
            Using searcher As New PrincipalSearcher(New UserPrincipal(ctx))
                Dim UserList As New List(Of CLS_ADUser_Info)
                Using Results As PrincipalSearchResult(Of Principal) = searcher.FindAll()
                    For Each UserLogin As UserPrincipal In Results
                        Using UserLogin
                            UserList.Add(InternalGetUserInfo(UserLogin))
                        End Using
                    Next
                End Using
                Return UserList
            End Using
        End Function
        ''' <summary>
        ''' Follows the same empty-UserName rule as CheckConnection. The context stays open until
        ''' InternalGetAllUsers has built the full list.
        ''' </summary>
        Public Shared Function GetAllUsers(ByVal ServerName As String, ByVal UserName As String, ByVal Password As String) As List(Of CLS_ADUser_Info)

            If String.IsNullOrEmpty(UserName) Then
                Using ctx As New PrincipalContext(ContextType.Domain, ServerName)
                    Return InternalGetAllUsers(ctx)
                End Using
            Else
                Using ctx As New PrincipalContext(ContextType.Domain, ServerName, UserName, Password)
                    Return InternalGetAllUsers(ctx)
                End Using
            End If
        End Function

        ''' <summary>
        ''' Lists users of the running machine's domain with the process's own credentials.
        ''' </summary>
        Public Shared Function GetAllUsers() As List(Of CLS_ADUser_Info)

            Using ctx As New PrincipalContext(ContextType.Domain)
                Return InternalGetAllUsers(ctx)
            End Using
        End Function

    End Class
End Namespace
