Namespace DbMinetraWS
''' <summary>
''' Has the same ID, Clave and Descripcion members on the same base as CLS_GROUP, so in XML the two
''' differ only by type name. The XmlInclude entry lets CLS_PuestoInfo appear where CLS_PUESTO is
''' declared.
''' </summary>
<Serializable(), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_PuestoInfo))> _
Public Class CLS_PUESTO
    Inherits CLS_ELEMENTO_BASE

    Private m_Id As Integer
    Private m_Clave As String
    Private m_Descripcion As String

    ''' <summary>
    ''' ID defaults to 0, and 0 is written like any other ID, so a received 0 may be an unset value.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property
    Public Property Clave() As String
        Get
            Return m_Clave
        End Get
        Set(ByVal value As String)
            m_Clave = value
        End Set
    End Property
    Public Property Descripcion() As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal value As String)
            m_Descripcion = value
        End Set
    End Property
End Class
End Namespace
