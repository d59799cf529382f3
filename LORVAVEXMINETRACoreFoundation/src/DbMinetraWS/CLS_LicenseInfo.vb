' Holds one record as a plain serializable data carrier with no behaviour: each private field
' backs exactly one public read/write property that stores and returns the value unchanged, with
' no validation or derived values. XmlSerializer reads and writes the public properties, so each
' property name becomes an XML element name in the namespace set by the XmlType attribute. The
' Serializable attribute lets field-based serializers copy the private fields instead.
Imports System.Web.Services

Imports LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS

Namespace DbMinetraWS
''' <summary>
''' No constructor is declared, so the implicit public parameterless one is what XmlSerializer uses
''' to build instances. Adding a constructor with parameters without also keeping a parameterless
''' one would break deserialization. DebuggerStepThrough makes the debugger step over these
''' accessors.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0")> _
Public Class CLS_LicenseInfo

    ''' <summary>
    ''' Until set, fields hold their type defaults: 0 for Integer, Nothing for String, False for
    ''' Boolean, DateTime.MinValue for Date and the zero value for the two enum fields.
    ''' </summary>
    Private m_Id As Integer
    Private m_SerialKey As String
    Private m_ClientId As Integer
    ''' <summary>
    ''' Date is the VB alias of System.DateTime, so these Date fields and the DateTime properties
    ''' share one type and no conversion happens.
    ''' </summary>
    Private m_CreationDate As Date
    Private m_ExpirationDate As Date
    Private m_MaximumProjects As Integer
    Private m_MaximumUsers As Integer
    Private m_Status As eStatus
    Private m_VerificationDate As Date
    Private m_LicenseType As eType
    Private m_LicenseKey As String
    Private m_Initial As Boolean
    Private m_SecurityCode As String
    Private m_Email As String
    Private m_SecretQuestion As String
    Private m_SecretAnswer As String
    Private m_IsLibrary As Boolean
    Private m_LibraryName As String
    Private m_Comment As String
    Private m_IsMaster As Boolean
    Private m_Consecutivo As Integer

    ''' <summary>
    ''' Renaming any property changes its XML element name, so data written under the old name would
    ''' no longer be read back into that property.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property
    ''' <summary>
    ''' A String property left as Nothing is omitted from the XML that XmlSerializer writes, and it
    ''' comes back as Nothing after a round trip.
    ''' </summary>
    Public Property SerialKey() As String
        Get
            Return m_SerialKey
        End Get
        Set(ByVal Value As String)
            m_SerialKey = Value
        End Set
    End Property
    Public Property ClientId() As Integer
        Get
            Return m_ClientId
        End Get
        Set(ByVal Value As Integer)
            m_ClientId = Value
        End Set
    End Property
    ''' <summary>
    ''' A DateTime that was never set is written as the minimum date rather than omitted, so readers
    ''' of the XML cannot tell an unset date from a deliberately minimal one.
    ''' </summary>
    Public Property CreationDate() As DateTime
        Get
            Return m_CreationDate
        End Get
        Set(ByVal Value As DateTime)
            m_CreationDate = Value
        End Set
    End Property
    Public Property ExpirationDate() As DateTime
        Get
            Return m_ExpirationDate
        End Get
        Set(ByVal Value As DateTime)
            m_ExpirationDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Setters accept any value, including zero and negatives, so any limits on these counts are
    ''' not enforced here.
    ''' </summary>
    Public Property MaximumProjects() As Integer
        Get
            Return m_MaximumProjects
        End Get
        Set(ByVal Value As Integer)
            m_MaximumProjects = Value
        End Set
    End Property
    Public Property MaximumUsers() As Integer
        Get
            Return m_MaximumUsers
        End Get
        Set(ByVal Value As Integer)
            m_MaximumUsers = Value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer writes enum properties by member name rather than by number, so renaming a
    ''' member of eStatus or eType changes the XML.
    ''' </summary>
    Public Property Status() As eStatus
        Get
            Return m_Status
        End Get
        Set(ByVal Value As eStatus)
            m_Status = Value
        End Set
    End Property
    Public Property VerificationDate() As DateTime
        Get
            Return m_VerificationDate
        End Get
        Set(ByVal Value As DateTime)
            m_VerificationDate = Value
        End Set
    End Property
    Public Property LicenseType() As eType
        Get
            Return m_LicenseType
        End Get
        Set(ByVal Value As eType)
            m_LicenseType = Value
        End Set
    End Property
    Public Property LicenseKey() As String
        Get
            Return m_LicenseKey
        End Get
        Set(ByVal Value As String)
            m_LicenseKey = Value
        End Set
    End Property
    Public Property Initial() As Boolean
        Get
            Return m_Initial
        End Get
        Set(ByVal Value As Boolean)
            m_Initial = Value
        End Set
    End Property
    Public Property SecurityCode() As String
        Get
            Return m_SecurityCode
        End Get
        Set(ByVal Value As String)
            m_SecurityCode = Value
        End Set
    End Property
    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal Value As String)
            m_Email = Value
        End Set
    End Property
    Public Property SecretQuestion() As String
        Get
            Return m_SecretQuestion
        End Get
        Set(ByVal Value As String)
            m_SecretQuestion = Value
        End Set
    End Property
    Public Property SecretAnswer() As String
        Get
            Return m_SecretAnswer
        End Get
        Set(ByVal Value As String)
            m_SecretAnswer = Value
        End Set
    End Property
    ''' <summary>
    ''' IsLibrary and LibraryName are independent: setting one neither changes nor checks the other.
    ''' </summary>
    Public Property IsLibrary() As Boolean
        Get
            Return m_IsLibrary
        End Get
        Set(ByVal Value As Boolean)
            m_IsLibrary = Value
        End Set
    End Property
    Public Property LibraryName() As String
        Get
            Return m_LibraryName
        End Get
        Set(ByVal Value As String)
            m_LibraryName = Value
        End Set
    End Property
    Public Property Comment() As String
        Get
            Return m_Comment
        End Get
        Set(ByVal Value As String)
            m_Comment = Value
        End Set
    End Property
    ''' <summary>
    ''' IsMaster and Initial default to False, and False is still written to the XML rather than
    ''' omitted.
    ''' </summary>
    Public Property IsMaster() As Boolean
        Get
            Return m_IsMaster
        End Get
        Set(ByVal Value As Boolean)
            m_IsMaster = Value
        End Set
    End Property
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
