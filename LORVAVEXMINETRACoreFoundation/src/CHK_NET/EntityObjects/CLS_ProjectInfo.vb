' Holds one project's settings: connection details for several servers and databases, library and
' license links, and naming fields, with most string properties defaulting to empty. The nested
' FieldName class pairs properties with upper-case key names, but the two lists do not match one
' to one, so a key cannot be assumed for every property.
Namespace CHK_NET.EntityObjects
Public Class CLS_ProjectInfo
#Region "Properties"
  Public Property Id As Integer
  ''' <summary>
  ''' ClientId has no key in FieldName, and neither do the image, serial, comment and library
  ''' properties.
  ''' </summary>
  Public Property ClientId As Integer
  Public Property PasswordServer As String = String.Empty
  ''' <summary>
  ''' The Welravia group has no matching constants in FieldName, unlike the Password, Ebook and
  ''' Minetra groups.
  ''' </summary>
  Public Property WelraviaServer As String = String.Empty
  Public Property EbookServer As String = String.Empty
  Public Property PasswordDatabase As String = String.Empty
  Public Property WelraviaDatabase As String = String.Empty
  Public Property EbookDatabase As String = String.Empty
  Public Property PasswordUser As String = String.Empty
  Public Property WelraviaUser As String = String.Empty
  Public Property EbookUser As String = String.Empty
  Public Property PasswordPassword As String = String.Empty
  Public Property WelraviaPassword As String = String.Empty
  Public Property EbookPassword As String = String.Empty
  Public Property ConfigurationName As String = String.Empty
  ''' <summary>
  ''' Defaults to the date built here rather than Date.MinValue, so an unset creation date reads as
  ''' that fixed day.
  ''' </summary>
  Public Property CreationDate As Date = New Date(1900, 1, 1)
  Public Property ImageName As String = String.Empty
  Public Property IdSerial As Integer
  Public Property Comment As String = String.Empty
  Public Property ProjectKey As String = String.Empty
  Public Property LibraryCategory As Integer
  Public Property LibraryPrice As Decimal
  Public Property LibraryName As String = String.Empty
  ''' <summary>
  ''' This is the only string property without an initializer, so it reads as Nothing until set. Its
  ''' key is FieldName.ExeVersion, which is spelled without the underscore.
  ''' </summary>
  Public Property Exe_Version As String
  Public Property LicenseObjectId As String = String.Empty
  Public Property LicenseSerial As String = String.Empty
  Public Property ProjectName As String = String.Empty
  Public Property ProjectCode As String = String.Empty
  Public Property MinetraServer As String = String.Empty
  Public Property MinetraUser As String = String.Empty
  Public Property MinetraPassword As String = String.Empty
  Public Property MinetraDatabase As String = String.Empty
  Public Property Consecutivo As Integer
#End Region
#Region "Methods"
  Public Class FieldName
    'Tabla de Proyectos
    Public Const Id As String = "CVE_ENC"
    Public Const CreationDate As String = "FHA_ALTA"
    Public Const ProjectId As String = "PROJECTID"
    Public Const ProjectKey As String = "PROJECTKEY"
    Public Const ProjectCode As String = "PROJECTCODE"
    Public Const ProjectName As String = "PROJECTNAME"
    Public Const EbookDatabase As String = "EBOOKDATABASE"
    Public Const EbookPassword As String = "EBOOKPASSWORD"
    Public Const EbookServer As String = "EBOOKSERVER"
    Public Const EbookUser As String = "EBOOKUSER"
    ''' <summary>
    ''' These four Config keys have no Config properties, and ConfigurationName is a separate
    ''' property with no key.
    ''' </summary>
    Public Const ConfigDatabase As String = "CONFIGDATABASE"
    Public Const ConfigPassword As String = "CONFIGPASSWORD"
    Public Const ConfigServer As String = "CONFIGSERVER"
    Public Const ConfigUser As String = "CONFIGUSER"
    Public Const PasswordDatabase As String = "PASSWORDDATABASE"
    Public Const PasswordPassword As String = "PASSWORDPASSWORD"
    Public Const PasswordServer As String = "PASSWORDSERVER"
    Public Const PasswordUser As String = "PASSWORDUSER"
    Public Const MinetraDatabase As String = "MINETRADATABASE"
    Public Const MinetraPassword As String = "MINETRAPASSWORD"
    Public Const MinetraServer As String = "MINETRASERVER"
    Public Const MinetraUser As String = "MINETRAUSER"
    Public Const LicenseObjectId As String = "LICENSEOBJECTID"
    Public Const LicenseSerial As String = "LICENSESERIAL"
    Public Const Consecutivo As String = "CONSECUTIVO"
    Public Const ExeVersion As String = "EXE_VERSION"
  End Class
#End Region
End Class
End Namespace
