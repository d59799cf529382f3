Namespace eBook.EntityObjects.DefaultBooks
''' <summary>
''' One movement (line) of an accounting policy (póliza) with the policy data it repeats.
''' </summary>
Public Class CLS_PolizaInfo
    Public Property Id As Integer
    Public Property IdCapturaContable As Integer
    ''' <summary>
    ''' FolioPoliza is an Integer, while NumPoliza and versPoliza below are free text.
    ''' </summary>
    Public Property FolioPoliza As Integer
    ''' <summary>
    ''' None of the string properties has an initializer, so each stays Nothing until assigned.
    ''' Compare this with the String.Empty defaults in the other entity classes.
    ''' </summary>
    Public Property NumPoliza As String
    Public Property versPoliza As String
    Public Property ReferPoliza As String
    ''' <summary>
    ''' Date is a value type, so an unset date holds Date.MinValue rather than Nothing.
    ''' </summary>
    Public Property FechaPoliza As Date
    Public Property MesProceso As Integer
    Public Property AnioProceso As Integer
    Public Property MesSinfExport As Integer
    Public Property CveEmpresa As String
    Public Property CveBusqueda1 As String
    Public Property CveBusqueda2 As String
    Public Property Estatus As String
    Public Property EstatusDet As String
    Public Property CveCtaContable As String
    Public Property DescripCuenta As String
    Public Property CveDepartamento As String
    Public Property CveFlujo As String
    Public Property TipoMovimiento As String
    Public Property SerieReferencia As String
    Public Property NumReferencia As String
    Public Property ReferenciaMovto As String
    Public Property FechaMovto As Date
    Public Property FechaDocumento As Date
    ''' <summary>
    ''' Cargo and Credito are separate Decimal amounts that both start at 0, so a movement has its
    ''' amount on one side only when the other side is left at 0.
    ''' </summary>
    Public Property Cargo As Decimal
    Public Property Credito As Decimal
    Public Property Moneda As String
    ''' <summary>
    ''' Paridad is a String, unlike the Decimal amounts, so using it as a number requires parsing
    ''' it.
    ''' </summary>
    Public Property Paridad As String
    Public Property RFCxml As String
    Public Property UUIDxml As String
    ''' <summary>
    ''' MontoXML is kept apart from Cargo and Credito and is not derived from them in this class.
    ''' </summary>
    Public Property MontoXML As Decimal
    Public Property IdGrupoXMLs As Integer
    Public Property INV_TipoDoc As Integer
    Public Property INV_NoDoc As Integer
    Public Property INV_IdSupplier As Integer
    Public Property IdGuardata As Integer
    Public Property IdProcesoImportacion As Integer
    Public Property CopaConceptoServicio As String
End Class
End Namespace
