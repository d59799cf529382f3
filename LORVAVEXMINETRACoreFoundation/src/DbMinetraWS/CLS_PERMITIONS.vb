Namespace DbMinetraWS
''' <summary>
''' Wraps one Sistema string for the Permisos member of CLS_ELEMENTO_BASE. A Nothing Sistema is
''' omitted from the XML.
''' </summary>
<Serializable(), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
Public Class CLS_PERMITIONS

    Private m_sistema As String

    Public Property Sistema() As String
        Get
            Return m_sistema
        End Get
        Set(ByVal Value As String)
            m_sistema = Value
        End Set
    End Property

End Class
End Namespace
