' Business rules for appointments in an internal book. Records are validated and stored through a
' data-layer object owned by each instance. When a stored appointment moves to another day or
' another user, the save writes a cancelled history copy and then updates the record. The class
' can also create or refresh an in-app flag message for an appointment, and email an activity
' summary through the configured SMTP server. The connection string and schedule configuration are
' held on the data-layer object, so they must be set before reports or queries run.
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace eBook.BusinessLayer.InternalBooks
'+++ Codigo Clase de Negocio Generada
Partial Public Class CLS_ScheduleAppointment
    Inherits CLS_InternalBook
    Implements IInternalBook
#Region " Propiedades "

    ''' <summary>
    ''' Name exposed through IInternalBook.BookName. BookDescription returns the description below
    ''' the same way.
    ''' </summary>
    Public Const m_BookName As String = "Agenda_Sistema"
    Public Const m_BookDescription As String = "Citas de la Agenda"

    ''' <summary>
    ''' Each business object owns its own data-layer instance. Every read and write in this class
    ''' goes through it, so two instances do not share connection or configuration settings.
    ''' </summary>
    Public m_ScheduleAppointmentDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_ScheduleAppointment

    Public Sub New()

    End Sub
    Public Const m_FixedTableName As Boolean = True

#End Region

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

    ''' <summary>
    ''' Pass-through to the data layer: the value set here is the connection that this instance's
    ''' queries use.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_ScheduleAppointmentDAL.ConnectionString
        End Get
        Set(value As String)
            m_ScheduleAppointmentDAL.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Also stored on the data layer. GetSimpleReport reads it and may save it first, so it must be
    ''' assigned before calling that method.
    ''' </summary>
    Public Property ScheduleConfigInfo As CLS_ScheduleConfigInfo
        Get
            Return m_ScheduleAppointmentDAL.ScheduleConfigInfo
        End Get
        Set(value As CLS_ScheduleConfigInfo)
            m_ScheduleAppointmentDAL.ScheduleConfigInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Buscar un objeto de la m_BookDescription por Número de Identificador
    ''' </summary>
    ''' <param name="Id">Número de Identificador</param>
    ''' <returns>objeto de la m_BookDescription</returns>
    Public Function GetEntityObject(Id As Integer) As CLS_ScheduleAppointmentInfo
        ' Delegates straight to the data layer, with no exception wrapping here.
        Return m_ScheduleAppointmentDAL.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Crea o actualiza un objeto de la tabla procn_vista_Agenda
    ''' </summary>
    ''' <param name="ScheduleAppointmentInfo">Objeto procn_vista_Agenda a almacenar</param>
    Public Function Save(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo) As Integer
        Dim _msg As String
        Dim _Result As Integer
        Try

            ' A null argument skips all work and returns 0 without raising an error.
            Dim _isValid As Boolean = ScheduleAppointmentInfo IsNot Nothing
            If _isValid Then
                ' validate either returns True or throws. Its exception is caught below and
                ' wrapped a second time, so the caller sees both prefixes, e.g. "Error al intentar
                ' almacernar..., Error al intentar validad el procn_vista_Agenda, El usuario debe
                ' de estar definido".
                _isValid = validate(ScheduleAppointmentInfo)
                If _isValid Then
                    ' Id 0 marks a new record. The Id returned by Insert is written back into the
                    ' caller's object and becomes the result.
                    If ScheduleAppointmentInfo.Id = 0 Then
                        ScheduleAppointmentInfo.Id = m_ScheduleAppointmentDAL.Insert(ScheduleAppointmentInfo)
                    Else
                        ' The stored copy is loaded to compare the old state with the new one. Its
                        ' StatusId decides whether any change is allowed.
                        Dim _ScheduleAppointment As CLS_ScheduleAppointmentInfo = GetEntityObject(ScheduleAppointmentInfo.Id)
                        'Verificación si es válido realizar update
                        Select Case _ScheduleAppointment.StatusId
                            ' Only records stored as New (pending) or Reasignada may change. Any other
                            ' stored status reaches Case Else and throws.
                            Case CLS_ScheduleAppointmentInfo.eStatus.[New],
                                 CLS_ScheduleAppointmentInfo.eStatus.Reasignada

                                'Asignar Fecha de Modificación
                                ScheduleAppointmentInfo.ModificationDate = Now

                                ' Finished or Cancelled in the incoming object stamps the matching
                                ' date. In the rescheduling branch below, EndDate is then
                                ' overwritten with the old start date.
                                If ScheduleAppointmentInfo.StatusId = CLS_ScheduleAppointmentInfo.eStatus.Finished Then
                                    ScheduleAppointmentInfo.EndDate = Now
                                End If

                                If ScheduleAppointmentInfo.StatusId = CLS_ScheduleAppointmentInfo.eStatus.Cancelled Then
                                    ScheduleAppointmentInfo.CancelationDate = Now
                                End If

                                ' Only the day is compared, not the time. For example, old 9:00
                                ' and new 15:00 on the same day with the same user is a plain
                                ' update. Moving to the next day, or to another user, creates a
                                ' history row instead.
                                If _ScheduleAppointment.StartDate.ToShortDateString = ScheduleAppointmentInfo.StartDate.ToShortDateString AndAlso _
                                _ScheduleAppointment.AssignedUser = ScheduleAppointmentInfo.AssignedUser Then

                                    'Solo actualizar datos
                                    m_ScheduleAppointmentDAL.Update(ScheduleAppointmentInfo)
                                Else
                                    'Insertar nuevo registro
                                    'Modificar registro anterior para dejar histórico
                                    Dim _historical As CLS_ScheduleAppointmentInfo = _ScheduleAppointment
                                    ' Id 0 makes the Insert below add a new row rather than touch
                                    ' the existing one.
                                    _historical.Id = 0
                                    _historical.CancelationDate = Now
                                    ' The reschedule note is appended to the old comment. The new
                                    ' date is taken as the first 10 characters of the date's
                                    ' string form.
                                    _historical.Comment = String.Format("{0} {1} Se reprograma para el {2}",
                                                          _historical.Comment,
                                                          "Se actualiza a petición del usuario.",
                                                          Mid(ScheduleAppointmentInfo.StartDate.Date, 1, 10))
                                    _historical.ModificationDate = Now
                                    _historical.ReprogDate = Now
                                    ' The history copy is always stored as Cancelled, so it can
                                    ' never be edited again through Save.
                                    _historical.StatusId = CLS_ScheduleAppointmentInfo.eStatus.Cancelled

                                    With ScheduleAppointmentInfo
                                        .ModificationDate = Now
                                        .ReprogDate = Now
                                        ' The new record keeps the previous start as its EndDate
                                        ' and takes its current StartDate as the estimated date.
                                        .EndDate = _ScheduleAppointment.StartDate
                                        .EstimatedDate = .StartDate
                                    End With

                                    ' The history row is inserted before the update, so it holds
                                    ' the old values even if the update then fails.
                                    m_ScheduleAppointmentDAL.Insert(_historical)
                                    m_ScheduleAppointmentDAL.Update(ScheduleAppointmentInfo)
                                End If
                            Case Else
                                Throw New Exception("No es posible actualizar el registro, su estatus no lo permite")
                        End Select
                    End If
                    ' Reached after an insert or an allowed update. A status that is not allowed
                    ' throws before this point.
                    _Result = ScheduleAppointmentInfo.Id
                End If
            End If
        Catch ex As Exception
            ' Every failure, including validation and status errors, is logged to the console and
            ' rethrown as a new exception that carries only the message text.
            _msg = String.Format("Error al intentar almacernar el registro en la base de datos, {0}", ex.Message)
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try
        Return _Result
    End Function

    ''' <summary>
    ''' Crea o actualiza un objeto de la tabla procn_vista_Agenda
    ''' </summary>
    ''' <param name="ScheduleAppointmentInfo">Objeto procn_vista_Agenda a almacenar</param>
    Public Function SaveAppointment(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo) As Integer
        Dim _msg As String
        Dim _Result As Integer
        Try

            ' Unlike Save, this path runs no validation and no status or history rules. It only
            ' inserts when Id is 0 and updates otherwise, using separate data-layer methods.
            Dim _isValid As Boolean = ScheduleAppointmentInfo IsNot Nothing
            If _isValid Then
                With ScheduleAppointmentInfo
                    If .Id = 0 Then
                        ScheduleAppointmentInfo.Id = m_ScheduleAppointmentDAL.InsertAppointment(ScheduleAppointmentInfo)
                    Else
                        m_ScheduleAppointmentDAL.UpdateAppointment(ScheduleAppointmentInfo)
                    End If
                    _Result = .Id
                End With
            End If
        Catch ex As Exception
            _msg = String.Format("Error al intentar almacernar el registro en la base de datos, {0}", ex.Message)
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try
        Return _Result
    End Function

    ''' <summary>
    ''' Crear Mensaje en el modulo A Estudiar
    ''' </summary>
    ''' <param name="ScheduleAppointmentInfo">Objeto procn_vista_Agenda a notificar</param>
    Public Function NotifyActivity(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo, _
                                   UserInfo As CLS_UserInfo, _
                                   WelraviaCfg As CLS_WelraviaConfigurationInfo) As Boolean

        Dim _Result As Boolean
        ' All three arguments are checked up front, so a null argument throws before any message
        ' is touched.
        If ScheduleAppointmentInfo Is Nothing Then Throw New Exception("El objeto a notificar en A Estudiar no puede ser nulo")
        If UserInfo Is Nothing Then Throw New Exception("El usuario destino no puede ser nulo")
        If WelraviaCfg Is Nothing Then Throw New Exception("La configuración de WelraviaNet no puede ser nula")


        With ScheduleAppointmentInfo
            ' When Notify is off, or the target user Id is 0 or less, nothing is stored and the
            ' method returns False.
            If .Notify Then

                If UserInfo IsNot Nothing AndAlso UserInfo.Id > 0 Then

                    'Notificar a otro usuario
                    Dim _Message_BAL As New CLS_Message
                    ' The search object matches on the activity Id and schedule code. When nothing
                    ' matches, this same object is filled in and saved as the new message.
                    Dim _MessageInfoSearch As New CLS_MessageInfo

                    With _MessageInfoSearch
                        .ActivityId = ScheduleAppointmentInfo.Id
                        .ScheduleCode = ScheduleAppointmentInfo.ScheduleConfigCode
                    End With

                    Dim _MessageInfo As CLS_MessageInfo = _MessageInfoSearch
                    Dim _Messages = _Message_BAL.FindBy(_MessageInfoSearch)
                    If _Messages IsNot Nothing AndAlso _Messages.Count > 0 Then
                        ' Only the first match is reused. Any further matches for the same
                        ' activity stay unchanged.
                        _MessageInfo = _Messages(0)
                    End If

                    'Obtener mensaje activo
                    With _MessageInfo
                        .ActivityId = ScheduleAppointmentInfo.Id
                        ' Subject and body both hold at most the first 500 characters of the
                        ' comment.
                        .Asunto = Mid(ScheduleAppointmentInfo.Comment, 1, 500)
                        .CreationDate = Now
                        .CreationHour = ScheduleAppointmentInfo.StartDate.ToShortTimeString
                        .DestinationId = UserInfo.Id
                        ' The message window is fixed at 30 minutes, e.g. a start of 9:00 gives a
                        ' final date of 9:30.
                        .FinalDate = ScheduleAppointmentInfo.StartDate.AddMinutes(30)
                        .InitialDate = ScheduleAppointmentInfo.StartDate
                        .Message = Mid(ScheduleAppointmentInfo.Comment, 1, 500)
                        .MessageType = CLS_MessageInfo.eMessageType.Flag
                        .ScheduleCode = ScheduleAppointmentInfo.ScheduleConfigCode
                        .Status = CLS_MessageInfo.eStatus.[New]

                        ' When no global user is logged in, the sender falls back to Id 1 named
                        ' "Administrador".
                        If LORVAVEX.EVRERA.GLOBAL.gUsuario IsNot Nothing Then
                            .SenderId = LORVAVEX.EVRERA.GLOBAL.gUsuario.ID
                            .SenderName = LORVAVEX.EVRERA.GLOBAL.gUsuario.Nombre
                        Else
                            .SenderId = 1
                            .SenderName = "Administrador"
                        End If

                        'Si se cancela o se cumple, marcar mensaje como expirado
                        If ScheduleAppointmentInfo.StatusId = CLS_ScheduleAppointmentInfo.eStatus.Cancelled OrElse _
                           ScheduleAppointmentInfo.StatusId = CLS_ScheduleAppointmentInfo.eStatus.Finished Then
                            ' This overrides the New status set above, so a cancelled or finished
                            ' activity's message is saved as Read. The email check below then
                            ' skips it.
                            .Status = CLS_MessageInfo.eStatus.Read
                        End If

                        'Guardar Mensajes
                        _Message_BAL.Save(_MessageInfo)

                        'Enviar email sólo en caso de que sea un mensaje nuevo
                        If _MessageInfo.Id = 0 And _MessageInfo.Status = CLS_MessageInfo.eStatus.[New] Then
                            ' Sent only when the message still has Id 0 after Save and its status
                            ' is still New.
                            _Message_BAL.SendNotificationEmail(_MessageInfo, WelraviaCfg)
                        End If

                        'actualizar resultado
                        _Result = True

                    End With
                End If
            End If

        End With

        Return _Result
    End Function

    ''' <summary>
    ''' Enviar Actividad por correo electrónico
    ''' </summary>
    ''' <param name="ScheduleAppointmentInfo">Objeto procn_vista_Agenda a enviar</param>
    Public Function SendActivityByEmail(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo, AssignedUser As CLS_UserInfo, WelraviaCfg As CLS_WelraviaConfigurationInfo) As Boolean

        'Enviar email
        If ScheduleAppointmentInfo Is Nothing Then Throw New Exception("La actividad a enviar no puede ser nula")
        ' WelraviaCfg is not checked here, unlike in NotifyActivity.
        If AssignedUser Is Nothing Then Throw New Exception("El usuario destino no puede ser nulo")

        With ScheduleAppointmentInfo
            ' With no email address, or with mail turned off for the user, the method returns
            ' False without building anything.
            If Not String.IsNullOrEmpty(AssignedUser.Email) AndAlso AssignedUser.UseMail Then
                Dim _Body As New System.Text.StringBuilder
                _Body.AppendLine(String.Format("Actividad: {0}", .ActivityTypeName))
                _Body.AppendLine(String.Format("Fecha: {0} Hora: {1}", .StartDate.ToShortDateString, .StartDate.ToShortTimeString))
                ' The client line appears only when HelpId1 is positive.
                If .HelpId1 > 0 Then
                    _Body.AppendLine(String.Format("Cliente: {0}", .Help1))
                End If
                _Body.AppendLine(String.Format("Comentario: {0}", .Comment))
                _Body.AppendLine("")
                _Body.AppendLine("No responda este correo")

                ' The address field may hold several recipients separated by commas. For example,
                ' two comma-separated addresses give a two-element array.
                Dim AddressTo() As String = Split(AssignedUser.Email, ",")
                With WelraviaCfg
                    ' Sending needs both a server and a password. Otherwise the result stays
                    ' False.
                    If Not String.IsNullOrEmpty(.SmtpServer) AndAlso _
                        Not String.IsNullOrEmpty(.SmtpPass) Then
                        ' SmtpLogin is used both as the login and as the sender address. The
                        ' sender name comes from the global user, or "Administrador" when none is logged in.
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, _
                                                                                 .SmtpLogin, If(LORVAVEX.EVRERA.GLOBAL.gUsuario IsNot Nothing, LORVAVEX.EVRERA.GLOBAL.gUsuario.Nombre, "Administrador"), AddressTo, _
                                                                                 "Recordatorio Agenda APROVE", _Body.ToString(), _
                                                                                 False, True, Nothing, WelraviaCfg.SmtpSSL)
                        ' The function name is assigned as the return value. Every other path
                        ' returns the default, False.
                        SendActivityByEmail = True
                    End If
                End With
            End If
        End With
    End Function


    ''' <summary>
    ''' Validar procn_vista_Agenda
    ''' </summary>
    ''' <param name="ScheduleAppointmentInfo">Objeto procn_vista_Agenda a validar</param>
    Private Function validate(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo) As Boolean
        Dim _msg As String
        Try

            ' A null object is not rejected here and ends with True. Save already returns early on
            ' null.
            Dim _isValid As Boolean = ScheduleAppointmentInfo IsNot Nothing
            If _isValid Then
                With ScheduleAppointmentInfo
                    ' Each failed rule throws instead of returning False, so the only value ever
                    ' returned is True.
                    If .StartHour < 0 Then
                        Throw New Exception("La hora del procn_vista_Agenda debe de estar definida")
                    End If
                    If .StartMinute < 0 Then
                        Throw New Exception("Los minutos del procn_vista_Agenda deben de estar definidos")
                    End If
                    If String.IsNullOrEmpty(.ActivityTypeName) Then
                        Throw New Exception("El tipo de actividad debe estar definido")
                    End If
                    If String.IsNullOrEmpty(.AssignedUser) Then
                        Throw New Exception("El usuario debe de estar definido")
                    End If
                    ' Only negative values are rejected, so a status of 0 passes.
                    If .StatusId < 0 Then
                        Throw New Exception("El estatus debe estar definido")
                    End If
                End With
            End If
        Catch ex As Exception
            ' The message is wrapped again by Save, which adds a second prefix.
            _msg = String.Format("Error al intentar validad el procn_vista_Agenda, {0}", ex.Message)
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Buscar objetos de la m_BookDescription por coincidencias
    ''' </summary>
    ''' <param name="ScheduleAppointmentInfo">Objeto de m_BookDescription preconfigurado</param>
    ''' <returns>Listado de objetos de m_BookDescription</returns>
    Public Function FindBy(ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo) As System.Collections.Generic.List(Of CLS_ScheduleAppointmentInfo)
        ' Matching is done entirely by the data layer, using the fields set on the sample object.
        Return m_ScheduleAppointmentDAL.FindBy(ScheduleAppointmentInfo)
    End Function

    Public Function GetSimpleReport(PredefinedFilter As String) As DataTable
        ' The configuration property reads from the data layer, so it must have been assigned. A
        ' Nothing value makes this access throw.
        If String.IsNullOrEmpty(ScheduleConfigInfo.ViewName) Then
            Dim _ScheduleConfigBal As New CLS_ScheduleConfigBAL
            ' A configuration with no view name is saved through the configuration business layer
            ' before the report query runs.
            _ScheduleConfigBal.Save(ScheduleConfigInfo)
        End If
        Return m_ScheduleAppointmentDAL.GetSimpleReport(PredefinedFilter)
    End Function

    ''' <summary>
    ''' Permite hacer una copia de un objeto 
    ''' </summary>
    Public Function Copy(ScheduleAppointment As CLS_ScheduleAppointmentInfo) As CLS_ScheduleAppointmentInfo
        Dim _ScheduleAppointmentInfo As CLS_ScheduleAppointmentInfo = Nothing
        Try

            ' A null source returns Nothing. Otherwise the reflection helper builds the result
            ' from the source's property values.
            Dim _isValid As Boolean = ScheduleAppointment IsNot Nothing
            If _isValid Then
                _ScheduleAppointmentInfo = LORVAVEX.EVRERA.BusinessLayer.CLS_Reflection.CopyPropertyValues(ScheduleAppointment)
            End If
        Catch ex As Exception
            ' Failures of the reflection helper are logged and rethrown with this message.
            Dim _msg As String = String.Format("No fue posible obtener una copia del recurso seleccionado Error: {0}", ex.Message)
            Console.WriteLine(_msg)
            Throw New Exception(_msg)
        End Try
        Return _ScheduleAppointmentInfo
    End Function

    Public Function GetExpiredActivitiesNumber(ScheduleConfigInfo As CLS_ScheduleConfigInfo, _
                                                UserLogin As String, _
                                                ReferenceDate As Date) As Integer
        Return m_ScheduleAppointmentDAL.GetExpiredActivitiesNumber(ScheduleConfigInfo, _
                                                UserLogin, _
                                                ReferenceDate)
    End Function

    Public Function DeleteAppointment(Id As Integer) As Long
        Dim _Result As Long
        Try
            ' The count or value from the data layer is returned unchanged.
            Dim _deleted = m_ScheduleAppointmentDAL.DeleteAppointment(Id)
            _Result = _deleted
        Catch ex As Exception
            Console.WriteLine(String.Format("No fue posible realizar el borrado de la actividad seleccionada: {0}", ex.Message))
            ' Failures are not rethrown. Callers must check for -1, which sets a failed delete
            ' apart from the data layer's own result.
            _Result = -1
        End Try
        Return _Result
    End Function

    ''' <summary>
    ''' Obtener las actividades por Usuario
    ''' </summary>
    ''' <param name="UserLogin">Usuario</param>
    ''' <param name="SchedulesConfig">Configuraciones de agenda</param>
    Public Function GetAppointments(UserLogin As String, SchedulesConfig As List(Of CLS_ScheduleConfigInfo)) As DataTable
        Dim _Result As DataTable
        Try
            ' The user login and the list of schedule configurations are handed unchanged to the
            ' data layer. Errors are rethrown with a prefix but not logged.
            Dim _User_Activities = m_ScheduleAppointmentDAL.GetAppointments(UserLogin, SchedulesConfig)
            _Result = _User_Activities
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible calcular las Actividades por Usuario: {0}", ex.Message))
        End Try
        Return _Result
    End Function

End Class
'--- Final Codigo Clase de Negocio Generada
End Namespace
