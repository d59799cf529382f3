Namespace DbMinetraWS
''' <summary>
''' Describes one product entry through its name, version, description, location strings, license
''' text and two dates. All of these are stored as given, with no checks between them. The class
''' does not derive from CLS_ELEMENTO_BASE, so none of the scheduling or permission elements appear
''' in its XML. XmlSerializer writes one element per property in declaration order and skips Nothing
''' strings.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0")> _
Public Class CLS_ProductoSatelliteInfo

    ''' <summary>
    ''' Id defaults to 0 and, unlike the string members, is always written.
    ''' </summary>
    Private m_Id As Integer
    Private m_Name As String
    ''' <summary>
    ''' Version is a string, so an ordinal comparison puts "10.0" before "9.0".
    ''' </summary>
    Private m_Version As String
    Private m_Description As String
    ''' <summary>
    ''' URL, ExeFile and Icon are plain strings. Nothing here checks that they form a valid address
    ''' or path.
    ''' </summary>
    Private m_URL As String
    Private m_ExeFile As String
    Private m_Icon As String
    ''' <summary>
    ''' Both dates are value types and always written. When unset they travel as DateTime.MinValue,
    ''' which a reader cannot tell from a real minimum date.
    ''' </summary>
    Private m_ExpirationDate As DateTime
    ''' <summary>
    ''' A string, not a CLS_LicenseInfo. Nothing here links the two.
    ''' </summary>
    Private m_License As String
    Private m_InstallationDate As DateTime

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property
    ''' <summary>
    ''' Name is not required. A Nothing value leaves the element out, while empty text round-trips
    ''' as an empty string.
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return m_Version
        End Get
        Set(ByVal Value As String)
            m_Version = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal Value As String)
            m_URL = Value
        End Set
    End Property
    Public Property ExeFile() As String
        Get
            Return m_ExeFile
        End Get
        Set(ByVal Value As String)
            m_ExeFile = Value
        End Set
    End Property
    Public Property Icon() As String
        Get
            Return m_Icon
        End Get
        Set(ByVal Value As String)
            m_Icon = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing compares ExpirationDate with InstallationDate, so an expiry earlier than the
    ''' installation is kept.
    ''' </summary>
    Public Property ExpirationDate() As DateTime
        Get
            Return m_ExpirationDate
        End Get
        Set(ByVal Value As DateTime)
            m_ExpirationDate = Value
        End Set
    End Property
    Public Property License() As String
        Get
            Return m_License
        End Get
        Set(ByVal Value As String)
            m_License = Value
        End Set
    End Property
    Public Property InstallationDate() As DateTime
        Get
            Return m_InstallationDate
        End Get
        Set(ByVal Value As DateTime)
            m_InstallationDate = Value
        End Set
    End Property

End Class
End Namespace
