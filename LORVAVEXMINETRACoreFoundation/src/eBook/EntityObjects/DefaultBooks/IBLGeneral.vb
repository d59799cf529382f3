' Declares two plain data holders, a supplier record and a payment account record. Each has a
' nested FieldName class of string constants giving the external field name for its properties.
' Neither class has behaviour: callers set and read the properties directly. The constants are the
' only link between a property and its field name, so a renamed property or key must be matched by
' hand.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

Namespace eBook.EntityObjects.DefaultBooks
  Public Class CLS_SupplierInfo
    ''' <summary>
    ''' Most string properties start as empty strings through their initializers, which run as part
    ''' of this constructor; Observaciones and ValInterna have none and start as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property Id As Integer
    Public Property Clave As String = String.Empty
    Public Property RFC As String = String.Empty
    Public Property NombreComercial As String = String.Empty
    Public Property RazonSocial As String = String.Empty
    Public Property Calle As String = String.Empty
    ''' <summary>
    ''' The integer literal 0 converts implicitly, so a new instance holds the text "0" here rather
    ''' than an empty string like its neighbours.
    ''' </summary>
    Public Property CodigoPostal As String = 0
    Public Property NoExterior As String = String.Empty
    Public Property NoInterior As String = String.Empty
    Public Property Referencia As String = String.Empty
    Public Property Colonia As String = String.Empty
    Public Property Localidad As String = String.Empty
    Public Property Municipio As String = String.Empty
    Public Property Estado As String = String.Empty
    Public Property Pais As String = String.Empty
    Public Property Web As String = String.Empty

    Public Property IdEstado As Integer
    Public Property EmpresaPadre As Integer
    Public Property IsActive As Boolean
    ''' <summary>
    ''' With no initializer this starts at the enum's zero value, National.
    ''' </summary>
    Public Property RFCType As eRFCType
    Public Property CoreBusinessId As Integer
    Public Property ExecutiveId As Integer
    Public Property MarketSegmentId As Integer
    Public Property Email As String = String.Empty
    Public Property Fax As String = String.Empty
    Public Property ParentId As Integer
    Public Property Telefono As String = String.Empty
    Public Property Telefono2 As String = String.Empty

    Public Property CveCtaContable As String = String.Empty
    Public Property CveCtaContableExtra As String = String.Empty
    Public Property CveDeptoContableExtra As String = String.Empty

    Public Property Observaciones As String
      Get
        Return _Observaciones
      End Get
      Set(ByVal value As String)
        _Observaciones = value
      End Set
    End Property
    ''' <summary>
    ''' Backing field for Observaciones; the accessors pass values through unchanged, so it behaves
    ''' like an auto-property whose default is Nothing.
    ''' </summary>
    Dim _Observaciones As String

    Public Property ValInterna As String

    Public Enum eRFCType
      National = 0
      Foreigner = 1
    End Enum

    ''' <summary>
    ''' Keys don't pair one-to-one with properties: IdPais has a key but no property, and
    ''' EmpresaPadre has a property but no key.
    ''' </summary>
    Public Class FieldName
      ''' <summary>
      ''' Id is keyed as num_doc rather than by its property name; the payment account class uses
      ''' the upper-case NUM_DOC for its Id.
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
      Public Const IdPais As String = "IdPais"
      Public Const IdEstado As String = "IdEstado"
      Public Const CodigoPostal As String = "CodigoPostal"
      Public Const ParentId As String = "ParentId"
      Public Const IsActive As String = "IsActive"
      Public Const RFCType As String = "RFCType"
      Public Const CoreBusinessId As String = "CoreBusinessId"
      Public Const ExecutiveId As String = "ExecutiveId"
      Public Const MarketSegmentId As String = "MarketSegmentId"
      Public Const Email As String = "Email"
      Public Const CveCtaContable As String = "CveCtaContable"
      Public Const CveCtaContableExtra As String = "CveCtaContableExtra"
      Public Const CveDeptoContableExtra As String = "CveDeptoContableExtra"
      Public Const Observaciones As String = "Observaciones"
      Public Const ValInterna As String = "ValInterna"
    End Class
  End Class
End Namespace
Namespace eBook.EntityObjects.Facturak
  ''' <summary>
  ''' Unlike the supplier class, its string properties have no initializers, so they start as
  ''' Nothing rather than empty strings.
  ''' </summary>
  Public Class CLS_CuentaPagoInfo
    Public Property Id As Integer
    Public Property Clave As String
    Public Property Descripcion As String
    Public Property CuentaContable As String

    Public Class FieldName
      Public Const Id As String = "NUM_DOC"
      Public Const Clave As String = "Clave"
      Public Const Descripcion As String = "Descripcion"
      Public Const CuentaContable As String = "CuentaContable"
    End Class

  End Class
End Namespace
