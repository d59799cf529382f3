' Describes one special event attached to a book and view: its event type, a delegate name, and
' free-form input and output parameter strings. These are held in protected fields or
' auto-properties with no validation. FieldName gives a string key for the stored properties. The
' shared GetAvailableEventTypesTable turns the eEventType enum into a two-column DataTable with
' one row per member.
Imports LORVAVEX.EVRERA

Namespace eBook.EntityObjects.InternalBooks
Public Class BookSpecialEventInfo

#Region " Properties - Fields  "
    ''' <summary>
    ''' The parameter strings start as String.Empty, while xBookDelegateName starts as Nothing
    ''' because its backing field has no initializer.
    ''' </summary>
    Public Property OutParameters As String = String.Empty
    Public Property InParameters As String = String.Empty
#End Region

#Region " Fields  "
    ''' <summary>
    ''' The backing fields are protected, so derived classes can set values without going through
    ''' the properties; m_EventTypeId starts at Ninguno (0).
    ''' </summary>
    Protected m_Id As Int64
    Protected m_BookId As Int32
    Protected m_ViewId As Int32
    Protected m_EventTypeId As eEventType
    Protected m_xBookDelegateName As String

#End Region

#Region " Properties "
    Public Property Id() As Int64
        Get
            Return Me.m_Id
        End Get
        Set(ByVal Value As Int64)
            Me.m_Id = Value
        End Set
    End Property

    Public Property BookId() As Int32
        Get
            Return Me.m_BookId
        End Get
        Set(ByVal Value As Int32)
            Me.m_BookId = Value
        End Set
    End Property

    Public Property ViewId() As Int32
        Get
            Return Me.m_ViewId
        End Get
        Set(ByVal Value As Int32)
            Me.m_ViewId = Value
        End Set
    End Property

    Public Property EventTypeId() As eEventType
        Get
            Return Me.m_EventTypeId
        End Get
        Set(ByVal Value As eEventType)
            Me.m_EventTypeId = Value
        End Set
    End Property

    Public Property xBookDelegateName() As String
        Get
            Return Me.m_xBookDelegateName
        End Get
        Set(ByVal Value As String)
            Me.m_xBookDelegateName = Value
        End Set
    End Property


#End Region

#Region " Métodos compartidos de utilería "

    ''' <summary>
    ''' Builds a new table on every call. Enum.GetValues returns members in ascending value order,
    ''' and the Id column counts from the default seed 0 in steps of 1. Rows therefore come out as
    ''' Ninguno 0, AlCrearDocumentoNuevo 1, up to DespuesDeGuardarDocumento 4. Id equals the enum
    ''' value only while the members stay contiguous from 0.
    ''' </summary>
    Public Shared Function GetAvailableEventTypesTable() As DataTable
        Try
            Dim dtReturned As New DataTable("BookSpecialEvents")
            With dtReturned
                .Columns.Add("Id", GetType(Int64))
                ' Columns(0) is Id only because it was added first; adding a column before it
                ' would make this line mark the wrong one.
                .Columns(0).AutoIncrement = True
                .Columns.Add("strEventType", GetType(String))
                For Each EventTypeId As eEventType In [Enum].GetValues(GetType(eEventType))
                    Dim dr As DataRow = .NewRow()
                    ' Only the name is set here, because NewRow already assigned the
                    ' auto-increment Id.
                    dr("strEventType") = EventTypeId.ToString()
                    .Rows.Add(dr)
                Next
            End With
            Return dtReturned
        Catch ex As Exception
            ' Any failure is written to the console and rethrown as a plain Exception that carries
            ' only this composed message text.
            Dim err As String = String.Format("Error en el método GetAvailableEventTypesTable, no se pudieron obtener los tipos de Eventos Especiales disponibles, causa: {0}", ex.Message)
            Console.WriteLine(err)
            Throw New System.Exception(err)
        End Try
    End Function
#End Region

#Region " Clases públicas de utilería (FieldNames, etc)  "

    '/// <summary>
    '/// Esta clase (o Enum) (NOTA: Agregar sólo descripción ) define los posibles valores para el ID de los campos 
    '/// que usa el catálogo. Es un enumerativo usado primariamente por los objetos [Tu_Objeto]Schema que presentan una    
    '/// abstracción con nombre del arreglo de campos que está definido arriba, ya que los campos son representados en
    '/// la UI y programación usando un consecutivo.
    '/// </summary>
    Public Class FieldName
        Public Const BookId As String = "BookId"
        Public Const ViewId As String = "ViewId"
        Public Const EventTypeId As String = "EventTypeId"
        Public Const xBookDelegateName As String = "xBookDelegateName"
        Public Const InParameters As String = "InParameters"
        Public Const OutParameters As String = "OutParameters"
    End Class

#End Region

#Region " Enumerativo de tipos de Eventos válidos "
    ''' <summary>
    ''' The explicit values 0 to 4 keep the Id column built by GetAvailableEventTypesTable aligned
    ''' with these members.
    ''' </summary>
    Public Enum eEventType
        Ninguno = 0
        AlCrearDocumentoNuevo = 1
        AlSeleccionarDocumentoExistente = 2
        AlIntentarGuardarDocumento = 3
        DespuesDeGuardarDocumento = 4
    End Enum
#End Region

End Class

End Namespace
