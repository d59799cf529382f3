Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.SearchItems
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Functions
Imports LORVAVEX.EVRERA.Functions.Crypto
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Internal book holding users' calendar colour settings. It defines the book's template
    ''' fields, saves one settings object by update or insert, loads it back, and seeds an empty
    ''' header table with a single default row.
    ''' </summary>
    Public Class CLS_ScheduleUserBookConfigurationBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Public constants so the Shared methods can use the book name without an instance. Save
        ''' and GetOrInstallDefaultScheduleActivities both pass m_BookName to GetBook to find the header table, so
        ''' renaming it changes which book record they look up.
        ''' </summary>
        Public Const m_BookName As String = "iScheduleUserConfig"
        Public Const m_BookDescription As String = "Config. Colores de la Agenda"
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Shadows hides the base class member of the same name. A caller holding a
        ''' CLS_InternalBook reference gets the base value, while one going through IInternalBook
        ''' gets these constants.
        ''' </summary>
        Shadows ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Shadows ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Shadows ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "20131125005"
            End Get
        End Property

        ''' <summary>
        ''' Reports the value of m_FixedTableName, so changing that constant changes what
        ''' IInternalBook.FixedHeaderTable returns.
        ''' </summary>
        Shadows ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds the 22 template fields in the order they are added, from Linea_De_Negocio to
        ''' Avance_Ejecutado.
        ''' </summary>
        Public Overloads Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

            ' Every field shares the same base field, Details section, length 50 and TabIndex.
            ' They differ only in name, label, Coord_Y, type and mandatory flag.
            Dim TemplateFieldStructCollection As New CLS_Template_Field_Collection
            Dim TemplateFieldStruct As New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 5 'Not used
                .Description = "Unidad de Líneas de Negocio" 'Field description to show in forms as label
                .FieldName = "Linea_De_Negocio" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            ' Each field starts from a New instance so no setting carries over from the field
            ' before it.
            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                ' Although marked as unused, Coord_Y rises by 20 per field: 5, 25, 45 and so on up
                ' to 425 for the 22nd field. A field inserted in the middle keeps the pattern only
                ' if the later values shift by 20.
                .Coord_Y = 25 'Not used
                .Description = "Responsable" 'Field description to show in forms as label
                .FieldName = "Responsable" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 45 'Not used
                .Description = "Servicio" 'Field description to show in forms as label
                .FieldName = "Servicio" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 65 'Not used
                .Description = "Solicitante Interno" 'Field description to show in forms as label
                .FieldName = "Solicitante_Interno" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 85 'Not used
                .Description = "Solicitante externo" 'Field description to show in forms as label
                .FieldName = "Solicitante_Externo" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 105 'Not used
                .Description = "Recibido" 'Field description to show in forms as label
                .FieldName = "Recibido" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 125 'Not used
                .Description = "Area Asignada" 'Field description to show in forms as label
                .FieldName = "Area_Asignada" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 145 'Not used
                .Description = "Fecha Entrega" 'Field description to show in forms as label
                ' The field name is Entrega, not Fecha_Entrega, even though the label says Fecha
                ' Entrega. Anything that looks this field up by name must use Entrega exactly.
                .FieldName = "Entrega" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 165 'Not used
                .Description = "Fecha Compromiso" 'Field description to show in forms as label
                .FieldName = "Fecha_Compromiso" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 185 'Not used
                .Description = "Firma Responsable" 'Field description to show in forms as label
                .FieldName = "Firma_Responsable" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 205 'Not used
                .Description = "Firma Solicitante" 'Field description to show in forms as label
                .FieldName = "Firma_Solicitante" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 225 'Not used
                .Description = "Firma Administrativa" 'Field description to show in forms as label
                .FieldName = "Firma_Administrativa" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 245 'Not used
                .Description = "Firma Tecnica" 'Field description to show in forms as label
                .FieldName = "Firma_Tecnica" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 265 'Not used
                .Description = "Firma Costos y Presupuestos" 'Field description to show in forms as label
                .FieldName = "Firma_Costos" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 285 'Not used
                .Description = "Firma del Coordinador" 'Field description to show in forms as label
                .FieldName = "Firma_Coordinador" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 305 'Not used
                .Description = "Interventor asignado" 'Field description to show in forms as label
                .FieldName = "Interventor_Asignado" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 325 'Not used
                .Description = "Empresa Interventora" 'Field description to show in forms as label
                .FieldName = "Empresa_Interventora" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 345 'Not used
                .Description = "Cumulo" 'Field description to show in forms as label
                .FieldName = "Cumulo" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 365 'Not used
                .Description = "Ejecucion" 'Field description to show in forms as label
                .FieldName = "Ejecucion" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 385 'Not used
                .Description = "Tipo de Regimen" 'Field description to show in forms as label
                .FieldName = "Tipo_De_Regimen" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_char 'Field type
                .isMandatory = True 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 405 'Not used
                ' The label repeats the field name exactly, underscores included, so forms show
                ' Avance_Programado as written.
                .Description = "Avance_Programado" 'Field description to show in forms as label
                .FieldName = "Avance_Programado" 'Field name
                ' Avance_Programado and Avance_Ejecutado are the only numeric fields and the only
                ' optional ones. The other 20 are mandatory char fields.
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_num 'Field type
                .isMandatory = False 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            TemplateFieldStruct = New CLS_Template_Fields
            With TemplateFieldStruct
                .BaseField = Enumerations.CLS_Template_BaseField.CLS_bf_Company_Name 'Base field
                .Coord_X = 5 'Not used
                .Coord_Y = 425 'Not used
                .Description = "Avance_Ejecutado" 'Field description to show in forms as label
                .FieldName = "Avance_Ejecutado" 'Field name
                .FieldType = Enumerations.CLS_Template_FieldType.CLS_tf_num 'Field type
                .isMandatory = False 'Shows if field is mandatory
                .Letter = "" 'Not used
                .Length = 50 'Field Length
                .Read_Only = False 'Field is just read only
                .SectionType = Enumerations.CLS_Template_FieldSectionType.CLS_ds_Details 'Field section
                .TabIndex = 5 'Not used
            End With
            TemplateFieldStructCollection.Add(TemplateFieldStruct)

            ' The columns the default row (UserCode) and CLS_ScheduleUserBookConfigurationDAL write and read.
            Return CLS_SinfCatalogBook.AddFields(TemplateFieldStructCollection,
                New String() {"UserCode", "NOMBRE", "APT_CURCFG_HRL", "APT_CURCFG_HRF", "APT_CURCFG_TIMESPAN", "APT_CURCFG_ANTDAY", "APT_CURCFG_VISEXP",
                              "D_DU", "T_DU", "B_GR", "D_CO", "T_CO", "B_CO", "D_PR", "T_PR", "B_PR", "D_GR", "T_GR", "APT_CURCFG_COLORBACKGROUNDCA",
                              "D_FI", "T_FI", "B_FI"},
                New String() {"PCG_TYPE", "ACTIVE_VIEW_TYPE"})
        End Function

        ''' <summary>
        ''' Chooses between update and insert by whether the header table holds any row at all, not
        ''' by the user in the settings object. Failures are shown in a message box and reported
        ''' to the caller as a return value of -1.
        ''' </summary>
        Public Shared Function Save(ByVal ScheduleUserConfigurationInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo) As Integer

            ' The DAL is created before the Try, so an error in its constructor leaves Save
            ' without reaching the message box below.
            Dim BaseBookTable_DAL As New CoreFoundation.eBook.DataLayer.InternalBooks.CLS_ScheduleUserBookConfigurationDAL

            Try
                Dim SQLText As String = String.Empty

                Dim BaseBookTable_BAL As New CLS_Book
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                'Load Header Table Name
                BookInfo = BaseBookTable_BAL.GetBook(m_BookName)

                ' The table name comes from the stored book record, not from this class. Only the
                ' row count of the result is used.
                SQLText = "SELECT * FROM " + BookInfo.HeaderTableName + " ;"
                Dim dt As DataTable
                dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQLText, CONFIG.CONN_STRING_BOOK)

                ' A row seeded by GetOrInstallDefaultScheduleActivities counts here. After seeding, Save always
                ' takes the Update path.
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        BaseBookTable_DAL.Update(ScheduleUserConfigurationInfo)
                    Else
                        BaseBookTable_DAL.Insert(ScheduleUserConfigurationInfo)
                    End If
                Else
                    ' Reached when the query returns Nothing. Nothing is written in that case, and
                    ' the user only sees this notice.
                    MessageBox.Show("No existen datos de Configuración", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            Catch ex As Exception
                ' Any exception from the book lookup, the query or the DAL call ends up here and
                ' is not rethrown.
                MessageBox.Show("Error Guardando el Objeto TimeReport : " & ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return -1
            End Try


        End Function

        ''' <summary>
        ''' Loads the settings straight through the DAL without looking up the book, unlike Save and
        ''' GetOrInstallDefaultScheduleActivities. The result is returned as the DAL gives it.
        ''' </summary>
        Public Shared Function GetEntityObject() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo

            Dim BaseBookTable_DAL As New CoreFoundation.eBook.DataLayer.InternalBooks.CLS_ScheduleUserBookConfigurationDAL
            Dim ScheduleUserConfigurationInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleUserConfigurationInfo
            ScheduleUserConfigurationInfo = BaseBookTable_DAL.GetEntityObject()

            Return ScheduleUserConfigurationInfo

        End Function

        ''' <summary>
        ''' Seeds the header table with one row, and only when the table is empty. Calling it again
        ''' on a table that already has rows inserts nothing.
        ''' </summary>
        Public Function GetOrInstallDefaultScheduleActivities() As Integer
            Try

                Dim SQLText As String = String.Empty
                Dim BaseBookTable_BAL As New CLS_Book
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                'Load Header Table Name
                BookInfo = BaseBookTable_BAL.GetBook(m_BookName)

                'check for Empty table
                SQLText = "SELECT * FROM " + BookInfo.HeaderTableName + " ;"

                Dim dt As DataTable

                ' Same whole-table query as Save. Here it only tests whether the table is empty.
                dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQLText, CONFIG.CONN_STRING_BOOK)

                If dt IsNot Nothing Then
                    ' When the query returns Nothing, no row is inserted and no message is shown.
                    If dt.Rows.Count = 0 Then
                        SQLText = String.Empty

                        'Default row to insert in New DataBases
                        SQLText = " INSERT INTO " & BookInfo.HeaderTableName
                        ' The default row names only the UserCode column, so every other column
                        ' takes whatever the table gives it on insert.
                        SQLText += "(   UserCode  "
                        SQLText += " )VALUES("
                        ' UserCode is set to the literal 'tmp'. This row is what makes the table
                        ' non-empty for Save's update-or-insert check.
                        SQLText += "'tmp')"

                        'Insert Default row
                        SqlHelper.ExecuteNonQuery(SQLText, CONFIG.CONN_STRING_BOOK)

                    End If
                End If

            Catch ex As Exception
                ' The error is written to the console and then rethrown, so callers of
                ' GetOrInstallDefaultScheduleActivities see the failure. Save, by contrast, stops at a message box.
                Console.WriteLine("Ocurrió un Error iniciando la Tabla NAICOSu " & ex.Message)
                Throw ex
            End Try

        End Function
    End Class
End Namespace
