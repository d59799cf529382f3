' Holds the settings and state of one book as plain auto-properties with defaults, so a new
' instance starts active, dated today, at folio 1, and with empty strings instead of Nothing for
' most text. The class has no methods, so callers fill and read the properties directly. The
' nested FieldName class supplies string constants for the last three properties.
Namespace eBook.EntityObjects
Public Class CLS_BookInfo
#Region " Properties "
    Public Property Id As Integer
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property TemplateId As Integer
    ''' <summary>
    ''' Today is read when each instance is built, so CreateDate, CloseDate and LastModification all
    ''' hold that day's date with a midnight time until they are set.
    ''' </summary>
    Public Property CreateDate As Date = Today
    Public Property CloseDate As Date = Today
    Public Property InitialFolio As Integer = 1
    Public Property ActualFolio As Integer = 1
    Public Property Status As eStatus = eStatus.Active
    Public Property LastUser As String = String.Empty
    Public Property LastModification As Date = Today
    Public Property Report1 As String = String.Empty
    Public Property Position As Integer
    Public Property isMonthlyBook As Boolean = False
    Public Property Report2 As String = String.Empty
    Public Property OptionalProcess As String = String.Empty
    Public Property OptionalParameters As String = String.Empty
    Public Property MandatoryProcess As String = String.Empty
    Public Property MandatoryParameters As String = String.Empty
    Public Property IsVirtualBook As Boolean = False
    Public Property IsWorkSpace As Boolean = False
    Public Property IsInternalBook As Boolean = False
    Public Property IsExcelBook As Boolean = False
    Public Property PartialName1 As String = String.Empty
    Public Property PartialName2 As String = String.Empty
    Public Property PartialName3 As String = String.Empty
    Public Property PartialName4 As String = String.Empty
    Public Property PartialName5 As String = String.Empty
    Public Property TaskList1 As Integer
    Public Property TaskList2 As Integer
    Public Property Folder As String = String.Empty
    Public Property HeaderTableName As String = String.Empty
    ''' <summary>
    ''' DetailTableName, IsForModule, ModuleName and IdObjetoObligatorio have no initializer, so the
    ''' two strings start as Nothing rather than empty, unlike the properties above.
    ''' </summary>
    Public Property DetailTableName As String
    Public Property IsForModule() As Boolean
    Public Property ModuleName() As String
    Public Property IdObjetoObligatorio() As Integer
#End Region
#Region " Enumerations "
    Public Enum eStatus
        Active = 0
        Inactive = 1
    End Enum
#End Region
    Public Class FieldName
        Public Const IsForModule As String = "IsForModule"
        Public Const ModuleName As String = "ModuleName"
        Public Const IdObjetoObligatorio As String = "IdObjetoObligatorio"
    End Class
End Class
End Namespace
