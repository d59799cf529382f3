' Holds copies of a set of settings, such as server, user, password, database, table, key columns,
' file, worksheet, protocol, port and service name, taken from a CLS_Conf_TransfVirtual object.
' Either constructor first obtains that object, a fresh one or one looked up by book id, and then
' calls load_from_dl to copy every value into private fields. After that the public properties
' read and write only those fields. The data-layer object is never consulted again, so later
' changes on either side do not reach the other.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace eBook.BusinessLayer
Public Class CLS_CONF_TRANSFVIRTUAL_LOGIC
    ''' <summary>
    ''' The data-layer source of every field value; it is only read, and only by load_from_dl during
    ''' construction.
    ''' </summary>
    Private _ConfTransfVirtual As CLS_Conf_TransfVirtual
    ''' <summary>
    ''' Both hold 0 until load_from_dl overwrites them, which both constructors do.
    ''' </summary>
    Dim _UId, _UCve_bloq As Integer
    Dim _UServidor As String = String.Empty
    Dim _UUsuario As String = String.Empty
    Dim _UPassword As String = String.Empty
    Dim _UDatabase As String = String.Empty
    Dim _UTableSchema As String = String.Empty
    Dim _UTable As String = String.Empty
    Dim _UKeyCol As String = String.Empty
    Dim _UTabEquiv As String = String.Empty
    Dim _UStoredProcedure As String = String.Empty
    Dim _UAvanceAct As Integer
    Dim _UseFile As Integer
    ''' <summary>
    ''' These fields have no initializer and hold Nothing only until load_from_dl runs, which
    ''' happens in every constructor.
    ''' </summary>
    Dim _FileName As String
    Dim _WorkSheet As String
    Dim _KeyColNames() As String
    Dim _protocol As String
    Dim _puerto As Integer
    Dim _servicename As String
    Dim _ProveedorBD As Integer
    ''' <summary>
    ''' Builds a new CLS_Conf_TransfVirtual, so the fields take whatever values that object starts
    ''' with.
    ''' </summary>
    Public Sub New()
        _ConfTransfVirtual = New CLS_Conf_TransfVirtual
        ' Must follow the assignment of _ConfTransfVirtual, because load_from_dl reads every value
        ' from it.
        load_from_dl()
    End Sub
    ''' <summary>
    ''' Loads settings for a given book id through getObjectFromBookId.
    ''' </summary>
    Public Sub New(ByVal bookId As Integer)
        ' The result is not checked for Nothing before load_from_dl reads its members.
        _ConfTransfVirtual = CLS_Conf_TransfVirtual.getObjectFromBookId(bookId)
        load_from_dl()
    End Sub

    ''' <summary>
    ''' Copies every value from _ConfTransfVirtual into the local fields, replacing the String.Empty initializers
    ''' above, so a string field holds whatever _ConfTransfVirtual holds. Each assignment is independent, so order
    ''' does not matter. A new setting needs a field, a line here and a property.
    ''' </summary>
    Private Sub load_from_dl()
        _UId = _ConfTransfVirtual.UId
        _FileName = _ConfTransfVirtual.FileName
        _UAvanceAct = _ConfTransfVirtual.UAvanceAct
        _UCve_bloq = _ConfTransfVirtual.UCve_bloq
        _UDatabase = _ConfTransfVirtual.UDatabase
        _UKeyCol = _ConfTransfVirtual.UKeyCol
        _UPassword = _ConfTransfVirtual.UPassword
        _UseFile = _ConfTransfVirtual.UseFile
        _UServidor = _ConfTransfVirtual.UServidor
        _UStoredProcedure = _ConfTransfVirtual.UStoredProcedure
        _UTabEquiv = _ConfTransfVirtual.UTabEquiv
        _UTable = _ConfTransfVirtual.UTable
        _UTableSchema = _ConfTransfVirtual.UTableSchema
        _UUsuario = _ConfTransfVirtual.UUsuario
        _WorkSheet = _ConfTransfVirtual.WorkSheet
        _KeyColNames = _ConfTransfVirtual.KeyColNames
        _protocol = _ConfTransfVirtual.Protocolo
        _puerto = _ConfTransfVirtual.Puerto
        _servicename = _ConfTransfVirtual.Service_Name
        _ProveedorBD = _ConfTransfVirtual.ProveedorBD
    End Sub

    ''' <summary>
    ''' The setters below change only these local fields; nothing in this class writes them back to
    ''' _ConfTransfVirtual.
    ''' </summary>
    Public Property UId() As Integer
        Get
            Return _UId
        End Get
        Set(ByVal value As Integer)
            _UId = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Integer with no range check here; any value set is stored as given.
    ''' </summary>
    Public Property UseFile() As Integer
        Get
            Return _UseFile
        End Get
        Set(ByVal value As Integer)
            _UseFile = value
        End Set
    End Property
    Public Property UCve_bloq() As Integer
        Get
            Return _UCve_bloq
        End Get
        Set(ByVal value As Integer)
            _UCve_bloq = value
        End Set
    End Property
    Public Property UServidor() As String
        Get
            Return _UServidor
        End Get
        Set(ByVal value As String)
            _UServidor = value
        End Set
    End Property
    Public Property UUsuario() As String
        Get
            Return _UUsuario
        End Get
        Set(ByVal value As String)
            _UUsuario = value
        End Set
    End Property
    Public Property UPassword() As String
        Get
            Return _UPassword
        End Get
        Set(ByVal value As String)
            _UPassword = value
        End Set
    End Property
    Public Property UDatabase() As String
        Get
            Return _UDatabase
        End Get
        Set(ByVal value As String)
            _UDatabase = value
        End Set
    End Property
    Public Property UTableSchema() As String
        Get
            Return _UTableSchema
        End Get
        Set(ByVal value As String)
            _UTableSchema = value
        End Set
    End Property
    Public Property UTable() As String
        Get
            Return _UTable
        End Get
        Set(ByVal value As String)
            _UTable = value
        End Set
    End Property
    Public Property UKeyCol() As String
        Get
            Return _UKeyCol
        End Get
        Set(ByVal value As String)
            _UKeyCol = value
        End Set
    End Property
    Public Property UTabEquiv() As String
        Get
            Return _UTabEquiv
        End Get
        Set(ByVal value As String)
            _UTabEquiv = value
        End Set
    End Property
    Public Property UStoredProcedure() As String
        Get
            Return _UStoredProcedure
        End Get
        Set(ByVal value As String)
            _UStoredProcedure = value
        End Set
    End Property
    Public Property UAvanceAct() As Integer
        Get
            Return _UAvanceAct
        End Get
        Set(ByVal value As Integer)
            _UAvanceAct = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property
    Public Property WorkSheet() As String
        Get
            Return _WorkSheet
        End Get
        Set(ByVal value As String)
            _WorkSheet = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the stored array itself, so a caller that changes its elements changes
    ''' this instance's state without calling the setter.
    ''' </summary>
    Public Property KeyColNames() As String()
        Get
            Return _KeyColNames
        End Get
        Set(ByVal value As String())
            _KeyColNames = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _protocol, which load_from_dl fills from the data-layer Protocolo value; the same
    ''' pattern holds for Puerto, Service_Name and ProveedorBD.
    ''' </summary>
    Public Property Protocolo As String
        Get
            Return _protocol
        End Get
        Set(ByVal value As String)
            _protocol = value
        End Set
    End Property

    Public Property Puerto As Integer
        Get
            Return _puerto
        End Get
        Set(ByVal value As Integer)
            _puerto = value
        End Set
    End Property

    Public Property Service_Name As String
        Get
            Return _servicename
        End Get
        Set(ByVal value As String)
            _servicename = value
        End Set
    End Property

    Public Property ProveedorBD As Integer
        Get
            Return _ProveedorBD
        End Get
        Set(ByVal value As Integer)
            _ProveedorBD = value
        End Set
    End Property

End Class
End Namespace
