Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Text
Imports LORVAVEX.EVRERA.EntityObjects
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports Outlook = Microsoft.Office.Interop.Outlook


Namespace BusinessLayer
    ''' <summary>
    ''' Sends mail over SMTP with System.Net.Mail or through the local Outlook over COM, and opens
    ''' mailto links. Most static overloads validate, filter and forward to two array-based senders.
    ''' One sends a separate message per recipient; the other sends one message to the first address
    ''' with CC copies.
    ''' </summary>
    Public Class CLS_Email
#Region "All Fields in the class Must be private Because We use properties to access this fields"

#End Region
        Public Const LorvavexSmtpServer As String = "smtp.gmail.com"
        Public Const LorvavexSmtpPort As Int32 = 587


        Public Const LorvavexSmtpLogin As String = "notifications@mail.example"
        Public Const LorvavexSmtpPass As String = "<SMTP_PASSWORD>"

#Region "Funciones Parametrizables de smtp config"


        ''' <summary>
        ''' Funcion que envia una invitacion de calendario por correo
        ''' </summary>
        ''' <param name="SMTPServer">Servidor de correo</param>
        ''' <param name="SMTPort">Puerto del servidor de correo</param>
        ''' <param name="SMTP_Login">Requiere un correo valido para enviar correos "Auto Generado" </param>
        ''' <param name="SMT_Pass">Clave del Correo</param>
        ''' <param name="SrtFrom">Correo de quien lo envia</param>
        ''' <param name="srTo">Correo del destinatario</param>
        ''' <param name="displayNameFrom">Nombre Para mostrar del ente que envia</param>
        ''' <param name="srtSubjet">Sujeto del Correo o Titulo</param>
        ''' <param name="srtMessage">Cuerpo del Mensaje que se envia al destinatario</param>
        Public Shared Function SendNotificationEmail(ByVal SMTPServer As String, ByVal SMTPort As Integer, ByVal SMTP_Login As String, ByVal SMT_Pass As String, ByVal EnableSSL As Boolean, ByVal SrtFrom As String, ByVal srTo As String, ByVal displayNameFrom As String, ByVal srtSubjet As String, ByVal srtMessage As String, ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal Location As String) As Integer
            Dim smtpSrv As New SmtpClient(SMTPServer)
            ' With SSL on, port 465 is not applied and the client keeps its default port, because
            ' SmtpClient only supports STARTTLS.
            If EnableSSL = False OrElse (EnableSSL = True AndAlso SMTPort <> 465) Then
                smtpSrv.Port = SMTPort
            End If
            ' Credentials are always set here, even when login or password is empty, unlike the
            ' other senders that skip them.
            smtpSrv.Credentials = New System.Net.NetworkCredential(SMTP_Login, SMT_Pass)
            smtpSrv.EnableSsl = EnableSSL

            Dim mailMsg As New MailMessage()

            mailMsg.From = New MailAddress(SrtFrom, displayNameFrom)
            mailMsg.To.Add(New MailAddress(srTo))

            mailMsg.Subject = srtSubjet
            mailMsg.Body = srtMessage

            ' AppendLine adds the platform line break, CRLF on Windows, matching the vbCrLf
            ' written after BEGIN:VCALENDAR.
            Dim srtMsg As New StringBuilder("BEGIN:VCALENDAR" + vbCrLf)
            srtMsg.AppendLine()
            srtMsg.AppendLine("PRODID:-//Microsoft Exchange Server 2010")
            srtMsg.AppendLine("VERSION:2.0")
            srtMsg.AppendLine("METHOD:REQUEST")
            srtMsg.AppendLine("CALNAME:LORVAVEX PROCURADURIA")
            srtMsg.AppendLine("BEGIN:VEVENT")
            ' iCalendar dates are written in UTC as yyyyMMddTHHmmssZ.
            srtMsg.AppendLine(String.Format("DTSTART:{0:yyyyMMdd\THHmmss\Z}", StartDate.ToUniversalTime))
            srtMsg.AppendLine(String.Format("DTSTAMP:{0:yyyyMMdd\THHmmss\Z}", DateTime.UtcNow))
            srtMsg.AppendLine(String.Format("DTEND:{0:yyyyMMdd\THHmmss\Z}", EndDate.ToUniversalTime))
            srtMsg.AppendLine(String.Format("LOCATION:{0}", Location))
            ' A fresh UID on each call makes every invitation a separate event for the receiving
            ' calendar, so sending again does not update an earlier one.
            srtMsg.AppendLine(String.Format("UID:{0}", Guid.NewGuid))

            ' The message text is written unchanged into DESCRIPTION and X-ALT-DESC, so any line
            ' break in it starts a new calendar line.
            srtMsg.AppendLine(String.Format("DESCRIPTION:{0}", srtMessage))
            srtMsg.AppendLine(String.Format("X-ALT-DESC;FMTTYPE=text/html:{0}", srtMessage))
            srtMsg.AppendLine(String.Format("SUMMARY:{0}", mailMsg.Subject))
            srtMsg.AppendLine(String.Format("ORGANIZER:MAILTO:{0}", SrtFrom))
            ' To(0) was built from srTo alone, so DisplayName is empty unless srTo has the "Name
            ' <address>" form.
            srtMsg.AppendLine(String.Format("ATTENDEE;CN=""{0}"";RSVP=TRUE:MAILTO:{1}", mailMsg.To(0).DisplayName, mailMsg.To(0).Address))
            srtMsg.AppendLine("END:VEVENT")
            srtMsg.AppendLine("BEGIN:VTIMEZONE")
            srtMsg.AppendLine(String.Format("TZID: LKI"))
            srtMsg.AppendLine("BEGIN:DAYLIGHT")

            srtMsg.AppendLine("TZOFFSETFROM:-0000")
            srtMsg.AppendLine("TZOFFSETTO:+0000")
            srtMsg.AppendLine("TZNAME: LMT")
            srtMsg.AppendLine("END:DAYLIGHT")
            srtMsg.AppendLine("END:VTIMEZONE")

            srtMsg.AppendLine("END:VCALENDAR")

            ' The calendar goes as a text/calendar alternate view next to the plain Body, so the
            ' message is sent as multipart/alternative with the Body part first. Its method
            ' parameter is the calendar's METHOD.
            Dim calendarType As New ContentType("text/calendar")
            calendarType.Parameters.Add("method", "REQUEST")
            Dim calendarView As AlternateView = AlternateView.CreateAlternateViewFromString(srtMsg.ToString(), calendarType)
            mailMsg.AlternateViews.Add(calendarView)
            ' Send errors are not caught here and reach the caller as thrown by SmtpClient.
            smtpSrv.Send(mailMsg)
        End Function



        ''' <summary>
        ''' Function created to  send email provides SMTPServer, port, login, pass, from, displayNamefrom, To string, strSbject, strMessage (Just)
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strMessage As String) As Integer
            Try
                ''validamos datos
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (Not String.IsNullOrEmpty(strTo)) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                '  validamos 
                If (Valido = True) Then
                    ' A single address is wrapped in a one-element array without the
                    ' IsValidEmailAddress filter the List overloads apply. A bad address then
                    ' fails silently inside the per-recipient sender.
                    Dim lista As String() = {strTo}
                    ' The short overloads send with normal priority, HTML on, no attachments and
                    ' SSL off, so the given port is always applied.
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, lista, strSubject, strMessage, False, True, Nothing, False)
                Else
                    ' Any missing or empty mandatory value gives this one generic message. Port,
                    ' login and password are not part of this check.
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to  send email provides SMTPServer, port, username, pass and a list of to 
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strsTo As String(), ByVal strSubject As String, ByVal strMessage As String) As Integer
            Try
                ''validamos datos
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (strsTo IsNot Nothing) AndAlso (strsTo.Length > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                '  validamos 
                If (Valido = True) Then
                    ' Array entries are not filtered here; blank entries are skipped and bad ones
                    ' fail silently in the per-recipient sender.
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, False, True, Nothing, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to  send email provides SMTPServer, port, username, pass and an generic list of strings like too
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String) As Integer
            Try
                ''validamos datos
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (ToList IsNot Nothing) AndAlso (ToList.Count > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                '  validamos 
                If (Valido = True) Then
                    '  chequemos y cargamos los datos
                    Dim ToArray As String() = {}
                    For Each item As String In ToList
                        ' IsValidEmailAddress accepts ';'-separated lists, so an item holding
                        ' several addresses passes as one entry and goes on to MailAddress as one
                        ' string.
                        If (Not String.IsNullOrEmpty(item)) AndAlso (CLS_Email.IsValidEmailAddress(item) = True) Then
                            '  agregamos el correo
                            ReDim Preserve ToArray(ToArray.Length)
                            ' The array grows by one slot per accepted address and stores it
                            ' trimmed, while addresses that fail the check are dropped silently.
                            ' If all are dropped, an empty array is passed on and nothing is sent,
                            ' with no error.
                            ToArray(ToArray.Length - 1) = item.Trim
                        End If
                    Next
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, ToArray, strSubject, strMessage, False, True, Nothing, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                '  enviamos la exepcion al calER
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to send email provides SMTPServer, port, username, pass and an generic list of strings like too
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean) As Integer
            Try
                ''validamos datos
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (Not String.IsNullOrEmpty(strTo)) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                '  validamos 
                If (Valido = True) Then
                    Dim lista As String() = {strTo}
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, lista, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to send email provides SMTPServer, port, username, pass and an generic list of strings like too
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strsTo As String(), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean) As Integer
            Try
                ''validamos datos
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (strsTo IsNot Nothing) AndAlso (strsTo.Length > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                '  validamos 
                If (Valido = True) Then
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Function created to  send email provides SMTPServer, port, username, pass and an generic list of strings like too
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean) As Integer
            Try
                ''validamos datos
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (ToList IsNot Nothing) AndAlso (ToList.Count > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                '  validamos 
                If (Valido = True) Then
                    '  chequemos y cargamos los datos
                    Dim ToArray As String() = {}
                    For Each item As String In ToList
                        If (Not String.IsNullOrEmpty(item)) AndAlso (CLS_Email.IsValidEmailAddress(item) = True) Then
                            '  agregamos el correo
                            ReDim Preserve ToArray(ToArray.Length)
                            ToArray(ToArray.Length - 1) = item.Trim
                        End If
                    Next
                    ' This has the same filter and empty-list behaviour as the List overload
                    ' without priority.
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, ToArray, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                '  enviamos la exepcion al calER
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to send email provides SMTP, port, username, pass, from, displayNamefrom, To (One email) string, strSbject, strMessage (Just)
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String)) As Integer
            Try
                '  validamos 
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (Not String.IsNullOrEmpty(strTo)) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                If (Valido = True) Then

                    ' strTo goes on untrimmed; the per-recipient sender trims it.
                    Dim lista As String() = New String(0) {}
                    lista(0) = strTo
                    Dim ListAdjuntos As String() = New String() {}
                    If AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0 Then
                        '  chequemos y cargamos los datos
                        For Each item As String In AttachFileList
                            ' Blank or missing paths are left out silently, so a wrong path sends
                            ' the mail without that file instead of failing. A file removed after
                            ' this check fails that recipient's message silently.
                            If (Not String.IsNullOrEmpty(item)) AndAlso (System.IO.File.Exists(item) = True) Then
                                '  agregamos el Adjunto
                                ReDim Preserve ListAdjuntos(ListAdjuntos.Length)
                                ListAdjuntos(ListAdjuntos.Length - 1) = item
                            End If
                        Next
                    End If

                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, lista, strSubject, strMessage, HighPriority, UseHTML, ListAdjuntos, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to  send email provides SMTP, port, username, pass, from, displayNamefrom, To (One email) string, strSbject, strMessage (Just)
        ''' </summary>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String)) As Integer
            Try
                ' validamos 
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (ToList IsNot Nothing) AndAlso (ToList.Count > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                If (Valido = True) Then
                    '  chequemos y cargamos los datos
                    Dim ToArray As String() = {}
                    For Each Item As String In ToList
                        '  get the item
                        Dim itemEmail As String = Item
                        Dim itemEmailIsOk As Boolean = (Not String.IsNullOrEmpty(itemEmail) AndAlso CLS_Email.IsValidEmailAddress(itemEmail) = True)
                        If (itemEmailIsOk = True) Then
                            '  agregamos el correo
                            ReDim Preserve ToArray(ToArray.Length)
                            ToArray(ToArray.Length - 1) = itemEmail.Trim
                        End If
                    Next

                    Dim ListAdjuntos As String() = New String() {}
                    If AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0 Then
                        '  chequemos y cargamos los datos
                        For Each item As String In AttachFileList
                            If (Not String.IsNullOrEmpty(item)) AndAlso (System.IO.File.Exists(item) = True) Then
                                '  agregamos el Adjunto
                                ReDim Preserve ListAdjuntos(ListAdjuntos.Length)
                                ListAdjuntos(ListAdjuntos.Length - 1) = item
                            End If
                        Next
                    End If

                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, ToArray, strSubject, strMessage, HighPriority, UseHTML, ListAdjuntos, False)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Function created to  send email provides SMTP, port, username, pass, from, displayNamefrom, To (One email) string, strSbject, strMessage (Just)
        ''' </summary>
        ''' <param name="EnableSSL">Requiere estar habilitado en Google Gmail</param>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String), ByVal EnableSSL As Boolean) As Integer
            Try
                ' validamos 
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (ToList IsNot Nothing) AndAlso (ToList.Count > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                If (Valido = True) Then
                    '  chequemos y cargamos los datos
                    Dim ToArray As String() = {}
                    For Each Item As String In ToList
                        '  get the item
                        Dim itemEmail As String = Item
                        Dim itemEmailIsOk As Boolean = (Not String.IsNullOrEmpty(itemEmail) AndAlso CLS_Email.IsValidEmailAddress(itemEmail) = True)
                        If (itemEmailIsOk = True) Then
                            '  agregamos el correo
                            ReDim Preserve ToArray(ToArray.Length)
                            ToArray(ToArray.Length - 1) = itemEmail.Trim
                        End If
                    Next

                    Dim ListAdjuntos As String() = New String() {}
                    If AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0 Then
                        '  chequemos y cargamos los datos
                        For Each item As String In AttachFileList
                            If (Not String.IsNullOrEmpty(item)) AndAlso (System.IO.File.Exists(item) = True) Then
                                '  agregamos el Adjunto
                                ReDim Preserve ListAdjuntos(ListAdjuntos.Length)
                                ListAdjuntos(ListAdjuntos.Length - 1) = item
                            End If
                        Next
                    End If

                    ' EnableSSL is forwarded here; the shorter overloads always pass False.
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, ToArray, strSubject, strMessage, HighPriority, UseHTML, ListAdjuntos, EnableSSL)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Function created to  send email provides SMTP, port, username, pass, from, displayNamefrom, one message for each receiver, strSbject, strMessage (Just)
        ''' </summary>
        ''' <param name="EnableSSL">Requiere estar habilitado en Google Gmail</param>
        Public Shared Function SendEmailMessage(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String(), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As String(), ByVal EnableSSL As Boolean) As Integer
            Try
                ' Server and port are checked before any message is built, so these two problems
                ' reach the caller as exceptions, unlike per-recipient failures. A strTo of
                ' Nothing also reaches the caller, thrown by the For Each.
                If Not String.IsNullOrEmpty(SmtpServer) Then
                    If (SmtpPort > 0) Then
                        '  loop para cada destinatario
                        For Each itemTo As String In strTo
                            ' Each recipient has its own Try. A bad address, a missing attachment
                            ' file or a refused send for one recipient is swallowed and the loop
                            ' goes on. The method then returns with no error even when no message
                            ' went out.
                            Try
                                If Not String.IsNullOrEmpty(itemTo) Then
                                    '  cargamos y creamos el objeto datos
                                    Dim mail As New MailMessage(New MailAddress(strFrom.Trim(), displayNameFrom.Trim()), New MailAddress(itemTo.Trim))

                                    '  configuramos el body
                                    mail.BodyEncoding = System.Text.Encoding.Default

                                    '  Adicionamos el sujeto y el mensaje
                                    mail.Subject = strSubject.Trim
                                    ' The body is trimmed and two line feeds are appended, so "
                                    ' Hello " becomes "Hello" followed by two line feeds.
                                    mail.Body = strMessage.Trim & vbLf & vbLf
                                    '  establecemos la prioridad
                                    If (HighPriority = True) Then
                                        ' MailMessage defaults to normal priority, so False leaves
                                        ' it unchanged.
                                        mail.Priority = MailPriority.High
                                    End If
                                    '  establecemos el modo Html
                                    mail.IsBodyHtml = UseHTML

                                    '  Agregamos los adjuntos del correo, Archivos, 
                                    If (AttachFileList IsNot Nothing) AndAlso (AttachFileList.Length > 0) Then
                                        ' Each recipient's message builds its own Attachment
                                        ' objects from the same path list.
                                        For Each Item As String In AttachFileList
                                            ' Paths are not checked for existence here; a missing
                                            ' file fails only that recipient's message, silently.
                                            If (Item IsNot Nothing) AndAlso (Item <> String.Empty) Then
                                                '  creamos el objeto Attachmen
                                                Dim Adjunto As New Attachment(Item)
                                                mail.Attachments.Add(Adjunto)
                                            End If
                                        Next
                                    End If


                                    '  Creamos el objeto SMTPCLIENT
                                    Dim CorreoSMTP As New SmtpClient()
                                    '  Host del smtp
                                    CorreoSMTP.Host = SmtpServer

                                    '  establecemos el port
                                    If EnableSSL = False OrElse (EnableSSL = True AndAlso SmtpPort <> 465) Then
                                        CorreoSMTP.Port = SmtpPort
                                    End If
                                    CorreoSMTP.EnableSsl = EnableSSL
                                    '  enable credentials
                                    If (Not String.IsNullOrEmpty(SmtpLogin) AndAlso Not String.IsNullOrEmpty(SmtpPass)) Then
                                        Dim credenciales As New System.Net.NetworkCredential(SmtpLogin, SmtpPass)
                                        CorreoSMTP.Credentials = credenciales
                                    End If

                                    '  send the message
                                    CorreoSMTP.Send(mail)
                                    '  disposed
                                    mail.Attachments.Dispose()
                                    mail.Dispose()
                                End If
                            Catch ex As Exception
                                '  si falla un destinatario seguimos con el siguiente
                            End Try
                        Next
                    Else
                        Throw New Exception(String.Format("Port {0} can not be used as SMTP port to send the emails", SmtpPort.ToString))
                    End If
                Else
                    Throw New Exception("SMTP server name couldn't be null or empty string")
                End If

            Catch ex As Exception
                '  send the exception to the CLIENT
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function created to  send email provides SMTP, port, username, pass, from, displayNamefrom, To (One email) string, strSbject, strMessage (Just)
        ''' </summary>
        ''' <param name="EnableSSL">Requiere estar habilitado en the gmail features</param>
        ''' <param name="ToListCC">Listado de correos CC</param>
        Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String), ByVal EnableSSL As Boolean, ByVal ToListCC As List(Of String)) As Integer
            Try
                ' validamos 
                Dim Valido As Boolean = ((Not String.IsNullOrEmpty(SMTPServer)) AndAlso (Not String.IsNullOrEmpty(strFrom)) AndAlso (Not String.IsNullOrEmpty(displayNameFrom)) AndAlso (ToList IsNot Nothing) AndAlso (ToList.Count > 0) _
                                        AndAlso (ToListCC IsNot Nothing) AndAlso (ToList.Count > 0) AndAlso (Not String.IsNullOrEmpty(strMessage)) AndAlso (Not String.IsNullOrEmpty(strSubject)))
                If (Valido = True) Then
                    '  chequemos y cargamos los datos
                    Dim ToArray As String() = {}
                    '  load to email list
                    For Each Item As String In ToList
                        '  get the item
                        Dim itemEmail As String = Item
                        Dim itemEmailIsOk As Boolean = (Not String.IsNullOrEmpty(itemEmail) AndAlso CLS_Email.IsValidEmailAddress(itemEmail) = True)
                        If (itemEmailIsOk = True) Then
                            '  agregamos el correo
                            ReDim Preserve ToArray(ToArray.Length)
                            ToArray(ToArray.Length - 1) = itemEmail.Trim
                        End If
                    Next

                    '  loadlist cc
                    Dim ToArrayCC As String() = {}
                    '  load cc email list
                    For Each Item As String In ToListCC
                        ' CC addresses get the same filter as To, and an empty filtered CC list
                        ' sends with no CC.
                        If (Not String.IsNullOrEmpty(Item)) AndAlso (CLS_Email.IsValidEmailAddress(Item) = True) Then
                            '  agregamos el correo
                            ReDim Preserve ToArrayCC(ToArrayCC.Length)
                            ToArrayCC(ToArrayCC.Length - 1) = Item.Trim
                        End If
                    Next

                    '  attached files
                    Dim ListAdjuntos As String() = New String() {}
                    If AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0 Then
                        '  chequemos y cargamos los datos
                        For Each item As String In AttachFileList
                            If (Not String.IsNullOrEmpty(item)) AndAlso (System.IO.File.Exists(item) = True) Then
                                '  agregamos el Adjunto
                                ReDim Preserve ListAdjuntos(ListAdjuntos.Length)
                                ListAdjuntos(ListAdjuntos.Length - 1) = item
                            End If
                        Next
                    End If

                    ' This forwards to the array CC overload, which sends one message to the first
                    ' surviving To address only. If no To address survives the filter, that
                    ' overload throws IndexOutOfRangeException.
                    SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom, displayNameFrom, ToArray, strSubject, strMessage, HighPriority, UseHTML, ListAdjuntos, EnableSSL, ToArrayCC)
                Else
                    Throw New Exception("Mandatory parameter is missing")
                End If

            Catch ex As Exception
                '  enviamos la exepcion al calER
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Function created to  send email provides SMTP, port, username, pass, from, displayNamefrom, To (One email) string, strSbject, strMessage (Just)
        ''' </summary>
        ''' <param name="EnableSSL">Requiere estar habilitado en Google Gmail</param>
        Public Shared Function SendEmailMessage(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String, ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String(), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As String(), ByVal EnableSSL As Boolean, strToCC As String()) As Integer
            Try
                If Not String.IsNullOrEmpty(SmtpServer) Then
                    If (SmtpPort > 0) Then
                        ' Only strTo(0) receives the message and further entries are ignored. An
                        ' empty array throws IndexOutOfRangeException to the caller, while a blank
                        ' first entry sends nothing and returns without error.
                        If Not String.IsNullOrEmpty(strTo(0)) Then
                            '  cargamos y creamos el objeto datos
                            Dim mail As New MailMessage(New MailAddress(strFrom.Trim(), displayNameFrom.Trim()), New MailAddress(strTo(0).Trim))

                            '  Validamos y Agregamos las personas a las cuales se va a enviarle copia
                            '  loop para cada uno
                            For Each item As String In strToCC
                                ' CC entries are not checked here, and strToCC must not be
                                ' Nothing. A blank or malformed entry makes MailAddress throw, and
                                ' since this overload has no per-recipient catch, nothing is sent.
                                Dim ItemTo As New MailAddress(item)
                                mail.CC.Add(ItemTo)
                            Next

                            '  configuramos el body
                            mail.BodyEncoding = System.Text.Encoding.Default

                            '  Adicionamos el sujeto y el mensaje
                            mail.Subject = strSubject.Trim
                            mail.Body = strMessage.Trim & vbLf & vbLf
                            '  establecemos la prioridad
                            If (HighPriority = True) Then
                                mail.Priority = MailPriority.High
                            End If
                            '  establecemos el modo Html
                            mail.IsBodyHtml = UseHTML

                            '  Agregamos los adjuntos del correo, Archivos, 
                            If (AttachFileList IsNot Nothing) AndAlso (AttachFileList.Length > 0) Then
                                For Each Item As String In AttachFileList
                                    If (Item IsNot Nothing) AndAlso (Item <> String.Empty) Then
                                        '  creamos el objeto Attachmen
                                        Dim Adjunto As New Attachment(Item)
                                        mail.Attachments.Add(Adjunto)
                                    End If
                                Next
                            End If


                            '  Creamos el objeto SMTPCLIENT
                            Dim CorreoSMTP As New SmtpClient()
                            '  Host del smtp
                            CorreoSMTP.Host = SmtpServer

                            '  establecemos el port
                            If EnableSSL = False OrElse (EnableSSL = True AndAlso SmtpPort <> 465) Then
                                CorreoSMTP.Port = SmtpPort
                            End If
                            CorreoSMTP.EnableSsl = EnableSSL
                            '  enable credentials
                            If (Not String.IsNullOrEmpty(SmtpLogin) AndAlso Not String.IsNullOrEmpty(SmtpPass)) Then
                                Dim credenciales As New System.Net.NetworkCredential(SmtpLogin, SmtpPass)
                                CorreoSMTP.Credentials = credenciales
                            End If

                            '  send the message
                            CorreoSMTP.Send(mail)
                            '  disposed
                            mail.Attachments.Dispose()
                            mail.Dispose()
                        End If
                    Else
                        Throw New Exception(String.Format("Port {0} can not be used as SMTP port to send the emails", SmtpPort.ToString))
                    End If
                Else
                    Throw New Exception("SMTP server name couldn't be null or empty string")
                End If

            Catch ex As Exception
                '  send the exception to the CLIENT
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' This instance overload is driven by a CLS_EmailSenderInfo. Unlike the static overloads,
        ''' it requires a non-empty SMTP login.
        ''' </summary>
        Public Function SendEmailMessage(EmailConfiguration As CLS_EmailSenderInfo) As Integer
            Try
                ' IsValidForSend returns True or throws, so a bad configuration surfaces as its
                ' exception with a message naming the field.
                If (IsValidForSend(EmailConfiguration) = True) Then
                    '  initialize the data
                    Dim config As CLS_EmailSenderInfo = EmailConfiguration
                    '  cargar la lista adecuada
                    For Each itemTo As String In config.ReceiverList
                        ' One message is sent per receiver. There is no per-receiver catch, so the
                        ' first failure stops the loop while messages already sent to earlier
                        ' receivers stay sent.
                        Using mailMsg As New MailMessage(New MailAddress(config.Sender, config.DisplayName), New MailAddress(itemTo))
                            ' Loop to set values
                            mailMsg.BodyEncoding = System.Text.Encoding.Default
                            mailMsg.Subject = config.Subject
                            ' The body is not trimmed here, unlike the static overloads; two line
                            ' feeds are appended to whatever the configuration holds.
                            mailMsg.Body = config.Body & vbLf & vbLf
                            If (config.HighPriority = True) Then
                                mailMsg.Priority = MailPriority.High
                            End If
                            mailMsg.IsBodyHtml = config.UseHtml
                            '  verificar si tiene archivos para enviar
                            If (config.AttachmentList IsNot Nothing) AndAlso (config.AttachmentList.Count > 0) Then
                                For Each item As String In config.AttachmentList
                                    If (Not String.IsNullOrEmpty(item)) Then
                                        ' Paths are not checked for existence here. A missing file
                                        ' throws from the Attachment constructor and ends the
                                        ' whole send.
                                        Dim AttachEmail As New Attachment(item)
                                        mailMsg.Attachments.Add(AttachEmail)
                                    End If
                                Next
                            End If

                            '  Crear el objeto Cliente SMTP con los servidores SMTP
                            Dim EmailCliente As New SmtpClient
                            EmailCliente.Host = config.SmtpServer
                            ' This uses the same 465 rule as the static senders; with SSL on and
                            ' port 465, the client keeps its default port.
                            If (config.EnableSSL = False) OrElse (config.EnableSSL = True AndAlso config.SmtpPort <> 465) Then
                                EmailCliente.Port = config.SmtpPort
                            End If
                            EmailCliente.EnableSsl = config.EnableSSL
                            '  habilitamos credenciales
                            If (Not String.IsNullOrEmpty(config.SmtpLogin) AndAlso (Not String.IsNullOrEmpty(config.SmtpPassword))) Then
                                Dim credenciales As New System.Net.NetworkCredential(config.SmtpLogin, config.SmtpPassword)
                                ' SmtpClient.Credentials accepts any ICredentialsByHost, which
                                ' NetworkCredential implements.
                                Dim credentialByHost As System.Net.ICredentialsByHost = credenciales
                                EmailCliente.Credentials = credentialByHost
                            End If

                            EmailCliente.Send(mailMsg)
                            mailMsg.Attachments.Dispose()
                            '   listo
                        End Using
                    Next
                    '    liberamos la configuracion
                    config = Nothing
                Else
                    '  exceptions will be launchs by isValidForSend function
                End If
            Catch ex As Exception
                '  throw the exeption
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Function to send an email by outlook account , set up as default
        ''' </summary>
        ''' <param name="sSubject">Email Subject</param>
        ''' <param name="sBody">Email body</param>
        ''' <param name="sTo">List of To emails</param>
        ''' <param name="sCC">List of CC emails</param>
        ''' <param name="AttachFileList">List of attach files to send</param>
        Public Shared Function SendEmailByOutlook(ByVal sSubject As String, ByVal sBody As String, ByVal sTo As List(Of String), ByVal sCC As List(Of String), ByVal AttachFileList As List(Of String)) As Integer
            Try
                Dim appOutlook As Outlook._Application
                ' This creates Outlook from the class id shown (TypeFromCLSID). Without such a class
                ' it throws, which is rewrapped below.
                appOutlook = CType(Activator.CreateInstance(TypeFromCLSID(New Guid("06967671-C8ED-101B-90B5-444553540000"))), Outlook.Application)

                Dim OutlookMailItem As Outlook._MailItem = CType(appOutlook.CreateItem(Outlook.OlItemType.olMailItem), Outlook._MailItem)

                OutlookMailItem.Subject = sSubject
                ' The body is always set as HTML, so plain-text line breaks do not show as breaks
                ' unless the text carries HTML tags.
                OutlookMailItem.HTMLBody = sBody

                'Add the To recipient(s) to the message.
                If sTo IsNot Nothing AndAlso sTo.Count > 0 Then
                    For Each itemTo As String In sTo
                        If IsNothing(OutlookMailItem.To) Then
                            OutlookMailItem.To = itemTo
                        Else
                            OutlookMailItem.To = $"{OutlookMailItem.To}; {itemTo}" ' just append the new
                        End If
                    Next
                End If

                'Add the CC recipient(s) to the message.
                If sCC IsNot Nothing AndAlso sCC.Count > 0 Then
                    For Each itemCC As String In sCC
                        If IsNothing(OutlookMailItem.CC) Then
                            OutlookMailItem.CC = itemCC
                        Else
                            OutlookMailItem.CC = $"{OutlookMailItem.CC}; {itemCC}" ' just append the new
                        End If
                    Next
                End If

                ' Add attachments to the message.
                If (AttachFileList IsNot Nothing) AndAlso (AttachFileList.Count > 0) Then
                    For Each item In AttachFileList
                        If (item IsNot Nothing) AndAlso (item <> String.Empty) Then
                            ' Specify the file to be attached and sent.
                            Dim attachmentFile As String = item

                            ' Specify the filename as displayed in the message body.
                            Dim displayName As String = System.IO.Path.GetFileNameWithoutExtension(item)

                            '  add the attachment
                            If item <> String.Empty Then
                                ' Add the attachment.
                                Dim AttachmentPosition As Int32 = Int(sBody.Length)
                                Dim AttachmentCollection As Outlook.Attachments = OutlookMailItem.Attachments
                                ' Type.Missing leaves the attachment type to Outlook's default,
                                ' and the shown name is the file name without extension.
                                AttachmentCollection.Add(attachmentFile, Type.Missing, AttachmentPosition, displayName)
                            End If
                        End If
                    Next
                End If

                'Send the message.
                OutlookMailItem.Send()
                ' 0 is the only return value; every failure throws instead.
                Return 0
            Catch ex As System.Exception
                ' The exception is replaced by a plain Exception with the same message, so callers
                ' cannot catch it by the original type.
                Throw New System.Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' The class a class id names: the program's class that carries that Guid, as CreateObject finds a ProgId
        ''' among the program's assemblies; else the COM class registered on the machine.
        ''' </summary>
        Private Shared Function TypeFromCLSID(ByVal ClassId As Guid) As Type
            For Each Asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                Try
                    For Each ClassType As Type In Asm.GetTypes()
                        If ClassType.IsClass AndAlso Attribute.IsDefined(ClassType, GetType(GuidAttribute)) AndAlso ClassType.GUID = ClassId Then Return ClassType
                    Next
                Catch ex As ReflectionTypeLoadException
                End Try
            Next
            Return GetTypeFromCLSID(ClassId)
        End Function

        Public Shared Function SendEmailBySendGrid(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String, ByVal sSubject As String, ByVal sBody As String, ByVal sFrom As String, ByVal sFromName As String, ByVal sTo As List(Of String), ByVal sCC As List(Of String), ByVal AttachFileList As List(Of String))

            Try
                ' An instance is needed because the configuration-based SendEmailMessage is an
                ' instance method.
                Dim oClassObj As New CLS_Email

                Dim infoEmail As New CLS_EmailSenderInfo
                With infoEmail
                    .SmtpServer = SmtpServer
                    .SmtpPort = SmtpPort
                    .SmtpLogin = SmtpLogin
                    .SmtpPassword = SmtpPass
                    ' sFrom, sFromName and sBody must not be Nothing, since they are trimmed.
                    .Sender = sFrom.Trim
                    .Subject = sSubject
                    .UseHtml = True
                    ' Two line feeds are added here and SendEmailMessage(config) adds two more. A
                    ' body "Hi" therefore goes out as "Hi" followed by four line feeds.
                    .Body = sBody.Trim & vbLf & vbLf
                    .DisplayName = sFromName.Trim
                    ' SSL is always on here, so a port of 465 is not applied and the client
                    ' default is used.
                    .EnableSSL = True
                    Dim att_Files As New System.Collections.Specialized.StringCollection
                    If AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0 Then
                        For Each item In AttachFileList
                            If (item IsNot Nothing) AndAlso (item <> String.Empty) Then
                                ' Blank paths are dropped here, but missing files still reach
                                ' SendEmailMessage and stop the send there.
                                att_Files.Add(item)
                            End If
                        Next
                    End If
                    .AttachmentList = att_Files

                    Dim listCCTo As New System.Collections.Specialized.StringCollection
                    ' To and CC addresses are merged into one receiver list, so every CC address
                    ' gets its own separate message as the direct recipient and no CC header is
                    ' written. sTo and sCC must not be Nothing, and their items are trimmed but
                    ' not checked.
                    For Each itemTo In sTo
                        listCCTo.Add(itemTo.Trim)
                    Next

                    For Each itemCC In sCC
                        listCCTo.Add(itemCC.Trim)
                    Next

                    .ReceiverList = listCCTo


                    oClassObj.SendEmailMessage(infoEmail)
                End With

            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try

        End Function


#End Region

#Region "Utility functions"

        ''' <summary>
        ''' Function created to chech if all parameters to send de email 
        ''' </summary>
        Public Function IsValidForSend(ByVal EmailConfiguration As CLS_EmailSenderInfo) As Boolean
            ' IsValidForSend only ever returns True. Every failed check throws with a message
            ' naming the field, so the first missing field stops the check.
            If (EmailConfiguration Is Nothing) Then
                Throw New Exception("EmailConfiguration couldn't be nothing")
            Else
                With EmailConfiguration
                    If (String.IsNullOrEmpty(.SmtpServer) = True) Then
                        Throw New Exception("Email SmtpServer couldn't be null or empty string")
                    End If
                    If (.SmtpPort <= 0) Then
                        Throw New Exception("Email SmtpPort must be more than zero")
                    End If
                    ' The password is not checked, so an empty password leads to a send without
                    ' credentials.
                    If (String.IsNullOrEmpty(.SmtpLogin) = True) Then
                        Throw New Exception("Email smtp Login couldn't be null or empty string")
                    End If
                    If (.ReceiverList Is Nothing OrElse .ReceiverList.Count <= 0) Then
                        Throw New Exception("Email receivers couldn't be null or Empty, be sure to use at least one email address")
                    End If
                    If (String.IsNullOrEmpty(.Sender) = True) Then
                        Throw New Exception("Sender from couldn't be null or empty string")
                    End If
                End With
            End If
            Return True
        End Function

        ''' <summary>
        ''' Metodo que valida un correo es valido o no
        ''' </summary>
        ''' <param name="EmailAddress">Cadena con uno o varios correos electronicos separados por punto y coma</param>
        ''' <returns>True si es correcto de lo contrario return False</returns>
        Public Shared Function IsValidEmailAddress(ByVal EmailAddress As String) As Boolean
            Const EmailPattern As String = "^(([A-Za-z0-9_-])+(\.[A-Za-z0-9_-]+)*@([A-Za-z0-9_-])+(\.[A-Za-z0-9]+)*\.(([A-Za-z]{2,5}){1,25}))$"
            Try
                ' Compara la direccion de e-mail con la expresion regular.
                ' La expresion regular valida los siguientes casos:
                ' una secuencia de uno o mas caracteres alfanumericos incluyendo -_,
                ' luego 0 (cero) o mas veces una secuencia de . (punto similar al caso uno)
                ' luego @ (arroba)
                ' luego una secuencia de caracteres alfanumericos y _- que pueden aparecer una o mas veces.
                ' es seguido 0 (cero) o mas veces (veces) por una secuencia de . (punto)
                Dim ArrCorreos As String() = EmailAddress.Split(";"c)
                Dim Aceptado As Boolean
                If (ArrCorreos IsNot Nothing) Then
                    Aceptado = (ArrCorreos.Length > 0)
                Else
                    Aceptado = False
                End If
                '  loop para filtrar todos los correos
                If (Aceptado = True) Then
                    For Each Correo As String In ArrCorreos
                        '  validamos el correo
                        If Not String.IsNullOrEmpty(Correo) AndAlso Not String.IsNullOrEmpty(Correo.Trim) Then
                            Dim _match = System.Text.RegularExpressions.Regex.Match(Correo.Trim, EmailPattern)
                            If (Not _match.Success) Then
                                '  validaciones fallidas
                                Return False
                            End If
                        End If
                    Next
                End If
                '  all emails are ok
                Return True
            Catch ex As Exception
                ' This is reached, for instance, when EmailAddress is Nothing and Split throws;
                ' the error is written to the console and rethrown.
                System.Console.WriteLine(String.Format("Error al validar el correo: {0}", ex.Message))

                Throw ex
            End Try
        End Function

#End Region

#Region "Funciones Comunes"

        Public Shared Function PerformMailTo(ByVal EmailAddress As String, Optional ByVal Subject As String = "", Optional ByVal Body As String = "") As Boolean
            Dim mailString As String
            Try
                Dim Resultado As Boolean = True
                mailString = EmailAddress
                '   Contain 'mailto' at the start of the string so assume other details are supplied
                If LCase(Left(mailString, 7)) <> "mailto:" Then
                    mailString = String.Format("mailto:{0}", mailString)
                End If

                '  see if a subject is supplied
                If (Subject <> String.Empty) Then
                    mailString = mailString & "?subject=" & Subject
                End If

                '  you want to add a body
                If (Body <> String.Empty) Then
                    mailString = CStr(mailString & IIf(Subject = String.Empty, "?", "&"))
                    mailString = String.Format("{0}body={1}", mailString, Body)
                End If

                ' Process.Start hands the mailto link to the shell, which opens the default mail
                ' handler. A failure is rewrapped with an "error => " prefix; otherwise the method
                ' returns True.
                Process.Start(mailString)
                Return Resultado
            Catch ex As Exception
                Dim Salida As String = String.Format("error => {0}", ex.Message)
                Console.WriteLine(Salida)
                Throw New Exception(Salida)
            End Try
        End Function

#End Region

    End Class

End Namespace
