' Holds license data tied to one project and pairs each property with a key string in the nested
' FieldName class. Its string properties have no initializer, so on a new instance they read as
' Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.UIFoundation
Namespace CHK_NET.EntityObjects
Public Class CLS_LocalLicenseInfo

#Region "Properties"
#Region "License"
  Public Property LicenseId As Integer
  Public Property ClientId As Integer
  Public Property ClientType As CLS_ClientInfo.eClientType
  Public Property ProjectId As Integer
  Public Property ProjectName As String
  Public Property ExpirationDate As Date
  Public Property MaxProjects As Integer
  Public Property MaxUsers As Integer
  ''' <summary>
  ''' Uses the status enum and the type enum of CLS_LicenseInfo, so both classes share the same
  ''' numbering for these values.
  ''' </summary>
  Public Property LicenseStatus As CLS_LicenseInfo.eStatus
  Public Property LastVerification As Date
  Public Property LicenseType As CLS_LicenseInfo.eType
  Public Property LicenseCode As String
  Public Property IsLibrary As Boolean
  Public Property ProductVersion As String
#End Region
#End Region

#Region "Methods"

  ''' <summary>
  ''' Each constant has its property's name, and the values run FIELD01 to FIELD14 in the same order
  ''' as the properties above.
  ''' </summary>
  Public Class FieldName
    'Tabla de Licencias
    Public Const LicenseId As String = "FIELD01"
    Public Const ClientId As String = "FIELD02"
    Public Const ClientType As String = "FIELD03"
    Public Const ProjectId As String = "FIELD04"
    Public Const ProjectName As String = "FIELD05"
    Public Const ExpirationDate As String = "FIELD06"
    Public Const MaxProjects As String = "FIELD07"
    Public Const MaxUsers As String = "FIELD08"
    Public Const LicenseStatus As String = "FIELD09"
    Public Const LastVerification As String = "FIELD10"
    Public Const LicenseType As String = "FIELD11"
    Public Const LicenseCode As String = "FIELD12"
    Public Const IsLibrary As String = "FIELD13"
    Public Const ProductVersion As String = "FIELD14"
  End Class

#End Region

End Class
End Namespace
