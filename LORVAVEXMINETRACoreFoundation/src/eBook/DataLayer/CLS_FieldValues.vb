Namespace Common.DataLayer
    ''' <summary>
    ''' Nombre, valor y tipo de un campo que se guarda en un libro (Functions.InsertinBook / UpdateinBook).
    ''' </summary>
    Public Class CLS_FieldValues
        Public Property FieldName As String
        Public Property Value As Object
        Public Property FieldType As eBOOK.DataLayer.ModEnums.FieldType = eBOOK.DataLayer.ModEnums.FieldType.Texto

        Public Sub New(ByVal FieldName As String, ByVal Value As Object)
            Me.FieldName = FieldName
            Me.Value = Value
        End Sub

        Public Sub New(ByVal FieldName As String, ByVal Value As Object, ByVal FieldType As eBOOK.DataLayer.ModEnums.FieldType)
            Me.New(FieldName, Value)
            Me.FieldType = FieldType
        End Sub
    End Class
End Namespace
