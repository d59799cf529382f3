' Holds one product's catalog, pricing, tax, stock and supplier values as a plain data object,
' with a nested class of string constants that gives each property a matching key name. Values go
' in and out only through the properties, and no member here validates, converts or computes
' anything, so any checking belongs to the code that fills or reads an instance. A few core values
' sit in protected fields that subclasses can reach directly. The other values are auto-properties
' whose starting values differ from those fields (Nothing rather than empty text, for one), which
' matters to any caller testing for an unset value.
Namespace eBook.EntityObjects.DefaultBooks

    Public Class CLS_ProductInfo

        ''' <summary>
        ''' Protected backing fields: a subclass that writes these bypasses the property setters,
        ''' which add nothing today, so both paths leave the same state.
        ''' </summary>
        Protected m_Id As Long
        Protected m_Code As String = String.Empty
        Protected m_Name As String = String.Empty
        Protected m_Description As String = String.Empty
        ''' <summary>
        ''' Starts at -1 rather than 0, so a new instance reports -1 until a category is assigned.
        ''' </summary>
        Protected m_CategoryId As Integer = -1
        Protected m_Price As Decimal = 0.0

        ''' <summary>
        ''' Has no initializer, so like m_Price it starts at Decimal's default of 0.
        ''' </summary>
        Protected m_Tax As Decimal

        ''' <summary>
        ''' Each property has one key constant here, named after it, except Tax, whose key is Taxes;
        ''' this class never reads these constants itself. Taxes ("Impuesto") and ApplicableTaxes
        ''' ("Impuestos") differ only by a trailing s, so they are easy to swap when mapping.
        ''' </summary>
        Public Class FieldName

            Public Const Id As String = "NUM_DOC"
            Public Const Code As String = "Clave"
            Public Const Name As String = "Descripcion"
            Public Const Description As String = "DescripcionLarga"
            Public Const CategoryId As String = "IdCategoria"
            Public Const Price As String = "ValorUnitario"

            Public Const Taxes As String = "Impuesto"

            Public Const CurrencyId As String = "IdMoneda"
            Public Const BarCode As String = "CodigoProducto"
            Public Const MeasureUnit As String = "Medida"
            Public Const AccountNumber As String = "CveCtaContable"
            Public Const PackingUnit As String = "Empaque"
            Public Const Group1 As String = "Agrupacion1"
            Public Const Group2 As String = "Agrupacion2"
            Public Const PackingQuantity As String = "CanEmp"
            Public Const MeasureUnitQuantity As String = "CanUM"
            Public Const MinimumQuantity As String = "CantidadMinima"
            Public Const MaximumQuantity As String = "CantidadMaxima"
            Public Const Price2 As String = "PrecioDeVenta2"
            Public Const Price3 As String = "PrecioDeVenta3"
            Public Const Price4 As String = "PrecioDeVenta4"
            Public Const Weight As String = "Peso"
            Public Const ApplicableTaxes As String = "Impuestos"
            Public Const ApplicableTaxesMultId As String = "Impuestos_multid"
            Public Const MonetaryStock As String = "Exis_TeorC"
            Public Const QuantityStock As String = "Exis_TeorU"
            Public Const LastEntryPrice As String = "Ult_Prec"
            Public Const LastEntryDate As String = "fha_ent"
            Public Const LastOutputPrice As String = "Ult_Prsa"
            Public Const LastOutputDate As String = "fhaSal"
            Public Const FactorConversion As String = "factor_con"
            Public Const ClaveIngrediente As String = "Cve_Ingred"

            Public Const RazonSocialProveedor As String = "RazonSocialProveedor"
            Public Const RFCProveedor As String = "RFCProveedor"
            Public Const PrecioMinimo As String = "PrecioMinimo"
            Public Const PrecioMaximo As String = "PrecioMaximo"
            Public Const IEPS As String = "IEPS"
            Public Const AfectaExistencia As String = "AfectaExistencia"

            Public Const AgrupadorSAT As String = "AgrupadorSAT"
            Public Const ClaveProdServ As String = "ClaveProdServ"
            Public Const ClaveUnidad As String = "ClaveUnidad"
            Public Const Descuento As String = "Descuento"

            Public Const ValidaCtaContable As String = "ValidaCtaContable"

        End Class

        ''' <summary>
        ''' Auto-properties without an initializer start as Nothing, unlike Code, Name and
        ''' Description, which start as String.Empty; a test for empty text alone misses an unset
        ''' value here.
        ''' </summary>
        Public Property RFCProveedor As String
        Public Property RazonSocialProveedor As String

        ''' <summary>
        ''' The six properties from here through Tax only wrap the protected fields, so their
        ''' starting values come from those field initializers.
        ''' </summary>
        Public Property Id() As Long
            Get
                Return m_Id
            End Get
            Set(ByVal Value As Long)
                m_Id = Value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return m_Code
            End Get
            Set(ByVal Value As String)
                m_Code = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                m_Name = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal Value As String)
                m_Description = Value
            End Set
        End Property

        Public Property CategoryId() As Integer
            Get
                Return m_CategoryId
            End Get
            Set(ByVal Value As Integer)
                m_CategoryId = Value
            End Set
        End Property

        Public Property Price() As Decimal
            Get
                Return m_Price
            End Get
            Set(ByVal Value As Decimal)
                m_Price = Value
            End Set
        End Property

        Public Property Tax As Decimal
            Get
                Return m_Tax
            End Get

            Set(value As Decimal)
                m_Tax = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 1, the only auto-property given a non-default initial value.
        ''' </summary>
        Public Property CurrencyId As Integer = 1

        Public Property BarCode() As String

        Public Property MeasureUnit() As String

        Public Property AccountNumber() As String

        Public Property PackingUnit() As String

        Public Property Group1() As String

        Public Property Group2() As String

        ''' <summary>
        ''' Quantities and weight are Double while money values are Decimal; arithmetic mixing them
        ''' yields Double, so storing the result in a Decimal property needs an explicit conversion
        ''' when Option Strict is on.
        ''' </summary>
        Public Property PackingQuantity() As Double

        Public Property MeasureUnitQuantity() As Double

        Public Property MinimumQuantity() As Double

        Public Property MaximumQuantity() As Double

        Public Property Price2() As Decimal

        Public Property Price3() As Decimal

        Public Property Price4() As Decimal

        Public Property Weight() As Double

        Public Property ApplicableTaxes() As String

        Public Property ApplicableTaxesMultId() As Integer

        Public Property MonetaryStock() As Decimal

        Public Property QuantityStock() As Double

        Public Property LastEntryPrice() As Decimal

        ''' <summary>
        ''' An entry or output date that was never assigned reads as Date.MinValue rather than
        ''' Nothing.
        ''' </summary>
        Public Property LastEntryDate() As Date

        Public Property LastOutputPrice() As Decimal

        Public Property LastOutputDate() As Date

        ''' <summary>
        ''' Held as text, and nothing here parses it, so arithmetic with this factor must convert it
        ''' first.
        ''' </summary>
        Public Property FactorConversion() As String

        Public Property ClaveIngrediente() As String

        ''' <summary>
        ''' These bounds are Double whereas Price and Price2 through Price4 are Decimal, so
        ''' comparing a price against them crosses types.
        ''' </summary>
        Public Property PrecioMinimo As Double

        Public Property PrecioMaximo As Double

        Public Property IEPS As Double

        Public Property AfectaExistencia As String

        Public Property ClaveProdServ As String

        Public Property ClaveUnidad As String

        Public Property Descuento As String

        Public Property AgrupadorSAT As String

        Public Property ValidaCtaContable As Integer

    End Class

End Namespace
