' Business operations for hotels: listing them through the data layer, checking and feeding a
' hotel's remote socket server, and a daily check that emails hotel administrators when
' replication failed. VerifyConnection and ReplicateCompany share one exchange: they send a string
' to the hotel's Server and Port and treat the reply Chr(21)+Chr(20) as acknowledgement.
' ReplicateCompany first cleans each outgoing string with AvoidInvalidCharacters. Every method
' that catches an error rethrows a new exception whose message is prefixed with the method's
' Spanish name.
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports System.Text
Imports System.Threading

Namespace CRM.BusinessLayer

    Public Class CLS_HotelBAL

        Public Const BookName As String = "CRM_Hotels"

        Public Shared Function FindBy(HotelConfig As CLS_HotelInfo) As List(Of CLS_HotelInfo)
            ' Passing a new, empty CLS_HotelInfo is how ReplicationProcessIsCorrect asks for the
            ' list of hotels.
            Return CLS_HotelDAL.FindBy(HotelConfig)
        End Function

        ''' <summary>
        ''' Verificar la conexion del Estudiante Remoto
        ''' </summary>
        Public Shared Sub VerifyConnection(HotelConfig As CLS_HotelInfo)
            Dim LocalConfig As CLS_HotelInfo
            Dim HasConfig As Boolean
            Dim EnqChain, Expected, Response, Message As String
            Try
                ' A missing config fails at once; after the catch it surfaces as
                ' "Verificar_Conexion: No se han configurado...".
                HasConfig = HotelConfig IsNot Nothing
                If Not HasConfig Then Throw New Exception("No se han configurado los siguientes parametros: HotelId")
                LocalConfig = HotelConfig
                With LocalConfig
                    .ConnectionStatus = "Verificando Conexion..."
                    ' The probe is the two characters Chr(15)+Chr(20); the only accepted reply is
                    ' Chr(21)+Chr(20).
                    EnqChain = String.Format(Chr(15) & "{0}", Chr(20))
                    Expected = String.Format(Chr(21) & "{0}", Chr(20))
                    Response = LORVAVEX.EVRERA.BusinessLayer.CLS_Sockets.SimpleMessage(.Server, .Port, EnqChain)
                    ' A wrong or empty reply is not an error; the outcome is reported only through
                    ' ConnectionStatus. Socket exceptions go to the catch instead.
                    If Not String.IsNullOrEmpty(Response) AndAlso Response = Expected Then
                        .ConnectionStatus = "Verificacion Correcta"
                    Else
                        .ConnectionStatus = "Conexion Erronea"
                    End If
                    LocalConfig = Nothing
                End With
            Catch ex As Exception
                ' Only the message text is carried into the new exception; the original exception
                ' is not attached.
                Message = String.Format("Verificar_Conexion: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Sub

        Public Shared Function ReplicateCompany(HotelConfig As CLS_HotelInfo, Company As CLS_HotelCompanyInfo) As Boolean
            Dim LocalConfig As CLS_HotelInfo
            Dim HasConfig As Boolean
            Dim Chain, Message, Response, Expected As String
            Dim IsOk As Boolean
            Try
                HasConfig = HotelConfig IsNot Nothing
                If Not HasConfig Then Throw New Exception("No se han configurado los siguientes parametros: HotelId")
                LocalConfig = HotelConfig
                With LocalConfig
                    .ConnectionStatus = "Replicando Empresa..."
                    ' Two strings are sent in a fixed order, the TabEst chain and then the TabCia
                    ' chain, and each must be acknowledged. If the first is refused, the second is
                    ' never sent.
                    Chain = CLS_HotelCompanyBAL.GetTabEstChain(Company)
                    Chain = AvoidInvalidCharacters(Chain)
                    Expected = String.Format(Chr(21) & "{0}", Chr(20))
                    ' Unlike VerifyConnection, this call passes the extra argument 15000 to
                    ' SimpleMessage.
                    Response = LORVAVEX.EVRERA.BusinessLayer.CLS_Sockets.SimpleMessage(.Server, .Port, 15000, Chain)
                    If String.IsNullOrEmpty(Response) OrElse Response <> Expected Then Throw New Exception(String.Format("No fue posible replicar la informacion local de la empresa en el Hotel:{0}.", .Name))
                    ' Waits one second between the two messages sent to the same server.
                    Thread.Sleep(1000)
                    Chain = CLS_HotelCompanyBAL.GetTabCiaChain(Company)
                    Chain = AvoidInvalidCharacters(Chain)
                    Expected = String.Format(Chr(21) & "{0}", Chr(20))
                    Response = LORVAVEX.EVRERA.BusinessLayer.CLS_Sockets.SimpleMessage(.Server, .Port, 15000, Chain)
                    If String.IsNullOrEmpty(Response) OrElse Response <> Expected Then Throw New Exception(String.Format("No fue posible replicar la informacion local de la empresa en el Hotel:{0}.", .Name))
                    IsOk = True
                End With
            Catch ex As Exception
                Message = String.Format("Replicar_Empresa: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            ' True is the only value that can come back; a refused reply throws, so callers see
            ' failure as an exception.
            Return IsOk
        End Function

        ''' <summary>
        ''' Rewrites a chain by running fixed replacements in sequence, where each step works on the
        ''' previous result. Several sources map to the same target ("|" and "ñ" both become "{"),
        ''' so the change cannot be undone. Example: "a|b" becomes "a{b".
        ''' </summary>
        Public Shared Function AvoidInvalidCharacters(OriginalChain As String) As String
            Dim ModifiedChain As String
            Try
                ' "|" is replaced first, so a "|" produced later from "³Á" stays in the output
                ' instead of turning into "{".
                ModifiedChain = Replace(OriginalChain, "|", "{")
                ModifiedChain = Replace(ModifiedChain, "þ", "~")
                ModifiedChain = Replace(ModifiedChain, "Ñ", "[")
                ModifiedChain = Replace(ModifiedChain, "ñ", "{")
                ' Two-character sequences collapse to one character, which makes the result
                ' shorter than the input.
                ModifiedChain = Replace(ModifiedChain, "úí", "]")
                ModifiedChain = Replace(ModifiedChain, "}í", "}")
                ModifiedChain = Replace(ModifiedChain, "ÚÍ", "]")
                ModifiedChain = Replace(ModifiedChain, "³Í", "[")
                ModifiedChain = Replace(ModifiedChain, "äÍ", "{")
                ModifiedChain = Replace(ModifiedChain, "³Á", "|")
                ' The two nine-character sequences are replaced as whole units, after all shorter
                ' rules have already run.
                ModifiedChain = Replace(ModifiedChain, "üþÝÌÉýÿþò", "$")
                ModifiedChain = Replace(ModifiedChain, "ÜÞÝÌÉýÿþò", "#")
                Return ModifiedChain
            Catch ex As Exception
                Dim Message As String = String.Format("Evitar_Caracteres_Invalidos: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        Public Shared Function GetSimpleHelpTable() As DataTable
            ' Delegates straight to the data layer with no checks or error wrapping.
            Return CLS_HotelDAL.GetSimpleHelpTable()
        End Function

        Public Shared Function ReplicationProcessIsCorrect() As Boolean
            Dim IsOk As Boolean
            Dim HotelList As List(Of CLS_HotelInfo), HasHotels As Boolean
            Dim Hotel As CLS_HotelInfo, ActualDate As Date
            Dim ReportRecord As CLS_ReplicationReportInfo
            Dim ReportList As List(Of CLS_ReplicationReportInfo)
            Dim ClientConfig As CLS_ClientConfiguration
            Dim EstConfig As CLS_WelraviaConfigurationInfo
            Dim Email As String, EmailList As String()
            Dim Subject, Body As String
            Dim SbMessage As StringBuilder
            Try
                HotelList = CLS_HotelBAL.FindBy(New CLS_HotelInfo)
                HasHotels = HotelList IsNot Nothing AndAlso HotelList.Count > 0
                ' With no hotels, the function leaves with IsOk still at its default False, and no
                ' mail is sent.
                If Not HasHotels Then Exit Function
                ' IsOk starts True and becomes False if any hotel fails the check, but the loop
                ' keeps going so every failing hotel is notified.
                IsOk = True
                For Each Hotel In HotelList
                    ' The checked date is one day before the current moment and is recomputed for
                    ' each hotel. Run on day D, it looks for reports dated D-1.
                    ActualDate = DateAdd(DateInterval.Day, -1, Now)
                    ReportRecord = New CLS_ReplicationReportInfo
                    ReportRecord.HotelId = CInt(Hotel.Id)
                    ReportRecord.ProcessDate = ActualDate
                    ReportList = CLS_ReplicationReportDAL.FindBy(ReportRecord)
                    ClientConfig = New CLS_ClientConfiguration
                    EstConfig = ClientConfig.GetConfig
                    ' A hotel fails when no report is found or when the first record returned has
                    ' HasError set. Records after the first are not inspected.
                    If ReportList Is Nothing OrElse ReportList.Count = 0 OrElse ReportList(0).HasError = True Then
                        IsOk = False
                        Subject = String.Format("Replicación de información del hotel: {0}", Hotel.Name)
                        Body = String.Format("No fue posible replicar la información de la fecha {0}", ActualDate.ToShortDateString)
                        ' EmailHotelAdministrator is a comma-separated list. Empty entries and
                        ' addresses that fail validation after trimming are skipped.
                        EmailList = Split(Hotel.EmailHotelAdministrator, ",")
                        For Each Email In EmailList
                            If Not String.IsNullOrEmpty(Email) AndAlso CLS_Email.IsValidEmailAddress(Email.Trim) Then
                                With EstConfig
                                    ' Each recipient is sent in its own try, so one failed send is
                                    ' written to the event log and the remaining addresses still
                                    ' get mail. The SMTP login is also used as the sender address.
                                    Try
                                        CLS_Email.SendEmailMessage(.SmtpServer, .SmtpPort, .SmtpLogin, .SmtpPass, .SmtpLogin, "LogPro Sistemas Minetra - Control de Archivos", Email.Trim, Subject, Body)
                                    Catch Ex As Exception
                                        SbMessage = New StringBuilder("Error en el proceso de Envío de Correo de Monitoreo de Replicación de Archivos de Estudiantes.")
                                        SbMessage.Append(String.Format("Servidor SMTP: {0}, Puerto: {1}, Login: {2}.", .SmtpServer, .SmtpPort, .SmtpLogin))
                                        ' The password is logged as asterisks rather than its
                                        ' value.
                                        SbMessage.Append(String.Format("Pass: {0}, From: {1}, From Name: {2}.", "********", "LORVAVEX", .SmtpLogin))
                                        SbMessage.Append(String.Format("Subject: {0}, Body: {1}, To: {2}.", Subject, Body, Email.Trim))
                                        SbMessage.Append(String.Format("Mensaje: {0}. StackTrace: {1}.", Ex.Message, Ex.StackTrace))
                                        CLS_EventLog.WriteToEventLog(SbMessage.ToString, "Error al Enviar Correo", EventLogEntryType.Error, "Control Y Monitoreo de AdminCFD")
                                    End Try
                                End With
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
                ' Any other failure, such as a data-layer error or a non-numeric Hotel.Id in CInt,
                ' aborts the whole check with a prefixed message.
                Throw New Exception(String.Format("Proceso_De_Replicar_Es_Correcto: {0}.", ex.Message))
            End Try
            Return IsOk
        End Function

    End Class
End Namespace
