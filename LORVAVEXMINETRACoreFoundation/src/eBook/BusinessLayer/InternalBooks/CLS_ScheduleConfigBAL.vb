' Two internal book definitions for schedules, both implementing IInternalBook by returning fixed
' book metadata and building a field template collection. CLS_ScheduleConfigBAL also holds one
' data-access object for schedule configurations and routes reads, searches and deletes straight
' to it. It validates before saving and picks insert or update from the record's Id. It can create
' the default system schedule when none exists. ConnectionString lives only on that data object,
' so it must be set before any data call. Validation and save failures are shown in a message box
' instead of being thrown, so callers only see the return value.
Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Business layer for schedule configuration records. Every data call goes through the single
    ''' _ConfigurationDAO instance, so each BAL instance has its own connection string and data
    ''' object.
    ''' </summary>
    Public Class CLS_ScheduleConfigBAL : Inherits CLS_InternalBook : Implements IInternalBook

#Region "Definiciones para Libros"

        ''' <summary>
        ''' Key passed to CLS_Conf_Bloq.GetBookId when the default schedule is installed. The
        ''' BookName property returns separate display text, not this value.
        ''' </summary>
        Public Const m_BookName As String = "iScheduleConfig"
        Public Const m_BookDescription As String = "Configuracion de Agendas"
        Public Const m_Version As String = "4.2.8.9"

        ''' <summary>
        ''' Code that identifies the default system schedule. GetOrInstallDefaultSchedule uses it
        ''' both to look the record up and to stamp it on a newly created record.
        ''' </summary>
        Public Const m_DefaultAgendaCode As String = "iAgendaSistema"

#End Region

        ''' <summary>
        ''' Created with the BAL and never replaced. Every data method and the ConnectionString
        ''' property go through this one instance.
        ''' </summary>
        Dim _ConfigurationDAO As New DataLayer.InternalBooks.CLS_ScheduleConfigDAL

#Region "Definiciones para BD"

        ''' <summary>
        ''' Returned by FixedHeaderTable to tell the IInternalBook consumer whether this book's
        ''' header table is fixed.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

#End Region

        ''' <summary>
        ''' No storage of its own. Reads and writes pass through to the data object, so a value set
        ''' here is what every later data call uses, including the CLS_Conf_Bloq instance built in
        ''' GetOrInstallDefaultSchedule.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return _ConfigurationDAO.ConnectionString
            End Get
            Set(value As String)
                _ConfigurationDAO.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Lookup by numeric Id. What comes back for an unknown Id is decided by the data object.
        ''' </summary>
        Public Function GetScheduleConfig(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_ScheduleConfigInfo
            Return _ConfigurationDAO.GetScheduleConfig(Id)
        End Function

        ''' <summary>
        ''' Lookup by configuration code. GetOrInstallDefaultSchedule uses this same data-object
        ''' overload with m_DefaultAgendaCode.
        ''' </summary>
        Public Function GetScheduleConfig(ByVal Code As String) As EntityObjects.InternalBooks.CLS_ScheduleConfigInfo
            Return _ConfigurationDAO.GetScheduleConfig(Code)
        End Function

        ''' <summary>
        ''' Runs the checks in order and stops at the first failure by throwing. The Catch shows the
        ''' reason in a warning box and leaves the function without a Return, so the caller gets the
        ''' Boolean default False. A null record therefore gives False, not an exception.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal ConfigurationInfo As EntityObjects.InternalBooks.CLS_ScheduleConfigInfo) As Boolean
            Try
                ' Checked first so that the member reads below never run on Nothing.
                If ConfigurationInfo Is Nothing Then
                    Throw New Exception("No hay configuracion")
                End If

                ' Val turns BookId into a number before the comparison. A BookId of 0, a negative
                ' value, or text with no leading digits (which Val reads as 0) fails this check.
                If Val(ConfigurationInfo.BookId) <= 0 Then
                    Throw New Exception("El libro no es valido")
                End If

                ' Code must be non-empty. GetOrInstallDefaultSchedule depends on codes to find the
                ' default schedule by m_DefaultAgendaCode.
                If String.IsNullOrEmpty(ConfigurationInfo.Code) Then
                    Throw New Exception("La configuración debe tener un Código")
                End If

                If String.IsNullOrEmpty(ConfigurationInfo.Id) Then
                    Throw New Exception("No hay un ID para la configuracion")
                End If

                ' A Name is required. The default schedule built in GetOrInstallDefaultSchedule
                ' sets one for this reason.
                If String.IsNullOrEmpty(ConfigurationInfo.Name) Then
                    Throw New Exception("No hay definido un nombre válido para la configuracion")
                End If

                Return True
            Catch ex As Exception
                ' The exception message is appended to a fixed prefix, so the user sees which
                ' check failed. Nothing is rethrown.
                MessageBox.Show("La configuracion no es valida. Informa grabando, no se puede actualizar. " & ex.Message, "Validando configuracion", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Function

        ''' <summary>
        ''' Return values: the new Id from Insert when the record's Id is 0; the same Id when an
        ''' update touches at least one row; -1 when validation fails or the update touches no rows.
        ''' If an exception is caught, the function ends with no Return, so the result is the
        ''' Integer default 0. Example: Id 0 and Insert returns 12 gives 12. Id 12 with 1 row
        ''' updated gives 12. Id 12 with 0 rows updated gives -1.
        ''' </summary>
        Public Function Save(ByVal ScheduleConfigInfo As EntityObjects.InternalBooks.CLS_ScheduleConfigInfo) As Integer
            Try
                If ConfigurationIsValid(ScheduleConfigInfo) Then
                    ' Runs before every insert or update with the same record. If it throws, the
                    ' Catch below is reached and no write happens.
                    _ConfigurationDAO.CreateView(ScheduleConfigInfo)

                    ' Id 0 marks a record that has never been stored, so it takes the insert path.
                    ' Any other Id is treated as an existing row.
                    If ScheduleConfigInfo.Id = 0 Then
                        Dim mID As Integer = _ConfigurationDAO.Insert(ScheduleConfigInfo)
                        Return mID
                    Else
                        Dim mRegAfectados As Integer = _ConfigurationDAO.Update(ScheduleConfigInfo)
                        ' Zero affected rows means no stored row matched the Id. That result is
                        ' reported as -1, not as the Id.
                        If mRegAfectados > 0 Then
                            Return ScheduleConfigInfo.Id
                        Else
                            Return -1
                        End If
                    End If
                Else
                    Return -1
                End If
            Catch ex As Exception
                ' Shown as an information box. The function then falls through to its default
                ' return of 0, which callers must not mistake for a real Id.
                MessageBox.Show("Grabando Carpeta " & ex.Message, "eBook", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Function

        ''' <summary>
        ''' Passes the data object's return value straight through. No validation or message box is
        ''' involved, so any exceptions reach the caller.
        ''' </summary>
        Public Function Delete(ConfigurationID As Integer) As Integer
            Return _ConfigurationDAO.Delete(ConfigurationID)
        End Function

        ''' <summary>
        ''' Returns the Id of the schedule coded m_DefaultAgendaCode, creating it first if needed.
        ''' If no such record exists, or its Id is not positive, it looks up the book Id for
        ''' m_BookName and inserts a new default record under that book. This path skips
        ''' ConfigurationIsValid and CreateView, which Save runs, and has no Try, so data errors and
        ''' the missing-book exception reach the caller.
        ''' </summary>
        Public Function GetOrInstallDefaultSchedule() As Integer
            'Verificando cual es el libro de agenda
            Dim mSchedule = _ConfigurationDAO.GetScheduleConfig(m_DefaultAgendaCode)

            ' AndAlso short-circuits, so Id is only read when a record came back. A record with Id
            ' 0 or less is treated as missing and a new one is inserted.
            If Not mSchedule Is Nothing AndAlso mSchedule.Id > 0 Then
                Return mSchedule.Id
            Else
                ' A separate data object is built for the book lookup and given this instance's
                ' connection string. An unset ConnectionString therefore affects both lookups.
                Dim mConfBookDAL As New DataLayer.CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
                Dim mScheduleBookId = mConfBookDAL.GetBookId(m_BookName)
                ' A book Id of 0 or less means the schedule book itself is not registered.
                ' Creating a schedule without a valid BookId would also fail the BookId check in
                ' ConfigurationIsValid.
                If mScheduleBookId > 0 Then
                    ' Id is left at its default, so the record is a new one in the same sense Save
                    ' uses for Id 0.
                    mSchedule = New EntityObjects.InternalBooks.CLS_ScheduleConfigInfo
                    With mSchedule
                        .BookId = mScheduleBookId
                        .Code = m_DefaultAgendaCode
                        .Description = "La agenda predeterminada del sistema"
                        .Name = "Agenda del Sistema"
                        .Notificar = True
                        ' Assigned as text, in line with the Texto type that
                        ' GetTemplateFieldStruct declares for EsAvanzada.
                        .EsAvanzada = "False"
                    End With
                    ' The result of Insert is returned as the default schedule's Id, the same way
                    ' Save returns the Insert result on its insert path.
                    Return Me._ConfigurationDAO.Insert(mSchedule)
                Else
                    ' Thrown rather than shown, unlike Save, so the caller must handle a missing
                    ' schedule book.
                    Throw New Exception("No se tiene configurado el libro Agenda")
                End If
            End If
        End Function

        ''' <summary>
        ''' The given record is handed to the data object as search criteria. Matching rules and the
        ''' handling of unset members are decided there.
        ''' </summary>
        Public Function FindBy(ByVal ScheduleConfigInfo As EntityObjects.InternalBooks.CLS_ScheduleConfigInfo) As List(Of EntityObjects.InternalBooks.CLS_ScheduleConfigInfo)
            Return _ConfigurationDAO.FindBy(ScheduleConfigInfo)
        End Function

        ''' <summary>
        ''' Lookup table used for help or selection lists, returned as the data object builds it.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return _ConfigurationDAO.GetSimpleHelpTable
        End Function

        ''' <summary>
        ''' Any data-layer exception is replaced by a new one whose text starts with a fixed prefix
        ''' followed by the original message. Only that text is carried over, not the original
        ''' exception object.
        ''' </summary>
        Public Function GetSchedulesConfig() As DataTable
            Try
                Dim mHT As DataTable = _ConfigurationDAO.GetSchedulesConfig()
                Return mHT
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudieron obtener las agendas disponibles. {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns fixed display text, not m_BookName. m_BookName is the key used for the book Id
        ''' lookup.
        ''' </summary>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "Configuracion de Agendas"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Define las configuraciones necesarias para las agendas"
            End Get
        End Property

        ''' <summary>
        ''' Fixed literal returned to IInternalBook consumers. It does not read m_Version.
        ''' </summary>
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

        ''' <summary>
        ''' Builds a new collection on every call and adds fields in display order. Each field is
        ''' one column at X 5, with Y rising by 20 from 5. TabIndex mostly rises by 5. Tabla fields
        ''' name a help source in Letter when one is set. BaseField runs from 1 to 5 for Id, Nombre,
        ''' Descripcion, Codigo and Ayuda; every other field uses 0.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim mFields As New CLS_Template_Field_Collection
            Dim mField As CLS_Template_Fields

            'Base                  1
            'Section               E
            'Lon    Letter     Y/N Description    Name        Type
            'Lon(X) D,b,B,W,s,v,q,L Descripcion   Nombre      N,D,T,B,Q,X,O,L

            'Seccion 01:
            mField = New CLS_Template_Fields
            ' Identity field: mandatory, typed Autoincrementable, with no Length set. This is the
            ' only field created without a length.
            With mField
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Id o Consecutivo autonumérico"
                .FieldName = "Id"
                .FieldType = "Autoincrementable"
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
            End With
            mFields.Add(mField)

            'Descripcion de la libreta
            mField = New CLS_Template_Fields
            With mField
                ' BaseField 2. The template name is Nombre, while ConfigurationIsValid checks the
                ' entity's Name member.
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Name: Nombre de la libreta"
                .FieldName = "Nombre"
                .FieldType = "Texto"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            mFields.Add(mField)

            'Descripcion de la libreta
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Descripcion de la agenda"
                .FieldName = "Descripcion"
                .FieldType = "Texto"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
            End With
            mFields.Add(mField)

            mField = New CLS_Template_Fields
            With mField
                ' Tabla field whose lookup comes from the help source named in Letter. It is
                ' mandatory, matching the non-empty Code that ConfigurationIsValid requires.
                .BaseField = 4
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Código del flujo asociado en el Book de Agendas"
                .FieldName = "Codigo"
                .FieldType = "Tabla"
                .isMandatory = True
                .Letter = "cGNRL_Conf_Bloq_Code_Help"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            mFields.Add(mField)

            'CodeAgenda
            mField = New CLS_Template_Fields
            With mField
                ' BaseField 0 is used from here on for the added configuration fields, apart from
                ' Ayuda, which uses 5.
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Código de la agenda que se va a consultar"
                .FieldName = "CodeAgenda"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = "cSCHD_Help_Code_Conf_Schd"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
            End With
            mFields.Add(mField)

            'CodeRights
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Código de los permisos que se van a validar para este libro"
                .FieldName = "CodePermisos"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = "cRDMS_Rights_Code_Help"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
            End With
            mFields.Add(mField)

            'CodeState
            mField = New CLS_Template_Fields
            With mField
                ' CodeState and AddState point to the same help source in Letter, so both pick
                ' from one list of state codes.
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Código del estado para la búsqueda"
                .FieldName = "CodeState"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = "cGNRL_Estd_Code_Help"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
            End With
            mFields.Add(mField)

            'AddColumn
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 145
                ' The only fields given an explicit DefaultValue, always 0, are AddState and the
                ' later Tabla fields that set it.
                .DefaultValue = 0
                .Description = "Código de estado para asignar cuando se agregue una entrada"
                .FieldName = "AddState"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = "cGNRL_Estd_Code_Help"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
            End With
            mFields.Add(mField)

            mField = New CLS_Template_Fields
            With mField
                ' Ayuda continues the numbered BaseField run after Codigo (4) with 5, although it
                ' sits below the BaseField 0 fields on screen.
                .BaseField = 5
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Ayuda"
                .FieldName = "Ayuda"
                .FieldType = "Texto"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
            End With
            mFields.Add(mField)

            'MailThemeAgg
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 185
                .DefaultValue = 0
                .Description = "Tema del correo cuando se crea una entrada"
                .FieldName = "MailThemeAgg"
                .FieldType = "Tabla"
                .isMandatory = False
                ' MailThemeAgg and MailThemeChg share the help source named in Letter, so both
                ' choose from the same mail themes.
                .Letter = "cGNRL_Tema_Correo_Code"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
            End With
            mFields.Add(mField)

            'MailThemeChg
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 205
                .DefaultValue = 0
                .Description = "MailThemeChg"
                .FieldName = "MailThemeChg"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = "cGNRL_Tema_Correo_Code"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
            End With
            mFields.Add(mField)

            'Descripcion de la agenda. Si aplica o no los descuentos
            'Se agrega, pero no se tiene en cuenta por el momento
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 225
                .Description = "ApplicaDescuento"
                .FieldName = "ApplicaDescuento"
                .FieldType = "Texto"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
            End With
            mFields.Add(mField)

            'Descripcion de la agenda. Si o el valor del descuento
            'Se agrega, pero no se tiene en cuenta por el momento
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 245
                .Description = "ScheduleDiscount"
                .FieldName = "ScheduleDiscount"
                .FieldType = "Texto"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
            End With
            mFields.Add(mField)

            'CodeDefaults
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 265
                .Description = "DefaultVal"
                .FieldName = "DefaultVal"
                .FieldType = "Texto"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
            End With
            mFields.Add(mField)

            'TemasCorreosCriteria
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 285
                .DefaultValue = 0
                ' Criterios, Seguridad, Validaciones, Expresiones, TExpresion and CoreTotales are
                ' Tabla fields with an empty Letter, so none of them names a help source here.
                .Description = "Criterios"
                .FieldName = "Criterios"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
            End With
            mFields.Add(mField)

            'SecurityCriteria
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 305
                .DefaultValue = 0
                .Description = "Seguridad"
                .FieldName = "Seguridad"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 70
            End With
            mFields.Add(mField)

            'ModerateCriteria
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 325
                .DefaultValue = 0
                .Description = "Validaciones"
                .FieldName = "Validaciones"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 75
            End With
            mFields.Add(mField)

            'GRP_Expresiones
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 345
                .DefaultValue = 0
                .Description = "Expresiones"
                .FieldName = "Expresiones"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 80
            End With
            mFields.Add(mField)

            'Tipoexpresion
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 365
                .DefaultValue = 0
                .Description = "TExpresion"
                .FieldName = "TExpresion"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 85
            End With
            mFields.Add(mField)

            'AplicaTotales
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 385
                .DefaultValue = 0
                .Description = "CoreTotales"
                .FieldName = "CoreTotales"
                .FieldType = "Tabla"
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 90
            End With
            mFields.Add(mField)

            'EsAvanzada
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 405
                .Description = "EsAvanzada"
                .FieldName = "EsAvanzada"
                .FieldType = "Texto"
                .isMandatory = False
                .Letter = String.Empty
                ' A one-character text field, the only field with Length 1.
                .Length = 1
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 95
            End With
            mFields.Add(mField)

            Return mFields
        End Function

    End Class

    ''' <summary>
    ''' Book definition for schedule report answers. It has no data-access members, only the
    ''' IInternalBook metadata and its field template.
    ''' </summary>
    Public Class CLS_ScheduleResptasReportesBAL : Inherits CLS_InternalBook : Implements IInternalBook

        'Libro de definiciones de Respuestas de Reportes

#Region "Definiciones para Libros"

        Public Const m_BookName As String = "AgendaResptasReporte"
        Public Const m_BookDescription As String = "Config. Respuestas Reportes Agenda"

#End Region

#Region "Definiciones para BD"

        Public Const m_FixedTableName As Boolean = True

#End Region

        ''' <summary>
        ''' Unlike CLS_ScheduleConfigBAL, this BookName returns the m_BookName constant itself.
        ''' </summary>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Brinda la configuración de las respuestas para los reportes en las agendas"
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

        ''' <summary>
        ''' Builds five fields in a new collection on each call. All five are mandatory, all have
        ''' BaseField 0 and TabIndex 5, and they are spaced 20 apart on Y from 5. The first three
        ''' are Tabla fields with an empty Letter. The last two are Texto.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim mFields As New CLS_Template_Field_Collection

            Dim mField As CLS_Template_Fields

            'Base                  1
            'Section               E
            'Lon    Letter     Y/N Description    Name        Type
            'Lon(X) D,b,B,W,s,v,q,L Descripcion   Nombre      N,D,T,B,Q,X,O,L

            'Cod. Agenda
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Cod. Agenda"
                ' The field name contains a space and a period, and is the same as the description
                ' text. The other four fields follow this pattern too.
                .FieldName = "Cod. Agenda"
                .FieldType = "Tabla"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            mFields.Add(mField)

            'Cod. Reporte
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Cod. Reporte"
                .FieldName = "Cod. Reporte"
                .FieldType = "Tabla"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            mFields.Add(mField)

            'Cod. Pregunta
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Cod. Pregunta"
                .FieldName = "Cod. Pregunta"
                .FieldType = "Tabla"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            mFields.Add(mField)

            'Cod. Opcion
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Cod. Opcion"
                .FieldName = "Cod. Opcion"
                .FieldType = "Texto"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            mFields.Add(mField)

            'Criterios
            mField = New CLS_Template_Fields
            With mField
                .BaseField = 0
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Criterios"
                .FieldName = "Criterios"
                .FieldType = "Texto"
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            mFields.Add(mField)

            Return mFields
        End Function

    End Class

End Namespace
