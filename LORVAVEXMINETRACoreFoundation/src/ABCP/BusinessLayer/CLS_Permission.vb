' Business wrapper over the permission data class. It forwards lookups by id or by system and
' index, the creation of system permissions and the connection string, and adds only a save rule
' that chooses between insert and update.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.BusinessLayer
  Public Class CLS_Permission
    Private DbObject As New DataLayer.CLS_Permission
    Public Property ConnectionString() As String
      Set(value As String)
        DbObject.ConnectionString = value
      End Set
      Get
        Return DbObject.ConnectionString
      End Get
    End Property
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_PermissionInfo
      Return DbObject.GetEntityObject(Id)
    End Function
    Public Function GetEntityObject(ByVal SystemId As Integer, Index As Integer) As CLS_PermissionInfo
      Return DbObject.GetEntityObject(SystemId, Index)
    End Function
    ''' <summary>
    ''' An Id of 0 inserts and returns the insert result, and any other Id returns the update
    ''' result. A null argument and any data-layer error are caught, formatted with ERROR_IN,
    ''' written to the console and thrown again as a new Exception.
    ''' </summary>
    Public Function Save(ByVal PermissionInfo As CLS_PermissionInfo) As Integer
      Try
        If PermissionInfo IsNot Nothing Then
          If PermissionInfo.Id = 0 Then
            Return DbObject.Insert(PermissionInfo)
          Else
            Return DbObject.Update(PermissionInfo)
          End If
        Else
          Throw New Exception(nsMinetra.CLASS_IS_EMPTY)
        End If
      Catch ex As Exception
        Dim Message As String = String.Format(nsMinetra.ERROR_IN, ex.Message)
        Console.WriteLine(Message)
        Throw New Exception(Message)
      End Try
    End Function

    Public Function CreateSystemPermission(ByVal SystemId As Integer, Index As Integer, ByVal Description As String, ByVal UserDefault As Boolean) As Integer
      Return DbObject.CreateSystemPermission(SystemId, Index, Description, UserDefault)
    End Function

  End Class
End Namespace
