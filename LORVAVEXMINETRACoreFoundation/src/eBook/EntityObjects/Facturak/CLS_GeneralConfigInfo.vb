' Holds the general invoicing configuration as one mutable object. The constructor fills most
' properties with fixed defaults, and callers then read or overwrite them through plain
' auto-properties. The nested FieldName class supplies one string key per property, so code that
' moves values between this object and a named-field source can avoid literal strings. The nested
' enums define the numeric values for the enum-typed properties and for several Int32 properties
' whose numbers line up with them. No validation happens here, so any value assigned is kept as
' given.
Imports LORVAVEX.EVRERA

Namespace eBook.EntityObjects.Facturak
Public Class CLS_GeneralConfigInfo

#Region " Construcción de la clase "
    ''' <summary>
    ''' Properties not assigned here keep language defaults. Id, IdVistaFacturasFijas,
    ''' IdGuardataProject, ImportProcessSortBy, IdProjectHistorial and IdSINFProject start at 0.
    ''' FechaContabilizacion, IsAutoSendAcuse and CierreDiarioActivo start at False, and
    ''' PSECFDIconsultas starts at the 0 member of ePSECFDI.
    ''' </summary>
    Public Sub New()
        Me.ValidarSoloEnSAT = True
        ' New instances start at the 0 member of eCFDVersion, the lowest listed value, not the
        ' highest (4).
        Me.CFDVersion = eCFDVersion.Version_2_CFD_2010
        Me.MostrarFhaGenerarCFD = False
        Me.ModoAgenciasAuto = False
        ' PSECFDI is set explicitly to the 0 member, which is the value PSECFDIconsultas gets
        ' implicitly, so both start equal until one is changed.
        Me.PSECFDI = ePSECFDI.Edicom
        Me.CFDIEnProduccion = False
        Me.UserName = "UserName"
        Me.Password = "Password"
        ' Both import directories are computed from Environment.CurrentDirectory at construction,
        ' so they start as the same path: an Importados subfolder of the working directory at that
        ' moment. A later change of working directory does not update them.
        Me.ImportedDirectory = IO.Path.Combine(Environment.CurrentDirectory, "Importados")
        Me.ImportInputDirectory = IO.Path.Combine(Environment.CurrentDirectory, "Importados")
        Me.OldDaysAllowedForImport = 30
        Me.AllowImportUnauthorized = False
        Me.ImportCFDIdentity = False
        Me.SendCFDIToMinetra = True
        ' This is Int32 rather than eImportProcessPrefacturas. 0 equals that enum's Ninguno
        ' member, and any other integer is accepted, even one with no matching member.
        Me.ImportProcessPrefacturas = 0
        Me.ValidateforWebService = True
        ' Defaults to two decimal places; as an Int32 it accepts negative or very large values
        ' without complaint.
        Me.NoDecimalesCFD = 2
        ' IdIntegrador and the four Konesh_ properties start as whatever Funciones.Codifica_
        ' returns for fixed text. The call runs once per new instance, so if it throws,
        ' construction fails.
        Me.IdIntegrador = Funciones.Codifica_("RapiddexIdIntegrador")
        Me.ValidateXMLforWebService = True
        Me.HideExchangeRateXML = False
        ' Every String property is assigned in this constructor, none to Nothing, so code reading
        ' a fresh instance can call string members on any of them.
        Me.RegimenFiscal = String.Empty
        Me.Konesh_cuenta = Funciones.Codifica_("KoneshCuenta")
        Me.Konesh_token = Funciones.Codifica_("ConeshToken")
        Me.Konesh_usuario = Funciones.Codifica_("KoneshUser")
        Me.Konesh_password = Funciones.Codifica_("KoneshPass")
        Me.CxCContabilizaAutomatica = False
        Me.SavePDFInDB = False
        Me.FieldsOperation = String.Empty
        Me.IsDigitalizadorFacturak = False
        Me.IsDigitalizadorValidaNET = False
        Me.FormatOutputName = String.Empty
        Me.IsAutomaticSending2Guardata = False
        Me.IsPDFRequired = False
        Me.SeEnviaAlGenerar = False
        Me.SeImprimeAlGenerar = False
        Me.ConservaNombreOriginal = False
        Me.SeEnviaCC = False
        Me.ValInterna = String.Empty
        Me.ValidarSoloEnSAT = True
        Me.CuentaPagoDefault = String.Empty
        Me.ValListas = String.Empty
        Me.FeedBackProcess = eFeedBackProcessValNet.None
        Me.SerieNCAnticipo = String.Empty
        Me.AppendTaxAlways = True
        Me.GenericPDF = False
        ' 0 is the value of CxC_FacturakStandard in eCxC_IdProcesoDeContabilizacion, but the
        ' property is Int32, so the two are linked by number only.
        Me.idCxCProcesoDeContabilizacion = 0
        Me.SeriePAGDefault = "PAG"
        Me.TipoPagoClientes = eTipoClientePago.DefaultC
        Me.CorreosPago = String.Empty
        Me.CuentasPropinas = String.Empty
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' The constructor does not set this, so it stays 0 until assigned; its FieldName key is
    ''' num_doc, not Id.
    ''' </summary>
    Public Property Id As Int32
    Public Property CFDVersion As eCFDVersion
    Public Property FechaContabilizacion As Boolean
    Public Property MostrarFhaGenerarCFD As Boolean
    Public Property ModoAgenciasAuto As Boolean
    Public Property PSECFDI As ePSECFDI
    Public Property UserName As String
    Public Property Password As String
    Public Property CFDIEnProduccion As Boolean
    Public Property ImportedDirectory As String
    Public Property OldDaysAllowedForImport As Int32
    Public Property AllowImportUnauthorized As Boolean
    Public Property ImportCFDIdentity As Boolean
    Public Property SendCFDIToMinetra As Boolean
    Public Property ImportProcessPrefacturas As Int32
    Public Property ImportInputDirectory As String
    Public Property ValidateforWebService As Boolean
    Public Property ValidateXMLforWebService As Boolean
    Public Property CxCContabilizaAutomatica As Boolean
    Public Property NoDecimalesCFD As Int32
    Public Property HideExchangeRateXML As Boolean
    Public Property IdIntegrador As String
    Public Property RegimenFiscal As String
    Public Property Konesh_cuenta As String
    Public Property Konesh_token As String
    Public Property Konesh_usuario As String
    Public Property Konesh_password As String
    Public Property IdVistaFacturasFijas As Int32
    Public Property IdGuardataProject As Int32
    Public Property IsDigitalizadorFacturak As Boolean
    Public Property IsDigitalizadorValidaNET As Boolean
    Public Property IsAutomaticSending2Guardata As Boolean
    ''' <summary>
    ''' This Int32 is left at 0, which equals the RFC member of eImportProcessSortBy.
    ''' </summary>
    Public Property ImportProcessSortBy As Int32
    Public Property SavePDFInDB As Boolean
    Public Property FieldsOperation As String
    Public Property IsPDFRequired As Boolean
    Public Property FormatOutputName As String
    Public Property IsAutoSendAcuse As Boolean
    Public Property SeEnviaAlGenerar As Boolean
    Public Property SeImprimeAlGenerar As Boolean
    Public Property CierreDiarioActivo As Boolean
    Public Property IdProjectHistorial As Int32
    Public Property ConservaNombreOriginal As Boolean

    Public Property SeEnviaCC As Boolean
    Public Property ValInterna As String
    Public Property ValidarSoloEnSAT As Boolean
    Public Property IdSINFProject As Int32

    Public Property CuentaPagoDefault As String
    Public Property ValListas As String
    Public Property FeedBackProcess As CLS_GeneralConfigInfo.eFeedBackProcessValNet
    Public Property SerieNCAnticipo As String
    Public Property AppendTaxAlways As Boolean
    Public Property GenericPDF As Boolean
    Public Property idCxCProcesoDeContabilizacion As Int32
    Public Property SeriePAGDefault As String
    Public Property TipoPagoClientes As CLS_GeneralConfigInfo.eTipoClientePago
    Public Property CorreosPago As String
    Public Property PSECFDIconsultas As ePSECFDI
    ''' <summary>
    ''' Nested between the properties, so outside code names it
    ''' CLS_GeneralConfigInfo.eTipoClientePago; its members carry explicit values 0 to 2.
    ''' </summary>
    Public Enum eTipoClientePago
        DefaultC = 0
        OASIS = 1

        HoteleroGenerico = 2
    End Enum
    Public Property CuentasPropinas As String
#End Region

#Region " Clases públicas de utilería (FieldNames, etc)  "
    ''' <summary>
    ''' Most keys equal the property name, with three exceptions: Id is keyed as num_doc,
    ''' MostrarFhaGenerarCFD as FhaGenerarCFD and ModoAgenciasAuto as AgenciasAuto. Code that
    ''' derives keys from property names would get these three wrong.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const CFDVersion As String = "CFDVersion"
        Public Const MostrarFhaGenerarCFD As String = "FhaGenerarCFD"
        Public Const FechaContabilizacion As String = "FechaContabilizacion"
        Public Const ModoAgenciasAuto As String = "AgenciasAuto"
        Public Const PSECFDI As String = "PSECFDI"
        Public Const CFDIEnProduccion As String = "CFDIEnProduccion"
        Public Const UserName As String = "UserName"
        Public Const Password As String = "Password"
        Public Const ImportedDirectory As String = "ImportedDirectory"
        Public Const OldDaysAllowedForImport As String = "OldDaysAllowedForImport"
        Public Const AllowImportUnauthorized As String = "AllowImportUnauthorized"
        Public Const ImportCFDIdentity As String = "ImportCFDIdentity"
        Public Const SendCFDIToMinetra As String = "SendCFDIToMinetra"
        Public Const ImportProcessPrefacturas As String = "ImportProcessPrefacturas"
        Public Const ImportInputDirectory As String = "ImportInputDirectory"
        Public Const ValidateforWebService As String = "ValidateforWebService"
        Public Const NoDecimalesCFD As String = "NoDecimalesCFD"
        Public Const IdIntegrador As String = "IdIntegrador"
        Public Const ValidateXMLforWebService As String = "ValidateXMLforWebService"
        Public Const CxCContabilizaAutomatica As String = "CxCContabilizaAutomatica"
        Public Const HideExchangeRateXML As String = "HideExchangeRateXML"
        Public Const RegimenFiscal As String = "RegimenFiscal"
        Public Const Konesh_cuenta As String = "Konesh_cuenta"
        Public Const Konesh_token As String = "Konesh_token"
        Public Const Konesh_usuario As String = "Konesh_usuario"
        Public Const Konesh_password As String = "Konesh_password"
        Public Const IdVistaFacturasFijas As String = "IdVistaFacturasFijas"
        Public Const IdGuardataProject As String = "IdGuardataProject"
        Public Const IsDigitalizadorFacturak As String = "IsDigitalizadorFacturak"
        Public Const IsDigitalizadorValidaNET As String = "IsDigitalizadorValidaNET"
        Public Const IsAutomaticSending2Guardata As String = "IsAutomaticSending2Guardata"
        Public Const ImportProcessSortBy As String = "ImportProcessSortBy"
        Public Const SavePDFInDB As String = "SavePDFInDB"
        Public Const FieldsOperation As String = "FieldsOperation"
        Public Const IsPDFRequired As String = "IsPDFRequired"
        Public Const FormatOutputName As String = "FormatOutputName"
        Public Const IsAutoSendAcuse As String = "IsAutoSendAcuse"
        Public Const SeEnviaAlGenerar As String = "SeEnviaAlGenerar"
        Public Const SeImprimeAlGenerar As String = "SeImprimeAlGenerar"
        Public Const IdProjectHistorial As String = "IdProjectHistorial"
        Public Const CierreDiarioActivo As String = "CierreDiarioActivo"
        Public Const ConservaNombreOriginal As String = "ConservaNombreOriginal"
        Public Const SeEnviaCC As String = "SeEnviaCC"
        Public Const ValInterna As String = "ValInterna"
        Public Const ValidarSoloEnSAT As String = "ValidarSoloEnSAT"
        Public Const IdSINFProject As String = "IdSINFProject"
        Public Const CuentaPagoDefault As String = "CuentaPagoDefault"
        Public Const ValListas As String = "ValListas"
        ''' <summary>
        ''' The constant's casing differs from the property's, but Visual Basic names are
        ''' case-insensitive. FieldName.FeedBackProcess therefore resolves here and yields the
        ''' string FeedBackProcess.
        ''' </summary>
        Public Const feedBackprocess As String = "FeedBackProcess"
        Public Const SerieNCAnticipo As String = "SerieNCAnticipo"
        Public Const AppendTaxAlways As String = "AppendTaxAlways"
        Public Const GenericPDF As String = "GenericPDF"
        Public Const idCxCProcesoDeContabilizacion As String = "idCxCProcesoDeContabilizacion"
        Public Const SeriePAGDefault As String = "SeriePAGDefault"
        Public Const TipoPagoClientes As String = "TipoPagoClientes"
        Public Const CorreosPago As String = "CorreosPago"
        Public Const PSECFDIconsultas As String = "PSECFDIconsultas"
        Public Const CuentasPropinas As String = "CuentasPropinas"
    End Class
#End Region

#Region " Enumerativos "
    ''' <summary>
    ''' The constructor's default relies on member 0. Because members carry explicit numbers, a new
    ''' member needs a new number; renumbering would change what existing integer values map to.
    ''' </summary>
    Public Enum eCFDVersion
        Version_2_CFD_2010 = 0
        Version_3_CFDI_PAC = 1
        Version_2_2_CFD_2012 = 2
        Version_3_2_CFDI_PAC_2012 = 3
        Version_3_3_CFDI_PAC_2017 = 4
    End Enum

    ''' <summary>
    ''' No property in this class has this enum type, so converting idCxCProcesoDeContabilizacion to
    ''' or from it takes an explicit cast.
    ''' </summary>
    Public Enum eCxC_IdProcesoDeContabilizacion
        CxC_FacturakStandard = 0
        CxC_AsientoAldevia = 1
        CxC_AsientoDorlaTix = 2
    End Enum

    Public Enum eFeedBackProcessValNet
        None = 0
        ValidaNet_To_MsDynamicsGP = 1
    End Enum

    Public Enum eImportProcessPrefacturas
        Ninguno = 0
        Excel = 1
        Hampton_OnQ = 2
        Micros_POS = 3
        Navision_XML = 4
    End Enum

    ''' <summary>
    ''' This enum is also not used as a property type. ImportProcessSortBy is Int32, and its values
    ''' 0 through 3 reach these members only by cast.
    ''' </summary>
    Public Enum eImportProcessSortBy
        RFC = 0
        RazonSocial = 1
        AñoMes = 2
        Año = 3
    End Enum

    ''' <summary>
    ''' This is the type of both PSECFDI and PSECFDIconsultas, and member 0 is the starting value of
    ''' each.
    ''' </summary>
    Public Enum ePSECFDI
        Edicom = 0
        Konesh = 1
        Ecodex = 2
        SolucionFactible = 3
        ComercioDigital = 4
        FacturaInteligente = 5
        FactureHoy = 6
        InvoiceOne = 7
        FvF = 8
    End Enum
#End Region

End Class

End Namespace
