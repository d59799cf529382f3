' Holds a user account associated with an employee as a plain data object. The nested FieldName
' class gives a string key for each property, and CLS_EmployeeUserInfo exposes matching read/write
' properties over private fields. The Id, RFC and NumEmpleado keys are the same strings used in
' CLS_EmployeeInfo.FieldName, so records of both classes share those key names. Setters store
' whatever is passed, with no validation or conversion, and nothing here loads, saves or checks
' the values. As in the employee class, some string fields start as String.Empty and others as
' Nothing.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_EmployeeUserInfo
    ''' <summary>
    ''' There is one constant per property, and each matches its property name except Id, which is
    ''' keyed as "num_doc".
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const RFC As String = "RFC"
        Public Const NumEmpleado As String = "NumEmpleado"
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
        Public Const DirectoryCode As String = "DirectoryCode"
        Public Const Empresa As String = "Empresa"
        Public Const Notas As String = "Notas"
        Public Const AdminUser As String = "AdminUser"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const EnvioAutomatico As String = "EnvioAutomatico"
    End Class

    ''' <summary>
    ''' This auto-property reads 0 until assigned. Its key "num_doc" matches the Id key of
    ''' CLS_EmployeeInfo.
    ''' </summary>
    Public Property Id() As Integer

    Private mRFC As String = String.Empty
    Public Property RFC() As String
        Get
            Return (mRFC)
        End Get
        Set(value As String)
            mRFC = value
        End Set
    End Property

    Private mNumEmpleado As String = String.Empty
    Public Property NumEmpleado() As String
        Get
            Return (mNumEmpleado)
        End Get
        Set(value As String)
            mNumEmpleado = value
        End Set
    End Property

    ''' <summary>
    ''' Integer id fields such as ClientId and StateId default to 0, so an unset reference reads the
    ''' same as an id of zero.
    ''' </summary>
    Private mClientId As Integer
    Public Property ClientId() As Integer
        Get
            Return (mClientId)
        End Get
        Set(value As Integer)
            mClientId = value
        End Set
    End Property

    ''' <summary>
    ''' IsActive and IsWhoDecides start as False, so a new instance reads as inactive until the
    ''' caller sets it.
    ''' </summary>
    Private mIsActive As Boolean
    Public Property IsActive() As Boolean
        Get
            Return (mIsActive)
        End Get
        Set(value As Boolean)
            mIsActive = value
        End Set
    End Property

    Private mIsWhoDecides As Boolean
    Public Property IsWhoDecides() As Boolean
        Get
            Return (mIsWhoDecides)
        End Get
        Set(value As Boolean)
            mIsWhoDecides = value
        End Set
    End Property

    Private mCity As String = String.Empty
    Public Property City() As String
        Get
            Return (mCity)
        End Get
        Set(value As String)
            mCity = value
        End Set
    End Property

    Private mDistrict As String = String.Empty
    Public Property District() As String
        Get
            Return (mDistrict)
        End Get
        Set(value As String)
            mDistrict = value
        End Set
    End Property

    Private mEmail As String = String.Empty
    Public Property Email() As String
        Get
            Return (mEmail)
        End Get
        Set(value As String)
            mEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Extension is an Integer while FaxExtension is a String, so only the fax extension can hold
    ''' leading zeros or non-digit text. An unset Extension reads 0.
    ''' </summary>
    Private mExtension As Integer
    Public Property Extension() As Integer
        Get
            Return (mExtension)
        End Get
        Set(value As Integer)
            mExtension = value
        End Set
    End Property

    Private mFax As String = String.Empty
    Public Property Fax() As String
        Get
            Return (mFax)
        End Get
        Set(value As String)
            mFax = value
        End Set
    End Property

    Private mFaxExtension As String = String.Empty
    Public Property FaxExtension() As String
        Get
            Return (mFaxExtension)
        End Get
        Set(value As String)
            mFaxExtension = value
        End Set
    End Property

    Private mName As String = String.Empty
    Public Property Name() As String
        Get
            Return (mName)
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Password is stored and returned exactly as assigned, with no transformation in this class.
    ''' </summary>
    Private mPassword As String = String.Empty
    Public Property Password() As String
        Get
            Return (mPassword)
        End Get
        Set(value As String)
            mPassword = value
        End Set
    End Property

    Private mPosition As String = String.Empty
    Public Property Position() As String
        Get
            Return (mPosition)
        End Get
        Set(value As String)
            mPosition = value
        End Set
    End Property

    Private mPostCode As String = String.Empty
    Public Property PostCode() As String
        Get
            Return (mPostCode)
        End Get
        Set(value As String)
            mPostCode = value
        End Set
    End Property

    Private mStateId As Integer
    Public Property StateId() As Integer
        Get
            Return (mStateId)
        End Get
        Set(value As Integer)
            mStateId = value
        End Set
    End Property

    Private mStreet As String = String.Empty
    Public Property Street() As String
        Get
            Return (mStreet)
        End Get
        Set(value As String)
            mStreet = value
        End Set
    End Property

    Private mTelephone As String = String.Empty
    Public Property Telephone() As String
        Get
            Return (mTelephone)
        End Get
        Set(value As String)
            mTelephone = value
        End Set
    End Property

    Private mTelephone2 As String = String.Empty
    Public Property Telephone2() As String
        Get
            Return (mTelephone2)
        End Get
        Set(value As String)
            mTelephone2 = value
        End Set
    End Property

    Private mUserName As String = String.Empty
    Public Property UserName() As String
        Get
            Return (mUserName)
        End Get
        Set(value As String)
            mUserName = value
        End Set
    End Property

    ''' <summary>
    ''' DirectoryCode, Empresa and Notas have no initialiser and return Nothing until set, unlike
    ''' the String.Empty defaults above.
    ''' </summary>
    Private mDirectoryCode As String
    Public Property DirectoryCode() As String
        Get
            Return (mDirectoryCode)
        End Get
        Set(value As String)
            mDirectoryCode = value
        End Set
    End Property

    Private mEmpresa As String
    Public Property Empresa() As String
        Get
            Return (mEmpresa)
        End Get
        Set(value As String)
            mEmpresa = value
        End Set
    End Property

    Private mNotas As String
    Public Property Notas() As String
        Get
            Return (mNotas)
        End Get
        Set(value As String)
            mNotas = value
        End Set
    End Property

    ''' <summary>
    ''' AdminUser is an Integer rather than a Boolean, so any integer value is accepted and kept. A
    ''' fresh instance reads 0.
    ''' </summary>
    Private mAdminUser As Integer
    Public Property AdminUser() As Integer
        Get
            Return (mAdminUser)
        End Get
        Set(value As Integer)
            mAdminUser = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as String.Empty, unlike DirectoryCode and Empresa. It is separate from the integer
    ''' ClientId, and nothing here keeps the two in step.
    ''' </summary>
    Private mClaveCliente As String = String.Empty
    Public Property ClaveCliente() As String
        Get
            Return (mClaveCliente)
        End Get
        Set(value As String)
            mClaveCliente = value
        End Set
    End Property


    ''' <summary>
    ''' The explicit False matches the Boolean default, so EnvioAutomatico reads False until set.
    ''' </summary>
    Private mEnvioAutomatico As Boolean = False
    Public Property EnvioAutomatico() As Boolean
        Get
            Return (mEnvioAutomatico)
        End Get
        Set(value As Boolean)
            mEnvioAutomatico = value
        End Set
    End Property

End Class
End Namespace
