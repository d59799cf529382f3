Imports System
Imports LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS

Namespace DbMinetraWS

''' <summary>
''' Holds the scheduling, contact and permission values that its subclasses CLS_GROUP and CLS_PUESTO
''' inherit. The XmlInclude list names six types, so XmlSerializer can write and read any of them
''' where this base type is declared, and it marks each such element with xsi:type. Every public
''' read-write property becomes an XML element named after it, with base members written before
''' derived ones, so renaming a property changes what the other side must read. Serializable means
''' binary serialization works on the private fields, so their names matter as well. No constructor
''' is declared, so the implicit parameterless one that XmlSerializer needs is used. Setters store
''' values unchecked, and the debugger steps over these accessors rather than into them.
''' </summary>
<Serializable(), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_PuestoInfo)), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_UsuarioInfo)), _
 System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.7.3062.0"), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_GroupInfo)), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_GROUP)), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_PUESTO)), _
 System.Xml.Serialization.XmlInclude(GetType(CLS_USUARIO)), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> _
Public Class CLS_ELEMENTO_BASE

    ''' <summary>
    ''' Integer here but Boolean as CLS_SuperUserInfo.UseMail. The XML text of a Boolean, "true",
    ''' does not parse as an Integer.
    ''' </summary>
    Private m_UseEmail As Integer
    ''' <summary>
    ''' Correo is Nothing on a new instance, and a Nothing string is left out of the XML. The setter
    ''' does not check the address format.
    ''' </summary>
    Private m_Correo As String
    ''' <summary>
    ''' Nivel keeps any Integer. It defaults to 0, and 0 is written like a real value, so a reader
    ''' cannot tell an unset level from level 0.
    ''' </summary>
    Private m_Nivel As Integer
    ''' <summary>
    ''' DiaInicio and DiaFin are not compared with each other or with the day flags, so a start of 5
    ''' with an end of 2 is kept as given.
    ''' </summary>
    Private m_DiaInicio As Integer
    Private m_DiaFin As Integer
    ''' <summary>
    ''' Times are split into hour and minute integers with no range checks. 8:30 travels as
    ''' HoraInicial 8 and MinutoInicial 30, and values such as 25 or -1 pass through unchanged.
    ''' </summary>
    Private m_HoraInicial As Integer
    Private m_MinutoInicial As Integer
    ''' <summary>
    ''' Nothing compares the end time with the start time. A span from 22:00 to 6:00 is kept as
    ''' HoraInicial 22, HoraFinal 6 and both minutes 0.
    ''' </summary>
    Private m_HoraFinal As Integer
    Private m_MinutoFinal As Integer
    ''' <summary>
    ''' Dias and the seven day flags are separate members. This class does not keep them in step,
    ''' and both are serialized.
    ''' </summary>
    Private m_Dias As String
    ''' <summary>
    ''' Each day flag defaults to False, so a new instance has no day selected until a setter is
    ''' called.
    ''' </summary>
    Private m_Lunes As Boolean
    Private m_Martes As Boolean
    Private m_Miercoles As Boolean
    Private m_Jueves As Boolean
    Private m_Viernes As Boolean
    Private m_Sabado As Boolean
    Private m_Domingo As Boolean
    ''' <summary>
    ''' This flag is exposed as Existe. The class never sets it itself, so it stays False until a
    ''' caller or the deserializer assigns it.
    ''' </summary>
    Private m_existe As Boolean
    ''' <summary>
    ''' When this is Nothing the element is left out of the XML, and deserializing XML without it
    ''' leaves Nothing.
    ''' </summary>
    Private m_Permisos As CLS_PERMITIONS

    ''' <summary>
    ''' A value type, so it is always written. An unset date travels as DateTime.MinValue.
    ''' </summary>
    Private m_CreateDate As Date

    ''' <summary>
    ''' UseEmail stores any Integer, and this class gives no meaning to particular values.
    ''' </summary>
    Public Property UseEmail() As Integer
        Get
            Return m_UseEmail
        End Get
        Set(ByVal value As Integer)
            m_UseEmail = value
        End Set
    End Property
    Public Property Correo() As String
        Get
            Return m_Correo
        End Get
        Set(ByVal value As String)
            m_Correo = value
        End Set
    End Property
    Public Property Nivel() As Integer
        Get
            Return m_Nivel
        End Get
        Set(ByVal value As Integer)
            m_Nivel = value
        End Set
    End Property
    Public Property DiaInicio() As Integer
        Get
            Return m_DiaInicio
        End Get
        Set(ByVal value As Integer)
            m_DiaInicio = value
        End Set
    End Property
    Public Property DiaFin() As Integer
        Get
            Return m_DiaFin
        End Get
        Set(ByVal value As Integer)
            m_DiaFin = value
        End Set
    End Property
    Public Property HoraInicial() As Integer
        Get
            Return m_HoraInicial
        End Get
        Set(ByVal value As Integer)
            m_HoraInicial = value
        End Set
    End Property
    Public Property MinutoInicial() As Integer
        Get
            Return m_MinutoInicial
        End Get
        Set(ByVal value As Integer)
            m_MinutoInicial = value
        End Set
    End Property
    Public Property HoraFinal() As Integer
        Get
            Return m_HoraFinal
        End Get
        Set(ByVal value As Integer)
            m_HoraFinal = value
        End Set
    End Property
    Public Property MinutoFinal() As Integer
        Get
            Return m_MinutoFinal
        End Get
        Set(ByVal value As Integer)
            m_MinutoFinal = value
        End Set
    End Property
    Public Property Dias() As String
        Get
            Return m_Dias
        End Get
        Set(ByVal value As String)
            m_Dias = value
        End Set
    End Property
    Public Property Lunes() As Boolean
        Get
            Return m_Lunes
        End Get
        Set(ByVal value As Boolean)
            m_Lunes = value
        End Set
    End Property
    Public Property Martes() As Boolean
        Get
            Return m_Martes
        End Get
        Set(ByVal value As Boolean)
            m_Martes = value
        End Set
    End Property
    Public Property Miercoles() As Boolean
        Get
            Return m_Miercoles
        End Get
        Set(ByVal value As Boolean)
            m_Miercoles = value
        End Set
    End Property
    Public Property Jueves() As Boolean
        Get
            Return m_Jueves
        End Get
        Set(ByVal value As Boolean)
            m_Jueves = value
        End Set
    End Property
    Public Property Viernes() As Boolean
        Get
            Return m_Viernes
        End Get
        Set(ByVal value As Boolean)
            m_Viernes = value
        End Set
    End Property
    Public Property Sabado() As Boolean
        Get
            Return m_Sabado
        End Get
        Set(ByVal value As Boolean)
            m_Sabado = value
        End Set
    End Property
    Public Property Domingo() As Boolean
        Get
            Return m_Domingo
        End Get
        Set(ByVal value As Boolean)
            m_Domingo = value
        End Set
    End Property
    Public Property Existe() As Boolean
        Get
            Return m_existe
        End Get
        Set(ByVal value As Boolean)
            m_existe = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored object itself, so changing Sistema through it also changes
    ''' this element.
    ''' </summary>
    Public Property Permisos() As CLS_PERMITIONS
        Get
            Return m_Permisos
        End Get
        Set(ByVal value As CLS_PERMITIONS)
            m_Permisos = value
        End Set
    End Property
    ''' <summary>
    ''' Date is the Visual Basic keyword for DateTime, so this holds the same type as the DateTime
    ''' dates in the other classes.
    ''' </summary>
    Public Property CreateDate() As Date
        Get
            Return m_CreateDate
        End Get
        Set(ByVal value As Date)
            m_CreateDate = value
        End Set
    End Property

End Class

End Namespace
