' Business wrapper over the system data class, offering lookups by numeric id or by code and a
' save that inserts or updates. It exposes no connection string, so the data object uses whatever
' it was created with.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.BusinessLayer
  Public Class CLS_System
    Private DbObject As New DataLayer.CLS_System
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_SystemInfo
      Return DbObject.GetEntityObject(Id)
    End Function

    Public Function GetEntityObject(ByVal Code As String) As CLS_SystemInfo
      Return DbObject.GetEntityObject(Code)
    End Function
    ''' <summary>
    ''' An Id of 0 inserts, and any other Id updates. A null argument and any data error are written
    ''' to the console and rethrown with the ERROR_IN text.
    ''' </summary>
    Public Function Save(ByVal SystemInfo As CLS_SystemInfo) As Integer
      Try
        If SystemInfo IsNot Nothing Then
          If SystemInfo.Id = 0 Then
            Return DbObject.Insert(SystemInfo)
          Else
            Return DbObject.Update(SystemInfo)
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

  End Class
End Namespace
