' Holds one report filter entry as plain properties. The nested FieldsNames class supplies a fixed
' string key for most of those properties, so code that reads or writes records can use the keys
' by name instead of repeating literals. The class has no behaviour of its own.
Namespace eBook.EntityObjects
Public Class CLS_ReportQuestionInfo
    Public Property Id As Int32
    Public Property FilterName As String
    Public Property FilterPrompt As String
    Public Property FieldType As String
    Public Property FieldTable As String
    Public Property FieldName As String
    Public Property CompareOperator As String
    Public Property DefaultValue As String
    Public Property ReportId As Int32
    Public Property HelpId As Int32
    Public Property EnvironmentVariable As Int32
    Public Property SoloLectura As Boolean
    Public Property Obligatorio As Boolean
    ''' <summary>
    ''' Unlike the other String properties, this one starts as an empty string, so a new instance
    ''' reads String.Empty here rather than Nothing until it is assigned.
    ''' </summary>
    Public Property FiltroPadre As String = String.Empty
    Public Property AyudaMultiple As Boolean
    ''' <summary>
    ''' The constant values, not the constant names, are the keys: FilterNAme maps to VARIABLE, and
    ''' FilterPrompt has no constant here.
    ''' </summary>
    Public Class FieldsNames
        Public Const Id As String = "ID"
        Public Const FilterNAme As String = "VARIABLE"
        Public Const Description As String = "DESCRIPCION"
        Public Const FieldType As String = "TIPO_DATO"
        Public Const FieldTable As String = "TABLADATO"
        Public Const FieldName As String = "CAMPO"
        Public Const [Operator] As String = "COMPARATIVO"
        Public Const DefaultValue As String = "DEFVALUE"
        Public Const ReportId As String = "ID_CONF"
        Public Const HelpId As String = "HELPID"
        Public Const EnviromentVariable As String = "ENVIRONMENTVARIABLE"
        Public Const Obligatorio As String = "Obligatorio"
        Public Const SoloLectura As String = "SoloLectura"
        Public Const FiltroPadre As String = "FiltroPadre"
        Public Const AyudaMultiple As String = "AyudaMultiple"
    End Class
End Class
End Namespace
