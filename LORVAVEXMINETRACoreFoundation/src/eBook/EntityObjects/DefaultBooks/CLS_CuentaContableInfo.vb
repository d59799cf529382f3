Namespace eBook.EntityObjects.DefaultBooks
''' <summary>
''' Ledger account record. No String field has an initializer, so every String property is Nothing
''' until set, unlike the contact-user class. Setters store values unchecked.
''' </summary>
Public Class CLS_CuentaContableInfo
    ''' <summary>
    ''' Backing field for Id. As an Integer it reads 0 on a new instance, so this class alone cannot
    ''' tell an unset Id from an Id that was set to 0.
    ''' </summary>
    Private _Id As Integer
    ''' <summary>
    ''' Backs CveTipoInf, which stays Nothing until its setter runs. FieldNames has no constant for
    ''' it, so any column lookup through FieldNames has no name to use here.
    ''' </summary>
    Private _CveTipoInf As String
    ''' <summary>
    ''' Account key text. Its constant FieldNames.CveCtaContable uses the same spelling as the
    ''' property.
    ''' </summary>
    Private _CveCtaContable As String
    Private _Descripcion As String
    ''' <summary>
    ''' This and the other Short fields (NivelSum, Naturaleza, EsColectiva, Estatus, FueUtilizada,
    ''' Plazo, EsCtaBanco, TipoMoneda, Nivel, EsExcento) hold flags and codes as numbers, not
    ''' Booleans. The class accepts any Short from -32768 to 32767 for each.
    ''' </summary>
    Private _TipoCuenta As Short
    ''' <summary>
    ''' NivelSum is its own Short and is not derived from Nivel or from the eight Nivel strings.
    ''' Setting one leaves the others as they were.
    ''' </summary>
    Private _NivelSum As Short
    Private _Naturaleza As Short
    Private _EsColectiva As Short
    Private _Estatus As Short
    Private _FueUtilizada As Short
    ''' <summary>
    ''' CtaDepartamento is a String among the Short fields, so it starts as Nothing while its Short
    ''' neighbours start at 0.
    ''' </summary>
    Private _CtaDepartamento As String
    Private _Plazo As Short
    Private _EsCtaBanco As Short
    Private _TipoMoneda As Short
    Private _Nivel As Short
    Private _EsExcento As Short
    ''' <summary>
    ''' CveFlujo, CveCtaCorporativa and CategoriaCuenta are free text with no length or format
    ''' check. Only CategoriaCuenta has a FieldNames constant.
    ''' </summary>
    Private _CveFlujo As String
    Private _CveCtaCorporativa As String
    Private _CategoriaCuenta As String
    ''' <summary>
    ''' Integer, so it reads 0 until set. The class does not check that it refers to another
    ''' existing account.
    ''' </summary>
    Private _IdCuentaPadre As Integer
    ''' <summary>
    ''' Nivel1 to Nivel8 carry the eight hierarchy levels and pair by number with TextoNivel1 to
    ''' TextoNivel8. Nothing here keeps a level and its text, or the levels and Nivel, in step, so
    ''' set them together.
    ''' </summary>
    Private _Nivel1 As String
    Private _Nivel2 As String
    Private _Nivel3 As String
    Private _Nivel4 As String
    Private _Nivel5 As String
    Private _Nivel6 As String
    Private _Nivel7 As String
    Private _Nivel8 As String
    Private _TextoNivel1 As String
    Private _TextoNivel2 As String
    Private _TextoNivel3 As String
    Private _TextoNivel4 As String
    Private _TextoNivel5 As String
    Private _TextoNivel6 As String
    Private _TextoNivel7 As String
    Private _TextoNivel8 As String
    ''' <summary>
    ''' The strings from here to CtaBeneficiario all have FieldNames constants spelled like their
    ''' properties.
    ''' </summary>
    Private _CveCtaEquivalencia As String
    Private _CodAgrupacionSAT As String
    Private _CodigoBancoSAT As String
    Private _CtaBeneficiario As String
    ''' <summary>
    ''' EsDolares is the only Boolean flag in this class; the other flags are Short.
    ''' </summary>
    Private _EsDolares As Boolean
    ''' <summary>
    ''' CveCtaComplementaria is Nothing on a new instance and has a matching FieldNames constant.
    ''' </summary>
    Private _CveCtaComplementaria As String

    ''' <summary>
    ''' Maps to column "num_doc", not "Id" (see FieldNames.Id).
    ''' </summary>
    Property Id As Integer
        Get
            ' Returns the stored field as is, so a freshly built object returns 0 here rather than
            ' raising an error.
            Return _Id
        End Get
        Set
            ' This setter uses the implicit parameter Value, while later setters declare value
            ' explicitly. VB treats both forms the same, and names are not case-sensitive.
            _Id = Value
        End Set
    End Property
    ''' <summary>
    ''' No access modifier is written, so this property, like every other property in the class, is
    ''' Public by VB's default for class properties.
    ''' </summary>
    Property CveTipoInf As String
        Get
            Return _CveTipoInf
        End Get
        Set(value As String)
            ' Stores the reference unchanged. Nothing, an empty string and padded text are all
            ' kept exactly as given.
            _CveTipoInf = value
        End Set
    End Property
    Property CveCtaContable As String
        Get
            Return _CveCtaContable
        End Get
        Set
            _CveCtaContable = Value
        End Set
    End Property

    Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set
            _Descripcion = Value
        End Set
    End Property

    ''' <summary>
    ''' TipoCuenta has column constant "TipoCuenta". Any Short, negative values included, is
    ''' accepted.
    ''' </summary>
    Property TipoCuenta As Short
        Get
            Return _TipoCuenta
        End Get
        Set
            _TipoCuenta = Value
        End Set
    End Property

    Property NivelSum As Short
        Get
            Return _NivelSum
        End Get
        Set
            _NivelSum = Value
        End Set
    End Property

    Property Naturaleza As Short
        Get
            Return _Naturaleza
        End Get
        Set
            _Naturaleza = Value
        End Set
    End Property

    Property EsColectiva As Short
        Get
            Return _EsColectiva
        End Get
        Set
            _EsColectiva = Value
        End Set
    End Property

    ''' <summary>
    ''' Estatus is a Short code, not a Boolean. Zero is its default, so a new object already carries
    ''' status 0 before anything is assigned.
    ''' </summary>
    Property Estatus As Short
        Get
            Return _Estatus
        End Get
        Set
            _Estatus = Value
        End Set
    End Property
    Property FueUtilizada As Short
        Get
            Return _FueUtilizada
        End Get
        Set
            _FueUtilizada = Value
        End Set
    End Property

    Property CtaDepartamento As String
        Get
            Return _CtaDepartamento
        End Get
        Set
            _CtaDepartamento = Value
        End Set
    End Property

    ''' <summary>
    ''' Plazo is a Short with no unit or range enforced here. Any value from -32768 to 32767 is
    ''' kept.
    ''' </summary>
    Property Plazo As Short
        Get
            Return _Plazo
        End Get
        Set
            _Plazo = Value
        End Set
    End Property

    Property EsCtaBanco As Short
        Get
            Return _EsCtaBanco
        End Get
        Set
            _EsCtaBanco = Value
        End Set
    End Property

    Property TipoMoneda As Short
        Get
            Return _TipoMoneda
        End Get
        Set
            _TipoMoneda = Value
        End Set
    End Property

    ''' <summary>
    ''' Nivel is a single Short, separate from the Nivel1 to Nivel8 strings. For example, setting
    ''' Nivel to 3 does not clear Nivel4 through Nivel8, so stale deeper levels survive unless the
    ''' caller resets them.
    ''' </summary>
    Property Nivel As Short
        Get
            Return _Nivel
        End Get
        Set
            _Nivel = Value
        End Set
    End Property

    Property EsExcento As Short
        Get
            Return _EsExcento
        End Get
        Set
            _EsExcento = Value
        End Set
    End Property

    ''' <summary>
    ''' CveFlujo has no FieldNames constant. Reading it returns Nothing until a value is assigned.
    ''' </summary>
    Property CveFlujo As String
        Get
            Return _CveFlujo
        End Get
        Set
            _CveFlujo = Value
        End Set
    End Property

    Property CveCtaCorporativa As String
        Get
            Return _CveCtaCorporativa
        End Get
        Set
            _CveCtaCorporativa = Value
        End Set
    End Property

    Property CategoriaCuenta As String
        Get
            Return _CategoriaCuenta
        End Get
        Set
            _CategoriaCuenta = Value
        End Set
    End Property

    ''' <summary>
    ''' The parent is held only as a number, not as an object reference. Walking up the hierarchy
    ''' means matching this value against the Id of other records. A value of 0 is also what a new
    ''' instance reports.
    ''' </summary>
    Property IdCuentaPadre As Integer
        Get
            Return _IdCuentaPadre
        End Get
        Set(value As Integer)
            _IdCuentaPadre = value
        End Set
    End Property

    ''' <summary>
    ''' Nivel1 accepts Nothing or an empty string just as it accepts any other text. No check ties
    ''' it to TextoNivel1 or to Nivel.
    ''' </summary>
    Property Nivel1 As String
        Get
            Return _Nivel1
        End Get
        Set(value As String)
            _Nivel1 = value
        End Set
    End Property
    Property Nivel2 As String
        Get
            Return _Nivel2
        End Get
        Set(value As String)
            _Nivel2 = value
        End Set
    End Property
    Property Nivel3 As String
        Get
            Return _Nivel3
        End Get
        Set(value As String)
            _Nivel3 = value
        End Set
    End Property
    Property Nivel4 As String
        Get
            Return _Nivel4
        End Get
        Set(value As String)
            _Nivel4 = value
        End Set
    End Property
    Property Nivel5 As String
        Get
            Return _Nivel5
        End Get
        Set(value As String)
            _Nivel5 = value
        End Set
    End Property
    Property Nivel6 As String
        Get
            Return _Nivel6
        End Get
        Set(value As String)
            _Nivel6 = value
        End Set
    End Property
    Property Nivel7 As String
        Get
            Return _Nivel7
        End Get
        Set(value As String)
            _Nivel7 = value
        End Set
    End Property
    ''' <summary>
    ''' Nivel8 is the last of the eight level strings. No Nivel9 or array form exists, so adding a
    ''' level means adding a field, a property and constants.
    ''' </summary>
    Property Nivel8 As String
        Get
            Return _Nivel8
        End Get
        Set(value As String)
            _Nivel8 = value
        End Set
    End Property

    ''' <summary>
    ''' TextoNivel1 is the text partner of Nivel1 and holds whatever string is assigned, including
    ''' Nothing.
    ''' </summary>
    Property TextoNivel1 As String
        Get
            Return _TextoNivel1
        End Get
        Set(value As String)
            _TextoNivel1 = value
        End Set
    End Property
    Property TextoNivel2 As String
        Get
            Return _TextoNivel2
        End Get
        Set(value As String)
            _TextoNivel2 = value
        End Set
    End Property
    Property TextoNivel3 As String
        Get
            Return _TextoNivel3
        End Get
        Set(value As String)
            _TextoNivel3 = value
        End Set
    End Property
    Property TextoNivel4 As String
        Get
            Return _TextoNivel4
        End Get
        Set(value As String)
            _TextoNivel4 = value
        End Set
    End Property
    Property TextoNivel5 As String
        Get
            Return _TextoNivel5
        End Get
        Set(value As String)
            _TextoNivel5 = value
        End Set
    End Property
    Property TextoNivel6 As String
        Get
            Return _TextoNivel6
        End Get
        Set(value As String)
            _TextoNivel6 = value
        End Set
    End Property
    Property TextoNivel7 As String
        Get
            Return _TextoNivel7
        End Get
        Set(value As String)
            _TextoNivel7 = value
        End Set
    End Property
    ''' <summary>
    ''' TextoNivel8 completes the eight text fields. Its constant is "TextoNivel8", the same as the
    ''' property name.
    ''' </summary>
    Property TextoNivel8 As String
        Get
            Return _TextoNivel8
        End Get
        Set(value As String)
            _TextoNivel8 = value
        End Set
    End Property

    ''' <summary>
    ''' CveCtaEquivalencia is free text and is not checked against CveCtaContable or any other
    ''' account key.
    ''' </summary>
    Property CveCtaEquivalencia As String
        Get
            Return _CveCtaEquivalencia
        End Get
        Set(value As String)
            _CveCtaEquivalencia = value
        End Set
    End Property

    ''' <summary>
    ''' Tax-authority grouping code, held as free text. This class does not check its format or
    ''' length.
    ''' </summary>
    Property CodAgrupacionSAT As String
        Get
            Return _CodAgrupacionSAT
        End Get
        Set(value As String)
            _CodAgrupacionSAT = value
        End Set
    End Property

    ''' <summary>
    ''' Tax-authority bank code, also free text with no format check here.
    ''' </summary>
    Property CodigoBancoSAT As String
        Get
            Return _CodigoBancoSAT
        End Get
        Set(value As String)
            _CodigoBancoSAT = value
        End Set
    End Property

    ''' <summary>
    ''' CtaBeneficiario is stored as given, with no format or length validation.
    ''' </summary>
    Property CtaBeneficiario As String
        Get
            Return _CtaBeneficiario
        End Get
        Set(value As String)
            _CtaBeneficiario = value
        End Set
    End Property

    ''' <summary>
    ''' EsDolares and TipoMoneda are independent. For example, EsDolares = True together with
    ''' TipoMoneda = 0 is accepted without complaint. A new instance reports False.
    ''' </summary>
    Property EsDolares As Boolean
        Get
            Return _EsDolares
        End Get
        Set(value As Boolean)
            _EsDolares = value
        End Set
    End Property

    ''' <summary>
    ''' CveCtaComplementaria is not compared with CveCtaContable, so an account may name itself as
    ''' its complement.
    ''' </summary>
    Property CveCtaComplementaria As String
        Get
            Return _CveCtaComplementaria
        End Get
        Set(value As String)
            _CveCtaComplementaria = value
        End Set
    End Property

    ''' <summary>
    ''' Column names for this class. Only the properties listed have a constant. CveTipoInf,
    ''' Naturaleza, EsColectiva, Estatus, FueUtilizada, CtaDepartamento, Plazo, EsCtaBanco,
    ''' TipoMoneda, Nivel, EsExcento, CveFlujo and CveCtaCorporativa have none here.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Same "num_doc" column name as Id in the contact-user and currency classes.
        ''' </summary>
        Public Const Id As String = "num_doc"
        ''' <summary>
        ''' These are Const literals, so assemblies that use them copy the string when they compile,
        ''' and a change here reaches them only after they are rebuilt. The literals are not tied to
        ''' the property names, so renaming a property leaves its constant unchanged.
        ''' </summary>
        Public Const CveCtaContable As String = "CveCtaContable"
        'DESCRIPCION
        Public Const Descripcion As String = "Descripcion"
        ''' <summary>
        ''' TipoCuenta and NivelSum are the only Short properties with a column constant. The other
        ''' Short properties have no name here.
        ''' </summary>
        Public Const TipoCuenta As String = "TipoCuenta"
        Public Const NivelSum As String = "NivelSum"
        ''' <summary>
        ''' CategoriaCuenta is listed ahead of CveCtaEquivalencia here, an order that differs from
        ''' the field order above. Lookups by name do not depend on order.
        ''' </summary>
        Public Const CategoriaCuenta As String = "CategoriaCuenta"
        Public Const CveCtaEquivalencia As String = "CveCtaEquivalencia"
        Public Const CodAgrupacionSAT As String = "CodAgrupacionSAT"
        Public Const CodigoBancoSAT As String = "CodigoBancoSAT"
        Public Const CtaBeneficiario As String = "CtaBeneficiario"
        Public Const IdCuentaPadre As String = "IdCuentaPadre"
        ''' <summary>
        ''' Nivel1 to Nivel8 and TextoNivel1 to TextoNivel8 each map to a column of identical
        ''' spelling. For example, FieldNames.Nivel3 is "Nivel3".
        ''' </summary>
        Public Const Nivel1 As String = "Nivel1"
        Public Const Nivel2 As String = "Nivel2"
        Public Const Nivel3 As String = "Nivel3"
        Public Const Nivel4 As String = "Nivel4"
        Public Const Nivel5 As String = "Nivel5"
        Public Const Nivel6 As String = "Nivel6"
        Public Const Nivel7 As String = "Nivel7"
        Public Const Nivel8 As String = "Nivel8"
        Public Const TextoNivel1 As String = "TextoNivel1"
        Public Const TextoNivel2 As String = "TextoNivel2"
        Public Const TextoNivel3 As String = "TextoNivel3"
        Public Const TextoNivel4 As String = "TextoNivel4"
        Public Const TextoNivel5 As String = "TextoNivel5"
        Public Const TextoNivel6 As String = "TextoNivel6"
        Public Const TextoNivel7 As String = "TextoNivel7"
        Public Const TextoNivel8 As String = "TextoNivel8"

        ''' <summary>
        ''' EsDolares is the one Boolean property with a column constant here.
        ''' </summary>
        Public Const EsDolares As String = "EsDolares"
        ''' <summary>
        ''' CveCtaComplementaria is the last constant. A new property needs its own constant added
        ''' here by hand, because nothing generates them.
        ''' </summary>
        Public Const CveCtaComplementaria As String = "CveCtaComplementaria"


    End Class
End Class
End Namespace
