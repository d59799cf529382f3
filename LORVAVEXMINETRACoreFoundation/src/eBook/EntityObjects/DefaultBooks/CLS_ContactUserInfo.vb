' Holds one contact user's data as plain public properties, each backed by a private field and
' passed through with no validation, conversion or side effects. Most string fields start as
' String.Empty, so a fresh instance returns empty text rather than Nothing. The nested FieldName
' class keeps one string constant per property. Every constant's value equals its property name
' except Id.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_ContactUserInfo
    ''' <summary>
    ''' Integer fields (_Id, _ClientId, _Extension, _StateId, _AdminUser) default to 0 until
    ''' assigned.
    ''' </summary>
    Private _Id As Integer
    Private _ClientId As Integer
    'USUARIO ACTIVO
    Private _IsActive As Boolean
    'TOMA DECISIONES
    Private _IsWhoDecides As Boolean
    ''' <summary>
    ''' Initialized to String.Empty, so the getter returns empty text on a new instance. The setter
    ''' stores whatever it is given, so assigning Nothing replaces this default.
    ''' </summary>
    Private _City As String = String.Empty
    Private _District As String = String.Empty
    Private _Email As String = String.Empty
    ''' <summary>
    ''' Integer, while the related _FaxExtension is a String, so the two cannot be copied into each
    ''' other without conversion.
    ''' </summary>
    Private _Extension As Integer
    Private _Fax As String = String.Empty
    Private _FaxExtension As String = String.Empty
    Private _Name As String = String.Empty
    Private _Password As String = String.Empty
    Private _Position As String = String.Empty
    Private _PostCode As String = String.Empty
    Private _StateId As Integer
    Private _Street As String = String.Empty
    Private _Telephone As String = String.Empty
    Private _Telephone2 As String = String.Empty
    Private _UserName As String = String.Empty
    'Codigo para el directorio activo
    Private _DirectoryCode As String
    ''' <summary>
    ''' Like _DirectoryCode above, _Empresa and _Notas have no initializer. Their getters return
    ''' Nothing, not String.Empty, until something is assigned.
    ''' </summary>
    Private _Empresa As String
    Private _Notas As String
    'Usuario Administrador
    Private _AdminUser As Integer
    'Clave del cliente
    Private _ClaveCliente As String = String.Empty
    'Envio automatico
    Private _EnvioAutomatico As Boolean = False
    ''' <summary>
    ''' The properties have no access modifier, so they are Public, as VB makes class properties by
    ''' default. Each getter and setter only reads or writes its backing field.
    ''' </summary>
    Property Id As Integer
        Get
            Return _Id
        End Get
        Set
            _Id = Value
        End Set
    End Property

    Property ClientId As Integer
        Get
            Return _ClientId
        End Get
        Set
            _ClientId = Value
        End Set
    End Property

    Property IsActive As Boolean
        Get
            Return _IsActive
        End Get
        Set
            _IsActive = Value
        End Set
    End Property

    Property IsWhoDecides As Boolean
        Get
            Return _IsWhoDecides
        End Get
        Set
            _IsWhoDecides = Value
        End Set
    End Property

    Property City As String
        Get
            Return _City
        End Get
        Set
            _City = Value
        End Set
    End Property

    Property District As String
        Get
            Return _District
        End Get
        Set
            _District = Value
        End Set
    End Property

    Property Email As String
        Get
            Return _Email
        End Get
        Set
            _Email = Value
        End Set
    End Property

    Property Extension As Integer
        Get
            Return _Extension
        End Get
        Set
            _Extension = Value
        End Set
    End Property

    Property Fax As String
        Get
            Return _Fax
        End Get
        Set
            _Fax = Value
        End Set
    End Property

    Property FaxExtension As String
        Get
            Return _FaxExtension
        End Get
        Set
            _FaxExtension = Value
        End Set
    End Property

    Property Name As String
        Get
            Return _Name
        End Get
        Set
            _Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Returned exactly as stored; this class neither transforms nor checks the value.
    ''' </summary>
    Property Password As String
        Get
            Return _Password
        End Get
        Set
            _Password = Value
        End Set
    End Property

    Property Position As String
        Get
            Return _Position
        End Get
        Set
            _Position = Value
        End Set
    End Property

    Property PostCode As String
        Get
            Return _PostCode
        End Get
        Set
            _PostCode = Value
        End Set
    End Property

    Property StateId As Integer
        Get
            Return _StateId
        End Get
        Set
            _StateId = Value
        End Set
    End Property

    Property Street As String
        Get
            Return _Street
        End Get
        Set
            _Street = Value
        End Set
    End Property

    Property Telephone As String
        Get
            Return _Telephone
        End Get
        Set
            _Telephone = Value
        End Set
    End Property

    Property Telephone2 As String
        Get
            Return _Telephone2
        End Get
        Set
            _Telephone2 = Value
        End Set
    End Property

    Property UserName As String
        Get
            Return _UserName
        End Get
        Set
            _UserName = Value
        End Set
    End Property

    ''' <summary>
    ''' For a new instance this returns Nothing, because _DirectoryCode has no String.Empty
    ''' initializer like most other string fields.
    ''' </summary>
    Property DirectoryCode As String
        Get
            Return _DirectoryCode
        End Get
        Set
            _DirectoryCode = Value
        End Set
    End Property

    Property Empresa As String
        Get
            Return _Empresa
        End Get
        Set
            _Empresa = Value
        End Set
    End Property

    Property Notas As String
        Get
            Return _Notas
        End Get
        Set
            _Notas = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer, unlike the Boolean flags IsActive and IsWhoDecides, so it can hold values other
    ''' than 0 and 1.
    ''' </summary>
    Property AdminUser As Integer
        Get
            Return _AdminUser
        End Get
        Set
            _AdminUser = Value
        End Set
    End Property

    Property ClaveCliente As String
        Get
            Return _ClaveCliente
        End Get
        Set
            _ClaveCliente = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts False. The explicit initializer gives the same value a Boolean field has by default.
    ''' </summary>
    Property EnvioAutomatico As Boolean
        Get
            Return _EnvioAutomatico
        End Get
        Set
            _EnvioAutomatico = Value
        End Set
    End Property

    ''' <summary>
    ''' The 25 constants match the 25 properties one for one. Adding a property means adding its
    ''' constant here by hand.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' The only constant whose value differs from its name. CLS_CurrencyInfo.FieldName.Id uses
        ''' the same "num_doc" value.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const ClientId As String = "ClientId"
        Public Const IsActive As String = "IsActive"
        Public Const IsWhoDecides As String = "IsWhoDecides"
        Public Const City As String = "City"
        Public Const District As String = "District"
        Public Const Email As String = "Email"
        Public Const Extension As String = "Extension"
        Public Const Fax As String = "Fax"
        Public Const FaxExtension As String = "FaxExtension"
        Public Const Name As String = "Name"
        Public Const Password As String = "Password"
        Public Const Position As String = "Position"
        Public Const PostCode As String = "PostCode"
        Public Const StateId As String = "StateId"
        Public Const Street As String = "Street"
        Public Const Telephone As String = "Telephone"
        Public Const Telephone2 As String = "Telephone2"
        Public Const UserName As String = "UserName"
        'Clave del directorio
        Public Const DirectoryCode As String = "DirectoryCode"
        'Empresa
        Public Const Empresa As String = "Empresa"
        ''' <summary>
        ''' These four follow the rule that a constant's value equals its name.
        ''' </summary>
        Public Const Notas As String = "Notas"
        Public Const AdminUser As String = "AdminUser"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const EnvioAutomatico As String = "EnvioAutomatico"
    End Class
End Class
End Namespace
