' Holds one log record as a plain data object. FieldName gives the stored column name for each
' property, and LogType takes one of the eType codes.
Namespace Welravia.EntityObjects
Public Class CLS_BitacoraInfo
#Region "Properties"
#Region "Field Names"
''' <summary>
''' Every property except Id is stored under a column name that differs from the property name, so
''' mapping code has to use these constants rather than the property names.
''' </summary>
Public Class FieldName
    Public Const Id As String = "Id"
    Public Const UserId As String = "UserBita"
    Public Const CreationDate As String = "FhaBita"
    Public Const LogType As String = "TipoBita"
    Public Const Message As String = "DescBita"
    Public Const Station As String = "NetBita"
End Class
#End Region

#Region "Enums"
''' <summary>
''' The values are fixed integers from 1 to 14 and none is 0, so a LogType left unset holds 0, which
''' matches no named member.
''' </summary>
Public Enum eType
    Login = 1
    Logout = 2
    EnterMenuOption = 3
    ExitMenuOption = 4
    SystemConfiguration = 5
    Process = 6
    GeneralError = 7
    FirmaDeDocumento = 8
    ClickABoton = 9
    Execute = 10
    Backup = 11
    Satellites = 12
    Chk_Version = 13
    BOK = 14
End Enum

#End Region
    Public Property Id() As Integer
    Public Property UserId() As Integer
    ''' <summary>
    ''' CreationDate has no initializer, so an unset value is DateTime.MinValue.
    ''' </summary>
    Public Property CreationDate() As DateTime
    Public Property LogType() As eType
    Public Property Message() As String
    Public Property Station() As String
#End Region
End Class

End Namespace
