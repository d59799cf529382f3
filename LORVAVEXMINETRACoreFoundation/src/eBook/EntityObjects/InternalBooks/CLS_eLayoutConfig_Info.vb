' Holds one eLayout configuration record as plain properties, with FieldNames giving each
' property's string key; only Id departs from its property name, being keyed as NUM_DOC.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutConfig_Info
    'Propiedades
    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
        Public Const FileExtention As String = "FileExtention"
        Public Const SeparationType As String = "SeparationType"
        Public Const Separator As String = "Separator"
        Public Const EndLine As String = "EndLine"
        Public Const DecimalSeparator As String = "DecimalSeparator"
    End Class
    'Datos Generales
    Public Property Id As Integer
    Public Property Name As String
    Public Property Description As String
    Public Property FileExtention As String
    ''' <summary>
    ''' Stored as a plain Integer rather than as SeparationTypes, so nothing here restricts it to
    ''' the enum's values 0 (Separador) and 1 (Longitud); convert explicitly when comparing against
    ''' the enum.
    ''' </summary>
    Public Property SeparationType As Integer
    Public Property Separator As String
    Public Property EndLine As String
    Public Property DecimalSeparator As String
    Public Enum SeparationTypes
        Separador = 0
        Longitud = 1
    End Enum
End Class
End Namespace
