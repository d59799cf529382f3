' Creates and stores privileged user accounts together with their group memberships. When no user
' with the given initials exists, CreateSuperUser fills a new account with fixed defaults and
' passes it to Save. Save validates the account, inserts the user, then inserts each membership
' under the new id using the same license text. GetUser and FindBy look accounts up through the
' data object, which also holds the connection string.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects

Namespace ABCP.BusinessLayer
  Public Class CLS_SuperUser
    ''' <summary>
    ''' Objeto de acceso a datos
    ''' </summary>
    Private DbObject As DataLayer.CLS_SuperUser
    Public Sub New()
      DbObject = New DataLayer.CLS_SuperUser
    End Sub
    ''' <summary>
    ''' Crea una instancia de esta clase, configurada para conectarse a la 
    ''' base de datos seleccionada de acuerdo a la cadena de conexión pasada 
    ''' por parametro
    ''' </summary>
    ''' <param name="ConnectionString"></param>
    Public Sub New(ByVal ConnectionString As String)
      DbObject = New DataLayer.CLS_SuperUser(ConnectionString)
    End Sub
    Public Property ConnectionString() As String
      Set(value As String)

        DbObject.ConnectionString = value
      End Set
      Get
        Return DbObject.ConnectionString
      End Get
    End Property
    ''' <summary>
    ''' New users (Id 0) are inserted first because each membership needs the generated id. Existing
    ''' users are only updated, and their MemberOf list is not written. ConfigurationIsValid either
    ''' returns True or throws, so invalid input never reaches the implicit return of 0.
    ''' </summary>
    Public Function Save(ByVal UserInfo As CLS_SuperUserInfo, ByVal License As String) As Integer
      Dim GroupUserBs As DataLayer.CLS_RelGroupUser

      If ConfigurationIsValid(UserInfo) Then
        If UserInfo.Id = 0 Then
          Dim Id As Integer = 0
          Id = DbObject.Insert(UserInfo, License)
          If UserInfo.MemberOf IsNot Nothing AndAlso UserInfo.MemberOf.Count > 0 Then
            ' The relation writer receives this object's connection string, so the memberships
            ' land in the same database as the user.
            GroupUserBs = New DataLayer.CLS_RelGroupUser(ConnectionString)
            For Each Relacion As CLS_RelGroupUserInfo In UserInfo.MemberOf
              ' Each relation's UserId is overwritten with the new id, whatever value it held
              ' before.
              Relacion.UserId = Id
              GroupUserBs.Insert(Relacion, License)
            Next
          End If
          Return Id
        Else
          DbObject.Update(UserInfo)
          Return UserInfo.Id
        End If
      End If
    End Function
    ''' <summary>
    ''' Requires an object with non-empty Initials and Login, and throws a NULL_REFERENCE or
    ''' NULL_VALUE message otherwise.
    ''' </summary>
    Public Function ConfigurationIsValid(UserInfo As CLS_SuperUserInfo) As Boolean
      If UserInfo Is Nothing Then
        Throw New Exception(nsMinetra.GetMessage(Numeric.NULL_REFERENCE))
      End If
      If String.IsNullOrEmpty(UserInfo.Initials) Then
        Throw New Exception(nsMinetra.GetMessage(Numeric.NULL_VALUE))
      End If
      If String.IsNullOrEmpty(UserInfo.Login) Then
        Throw New Exception(nsMinetra.GetMessage(Numeric.NULL_VALUE))
      End If
      Return True
    End Function
    Public Function CreateSuperUser(ByVal Name As String, ByVal Initials As String, ByVal Email As String, ByVal Telefono As String, ByVal UserName As String, ByVal Password As String, ByVal License As String) As Integer
      'Intenta crear la cuenta de username para los primeros pasos del proyecto
      Dim SuperUserObject As CLS_SuperUserInfo = GetUser(Initials)
      ' If an account with these initials already exists, nothing is created and 0 is returned.
      If SuperUserObject Is Nothing Then
        SuperUserObject = New CLS_SuperUserInfo
        With SuperUserObject

          ' The defaults set chief, level and position to 1, days from 1 to 31, the fixed days
          ' text, and hours from 00:00 to 23:59 on the current date.
          .ChiefId = 1
          .Code = String.Empty
          .Days = "Lun-Mar-Mie-Jue-Vie"
          .Email = Email
          .FinalDay = 31
          .FinalHour = New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 0)
          .InitialDay = 1
          .InitialHour = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
          .Initials = Initials
          .Level = 1
          .Login = UserName
          .MemberOf = New List(Of CLS_RelGroupUserInfo)
          ' The single membership places the account in the "superusuario" group as active,
          ' recorded as created by user 1.
          .MemberOf.Add(New CLS_RelGroupUserInfo With {
                        .CreateDate = Now(),
                        .CreateUser = 1,
                        .ClaveGroup = "superusuario",
                        .Status = CLS_RelGroupUserInfo.eStatus.Active})
          .Name = Name
          .Password = Password
          .PositionId = 1
          .Telefono = Telefono
          .UseMail = True
        End With
        Dim CreateResult As Integer
        CreateResult = Save(SuperUserObject, License)
        Return CreateResult
      End If
      Return 0
    End Function

    ''' <summary>
    ''' Searches with only Initials set and returns the first match. It returns Nothing when the
    ''' search gives no list or no rows.
    ''' </summary>
    Public Function GetUser(ByVal Initials As String) As CLS_SuperUserInfo
      Dim UserList As List(Of CLS_SuperUserInfo)
      Dim UserInfo As CLS_SuperUserInfo = Nothing
      UserList = FindBy(New CLS_SuperUserInfo With {.Initials = Initials})
      If UserList IsNot Nothing AndAlso UserList.Count > 0 Then UserInfo = UserList(0)
      Return UserInfo

    End Function

    Public Function FindBy(ByVal UserInfo As CLS_SuperUserInfo) As List(Of CLS_SuperUserInfo)
      Return DbObject.FindBy(UserInfo)
    End Function
  End Class
End Namespace
