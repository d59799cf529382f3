Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text

Namespace eBOOK.DataLayer.InternalBooks


    ''' <summary>
    ''' Reads and writes schedule appointment records stored in an eBook book. Every operation first
    ''' picks its target book: ScheduleConfigInfo.BookId when that property is set, otherwise the
    ''' fallback name ConstBookName. Reads ask CLS_MAESTRA for the book's header table name and run
    ''' SQL text against it. Writes build a list of CLS_FieldValues and hand it to
    ''' Functions.InsertinBook or Functions.UpdateinBook. Raw rows are turned into
    ''' CLS_ScheduleAppointmentInfo entities by the DataRow overload of GetEntityObject.
    ''' </summary>
    Public Class CLS_ScheduleAppointment

#Region "Propiedades"
        ''' <summary>
        ''' Fallback book name used by every method whenever ScheduleConfigInfo is Nothing. In
        ''' FindBy, GetSimpleReport and GetExpiredActivitiesNumber it is also the SCHEDULECONFIG
        ''' value that rows must match on that fallback path.
        ''' </summary>
        Private Const ConstBookName As String = "Agenda_Sistema"

        ''' <summary>
        ''' Public copy of the fallback name, so callers can refer to it without reaching the
        ''' private constant. Being a Const, its value is fixed when the code is built.
        ''' </summary>
        Public Const BookName As String = ConstBookName

        ''' <summary>
        ''' Backing store for ConnectionString. It stays Nothing unless the constructor finds a
        ''' system connection string or a caller assigns one. Every query, every CLS_MAESTRA
        ''' instance (except the one in GetAppointments) and every Functions call receives this
        ''' value.
        ''' </summary>
        Private mConnectionString As String

        ''' <summary>
        ''' Not validated when set. A caller that builds this class while [GLOBAL].CONFIG is missing
        ''' or empty must assign it before any data call.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return Me.mConnectionString
            End Get
            Set(ByVal value As String)
                Me.mConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Backing store for ScheduleConfigInfo. When it is Nothing, every operation falls back to
        ''' ConstBookName.
        ''' </summary>
        Private mScheduleConfigInfo As CLS_ScheduleConfigInfo

        ''' <summary>
        ''' Chooses the book that inserts, updates, deletes and reads go to, through its BookId. Its
        ''' Code also fills in an empty ScheduleConfigCode on writes and filters rows on reads.
        ''' GetExpiredActivitiesNumber takes its own parameter of the same name and never reads this
        ''' property.
        ''' </summary>
        Public Property ScheduleConfigInfo As CLS_ScheduleConfigInfo
            Get
                Return Me.mScheduleConfigInfo
            End Get
            Set(ByVal value As CLS_ScheduleConfigInfo)
                Me.mScheduleConfigInfo = value
            End Set
        End Property

#End Region

#Region "Constructor"
        ''' <summary>
        ''' Takes its connection string from the global configuration. [GLOBAL] is bracketed because
        ''' Global is a reserved word in Visual Basic. If CONFIG is Nothing or its
        ''' SystemConnectionString is empty, ConnectionString is left unset.
        ''' </summary>
        Sub New()
            ' Cargar conexión a la base de datos
            If [GLOBAL].CONFIG IsNot Nothing Then
                ' CONFIG is tested first, in the outer If, so that reading SystemConnectionString
                ' never happens on a Nothing configuration object.
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                End If
            End If
        End Sub

#End Region

#Region "Métodos CRUD"

        ''' <summary>
        ''' Loads one appointment by its ID. It resolves the header table, selects every column of
        ''' the matching row and maps the first row through the DataRow overload below. It returns
        ''' Nothing when the table name cannot be resolved or no row matches. Any exception is
        ''' written to the console and thrown again to the caller.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Long) As CLS_ScheduleAppointmentInfo

            Dim objSchedule As CLS_MAESTRA
            Dim isBookSetted As Boolean
            Dim strTableName As String
            Dim strBookCode As String
            Dim strSQLScript As String
            Dim rowResult As System.Data.DataRow
            Dim ScheduleAppointmentInfoEntity As CLS_ScheduleAppointmentInfo = Nothing
            Dim dtResult As System.Data.DataTable

            Try
                ' The repository gets the same connection string, so the table lookup and the
                ' query that follows run against the same database.
                objSchedule = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}

                ' Verifica si el libro está seleccionado
                isBookSetted = Not ScheduleConfigInfo Is Nothing

                ' Obtiene el nombre de la tabla
                If (isBookSetted = True) Then
                    ' A configured book is looked up by its BookId. The fallback path in the Else
                    ' branch looks up the book by the ConstBookName text instead.
                    strTableName = objSchedule.GetHeaderTableName(ScheduleConfigInfo.BookId)
                    strBookCode = ScheduleConfigInfo.Code
                Else
                    strTableName = objSchedule.GetHeaderTableName(ConstBookName)
                End If

                ' An empty table name skips the query without raising an error, so the caller just
                ' receives Nothing. FindBy throws in the same situation.
                If Not (String.IsNullOrEmpty(strTableName)) Then

                    ' Id is a Long, so it goes into the text as plain digits. For example, Id 15
                    ' gives "SELECT * FROM <table> WHERE <ID column> = 15". SELECT * makes sure
                    ' every column that the row mapper reads is present.
                    strSQLScript = String.Format("SELECT * FROM {0} WHERE {1} = {2}", strTableName, FieldNames.eBookDebug.ID, Id)

                    dtResult = SQL.SQLDisconectedSchema.ExecuteDatatable(strSQLScript, Me.ConnectionString)

                    ' Only the first returned row is mapped. If several rows ever share the ID,
                    ' the others are ignored.
                    If (Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0) Then
                        rowResult = dtResult.Rows(0)

                        ScheduleAppointmentInfoEntity = Me.GetEntityObject(rowResult)
                    End If
                End If

            Catch ex As Exception
                ' Logging happens before the rethrow, so each failure shows once on the console
                ' and then reaches the caller.
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' Arroja la excepcion hacia la capa superior
                Throw ex
            End Try

            ' Nothing means either that no row matched or that the book's table could not be
            ' found. Callers cannot tell these two cases apart.
            Return ScheduleAppointmentInfoEntity

        End Function

        ''' <summary>
        ''' Maps one data row onto a new entity. Every column named below must exist in the row,
        ''' because the DataRow indexer throws for an unknown column. So only rows from SELECT *
        ''' queries, such as those from GetEntityObject(Id) and FindBy, can be passed here. Rows
        ''' from GetSimpleReport or GetAppointments cannot. A Nothing row raises an exception.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ScheduleAppointmentInfo

            Dim ScheduleAppointmentInfoEntity As CLS_ScheduleAppointmentInfo

            Try
                ' Retorna la entidad con los datos establecidos
                ScheduleAppointmentInfoEntity = New CLS_ScheduleAppointmentInfo

                ' The null check sits inside the Try block. The exception thrown in the Else
                ' branch therefore goes through the same Catch: it is logged, then rethrown.
                If (Not Row Is Nothing) Then
                    With ScheduleAppointmentInfoEntity
                        ' ID, the dates and the numeric columns are only assigned when they are
                        ' not DBNull. When one is DBNull, the property keeps whatever value a
                        ' freshly constructed entity holds.
                        If (Not IsDBNull(Row(FieldNames.eBookDebug.ID))) Then
                            .Id = Row(FieldNames.eBookDebug.ID)
                        End If

                        ' The text columns that follow are not guarded. DBNull.Value.ToString()
                        ' returns an empty string, so a null text column becomes "" and a padded
                        ' value such as " A " becomes "A" after Trim.
                        If (Not IsDBNull(Row(FieldNames.eBookDebug.CREADO))) Then
                            .CreationDate = Row(FieldNames.eBookDebug.CREADO)
                        End If

                        ' Actividad
                        .ActivityTypeName = Row(FieldNames.ScheduleAppointment.ACTIVITYTYPENAME).ToString().Trim

                        ' Usuario asignado
                        .AssignedUser = Row(FieldNames.ScheduleAppointment.ASIGNADO).ToString().Trim

                        ' Fecha de cancelación
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.CANCELATIONDATE))) Then
                            ' The guard matters for date columns: assigning DBNull to a Date
                            ' property would fail the conversion.
                            .CancelationDate = Row(FieldNames.ScheduleAppointment.CANCELATIONDATE)
                        End If

                        ' Comentario
                        .Comment = Row(FieldNames.ScheduleAppointment.COMMENT).ToString().Trim

                        ' Fecha de finalización
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.ENDDATE))) Then
                            ' End date is read only when present. The write paths send it only
                            ' when it passes their own date test, so rows may have it empty.
                            .EndDate = Row(FieldNames.ScheduleAppointment.ENDDATE)
                        End If

                        ' Fecha estimada
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.ESTIMATEDDATE))) Then
                            ' Estimated date follows the same guarded pattern.
                            .EstimatedDate = Row(FieldNames.ScheduleAppointment.ESTIMATEDDATE)
                        End If

                        ' Ayuda 1
                        .Help1 = Row(FieldNames.ScheduleAppointment.HELP1).ToString().Trim

                        ' ID de ayuda 1
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.HELPID1))) Then
                            ' The Object from the row is converted implicitly to the type of
                            ' HelpId1. A value that cannot convert raises an exception, which is
                            ' logged and rethrown.
                            .HelpId1 = Row(FieldNames.ScheduleAppointment.HELPID1)
                        End If

                        ' Ayuda 2
                        .Help2 = Row(FieldNames.ScheduleAppointment.HELP2).ToString().Trim

                        ' ID de ayuda 2
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.HELPID2))) Then
                            ' Same conversion rule as HelpId1.
                            .HelpId2 = Row(FieldNames.ScheduleAppointment.HELPID2)
                        End If

                        ' Ayuda 3
                        .Help3 = Row(FieldNames.ScheduleAppointment.HELP3).ToString().Trim

                        ' ID de ayuda 3
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.HELPID3))) Then
                            ' Same conversion rule as HelpId1.
                            .HelpId3 = Row(FieldNames.ScheduleAppointment.HELPID3)
                        End If

                        ' Alta prioridad
                        .HighPriority = Row(FieldNames.ScheduleAppointment.HIGHPRIORITY).ToString().Trim

                        ' Fecha de modificación
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.MODIFICATIONDATE))) Then
                            ' Modification date is guarded like the other dates.
                            .ModificationDate = Row(FieldNames.ScheduleAppointment.MODIFICATIONDATE)
                        End If

                        ' Fecha original
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.ORIGINALDATE))) Then
                            ' Original date is guarded like the other dates. Among the write
                            ' paths, only Insert and InsertAppointment send it.
                            .OriginalDate = Row(FieldNames.ScheduleAppointment.ORIGINALDATE)
                        End If

                        ' Fecha de reprogramación
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.REPROGDATE))) Then
                            ' Reprogramming date is guarded like the other dates.
                            .ReprogDate = Row(FieldNames.ScheduleAppointment.REPROGDATE)
                        End If

                        ' Fecha de inicio
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.STARDATE))) Then
                            ' Start date is guarded like the other dates.
                            .StartDate = Row(FieldNames.ScheduleAppointment.STARDATE)
                        End If

                        ' Hora de inicio
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.STARTHOUR))) Then
                            ' CInt accepts a numeric column or numeric text. For example, a stored
                            ' "9" becomes 9. The write paths send the hour with the Texto field
                            ' type, and this conversion turns it back into a number.
                            .StartHour = CInt(Row(FieldNames.ScheduleAppointment.STARTHOUR))
                        End If

                        ' Minuto de inicio
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.STARTMINUTE))) Then
                            ' The minute is converted the same way as the hour.
                            .StartMinute = CInt(Row(FieldNames.ScheduleAppointment.STARTMINUTE))
                        End If

                        ' ID del estado
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.STATUSID))) Then
                            ' The integer is cast straight to eStatus. Visual Basic allows any
                            ' Integer in an enum, so a stored number that has no named member is
                            ' kept as that raw number rather than rejected.
                            .StatusId = CType(CInt(Row(FieldNames.ScheduleAppointment.STATUSID)), CLS_ScheduleAppointmentInfo.eStatus)
                        End If

                        ' Subactividad
                        .SubActivityTypeName = Row(FieldNames.ScheduleAppointment.SUBACTIVITYTYPENAME).ToString().Trim

                        ' Supervisor
                        .Supervisor = Row(FieldNames.ScheduleAppointment.SUPERVISOR).ToString().Trim

                        ' Toma el código del libro desde el mismo reporte
                        .ScheduleConfigCode = Row(FieldNames.ScheduleAppointment.SCHEDULECONFIG).ToString().Trim

                        ' Only a stored value equal to 1 sets Notify. A value of 0, or any other
                        ' value, leaves the entity's default. AndAlso stops at the DBNull test, so
                        ' a null column is never compared with 1. The write paths store Notify as
                        ' 1 or 0, which matches this test.
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.NOTIFY)) AndAlso Row(FieldNames.ScheduleAppointment.NOTIFY) = 1) Then
                            .Notify = True
                        End If

                        ' Resultado
                        .Resultado = Row(FieldNames.ScheduleAppointment.RESULTADO).ToString().Trim

                        ' Meta
                        .Meta = Row(FieldNames.ScheduleAppointment.META).ToString().Trim

                        ' Supervisor2
                        .Supervisor2 = Row(FieldNames.ScheduleAppointment.SUPERVISOR2).ToString().Trim

                        ' AsignadoPor
                        .AsignadoPor = Row(FieldNames.ScheduleAppointment.ASIGNADOPOR).ToString().Trim

                        ' Enterado
                        .Enterado = Row(FieldNames.ScheduleAppointment.ENTERADO).ToString().Trim

                        ' Todo el día
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.ALLDAY)) AndAlso Row(FieldNames.ScheduleAppointment.ALLDAY) = 1) Then
                            ' AllDay uses the same 1-only rule as Notify. InsertAppointment and
                            ' UpdateAppointment write it as 1 or 0.
                            .AllDay = True
                        End If

                        ' Ubicación
                        .Location = Row(FieldNames.ScheduleAppointment.LOCATION).ToString().Trim

                        ' Porcentaje completado
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.PERCENTCOMPLETE))) Then
                            ' The value passes through ToString().Trim before CInt. For example, "
                            ' 75 " gives 75. Decimal text is rounded to the nearest even integer,
                            ' so "12.5" gives 12. Non-numeric text raises InvalidCastException,
                            ' which is logged and rethrown.
                            .PercentComplete = CInt(Row(FieldNames.ScheduleAppointment.PERCENTCOMPLETE).ToString().Trim)
                        End If

                        ' Recordatorio
                        .ReminderInfo = Row(FieldNames.ScheduleAppointment.REMINDERINFO).ToString().Trim

                        ' Tipo
                        If (Not IsDBNull(Row(FieldNames.ScheduleAppointment.TYPE))) Then
                            ' Type is parsed the same way as PercentComplete: trimmed text, then
                            ' CInt.
                            .Type = CInt(Row(FieldNames.ScheduleAppointment.TYPE).ToString().Trim)
                        End If

                    End With
                Else
                    ' Raised inside the Try block, so the message also reaches the console before
                    ' leaving the method.
                    Throw New Exception("El parámetro no puede ser un objeto nulo")
                End If

            Catch ex As Exception
                ' Logs and rethrows, so a mapping failure in FindBy's loop aborts the whole
                ' search.
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' Arroja la excepcion hacia la capa superior
                Throw ex
            End Try

            ' Returned only when the row was not Nothing. Every other path leaves through an
            ' exception.
            Return ScheduleAppointmentInfoEntity

        End Function


        ''' <summary>
        ''' Inserts a new appointment into the chosen book and returns whatever InsertinBook
        ''' reports. It does not send CancelationDate, EndDate or ReprogDate. It also does not send
        ''' ALLDAY, LOCATION, PERCENTCOMPLETE, REMINDERINFO or TYPE; those are written only by
        ''' InsertAppointment. Exceptions are logged and rethrown.
        ''' </summary>
        Public Function Insert(ByVal SchedulaAppointmentInfo As CLS_ScheduleAppointmentInfo) As Integer

            Dim lista As New List(Of CLS_FieldValues)
            Dim objScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo
            Dim numregistro As Integer

            Try

                ' Obtiene la entidad
                objScheduleAppointmentInfo = SchedulaAppointmentInfo

                ' Establece el código completo si esta definido el libro
                If Not Me.ScheduleConfigInfo Is Nothing Then
                    ' The book code is filled in only when a book is configured and the entity
                    ' carries no code. For example, with a configured Code of "ABC" and an empty
                    ' ScheduleConfigCode, the row is stored with "ABC". A code the caller already
                    ' set is kept.
                    If String.IsNullOrEmpty(objScheduleAppointmentInfo.ScheduleConfigCode) Then
                        objScheduleAppointmentInfo.ScheduleConfigCode = Me.ScheduleConfigInfo.Code
                    End If
                End If

                ' Each entry pairs a column name, the value and a field type (Texto, Numero or
                ' Fecha). InsertinBook receives this list as the set of columns to write.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ACTIVITYTYPENAME, objScheduleAppointmentInfo.ActivityTypeName, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADO, objScheduleAppointmentInfo.AssignedUser, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.COMMENT, objScheduleAppointmentInfo.Comment, ModEnums.FieldType.Texto))

                ' Dates on or before New Date(1901, 1, 1) are left out of the list. An unset Date
                ' holds Date.MinValue, so it fails this test and the column is simply not written.
                If (objScheduleAppointmentInfo.EstimatedDate > New Date(1901, 1, 1)) Then
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ESTIMATEDDATE, objScheduleAppointmentInfo.EstimatedDate, ModEnums.FieldType.Fecha))
                End If

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP1, objScheduleAppointmentInfo.Help1, ModEnums.FieldType.Texto))

                ' Help IDs are sent on every insert, whatever value they hold; there is no test
                ' for an unset ID.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID1, objScheduleAppointmentInfo.HelpId1, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP2, objScheduleAppointmentInfo.Help2, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID2, objScheduleAppointmentInfo.HelpId2, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP3, objScheduleAppointmentInfo.Help3, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID3, objScheduleAppointmentInfo.HelpId3, ModEnums.FieldType.Numero))

                ' HighPriority is a text field on both the read side and the write side.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HIGHPRIORITY, objScheduleAppointmentInfo.HighPriority, ModEnums.FieldType.Texto))

                ' Same cutoff rule as EstimatedDate.
                If objScheduleAppointmentInfo.ModificationDate > New Date(1901, 1, 1) Then
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.MODIFICATIONDATE, objScheduleAppointmentInfo.ModificationDate, ModEnums.FieldType.Fecha))
                End If

                ' OriginalDate is written here and in InsertAppointment, but neither update path
                ' sends it.
                If objScheduleAppointmentInfo.OriginalDate > New Date(1901, 1, 1) Then
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ORIGINALDATE, objScheduleAppointmentInfo.OriginalDate, ModEnums.FieldType.Fecha))
                End If

                ' Start date uses the cutoff here. Update and UpdateAppointment, by contrast, send
                ' StartDate unconditionally.
                If objScheduleAppointmentInfo.StartDate > New Date(1901, 1, 1) Then
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARDATE, objScheduleAppointmentInfo.StartDate, ModEnums.FieldType.Fecha))
                End If


                ' The hour is sent with the Texto field type. GetEntityObject converts it back
                ' with CInt on read.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTHOUR, objScheduleAppointmentInfo.StartHour, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTMINUTE, objScheduleAppointmentInfo.StartMinute, ModEnums.FieldType.Texto))

                ' The eStatus value goes in with the Numero field type.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STATUSID, objScheduleAppointmentInfo.StatusId, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBACTIVITYTYPENAME, objScheduleAppointmentInfo.SubActivityTypeName, ModEnums.FieldType.Texto))

                ' Supervisor
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR, objScheduleAppointmentInfo.Supervisor, ModEnums.FieldType.Texto))

                ' Código del libro
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SCHEDULECONFIG, objScheduleAppointmentInfo.ScheduleConfigCode, ModEnums.FieldType.Texto))

                ' Resultado is copied as is, like the other text fields.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.RESULTADO, objScheduleAppointmentInfo.Resultado, ModEnums.FieldType.Texto))

                ' SUBJECT and the VOLUME, NUMBER and ISBN from/to columns are always written as
                ' String.Empty, including the ones typed Numero. Whatever the entity holds, every
                ' insert stores them blank.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBJECT, String.Empty, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMEFROM, String.Empty, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMETO, String.Empty, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERFROM, String.Empty, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERTO, String.Empty, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNFROM, String.Empty, ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNTO, String.Empty, ModEnums.FieldType.Numero))

                ' Notify becomes 1 or 0, the same encoding that GetEntityObject tests with "= 1".
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NOTIFY, IIf(objScheduleAppointmentInfo.Notify, 1, 0), ModEnums.FieldType.Numero))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.META, objScheduleAppointmentInfo.Meta, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR2, objScheduleAppointmentInfo.Supervisor2, ModEnums.FieldType.Texto))

                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADOPOR, objScheduleAppointmentInfo.AsignadoPor, ModEnums.FieldType.Texto))

                ' ENTERADO is the last column sent by this method. After the list is built, the
                ' target book is chosen exactly as on the read paths: ConstBookName when
                ' ScheduleConfigInfo is Nothing, BookId otherwise.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENTERADO, objScheduleAppointmentInfo.Enterado, ModEnums.FieldType.Texto))

                ' Si el libro no está definido, entonces inserta sobre el libro de agenda
                If (ScheduleConfigInfo Is Nothing) Then
                    ' Inserta en el schedule
                    numregistro = Functions.InsertinBook(ConstBookName, lista, Nothing, Me.ConnectionString)
                Else
                    ' Inserta en la agenda basada en schedule
                    numregistro = Functions.InsertinBook(Me.ScheduleConfigInfo.BookId, lista, Nothing, Me.ConnectionString)
                End If


            Catch ex As Exception
                ' Failures are logged and rethrown. Insert never returns a sentinel value;
                ' contrast Update, which returns -1.
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' Arroja la excepcion hacia la capa superior
                Throw ex
            End Try

            ' Holds the value returned by InsertinBook for the book that was chosen.
            Return numregistro

        End Function

        ''' <summary>
        ''' Writes the entity's fields over the row identified by its Id and returns UpdateinBook's
        ''' result. Any exception is swallowed after logging and reported as -1, so callers must
        ''' test for -1. Compared with Insert, it adds CancelationDate, EndDate and ReprogDate, and
        ''' it omits OriginalDate and the newer agenda columns.
        ''' </summary>
        Public Function Update(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo) As Long

            Dim Lista As New List(Of CLS_FieldValues)
            Dim objScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo
            Dim numregistro As Long

            Try

                ' Obtiene la entidad
                objScheduleAppointmentInfo = ScheduleAppointmentInfo

                ' Establece el código completo si esta definido el libro
                If Not Me.ScheduleConfigInfo Is Nothing Then
                    ' Same book-code fill-in as Insert: it applies only when a book is configured
                    ' and the code is empty.
                    If String.IsNullOrEmpty(objScheduleAppointmentInfo.ScheduleConfigCode) Then
                        objScheduleAppointmentInfo.ScheduleConfigCode = Me.ScheduleConfigInfo.Code
                    End If
                End If

                ' ID is written with the entity's own Id, the same value used below to locate the
                ' row, so the key stays the same. DeleteAppointment uses this same ID column to
                ' store a negative key.
                Lista.Add(New CLS_FieldValues(FieldNames.eBookDebug.ID, objScheduleAppointmentInfo.Id, ModEnums.FieldType.Numero))

                ' Actividad
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ACTIVITYTYPENAME, objScheduleAppointmentInfo.ActivityTypeName, ModEnums.FieldType.Texto))

                ' Usuario asignado
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADO, objScheduleAppointmentInfo.AssignedUser, ModEnums.FieldType.Texto))

                ' Fecha de cancelación
                If objScheduleAppointmentInfo.CancelationDate > New Date(1901, 1, 1) Then
                    ' The cancellation date is sent only when it is later than the cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.CANCELATIONDATE, objScheduleAppointmentInfo.CancelationDate, ModEnums.FieldType.Fecha))
                End If

                ' Comentarios del registro
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.COMMENT, objScheduleAppointmentInfo.Comment, ModEnums.FieldType.Texto))

                ' Fecha de finalización
                If objScheduleAppointmentInfo.EndDate > New Date(1901, 1, 1) Then
                    ' The end date uses the same cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENDDATE, objScheduleAppointmentInfo.EndDate, ModEnums.FieldType.Fecha))
                End If

                ' Fecha estimada
                If objScheduleAppointmentInfo.EstimatedDate > New Date(1901, 1, 1) Then
                    ' The estimated date uses the same cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ESTIMATEDDATE, objScheduleAppointmentInfo.EstimatedDate, ModEnums.FieldType.Fecha))
                End If

                ' Ayuda 1
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP1, objScheduleAppointmentInfo.Help1, ModEnums.FieldType.Texto))

                ' ID Ayuda 1
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID1, objScheduleAppointmentInfo.HelpId1, ModEnums.FieldType.Numero))

                ' Ayuda 2
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP2, objScheduleAppointmentInfo.Help2, ModEnums.FieldType.Texto))

                ' ID Ayuda 2
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID2, objScheduleAppointmentInfo.HelpId2, ModEnums.FieldType.Numero))

                ' Ayuda 3
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP3, objScheduleAppointmentInfo.Help3, ModEnums.FieldType.Texto))

                ' ID Ayuda 3
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID3, objScheduleAppointmentInfo.HelpId3, ModEnums.FieldType.Numero))

                ' Alta prioridad
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HIGHPRIORITY, objScheduleAppointmentInfo.HighPriority, ModEnums.FieldType.Texto))

                ' Fecha de modificación
                If objScheduleAppointmentInfo.ModificationDate > New Date(1901, 1, 1) Then
                    ' The modification date uses the same cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.MODIFICATIONDATE, objScheduleAppointmentInfo.ModificationDate, ModEnums.FieldType.Fecha))
                End If

                ' Fecha de reprogramación
                If objScheduleAppointmentInfo.ReprogDate > New Date(1901, 1, 1) Then
                    ' ReprogDate uses the cutoff. The StartDate entry that follows has no test, so
                    ' an unset StartDate is passed as Date.MinValue.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.REPROGDATE, objScheduleAppointmentInfo.ReprogDate, ModEnums.FieldType.Fecha))
                End If

                ' Fecha de inicio
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARDATE, objScheduleAppointmentInfo.StartDate, ModEnums.FieldType.Fecha))

                ' Hora
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTHOUR, objScheduleAppointmentInfo.StartHour, ModEnums.FieldType.Texto))

                ' Minuto
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTMINUTE, objScheduleAppointmentInfo.StartMinute, ModEnums.FieldType.Texto))

                ' Status
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STATUSID, objScheduleAppointmentInfo.StatusId, ModEnums.FieldType.Numero))

                ' SubActividad
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBACTIVITYTYPENAME, objScheduleAppointmentInfo.SubActivityTypeName, ModEnums.FieldType.Texto))

                ' Supervisor
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR, objScheduleAppointmentInfo.Supervisor, ModEnums.FieldType.Texto))

                ' Código del libro
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SCHEDULECONFIG, objScheduleAppointmentInfo.ScheduleConfigCode, ModEnums.FieldType.Texto))

                ' Resultado is written as text.
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.RESULTADO, objScheduleAppointmentInfo.Resultado, ModEnums.FieldType.Texto))

                ' As in Insert, SUBJECT and the range columns below are reset to empty on every
                ' update.
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBJECT, String.Empty, ModEnums.FieldType.Texto))

                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMEFROM, String.Empty, ModEnums.FieldType.Numero))

                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMETO, String.Empty, ModEnums.FieldType.Numero))

                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERFROM, String.Empty, ModEnums.FieldType.Numero))

                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERTO, String.Empty, ModEnums.FieldType.Numero))

                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNFROM, String.Empty, ModEnums.FieldType.Numero))

                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNTO, String.Empty, ModEnums.FieldType.Numero))

                ' Notificar
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NOTIFY, IIf(objScheduleAppointmentInfo.Notify, 1, 0), ModEnums.FieldType.Numero))

                ' Meta
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.META, objScheduleAppointmentInfo.Meta, ModEnums.FieldType.Texto))

                ' Supervisor2
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR2, objScheduleAppointmentInfo.Supervisor2, ModEnums.FieldType.Texto))

                ' AsignadoPor
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADOPOR, objScheduleAppointmentInfo.AsignadoPor, ModEnums.FieldType.Texto))

                ' Enterado
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENTERADO, objScheduleAppointmentInfo.Enterado, ModEnums.FieldType.Texto))

                ' Si el libro no está definido, entonces inserta sobre el libro de agenda
                If (ScheduleConfigInfo Is Nothing) Then
                    ' Inserta en el schedule
                    numregistro = Functions.UpdateinBook(ConstBookName, Lista, Nothing, objScheduleAppointmentInfo.Id, Me.ConnectionString)
                Else
                    ' Inserta en la agenda basada en schedule	
                    numregistro = Functions.UpdateinBook(ScheduleConfigInfo.BookId, Lista, Nothing, objScheduleAppointmentInfo.Id, Me.ConnectionString)
                End If

            Catch ex As Exception
                ' The error is logged only; nothing is rethrown from this method.
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' -1 is the failure marker. The success value is whatever UpdateinBook returned.
                numregistro = -1
            End Try

            ' Returns UpdateinBook's result or -1.
            Return numregistro

        End Function

        ''' <summary>Realiza el borrado de la información en el motor</summary>
        Public Function DeleteAppointment(ByVal Id As Integer) As Long

            ' Deletes softly by rewriting the row's ID as its negative. The row is located by the
            ' positive Id. For example, Id 42 becomes -42, after which GetEntityObject(42) finds
            ' no row. An Id of 0 stays 0, so nothing changes. Integer.MinValue cannot be negated,
            ' so the resulting overflow exception makes the method return -1.
            Dim Lista As New List(Of CLS_FieldValues)
            Dim NumRegistro As Long

            Try

                ' Se marca como eliminado si se cambia a negativo el ID
                Lista.Add(New CLS_FieldValues(FieldNames.eBookDebug.ID, (-Id), ModEnums.FieldType.Numero))

                ' Determina el libro
                If (Me.ScheduleConfigInfo Is Nothing) Then
                    ' Routes to the same book that inserts and reads use.
                    NumRegistro = Functions.UpdateinBook(ConstBookName, Lista, Nothing, Id, Me.ConnectionString)
                Else
                    NumRegistro = Functions.UpdateinBook(Me.ScheduleConfigInfo.BookId, Lista, Nothing, Id, Me.ConnectionString)
                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' Any failure, including the overflow case, is reported as -1 rather than thrown.
                NumRegistro = -1
            End Try

            Return NumRegistro

        End Function


        ''' <summary>
        ''' Runs a query-by-example search. Each property of the argument is compared with the same
        ''' property of a freshly constructed entity, and only the properties that differ become
        ''' WHERE clauses, joined by AND. A clause on the book's code is always added. It returns
        ''' Nothing, not an empty list, when nothing matches. It throws for a Nothing argument or an
        ''' unresolved table. Every exception is rewrapped as a new Exception carrying only the
        ''' message.
        ''' </summary>
        Public Function FindBy(ScheduleAppointment As CLS_ScheduleAppointmentInfo) As List(Of CLS_ScheduleAppointmentInfo)

            Dim filter As StringBuilder
            Dim isBookSetted As Boolean
            Dim ScheduleAppointmentEntity As CLS_ScheduleAppointmentInfo
            Dim dmaScheduleAppointmentEntity As CLS_ScheduleAppointmentInfo
            Dim dtResult As System.Data.DataTable
            Dim rowItem As System.Data.DataRow
            Dim ScheduleAppointmentList As List(Of CLS_ScheduleAppointmentInfo) = Nothing
            Dim ScheduleAppointmentInfoList As List(Of CLS_ScheduleAppointmentInfo)
            Dim simpleSQLSentence As String
            Dim mensaje_ex As String

            Try

                ' Evalua los parámetros
                If (Not ScheduleAppointment Is Nothing) Then

                    ' Crea el repositorio
                    Dim repositorioResourceConfig As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                    Dim tableName As String

                    ' Starts empty and is always replaced by one of the two branches below before
                    ' it is used.
                    Dim codeBook As String = String.Empty

                    ' Verifica si el libro está seleccionado
                    isBookSetted = Not ScheduleConfigInfo Is Nothing

                    ' A configured book supplies both the table name and the code used in the
                    ' final filter.
                    If (isBookSetted = True) Then
                        tableName = repositorioResourceConfig.GetHeaderTableName(ScheduleConfigInfo.BookId)
                        codeBook = ScheduleConfigInfo.Code
                    Else
                        tableName = repositorioResourceConfig.GetHeaderTableName(ConstBookName)
                        ' Without a book, rows must carry the fallback name itself in
                        ' SCHEDULECONFIG.
                        codeBook = ConstBookName
                    End If

                    ' An empty table name takes the Else branch and throws. GetEntityObject(Id)
                    ' quietly returns Nothing in the same case.
                    If (Not String.IsNullOrEmpty(tableName)) Then
                        ' Crea la instancia para operar contra la entidad
                        ' ModificationDate defaults to the moment an object is made, so the two defaults differ and are no filter.
                        dmaScheduleAppointmentEntity = New CLS_ScheduleAppointmentInfo With {.ModificationDate = ScheduleAppointment.ModificationDate}
                        ' The filter accumulates clauses. Each block prepends " AND " only when
                        ' text is already present. For example, two criteria give "A='x' AND
                        ' B='y'", with no leading AND.
                        filter = New StringBuilder()

                        ' Actividad
                        If (ScheduleAppointment.ActivityTypeName.Trim.ToUpper() <> dmaScheduleAppointmentEntity.ActivityTypeName.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.ACTIVITYTYPENAME, Funciones.sqlEscape(ScheduleAppointment.ActivityTypeName)))
                        End If

                        ' Usuario asignado
                        If (ScheduleAppointment.AssignedUser.Trim.ToUpper() <> dmaScheduleAppointmentEntity.AssignedUser.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.ASIGNADO, Funciones.sqlEscape(ScheduleAppointment.AssignedUser)))
                        End If

                        ' Fecha de cancelación
                        If (ScheduleAppointment.CancelationDate <> dmaScheduleAppointmentEntity.CancelationDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' Dates are written inside quotes using String.Format's default text
                            ' form for a Date, which follows the current culture. The database
                            ' must be able to read that form.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.CANCELATIONDATE, ScheduleAppointment.CancelationDate))
                        End If

                        ' Comentarios
                        If (ScheduleAppointment.Comment.Trim.ToUpper() <> dmaScheduleAppointmentEntity.Comment.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.COMMENT, Funciones.sqlEscape(ScheduleAppointment.Comment)))
                        End If

                        ' Fecha de finalización
                        If (ScheduleAppointment.EndDate <> dmaScheduleAppointmentEntity.EndDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The end date uses the same quoted default text form.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.ENDDATE, ScheduleAppointment.EndDate))
                        End If

                        ' Fecha estimada de finalización
                        If (ScheduleAppointment.EstimatedDate <> dmaScheduleAppointmentEntity.EstimatedDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The estimated date uses the same quoted default text form.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.ESTIMATEDDATE, ScheduleAppointment.EstimatedDate))
                        End If

                        ' Ayuda
                        If (ScheduleAppointment.Help1.Trim.ToUpper() <> dmaScheduleAppointmentEntity.Help1.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' Help text is compared trimmed and case-insensitively, and the
                            ' escaped value goes into the clause.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HELP1, Funciones.sqlEscape(ScheduleAppointment.Help1)))

                        End If

                        ' Identificador de la ayuda 1
                        If (ScheduleAppointment.HelpId1 <> dmaScheduleAppointmentEntity.HelpId1) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' Numeric IDs are also quoted. For example, HelpId1 5 gives "<HELPID1
                            ' column>='5'".
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HELPID1, ScheduleAppointment.HelpId1))
                        End If

                        ' Ayuda 2
                        If (ScheduleAppointment.Help2.Trim.ToUpper() <> dmaScheduleAppointmentEntity.Help2.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HELP2, Funciones.sqlEscape(ScheduleAppointment.Help2)))
                        End If

                        ' Identificador de la ayuda 2
                        If (ScheduleAppointment.HelpId2 <> dmaScheduleAppointmentEntity.HelpId2) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' Same quoted numeric form as HelpId1.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HELPID2, ScheduleAppointment.HelpId2))
                        End If

                        ' Ayuda 3
                        If (ScheduleAppointment.Help3.Trim.ToUpper() <> dmaScheduleAppointmentEntity.Help3.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HELP3, Funciones.sqlEscape(ScheduleAppointment.Help3)))
                        End If

                        ' Identificador de la ayuda 3
                        If (ScheduleAppointment.HelpId3 <> dmaScheduleAppointmentEntity.HelpId3) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' Same quoted numeric form as HelpId1.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HELPID3, ScheduleAppointment.HelpId3))
                        End If

                        ' Alta prioridad
                        If (ScheduleAppointment.HighPriority.Trim.ToUpper() <> dmaScheduleAppointmentEntity.HighPriority.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' High priority follows the text-comparison rule.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.HIGHPRIORITY, Funciones.sqlEscape(ScheduleAppointment.HighPriority)))
                        End If

                        ' Identificador del registro
                        If (ScheduleAppointment.Id <> dmaScheduleAppointmentEntity.Id) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' A non-default Id excludes that record instead of selecting it. For
                            ' example, Id 7 adds "<ID column><>'7'", so the result holds every
                            ' other matching appointment.
                            filter.Append(String.Format("{0}<>'{1}'", FieldNames.eBookDebug.ID, ScheduleAppointment.Id))
                        End If

                        ' Fecha de modificación
                        If (ScheduleAppointment.ModificationDate <> dmaScheduleAppointmentEntity.ModificationDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The template copied this ModificationDate when it was created, so as
                            ' long as the property returns what it was given, the two values
                            ' compare equal and no clause is added.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.MODIFICATIONDATE, ScheduleAppointment.ModificationDate))
                        End If

                        ' Fecha original
                        If (ScheduleAppointment.OriginalDate <> dmaScheduleAppointmentEntity.OriginalDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The original date uses the quoted date form.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.ORIGINALDATE, ScheduleAppointment.OriginalDate))
                        End If

                        ' Fecha de reprogramación
                        If (ScheduleAppointment.ReprogDate <> dmaScheduleAppointmentEntity.ReprogDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The reprogramming date uses the quoted date form.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.REPROGDATE, ScheduleAppointment.ReprogDate))
                        End If

                        ' Fecha de inicio
                        If (ScheduleAppointment.StartDate <> dmaScheduleAppointmentEntity.StartDate) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The start date uses the quoted date form.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.STARDATE, ScheduleAppointment.StartDate))
                        End If

                        ' Hora de inicio
                        If (ScheduleAppointment.StartHour <> dmaScheduleAppointmentEntity.StartHour) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The start hour is quoted like the numeric IDs.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.STARTHOUR, ScheduleAppointment.StartHour))
                        End If

                        ' Minuto de inicio
                        If (ScheduleAppointment.StartMinute <> dmaScheduleAppointmentEntity.StartMinute) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The start minute is quoted like the numeric IDs.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.STARTMINUTE, ScheduleAppointment.StartMinute))
                        End If

                        ' Identificador del estado
                        If (ScheduleAppointment.StatusId <> dmaScheduleAppointmentEntity.StatusId) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.STATUSID, ScheduleAppointment.StatusId))
                        End If

                        ' Subactividad
                        If (ScheduleAppointment.SubActivityTypeName.Trim.ToUpper() <> dmaScheduleAppointmentEntity.SubActivityTypeName.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The subactivity follows the text-comparison rule.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.SUBACTIVITYTYPENAME, Funciones.sqlEscape(ScheduleAppointment.SubActivityTypeName)))
                        End If

                        ' Supervisor
                        If (ScheduleAppointment.Supervisor.Trim.ToUpper() <> dmaScheduleAppointmentEntity.Supervisor.Trim.ToUpper()) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' The supervisor follows the text-comparison rule.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.SUPERVISOR, Funciones.sqlEscape(ScheduleAppointment.Supervisor)))
                        End If

                        ' Identificador del libro
                        If (String.Compare(ScheduleAppointment.ScheduleConfigCode, dmaScheduleAppointmentEntity.ScheduleConfigCode, True) <> 0) Then
                            If (filter.ToString().Trim() <> String.Empty) Then
                                filter.Append(" AND ")
                            End If
                            ' This clause is unqualified and comes from the caller. The
                            ' table-qualified book clause added below also applies, so a caller
                            ' code different from codeBook leaves no row able to match both.
                            filter.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.SCHEDULECONFIG, Funciones.sqlEscape(ScheduleAppointment.ScheduleConfigCode)))
                        End If

                        ' From here on the WHERE clause always holds at least the book clause. For
                        ' example: "SELECT * FROM T WHERE A='x' AND T.<SCHEDULECONFIG
                        ' column>='code'".
                        If (filter.ToString().Trim() <> String.Empty) Then
                            filter.Append(" AND ")
                        End If

                        ' Añade el filtro de código de libro
                        filter.Append(String.Format("{0}.{1}='{2}'", tableName, FieldNames.ScheduleAppointment.SCHEDULECONFIG, codeBook))

                        ' Construye la sentencia
                        simpleSQLSentence = String.Format("SELECT * FROM {0} WHERE {1}",
                                                      tableName, filter.ToString())

                        ' Realiza la consulta
                        dtResult = SQL.SQLDisconectedSchema.ExecuteDatatable(simpleSQLSentence, Me.ConnectionString)

                        ' Evalua el resultado
                        If (Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0) Then
                            ' The list is created only once rows exist, which is why an empty
                            ' search returns Nothing.
                            ScheduleAppointmentInfoList = New List(Of CLS_ScheduleAppointmentInfo)

                            ' Each row is mapped through GetEntityObject(Row). A single bad row
                            ' throws out of the loop, and no partial list is returned.
                            For Each rowItem In dtResult.Rows
                                ' Mapea el datarow a la entidad
                                ScheduleAppointmentEntity = Me.GetEntityObject(rowItem)
                                ' Rows are added in the order the database returned them. No
                                ' sorting is applied here.
                                ScheduleAppointmentInfoList.Add(ScheduleAppointmentEntity)
                            Next

                            ' The local list becomes the method's result only after every row has
                            ' mapped without error.
                            ScheduleAppointmentList = ScheduleAppointmentInfoList
                        End If
                    Else
                        ' This error is raised inside the Try block, so it is caught and rewrapped
                        ' below like any other.
                        Throw New Exception(String.Format("No se pudo obtener el nombre de la tabla maestra para el libro: {0}", ConstBookName))
                    End If

                Else
                    ' A Nothing argument is reported with this message, also rewrapped below.
                    Throw New Exception("Error en el parámetro")
                End If


            Catch ex As Exception
                ' The original exception's type and stack are dropped. Only its message survives,
                ' with this prefix added.
                mensaje_ex = String.Format("Not caught exception: {0}", ex.Message)
                Console.WriteLine(mensaje_ex)

                ' Callers always receive a plain Exception from this method, never the original
                ' exception type.
                Throw New Exception(mensaje_ex)
            End Try

            ' Returns Nothing when no row matched; otherwise the filled list.
            Return ScheduleAppointmentList

        End Function


        ''' <summary>Recupera un simple reporte, en donde solo se especifica el filtro.</summary>
        ''' <param name="PredefinedFilter">Filtro predefinido que se concatena con el ya definido, como por ejemplo: Userlogin</param>
        ''' <returns></returns>
        Public Function GetSimpleReport(ByVal PredefinedFilter As String) As DataTable

            ' strFiltro collects the caller's filter followed by the book-code clause.
            Dim strFiltro As StringBuilder
            Dim schedule_TableName As String
            Dim strSentenciaInterna As StringBuilder
            Dim dtResult As DataTable = Nothing
            ' The repository shares this instance's connection string for the table lookup.
            Dim objSchedule As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim headerScheduleCode As String

            ' The book is chosen as everywhere else, and headerScheduleCode becomes the value that
            ' SCHEDULECONFIG must equal.
            If Not Me.ScheduleConfigInfo Is Nothing Then
                schedule_TableName = objSchedule.GetHeaderTableName(Me.ScheduleConfigInfo.BookId)
                headerScheduleCode = Me.ScheduleConfigInfo.Code
            Else
                schedule_TableName = objSchedule.GetHeaderTableName(ConstBookName)
                headerScheduleCode = ConstBookName
            End If

            ' This method has no Try block. Lookup and query errors reach the caller unchanged,
            ' and an unresolved table throws in the Else branch.
            If (Not String.IsNullOrEmpty(schedule_TableName)) Then

                ' Construye el filtro
                strFiltro = New StringBuilder

                ' Añade el filtro definido por el usuario
                ' el parametro sería como el ejemplo: NOMBRECAMPO1='VALOR1'AND NOMBRECAMPO2='VALOR2' 
                If (Not String.IsNullOrEmpty(PredefinedFilter)) Then
                    ' The caller's filter is appended verbatim, not escaped or checked. The caller
                    ' must pass valid SQL condition text.
                    strFiltro.Append(PredefinedFilter)
                End If

                ' " AND " is added only after a non-blank caller filter. With no filter, the WHERE
                ' clause is just the book clause.
                If (Not String.IsNullOrEmpty(strFiltro.ToString().Trim())) Then
                    strFiltro.Append(" AND ")
                End If

                ' Añade el filtro para el registro del libro
                strFiltro.Append(String.Format("{0}='{1}'", FieldNames.ScheduleAppointment.SCHEDULECONFIG, headerScheduleCode))

                ' Construye la consulta
                strSentenciaInterna = New StringBuilder()
                ' Only four columns are selected: NOMBRE, CODIGO, FECHA_FINAL and ID. These rows
                ' cannot be fed to GetEntityObject(Row), which needs the full column set.
                strSentenciaInterna.Append(String.Format(" SELECT  NOMBRE, CODIGO, FECHA_FINAL, ID FROM {0} ", schedule_TableName))
                ' String.Format calls the StringBuilder's ToString. For example, a filter of
                ' "X='1'" gives "WHERE X='1' AND <SCHEDULECONFIG column>='code'".
                strSentenciaInterna.Append(String.Format(" WHERE {0} ", strFiltro))

                ' Realiza la consulta
                dtResult = SQL.SQLDisconectedSchema.ExecuteDatatable(strSentenciaInterna.ToString, Me.ConnectionString)

            Else
                ' No se puede continuar con la consulta porque no hay libro asociado
                ' Arroja la excepcion hacia la capa superior
                Throw New Exception("No se puede continuar con la consulta porque no hay libro asociado")
            End If

            ' Returns the DataTable from the query. Every path that gets this far has run the
            ' query.
            Return dtResult

        End Function

        ''' <summary>
        ''' Counts rows in the chosen book that match a date-based condition. The book comes from
        ''' the ScheduleConfigInfo parameter, which shadows the property of the same name. A public
        ''' book is counted for all users; a non-public book, or the fallback book, is counted only
        ''' for UserLogin. A Nothing scalar result gives 0.
        ''' </summary>
        Public Function GetExpiredActivitiesNumber(
            ByVal ScheduleConfigInfo As CLS_ScheduleConfigInfo,
            ByVal UserLogin As String,
            ByVal ReferenceDate As Date) As Integer

            Dim objSchedule As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim scheduleTableName As String
            Dim sqlScript As String
            Dim rtnValue As Object
            Dim retValue As Integer
            ' Starts empty and is always overwritten by one of the two branches below.
            Dim headerScheduleCode As String = String.Empty

            ' Obtiene el nombre de la tabla y los codigos
            If Not ScheduleConfigInfo Is Nothing Then
                ' Uses the parameter, not Me.ScheduleConfigInfo, to resolve the table.
                scheduleTableName = objSchedule.GetHeaderTableName(ScheduleConfigInfo.BookId)
                headerScheduleCode = ScheduleConfigInfo.Code
            Else
                ' Fallback to the constant book when the parameter is Nothing.
                scheduleTableName = objSchedule.GetHeaderTableName(CLS_ScheduleAppointment.ConstBookName)
                headerScheduleCode = CLS_ScheduleAppointment.ConstBookName
            End If

            ' The base text ends with WHERE, so one of the two templates below must supply the
            ' entire condition.
            sqlScript = String.Format(" SELECT COUNT(*) FROM {0} WHERE  ", scheduleTableName)

            ' IsPublic is read only when the parameter is set, so a Nothing parameter takes the
            ' per-user branch. SqlConditionalFilter1 receives the formatted date, column and code
            ' as {0} to {2}. SqlConditionalFilter2 receives the escaped user, date, column and
            ' code as {0} to {3}. A Nothing UserLogin is escaped as an empty string. Format turns
            ' ReferenceDate into text using the SqlFormatDate1 pattern.
            If ScheduleConfigInfo IsNot Nothing AndAlso ScheduleConfigInfo.IsPublic Then
                ' Actividades no terminadas, filtradas por fecha estimada
                sqlScript &= String.Format(SqlConditionalFilter1, Format(ReferenceDate, SqlFormatDate1), FieldNames.ScheduleAppointment.SCHEDULECONFIG, headerScheduleCode)
            Else
                ' Actividades no terminadas, filtradas por fecha estimada
                sqlScript &= String.Format(SqlConditionalFilter2, Funciones.sqlEscape(If(UserLogin, String.Empty)), Format(ReferenceDate, SqlFormatDate1), FieldNames.ScheduleAppointment.SCHEDULECONFIG, headerScheduleCode)
            End If

            ' COUNT(*) returns a single value. ExecuteScalar hands back that first cell as an
            ' Object.
            rtnValue = SqlHelper.ExecuteScalar(sqlScript, Me.ConnectionString)

            ' If the scalar comes back as Nothing, retValue keeps the Integer default of 0.
            If Not rtnValue Is Nothing Then
                ' CInt converts the count to Integer.
                retValue = CInt(rtnValue)
            End If

            ' Returns the count, or 0 when the scalar came back as Nothing.
            Return retValue

        End Function


#End Region

#Region "Métodos simplificados"

        ''' <summary>Inserta un nuevo registro de Programación de actividades sobre el libro de agendas </summary>
        Public Function InsertAppointment(ByVal SchedulaAppointmentInfo As CLS_ScheduleAppointmentInfo) As Integer

            ' Inserts a new appointment and, unlike Insert, also writes the newer agenda columns:
            ' ALLDAY, LOCATION, PERCENTCOMPLETE, REMINDERINFO and TYPE. It also adds
            ' CancelationDate, EndDate and ReprogDate. Exceptions are logged and rethrown, and the
            ' result is whatever InsertinBook returns.
            Dim lista As New List(Of CLS_FieldValues)
            Dim objScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo
            Dim numregistro As Integer

            Try

                ' Obtiene la entidad
                objScheduleAppointmentInfo = SchedulaAppointmentInfo

                ' Establece el código completo si esta definido el libro
                If Not Me.ScheduleConfigInfo Is Nothing Then
                    ' Same book-code fill-in as the other write methods.
                    If String.IsNullOrEmpty(objScheduleAppointmentInfo.ScheduleConfigCode) Then
                        objScheduleAppointmentInfo.ScheduleConfigCode = Me.ScheduleConfigInfo.Code
                    End If
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Información del campo de control
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Campo de tipo de actividad
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ACTIVITYTYPENAME, objScheduleAppointmentInfo.ActivityTypeName, ModEnums.FieldType.Texto))

                ' Campo del usuario asignado
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADO, objScheduleAppointmentInfo.AssignedUser, ModEnums.FieldType.Texto))

                ' Campo de fecha de cancelación
                If (objScheduleAppointmentInfo.CancelationDate <> Nothing) Then
                    ' The test is "<> Nothing", meaning any value other than Date.MinValue. So a
                    ' cancellation date before the 1901 cutoff is still written here, while Update
                    ' and UpdateAppointment would drop it.
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.CANCELATIONDATE, objScheduleAppointmentInfo.CancelationDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de comentario
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.COMMENT, objScheduleAppointmentInfo.Comment, ModEnums.FieldType.Texto))

                ' Campo de fecha de final
                If (objScheduleAppointmentInfo.EndDate <> Nothing) Then
                    ' The end date uses the same "<> Nothing" rule as the cancellation date.
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENDDATE, objScheduleAppointmentInfo.EndDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de fecha estimada
                If (objScheduleAppointmentInfo.EstimatedDate > New Date(1901, 1, 1)) Then
                    ' The estimated date keeps the 1901 cutoff rule.
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ESTIMATEDDATE, objScheduleAppointmentInfo.EstimatedDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de ayuda 1
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP1, objScheduleAppointmentInfo.Help1, ModEnums.FieldType.Texto))

                ' Campo del identificador de la ayuda 1
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID1, objScheduleAppointmentInfo.HelpId1, ModEnums.FieldType.Numero))

                ' Campo de ayuda 2
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP2, objScheduleAppointmentInfo.Help2, ModEnums.FieldType.Texto))

                ' Campo del identificador de la ayuda 2
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID2, objScheduleAppointmentInfo.HelpId2, ModEnums.FieldType.Numero))

                ' Campo de ayuda 3
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP3, objScheduleAppointmentInfo.Help3, ModEnums.FieldType.Texto))

                ' Campo del identificador de la ayuda 3
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID3, objScheduleAppointmentInfo.HelpId3, ModEnums.FieldType.Numero))

                ' Campo de alta prioridad
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HIGHPRIORITY, objScheduleAppointmentInfo.HighPriority, ModEnums.FieldType.Texto))

                ' Campo de fecha de modificación
                If (objScheduleAppointmentInfo.ModificationDate > New Date(1901, 1, 1)) Then
                    ' The modification date keeps the 1901 cutoff rule.
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.MODIFICATIONDATE, objScheduleAppointmentInfo.ModificationDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de fecha original
                If (objScheduleAppointmentInfo.OriginalDate > New Date(1901, 1, 1)) Then
                    ' The original date keeps the 1901 cutoff rule. Neither update method sends it
                    ' later.
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ORIGINALDATE, objScheduleAppointmentInfo.OriginalDate, ModEnums.FieldType.Fecha))
                End If

                ' ReprogDate uses the "<> Nothing" rule. Insert does not send this column at all.
                If (objScheduleAppointmentInfo.ReprogDate <> Nothing) Then
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.REPROGDATE, objScheduleAppointmentInfo.ReprogDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de fecha de inicio
                If (objScheduleAppointmentInfo.StartDate > New Date(1901, 1, 1)) Then
                    ' The start date keeps the 1901 cutoff rule.
                    lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARDATE, objScheduleAppointmentInfo.StartDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo del inicio de la hora
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTHOUR, objScheduleAppointmentInfo.StartHour, ModEnums.FieldType.Texto))

                ' Campo del inicio de minuto
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTMINUTE, objScheduleAppointmentInfo.StartMinute, ModEnums.FieldType.Texto))

                ' Campo del estatus
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STATUSID, objScheduleAppointmentInfo.StatusId, ModEnums.FieldType.Numero))

                ' Campo de la subactividad
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBACTIVITYTYPENAME, objScheduleAppointmentInfo.SubActivityTypeName, ModEnums.FieldType.Texto))

                ' Campo del supervisor
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR, objScheduleAppointmentInfo.Supervisor, ModEnums.FieldType.Texto))

                ' Campo del código del libro
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SCHEDULECONFIG, objScheduleAppointmentInfo.ScheduleConfigCode, ModEnums.FieldType.Texto))

                ' Campo de resultados
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.RESULTADO, objScheduleAppointmentInfo.Resultado, ModEnums.FieldType.Texto))

                ' Campo del tema
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBJECT, String.Empty, ModEnums.FieldType.Texto))

                ' Campo del volumen de/volumen hasta
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMEFROM, String.Empty, ModEnums.FieldType.Numero))
                ' Both ends of the volume range are stored blank, whatever the entity holds.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMETO, String.Empty, ModEnums.FieldType.Numero))

                ' Campo del número de/número hasta
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERFROM, String.Empty, ModEnums.FieldType.Numero))
                ' Both ends of the number range are stored blank.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERTO, String.Empty, ModEnums.FieldType.Numero))

                ' Campo del ISBN de/ISBN hasta
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNFROM, String.Empty, ModEnums.FieldType.Numero))
                ' Both ends of the ISBN range are stored blank.
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNTO, String.Empty, ModEnums.FieldType.Numero))

                ' Campo notificar
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NOTIFY, IIf(objScheduleAppointmentInfo.Notify, 1, 0), ModEnums.FieldType.Numero))

                ' Campo de la meta
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.META, objScheduleAppointmentInfo.Meta, ModEnums.FieldType.Texto))

                ' Campo del supervisor 2
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR2, objScheduleAppointmentInfo.Supervisor2, ModEnums.FieldType.Texto))

                ' Campo del asignado por el usuario
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADOPOR, objScheduleAppointmentInfo.AsignadoPor, ModEnums.FieldType.Texto))

                ' Campo del enterado
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENTERADO, objScheduleAppointmentInfo.Enterado, ModEnums.FieldType.Texto))

                '---------------------------------------------------------------------------
                ' Campos que forman parte de la nueva agenda
                '--------------------------------------------------------------------------

                'All day 
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ALLDAY, IIf(objScheduleAppointmentInfo.AllDay, 1, 0), ModEnums.FieldType.Numero))

                'Location 
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.LOCATION, objScheduleAppointmentInfo.Location, ModEnums.FieldType.Texto))

                'Percent Complete 
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.PERCENTCOMPLETE, objScheduleAppointmentInfo.PercentComplete, ModEnums.FieldType.Numero))

                'Reminder 
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.REMINDERINFO, objScheduleAppointmentInfo.ReminderInfo, ModEnums.FieldType.Texto))

                'Type 
                lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.TYPE, objScheduleAppointmentInfo.Type, ModEnums.FieldType.Numero))


                ' Si el libro no está definido, entonces inserta sobre el libro de agenda
                If (ScheduleConfigInfo Is Nothing) Then
                    ' Inserta en el schedule
                    numregistro = Functions.InsertinBook(ConstBookName, lista, Nothing, Me.ConnectionString)
                Else
                    ' Inserta en la agenda basada en schedule
                    numregistro = Functions.InsertinBook(Me.ScheduleConfigInfo.BookId, lista, Nothing, Me.ConnectionString)
                End If


            Catch ex As Exception
                ' Logged and rethrown, as in Insert.
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' Arroja la excepcion hacia la capa superior
                Throw ex
            End Try

            ' Returns the InsertinBook result.
            Return numregistro

        End Function

        ''' <summary>Actualiza un nuevo registro de Programación de actividades sobre el libro actual </summary>
        Public Function UpdateAppointment(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo) As Long

            ' Updates a row by Id with the same column set as Update, plus the newer agenda
            ' columns. Dates use the 1901 cutoff, except StartDate, which is always sent.
            ' OriginalDate is not in the list. Any exception is logged and turned into a return
            ' value of -1.
            Dim Lista As New List(Of CLS_FieldValues)
            Dim objScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo
            Dim numregistro As Long

            Try

                ' Obtiene la entidad
                objScheduleAppointmentInfo = ScheduleAppointmentInfo

                ' Establece el código completo si esta definido el libro
                If Not Me.ScheduleConfigInfo Is Nothing Then
                    ' Same book-code fill-in as the other write methods.
                    If String.IsNullOrEmpty(objScheduleAppointmentInfo.ScheduleConfigCode) Then
                        objScheduleAppointmentInfo.ScheduleConfigCode = Me.ScheduleConfigInfo.Code
                    End If
                End If


                ' ID is written with the current Id and also serves below as the row locator, so
                ' the key does not change.
                Lista.Add(New CLS_FieldValues(FieldNames.eBookDebug.ID, objScheduleAppointmentInfo.Id, ModEnums.FieldType.Numero))


                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Información del campo de control
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                ' Campo de tipo de actividad
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ACTIVITYTYPENAME, objScheduleAppointmentInfo.ActivityTypeName, ModEnums.FieldType.Texto))

                ' Campo del usuario asignado
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADO, objScheduleAppointmentInfo.AssignedUser, ModEnums.FieldType.Texto))

                ' Campo de fecha de cancelación
                If (objScheduleAppointmentInfo.CancelationDate > New Date(1901, 1, 1)) Then
                    ' The cancellation date uses the cutoff here, not InsertAppointment's "<>
                    ' Nothing" test.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.CANCELATIONDATE, objScheduleAppointmentInfo.CancelationDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de comentario
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.COMMENT, objScheduleAppointmentInfo.Comment, ModEnums.FieldType.Texto))

                ' Campo de fecha de final
                If (objScheduleAppointmentInfo.EndDate > New Date(1901, 1, 1)) Then
                    ' The end date uses the cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENDDATE, objScheduleAppointmentInfo.EndDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de fecha estimada
                If objScheduleAppointmentInfo.EstimatedDate > New Date(1901, 1, 1) Then
                    ' The estimated date uses the cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ESTIMATEDDATE, objScheduleAppointmentInfo.EstimatedDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de ayuda 1
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP1, objScheduleAppointmentInfo.Help1, ModEnums.FieldType.Texto))

                ' Campo del identificador de la ayuda 1
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID1, objScheduleAppointmentInfo.HelpId1, ModEnums.FieldType.Numero))

                ' Campo de ayuda 2
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP2, objScheduleAppointmentInfo.Help2, ModEnums.FieldType.Texto))

                ' Campo del identificador de la ayuda 2
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID2, objScheduleAppointmentInfo.HelpId2, ModEnums.FieldType.Numero))

                ' Campo de ayuda 3
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELP3, objScheduleAppointmentInfo.Help3, ModEnums.FieldType.Texto))

                ' Campo del identificador de la ayuda 3
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HELPID3, objScheduleAppointmentInfo.HelpId3, ModEnums.FieldType.Numero))

                ' Campo de alta prioridad
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.HIGHPRIORITY, objScheduleAppointmentInfo.HighPriority, ModEnums.FieldType.Texto))


                ' Campo de fecha de modificación
                If (objScheduleAppointmentInfo.ModificationDate > New Date(1901, 1, 1)) Then
                    ' The modification date uses the cutoff.
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.MODIFICATIONDATE, objScheduleAppointmentInfo.ModificationDate, ModEnums.FieldType.Fecha))
                End If


                ' ReprogDate uses the cutoff. The StartDate entry that follows has no test at all.
                If (objScheduleAppointmentInfo.ReprogDate > New Date(1901, 1, 1)) Then
                    Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.REPROGDATE, objScheduleAppointmentInfo.ReprogDate, ModEnums.FieldType.Fecha))
                End If

                ' Campo de fecha de inicio
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARDATE, objScheduleAppointmentInfo.StartDate, ModEnums.FieldType.Fecha))

                ' Campo del inicio de la hora
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTHOUR, objScheduleAppointmentInfo.StartHour, ModEnums.FieldType.Texto))

                ' Campo del inicio de minuto
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STARTMINUTE, objScheduleAppointmentInfo.StartMinute, ModEnums.FieldType.Texto))

                ' Campo del estatus
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.STATUSID, objScheduleAppointmentInfo.StatusId, ModEnums.FieldType.Numero))

                ' Campo de la subactividad
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBACTIVITYTYPENAME, objScheduleAppointmentInfo.SubActivityTypeName, ModEnums.FieldType.Texto))

                ' Campo del supervisor
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR, objScheduleAppointmentInfo.Supervisor, ModEnums.FieldType.Texto))


                ' Campo del código del libro
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SCHEDULECONFIG, objScheduleAppointmentInfo.ScheduleConfigCode, ModEnums.FieldType.Texto))

                ' Campo del resultado
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.RESULTADO, objScheduleAppointmentInfo.Resultado, ModEnums.FieldType.Texto))

                ' Campo del tema
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUBJECT, String.Empty, ModEnums.FieldType.Texto))

                ' Campo del Volumen de/volumen hasta 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMEFROM, String.Empty, ModEnums.FieldType.Numero))
                ' The volume range is reset to empty on every update.
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.VOLUMETO, String.Empty, ModEnums.FieldType.Numero))

                ' Campo del Número de/número hasta 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERFROM, String.Empty, ModEnums.FieldType.Numero))
                ' The number range is reset to empty.
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NUMBERTO, String.Empty, ModEnums.FieldType.Numero))

                ' Campo del ISBN de/ISBN hasta 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNFROM, String.Empty, ModEnums.FieldType.Numero))
                ' The ISBN range is reset to empty.
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ISBNTO, String.Empty, ModEnums.FieldType.Numero))


                ' Campo notificar
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.NOTIFY, IIf(objScheduleAppointmentInfo.Notify, 1, 0), ModEnums.FieldType.Numero))

                ' Campo de la meta
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.META, objScheduleAppointmentInfo.Meta, ModEnums.FieldType.Texto))

                ' Campo del supervisor 2
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.SUPERVISOR2, objScheduleAppointmentInfo.Supervisor2, ModEnums.FieldType.Texto))

                ' Campo del asignado por el usuario
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ASIGNADOPOR, objScheduleAppointmentInfo.AsignadoPor, ModEnums.FieldType.Texto))

                ' Campo del enterado
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ENTERADO, objScheduleAppointmentInfo.Enterado, ModEnums.FieldType.Texto))

                '---------------------------------------------------------------------------
                ' Campos que forman parte de la nueva agenda
                '--------------------------------------------------------------------------

                'All day 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.ALLDAY, IIf(objScheduleAppointmentInfo.AllDay, 1, 0), ModEnums.FieldType.Numero))

                'Location 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.LOCATION, objScheduleAppointmentInfo.Location, ModEnums.FieldType.Texto))

                'Percent Complete 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.PERCENTCOMPLETE, objScheduleAppointmentInfo.PercentComplete, ModEnums.FieldType.Numero))

                'Reminder 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.REMINDERINFO, objScheduleAppointmentInfo.ReminderInfo, ModEnums.FieldType.Texto))

                'Type 
                Lista.Add(New CLS_FieldValues(FieldNames.ScheduleAppointment.TYPE, objScheduleAppointmentInfo.Type, ModEnums.FieldType.Numero))

                ' Si el libro no está definido, entonces inserta sobre el libro de agenda
                If (ScheduleConfigInfo Is Nothing) Then
                    ' Inserta en el schedule
                    numregistro = Functions.UpdateinBook(ConstBookName, Lista, Nothing, objScheduleAppointmentInfo.Id, Me.ConnectionString)
                Else
                    ' Inserta en la agenda basada en schedule	
                    numregistro = Functions.UpdateinBook(ScheduleConfigInfo.BookId, Lista, Nothing, objScheduleAppointmentInfo.Id, Me.ConnectionString)
                End If


            Catch ex As Exception
                ' Not rethrown; failure reaches the caller only as -1.
                Console.WriteLine(String.Format("Not caught exception: {0}", ex.Message))
                ' -1 marks failure, as in Update.
                numregistro = -1
            End Try

            ' Returns UpdateinBook's result or -1.
            Return numregistro

        End Function

#End Region

#Region "Métodos logicos del negocio"

        ''' <summary>Recupera el estado actual de sobre la fecha que se pasa por referencia de la programación, toma el usuario actual del sistema</summary>
        Public Function GetAppointments(ByVal UserLogin As String, ByVal SchedulesConfig As List(Of CLS_ScheduleConfigInfo)) As DataTable


            ' Accumulates one SELECT per book config, joined by UNION ALL, and runs the whole text
            ' as a single query.
            Dim strSentenciaInterna As String
            Dim dtResult As DataTable = Nothing
            Dim objScheduleConfig As CLS_ScheduleConfigInfo
            ' Holds the header table name for the current config inside the loop.
            Dim control As Object
            Dim nombretablanegocios As String

            ' Returns Nothing for a Nothing or empty config list and for a Nothing or empty user.
            ' Exit Try jumps past End Try, straight to the Return.
            Try
                ' An empty list would otherwise leave the SQL text empty.
                If (SchedulesConfig Is Nothing OrElse SchedulesConfig.Count <= 0) Then
                    dtResult = Nothing
                    Exit Try
                End If

                ' A blank user is rejected before any lookup runs.
                If (UserLogin Is Nothing OrElse String.IsNullOrEmpty(UserLogin)) Then
                    dtResult = Nothing
                    Exit Try
                End If

                ' This repository serves both the master-table lookup and the per-config
                ' header-table lookups.
                Dim objSchedule As New CLS_MAESTRA()

                ' Obtiene los nombres de las tablas maestras
                nombretablanegocios = objSchedule.GetHeaderTableName(ConstBook_Master)

                ' Construye la consulta
                strSentenciaInterna = String.Empty

                ' Construye las consultas
                For Each objScheduleConfig In SchedulesConfig
                    ' Each config's BookId resolves to its own header table, so one query can span
                    ' several books.
                    control = objSchedule.GetHeaderTableName(objScheduleConfig.BookId)

                    ' UNION ALL keeps duplicates. Every branch selects the same column list in the
                    ' same order, which a union requires. For example, two configs give "SELECT
                    ' ... WHERE ... UNION ALL SELECT ... WHERE ...".
                    If (Not String.IsNullOrEmpty(strSentenciaInterna)) Then
                        strSentenciaInterna &= String.Format(" UNION ALL ", FieldNames.eBookDebug.BODY)
                    End If

                    ' The header table is aliased with FieldNames.eBookDebug.BODY, and every
                    ' column reference uses that alias.
                    strSentenciaInterna &= String.Format(" SELECT  {0}.NOMBRE, {0}.FECHA_FINAL, {0}.ID, {0}." & FieldNames.ScheduleAppointment.SCHEDULECONFIG & ", ", FieldNames.eBookDebug.BODY)
                    strSentenciaInterna &= String.Format(" {0}." & FieldNames.ScheduleAppointment.RESULTADO & ", ", FieldNames.eBookDebug.BODY)
                    ' OREGISTRO and SECTOR come from correlated subqueries against the master
                    ' table, matched on ID. If that table held two rows with the same ID, the
                    ' database would reject these single-value subqueries.
                    strSentenciaInterna &= String.Format(" OREGISTRO = (select " & FieldNames.ScheduleAppointment.OREGISTRO & " FROM {1} z WHERE {2}.ID = z.ID ), sector = (select " & FieldNames.ScheduleAppointment.SECTOR & " FROM {1} z WHERE {2}.ID = z.ID ) FROM {0} {2} ", control, nombretablanegocios, FieldNames.eBookDebug.BODY)
                    ' Each branch keeps only rows with that config's Code and the given user in
                    ' ASIGNADO. Only the user value passes through Funciones.sqlEscape.
                    strSentenciaInterna &= String.Format(" WHERE " & FieldNames.eBookDebug.BODY & "." & FieldNames.ScheduleAppointment.SCHEDULECONFIG & "='{0}' AND " & FieldNames.eBookDebug.BODY & "." & FieldNames.ScheduleAppointment.ASIGNADO & "='{1}' ", objScheduleConfig.Code, Funciones.sqlEscape(UserLogin))
                Next

                ' Realiza la consulta
                dtResult = SqlHelper.ExecuteDatatable(strSentenciaInterna, Me.ConnectionString)

            Catch ex As Exception
                ' Rewrapped with only the message; the original exception type and stack are lost.
                Throw New Exception(String.Format("{0}", ex.Message))
            End Try


            ' Nothing for empty input; otherwise the combined rows of every config.
            Return dtResult

        End Function

#End Region

    End Class

End Namespace
