' Defines a serializable record that extends CLS_ELEMENTO_BASE with its own fields, each private
' field backing one public read/write property that stores and returns the value unchanged. The
' XmlInclude attribute registers CLS_UsuarioInfo with XmlSerializer. An instance of that type can
' therefore be written where a CLS_USUARIO is expected, carrying an xsi:type marker so it is read
' back as that type.
Namespace DbMinetraWS
''' <summary>
''' Without the XmlInclude, XmlSerializer would reject a CLS_UsuarioInfo instance passed through a
''' CLS_USUARIO member as an unexpected type.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0"), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_UsuarioInfo))> _
Public Class CLS_USUARIO
    Inherits CLS_ELEMENTO_BASE

    Private m_Id As Integer
    Private m_Iniciales As String
    Private m_Nombre As String
    Private m_Login As String
    Private m_Password As String
    Private m_Puesto As Integer
    Private m_Codigo As String
    Private m_IniSesion As String
    Private m_IdJefe As Integer
    Private m_GroupId As Integer
    Private m_PositionCode As String
    Private m_GroupCode As String

    ''' <summary>
    ''' The element name follows the property name ID, not the field name m_Id.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property
    Public Property Iniciales() As String
        Get
            Return m_Iniciales
        End Get
        Set(ByVal value As String)
            m_Iniciales = value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return m_Nombre
        End Get
        Set(ByVal value As String)
            m_Nombre = value
        End Set
    End Property
    Public Property Login() As String
        Get
            Return m_Login
        End Get
        Set(ByVal value As String)
            m_Login = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property
    ''' <summary>
    ''' Puesto is an Integer kept separately from the String PositionCode; setting one does not
    ''' update the other, and the same holds for GroupId and GroupCode.
    ''' </summary>
    Public Property Puesto() As Integer
        Get
            Return m_Puesto
        End Get
        Set(ByVal value As Integer)
            m_Puesto = value
        End Set
    End Property
    Public Property Codigo() As String
        Get
            Return m_Codigo
        End Get
        Set(ByVal value As String)
            m_Codigo = value
        End Set
    End Property
    Public Property IniSesion() As String
        Get
            Return m_IniSesion
        End Get
        Set(ByVal value As String)
            m_IniSesion = value
        End Set
    End Property
    ''' <summary>
    ''' Integer ids such as IdJefe default to 0 when not set, and XmlSerializer writes that 0 rather
    ''' than omitting the element.
    ''' </summary>
    Public Property IdJefe() As Integer
        Get
            Return m_IdJefe
        End Get
        Set(ByVal value As Integer)
            m_IdJefe = value
        End Set
    End Property
    Public Property GroupId() As Integer
        Get
            Return m_GroupId
        End Get
        Set(ByVal value As Integer)
            m_GroupId = value
        End Set
    End Property
    Public Property PositionCode() As String
        Get
            Return m_PositionCode
        End Get
        Set(ByVal value As String)
            m_PositionCode = value
        End Set
    End Property
    Public Property GroupCode() As String
        Get
            Return m_GroupCode
        End Get
        Set(ByVal value As String)
            m_GroupCode = value
        End Set
    End Property
End Class
End Namespace
