' Converts objects to JSON text and back with JavaScriptSerializer, creating a new serializer per
' call so no serializer state is shared between calls.
Imports System.Web.Script.Serialization

Namespace BusinessLayer
Public Class CLS_Json
    Public Shared Function SerializeObject(Obj As Object) As String
        Dim _serializer As New JavaScriptSerializer()
        Return _serializer.Serialize(Obj)
    End Function
    Public Shared Function DeserializeObject(Json As String, TargetType As Type) As Object
        Dim _serializer As New JavaScriptSerializer()
        Return _serializer.Deserialize(Json, TargetType)
    End Function
End Class
End Namespace
