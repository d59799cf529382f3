' Defines a serializable record type with no behaviour, where each private field backs one public
' read/write property that simply stores and returns the value. XmlSerializer maps the public
' properties to XML elements named after them, in the namespace given by the XmlType attribute.
' The MemberOf array nests a list of CLS_RelGroupUserInfo records inside each instance.
Namespace DbMinetraWS
''' <summary>
''' No constructor is declared, so the implicit parameterless one serves XmlSerializer; keep a
''' parameterless one if other constructors are added.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0")> _
Public Class CLS_SuperUserInfo

    Private m_Id As Integer
    Private m_Initials As String
    Private m_Name As String
    Private m_Login As String
    Private m_Password As String
    Private m_PositionId As Integer
    Private m_Level As Integer
    ''' <summary>
    ''' Days are held as Short and hours as full DateTime values, and nothing checks that an initial
    ''' value comes before its final one.
    ''' </summary>
    Private m_InitialDay As Short
    Private m_FinalDay As Short
    Private m_InitialHour As DateTime
    Private m_FinalHour As DateTime
    Private m_Days As String
    Private m_Email As String
    Private m_Code As String
    Private m_ChiefId As Integer
    Private m_UseMail As Boolean
    ''' <summary>
    ''' MemberOf starts as Nothing, not as an empty array, so callers must check for Nothing before
    ''' iterating.
    ''' </summary>
    Private m_MemberOf As CLS_RelGroupUserInfo()
    Private m_telefono As String

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property
    Public Property Initials() As String
        Get
            Return m_Initials
        End Get
        Set(ByVal Value As String)
            m_Initials = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    Public Property Login() As String
        Get
            Return m_Login
        End Get
        Set(ByVal Value As String)
            m_Login = Value
        End Set
    End Property
    ''' <summary>
    ''' Password is stored and returned exactly as given and, being a public property, is included
    ''' in the XML that XmlSerializer writes.
    ''' </summary>
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
        End Set
    End Property
    Public Property PositionId() As Integer
        Get
            Return m_PositionId
        End Get
        Set(ByVal Value As Integer)
            m_PositionId = Value
        End Set
    End Property
    Public Property Level() As Integer
        Get
            Return m_Level
        End Get
        Set(ByVal Value As Integer)
            m_Level = Value
        End Set
    End Property
    Public Property InitialDay() As Short
        Get
            Return m_InitialDay
        End Get
        Set(ByVal Value As Short)
            m_InitialDay = Value
        End Set
    End Property
    Public Property FinalDay() As Short
        Get
            Return m_FinalDay
        End Get
        Set(ByVal Value As Short)
            m_FinalDay = Value
        End Set
    End Property
    Public Property InitialHour() As DateTime
        Get
            Return m_InitialHour
        End Get
        Set(ByVal Value As DateTime)
            m_InitialHour = Value
        End Set
    End Property
    Public Property FinalHour() As DateTime
        Get
            Return m_FinalHour
        End Get
        Set(ByVal Value As DateTime)
            m_FinalHour = Value
        End Set
    End Property
    Public Property Days() As String
        Get
            Return m_Days
        End Get
        Set(ByVal Value As String)
            m_Days = Value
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
    Public Property Code() As String
        Get
            Return m_Code
        End Get
        Set(ByVal Value As String)
            m_Code = Value
        End Set
    End Property
    Public Property ChiefId() As Integer
        Get
            Return m_ChiefId
        End Get
        Set(ByVal Value As Integer)
            m_ChiefId = Value
        End Set
    End Property
    Public Property UseMail() As Boolean
        Get
            Return m_UseMail
        End Get
        Set(ByVal Value As Boolean)
            m_UseMail = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the stored array reference itself, so changing elements through the
    ''' returned array changes this object's data. XmlSerializer writes the array as a wrapper
    ''' element with one child per item and omits it when it is Nothing.
    ''' </summary>
    Public Property MemberOf() As CLS_RelGroupUserInfo()
        Get
            Return m_MemberOf
        End Get
        Set(ByVal Value As CLS_RelGroupUserInfo())
            m_MemberOf = Value
        End Set
    End Property
    ''' <summary>
    ''' The XML element name comes from the property name Telefono, not the lower-case field name.
    ''' </summary>
    Public Property Telefono() As String
        Get
            Return m_telefono
        End Get
        Set(ByVal Value As String)
            m_telefono = Value
        End Set
    End Property

End Class
End Namespace
