' Describes one menu option, including its file contents and icon as byte arrays. FieldName lists
' the column names of the persisted members, and the audit dates start at the day the instance is
' built.
Namespace Welravia.EntityObjects
Public Class CLS_MenuOptionInfo
#Region "Properties"

#Region "Field Names"
''' <summary>
''' TypeId is the constant paired with the ItemType property. Icon, the dates, the user names,
''' FileDate, FileSize and FileData have no constant here.
''' </summary>
Public Class FieldName
    Public Const Id As String = "Id"
    Public Const MenuId As String = "IdPadre01"
    Public Const TypeId As String = "Tipo01"
    Public Const ShortDescription As String = "DescCt01"
    Public Const LongDescription As String = "DescLg01"
    Public Const Parameters As String = "Param01"
    Public Const UrlDocumentation As String = "UrlDocumentation"
    Public Const FileFullPath As String = "archivo01"
    Public Const ProgramCode As String = "ProgramCode"
End Class
#End Region
    Public Property Id() As Integer
    Public Property MenuId() As Integer
    Public Property ItemType() As Integer
    Public Property FileFullPath() As String = String.Empty
    Public Property ShortDescription() As String = String.Empty
    Public Property LongDescription() As String = String.Empty
    Public Property Parameters() As String = String.Empty

    ''' <summary>
    ''' Icon and FileData start as Nothing, not as empty arrays, so check for Nothing before reading
    ''' their length.
    ''' </summary>
    Public Property Icon() As Byte()
    ''' <summary>
    ''' Today is evaluated when each instance is constructed. A new object therefore carries the
    ''' current date with time 00:00:00 in CreationDate, ModificationDate and FileDate.
    ''' </summary>
    Public Property CreationDate() As Date = Today
    Public Property ModificationDate() As Date = Today

    Public Property CreationUser() As String = String.Empty
    Public Property ModificationUser() As String = String.Empty
    Public Property FileDate() As Date = Today
    ''' <summary>
    ''' FileSize is an Integer set separately from FileData, and nothing here keeps it equal to the
    ''' array length.
    ''' </summary>
    Public Property FileSize() As Integer
    Public Property FileData() As Byte()
    Public Property UrlDocumentation() As String = String.Empty
    Public Property ProgramCode() As String
#End Region
End Class
End Namespace
