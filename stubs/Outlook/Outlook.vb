' Stand-in for Microsoft.Office.Interop.Outlook as CLS_Email.SendEmailByOutlook uses it: the application, mail item
' and attachments interfaces and the item type, and a plain stand-in of the desktop mail program behind them.
' ApplicationClass carries the class id SendEmailByOutlook creates Outlook from (there is no COM here: the program's
' class carrying that Guid is created, as CreateObject does with a ProgId). A mail item's Send hands the message to
' the SMTP server the setting OUTLOOK_SMTP_SERVER names ("host:port", an environment variable), as the mail account
' of the desktop program would; the sender is the user's account, user@localhost.
Imports System.Collections.Generic
Imports System.Net.Mail
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Interface _Application
        Function CreateItem(ByVal ItemType As OlItemType) As Object
    End Interface

    Public Interface Application
        Inherits _Application
    End Interface

    Public Interface _MailItem
        Property Subject As String
        Property HTMLBody As String
        Property [To] As String
        Property CC As String
        ReadOnly Property Attachments As Attachments
        Sub Send()
    End Interface

    Public Interface Attachments
        Function Add(ByVal Source As Object, ByVal Type As Object, ByVal Position As Object, ByVal DisplayName As Object) As Object
    End Interface

    ''' <summary>The desktop mail program.</summary>
    <Guid("06967671-C8ED-101B-90B5-444553540000")>
    Public Class ApplicationClass
        Implements Application

        Public Function CreateItem(ByVal ItemType As OlItemType) As Object Implements _Application.CreateItem
            Return New MailItemClass()
        End Function
    End Class

    ''' <summary>A new mail message; To and CC hold addresses separated by ";".</summary>
    Public Class MailItemClass
        Implements _MailItem

        Private ReadOnly mAttachments As New AttachmentsClass()

        Public Property Subject As String Implements _MailItem.Subject
        Public Property HTMLBody As String Implements _MailItem.HTMLBody
        Public Property [To] As String Implements _MailItem.To
        Public Property CC As String Implements _MailItem.CC

        Public ReadOnly Property Attachments As Attachments Implements _MailItem.Attachments
            Get
                Return mAttachments
            End Get
        End Property

        Public Sub Send() Implements _MailItem.Send
            Dim Server As String = Environment.GetEnvironmentVariable("OUTLOOK_SMTP_SERVER")
            If String.IsNullOrEmpty(Server) Then Throw New InvalidOperationException("No mail account: OUTLOOK_SMTP_SERVER names no SMTP server.")
            Using Message As New MailMessage()
                Message.From = New MailAddress(Environment.UserName & "@localhost")
                Message.Subject = Subject
                Message.Body = HTMLBody
                Message.IsBodyHtml = True
                For Each Address As String In If([To], "").Split(";"c)
                    If Address.Trim() <> "" Then Message.To.Add(Address.Trim())
                Next
                For Each Address As String In If(CC, "").Split(";"c)
                    If Address.Trim() <> "" Then Message.CC.Add(Address.Trim())
                Next
                For Each File As String In mAttachments.Files
                    Message.Attachments.Add(New Attachment(File))
                Next
                Dim Parts As String() = Server.Split(":"c)
                Using Client As New SmtpClient(Parts(0), If(Parts.Length > 1, CInt(Parts(1)), 25))
                    Client.Send(Message)
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>The files attached to a mail item; they keep their file names (the display name and position only
    ''' matter in rich-text messages).</summary>
    Public Class AttachmentsClass
        Implements Attachments

        Friend ReadOnly Files As New List(Of String)

        Public Function Add(ByVal Source As Object, ByVal Type As Object, ByVal Position As Object, ByVal DisplayName As Object) As Object Implements Attachments.Add
            Files.Add(CStr(Source))
            Return Source
        End Function
    End Class

End Namespace
