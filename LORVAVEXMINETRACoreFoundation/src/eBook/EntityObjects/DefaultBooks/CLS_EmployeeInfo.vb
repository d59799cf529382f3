' Holds one employee's record as a plain data object. The nested FieldName class supplies a string
' key for each property, and CLS_EmployeeInfo exposes matching read/write properties over private
' fields. Nothing here loads or saves data, so any code that fills or reads an instance has to
' pair each FieldName constant with the property of the same name. Setters store values as given,
' without validation. The only conversion is in the start-date property, which keeps its value as
' text and converts it on every access. Fields initialised to String.Empty and fields left
' uninitialised return different values on a fresh instance.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_EmployeeInfo
    ''' <summary>
    ''' Every constant equals its own member name except Id, whose key is "num_doc", so the key for
    ''' Id cannot be derived from the property name. Keep a constant here in step with any property
    ''' added or renamed below.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const RFC As String = "RFC"
        Public Const RazonSocial As String = "RazonSocial"
        Public Const Nombre As String = "Nombre"
        Public Const RFCEmpresa As String = "RFCEmpresa"
        Public Const RegistroPatronal As String = "RegistroPatronal"
        Public Const Curp As String = "Curp"
        Public Const NumSeguridadSocial As String = "NumSeguridadSocial"
        Public Const FechaInicioRelLaboral As String = "FechaInicioRelLaboral"
        Public Const Antiguedad As String = "Antiguedad"
        Public Const TipoContrato As String = "TipoContrato"
        Public Const Sindicalizado As String = "Sindicalizado"
        Public Const TipoJornada As String = "TipoJornada"
        Public Const TipoRegimen As String = "TipoRegimen"
        Public Const NumEmpleado As String = "NumEmpleado"
        Public Const Departamento As String = "Departamento"
        Public Const Puesto As String = "Puesto"
        Public Const RiesgoPuesto As String = "RiesgoPuesto"
        Public Const PeriodicidadPago As String = "PeriodicidadPago"
        Public Const MetodoDePago As String = "MetodoDePago"
        Public Const Banco As String = "Banco"
        Public Const CuentaBancaria As String = "CuentaBancaria"
        Public Const SalarioBaseCotApor As String = "SalarioBaseCotApor"
        Public Const SalarioDiarioIntegrado As String = "SalarioDiarioIntegrado"
        Public Const ClaveEntFed As String = "ClaveEntFed"
        Public Const AgrupadorSAT As String = "AgrupadorSAT"
        Public Const EstatusMigracionEspirit As String = "EstatusMigracionEspirit"
        Public Const CLAVE_EMPRESA As String = "CLAVE_EMPRESA"
        Public Const CLAVE_SUCURSAL As String = "CLAVE_SUCURSAL"
        Public Const CLAVE_DEPARTAMENTO As String = "CLAVE_DEPARTAMENTO"
        Public Const CLAVE_PUESTO As String = "CLAVE_PUESTO"
        Public Const CLAVE_CENTROC As String = "CLAVE_CENTROC"
    End Class

    ''' <summary>
    ''' This auto-property has no backing field declared here, and a new instance reports 0 until it
    ''' is assigned.
    ''' </summary>
    Public Property Id() As Integer

    ''' <summary>
    ''' Starts as String.Empty, so reading RFC on a fresh instance gives "" rather than Nothing.
    ''' </summary>
    Private mRFC As String = String.Empty
    Public Property RFC() As String
        Get
            Return (mRFC)
        End Get
        Set(value As String)
            mRFC = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike RFC, this field has no initialiser, so RazonSocial returns Nothing until it is set,
    ''' and calling a string method on it before then throws. RFCEmpresa, RegistroPatronal,
    ''' MetodoDePago, AgrupadorSAT and each CLAVE_ field behave the same way.
    ''' </summary>
    Private mRazonSocial As String
    Public Property RazonSocial() As String
        Get
            Return (mRazonSocial)
        End Get
        Set(value As String)
            mRazonSocial = value
        End Set
    End Property

    Private mNombre As String = String.Empty
    Public Property Nombre() As String
        Get
            Return (mNombre)
        End Get
        Set(value As String)
            mNombre = value
        End Set
    End Property

    Private mRFCEmpresa As String
    Public Property RFCEmpresa() As String
        Get
            Return (mRFCEmpresa)
        End Get
        Set(value As String)
            mRFCEmpresa = value
        End Set
    End Property

    Private mRegistroPatronal As String
    Public Property RegistroPatronal() As String
        Get
            Return (mRegistroPatronal)
        End Get
        Set(value As String)
            mRegistroPatronal = value
        End Set
    End Property


    Private mCurp As String = String.Empty
    Public Property Curp() As String
        Get
            Return (mCurp)
        End Get
        Set(value As String)
            mCurp = value
        End Set
    End Property

    Private mNumSeguridadSocial As String = String.Empty
    Public Property NumSeguridadSocial() As String
        Get
            Return (mNumSeguridadSocial)
        End Get
        Set(value As String)
            mNumSeguridadSocial = value
        End Set
    End Property

    ''' <summary>
    ''' The start date is kept as text rather than as a Date. The setter formats it with CStr and
    ''' the getter parses it back with CDate, both using the current culture, so a value written
    ''' under one culture and read under another can parse differently or fail. Because the field
    ''' starts as String.Empty, reading FechaInicioRelLaboral before it is ever set passes an empty
    ''' string to CDate, which throws InvalidCastException.
    ''' </summary>
    Private mFechaInicioRelLaboral As String = String.Empty
    Public Property FechaInicioRelLaboral() As Date
        Get
            ' Parses on every read, so both the parsing cost and any parse failure recur on each
            ' access.
            Return CDate(mFechaInicioRelLaboral)
        End Get
        Set(value As Date)
            ' CStr of a Date whose time is midnight yields only the date portion. A nonzero time
            ' stays in the string and comes back on the next read.
            mFechaInicioRelLaboral = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as free text, and nothing here computes it from FechaInicioRelLaboral, so the two
    ''' values can disagree unless the caller keeps them aligned.
    ''' </summary>
    Private mAntiguedad As String = String.Empty
    Public Property Antiguedad() As String
        Get
            Return (mAntiguedad)
        End Get
        Set(value As String)
            mAntiguedad = value
        End Set
    End Property

    Private mTipoContrato As String = String.Empty
    Public Property TipoContrato() As String
        Get
            Return (mTipoContrato)
        End Get
        Set(value As String)
            mTipoContrato = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a string rather than a Boolean, so any text the caller supplies is stored unchanged.
    ''' </summary>
    Private mSindicalizado As String = String.Empty
    Public Property Sindicalizado() As String
        Get
            Return (mSindicalizado)
        End Get
        Set(value As String)
            mSindicalizado = value
        End Set
    End Property

    Private mTipoJornada As String = String.Empty
    Public Property TipoJornada() As String
        Get
            Return (mTipoJornada)
        End Get
        Set(value As String)
            mTipoJornada = value
        End Set
    End Property

    Private mTipoRegimen As String = String.Empty
    Public Property TipoRegimen() As String
        Get
            Return (mTipoRegimen)
        End Get
        Set(value As String)
            mTipoRegimen = value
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

    Private mDepartamento As String = String.Empty
    Public Property Departamento() As String
        Get
            Return (mDepartamento)
        End Get
        Set(value As String)
            mDepartamento = value
        End Set
    End Property

    Private mPuesto As String = String.Empty
    Public Property Puesto() As String
        Get
            Return (mPuesto)
        End Get
        Set(value As String)
            mPuesto = value
        End Set
    End Property

    Private mRiesgoPuesto As String = String.Empty
    Public Property RiesgoPuesto() As String
        Get
            Return (mRiesgoPuesto)
        End Get
        Set(value As String)
            mRiesgoPuesto = value
        End Set
    End Property

    Private mPeriodicidadPago As String = String.Empty
    Public Property PeriodicidadPago() As String
        Get
            Return (mPeriodicidadPago)
        End Get
        Set(value As String)
            mPeriodicidadPago = value
        End Set
    End Property

    Private mMetodoDePago As String
    Public Property MetodoDePago() As String
        Get
            Return (mMetodoDePago)
        End Get
        Set(value As String)
            mMetodoDePago = value
        End Set
    End Property

    Private mBanco As String = String.Empty
    Public Property Banco() As String
        Get
            Return (mBanco)
        End Get
        Set(value As String)
            mBanco = value
        End Set
    End Property


    Private mCuentaBancaria As String = String.Empty
    Public Property CuentaBancaria() As String
        Get
            Return (mCuentaBancaria)
        End Get
        Set(value As String)
            mCuentaBancaria = value
        End Set
    End Property


    ''' <summary>
    ''' Decimal fields start at 0, so an unset salary cannot be told apart from a real zero.
    ''' </summary>
    Private mSalarioBaseCotApor As Decimal = 0
    Public Property SalarioBaseCotApor() As Decimal
        Get
            Return (mSalarioBaseCotApor)
        End Get
        Set(value As Decimal)
            mSalarioBaseCotApor = value
        End Set
    End Property


    ''' <summary>
    ''' Holds whatever is assigned, and no relation between this value and SalarioBaseCotApor is
    ''' enforced here.
    ''' </summary>
    Private mSalarioDiarioIntegrado As Decimal = 0
    Public Property SalarioDiarioIntegrado() As Decimal
        Get
            Return (mSalarioDiarioIntegrado)
        End Get
        Set(value As Decimal)
            mSalarioDiarioIntegrado = value
        End Set
    End Property


    Private mClaveEntFed As String = String.Empty
    Public Property ClaveEntFed() As String
        Get
            Return (mClaveEntFed)
        End Get
        Set(value As String)
            mClaveEntFed = value
        End Set
    End Property

    Private mAgrupadorSAT As String
    Public Property AgrupadorSAT() As String
        Get
            Return (mAgrupadorSAT)
        End Get
        Set(value As String)
            mAgrupadorSAT = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean with no initialiser, so it reads False until set and cannot distinguish an unset
    ''' status from a False one.
    ''' </summary>
    Private mEstatusMigracionEspirit As Boolean
    Public Property EstatusMigracionEspirit() As Boolean
        Get
            Return (mEstatusMigracionEspirit)
        End Get
        Set(value As Boolean)
            mEstatusMigracionEspirit = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing here ties CLAVE_DEPARTAMENTO or CLAVE_PUESTO to the Departamento and Puesto text
    ''' properties, so each pair is set independently by the caller.
    ''' </summary>
    Private mCLAVE_EMPRESA As String
    Public Property CLAVE_EMPRESA() As String
        Get
            Return (mCLAVE_EMPRESA)
        End Get
        Set(value As String)
            mCLAVE_EMPRESA = value
        End Set
    End Property


    Private mCLAVE_SUCURSAL As String
    Public Property CLAVE_SUCURSAL() As String
        Get
            Return (mCLAVE_SUCURSAL)
        End Get
        Set(value As String)
            mCLAVE_SUCURSAL = value
        End Set
    End Property


    Private mCLAVE_DEPARTAMENTO As String
    Public Property CLAVE_DEPARTAMENTO() As String
        Get
            Return (mCLAVE_DEPARTAMENTO)
        End Get
        Set(value As String)
            mCLAVE_DEPARTAMENTO = value
        End Set
    End Property


    Private mCLAVE_PUESTO As String
    Public Property CLAVE_PUESTO() As String
        Get
            Return (mCLAVE_PUESTO)
        End Get
        Set(value As String)
            mCLAVE_PUESTO = value
        End Set
    End Property


    Private mCLAVE_CENTROC As String
    Public Property CLAVE_CENTROC() As String
        Get
            Return (mCLAVE_CENTROC)
        End Get
        Set(value As String)
            mCLAVE_CENTROC = value
        End Set
    End Property

End Class
End Namespace
