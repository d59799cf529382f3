Imports LORVAVEX.MINETRA.CoreFoundation.Configuration

Namespace eBook.EntityObjects.InternalBooks

    ''' <summary>
    ''' Integration settings tied to a book, view and schedule by id. No constructor sets defaults,
    ''' so strings start as Nothing, integers at 0 and flags at False until loaded.
    ''' </summary>
    Public Class CLS_IntegradorConfigInfo

        ''' <summary>
        ''' Column names for each property. The key Id maps to num_doc.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' Apart from this one, each constant's value is the same text as its own name and as
            ''' the matching property's name, so a mapping that builds column names from property
            ''' names needs this single case handled separately.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const Clave As String = "Clave"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const UsarAgenda As String = "UsarAgenda"
            Public Const BookId As String = "BookId"
            Public Const ViewId As String = "ViewId"
            Public Const ScheduleId As String = "ScheduleId"
            Public Const ShowEmailButton As String = "ShowEmailButton"
            Public Const SysAdd As String = "SysAdd"
            Public Const NoAdd As String = "NoAdd"
            Public Const SysEdit As String = "SysEdit"
            Public Const NoEdit As String = "NoEdit"
            Public Const SysDelete As String = "SysDelete"
            Public Const NoDelete As String = "NoDelete"
            Public Const SysTracing As String = "SysTracing"
            Public Const NoTracing As String = "NoTracing"
            Public Const SysTools As String = "SysTools"
            Public Const NoTools As String = "NoTools"
            ''' <summary>
            ''' The list holds one constant for each public property of the outer class, twenty in
            ''' all, so a new property would need its own constant here to keep that pairing.
            ''' </summary>
            Public Const AutoSummaryTypeNum As String = "AutoSummaryTypeNum"
        End Class

        ''' <summary>
        ''' Each property in this class is a plain wrapper over one private field, with no
        ''' validation or change notification, so negative ids or any other value are stored exactly
        ''' as given.
        ''' </summary>
        Private _Id As Integer
        Public Property Id() As Integer
            Get
                ' Assigning to the property name inside Get sets the return value. It neither
                ' recurses nor calls the setter.
                Id = _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        ''' <summary>
        ''' Clave, Nombre and Descripcion hold Nothing until assigned, so code that calls string
        ''' methods on them must check for Nothing first or it will throw.
        ''' </summary>
        Private _Clave As String
        Public Property Clave() As String
            Get
                Clave = _Clave
            End Get
            Set(value As String)
                _Clave = value
            End Set
        End Property

        Private _Nombre As String
        Public Property Nombre() As String
            Get
                Nombre = _Nombre
            End Get
            Set(value As String)
                _Nombre = value
            End Set
        End Property

        Private _Descripcion As String
        Public Property Descripcion() As String
            Get
                Descripcion = _Descripcion
            End Get
            Set(value As String)
                _Descripcion = value
            End Set
        End Property

        ''' <summary>
        ''' UsarAgenda is a true Boolean flag, in contrast to the Sys and No members below, which
        ''' are typed Integer and can hold any whole number.
        ''' </summary>
        Private _UsarAgenda As Boolean
        Public Property UsarAgenda() As Boolean
            Get
                UsarAgenda = _UsarAgenda
            End Get
            Set(value As Boolean)
                _UsarAgenda = value
            End Set
        End Property

        ''' <summary>
        ''' An unset id reads as 0. Nothing here checks that BookId, ViewId or ScheduleId refer to
        ''' an existing record.
        ''' </summary>
        Private _BookId As Integer
        Public Property BookId() As Integer
            Get
                BookId = _BookId
            End Get
            Set(value As Integer)
                _BookId = value
            End Set
        End Property

        ''' <summary>
        ''' ViewId and ScheduleId are set independently of BookId. Setting one never changes the
        ''' others, so a caller can pair ids from unrelated records and nothing here will object.
        ''' </summary>
        Private _ViewId As Integer
        Public Property ViewId() As Integer
            Get
                ViewId = _ViewId
            End Get
            Set(value As Integer)
                _ViewId = value
            End Set
        End Property

        Private _ScheduleId As Integer
        Public Property ScheduleId() As Integer
            Get
                ScheduleId = _ScheduleId
            End Get
            Set(value As Integer)
                _ScheduleId = value
            End Set
        End Property
        Private _ShowEmailButton As Boolean
        ''' <summary>
        ''' This getter uses Return instead of assigning to the property name. Both styles appear in
        ''' this class and give the same result.
        ''' </summary>
        Public Property ShowEmailButton As Boolean
            Get
                Return _ShowEmailButton
            End Get
            Set(value As Boolean)
                _ShowEmailButton = value
            End Set
        End Property


        ''' <summary>
        ''' SysAdd through NoTools come in Sys/No pairs, each typed Integer rather than Boolean.
        ''' Each maps to the column of the same name.
        ''' </summary>
        Private _SysAdd As Integer
        Public Property SysAdd As Integer
            Get
                Return _SysAdd
            End Get
            Set(value As Integer)
                _SysAdd = value
            End Set
        End Property

        ''' <summary>
        ''' Each No member has its own field, independent of its Sys partner. Setting SysAdd to 1
        ''' leaves NoAdd at whatever it held, or 0 if never set, so both can be non-zero at once.
        ''' </summary>
        Private _NoAdd As Integer
        Public Property NoAdd As Integer
            Get
                Return _NoAdd
            End Get
            Set(value As Integer)
                _NoAdd = value
            End Set
        End Property

        Private _SysEdit As Integer
        Public Property SysEdit As Integer
            Get
                Return _SysEdit
            End Get
            Set(value As Integer)
                _SysEdit = value
            End Set
        End Property

        Private _NoEdit As Integer
        Public Property NoEdit As Integer
            Get
                Return _NoEdit
            End Get
            Set(value As Integer)
                _NoEdit = value
            End Set
        End Property


        ''' <summary>
        ''' Because these are Integer, any value round-trips, for example 2 or -1. Nothing here
        ''' limits them to 0 and 1.
        ''' </summary>
        Private _SysDelete As Integer
        Public Property SysDelete As Integer
            Get
                Return _SysDelete
            End Get
            Set(value As Integer)
                _SysDelete = value
            End Set
        End Property

        Private _NoDelete As Integer
        Public Property NoDelete As Integer
            Get
                Return _NoDelete
            End Get
            Set(value As Integer)
                _NoDelete = value
            End Set
        End Property
        Private _SysTracing As Integer
        ''' <summary>
        ''' SysTracing and NoTracing follow the same pattern as the Add, Edit and Delete pairs, with
        ''' separate storage and no cross-check between them.
        ''' </summary>
        Public Property SysTracing As Integer
            Get
                Return _SysTracing
            End Get
            Set(value As Integer)
                _SysTracing = value
            End Set
        End Property

        Private _NoTracing As Integer
        Public Property NoTracing As Integer
            Get
                Return _NoTracing
            End Get
            Set(value As Integer)
                _NoTracing = value
            End Set
        End Property


        Private _SysTools As Integer
        Public Property SysTools As Integer
            Get
                Return _SysTools
            End Get
            Set(value As Integer)
                _SysTools = value
            End Set
        End Property
        Private _NoTools As Integer
        ''' <summary>
        ''' NoTools is the last of the pairs. All paired fields in this class are independent, so
        ''' keeping partners consistent rests with whatever code sets them.
        ''' </summary>
        Public Property NoTools As Integer
            Get
                Return _NoTools
            End Get
            Set(value As Integer)
                _NoTools = value
            End Set
        End Property

        Private _AutoSummaryTypeNum As Boolean
        ''' <summary>
        ''' Typed Boolean, although its column constant is also AutoSummaryTypeNum. Whatever fills
        ''' it from that column has to yield a Boolean.
        ''' </summary>
        Public Property AutoSummaryTypeNum As Boolean
            Get
                Return _AutoSummaryTypeNum
            End Get
            Set(value As Boolean)
                ' If the project compiles with Option Strict Off, an Integer assigned here is
                ' converted implicitly: 0 becomes False and any non-zero value becomes True, so a
                ' value such as 3 reads back as True.
                _AutoSummaryTypeNum = value
            End Set
        End Property
    End Class

End Namespace
