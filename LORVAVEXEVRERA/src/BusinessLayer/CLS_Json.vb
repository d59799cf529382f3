Imports System.Web.Script.Serialization

Namespace BusinessLayer
''' <summary>
''' Each call builds a new JavaScriptSerializer with default settings, so its default maximum JSON
''' length and recursion limit apply.
''' </summary>
Public Class CLS_Json
    Public Shared Function SerializeObject(Obj As Object) As String
        Dim _serializer As New JavaScriptSerializer()
        Dim _Json As String = _serializer.Serialize(Obj)
        Return _Json
    End Function
    Public Shared Function DeserializeObject(Json As String, TargetType As Type) As Object
        Dim _serializer As New JavaScriptSerializer()
        Dim _Obj As Object = _serializer.Deserialize(Json, TargetType)
        Return _Obj
    End Function
End Class
End Namespace
