' Describes a client or supplier record as a flat set of settable properties covering identity,
' fiscal address, contacts, credit terms, accounting keys, SAT payment data and CFDI settings,
' with no behaviour of its own. The nested FieldName class pairs each property with a string
' constant, kept under the region named for SP names, so code that fills or saves the record can
' refer to fields without literal strings. Most text properties start as String.Empty, but a few
' start as Nothing, so code that reads those must check for Nothing.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_ClientInfo

#Region "Public Properties"

#Region "Client Info"

    'IdCLiente
    Property Id As Integer
    'Clave del Cliente
    Public Property Clave As String = String.Empty
    'RFC
    Public Property RFC As String = String.Empty
    'Nombre Comercial
    Public Property NombreComercial As String = String.Empty
    'Razon Social
    Public Property RazonSocial As String = String.Empty
    'Calle
    Public Property Calle As String = String.Empty
    'CP
    Public Property CodigoPostal As String = String.Empty
    'No. Ext
    Public Property NoExterior As String = String.Empty
    'No. Int
    Public Property NoInterior As String = String.Empty
    'Referencia
    Public Property Referencia As String = String.Empty
    'Colonia
    Public Property Colonia As String = String.Empty
    'Localidad
    Public Property Localidad As String = String.Empty
    'Municipio
    Public Property Municipio As String = String.Empty
    'Estado
    Public Property Estado As String = String.Empty
    'Pais
    Public Property Pais As String = String.Empty
    'Web
    Public Property Web As String = String.Empty
    'Observaciones
    Public Property Observaciones As String
    'IdEstado - Catalogo SAT
    Public Property IdEstado As Integer
    'IdCliente Padre
    Public Property EmpresaPadre As Integer
    'Activo
    Public Property IsActive As Boolean
    'Tipo de RFC: 0 = Nacional, 1 = Extranjero
    Public Property RFCType As eRFCType
    'Giro
    Public Property CoreBusinessId As Integer
    'Ejecutivo
    Public Property ExecutiveId As Integer
    'Segmento
    Public Property MarketSegmentId As Integer
    'E-Mail
    Public Property Email As String = String.Empty
    'StatusId
    Public Property StatusId As Integer
    'Días de crédito
    Public Property DiasCredito As Integer
    'Telefono
    Public Property Telefono As String = String.Empty
    'Fax
    Public Property Fax As String = String.Empty
    'IdPais
    Public Property IdPais As Integer
    'Telefono2
    Public Property Telefono2 As String = String.Empty
    'Ctrol. Interno
    Public Property ControlInterno As String = String.Empty
    'Descripcion del departamento
    Public Property DescDepartamento As String = String.Empty
    'Clave del departamento
    Public Property Departamento As String = String.Empty
    'Descripcion de la cuenta contable principal
    Public Property DescCtaContable As String = String.Empty
    'Clave de cliente
    Public Property ClaveCliente As String = String.Empty
    'CLave del proveedor
    Public Property ClaveProveedor As String = String.Empty
    'Clave cuenta contable
    Public Property CveCtaContable As String = String.Empty
    'Clave cuenta contable extra
    Public Property CveCtaContableExtra As String = String.Empty
    'Clave depto contable extra
    Public Property CveDeptoContableExtra As String = String.Empty

    'Forma de Pago Info Banco
    Public Property cxpFormaPago As String = String.Empty 'Dato adicional para Proveedores
    ''' <summary>
    ''' These SAT bank-destination strings, like cxpFormaPago above, start as String.Empty, so an
    ''' unset value reads as an empty string rather than Nothing.
    ''' </summary>
    Public Property CtaDestSAT As String = String.Empty
    Public Property BancoDestNalSAT As String = String.Empty
    Public Property BancoDestExtranjeroSAT As String = String.Empty
    Public Property NumCtaPago As String = String.Empty

    'Propiedad para Agrupador SAT
    Public Property AgrupadorSAT As String

    'IdGrupo
    Public Property Grupo As String

    'Residencia Fiscal
    Public Property ResidenciaFiscal As String
    ''' <summary>
    ''' NumRegIdTrib and UsoCFDI, like ResidenciaFiscal, AgrupadorSAT, Grupo and Observaciones, have
    ''' no initializer and stay Nothing until assigned, so test them with String.IsNullOrEmpty
    ''' rather than comparing to an empty string.
    ''' </summary>
    Public Property NumRegIdTrib As String
    Public Property UsoCFDI As String

    'ValidaCtaContable
    Public Property ValidaCtaContable As Integer

    'Para asignar a facturas/partidas
    Public Property CveFlujoPagosClientes As String
    ''' <summary>
    ''' Both payment-flow keys also start as Nothing, unlike the account keys above them.
    ''' </summary>
    Public Property CveFlujoPagosProv As String

    ''' <summary>
    ''' ValInterna has no initializer either, so it is Nothing on a new instance.
    ''' </summary>
    Public Property ValInterna As String

#End Region

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Backs RFCType; because National is 0, a new CLS_ClientInfo reports National until RFCType is
    ''' set, and an Integer 0 or 1 converts directly to these members. Casting any other integer
    ''' also succeeds without error but yields an unnamed value.
    ''' </summary>
    Public Enum eRFCType
        National = 0
        Foreigner = 1
    End Enum

#End Region

#Region "Fields (SP Names)"

    ''' <summary>
    ''' Each constant holds the text name for the property of the same name, except where noted;
    ''' because these are Const, the values are compiled into calling code, so changing one requires
    ''' rebuilding every assembly that uses it.
    ''' </summary>
    Public Class FieldName

        ''' <summary>
        ''' The identifier is named num_doc, not Id, so code that assumes the text equals the
        ''' property name would miss it.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Clave As String = "Clave"
        Public Const RFC As String = "RFC"
        Public Const NombreComercial As String = "NombreComercial"
        Public Const RazonSocial As String = "RazonSocial"
        Public Const Calle As String = "Calle"
        Public Const NoExterior As String = "NoExterior"
        Public Const NoInterior As String = "NoInterior"
        Public Const Referencia As String = "Referencia"
        Public Const Colonia As String = "Colonia"
        Public Const Localidad As String = "Localidad"
        Public Const Municipio As String = "Municipio"
        Public Const Estado As String = "Estado"
        Public Const Pais As String = "Pais"
        Public Const Telefono As String = "Telefono"
        Public Const Telefono2 As String = "Telefono2"
        Public Const Fax As String = "Fax"
        Public Const Web As String = "Web"
        Public Const Observaciones As String = "Observaciones"
        Public Const IdPais As String = "IdPais"
        Public Const IdEstado As String = "IdEstado"
        Public Const CodigoPostal As String = "CodigoPostal"
        ''' <summary>
        ''' No property is named ParentId; this constant is the name for EmpresaPadre.
        ''' </summary>
        Public Const ParentId As String = "ParentId"
        Public Const IsActive As String = "IsActive"
        Public Const RFCType As String = "RFCType"
        Public Const CoreBusinessId As String = "CoreBusinessId"
        Public Const ExecutiveId As String = "ExecutiveId"
        Public Const MarketSegmentId As String = "MarketSegmentId"
        Public Const Email As String = "Email"
        Public Const StatusId As String = "StatusId"
        ''' <summary>
        ''' ControlInterno is stored under RefCliente, a name unrelated to the property.
        ''' </summary>
        Public Const ControlInterno As String = "RefCliente"
        Public Const DiasCredito As String = "DiasCredito"
        Public Const DescDepartamento As String = "DescDepartamento"
        Public Const Departamento As String = "Departamento"
        Public Const DescCtaContable As String = "DescCtaContable"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const ClaveProveedor As String = "ClaveProveedor"
        Public Const CveCtaContable As String = "CveCtaContable"
        Public Const CveCtaContableExtra As String = "CveCtaContableExtra"
        Public Const CveDeptoContableExtra As String = "CveDeptoContableExtra"
        Public Const cxpFormaPago As String = "cxpFormaPago"
        Public Const CtaDestSAT As String = "CtaDestSAT"
        Public Const BancoDestNalSAT As String = "BancoDestNalSAT"
        Public Const BancoDestExtranjeroSAT As String = "BancoDestExtranjeroSAT"
        Public Const NumCtaPago As String = "NumCtaPago"
        Public Const AgrupadorSAT As String = "AgrupadorSAT"
        Public Const Grupo As String = "Grupo"
        Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
        Public Const NumRegIdTrib As String = "NumRegIdTrib"
        Public Const UsoCFDI As String = "UsoCFDI"
        Public Const ValidaCtaContable As String = "ValidaCtaContable"
        Public Const CveFlujoPagosClientes As String = "CveFlujoPagosClientes"
        Public Const CveFlujoPagosProv As String = "CveFlujoPagosProv"
        ''' <summary>
        ''' ValInterna, CveFlujoPagosClientes and CveFlujoPagosProv keep their property names,
        ''' though all three properties are Nothing on a new instance.
        ''' </summary>
        Public Const ValInterna As String = "ValInterna"


    End Class

#End Region

End Class
End Namespace
