' Holds the settings of one template field behind the iField interface, mostly as auto-properties
' that callers set and read with no checks. Only three values are normalized on the way in:
' FieldType is trimmed and upper-cased, while Length and Width are narrowed into Short backing
' fields. Equality through IEquatable looks at FieldName alone and ignores case, so two instances
' with different settings but the same name count as equal.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces

Namespace eBook.EntityObjects
   Public Class CLS_TemplateFieldInfo
      Implements IEquatable(Of CLS_TemplateFieldInfo)
      Implements iField

      ''' <summary>
      ''' The setter keeps this trimmed and upper-cased; starting empty means FieldType reads as an
      ''' empty string until it is set.
      ''' </summary>
      Private _fieldType As String = String.Empty
      ''' <summary>
      ''' Length and Width are stored as Shorts, so their Integer setters narrow with CShort. A
      ''' value outside -32768 to 32767, such as 40000, throws OverflowException instead of being
      ''' stored. If never set, they read 50 and 112.
      ''' </summary>
      Private _length As Short = 50
      Private _width As Short = 112

#Region "Properties"
      Public Property Id As Integer Implements iField.Id
      ''' <summary>
      ''' String properties with an initializer start as empty strings; HelpName, BindingBookName
      ''' and LinkToBookName have none and start as Nothing.
      ''' </summary>
      Public Property Description As String = String.Empty Implements iField.Description
      Public Property SectionType As Char Implements iField.SectionType
      Public Property IsMandatory As Boolean Implements iField.IsMandatory
      Public Property HelpId As Integer Implements iField.HelpId
      Public Property HelpName As String Implements iField.HelpName
      Public Property ParentField As String = String.Empty Implements iField.ParentField
      Public Property FilterField As String = String.Empty Implements iField.FilterField
      Public Property BindingTable As Integer Implements iField.BindingTable
      Public Property BindingBookName As String Implements iField.BindingBookName
      Public Property BindingField As String = String.Empty Implements iField.BindingField
      Public Property IsKeyField As Boolean Implements iField.IsKeyField
      Public Property TemplateId As Integer Implements iField.TemplateId
      Public Property FieldType As String Implements iField.FieldType
         Get
            Return _fieldType.Trim.ToUpper
         End Get
         Set(ByVal value As String)
            ' Trim is called on the incoming value directly, so assigning Nothing raises
            ' NullReferenceException rather than clearing the field.
            _fieldType = value.Trim.ToUpper
         End Set
      End Property

      Public Property Hide As Boolean Implements iField.Hide
      Public Property ActualizaChecka As Boolean Implements iField.ActualizaChecka
      Public Property IsPassword As Boolean Implements iField.IsPassword
      Public Property PasswordTable As Integer Implements iField.PasswordTable
      Public Property Length As Integer Implements iField.Length
         Get
            Return _length
         End Get
         Set(ByVal value As Integer)
            ' The narrowing happens here: 300 is stored as is, while 70000 throws
            ' OverflowException and the previous length stays.
            _length = CShort(value)
         End Set
      End Property
      Public Property Validation As String = String.Empty Implements iField.Validation
      Public Property TabIndex As Integer Implements iField.TabIndex
      Public Property BaseField As Integer Implements iField.BaseField
      Public Property WebService As String = String.Empty Implements iField.WebService
      Public Property Unique As Boolean Implements iField.Unique
      Public Property Multiple As Boolean Implements iField.Multiple
      Public Property Formula As String = String.Empty Implements iField.Formula
      Public Property Letter As String = String.Empty Implements iField.Letter
      Public Property CalculationOrder As Integer Implements iField.CalculationOrder
      Public Property [ReadOnly] As Boolean Implements iField.[ReadOnly]
      Public Property Definitive As Boolean Implements iField.Definitive
      Public Property FieldName As String = String.Empty Implements iField.FieldName
      Public Property Documentation As String = String.Empty Implements iField.Documentation
      Public Property SpecialValidation As String = String.Empty Implements iField.SpecialValidation
      Public Property SpecialFunction As String = String.Empty Implements iField.SpecialFunction
      Public Property AutomaticSpecialFunction As Boolean Implements iField.AutomaticSpecialFunction
      Public Property LinkToBook As Integer Implements iField.LinkToBook
      Public Property LinkToBookName As String Implements iField.LinkToBookName
      Public Property View As Integer Implements iField.View
      Public Property DefaultValue As String = String.Empty Implements iField.DefaultValue
      Public Property HourType As Boolean Implements iField.HourType
      Public Property PageIndex As Integer Implements iField.PageIndex
      Public Property Coord_X As Integer Implements iField.Coord_X
      Public Property Coord_Y As Integer Implements iField.Coord_Y
      Public Property Width As Integer Implements iField.Width
         Get
            Return _width
         End Get
         Set(ByVal value As Integer)
            ' This narrows the same way as Length: a width of 112 reads back unchanged, and one
            ' above 32767 throws and leaves the old width.
            _width = CShort(value)
         End Set
      End Property
      Public Property IsTotalizable As Boolean Implements iField.IsTotalizable
      Public Property MultiLine As Boolean Implements iField.MultiLine
      Public Property IsEmail As Boolean Implements iField.IsEmail
      Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable Implements iField.EnvironmentVariable
      Public Property DisplayFormat As String = String.Empty Implements iField.DisplayFormat
      Public Property FunctionInParameters As String = String.Empty Implements iField.FunctionInParameters
      Public Property FunctionOutParameters As String = String.Empty Implements iField.FunctionOutParameters
#End Region

#Region "IEquatable(Of )"
      ''' <summary>
      ''' Collections that use the default equality comparer, such as List(Of T).Contains, call this
      ''' overload, so they match entries by FieldName.
      ''' </summary>
      Public Overloads Function Equals(other As CLS_TemplateFieldInfo) As Boolean Implements IEquatable(Of CLS_TemplateFieldInfo).Equals
         'https://www.dotnetperls.com/iequatable-list
         If other Is Nothing Then Return False
         ' The same string reference, including both names being Nothing, counts as equal.
         ' Otherwise a case-insensitive String.Compare decides, so 'Total' equals 'TOTAL', and a
         ' Nothing name compared with any string gives non-zero and yields False.
         Return If(FieldName Is other.FieldName, True, If(Me Is Nothing OrElse other Is Nothing, False, String.Compare(FieldName, other.FieldName, True) = 0))
      End Function
#End Region
   End Class
End Namespace
