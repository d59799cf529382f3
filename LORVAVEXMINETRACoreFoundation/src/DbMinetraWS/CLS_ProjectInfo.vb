Namespace DbMinetraWS
''' <summary>
''' Carries the settings of one project as flat values: its identity and key, a general server
''' login, four login sets (one per database), three extra database strings, a Minetra connection
''' string, license fields, an executable version and a Consecutivo integer. Nothing is derived from
''' anything else. Every getter returns exactly what its setter stored, and no member is checked
''' against another. The class does not derive from CLS_ELEMENTO_BASE. XmlSerializer writes one
''' element per property in declaration order, omits Nothing strings and always writes Id,
''' CreationDate and Consecutivo, so renaming a property changes the element the other side must
''' read.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class CLS_ProjectInfo

    ''' <summary>
    ''' Id defaults to 0. Nothing here assigns it, so a new instance travels with Id 0 until a
    ''' caller sets it.
    ''' </summary>
    Private m_Id As Integer
    ''' <summary>
    ''' A value type, so it is always written. Unset, it travels as DateTime.MinValue.
    ''' </summary>
    Private m_CreationDate As DateTime
    ''' <summary>
    ''' ProjectCode, ProjectName and ProjectKey are independent strings. Nothing here ties the key
    ''' to the code or checks either one for Nothing.
    ''' </summary>
    Private m_ProjectCode As String
    Private m_ProjectName As String
    Private m_ProjectKey As String
    ''' <summary>
    ''' ConfigurationName is stored as given. Nothing here picks or loads a configuration by this
    ''' name.
    ''' </summary>
    Private m_ConfigurationName As String
    ''' <summary>
    ''' Server, Username and Password have no database member, unlike the four sets below. Username
    ''' differs in case from CLS_SQLConnectionInfo.UserName, so the XML elements do not match.
    ''' </summary>
    Private m_Server As String
    Private m_Username As String
    Private m_Password As String
    ''' <summary>
    ''' Each of the Ebook, Welravia, Password and Minetra sets has Server, User, Password and
    ''' DataBase members. None is required, and a set can be partly filled.
    ''' </summary>
    Private m_EbookServer As String
    ''' <summary>
    ''' EbookUser, like every member of the four sets, is Nothing and left out of the XML until set.
    ''' A receiver therefore sees an absent element rather than an empty one.
    ''' </summary>
    Private m_EbookUser As String
    Private m_EbookPassword As String
    Private m_EbookDataBase As String
    ''' <summary>
    ''' The Welravia set is filled separately from DbWelravia, and setting one leaves the other as
    ''' it was.
    ''' </summary>
    Private m_WelraviaServer As String
    Private m_WelraviaUser As String
    Private m_WelraviaPassword As String
    Private m_WelraviaDataBase As String
    ''' <summary>
    ''' The Password set has the same four-part shape as the others. Its members serialize as
    ''' PasswordServer, PasswordUser, PasswordPassword and PasswordDataBase.
    ''' </summary>
    Private m_PasswordServer As String
    Private m_PasswordUser As String
    Private m_PasswordPassword As String
    Private m_PasswordDataBase As String
    ''' <summary>
    ''' MinetraServer and its three partners are not read when MinetraConnectionString is returned.
    ''' </summary>
    Private m_MinetraServer As String
    Private m_MinetraUser As String
    Private m_MinetraPassword As String
    Private m_MinetraDataBase As String
    ''' <summary>
    ''' DbSystem, DbPass and DbWelravia are separate from WelraviaDataBase and PasswordDataBase. This
    ''' class does not keep them equal.
    ''' </summary>
    Private m_DbSystem As String
    Private m_DbPass As String
    Private m_DbWelravia As String
    ''' <summary>
    ''' Stored as given and not built from MinetraServer, MinetraUser, MinetraPassword and
    ''' MinetraDataBase, so the two can disagree.
    ''' </summary>
    Private m_MinetraConnectionString As String
    ''' <summary>
    ''' LicenseCode is kept as text with no format check, so any string, including an empty one, is
    ''' accepted.
    ''' </summary>
    Private m_LicenseCode As String
    ''' <summary>
    ''' LicenseObjectId and LicenseSerial are strings, unlike the Integer CLS_LicenseInfo.Id.
    ''' Matching them needs a conversion, and text that is not a number will not convert.
    ''' </summary>
    Private m_LicenseObjectId As String
    ''' <summary>
    ''' LicenseSerial is text and is not compared here with LicenseCode or LicenseObjectId.
    ''' </summary>
    Private m_LicenseSerial As String
    ''' <summary>
    ''' A string, so an ordinal comparison puts "10.2" before "9.1".
    ''' </summary>
    Private m_Exe_Version As String
    ''' <summary>
    ''' An Integer that is always written. A received 0 may mean it was never set.
    ''' </summary>
    Private m_Consecutivo As Integer

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored value as it is and never puts the current time in place of an
    ''' unset date.
    ''' </summary>
    Public Property CreationDate() As DateTime
        Get
            Return m_CreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_CreationDate = Value
        End Set
    End Property
    Public Property ProjectCode() As String
        Get
            Return m_ProjectCode
        End Get
        Set(ByVal Value As String)
            m_ProjectCode = Value
        End Set
    End Property
    Public Property ProjectName() As String
        Get
            Return m_ProjectName
        End Get
        Set(ByVal Value As String)
            m_ProjectName = Value
        End Set
    End Property
    ''' <summary>
    ''' The key is returned unchanged, with no trimming or case folding, so comparisons made by
    ''' callers see the exact stored text.
    ''' </summary>
    Public Property ProjectKey() As String
        Get
            Return m_ProjectKey
        End Get
        Set(ByVal Value As String)
            m_ProjectKey = Value
        End Set
    End Property
    Public Property ConfigurationName() As String
        Get
            Return m_ConfigurationName
        End Get
        Set(ByVal Value As String)
            m_ConfigurationName = Value
        End Set
    End Property
    ''' <summary>
    ''' Server, Username and Password here are independent of the four named sets. Reading Server
    ''' does not fall back to MinetraServer or to any other member.
    ''' </summary>
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
        End Set
    End Property
    Public Property Username() As String
        Get
            Return m_Username
        End Get
        Set(ByVal Value As String)
            m_Username = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
        End Set
    End Property
    Public Property EbookServer() As String
        Get
            Return m_EbookServer
        End Get
        Set(ByVal Value As String)
            m_EbookServer = Value
        End Set
    End Property
    Public Property EbookUser() As String
        Get
            Return m_EbookUser
        End Get
        Set(ByVal Value As String)
            m_EbookUser = Value
        End Set
    End Property
    Public Property EbookPassword() As String
        Get
            Return m_EbookPassword
        End Get
        Set(ByVal Value As String)
            m_EbookPassword = Value
        End Set
    End Property
    Public Property EbookDataBase() As String
        Get
            Return m_EbookDataBase
        End Get
        Set(ByVal Value As String)
            m_EbookDataBase = Value
        End Set
    End Property
    Public Property WelraviaServer() As String
        Get
            Return m_WelraviaServer
        End Get
        Set(ByVal Value As String)
            m_WelraviaServer = Value
        End Set
    End Property
    Public Property WelraviaUser() As String
        Get
            Return m_WelraviaUser
        End Get
        Set(ByVal Value As String)
            m_WelraviaUser = Value
        End Set
    End Property
    Public Property WelraviaPassword() As String
        Get
            Return m_WelraviaPassword
        End Get
        Set(ByVal Value As String)
            m_WelraviaPassword = Value
        End Set
    End Property
    Public Property WelraviaDataBase() As String
        Get
            Return m_WelraviaDataBase
        End Get
        Set(ByVal Value As String)
            m_WelraviaDataBase = Value
        End Set
    End Property
    Public Property PasswordServer() As String
        Get
            Return m_PasswordServer
        End Get
        Set(ByVal Value As String)
            m_PasswordServer = Value
        End Set
    End Property
    Public Property PasswordUser() As String
        Get
            Return m_PasswordUser
        End Get
        Set(ByVal Value As String)
            m_PasswordUser = Value
        End Set
    End Property
    Public Property PasswordPassword() As String
        Get
            Return m_PasswordPassword
        End Get
        Set(ByVal Value As String)
            m_PasswordPassword = Value
        End Set
    End Property
    Public Property PasswordDataBase() As String
        Get
            Return m_PasswordDataBase
        End Get
        Set(ByVal Value As String)
            m_PasswordDataBase = Value
        End Set
    End Property
    Public Property MinetraServer() As String
        Get
            Return m_MinetraServer
        End Get
        Set(ByVal Value As String)
            m_MinetraServer = Value
        End Set
    End Property
    Public Property MinetraUser() As String
        Get
            Return m_MinetraUser
        End Get
        Set(ByVal Value As String)
            m_MinetraUser = Value
        End Set
    End Property
    Public Property MinetraPassword() As String
        Get
            Return m_MinetraPassword
        End Get
        Set(ByVal Value As String)
            m_MinetraPassword = Value
        End Set
    End Property
    Public Property MinetraDataBase() As String
        Get
            Return m_MinetraDataBase
        End Get
        Set(ByVal Value As String)
            m_MinetraDataBase = Value
        End Set
    End Property
    ''' <summary>
    ''' DbSystem has no matching server or login members here, unlike the four sets.
    ''' </summary>
    Public Property DbSystem() As String
        Get
            Return m_DbSystem
        End Get
        Set(ByVal Value As String)
            m_DbSystem = Value
        End Set
    End Property
    Public Property DbPass() As String
        Get
            Return m_DbPass
        End Get
        Set(ByVal Value As String)
            m_DbPass = Value
        End Set
    End Property
    Public Property DbWelravia() As String
        Get
            Return m_DbWelravia
        End Get
        Set(ByVal Value As String)
            m_DbWelravia = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns only the stored text. A caller that changes MinetraServer must also
    ''' update this string to keep the two in step.
    ''' </summary>
    Public Property MinetraConnectionString() As String
        Get
            Return m_MinetraConnectionString
        End Get
        Set(ByVal Value As String)
            m_MinetraConnectionString = Value
        End Set
    End Property
    Public Property LicenseCode() As String
        Get
            Return m_LicenseCode
        End Get
        Set(ByVal Value As String)
            m_LicenseCode = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is returned as stored with no trimming, so any conversion to a number happens in
    ''' callers.
    ''' </summary>
    Public Property LicenseObjectId() As String
        Get
            Return m_LicenseObjectId
        End Get
        Set(ByVal Value As String)
            m_LicenseObjectId = Value
        End Set
    End Property
    Public Property LicenseSerial() As String
        Get
            Return m_LicenseSerial
        End Get
        Set(ByVal Value As String)
            m_LicenseSerial = Value
        End Set
    End Property
    ''' <summary>
    ''' The element name keeps the underscore, so XML that uses ExeVersion would not bind to this
    ''' property.
    ''' </summary>
    Public Property Exe_Version() As String
        Get
            Return m_Exe_Version
        End Get
        Set(ByVal Value As String)
            m_Exe_Version = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here increments Consecutivo. It changes only through this setter.
    ''' </summary>
    Public Property Consecutivo() As Integer
        Get
            Return m_Consecutivo
        End Get
        Set(ByVal Value As Integer)
            m_Consecutivo = Value
        End Set
    End Property

End Class
End Namespace
