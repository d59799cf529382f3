Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.Interfaces
    ''' <summary>
    ''' Campo de una plantilla (CLS_TemplateFieldInfo).
    ''' </summary>
    Public Interface iField
        ''' <summary>
        ''' Id of the field itself. TemplateId, further down, is the template it belongs to.
        ''' </summary>
        Property Id As Integer
        Property Description As String
        ''' <summary>
        ''' A single character. STATICS.LINE_ENC ("E") is the header-section value of this kind.
        ''' </summary>
        Property SectionType As Char
        Property IsMandatory As Boolean
        Property HelpId As Integer
        Property HelpName As String
        ''' <summary>
        ''' ParentField and FilterField are field names (text). BindingTable and LinkToBook are
        ''' integer ids, with BindingBookName and LinkToBookName as their book names alongside.
        ''' </summary>
        Property ParentField As String
        Property FilterField As String
        Property BindingTable As Integer
        Property BindingBookName As String
        Property BindingField As String
        Property IsKeyField As Boolean
        Property TemplateId As Integer
        ''' <summary>
        ''' Field type as text. The CHAR, VARCHAR and DATE constants of ModFilterTexts are values of
        ''' this kind.
        ''' </summary>
        Property FieldType As String
        Property Hide As Boolean
        Property ActualizaChecka As Boolean
        Property IsPassword As Boolean
        Property PasswordTable As Integer
        Property Length As Integer
        Property Validation As String
        Property TabIndex As Integer
        Property BaseField As Integer
        Property WebService As String
        Property Unique As Boolean
        Property Multiple As Boolean
        Property Formula As String
        Property Letter As String
        Property CalculationOrder As Integer
        Property [ReadOnly] As Boolean
        Property Definitive As Boolean
        Property FieldName As String
        Property Documentation As String
        Property SpecialValidation As String
        Property SpecialFunction As String
        Property AutomaticSpecialFunction As Boolean
        Property LinkToBook As Integer
        Property LinkToBookName As String
        Property View As Integer
        Property DefaultValue As String
        Property HourType As Boolean
        ''' <summary>
        ''' PageIndex, Coord_X, Coord_Y and Width place the field's control on the template form.
        ''' They are Integer here, while CLS_ComplementaryTemplateControlInfo keeps its page and
        ''' position as Short, so copying from a field to a complementary control is a narrowing
        ''' conversion.
        ''' </summary>
        Property PageIndex As Integer
        Property Coord_X As Integer
        Property Coord_Y As Integer
        Property Width As Integer
        Property IsTotalizable As Boolean
        Property MultiLine As Boolean
        Property IsEmail As Boolean
        ''' <summary>
        ''' Type comes from the imported Common.EntityObjects namespace.
        ''' </summary>
        Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable
        Property DisplayFormat As String
        Property FunctionInParameters As String
        Property FunctionOutParameters As String
    End Interface
End Namespace
