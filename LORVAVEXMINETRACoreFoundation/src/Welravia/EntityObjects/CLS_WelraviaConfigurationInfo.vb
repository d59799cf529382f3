' Holds the application-wide settings for a client: identity and images, SMTP mail, backup policy,
' proxy access and a training flag. FieldName supplies the column names. Most match their
' properties, but several don't, so mapping code must pair them by meaning rather than by name.
' The image and logo byte arrays start as Nothing, while their name properties start empty.
' DefaultImageName and DefaultLogoName are file names only, and nothing here loads them.
Imports LORVAVEX

Namespace Welravia.EntityObjects
Public Class CLS_WelraviaConfigurationInfo
#Region "Constants"
    Public Const DefaultImageName As String = "minetra.jpg"
    Public Const DefaultLogoName As String = "logoMinetra.png"
#End Region
#Region "Enums"
    ''' <summary>
    ''' Nunca is 0, so a BackupFrecuency left unset reads as Nunca.
    ''' </summary>
    Public Enum backupsFrecuency
        Nunca = 0
        Siempre = 1
        PorDia = 2
    End Enum
#End Region

#Region "Properties"
#Region "Field Names"
    ''' <summary>
    ''' These constants don't share a name with their property: CompanyName goes with RazonSocial,
    ''' ImageBytes with Image, SmtpPassword with SmtpPass, AdminEmail with AdministratorEmail, and
    ''' BackupDays with BackupNotificationDays. ProxyPassword goes with ProxyPass.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const ClientName As String = "Nombre"
        Public Const ClientAddress As String = "Direccion"
        Public Const CompanyName As String = "Empresa"
        Public Const ImageName As String = "NombreImg"
        Public Const ImageBytes As String = "Imagen"
        Public Const SmtpServer As String = "SmtpServer"
        Public Const SmtpPort As String = "SmtpPort"
        Public Const SmtpLogin As String = "SmtpLogin"
        Public Const SmtpPassword As String = "SmtpPass"
        Public Const SmtpSSL As String = "SmtpSSL"
        Public Const AdminEmail As String = "AdminEmail"
        Public Const BackupNotification As String = "RespAvisos"
        Public Const BackupDays As String = "RespDias"
        Public Const BackupDirectory As String = "RespDirect"
        Public Const BackupFrecuency As String = "BackupFrecuency"
        Public Const LogoFileName As String = "LogoFileName"
        Public Const LogoFileData As String = "LogoFileData"
        Public Const IsProxy As String = "IsProxy"
        Public Const ProxyServer As String = "ProxyServer"
        Public Const ProxyPort As String = "ProxyPort"
        Public Const ProxyDomain As String = "ProxyDomain"
        Public Const ProxyLogin As String = "ProxyLogin"
        Public Const ProxyPassword As String = "ProxyPass"
        Public Const IsTraining As String = "IsTraining"
        Public Const LastProductionProjectId As String = "LastProductionProjectId"
        Public Const OptionTypeId As String = "OptionTypeId"

        Public Const UserName As String = "UserName"
    End Class
#End Region
    Public Property OptionTypeId() As Integer
    Public Property Id() As Integer
    Public Property ClientName() As String = String.Empty
    Public Property ClientAddress() As String = String.Empty
    Public Property RazonSocial() As String = String.Empty
    Public Property ImageName() As String = ""
    Public Property Image() As Byte()
    ''' <summary>
    ''' SmtpServer, ProxyServer, ProxyDomain and UserName have no initializer and start as Nothing,
    ''' unlike the other string properties, which start empty.
    ''' </summary>
    Public Property SmtpServer() As String
    ''' <summary>
    ''' SmtpPort and ProxyPort default to 0, and nothing here checks that a port is in the range 1
    ''' to 65535.
    ''' </summary>
    Public Property SmtpPort() As Integer
    Public Property SmtpLogin() As String = String.Empty
    Public Property SmtpPass() As String = String.Empty
    Public Property SmtpSSL() As Boolean

    Public Property AdministratorEmail() As String = String.Empty

    Public Property BackupNotification() As Boolean
    ''' <summary>
    ''' BackupNotificationDays defaults to 0 and is set independently of the BackupNotification
    ''' flag.
    ''' </summary>
    Public Property BackupNotificationDays() As Integer
    Public Property BackupDirectory() As String = String.Empty
    Public Property BackupFrecuency() As backupsFrecuency

    Public Property LogoFileName() As String = ""
    Public Property LogoFileData() As Byte()
    ''' <summary>
    ''' IsProxy is a separate flag, and nothing here requires ProxyServer or ProxyPort to be filled
    ''' when it is True.
    ''' </summary>
    Public Property IsProxy() As Boolean
    Public Property ProxyServer As String
    Public Property ProxyPort() As Integer
    Public Property ProxyDomain As String
    Public Property ProxyLogin As String = String.Empty
    Public Property ProxyPass As String = String.Empty
    Public Property IsTraining() As Boolean
    ''' <summary>
    ''' LastProductionProjectId defaults to 0 until it is set from stored data.
    ''' </summary>
    Public Property LastProductionProjectId() As Integer
    Public Property UserName() As String

#End Region
End Class
End Namespace
