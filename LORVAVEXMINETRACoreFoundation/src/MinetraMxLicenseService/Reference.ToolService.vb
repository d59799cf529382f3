' A SOAP client proxy for a web service whose operations take SMTP settings, message content and
' recipients, plus completed-event argument types for it and for a license service. Service1 reads
' its endpoint from application settings. Each operation can run as a blocking call through Invoke
' or through the event-based path. In that path, XxxAsync calls InvokeAsync with a lazily created
' SendOrPostCallback, OnXxxOperationCompleted wraps the outcome in an XxxCompletedEventArgs, and
' the XxxCompleted event is raised. The shadowing Url and UseDefaultCredentials properties share
' the useDefaultCredentialsSetExplicitly flag. This lets a move from a local endpoint to a remote
' one drop default credentials unless the caller set them.
Option Strict On
Option Explicit On


Namespace MinetraMxLicenseService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class UnregisterSatelliteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' These are the raw response values of the finished call; element 0 holds the operation's
        ''' return value, which Result reads.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly builds it. The exception, cancelled and userState
        ''' arguments go to the base class and back its Error, Cancelled and UserState properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' This throws before results is touched: TargetInvocationException wrapping Error
                ' when an error is set, otherwise InvalidOperationException when Cancelled is
                ' true. So element 0 is read only after a successful call.
                Me.RaiseExceptionIfNecessary
                ' Option Strict On forces the explicit CType; it throws InvalidCastException if
                ' the first result can't be converted to Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class UpdateProjectVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the response values; element 0 is the Boolean read by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The outcome fields go to AsyncCompletedEventArgs, and the results array is kept as
        ''' passed, with no copy.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A failed or cancelled call throws here, so handlers should check Error and
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class VerifyLicenseExpirationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 of this array is the string returned by the operation.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This follows the same pattern as the other args types: the base class stores the status,
        ''' and this class keeps the raw results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' The error or cancellation check must come before the array access, because a
                ' failed call may not carry usable results.
                Me.RaiseExceptionIfNecessary
                ' A Nothing first result comes back as Nothing rather than throwing, since CType
                ' to String accepts it.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

Namespace MinetraToolService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 holds the string returned by the HelloWorld operation.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built by OnHelloWorldOperationCompleted from the InvokeCompletedEventArgs that the base
        ''' class supplies.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result on a failed or cancelled call throws instead of returning a
                ' value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SendEmail1CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values for the multi-recipient SendEmail overload; element 0 is its Boolean
        ''' result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built by OnSendEmail1OperationCompleted; userState is the object the caller gave to
        ''' SendEmail1Async.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' The check runs first so that results(0) is read only after success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SendEmail2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values for the overload that sends an attachment; element 0 is its Boolean
        ''' result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built by OnSendEmail2OperationCompleted, with the call's error, cancel flag and state
        ''' passed to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on error or cancellation, so check Error and Cancelled before reading
                ' Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SendEmailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values for the single-recipient SendEmail; element 0 is the service's Boolean.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built by OnSendEmailOperationCompleted from the completed invoke's values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Errors surface here as exceptions, not as a False result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SendInvoiceEmailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response values of the invoice email call; element 0 is its Boolean result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built by OnSendInvoiceEmailOperationCompleted when a SendInvoiceEmailAsync call
        ''' finishes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A failed or cancelled call throws here before the Boolean is unboxed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    <System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegates, one per operation, with the four below. Each stays Nothing until
        ''' the first async call of its operation, then that instance is reused.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendEmail1OperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendEmail2OperationCompleted As System.Threading.SendOrPostCallback
        
        Private SendInvoiceEmailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set to True when the caller writes UseDefaultCredentials through the shadowing property,
        ''' or when the constructor sees a non-local endpoint. The Url setter reads it to decide
        ''' whether it may clear default credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first, so no endpoint has been assigned yet.
            MyBase.New
            ' This goes through the shadowing Url setter. Because no endpoint is set yet, the
            ' check of the old URL fails and the setting's value is simply stored.
            Me.Url = My.MySettings.Default.PrivoRia_MinetraToolService_Service1
            ' The endpoint is tested only once, here. Later changes to the endpoint are handled in
            ' the Url setter.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This write goes through the shadowing property, which sets
                ' useDefaultCredentialsSetExplicitly to True as a side effect.
                Me.UseDefaultCredentials = true
                ' This must follow the assignment above. Resetting the flag marks the credentials
                ' choice as automatic, so a later move to a non-local Url may undo it; swapping
                ' the two steps would leave the flag True.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as explicitly configured, so Url changes never clear
                ' UseDefaultCredentials on the caller's behalf afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can also adjust default credentials.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url still holds the old value here, so this compares the old endpoint
                ' with the new one. For example, an old local endpoint, a False flag and a new
                ' remote endpoint switch default credentials off. If the caller had set
                ' UseDefaultCredentials, it is left alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writing MyBase directly bypasses the shadowing setter, so the flag stays
                    ' False and the choice remains automatic.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new endpoint is stored only after the credentials decision, because that
                ' decision needed the old value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that every write records that the choice was made on
        ''' purpose.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value changes first, and then the flag is set, even when the new value
                ' equals the old one.
                MyBase.UseDefaultCredentials = value
                ' This includes the constructor's own write, which is why the constructor resets
                ' the flag right after.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event SendEmailCompleted As SendEmailCompletedEventHandler
        
        '''<remarks/>
        Public Event SendEmail1Completed As SendEmail1CompletedEventHandler
        
        '''<remarks/>
        Public Event SendEmail2Completed As SendEmail2CompletedEventHandler
        
        '''<remarks/>
        Public Event SendInvoiceEmailCompleted As SendInvoiceEmailCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' A blocking call. Invoke serializes the arguments in array order, waits for the
            ' reply, and returns its parts as an Object array whose element 0 is the return value.
            ' New Object(-1) {} has upper bound -1, which makes a zero-length array for an
            ' operation without parameters.
            Dim results() As Object = Me.Invoke("", New Object(-1) {})
            ' A SOAP fault from the service is raised by Invoke as an exception, so this line runs
            ' only on a reply.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Passes Nothing as userState. Use the other overload to tag the call so that
            ' CancelAsync can target it.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created once and stored, so repeated async calls share the same
            ' instance.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. When the reply arrives, the base class posts an
            ' InvokeCompletedEventArgs to the stored delegate, carrying userState through to the
            ' event.
            Me.InvokeAsync("", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Reached only through the callback passed to InvokeAsync, so arg is the
        ''' InvokeCompletedEventArgs that it supplies.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden backing delegate that VB creates for the
            ' event. With no handler attached, the outcome is dropped without building event args.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args keep the error and cancel state and defer the failure check to Result,
                ' so handlers should test Error or Cancelled first.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendEmailForOneReceipt", RequestElementName:="SendEmailForOneReceipt", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendEmailForOneReceiptResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Overloads Function SendEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail As String) As <System.Xml.Serialization.XmlElementAttribute("SendEmailForOneReceiptResult")> Boolean
            ' Single-recipient overload: ReceiptEmail is one string. The nine values are paired
            ' with the method's parameters by position, so their order must match the signature.
            Dim results() As Object = Me.Invoke("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail})
            ' Returns the Boolean the service sends back, converted from the first response
            ' element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail As String)
            ' Delegates with a Nothing userState and fills in no other defaults.
            Me.SendEmailAsync(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail As String, ByVal userState As Object)
            ' The delegate is created lazily on the first SendEmailAsync and kept for later calls.
            If (Me.SendEmailOperationCompleted Is Nothing) Then
                Me.SendEmailOperationCompleted = AddressOf Me.OnSendEmailOperationCompleted
            End If
            ' Same argument order as the blocking single-recipient SendEmail. The call returns
            ' before the reply, and the outcome arrives via SendEmailCompleted.
            Me.InvokeAsync("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail}, Me.SendEmailOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Unwraps the base class's completion data for the SendEmailCompleted event.
        ''' </summary>
        Private Sub OnSendEmailOperationCompleted(ByVal arg As Object)
            ' Skips all work when nobody subscribed to SendEmailCompleted.
            If (Not (Me.SendEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array is passed as is; SendEmailCompletedEventArgs.Result reads
                ' element 0 after its failure check.
                RaiseEvent SendEmailCompleted(Me, New SendEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="SendEmail1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendEmailForManyReceipts", RequestElementName:="SendEmailForManyReceipts", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendEmailForManyReceiptsResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Overloads Function SendEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String) As <System.Xml.Serialization.XmlElementAttribute("SendEmailForManyReceiptsResult")> Boolean
            ' Array overload: the whole recipient list travels as one string-array element. Its
            ' MessageName of SendEmail1 gives this overload a message name distinct from the other
            ' SendEmail overloads.
            Dim results() As Object = Me.Invoke("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail})
            ' The first response element holds the service's Boolean answer for the batch.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendEmail1Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String)
            ' Delegates with Nothing as userState; use the longer overload when the call needs to
            ' be cancelled or told apart.
            Me.SendEmail1Async(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendEmail1Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal userState As Object)
            ' Created on first use and reused, like the other completion delegates.
            If (Me.SendEmail1OperationCompleted Is Nothing) Then
                Me.SendEmail1OperationCompleted = AddressOf Me.OnSendEmail1OperationCompleted
            End If
            ' The recipient array is one element of the argument array, not spread out, so the
            ' argument count stays at nine.
            Me.InvokeAsync("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail}, Me.SendEmail1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Translates the base class's completion into the SendEmail1Completed event.
        ''' </summary>
        Private Sub OnSendEmail1OperationCompleted(ByVal arg As Object)
            ' Without a subscriber, nothing is raised and no args object is built.
            If (Not (Me.SendEmail1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers must check Error or Cancelled before reading Result, which throws in
                ' those cases.
                RaiseEvent SendEmail1Completed(Me, New SendEmail1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendAttachmentForManyReceipts", RequestElementName:="SendAttachmentForManyReceipts", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendAttachmentForManyReceiptsResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.WebMethodAttribute(MessageName:="SendEmail2")>  _
        Public Overloads Function SendEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Attachment() As Byte, ByVal AttachmentFileName As String) As <System.Xml.Serialization.XmlElementAttribute("SendAttachmentForManyReceiptsResult")> Boolean
            ' The Attachment bytes are sent as base64Binary, as the XmlElement attribute on the
            ' parameter requires, and base64 grows the payload by a third. For example, a
            ' 3,000-byte file becomes 4,000 characters in the request.
            Dim results() As Object = Me.Invoke("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Attachment, AttachmentFileName})
            ' The Boolean result is unboxed from element 0 of the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendEmail2Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal Attachment() As Byte, ByVal AttachmentFileName As String)
            ' Delegates with a Nothing userState; all eleven message values pass through
            ' unchanged.
            Me.SendEmail2Async(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Attachment, AttachmentFileName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendEmail2Async(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal Attachment() As Byte, ByVal AttachmentFileName As String, ByVal userState As Object)
            ' The delegate is built once per proxy instance and reused for every SendEmail2Async
            ' call.
            If (Me.SendEmail2OperationCompleted Is Nothing) Then
                Me.SendEmail2OperationCompleted = AddressOf Me.OnSendEmail2OperationCompleted
            End If
            ' Eleven values in signature order, including the attachment bytes and file name. The
            ' result arrives through SendEmail2Completed.
            Me.InvokeAsync("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, Attachment, AttachmentFileName}, Me.SendEmail2OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion of the attachment call and raises SendEmail2Completed.
        ''' </summary>
        Private Sub OnSendEmail2OperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the outcome is discarded.
            If (Not (Me.SendEmail2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, cancel flag and user state are copied into the typed args; Result stays
                ' unread until a handler asks for it.
                RaiseEvent SendEmail2Completed(Me, New SendEmail2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendInvoiceByEmail", RequestElementName:="SendInvoiceByEmail", RequestNamespace:="http://tempuri.org/", ResponseElementName:="SendInvoiceByEmailResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendInvoiceEmail(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal CFDXML As String, ByVal XMLFileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal PDFData() As Byte, ByVal PDFFileName As String) As <System.Xml.Serialization.XmlElementAttribute("SendInvoiceByEmailResult")> Boolean
            ' Thirteen values in signature order. The invoice XML travels as a string, and the PDF
            ' goes as base64 bytes with its own file name.
            Dim results() As Object = Me.Invoke("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, CFDXML, XMLFileName, PDFData, PDFFileName})
            ' The first reply element holds the service's Boolean result.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendInvoiceEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal CFDXML As String, ByVal XMLFileName As String, ByVal PDFData() As Byte, ByVal PDFFileName As String)
            ' Delegates with Nothing as userState and leaves the other twelve arguments unchanged.
            Me.SendInvoiceEmailAsync(SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, CFDXML, XMLFileName, PDFData, PDFFileName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendInvoiceEmailAsync(ByVal SmtpServer As String, ByVal SmtpPort As String, ByVal SmtpUser As String, ByVal SmtpPass As String, ByVal SenderEmail As String, ByVal DisplayName As String, ByVal Subject As String, ByVal Body As String, ByVal ReceiptEmail() As String, ByVal CFDXML As String, ByVal XMLFileName As String, ByVal PDFData() As Byte, ByVal PDFFileName As String, ByVal userState As Object)
            ' The completion delegate is created lazily and then reused.
            If (Me.SendInvoiceEmailOperationCompleted Is Nothing) Then
                Me.SendInvoiceEmailOperationCompleted = AddressOf Me.OnSendInvoiceEmailOperationCompleted
            End If
            ' The argument order matches the blocking SendInvoiceEmail, and completion is reported
            ' through SendInvoiceEmailCompleted.
            Me.InvokeAsync("", New Object() {SmtpServer, SmtpPort, SmtpUser, SmtpPass, SenderEmail, DisplayName, Subject, Body, ReceiptEmail, CFDXML, XMLFileName, PDFData, PDFFileName}, Me.SendInvoiceEmailOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's completion data for the invoice call.
        ''' </summary>
        Private Sub OnSendInvoiceEmailOperationCompleted(ByVal arg As Object)
            ' Returns without work when no handler is attached to SendInvoiceEmailCompleted.
            If (Not (Me.SendInvoiceEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps results, error, cancel flag and user state for handlers, which should
                ' check Error before reading Result.
                RaiseEvent SendInvoiceEmailCompleted(Me, New SendInvoiceEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passes straight to the base class, which cancels the pending call started with the
            ' same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether default credentials may be switched on or cleared automatically for an
        ''' endpoint.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and empty input return False before reaching New Uri, which would throw on
            ' them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL throws UriFormatException here, which propagates to the
            ' constructor or Url setter that called this.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
