' Wraps a data-layer message store so callers can count, list, read, save, delete and mark
' messages and calendar-style flags per user, and can send mail through an SMTP helper. Save runs
' ConfigurationIsValid before writing, so a message reaches Insert or Update only after its fields
' pass and, for flags, after its end date may have been adjusted. SendNotificationEmail reads the
' destination user through the user business class, which shares this object's connection string.
' Set ConnectionString before any database call, because every member forwards to the one data
' object.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.BusinessLayer
  Public Class CLS_Message
    ''' <summary>
    ''' The single data-layer instance holds the connection string, and all queries and writes pass
    ''' through it.
    ''' </summary>
    Private DbClass As New DataLayer.CLS_Message
    Public Property ConnectionString() As String
      Set(value As String)
        DbClass.ConnectionString = value
      End Set
      Get
        Return DbClass.ConnectionString
      End Get
    End Property
    Public Function GetNewMessageCount(ByVal UserId As Integer) As Integer
      Return DbClass.GetNewMessageCount(UserId)
    End Function
    Public Function GetNewFlagsCount(ByVal UserId As Integer) As Integer
      Return DbClass.GetNewFlagsCount(UserId)
    End Function
    Public Function GetNewFlags(ByVal UserId As Integer) As List(Of CLS_MessageInfo)
      Return DbClass.GetNewFlags(UserId)
    End Function
    Public Function GetMessage(ByVal Id As Integer) As CLS_MessageInfo
      Return DbClass.GetMessage(Id)
    End Function

    Public Function GetAllMessageByUser(ByVal UserId As Integer) As DataTable
      Return DbClass.GetAllMessageByUser(UserId)
    End Function

    Public Function GetAllFlagsByUser(ByVal UserId As Integer) As DataTable
      Return DbClass.GetAllFlagsByUser(UserId)
    End Function
    ''' <summary>
    ''' An Id of 0 means a new record to insert, and any other Id updates the stored row and returns
    ''' that Id. When the insert yields 0 or less, control falls through and the function returns 0,
    ''' the Integer default.
    ''' </summary>
    Public Function Save(ByVal MessageInfo As CLS_MessageInfo) As Integer
      Dim IdMessage As Integer
      If MessageInfo IsNot Nothing Then
        ' This check throws on any invalid field rather than returning False, so failures surface
        ' as exceptions carrying the ERROR_IN text.
        If ConfigurationIsValid(MessageInfo) Then
          If MessageInfo.Id = 0 Then
            IdMessage = DbClass.Insert(MessageInfo)
            If IdMessage > 0 Then
              ' A message that needs read confirmation points its confirmation id at itself, and
              ' that id exists only after the insert, so a second write follows. For example, an
              ' insert returning 42 leads to an update with both Id and IdConfirmationMessage set
              ' to 42.
              If MessageInfo.NeedReadConfirmation Then
                MessageInfo.Id = IdMessage
                MessageInfo.IdConfirmationMessage = IdMessage
                DbClass.Update(MessageInfo)
              End If
              Return IdMessage
            End If
          Else
            DbClass.Update(MessageInfo)
            Return MessageInfo.Id
          End If
        End If
      Else
        Throw New Exception(nsMinetra.GetMessage(nsMinetra.CLASS_IS_EMPTY))
      End If

    End Function

    ''' <summary>
    ''' Returns True only when a mail is handed to the sender. A missing destination id, an unknown
    ''' user, an invalid address or UseMail turned off all give False, the Boolean default.
    ''' </summary>
    Public Function SendNotificationEmail(ByVal FlagInfo As CLS_MessageInfo, ByVal WelraviaConfigurationInfo As CLS_WelraviaConfigurationInfo) As Boolean
      If FlagInfo Is Nothing Then
        Throw New ArgumentNullException(nsMinetra.GetMessage(nsMinetra.CLASS_IS_EMPTY))
      End If
      If WelraviaConfigurationInfo Is Nothing Then
        Throw New Exception(nsMinetra.GetMessage(nsMinetra.CONFIG_NOT_FOUND))
      End If
      Dim UserInfo As CLS_UserInfo
      If FlagInfo.DestinationId > 0 Then
        ' The user lookup runs against the same database as this object.
        Dim BsUser As New CLS_User With {
            .ConnectionString = ConnectionString
        }
        UserInfo = BsUser.GetEntityObject(FlagInfo.DestinationId)
        If UserInfo IsNot Nothing AndAlso LORVAVEX.EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(UserInfo.Email) AndAlso UserInfo.UseMail Then
          PROCNASA.BusinessLayer.CLS_Email.SendNotificationEmail(WelraviaConfigurationInfo.SmtpServer, _
                                               WelraviaConfigurationInfo.SmtpPort, _
                                               WelraviaConfigurationInfo.SmtpLogin, _
                                               WelraviaConfigurationInfo.SmtpPass, _
                                               WelraviaConfigurationInfo.SmtpSSL, _
                                               WelraviaConfigurationInfo.SmtpLogin, _
                                               UserInfo.Email, _
                                               FlagInfo.ScheduleCode, _
                                               FlagInfo.Asunto, _
                                               FlagInfo.Message, _
                                               FlagInfo.InitialDate, _
                                               FlagInfo.FinalDate, _
                                               FlagInfo.Ubicacion)
          Return True
        End If
      End If
    End Function
    Public Function FindBy(ByVal MessageInfo As CLS_MessageInfo) As List(Of CLS_MessageInfo)
      Return DbClass.FindBy(MessageInfo)
    End Function
    ''' <summary>
    ''' Checks required fields by message type and throws on the first failure. The catch wraps the
    ''' text in the ERROR_IN format, writes it to the console and throws again, so a caller never
    ''' receives False.
    ''' </summary>
    Public Function ConfigurationIsValid(ByVal MessageInfo As CLS_MessageInfo) As Boolean
      Dim Message As String
      Try
        If MessageInfo IsNot Nothing = False Then Throw New Exception(nsMinetra.CLASS_IS_EMPTY)
        With MessageInfo
          If .DestinationId <= 0 Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.NOT_VALID_DESTINATION_ID))
          ' Plain messages need both an HTML body and a subject, while every other type needs the
          ' Message text instead.
          If .MessageType = CLS_MessageInfo.eMessageType.Message Then
            If String.IsNullOrEmpty(.HTMLField) Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.MESSAGE_TEXT_IS_EMPTY))
            If String.IsNullOrEmpty(.Asunto) Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.SUBJECT_IS_EMPTY))
          Else
            If String.IsNullOrEmpty(.Message) Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.NOT_VALID_MESSAGE_TEXT))
          End If
          If .SenderId <= 0 Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.NOT_VALID_SENDER_ID))
          If String.IsNullOrEmpty(.SenderName) Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.NOT_VALID_SENDER_NAME))
          If .MessageType = CLS_MessageInfo.eMessageType.Flag Then
            ' An unset Date is 1 January 0001, so this cutoff rejects flags whose dates were never
            ' filled in.
            If Date.Compare(.InitialDate, #1/1/1950#) < 0 Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.FLAG_NOT_HAVE_INITIAL_DATE))
            If Date.Compare(.FinalDate, #1/1/1950#) < 0 Then Throw New Exception(nsMinetra.GetMessage(nsMinetra.FLAG_NOT_HAVE_FINAL_DATE))
            ' An end before the start is replaced rather than rejected: a start at 10:00 with an
            ' end at 09:00 becomes 10:00 to 10:30. The change stays on the passed object, and Save
            ' then stores it.
            If Date.Compare(.InitialDate, .FinalDate) > 0 Then
              .FinalDate = .InitialDate.AddMinutes(30)
            End If
          End If
        End With
        Return True
      Catch ex As Exception
        Message = String.Format(nsMinetra.GetMessage(nsMinetra.ERROR_IN), ex.Message)
        Console.WriteLine(Message)
        Throw New Exception(Message)
      End Try
    End Function
    Public Function Delete(ByVal MessageId As Integer) As Integer
      Return DbClass.Delete(MessageId)
    End Function

    Public Function GetFlagsByUser(ByVal UserId As Integer) As List(Of CLS_MessageInfo)
      Return DbClass.GetFlagsByUser(UserId)
    End Function
    Public Function GetAllSendedMessageByUser(ByVal SenderId As Integer) As DataTable
      Return DbClass.GetAllSendedMessageByUser(SenderId)
    End Function

    Public Function SetNotReaded(ByVal Id As Integer) As Integer
      Return DbClass.SetNotReaded(Id)
    End Function
    Public Sub DeleteAllMessage()
      DbClass.DeleteAllMessage()
    End Sub

    Public Function DeleteSendedMail(ByVal Id As Integer) As Integer
      Return DbClass.DeleteSendedMail(Id)
    End Function
    ''' <summary>
    ''' The port arrives as text and is converted with CInt, so a non-numeric value fails before
    ''' anything is sent. Any error is thrown again as a new Exception that carries only the message
    ''' text.
    ''' </summary>
    Public Function SendByMail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpLogin As String, ByVal SmtpPass As String, ByVal StrFrom As String, ByVal DisplayNameFrom As String, ByVal StrTo As List(Of String), ByVal StrSubject As String, ByVal StrMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String), ByVal EnableSSL As Boolean) As Boolean
      Try
        PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(SmtpServer, CInt(SmtpPort), SmtpLogin, SmtpPass, StrFrom, DisplayNameFrom, StrTo, StrSubject, StrMessage, HighPriority, UseHTML, AttachFileList, EnableSSL)
        Return True
      Catch ex As Exception
        Throw New Exception(ex.Message)
      End Try
    End Function
  End Class
End Namespace
