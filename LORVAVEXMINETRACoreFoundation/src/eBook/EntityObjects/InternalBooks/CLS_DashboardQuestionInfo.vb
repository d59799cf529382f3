' Carries the settings of one dashboard filter question as plain auto-properties, with FieldsNames
' holding string constants for its column names. It has no logic, so each value is whatever the
' caller assigns.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_DashboardQuestionInfo

        Public Class FieldsNames

            Public Const Id As String = "ID"
            Public Const FilterNAme As String = "VARIABLE"
            Public Const Description As String = "DESCRIPCION"
            Public Const FieldType As String = "TIPO_DATO"
            Public Const FieldTable As String = "TABLADATO"
            Public Const FieldName As String = "CAMPO"
            ''' <summary>
            ''' Brackets escape Operator, a Visual Basic reserved word, so it can be used as this
            ''' constant's name.
            ''' </summary>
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

#Region "Propiedades"

        ''' <summary>
        ''' Until assigned, the Integer and Boolean properties start at 0 and False, and the String
        ''' ones start at Nothing.
        ''' </summary>
        Public Property Id() As Integer
        Public Property FilterName() As String
        Public Property FilterPrompt() As String
        Public Property FieldType() As String
        Public Property FieldTable() As String
        Public Property FieldName() As String
        Public Property CompareOperator() As String
        Public Property DefaultValue() As String
        Public Property ReportId() As Integer
        Public Property HelpId() As Integer
        Public Property EnvironmentVariable() As Integer
        Public Property SoloLectura() As Boolean
        Public Property Obligatorio() As Boolean
        ''' <summary>
        ''' Unlike the other strings, this one starts as String.Empty, so reading it before it is
        ''' assigned never yields Nothing.
        ''' </summary>
        Public Property FiltroPadre() As String = String.Empty
        Public Property AyudaMultiple As Boolean
#End Region

    End Class
End Namespace
