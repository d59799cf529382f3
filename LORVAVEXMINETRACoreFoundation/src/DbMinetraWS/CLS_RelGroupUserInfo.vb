Namespace DbMinetraWS
''' <summary>
''' Records one link between a group and a user by their ids, together with a state, a creation date
''' and the id of the user who created it. It holds only Integer keys and no group or user objects,
''' so looking those up is left to callers. Each setter stores its value unchecked.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0"), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class CLS_RelGroupUserInfo

#Region "Variables Locales"

    Private m_Id As Long
    ''' <summary>
    ''' GroupId and UserId default to 0. Nothing here checks that either id exists or stops the same
    ''' pair from being stored in two records.
    ''' </summary>
    Private m_GroupId As Integer
    Private m_UserId As Integer
    Private m_Estado As Estados
    ''' <summary>
    ''' CreateDate defaults to DateTime.MinValue and is always written.
    ''' </summary>
    Private m_CreateDate As DateTime
    ''' <summary>
    ''' CreateUser is an Integer id like UserId, not a user object.
    ''' </summary>
    Private m_CreateUser As Integer

#End Region

#Region "Funciones y Procedimientos Publicos"

#Region "Propiedades"

    ''' <summary>
    ''' This is a Long, unlike the Integer ids below. Values past 2,147,483,647 overflow if copied
    ''' into an Integer.
    ''' </summary>
    Public Property Id() As Long
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Long)
            m_Id = Value
        End Set
    End Property

    Public Property GroupId() As Integer
        Get
            Return m_GroupId
        End Get
        Set(ByVal Value As Integer)
            m_GroupId = Value
        End Set
    End Property

    Public Property UserId() As Integer
        Get
            Return m_UserId
        End Get
        Set(ByVal Value As Integer)
            m_UserId = Value
        End Set
    End Property

    Public Property Estado() As Estados
        Get
            Return m_Estado
        End Get
        Set(ByVal Value As Estados)
            m_Estado = Value
        End Set
    End Property

    Public Property CreateDate() As DateTime
        Get
            Return m_CreateDate
        End Get
        Set(ByVal Value As DateTime)
            m_CreateDate = Value
        End Set
    End Property

    Public Property CreateUser() As Integer
        Get
            Return m_CreateUser
        End Get
        Set(ByVal Value As Integer)
            m_CreateUser = Value
        End Set
    End Property

#End Region

#End Region

End Class
End Namespace
