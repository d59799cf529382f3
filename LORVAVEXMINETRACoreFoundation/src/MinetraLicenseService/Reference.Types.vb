Option Strict Off
Option Explicit On

' Pieces of the licensing service's client that the other Reference files name: the authentication
' header, the contracts not generated elsewhere (same shape as the Mx service's copies), the enums and
' the completion delegates.

Namespace MinetraLicenseService

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Partial Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader

        '''<remarks/>
        Public Property UserName() As String

        '''<remarks/>
        Public Property Password() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ClientInfo

        '''<remarks/>
        Public Property Id() As Integer

        '''<remarks/>
        Public Property Code() As String

        '''<remarks/>
        Public Property Name() As String

        '''<remarks/>
        Public Property Address() As String

        '''<remarks/>
        Public Property Email() As String

        '''<remarks/>
        Public Property Password() As String

        '''<remarks/>
        Public Property Comments() As String

        '''<remarks/>
        Public Property CreationDate() As Date

        '''<remarks/>
        Public Property ParentId() As Integer

        '''<remarks/>
        Public Property ClientType() As eClientType

        '''<remarks/>
        Public Property PhoneNumber() As String
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_LicenseInfo

        '''<remarks/>
        Public Property Id() As Integer

        '''<remarks/>
        Public Property SerialKey() As String

        '''<remarks/>
        Public Property ClientId() As Integer

        '''<remarks/>
        Public Property CreationDate() As Date

        '''<remarks/>
        Public Property ExpirationDate() As Date

        '''<remarks/>
        Public Property MaximumProjects() As Integer

        '''<remarks/>
        Public Property MaximumUsers() As Integer

        '''<remarks/>
        Public Property Status() As eStatus

        '''<remarks/>
        Public Property VerificationDate() As Date

        '''<remarks/>
        Public Property LicenseType() As eType

        '''<remarks/>
        Public Property LicenseKey() As String

        '''<remarks/>
        Public Property HasNeverBeenUsed() As Boolean

        '''<remarks/>
        Public Property SecurityCode() As String

        '''<remarks/>
        Public Property Email() As String

        '''<remarks/>
        Public Property SecretQuestion() As String

        '''<remarks/>
        Public Property SecretAnswer() As String

        '''<remarks/>
        Public Property IsLibrary() As Boolean

        '''<remarks/>
        Public Property LibraryName() As String

        '''<remarks/>
        Public Property Comment() As String

        '''<remarks/>
        Public Property IsMaster() As Boolean

        '''<remarks/>
        Public Property ClientType() As eClientType
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ProjectInfo

        '''<remarks/>
        Public Property Id() As Integer

        '''<remarks/>
        Public Property ClientId() As Integer

        '''<remarks/>
        Public Property PasswordServer() As String

        '''<remarks/>
        Public Property WelraviaServer() As String

        '''<remarks/>
        Public Property EbookServer() As String

        '''<remarks/>
        Public Property PasswordDatabase() As String

        '''<remarks/>
        Public Property WelraviaDatabsase() As String

        '''<remarks/>
        Public Property EbookDatabase() As String

        '''<remarks/>
        Public Property PasswordUser() As String

        '''<remarks/>
        Public Property WelraviaUser() As String

        '''<remarks/>
        Public Property EbookUser() As String

        '''<remarks/>
        Public Property PasswordPassword() As String

        '''<remarks/>
        Public Property WelraviaPassword() As String

        '''<remarks/>
        Public Property EbookPassword() As String

        '''<remarks/>
        Public Property ConfigurationName() As String

        '''<remarks/>
        Public Property CreationDate() As Date

        '''<remarks/>
        Public Property LicenseId() As Integer

        '''<remarks/>
        Public Property Comment() As String

        '''<remarks/>
        Public Property ProjectCode() As String

        '''<remarks/>
        Public Property LibraryCategory() As Integer

        '''<remarks/>
        Public Property LibraryPrice() As Decimal

        '''<remarks/>
        Public Property LibraryName() As String

        '''<remarks/>
        Public Property ProductVersion() As String

        '''<remarks/>
        Public Property LicenseObjectId() As String

        '''<remarks/>
        Public Property SerialKey() As String
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_FoliosControlInfo
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eClientType
        '''<remarks/>
        Normal

        '''<remarks/>
        Reseller
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eStatus
        '''<remarks/>
        Active

        '''<remarks/>
        Expired

        '''<remarks/>
        Bloqueada
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Enum eType
        '''<remarks/>
        Demo

        '''<remarks/>
        Definitive
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetLicenseOwnerCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseOwnerCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub CreateProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub UpdateProjectVersionCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateProjectVersionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetProjectsCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub CanCreateNewProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CanCreateNewProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub VerifyLicenseExpirationCompletedEventHandler(ByVal sender As Object, ByVal e As VerifyLicenseExpirationCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub SaveSecurityInfoCompletedEventHandler(ByVal sender As Object, ByVal e As SaveSecurityInfoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RecoverSecurityCodeCompletedEventHandler(ByVal sender As Object, ByVal e As RecoverSecurityCodeCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetMinetraConnectionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetMinetraConnectionInfoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetDatabaseUseCompletedEventHandler(ByVal sender As Object, ByVal e As GetDatabaseUseCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub DeleteProjectCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetProjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetProjectByCodeCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectByCodeCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub LoadBlacklistCompletedEventHandler(ByVal sender As Object, ByVal e As LoadBlacklistCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub LoadBlacklistIndividualCompletedEventHandler(ByVal sender As Object, ByVal e As LoadBlacklistIndividualCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub ExistsRFCCompletedEventHandler(ByVal sender As Object, ByVal e As ExistsRFCCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub ListasRFCCompletedEventHandler(ByVal sender As Object, ByVal e As ListasRFCCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub CreateDemoLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As CreateDemoLicenseCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetSatelliteSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetSatelliteSerialKeyCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RegisterSatelliteCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterSatelliteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub UnregisterSatelliteCompletedEventHandler(ByVal sender As Object, ByVal e As UnregisterSatelliteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub SatelliteSerialIsValidForRegisterCompletedEventHandler(ByVal sender As Object, ByVal e As SatelliteSerialIsValidForRegisterCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub RegisterSatelliteSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterSatelliteSerialKeyCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetProjectSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectSerialKeyCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetTrainingSatellitesCompletedEventHandler(ByVal sender As Object, ByVal e As GetTrainingSatellitesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub CreateTrainingProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateTrainingProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetObtenerVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetObtenerVersionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetVersionByLicenseAndProjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionByLicenseAndProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetObtenerUrlDescargaCompletedEventHandler(ByVal sender As Object, ByVal e As GetObtenerUrlDescargaCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetFoliosLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetFoliosLicenseCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub SetFoliosLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As SetFoliosLicenseCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetFoliosDescargadosCompletedEventHandler(ByVal sender As Object, ByVal e As GetFoliosDescargadosCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub SaveInfoCambioCFDI33CompletedEventHandler(ByVal sender As Object, ByVal e As SaveInfoCambioCFDI33CompletedEventArgs)

End Namespace
