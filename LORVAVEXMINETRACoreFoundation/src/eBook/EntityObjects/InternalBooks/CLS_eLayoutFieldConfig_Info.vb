' Holds one field configuration as plain properties, tied to a parent record through
' eLayoutBookConfigId, with FieldNames giving each property's string key; each key matches its
' property name, including the ValueLenght spelling, except Id, keyed as NUM_DOC.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutFieldConfig_Info
    'Propiedades
    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutBookConfigId As String = "eLayoutBookConfigId"
        Public Const FieldName As String = "FieldName"
        Public Const ValueIndex As String = "ValueIndex"
        Public Const ValueLenght As String = "ValueLenght"
        Public Const IsMandatory As String = "IsMandatory"
    End Class
    'Datos Generales
    Public Property Id As Integer
    Public Property eLayoutBookConfigId As Int32
    Public Property FieldName As String
    Public Property ValueIndex As Int32
    Public Property ValueLenght As Int32
    Public Property IsMandatory As Boolean
End Class
End Namespace
