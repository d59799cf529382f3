' Holds one record linking an eLayoutConfigId to a BookId and BookName, with FieldNames giving
' each property's string key; Id alone is keyed as NUM_DOC rather than its own name.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutBookConfig_Info
    'Propiedades
    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutConfigId As String = "eLayoutConfigId"
        Public Const BookId As String = "BookId"
        Public Const BookName As String = "BookName"
    End Class
    'Datos Generales
    Public Property Id As Integer
    Public Property eLayoutConfigId As Int32
    Public Property BookId As Int32
    Public Property BookName As String
End Class
End Namespace
