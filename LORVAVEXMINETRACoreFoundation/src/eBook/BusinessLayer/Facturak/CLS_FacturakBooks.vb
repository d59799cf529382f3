Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace eBook.BusinessLayer.Facturak
    ''' <summary>
    ''' General configuration of the invoices (eFact_GralConfig, one row): the internal book with the
    ''' columns eBook.DataLayer.Facturak.CLS_GeneralConfigDAL.GetGeneralConfiguracion reads (USUARIO is
    ''' the book's own column).
    ''' </summary>
    Public Class CLS_GeneralConfigBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Bound to the data layer's BookName constant, so the book and the reader of
        ''' eFact_GralConfig share one table name; because this is a Const, that member must itself
        ''' be a constant, and renaming it there renames the book here.
        ''' </summary>
        Public Const m_BookName As String = eBook.DataLayer.Facturak.CLS_GeneralConfigDAL.BookName
        Public Const m_BookDescription As String = "Configuración general de Facturak"
        ''' <summary>
        ''' FixedHeaderTable reports this value, True, instead of computing it.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' The instance property returns the shared constant, so code using the Const directly and
        ''' code going through IInternalBook get the same name.
        ''' </summary>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                ' The version is a literal, not a constant like the name and description.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Builds a new collection on each call from two name groups handed to BookFields: 18
            ' names in the first array and 40 in the second, 58 in all. BookFields decides what
            ' each group means, so moving a name between the arrays changes how that column is
            ' defined; spelling and case, as in Tipo_clientes_pago, are passed on as written.
            Return CLS_SinfCatalogBook.BookFields(
                New String() {"PASSWORDCFDI", "DIRECTORIOIMPORTADOS", "DIRECTORIOENTRADA", "REGIMEN_FISCAL", "IDINTEGRADOR", "KONESH_TOKEN", "KONESH_CUENTA",
                              "KONESH_USUARIO", "KONESH_PASSWORD", "CAMPOS_OPERACION_TXTOUT", "FORMATO_NOMBRE_TXTOUT", "VAL_INTERNA", "CTA_PAGO_DEFAULT",
                              "VAL_LISTAS", "SERIE_NC_ANTICIPO", "SERIE_PAG_DEFAULT", "CORREOS_PAGO", "CUENTAS_PROPINAS"},
                New String() {"ID_CONFIG", "SPECIFICATION_VERSION", "MOSTRARFHAGENERARCFD", "CHKFECONTABILIZACION", "MODOAGENCIASAUTO", "ID_PSECFDI",
                              "EN_PRODUCCION", "DIASMAXIMOSIMPORTACION", "ALLOWIMPNOAUTORIZADAS", "FACTURA_IDENTIDAD", "ENVIACOMPROBANTESCFDI",
                              "PROCIMPREFACTURAS", "VALIDARCFD", "MAXDECIMALESINCFDI", "CFD_SIN_VALIDARXMLENWEB", "CONTABILIZACXC_AUTOMATICA",
                              "OCULTAR_XML_TIPO_DE_CAMBIO", "IDVISTAFACTURASFIJAS", "ID_PROJECT_GUARDATA", "AUTO_SEND_CFD_GUARDATA",
                              "DIGITALIZADOR_FACTURAK", "DIGITALIZADOR_VALIDANET", "ORDEN_PROC_IMPORTADOS", "GUARDAR_PDF_EN_DB", "ES_REQUERIDO_PDF",
                              "ENVIO_AUTO_ACUSES", "SE_ENVIA_AL_GENERAR", "SE_IMPRIME_AL_GENERAR", "CIERRE_DIARIO", "ID_PROJECT_HISTORIAL",
                              "CONSERVA_NOMBRE_ORG", "SE_ENVIA_CC", "VAL_SOLO_SAT", "ID_SINF_PROJECT", "FEED_BACK_PROCESS", "PRECIO_MAS_IMPUESTO",
                              "ENVIO_PDF_GENERICO", "ID_VISTAPROCCONT", "Tipo_clientes_pago", "ID_PSECFDI_CONSULTAS"})
        End Function
    End Class

    ''' <summary>
    ''' Numbering series of the invoices (Series_0): the internal book CLS_SerieDAL reads (Id, Serie).
    ''' </summary>
    Public Class CLS_SerieBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Unlike the general configuration, this name is a literal, so it has to be kept equal by
        ''' hand to the table the series data layer reads.
        ''' </summary>
        Public Const m_BookName As String = "Series_0"
        Public Const m_BookDescription As String = "Series de facturación"
        Public Const m_FixedTableName As Boolean = True

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "1.0"
            End Get
        End Property

        ''' <summary>
        ''' As in the other two books, True comes from the class constant.
        ''' </summary>
        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Id is placed in the second group, as ID_CONFIG is for the general configuration, and
            ' Serie alone in the first.
            Return CLS_SinfCatalogBook.BookFields(New String() {"Serie"}, New String() {"Id"})
        End Function
    End Class

    ''' <summary>
    ''' Folio ranges and sections assigned to each series (Asignacion_0): the internal book
    ''' CLS_SerieDAL.GetSeriesPAG joins to Series_0 by its column serie.
    ''' </summary>
    Public Class CLS_AsignacionBook
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Also a literal; the lower-case serie column below is what ties each assignment row back
        ''' to a Series_0 row.
        ''' </summary>
        Public Const m_BookName As String = "Asignacion_0"
        Public Const m_BookDescription As String = "Asignación de folios de las series"
        Public Const m_FixedTableName As Boolean = True

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' Seccion goes in the first group; serie and Fin go in the second, the same group as
            ' Id in the series book. The name serie is lower case here, while the series book uses
            ' Serie.
            Return CLS_SinfCatalogBook.BookFields(New String() {"Seccion"}, New String() {"serie", "Fin"})
        End Function
    End Class
End Namespace
