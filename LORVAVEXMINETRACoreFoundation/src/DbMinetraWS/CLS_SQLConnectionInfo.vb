Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SqlClient

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Windows.Forms

Namespace DbMinetraWS

''' <summary>
''' Groups the four strings of one database login: server, user name, password and database. Nothing
''' here builds a connection string or opens a connection; callers read the values and do that
''' themselves. Each value is Nothing until set and is left out of the XML while it is Nothing.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0")> _
Public Class CLS_SQLConnectionInfo

    Private m_Server As String
    Private m_UserName As String
    Private m_Password As String
    Private m_Database As String

    ''' <summary>
    ''' Server holds whatever text is set, with no parsing of a port or instance.
    ''' </summary>
    Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
        End Set
    End Property

    ''' <summary>
    ''' The element name is UserName. CLS_ProjectInfo spells it Username, and XML names are
    ''' case-sensitive.
    ''' </summary>
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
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

    ''' <summary>
    ''' Database returns the stored name unchanged, and an empty or Nothing value is passed on to
    ''' callers as it is.
    ''' </summary>
    Public Property Database() As String
        Get
            Return m_Database
        End Get
        Set(ByVal Value As String)
            m_Database = Value
        End Set
    End Property

End Class
End Namespace
