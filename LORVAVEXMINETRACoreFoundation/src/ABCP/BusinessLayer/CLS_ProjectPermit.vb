' Forwards reads and saves of per-user project permission tables, keyed by user initials, to the
' data layer. It adds one check that answers whether a user may open a given project.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.BusinessLayer
  Public Class CLS_ProjectPermit
    Private DbObject As New DataLayer.CLS_ProjectPermit()
    Public Property ConnectionString() As String
      Set(value As String)
        DbObject.ConnectionString = value
      End Set
      Get
        Return DbObject.ConnectionString
      End Get
    End Property
    Public Function GetProjectPermitions(Iniciales As String) As Hashtable
      Return DbObject.GetProjectPermitions(Iniciales)
    End Function

    Public Function SaveProjectPermitions(Iniciales As String, ProjectPermitions As Hashtable) As Boolean
      Return DbObject.SaveProjectPermitions(Iniciales, ProjectPermitions)
    End Function

    Public Function GetProjectPermitionsDbMinetra(Iniciales As String) As List(Of (String, Boolean, Integer))
      Return DbObject.GetProjectPermitionsDbMinetra(Iniciales)
    End Function

    ''' <summary>
    ''' Access is granted by default and refused only when both inputs are usable, the table has
    ''' entries and the value stored under ProjectId is false. For example, with the table {5: True,
    ''' 7: False}, project 7 gives False, while an empty table or empty initials give True.
    ''' </summary>
    Public Function UserHasPermitionToProject(Iniciales As String, ProjectId As Integer) As Boolean
      If Not String.IsNullOrEmpty(Iniciales) AndAlso ProjectId > 0 Then
        Dim Permitions As Hashtable = GetProjectPermitions(Iniciales)
        If Permitions IsNot Nothing AndAlso Permitions.Keys.Count > 0 AndAlso Not Permitions(ProjectId) Then
          Return False
        End If
      End If
      Return True
    End Function
  End Class
End Namespace
