' Holds one validation entry for a field configuration, linked by eLayoutFieldConfigId, with
' FieldNames giving each property's string key; Id alone is keyed as NUM_DOC.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutFieldValidation_Info
    'Propiedades
    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutFieldConfigId As String = "eLayoutFieldConfigId"
        Public Const LevelRisk As String = "LevelRisk"
        Public Const MessageAlert As String = "MessageAlert"
        Public Const ComparatorType As String = "ComparatorType"
        Public Const ComparatorValue As String = "ComparatorValue"
        Public Const Regex As String = "Regex"
    End Class
    'Datos Generales
    Public Property Id As Integer
    Public Property eLayoutFieldConfigId As Int32
    Public Property LevelRisk As Double
    Public Property MessageAlert As String
    Public Property ComparatorType As Int32
    ''' <summary>
    ''' ComparatorValue is kept as a String whatever ComparatorType holds, so any numeric comparison
    ''' needs a conversion first.
    ''' </summary>
    Public Property ComparatorValue As String
    Public Property Regex As String

End Class
End Namespace
