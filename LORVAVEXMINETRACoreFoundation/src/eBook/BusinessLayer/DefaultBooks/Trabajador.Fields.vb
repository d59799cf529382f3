Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class Trabajador
        ' Columns of the workers book's template: the client columns the worker data access
        ' (CLS_TrabajadorDAL) shares where the datum is the same, and the payroll fields' own names.
        Private NotInheritable Class FieldTypes
            ''' <summary>
            ''' ClientsFieldCollection uses this type for the visible header fields, the hidden key
            ''' fields at 0,0, and the hidden SMG field.
            ''' </summary>
            Public Const TextBox As String = "TEXTO"
            ''' <summary>
            ''' Assigned to the hidden flag fields at X 538, and also to the hidden country key and
            ''' state id fields, which VerifyHelpinFields later links to lookup helps.
            ''' </summary>
            Public Const CheckBox As String = "BOOLEAN"
            ''' <summary>
            ''' Used by the hidden CorreoEnviar, FechaBaja and SueldoDiario fields.
            ''' </summary>
            Public Const DateTimePicker As String = "FECHA"
        End Class

        ''' <summary>Book of the accounting months (the worker schedule is registered under it).</summary>
        Private NotInheritable Class AccountingMonth
            ''' <summary>
            ''' GetOrCreateDefaultSchedule looks up this book's id. If that book is not registered,
            ''' no schedule is created, and GetOrCreateDefaultIntegrador then returns Nothing.
            ''' </summary>
            Public Const BookName As String = InternalBooks.CLS_MesesBAL.m_BookName
        End Class

        ''' <summary>
        ''' FieldName of the third hidden field at position 0,0, which is labelled with
        ''' TownDescriptionField.
        ''' </summary>
        Private Const TownField As String = CLS_ClientInfo.FieldName.Localidad
        ''' <summary>
        ''' Stores the surname field, which is mandatory with length 100 and labelled with
        ''' TitleComercialNameField.
        ''' </summary>
        Private Const TitleNameField As String = CLS_ClientInfo.FieldName.RazonSocial
        Private Const ClientZipField As String = CLS_ClientInfo.FieldName.CodigoPostal
        Private Const ClientPhoneField As String = CLS_ClientInfo.FieldName.Telefono
        Private Const ClientAddressLine1Field As String = CLS_ClientInfo.FieldName.Calle
        Private Const ClientPostalAreaField As String = CLS_ClientInfo.FieldName.Colonia
        ''' <summary>
        ''' A literal rather than a CLS_ClientInfo name. It is the FieldName of the visible city
        ''' field at Y 120.
        ''' </summary>
        Private Const ClientCityField As String = "Ciudad"
        Private Const ClientCoverDelegationField As String = CLS_ClientInfo.FieldName.Municipio
        ''' <summary>
        ''' FieldName of the visible mandatory state text field. It differs from
        ''' Functions.StateIdField, the hidden field that receives the state help.
        ''' </summary>
        Private Const ClientStateField As String = "EstadoTrabajador"
        Private Const ClientCountryField As String = CLS_ClientInfo.FieldName.Pais
        Private Const ClientNoInteriorField As String = CLS_ClientInfo.FieldName.NoInterior
        Private Const ClientoExtNoField As String = CLS_ClientInfo.FieldName.NoExterior
        Private Const ClientExternalInvoiceNoField As String = "NoFacturaExterna"
        Private Const ClientObservationField As String = CLS_ClientInfo.FieldName.Observaciones
        ''' <summary>
        ''' From here the literal names become the FieldName values of hidden template fields.
        ''' Renaming one changes the field name that ClientsFieldCollection writes into the
        ''' template.
        ''' </summary>
        Private Const ClientCodeAltField As String = "ClaveAlterna"
        Private Const ClientNameAlfaNumField As String = "NombreAlfanumerico"
        Private Const ClientNameAlfa2Field As String = "NombreAlterno"
        Private Const ClientNameAdditionalField As String = "NombreAdicional"
        ''' <summary>
        ''' Serves as both FieldName and Description of its hidden read-only field.
        ''' ClientCreationDateDescriptionField goes into Documentation instead.
        ''' </summary>
        Private Const ClientCreationDateField As String = "FechaAlta"
        Private Const ClientInnactiveField As String = "Inactivo"
        Private Const ClientTrasladoField As String = "Traslado"
        Private Const ClientImporteField As String = "Importe"
        Private Const ClientPorcentajeField As String = "Porcentaje"
        Private Const ClientObservationAddField As String = "ObservacionAdicional"
        Private Const ClientPromedioField As String = "Promedio"
        Private Const ClientSMGField As String = "SMG"
        Private Const ClientGratificacionField As String = "Gratificacion"
        Private Const ClientCorreoEnviarField As String = "CorreoEnviar"
        Private Const ClientFechaBajaField As String = "FechaBaja"
        Private Const ClientSueldoDiarioField As String = "SueldoDiario"
        ''' <summary>
        ''' FieldName of the last hidden field, placed at Y 320 in the X 538 column.
        ''' </summary>
        Private Const UmaField As String = "UMA"
        ''' <summary>
        ''' Labels the hidden Country.ForeignKeyField field and has the same text as
        ''' ClientCountryDescriptionField.
        ''' </summary>
        Private Const ClientCodeDescriptionField As String = "País"
        Private Const TownDescriptionField As String = "Localidad"
        Private Const TitleComercialNameField As String = "Nombre del trabajador"
        ''' <summary>
        ''' Used as Description, Documentation and FieldName of the mandatory RFC field, so changing
        ''' the label also changes the field name.
        ''' </summary>
        Private Const ClientRFCDescriptionField As String = "RFC"
        Private Const ClientZIPDescriptionField As String = "Código postal"
        Private Const ClientPhoneDescriptionField As String = "Teléfono"
        Private Const ClientAddressDescriptionField As String = "Calle"
        Private Const ClientPostalAreaDescriptionField As String = "Colonia"
        Private Const ClientCityDescriptionField As String = "Ciudad"
        Private Const ClientCoverDelegationDescriptionField As String = "Municipio o delegación"
        ''' <summary>
        ''' Labels both the visible state text field and the hidden Functions.StateIdField field.
        ''' </summary>
        Private Const ClientStateDescriptionField As String = "Estado"
        ''' <summary>
        ''' Labels both the visible country field and the hidden Country.TablePrimaryKey field.
        ''' </summary>
        Private Const ClientCountryDescriptionField As String = "País"
        Private Const ClientNoInteriorDescriptionField As String = "Número interior"
        Private Const ClientoExtNoDescriptionField As String = "Número exterior"
        Private Const ClientExternalInvoiceNoDescriptionField As String = "Número de factura externa"
        Private Const ClientObservationDescriptionField As String = "Observaciones"
        Private Const ClientCodeAltDescriptionField As String = "Clave alterna"
        Private Const ClientNameAlfaNumDescriptionField As String = "Nombre alfanumérico"
        Private Const ClientNameAlfa2DescriptionField As String = "Nombre alterno"
        Private Const ClientNameAdditionalDescriptionField As String = "Nombre adicional"
        Private Const ClientCreationDateDescriptionField As String = "Fecha de alta del trabajador"
        Private Const ClientInnactiveDescriptionField As String = "Inactivo"
        Private Const ClientTrasladoDescriptionField As String = "Traslado"
        Private Const ClientImporteDescriptionField As String = "Importe"
        Private Const ClientPorcentajeDescriptionField As String = "Porcentaje"
        Private Const ClientObservationAddDescriptionField As String = "Observación adicional"
        Private Const ClientPromedioDescriptionField As String = "Promedio"
        ''' <summary>
        ''' Appears only as the Documentation of the hidden Functions.StateIdField field.
        ''' </summary>
        Private Const Cancel_ReasonDescriptionField As String = "Motivo de cancelación"
        Private Const ClientSMGDescriptionField As String = "Salario mínimo general"
        Private Const ClientGratificacionDescriptionField As String = "Gratificación"
        Private Const ClientCorreoEnviarDescriptionField As String = "Correo a enviar"
        Private Const ClientFechaBajaDescriptionField As String = "Fecha de baja"
        Private Const ClientSueldoDiarioDescriptionField As String = "Sueldo diario"
        Private Const UmaDescriptionField As String = "Unidad de medida y actualización"
        ' Letters of the option fields.
        Private Const CurrencyKey As String = "B"
        ''' <summary>
        ''' Letter of the hidden Importe field.
        ''' </summary>
        Private Const GrantDateKey As String = "C"
        ''' <summary>
        ''' Letter of the hidden Porcentaje field.
        ''' </summary>
        Private Const VoucherNoKey As String = "D"
        ''' <summary>
        ''' Letter of the hidden ObservacionAdicional field.
        ''' </summary>
        Private Const Date1Key As String = "E"
        ''' <summary>
        ''' Shared by the Promedio field and the hidden Country.TablePrimaryKey field.
        ''' </summary>
        Private Const AccountKey As String = "F"
        ''' <summary>
        ''' Shared by five hidden fields: Gratificacion, CorreoEnviar, FechaBaja, SueldoDiario and
        ''' UMA.
        ''' </summary>
        Private Const VendorTypeKey As String = "G"
    End Class
End Namespace
