' Provides user lookup and persistence on top of a data-layer user object that owns the connection
' string. Reads go straight to that object. Save validates a user, then inserts or updates it; on
' insert it also writes each group membership row, carrying the newly returned id. CreateAdminUser
' first looks for a user by initials through GetUser and FindBy. When none is found it builds a
' default record, and in both cases it sends the user through Save. Group relations are read and
' written by a relation data layer created on demand from the same ConnectionString.
Imports System.Data.SqlClient
Namespace ABCP.BusinessLayer
    Public Class CLS_User
        ''' <summary>
        ''' Every method here delegates to this data-layer object, and it also stores the connection
        ''' string that the ConnectionString property exposes.
        ''' </summary>
        Private DAL As DataLayer.CLS_User
        Public Sub New()
            DAL = New DataLayer.CLS_User
        End Sub

        Public Sub New(ConnectionString As String)
            DAL = New DataLayer.CLS_User(ConnectionString)
        End Sub

        ''' <summary>
        ''' Reads and writes pass through to DAL, so a change also redirects the relation data
        ''' layers that Save and GetGroupsForUser create later from this value.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return DAL.ConnectionString
            End Get
            Set(value As String)
                DAL.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObject(ByVal UserName As String) As EntityObjects.CLS_UserInfo
            Return DAL.GetEntityObject(UserName)
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_UserInfo
            Return DAL.GetEntityObject(Id)
        End Function


        ''' <summary>
        ''' Returns the new id from DAL.Insert when Id is 0, otherwise the caller's own Id after
        ''' Update. Invalid input arrives as an exception from ConfigurationIsValid, not as a 0
        ''' result.
        ''' </summary>
        Public Function Save(ByVal UserInfo As EntityObjects.CLS_UserInfo) As Integer
            Dim Result As Integer
            If ConfigurationIsValid(UserInfo) Then
                If UserInfo.Id = 0 Then 'Es inserción
                    Result = 0
                    Result = DAL.Insert(UserInfo)
                    ' Membership rows are written only on insert. An update does not touch
                    ' existing group relations here.
                    If UserInfo.MemberOf IsNot Nothing AndAlso UserInfo.MemberOf.Count > 0 Then
                        Dim RelsDAL As New DataLayer.CLS_RelGroupUser(ConnectionString)
                        For Each Item As EntityObjects.CLS_RelGroupUserInfo In UserInfo.MemberOf
                            ' This overwrites UserId on the caller's own MemberOf items, so after
                            ' the call they carry the new user id.
                            Item.UserId = Result
                            RelsDAL.Insert(Item)
                        Next
                    End If
                    Return Result
                Else 'Actualización
                    DAL.Update(UserInfo)
                    Return UserInfo.Id
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Throws for a null user, empty Initials or empty Login, checked in that order. Otherwise
        ''' it returns True.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal UserInfo As EntityObjects.CLS_UserInfo) As Boolean
            If UserInfo Is Nothing Then
                Throw New Exception("La información del usuario no es válida")
            End If
            If String.IsNullOrEmpty(UserInfo.Initials) Then
                Throw New Exception("Las iniciales del usuario son un dato requerido")
            End If
            If String.IsNullOrEmpty(UserInfo.Login) Then
                Throw New Exception("El nombre de usuario es un dato requerido")
            End If
            Return True
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return DAL.GetSimpleHelpTable()
        End Function

        ''' <summary>
        ''' The filter object carries UserId and Active status, and the relation data layer's FindBy
        ''' applies it, so the result holds that user's active group relations.
        ''' </summary>
        Public Function GetGroupsForUser(ByVal UserId As Integer) As List(Of EntityObjects.CLS_RelGroupUserInfo)
            Dim RelInfo As New EntityObjects.CLS_RelGroupUserInfo
            RelInfo.UserId = UserId
            RelInfo.Status = EntityObjects.CLS_RelGroupUserInfo.eStatus.Active
            Return New DataLayer.CLS_RelGroupUser(ConnectionString).FindBy(RelInfo)
        End Function

        Public Function FindBy(ByVal UserInfo As EntityObjects.CLS_UserInfo) As List(Of EntityObjects.CLS_UserInfo)
            Return DAL.FindBy(UserInfo)
        End Function

        ''' <summary>
        ''' When a user with these initials already exists, that record goes to Save unchanged (the
        ''' update path) and the other arguments are ignored. Otherwise a new user is built with
        ''' fixed defaults: chief, position, level and group set to 1, days 1 to 31, today at
        ''' 00:00:00 to 23:59:59, and one active membership.
        ''' </summary>
        Public Function CreateAdminUser(Name As String, Initials As String, Email As String,
                                        UserName As String, Password As String) As Integer
            Dim User As EntityObjects.CLS_UserInfo = GetUser(Initials)
            Dim Result As Integer
            If User Is Nothing Then
                User = New EntityObjects.CLS_UserInfo
                With User
                    .ChiefId = 1
                    .Code = String.Empty
                    .Days = "SMTWTFS"
                    .Email = Email
                    .FinalDay = 31
                    .FinalHour = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
                    .InitialDay = 1
                    .InitialHour = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                    .Initials = Initials
                    .Level = 1
                    .Login = UserName
                    .MemberOf = New List(Of EntityObjects.CLS_RelGroupUserInfo)
                    .MemberOf.Add(New EntityObjects.CLS_RelGroupUserInfo With {
                                  .CreateDate = Now,
                                  .CreateUser = 1,
                                  .GroupId = 1, .Status = EntityObjects.CLS_RelGroupUserInfo.eStatus.Active})
                    .Name = Name
                    .Password = Password
                    .PositionId = 1
                    .UseMail = True
                End With
            End If
            Result = 0
            ' A new user has Id 0, so Save inserts it along with its single membership row.
            Result = Save(User)
            Return Result
        End Function

        ''' <summary>
        ''' Returns the first record FindBy yields for a filter holding only Initials, or Nothing
        ''' when the list is empty or Nothing.
        ''' </summary>
        Public Function GetUser(Initials As String) As EntityObjects.CLS_UserInfo
            Dim User As EntityObjects.CLS_UserInfo = Nothing
            Dim Results As List(Of EntityObjects.CLS_UserInfo) = FindBy(New EntityObjects.CLS_UserInfo With {.Initials = Initials})
            If Results IsNot Nothing AndAlso Results.Count > 0 Then
                User = Results(0)
            End If
            Return User
        End Function
    End Class
End Namespace
