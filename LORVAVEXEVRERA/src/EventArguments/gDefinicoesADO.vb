' Defines an event-argument type that carries one text message, and a plain container for the SMTP
' server, credentials, recipients and message content of one email. Neither type checks its
' values.
Imports System.Collections.Specialized

Namespace EventArguments
Public Class CLS_MessageEventArgs
    Inherits System.EventArgs

    Public Sub New(ByVal Message As String)
        MyBase.New()
        Me.Message = Message
    End Sub

    Public Property Message As String

End Class
End Namespace


Namespace EntityObjects
Public Class CLS_EmailSenderInfo

    Public Property SmtpServer As String
    Public Property SmtpPort As Int32
    Public Property SmtpLogin As String
    Public Property SmtpPassword As String
    ''' <summary>
    ''' Both StringCollection lists start as Nothing, so callers must assign a collection before
    ''' adding entries.
    ''' </summary>
    Public Property ReceiverList As StringCollection
    Public Property Sender As String
    Public Property DisplayName As String
    Public Property Subject As String
    Public Property Body As String
    Public Property HighPriority As Boolean
    Public Property UseHtml As Boolean
    Public Property AttachmentList As StringCollection
    Public Property EnableSSL As Boolean

End Class
End Namespace
