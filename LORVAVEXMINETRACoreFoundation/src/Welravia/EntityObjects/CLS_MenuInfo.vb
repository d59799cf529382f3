' Carries one menu entry as a plain data object. FieldName names the columns of its persisted
' members, and the other members are set only by the code that fills the object.
Namespace Welravia.EntityObjects
Public Class CLS_MenuInfo
#Region "Properites"
#Region "Field Names"
''' <summary>
''' Only seven properties have a column constant. IsShortcut, Permit and SystemId have none, and the
''' Description property is paired with the OptionDescription constant.
''' </summary>
Public Class FieldName
    Public Const Id As String = "Id"
    Public Const ParentId As String = "IdPadre00"
    Public Const Code As String = "Claves00"
    Public Const OptionName As String = "Opcion00"
    Public Const OptionDescription As String = "Descri00"
    Public Const IsActive As String = "Activa00"
    Public Const ProgramCode As String = "ProgramCode00"
End Class
#End Region
    Public Property Id() As Integer
    Public Property ParentId() As Integer
    ''' <summary>
    ''' Code, OptionName and Description start as String.Empty. ProgramCode has no initializer and
    ''' starts as Nothing, so callers must allow for both values.
    ''' </summary>
    Public Property Code() As String = String.Empty
    Public Property OptionName() As String = String.Empty
    Public Property Description() As String = String.Empty
    Public Property IsActive() As Boolean
    Public Property IsShortcut() As Boolean
    Public Property Permit() As Integer
    Public Property SystemId() As Integer
    Public Property ProgramCode() As String 
#End Region
End Class
End Namespace
