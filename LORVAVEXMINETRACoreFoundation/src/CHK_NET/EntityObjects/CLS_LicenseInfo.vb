' Holds one license record as a plain data object with no behaviour of its own. Every string
' property starts as an empty string, dates start at Date.MinValue and numbers start at zero.
Namespace CHK_NET.EntityObjects
Public Class CLS_LicenseInfo
#Region "Enums"
  ''' <summary>
  ''' Members take the implicit values 0, 1 and 2 in declaration order, so inserting or reordering
  ''' them changes the integer form of every status.
  ''' </summary>
  Public Enum eStatus
    Active
    Expired
    Bloqueada
  End Enum
  Public Enum eType
    Demo
    Definitive
  End Enum
#End Region
#Region "Properties"
  Public Property Id As Integer
  Public Property SerialKey As String = String.Empty
  Public Property ClientId As Integer
  Public Property CreationDate As Date
  Public Property ExpirationDate As Date
  Public Property MaximumProjects As Integer
  Public Property MaximumUsers As Integer
  Public Property Status As eStatus
  Public Property VerificationDate As Date
  Public Property LicenseType As eType
  Public Property LicenseKey As String = String.Empty
  Public Property Initial As Boolean
  Public Property SecurityCode As String = String.Empty
  Public Property Email As String = String.Empty
  Public Property SecretQuestion As String = String.Empty
  Public Property SecretAnswer As String = String.Empty
  Public Property IsLibrary As Boolean
  Public Property LibraryName As String = String.Empty
  Public Property Comment As String = String.Empty
  Public Property IsMaster As Boolean
  Public Property ClientType As CLS_ClientInfo.eClientType
#End Region
#Region "Methods"

#End Region
End Class
End Namespace
