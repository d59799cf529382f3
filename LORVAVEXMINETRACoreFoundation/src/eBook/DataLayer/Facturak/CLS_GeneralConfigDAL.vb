' Loads the one general-configuration row for electronic invoicing into a CLS_GeneralConfigInfo.
' At construction, the connection string comes from the global system configuration, and every
' lookup and query in the class reuses it. The name of the table that stores the configuration is
' not fixed: it is found at runtime from the BookName constant through CLS_MAESTRA. The first row
' of that table is then copied onto the info object column by column. A caller can pass in an
' object that is already filled, and its values survive wherever a column is null, except for
' fields that are always overwritten or that get a default. The parameterless overload presets
' PSECFDI and then delegates to the main overload.
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.EVRERA


Namespace eBook.DataLayer.Facturak

    Public Class CLS_GeneralConfigDAL

#Region "Properties"
        ''' <summary>
        ''' Key used for two lookups: the header table name through CLS_MAESTRA and the book id
        ''' through CLS_Conf_Bloq. Changing it redirects both lookups.
        ''' </summary>
        Public Const BookName As String = "eFact_GralConfig"

        ''' <summary>
        ''' Stays Nothing when the global configuration is missing or its system connection string
        ''' is empty. Every lookup and query in this class then receives that Nothing unless a
        ''' caller assigns a value first.
        ''' </summary>
        Public Property ConnectionString() As String

#End Region

#Region "Constructors"
        ''' <summary>
        ''' Takes the connection string only when both checks pass. Otherwise the property is left
        ''' for the caller to set before any read.
        ''' </summary>
        Sub New()
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub


#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Starts from a new info object with PSECFDI preset to FvF. That value is what callers get
        ''' when ID_PSECFDI is null or the table has no rows.
        ''' </summary>
        Public Function GetGeneralConfiguracion() As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo

            Return Me.GetGeneralConfiguracion(New CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo() With {.PSECFDI = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FvF})

        End Function
        ''' <summary>
        ''' Builds a new transactional command on the current ConnectionString each time it is
        ''' called. Callers that need one shared transaction must keep the instance they received
        ''' rather than calling again.
        ''' </summary>
        Public Function getTransaction()
            Return New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(Me.ConnectionString)

        End Function
        ''' <summary>
        ''' Fills the object passed in and returns that same instance. If the configuration table is
        ''' empty, the object comes back unchanged. If the table name cannot be resolved, an
        ''' exception is thrown before any data is read.
        ''' </summary>
        Public Function GetGeneralConfiguracion(ByVal GeneralConfiguracionInfo As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo) As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
            Try
                Dim rowCLS_GeneralConfig As DataRow
                With GeneralConfiguracionInfo

                    Dim SQLHeaderTableName As String
                    Dim HeaderTableName As String

                    ' The lookup object gets this class's connection string explicitly, so the
                    ' table name is resolved against the same database that is queried afterwards.
                    SQLHeaderTableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(CoreFoundation.eBOOK.DataLayer.Facturak.CLS_GeneralConfigDAL.BookName)

                    HeaderTableName = SQLHeaderTableName

                    Dim EqualsCFDVersion As Boolean
                    ' True when the lookup returned Nothing or an empty name. In that case the
                    ' method throws instead of building a query against a table name it does not
                    ' have.
                    EqualsCFDVersion = String.IsNullOrEmpty(HeaderTableName)

                    If (EqualsCFDVersion) Then
                        Throw New System.Exception("No se encontró el nombre de la tabla donde se almacena la configuración.")
                    Else
                        ' Reads the whole table, but only the first row is mapped. Any further
                        ' rows are ignored, and the order they come back in is the database's own.
                        Dim ObtenerDatosConfiguracionGeneral As String = String.Format("select * from {0}", HeaderTableName)
                        Dim dtConfiguracionMAESTRA As DataTable
                        dtConfiguracionMAESTRA = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(ObtenerDatosConfiguracionGeneral, Me.ConnectionString)
                        If Not dtConfiguracionMAESTRA Is Nothing And dtConfiguracionMAESTRA.Rows.Count > 0 Then
                            rowCLS_GeneralConfig = dtConfiguracionMAESTRA.Rows(0)
                            ' ID_CONFIG is copied without a null check, unlike most columns below.
                            .Id = rowCLS_GeneralConfig("ID_CONFIG")

                            Dim rowCLS_GeneralConfigIsNotDBNull As Boolean
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("SPECIFICATION_VERSION"))

                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .CFDVersion = rowCLS_GeneralConfig("SPECIFICATION_VERSION")
                            End If
                            ' Two-way flag. It is True only when the column is non-null and equals
                            ' 1, and False for null, 0 or any other number (2 gives False). It
                            ' replaces whatever value the caller preset.
                            .MostrarFhaGenerarCFD = IIf(Not IsDBNull(rowCLS_GeneralConfig("MOSTRARFHAGENERARCFD")) AndAlso rowCLS_GeneralConfig("MOSTRARFHAGENERARCFD") = 1, True, False)

                            Dim FechaContagilizacion As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
                            ' A book id of zero means no book is registered under BookName. In
                            ' that case the posting-date flag below is skipped and keeps its
                            ' incoming value.
                            Dim SQLBookId As Integer = FechaContagilizacion.GetBookId(CoreFoundation.eBOOK.DataLayer.Facturak.CLS_GeneralConfigDAL.BookName)

                            Dim HedearDatasetConfiguracionGeneral As CoreFoundation.eBOOK.DataLayer.Datasets.CLS_BookDataset = Nothing
                            Dim Equals_SQLBookId As Boolean
                            Equals_SQLBookId = SQLBookId <> 0
                            If (Equals_SQLBookId) Then
                                ' The book dataset is built only to inspect its header table's
                                ' columns. CHKFECONTABILIZACION is read from the row only when
                                ' that column exists there, so a schema without it does not cause
                                ' a missing-column error on the row access.
                                HedearDatasetConfiguracionGeneral = New CoreFoundation.eBOOK.DataLayer.Datasets.CLS_BookDataset(CoreFoundation.eBOOK.DataLayer.Facturak.CLS_GeneralConfigDAL.BookName, String.Empty)
                                Dim Conteneindo_Columna_ChkFechaContabilizacion As Boolean
                                Conteneindo_Columna_ChkFechaContabilizacion = HedearDatasetConfiguracionGeneral.HeaderTable.Columns.Contains("CHKFECONTABILIZACION")
                                If (Conteneindo_Columna_ChkFechaContabilizacion) Then
                                    .FechaContabilizacion = IIf(Not IsDBNull(rowCLS_GeneralConfig("CHKFECONTABILIZACION")) AndAlso rowCLS_GeneralConfig("CHKFECONTABILIZACION") = 1, True, False)
                                End If
                            End If
                            ' Same two-way rule as MostrarFhaGenerarCFD: 1 gives True, and null or
                            ' any other value gives False.
                            .ModoAgenciasAuto = IIf(Not IsDBNull(rowCLS_GeneralConfig("MODOAGENCIASAUTO")) AndAlso rowCLS_GeneralConfig("MODOAGENCIASAUTO") = 1, True, False)
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ID_PSECFDI"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                ' Replaces the preset from the parameterless overload only when
                                ' the column holds a value. A null ID_PSECFDI keeps FvF or
                                ' whatever the caller supplied.
                                .PSECFDI = rowCLS_GeneralConfig("ID_PSECFDI")
                            End If

                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("EN_PRODUCCION"))
                            ' One-way flag. A 1 sets True, but 0 or null never sets False, so a
                            ' preset True survives a stored 0.
                            If (rowCLS_GeneralConfigIsNotDBNull) AndAlso rowCLS_GeneralConfig("EN_PRODUCCION") = 1 Then
                                .CFDIEnProduccion = True
                            End If

                            ' Calling ToString on DBNull yields an empty string, so these text
                            ' fields become "" when the column is null. Values are trimmed of
                            ' surrounding spaces.
                            .UserName = rowCLS_GeneralConfig("USUARIO").ToString.Trim
                            .Password = rowCLS_GeneralConfig("PASSWORDCFDI").ToString.Trim
                            .ImportedDirectory = rowCLS_GeneralConfig("DIRECTORIOIMPORTADOS").ToString.Trim
                            .ImportInputDirectory = rowCLS_GeneralConfig("DIRECTORIOENTRADA").ToString.Trim
                            ' Numeric and other settings like this one are assigned only when
                            ' non-null, so the incoming defaults stand for null columns.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("DIASMAXIMOSIMPORTACION"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .OldDaysAllowedForImport = rowCLS_GeneralConfig("DIASMAXIMOSIMPORTACION")
                            End If
                            ' The flag variable is reused here to mean "non-null and equals 1". A
                            ' 1 switches AllowImportUnauthorized on; any other value leaves it as
                            ' it was.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ALLOWIMPNOAUTORIZADAS")) AndAlso rowCLS_GeneralConfig("ALLOWIMPNOAUTORIZADAS") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .AllowImportUnauthorized = True
                            End If
                            ' Same one-way rule: only a stored 1 changes ImportCFDIdentity, and
                            ' only to True.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("FACTURA_IDENTIDAD")) AndAlso rowCLS_GeneralConfig("FACTURA_IDENTIDAD") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ImportCFDIdentity = True
                            End If
                            ' Unlike the one-way flags, a non-null value sets SendCFDIToMinetra
                            ' either way: 1 gives True, anything else gives False. Null leaves it
                            ' as it was.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ENVIACOMPROBANTESCFDI"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SendCFDIToMinetra = IIf(rowCLS_GeneralConfig("ENVIACOMPROBANTESCFDI") = 1, True, False)
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("PROCIMPREFACTURAS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ImportProcessPrefacturas = rowCLS_GeneralConfig("PROCIMPREFACTURAS")
                            End If
                            ' Inverted one-way rule. Only an explicit 0 turns
                            ' ValidateforWebService off; null or 1 keep its existing value.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("VALIDARCFD")) AndAlso rowCLS_GeneralConfig("VALIDARCFD") = 0
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ValidateforWebService = False
                            End If
                            ' The decimal limit is copied raw when present, so the property's type
                            ' decides how the stored number is converted.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("MAXDECIMALESINCFDI"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .NoDecimalesCFD = rowCLS_GeneralConfig("MAXDECIMALESINCFDI")
                            End If
                            .RegimenFiscal = rowCLS_GeneralConfig("REGIMEN_FISCAL").ToString.Trim
                            ' Same inverted rule as VALIDARCFD: only a stored 0 sets
                            ' ValidateXMLforWebService to False.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CFD_SIN_VALIDARXMLENWEB")) AndAlso rowCLS_GeneralConfig("CFD_SIN_VALIDARXMLENWEB") = 0
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ValidateXMLforWebService = False
                            End If
                            ' One-way flags follow for automatic posting and for hiding the
                            ' exchange rate. Only a stored 1 sets each of them True.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CONTABILIZACXC_AUTOMATICA")) AndAlso rowCLS_GeneralConfig("CONTABILIZACXC_AUTOMATICA") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .CxCContabilizaAutomatica = True
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("OCULTAR_XML_TIPO_DE_CAMBIO")) AndAlso rowCLS_GeneralConfig("OCULTAR_XML_TIPO_DE_CAMBIO") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .HideExchangeRateXML = True
                            End If
                            ' Text settings are read with ToString.Trim, so a null column becomes
                            ' an empty string rather than leaving the preset in place.
                            .IdIntegrador = rowCLS_GeneralConfig("IDINTEGRADOR").ToString.Trim
                            .Konesh_token = rowCLS_GeneralConfig("KONESH_TOKEN").ToString.Trim
                            .Konesh_cuenta = rowCLS_GeneralConfig("KONESH_CUENTA").ToString.Trim
                            .Konesh_usuario = rowCLS_GeneralConfig("KONESH_USUARIO").ToString.Trim
                            .Konesh_password = rowCLS_GeneralConfig("KONESH_PASSWORD").ToString.Trim
                            ' Identifier columns are assigned only when non-null, so a missing id
                            ' keeps the caller's value.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("IDVISTAFACTURASFIJAS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IdVistaFacturasFijas = rowCLS_GeneralConfig("IDVISTAFACTURASFIJAS")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ID_PROJECT_GUARDATA"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IdGuardataProject = rowCLS_GeneralConfig("ID_PROJECT_GUARDATA")
                            End If
                            ' One-way flag: a stored 1 turns automatic sending on, and anything
                            ' else leaves it untouched.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("AUTO_SEND_CFD_GUARDATA")) AndAlso rowCLS_GeneralConfig("AUTO_SEND_CFD_GUARDATA") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IsAutomaticSending2Guardata = True
                            End If

                            ' The two digitizer flags are independent one-way flags, so both can
                            ' end up True when both columns hold 1.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("DIGITALIZADOR_FACTURAK")) AndAlso rowCLS_GeneralConfig("DIGITALIZADOR_FACTURAK") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IsDigitalizadorFacturak = True
                            End If


                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("DIGITALIZADOR_VALIDANET")) AndAlso rowCLS_GeneralConfig("DIGITALIZADOR_VALIDANET") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IsDigitalizadorValidaNET = True
                            End If


                            ' From here on, most columns are copied raw when non-null, without
                            ' comparing them to 1. Their meaning depends on the target property's
                            ' type.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ORDEN_PROC_IMPORTADOS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ImportProcessSortBy = rowCLS_GeneralConfig("ORDEN_PROC_IMPORTADOS")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("GUARDAR_PDF_EN_DB"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SavePDFInDB = rowCLS_GeneralConfig("GUARDAR_PDF_EN_DB")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CAMPOS_OPERACION_TXTOUT"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .FieldsOperation = rowCLS_GeneralConfig("CAMPOS_OPERACION_TXTOUT")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ES_REQUERIDO_PDF")) AndAlso rowCLS_GeneralConfig("ES_REQUERIDO_PDF") = 1
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IsPDFRequired = True
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("FORMATO_NOMBRE_TXTOUT"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .FormatOutputName = rowCLS_GeneralConfig("FORMATO_NOMBRE_TXTOUT")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ENVIO_AUTO_ACUSES"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IsAutoSendAcuse = rowCLS_GeneralConfig("ENVIO_AUTO_ACUSES")
                            End If
                            'Cuentas por Pagar
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("SE_ENVIA_AL_GENERAR"))
                            ' This group of settings reads raw values only when non-null. Null
                            ' columns keep the caller's values.
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SeEnviaAlGenerar = rowCLS_GeneralConfig("SE_ENVIA_AL_GENERAR")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("SE_IMPRIME_AL_GENERAR"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SeImprimeAlGenerar = rowCLS_GeneralConfig("SE_IMPRIME_AL_GENERAR")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CIERRE_DIARIO"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .CierreDiarioActivo = rowCLS_GeneralConfig("CIERRE_DIARIO")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ID_PROJECT_HISTORIAL"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IdProjectHistorial = rowCLS_GeneralConfig("ID_PROJECT_HISTORIAL")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CONSERVA_NOMBRE_ORG"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ConservaNombreOriginal = rowCLS_GeneralConfig("CONSERVA_NOMBRE_ORG")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("SE_ENVIA_CC"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SeEnviaCC = rowCLS_GeneralConfig("SE_ENVIA_CC")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("VAL_INTERNA"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ValInterna = rowCLS_GeneralConfig("VAL_INTERNA")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("VAL_SOLO_SAT"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ValidarSoloEnSAT = rowCLS_GeneralConfig("VAL_SOLO_SAT")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ID_SINF_PROJECT"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .IdSINFProject = rowCLS_GeneralConfig("ID_SINF_PROJECT")
                            End If

                            ' Null becomes an empty string through ToString, so this default
                            ' account is never left at a caller's preset.
                            .CuentaPagoDefault = rowCLS_GeneralConfig("CTA_PAGO_DEFAULT").ToString.Trim

                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("VAL_LISTAS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .ValListas = rowCLS_GeneralConfig("VAL_LISTAS")
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("FEED_BACK_PROCESS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .FeedBackProcess = rowCLS_GeneralConfig("FEED_BACK_PROCESS")
                            End If
                            'Fin Cuentas por Pagar---
                            'Serie NC Anticipo
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("SERIE_NC_ANTICIPO"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SerieNCAnticipo = rowCLS_GeneralConfig("SERIE_NC_ANTICIPO")
                            End If
                            'Se agrego PARA CONFIGURAR EN OPERACION IMPUESTO PREDETERMINADO
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("PRECIO_MAS_IMPUESTO"))
                            ' A stored value is used as it is. A null forces True, so here a
                            ' caller's preset False is overwritten.
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .AppendTaxAlways = rowCLS_GeneralConfig("PRECIO_MAS_IMPUESTO")
                            Else
                                .AppendTaxAlways = True
                            End If
                            'Se agrego PARA CONFIGURAR EN OPERACIONE ENVIO DE PDF GENERICO
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ENVIO_PDF_GENERICO"))
                            ' Null forces False instead of keeping the caller's value, the
                            ' opposite default to AppendTaxAlways.
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .GenericPDF = rowCLS_GeneralConfig("ENVIO_PDF_GENERICO")
                            Else
                                .GenericPDF = False
                            End If
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ID_VISTAPROCCONT"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .idCxCProcesoDeContabilizacion = rowCLS_GeneralConfig("ID_VISTAPROCCONT")
                            End If

                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("SERIE_PAG_DEFAULT"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .SeriePAGDefault = rowCLS_GeneralConfig("SERIE_PAG_DEFAULT")
                            End If


                            ' This name is written in mixed case. DataRow column lookup falls back
                            ' to a case-insensitive match, so it still finds the column when the
                            ' database reports its name in another case.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("Tipo_clientes_pago"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .TipoPagoClientes = rowCLS_GeneralConfig("Tipo_clientes_pago")
                            End If

                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CORREOS_PAGO"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .CorreosPago = rowCLS_GeneralConfig("CORREOS_PAGO")
                            End If

                            ' A second PSECFDI setting with its own column, assigned only when
                            ' present and independent of ID_PSECFDI above.
                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("ID_PSECFDI_CONSULTAS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .PSECFDIconsultas = rowCLS_GeneralConfig("ID_PSECFDI_CONSULTAS")
                            End If

                            rowCLS_GeneralConfigIsNotDBNull = Not IsDBNull(rowCLS_GeneralConfig("CUENTAS_PROPINAS"))
                            If (rowCLS_GeneralConfigIsNotDBNull) Then
                                .CuentasPropinas = rowCLS_GeneralConfig("CUENTAS_PROPINAS")
                            End If

                        End If
                    End If
                End With

                ' Returns the instance that was passed in, now filled, not a copy.
                Return GeneralConfiguracionInfo
            Catch ex As System.Exception
                ' Rethrows any failure. Because the object is filled in place, the caller's object
                ' may already hold the values set before the error.
                Throw ex
            End Try
        End Function

#End Region

    End Class

End Namespace
