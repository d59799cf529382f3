Imports System.IO
Imports System.Threading
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' The jobs that talk to servers outside the program, each against its server on this machine
''' (.ci/servers starts them; tests/run exports their ports and folders as LORVAVEX_*).
''' </summary>
Public Class ServersTests
    ''' <summary>
    ''' Every send and connect call uses this loopback address. The local servers differ only in the
    ''' ports read through Setting.
    ''' </summary>
    Private Const Host As String = "127.0.0.1"

    ''' <summary>
    ''' Reads LORVAVEX_ plus the name and throws when it is missing or empty. A test then stops with
    ''' a message on how to run it, instead of failing later in CInt or Path.Combine.
    ''' </summary>
    Private Shared Function Setting(name As String) As String
        Dim value As String = Environment.GetEnvironmentVariable("LORVAVEX_" & name)
        If String.IsNullOrEmpty(value) Then Throw New Exception("LORVAVEX_" & name & " is not set: run the tests with bash tests/run")
        Return value
    End Function

    ''' <summary>
    ''' Returns the folder where the local server of that name keeps what it received, under
    ''' SERVERS_DIR. The tests use "mail", "hotel", "ftp" and "serverzero".
    ''' </summary>
    Private Shared Function Received(server As String) As String
        Return Path.Combine(Setting("SERVERS_DIR"), server)
    End Function

    ''' <summary>The messages the SMTP sink kept for this recipient (one Maildir file each).</summary>
    Private Shared Function MailsTo(address As String) As List(Of String)
        ' Reads every file in the Maildir's new folder and keeps the messages whose X-RcptTo line
        ' is exactly this address followed by a line feed. Because of that trailing vbLf, a
        ' message sent to several recipients in one envelope ("X-RcptTo: a, b") is not found for
        ' a.
        Return Directory.GetFiles(Path.Combine(Received("mail"), "new")).Select(Function(f) File.ReadAllText(f)).
            Where(Function(m) m.Contains("X-RcptTo: " & address & vbLf)).ToList()
    End Function

    ''' <summary>
    ''' Appends the first 8 of the 32 hex digits of a new GUID. For example, "ana" becomes
    ''' "ana3f2a9c1b". Messages and files from earlier runs share the same folders, so unique names
    ''' keep Single() and the name filters down to this run.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' Writes the text to a uniquely named .txt file in the temp folder and returns its full path.
    ''' The assertions look only at its file name and content.
    ''' </summary>
    Private Shared Function Attachment(text As String) As String
        Dim name As String = Path.Combine(Path.GetTempPath(), Unique("acta") & ".txt")
        File.WriteAllText(name, text)
        Return name
    End Function

    ''' <summary>
    ''' The recipient list holds "no es correo" between two valid addresses. The test checks that
    ''' each valid address gets exactly one message with its own envelope, and it asserts nothing
    ''' about the invalid entry.
    ''' </summary>
    <Fact>
    Public Sub EmailMessageGoesToEachRecipientWithSubjectAndAttachment()
        Dim first As String = Unique("ana") & "@minetra.test", second As String = Unique("luis") & "@minetra.test"
        Dim subject As String = Unique("Reporte diario ")
        Dim attached As String = Attachment("contenido del adjunto")

        ' The login and password are empty, so the local sink is reached without authentication.
        CLS_Email.SendEmailMessage(Host, CInt(Setting("SMTP_PORT")), "", "", "avisos@minetra.test", "Avisos Minetra",
                                   New List(Of String) From {first, "no es correo", second}, subject, "Cuerpo del reporte",
                                   False, False, New List(Of String) From {attached})

        For Each address In {first, second}
            Dim mail As String = MailsTo(address).Single()
            Assert.Contains("Subject: " & subject, mail)
            Assert.Contains("X-MailFrom: avisos@minetra.test", mail)
            Assert.Contains("name=" & Path.GetFileName(attached), mail)
            ' "contenido del adjunto" is 21 ASCII bytes, which is 28 base64 characters. That is
            ' shorter than a base64 line, so the whole encoded text appears unbroken in the
            ' message.
            Assert.Contains(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes("contenido del adjunto")), mail)
        Next
    End Sub

    <Fact>
    Public Sub NotificationEmailCarriesTheCalendarInvitation()
        Dim address As String = Unique("agenda") & "@minetra.test"
        Dim subject As String = Unique("Junta de seguimiento ")
        ' This is a local time. The expected DTSTART and DTEND convert it to UTC in
        ' yyyyMMddTHHmmssZ form, so the assertions hold in whatever time zone the machine runs.
        Dim start As New Date(2024, 3, 4, 10, 0, 0)

        ' The recipient is given as a display name with the address in angle brackets. The event
        ' must carry the name in ATTENDEE's CN and the bare address after MAILTO.
        CLS_Email.SendNotificationEmail(Host, CInt(Setting("SMTP_PORT")), "", "", False, "avisos@minetra.test", "Laura Vega <" & address & ">", "Avisos Minetra",
                                        subject, "Revision de avances", start, start.AddHours(1), "Sala 2")

        Dim mail As String = MailsTo(address).Single()
        Assert.Contains("Subject: " & subject, mail)
        Assert.Contains("content-type: text/calendar; method=REQUEST", mail)
        ' The calendar part is quoted-printable: join its soft line breaks and decode =XX.
        Dim calendar As String = Text.RegularExpressions.Regex.Replace(mail.Substring(mail.IndexOf("BEGIN:VCALENDAR")).Replace("=" & vbLf, ""),
            "=([0-9A-F]{2})", Function(m) Chr(Convert.ToInt32(m.Groups(1).Value, 16)))
        ' After the soft line breaks are joined and each =XX is decoded (for example "=3D" becomes
        ' "="), the calendar is split on CRLF or a lone LF, so either line ending yields whole
        ' property lines.
        Dim lines = calendar.Split({vbCrLf, vbLf}, StringSplitOptions.None).ToList()
        ' Keeps the lines from BEGIN:VEVENT up to, but not including, END:VEVENT. For that reason,
        ' END:VEVENT is checked afterwards against all lines.
        Dim eventLines = lines.Skip(lines.IndexOf("BEGIN:VEVENT")).TakeWhile(Function(l) l <> "END:VEVENT").ToList()
        Assert.Contains("DTSTART:" & start.ToUniversalTime().ToString("yyyyMMdd\THHmmss\Z"), eventLines)
        Assert.Contains("DTEND:" & start.AddHours(1).ToUniversalTime().ToString("yyyyMMdd\THHmmss\Z"), eventLines)
        Assert.Contains("SUMMARY:" & subject, eventLines)
        Assert.Contains("ATTENDEE;CN=""Laura Vega"";RSVP=TRUE:MAILTO:" & address, eventLines)
        Assert.Contains("END:VEVENT", lines)
    End Sub

    <Fact>
    Public Sub SendGridMailGoesOverStartTlsToEveryToAndCcAddress()
        Dim toAddress As String = Unique("gerencia") & "@minetra.test", ccAddress As String = Unique("copia") & "@minetra.test"
        Dim subject As String = Unique("Cierre mensual ")
        Dim attached As String = Attachment("cierre")
        ' Loads the certificate the local TLS sink presents, from the file named in SMTP_CERT.
        Dim localCertificate As New System.Security.Cryptography.X509Certificates.X509Certificate2(Setting("SMTP_CERT"))
        ' ServicePointManager's validation callback is process-wide. The previous one is kept so
        ' the Finally block can put it back even when sending throws, leaving other tests'
        ' connections unaffected.
        Dim previous = Net.ServicePointManager.ServerCertificateValidationCallback
        ' Only the certificate of the SMTP sink on this machine is trusted.
        Net.ServicePointManager.ServerCertificateValidationCallback =
            Function(sender, certificate, chain, errors) certificate IsNot Nothing AndAlso certificate.GetCertHashString() = localCertificate.GetCertHashString()
        Try
            ' The sender address doubles as the login, with an empty password. The message goes
            ' through STARTTLS on the separate TLS port.
            CLS_Email.SendEmailBySendGrid(Host, CInt(Setting("SMTP_TLS_PORT")), "avisos@minetra.test", "", subject, "Cierre listo", "avisos@minetra.test", "Avisos Minetra",
                                          New List(Of String) From {toAddress}, New List(Of String) From {ccAddress}, New List(Of String) From {attached})
        Finally
            Net.ServicePointManager.ServerCertificateValidationCallback = previous
        End Try

        ' The To address and the CC address are each expected to get exactly one message of their
        ' own.
        For Each address In {toAddress, ccAddress}
            Dim mail As String = MailsTo(address).Single()
            Assert.Contains("Subject: " & subject, mail)
            Assert.Contains("name=" & Path.GetFileName(attached), mail)
        Next
    End Sub

    ' Job: a message sent through the desktop mail program (the Outlook stand-in, whose account is the SMTP sink) goes to
    ' both To addresses and the CC address with its subject, HTML body and attachment.
    <Fact>
    Public Sub OutlookMailReachesToAndCcWithBodyAndAttachment()
        Dim first As String = Unique("ana") & "@minetra.test", second As String = Unique("luis") & "@minetra.test"
        Dim copy As String = Unique("copia") & "@minetra.test"
        Dim subject As String = Unique("Pedido ")
        Dim attached As String = Attachment("pedido adjunto")
        ' Points the desktop mail program's account at the local SMTP sink as host:port. It is set
        ' for the whole process, so it stays set after this test.
        Environment.SetEnvironmentVariable("OUTLOOK_SMTP_SERVER", Host & ":" & Setting("SMTP_PORT"))

        ' A return of 0 is taken as a successful send.
        Assert.Equal(0, CLS_Email.SendEmailByOutlook(subject, "<p>Pedido <b>listo</b></p>", New List(Of String) From {first, second},
                                                     New List(Of String) From {copy}, New List(Of String) From {attached}))

        ' All three recipients travel in one envelope, so MailsTo's exact single-address match
        ' would miss the message. It is picked out by its unique subject instead.
        Dim mail As String = Directory.GetFiles(Path.Combine(Received("mail"), "new")).Select(Function(f) File.ReadAllText(f)).
            Single(Function(m) m.Contains("Subject: " & subject & vbLf))
        ' The envelope lists both To addresses and then the CC address, in that order, while the
        ' To and Cc headers keep them apart.
        Assert.Contains("X-RcptTo: " & first & ", " & second & ", " & copy & vbLf, mail)
        Assert.Contains("To: " & first & ", " & second & vbLf, mail)
        Assert.Contains("Cc: " & copy & vbLf, mail)
        Assert.Contains("content-type: text/html", mail)
        Assert.Contains("<p>Pedido <b>listo</b></p>", mail)
        Assert.Contains("filename=" & Path.GetFileName(attached), mail)
        Assert.Contains(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes("pedido adjunto")), mail)
    End Sub

    <Fact>
    Public Sub AbcpMessageSendByMailReachesTheRecipientsWithTheAttachment()
        Dim address As String = Unique("direccion") & "@minetra.test"
        Dim subject As String = Unique("Aviso interno ")
        Dim attached As String = Attachment("minuta")

        Dim messages As New LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_Message()
        ' This call takes the port as a string, unlike the other senders. The message is expected
        ' to arrive marked "Priority: urgent".
        messages.SendByMail(Host, Setting("SMTP_PORT"), "", "", "avisos@minetra.test", "Avisos Minetra", New List(Of String) From {address},
                            subject, "Favor de revisar", True, True, New List(Of String) From {attached}, False)

        Dim mail As String = MailsTo(address).Single()
        Assert.Contains("Subject: " & subject, mail)
        Assert.Contains("Priority: urgent", mail)
        Assert.Contains("filename=" & Path.GetFileName(attached), mail)
    End Sub

    <Fact>
    Public Sub ScheduleActivityIsSentByMailToEachAddressOfTheAssignedUser()
        Dim first As String = Unique("agenda") & "@minetra.test", second As String = Unique("agenda") & "@minetra.test"
        Dim comment As String = Unique("Llamar al cliente ")
        ' The global current user is set before the activity is sent. The test fills in only its
        ' name.
        LORVAVEX.EVRERA.GLOBAL.gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.Nombre = "Laura Vega"}
        Dim activity As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ScheduleAppointmentInfo With {
            .ActivityTypeName = "Seguimiento", .Comment = comment, .HelpId1 = 3, .Help1 = "Viajes Norte"}
        ' The user's Email holds two addresses separated by a comma, and each one must get its own
        ' message.
        Dim user As New LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects.CLS_UserInfo With {.Email = first & "," & second, .UseMail = True}
        Dim config As New LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_WelraviaConfigurationInfo With {
            .SmtpServer = Host, .SmtpPort = CInt(Setting("SMTP_PORT")), .SmtpLogin = "agenda@minetra.test", .SmtpPass = "x"}

        Call New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ScheduleAppointment().SendActivityByEmail(activity, user, config)

        For Each address In {first, second}
            Dim mail As String = MailsTo(address).Single()
            Assert.Contains("Subject: Recordatorio Agenda APROVE", mail)
            ' The body is taken as everything after the first blank line, trimmed, base64-decoded
            ' and read as UTF-8. This assumes a single-part message whose whole body is base64.
            Dim body As String = Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Substring(mail.IndexOf(vbLf & vbLf)).Trim()))
            Assert.Contains("Comentario: " & comment, body)
            Assert.Contains("Cliente: Viajes Norte", body)
        Next
    End Sub

    <Fact>
    Public Sub HotelReplicationSendsTheCompanyRecordsToTheHotelServer()
        Dim hotel As New LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects.CLS_HotelInfo With {.Name = "Hotel Centro", .Server = Host, .Port = CInt(Setting("HOTEL_PORT"))}
        Dim name As String = Unique("VIAJES NORTE ").ToUpper()
        Dim company As New LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects.CLS_HotelCompanyInfo With {.CveCia = "C1", .NomCia = name, .RFC = "VNO010101AB1", .Ciudad = "Monterrey"}
        ' A long business name and an address make the TabCia record one byte more than a multiple of the server's 1024-byte
        ' reads, so its closing Chr(20) pair comes split over two reads: it is still one frame, acknowledged once.
        company.RazonS = New String("R"c, 200)
        ' Measures the TabCia record after AvoidInvalidCharacters, with the 200-character business
        ' name in place and the address still unset.
        Dim length As Integer = LORVAVEX.MINETRA.CoreFoundation.CRM.BusinessLayer.CLS_HotelBAL.AvoidInvalidCharacters(LORVAVEX.MINETRA.CoreFoundation.CRM.BusinessLayer.CLS_HotelCompanyBAL.GetTabCiaChain(company)).Length
        ' Pads the address so the record reaches one more than a multiple of 1024. For example, a
        ' length of 1300 gives 1300 Mod 1024 = 276, then 1025 - 276 = 749 padding characters, for
        ' 2049 in all. A length of 1025 gives 0 padding.
        company.Direcc = New String("X"c, (1025 - length Mod 1024) Mod 1024)

        LORVAVEX.MINETRA.CoreFoundation.CRM.BusinessLayer.CLS_HotelBAL.VerifyConnection(hotel)
        ' VerifyConnection reports its result through the hotel's ConnectionStatus rather than a
        ' return value.
        Assert.Equal("Verificacion Correcta", hotel.ConnectionStatus)
        Assert.True(LORVAVEX.MINETRA.CoreFoundation.CRM.BusinessLayer.CLS_HotelBAL.ReplicateCompany(hotel, company))

        ' The stand-in numbers the frames as they arrive: TabEst first, then TabCia, each ended by Chr(20).
        Dim frames = Directory.GetFiles(Received("hotel")).OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f, System.Text.Encoding.ASCII)).
            Where(Function(f) f.Contains(name)).ToList()
        Assert.Equal(2, frames.Count)
        Assert.Contains("TabEst~", frames(0))
        Assert.Contains("TabCia~", frames(1))
        Assert.Contains("VNO010101AB1", frames(1))
        Assert.Contains("MONTERREY", frames(1))
        Assert.EndsWith(Chr(20) & Chr(20), frames(1))
        ' The stored frame keeps the length of 1 mod 1024 set up above, showing that the split
        ' closing pair was joined into a single frame.
        Assert.Equal(1, frames(1).Length Mod 1024)
    End Sub

    <Fact>
    Public Sub FtpUploadRenamesATakenNameAndTheFileCanBeFoundFetchedAndDeleted()
        Dim user As String = Setting("FTP_USER"), pass As String = Setting("FTP_PASSWORD")
        Dim root As String = String.Format("ftp://{0}:{1}/{2}/", Host, Setting("FTP_PORT"), Setting("FTP_FOLDER"))
        ' This is the folder the FTP server serves from. It lets the test check the uploaded file
        ' on disk directly, not only over FTP.
        Dim folder As String = Path.Combine(Received("ftp"), Setting("FTP_FOLDER"))
        Dim name As String = "rep" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' GetTempFileName creates the file. It is then overwritten with the known content.
        Dim local As String = Path.GetTempFileName()
        File.WriteAllText(local, "informe de prueba")

        Assert.Equal(name & ".txt", CLS_FTP.UploadFileUsingFTP(root, name & ".txt", local, user, pass))
        ' A second upload under a name already taken is stored as name(1).txt, and that new name
        ' is returned. The first file stays as it was.
        Assert.Equal(name & "(1).txt", CLS_FTP.UploadFileUsingFTP(root, name & ".txt", local, user, pass))
        Assert.Equal("informe de prueba", File.ReadAllText(Path.Combine(folder, name & "(1).txt")))

        Assert.True(CLS_FTP.FileExist(root & name & "(1).txt", user, pass))
        Dim fetched As String = Path.GetTempFileName()
        CLS_FTP.DownLoadFile(root & name & "(1).txt", fetched, user, pass)
        Assert.Equal("informe de prueba", File.ReadAllText(fetched))

        ' Deleting the renamed copy removes only that file. The FileExist checks then show it is
        ' gone while the original is still there.
        CLS_FTP.DeleteFile(root & name & "(1).txt", user, pass)
        Assert.False(File.Exists(Path.Combine(folder, name & "(1).txt")))
        Assert.False(CLS_FTP.FileExist(root & name & "(1).txt", user, pass))
        Assert.True(CLS_FTP.FileExist(root & name & ".txt", user, pass))
    End Sub

    <Fact>
    Public Sub ServerZeroClientRegistersSendsARequestAndRaisesTheReply()
        Dim info As New CLS_ServerZeroClient.Client_Info With {.Id = Guid.NewGuid().ToString(), .Module = "CRM", .Name = "Replicacion"}
        Dim client As New CLS_ServerZeroClient(info)
        ' The client raises its events on its own thread. These events let the test thread wait,
        ' with a 10-second limit, for the connection and then for the reply.
        Dim connected As New ManualResetEvent(False), answered As New ManualResetEvent(False)
        Dim reply As CLS_ServerZeroClient.Response = Nothing
        ' Only a connection event whose IsConnected is true releases the wait. A disconnection
        ' event leaves it unset.
        AddHandler client.OnServerZeroConnection, Sub(e) If e.IsConnected Then connected.Set()
        AddHandler client.OnResponse, Sub(sender, e)
                                          reply = e
                                          answered.Set()
                                      End Sub

        client.Connect(Host, CInt(Setting("SERVERZERO_PORT")))
        Try
            Assert.True(connected.WaitOne(10000), "no connection to the ServerZero stand-in")
            Assert.True(client.Connecting)
            Dim request As New CLS_ServerZeroClient.Request With {.ResquestType = CLS_ServerZeroClient.eRequestType.INICIAR_PROCESO, .Description = "Iniciar replicacion", .Data = "hotel=7"}
            client.SendRequest(request)
            Assert.True(answered.WaitOne(10000), "no reply raised")
            ' The reply is tied to the request through RequestId, which must equal the Id the
            ' request carries.
            Assert.Equal(request.Id, reply.RequestId)
            Assert.True(reply.OK)

            ' What the stand-in received: the registration with the client's info, then the request.
            Dim json As New System.Web.Script.Serialization.JavaScriptSerializer()
            ' received.log holds one JSON message per line. Each message has a Type and a Data
            ' field, and Data is itself a JSON string that is deserialized a second time.
            Dim lines = File.ReadAllLines(Path.Combine(Received("serverzero"), "received.log")).
                Select(Function(l) json.Deserialize(Of Dictionary(Of String, Object))(l)).ToList()
            ' The registration is recognised by a Data object that has a Module key and this
            ' client's Id. Only this client's entry is checked among those in the shared log.
            Dim register = lines.Select(Function(m) json.Deserialize(Of Dictionary(Of String, Object))(CStr(m("Data")))).
                First(Function(d) d.ContainsKey("Module") AndAlso CStr(d("Id")) = info.Id)
            Assert.Equal("Replicacion", register("Name"))
            ' The request is found among the messages of type REQUEST by its Id. The field name
            ' ResquestType is read exactly as the client spells it.
            Dim sent = lines.Where(Function(m) CInt(m("Type")) = CInt(CLS_ServerZeroClient.eMessageType.REQUEST)).
                Select(Function(m) json.Deserialize(Of Dictionary(Of String, Object))(CStr(m("Data")))).
                Single(Function(d) CStr(d("Id")) = request.Id)
            Assert.Equal(CInt(CLS_ServerZeroClient.eRequestType.INICIAR_PROCESO), CInt(sent("ResquestType")))
            Assert.Equal("Iniciar replicacion", sent("Description"))
            Assert.Equal("hotel=7", sent("Data"))
        Finally
            ' Disconnect runs in Finally, so a failed assertion does not leave the connection open
            ' for later tests.
            client.Disconnect()
        End Try
    End Sub

    ' The handshake, then two records in one write: the hotel server stores and acknowledges each frame.
    <Fact>
    Public Sub SocketsSimpleMessageGetsTheHotelServersAcknowledgement()
        Dim port As Integer = CInt(Setting("HOTEL_PORT"))
        Dim handshake As String = Chr(15) & Chr(20)
        ' Each record ends with the same Chr(20) pair as the handshake. The two are sent together
        ' in one write to check that the server separates the frames.
        Dim record As String = "0" & "0000000131" & "0{TabEst~AB" & Chr(20) & Chr(20)
        Dim second As String = "0" & "0000000135" & "0{TabCia~CD" & Chr(20) & Chr(20)

        ' The handshake alone is answered by one Chr(21) Chr(20) pair.
        Assert.Equal(Chr(21) & Chr(20), CLS_Sockets.SimpleMessage(Host, port, handshake))
        ' This overload takes an extra argument before the message. The two records sent together
        ' must bring back two pairs, one per frame.
        Assert.Equal(Chr(21) & Chr(20) & Chr(21) & Chr(20), CLS_Sockets.SimpleMessage(Host, port, 15000, record & second))

        ' The frames are read unfiltered from every file in the hotel folder. Assert.Contains
        ' compares whole file contents, so each record must have been stored as a frame of its
        ' own.
        Dim frames = Directory.GetFiles(Received("hotel")).Select(Function(f) File.ReadAllText(f, System.Text.Encoding.ASCII)).ToList()
        Assert.Contains(handshake, frames)
        Assert.Contains(record, frames)
        Assert.Contains(second, frames)
    End Sub
End Class
