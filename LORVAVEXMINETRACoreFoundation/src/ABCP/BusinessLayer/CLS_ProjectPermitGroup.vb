Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.BusinessLayer
  ''' <summary>
  ''' Read-only lookups of project permissions, by group code or by project key.
  ''' </summary>
  Public Class CLS_ProjectPermitGroup
    ''' <summary>
    ''' Each instance creates its own data-layer object, so a connection string set on one instance
    ''' does not reach another.
    ''' </summary>
    Private DbObject As New DataLayer.CLS_ProjectPermitGroup()
    ''' <summary>
    ''' Keeps no value here; get and set pass straight to DbObject.
    ''' </summary>
    Public Property ConnectionString() As String
      Set(value As String)
        DbObject.ConnectionString = value
      End Set
      Get
        Return DbObject.ConnectionString
      End Get
    End Property
    ''' <summary>
    ''' Both lookups return the data layer's Hashtable as is, with no filtering here.
    ''' </summary>
    Public Function GetProjectPermissions(ByVal GroupCode As String) As Hashtable
      Return DbObject.GetProjectPermissions(GroupCode)
    End Function
    Public Function GetPermissionsByProject(ByVal ProjectKey As String) As Hashtable
      Return DbObject.GetPermissionsByProject(ProjectKey)
    End Function
  End Class
End Namespace
