' Holds one filter field definition as plain settable properties with no behaviour of its own.
' String properties start empty, and Ask and Obligatorio start False.
Namespace eBOOK.DataLayer
Public Class CLS_TemplateFilters_Detail
    Public Property Id As Integer
    Public Property VariableName As String = String.Empty
    Public Property Concatena As String = String.Empty
    Public Property FieldName As String = String.Empty
    Public Property FieldDescription As String = String.Empty
    Public Property FieldBookType As String = String.Empty
    Public Property SectionType As String = String.Empty
    ''' <summary>
    ''' The brackets are required because Operator is a Visual Basic keyword.
    ''' </summary>
    Public Property [Operator] As String = String.Empty
    Public Property DefValue As String = String.Empty
    Public Property Ask As Boolean = False
    Public Property EnvironmentVariable As Integer
    Public Property SoloLectura As Boolean
    Public Property Obligatorio As Boolean = False
    Public Property FieldHelpId As Integer
End Class
End Namespace
