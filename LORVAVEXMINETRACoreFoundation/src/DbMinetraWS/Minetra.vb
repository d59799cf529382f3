' Calls a remote SOAP service over HTTP through a proxy derived from SoapHttpClientProtocol. The
' calls send project, user, licence, group, connection and product records, and return the ids,
' flags or records the service answers with. A blocking call goes through Invoke and returns
' element 0 of the response array, cast to the operation's return type. An async call goes through
' InvokeAsync, which hands the outcome to a cached callback that raises the matching Completed
' event. The endpoint comes from application settings at construction, and the shadowed Url and
' UseDefaultCredentials properties share one flag so that default credentials turned on for a
' local endpoint are turned off again when the proxy is pointed elsewhere.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DbMinetraWS

    ''' <summary>
    ''' Client proxy for the MinetraSoap binding. XmlInclude lets the serializer write and read
    ''' CLS_ELEMENTO_BASE when a value typed more generally is that type at run time. Each operation
    ''' has a blocking call, two async overloads and a private completion handler, and all of them
    ''' follow the same shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MinetraSoap", [Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CLS_ELEMENTO_BASE))>  _
    Public Class Minetra
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Callback handed to InvokeAsync for HelloWorld. It stays Nothing until the first async
        ''' call, and the same delegate instance then serves every later HelloWorld call on this
        ''' proxy.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Cached callback for GetProjectsAsync, created on first use in the same way as the
        ''' HelloWorld one.
        ''' </summary>
        Private GetProjectsOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveProjectsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Cached callback for UpdateVersionAsync; each operation keeps its own field so
        ''' completions are routed to the right event.
        ''' </summary>
        Private UpdateVersionOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveRootUserOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteRootUserOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveUserOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Cached callback for SaveDbMinetraConnectionAsync, created lazily like the others.
        ''' </summary>
        Private SaveDbMinetraConnectionOperationCompleted As System.Threading.SendOrPostCallback

        Private GetDbMinetraConnectionOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteDbMinetraConnectionOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveLicenceOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteLicenseOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveGroupOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Cached callback for RelationImportAsync, created lazily like the others.
        ''' </summary>
        Private RelationImportOperationCompleted As System.Threading.SendOrPostCallback

        Private SavePuestoOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveRelationImportOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveProductoOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Cached callback for DeleteProductoAsync, created lazily like the others.
        ''' </summary>
        Private DeleteProductoOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True when the caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local endpoint. The Url setter only clears default credentials while this is False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Sets up the endpoint and decides whether default credentials are managed by the proxy or
        ''' left to the caller.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigning Me.Url runs the shadowed setter below before the flag has been assigned,
            ' so at this moment the flag still holds its Boolean default of False.
            Me.Url = My.MySettings.Default.PrivoRia_v5_1_0_10_DbMinetraWS_Minetra
            ' A local endpoint, as tested by IsLocalFileSystemWebService, gets default credentials
            ' automatically. If the URL in settings is not an absolute URI, the Uri constructor
            ' inside that test throws and construction fails.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which sets the flag to True as a side
                ' effect. The next line must follow it to put the flag back to False, marking the
                ' choice as made by the proxy rather than the caller.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is True from the start, so the Url setter will
                ' not touch credentials on this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows the base Url so that moving away from a local endpoint can drop credentials that
        ''' the constructor turned on by itself.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the proxy was built with a local endpoint, so UseDefaultCredentials is
                ' True and the flag is False. Assigning a URL that fails the local test then sets
                ' UseDefaultCredentials to False. If the caller has ever assigned
                ' UseDefaultCredentials, or the new URL is also local, credentials stay as they
                ' are. The old URL is read from MyBase before the new one is stored, which is why
                ' the assignment comes last.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase directly so the flag stays False. Going through
                    ' Me.UseDefaultCredentials would mark the choice as the caller's and stop
                    ' later automatic changes.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Runs even when the credential test threw nothing and changed nothing, so the
                ' endpoint always follows the value assigned.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base property only to record that the caller made a choice; reading it just
        ''' returns the base value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Nothing outside the constructor sets the flag back to False, so after any
                ' assignment here, later Url changes keep whatever the caller chose.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised when a HelloWorldAsync call finishes. The args carry the response array, any
        ''' error, the cancelled flag and the caller's userState.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        ''' <summary>
        ''' Raised when GetProjectsAsync finishes; handlers read the project array from
        ''' GetProjectsCompletedEventArgs.
        ''' </summary>
        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler

        Public Event SaveProjectsCompleted As SaveProjectsCompletedEventHandler

        Public Event UpdateVersionCompleted As UpdateVersionCompletedEventHandler

        Public Event SaveRootUserCompleted As SaveRootUserCompletedEventHandler

        ''' <summary>
        ''' Raised when DeleteRootUserAsync finishes; the args wrap a Boolean answer rather than an
        ''' Integer.
        ''' </summary>
        Public Event DeleteRootUserCompleted As DeleteRootUserCompletedEventHandler

        Public Event SaveUserCompleted As SaveUserCompletedEventHandler

        Public Event SaveDbMinetraConnectionCompleted As SaveDbMinetraConnectionCompletedEventHandler

        ''' <summary>
        ''' Raised when GetDbMinetraConnectionAsync finishes; the args wrap a single connection
        ''' record.
        ''' </summary>
        Public Event GetDbMinetraConnectionCompleted As GetDbMinetraConnectionCompletedEventHandler

        Public Event DeleteDbMinetraConnectionCompleted As DeleteDbMinetraConnectionCompletedEventHandler

        Public Event SaveLicenceCompleted As SaveLicenceCompletedEventHandler

        Public Event DeleteLicenseCompleted As DeleteLicenseCompletedEventHandler

        Public Event SaveGroupCompleted As SaveGroupCompletedEventHandler

        ''' <summary>
        ''' Raised when RelationImportAsync finishes; like most operations here, the args wrap an
        ''' Integer answer.
        ''' </summary>
        Public Event RelationImportCompleted As RelationImportCompletedEventHandler

        Public Event SavePuestoCompleted As SavePuestoCompletedEventHandler

        Public Event SaveRelationImportCompleted As SaveRelationImportCompletedEventHandler

        Public Event SaveProductoCompleted As SaveProductoCompletedEventHandler

        ''' <summary>
        ''' Raised when DeleteProductoAsync finishes.
        ''' </summary>
        Public Event DeleteProductoCompleted As DeleteProductoCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke's first argument names the proxy method whose SoapDocumentMethod attribute
            ' supplies the SOAP action and namespaces. The array with upper bound -1 is empty,
            ' giving a request with no parameters. A SOAP fault from the server surfaces as a
            ' SoapException thrown from Invoke, not as a return value.
            Dim results() As Object = Me.Invoke(p.a(1344407140), New Object(-1) {})
            ' The response parts come back as an object array, and element 0 holds the single
            ' return value.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState. A caller that needs to cancel the call or tell overlapping
        ''' calls apart should use the overload that takes one.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub

        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Builds the callback delegate only on the first async call and caches it in the
            ' field.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. The outcome reaches OnHelloWorldOperationCompleted through the
            ' synchronization context captured when the call started, so on a UI thread the
            ' handlers run on that thread.
            Me.InvokeAsync(p.a(1344407140), New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs the base class builds for this call; the cast below
        ''' relies on that.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden delegate field VB creates for the event.
            ' Testing it skips building event args when no handler is attached, so with no handler
            ' the result, including any error, is dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error and the cancelled state are passed to the handler instead of being
                ' thrown here. A failed async call is therefore only seen by checking them in the
                ' handler.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjects() As CLS_ProjectInfo()
            ' Same request shape as HelloWorld, with no parameters.
            Dim results() As Object = Me.Invoke(p.a(1344407054), New Object(-1) {})
            ' The cast applies to the array as a whole; its elements are not converted one by one.
            Return CType(results(0),CLS_ProjectInfo())
        End Function

        Public Overloads Sub GetProjectsAsync()
            Me.GetProjectsAsync(Nothing)
        End Sub

        Public Overloads Sub GetProjectsAsync(ByVal userState As Object)
            If (Me.GetProjectsOperationCompleted Is Nothing) Then
                Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344407054), New Object(-1) {}, Me.GetProjectsOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveProjects(ByVal Project As CLS_ProjectInfo) As Integer
            ' The record is wrapped in a one-element array. Values in this array are matched to
            ' the method's parameters by position, so their order must follow the signature.
            Dim results() As Object = Me.Invoke(p.a(1344406178), New Object() {Project})
            ' The Integer answer is passed back as the service sent it; this proxy gives it no
            ' meaning of its own.
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveProjectsAsync(ByVal Project As CLS_ProjectInfo)
            Me.SaveProjectsAsync(Project, Nothing)
        End Sub

        Public Overloads Sub SaveProjectsAsync(ByVal Project As CLS_ProjectInfo, ByVal userState As Object)
            If (Me.SaveProjectsOperationCompleted Is Nothing) Then
                Me.SaveProjectsOperationCompleted = AddressOf Me.OnSaveProjectsOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406178), New Object() {Project}, Me.SaveProjectsOperationCompleted, userState)
        End Sub

        Private Sub OnSaveProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveProjectsCompleted(Me, New SaveProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateVersion(ByVal ProjectId As Integer, ByVal Version As String) As Integer
            ' Values are sent in signature order, ProjectId then Version.
            Dim results() As Object = Me.Invoke(p.a(1344406193), New Object() {ProjectId, Version})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub UpdateVersionAsync(ByVal ProjectId As Integer, ByVal Version As String)
            Me.UpdateVersionAsync(ProjectId, Version, Nothing)
        End Sub

        Public Overloads Sub UpdateVersionAsync(ByVal ProjectId As Integer, ByVal Version As String, ByVal userState As Object)
            If (Me.UpdateVersionOperationCompleted Is Nothing) Then
                Me.UpdateVersionOperationCompleted = AddressOf Me.OnUpdateVersionOperationCompleted
            End If
            ' Sends the same two values as the blocking call, in the same order, with the cached
            ' callback.
            Me.InvokeAsync(p.a(1344406193), New Object() {ProjectId, Version}, Me.UpdateVersionOperationCompleted, userState)
        End Sub

        Private Sub OnUpdateVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateVersionCompleted(Me, New UpdateVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveRootUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveRootUser(ByVal User As CLS_SuperUserInfo, ByVal License As String) As Integer
            ' The user record goes first and License second, matching the signature.
            Dim results() As Object = Me.Invoke(p.a(1344406149), New Object() {User, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveRootUserAsync(ByVal User As CLS_SuperUserInfo, ByVal License As String)
            Me.SaveRootUserAsync(User, License, Nothing)
        End Sub

        Public Overloads Sub SaveRootUserAsync(ByVal User As CLS_SuperUserInfo, ByVal License As String, ByVal userState As Object)
            If (Me.SaveRootUserOperationCompleted Is Nothing) Then
                Me.SaveRootUserOperationCompleted = AddressOf Me.OnSaveRootUserOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406149), New Object() {User, License}, Me.SaveRootUserOperationCompleted, userState)
        End Sub

        Private Sub OnSaveRootUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveRootUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveRootUserCompleted(Me, New SaveRootUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteRootUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteRootUser(ByVal UserId As Integer, ByVal License As String) As Boolean
            ' Sends the id and the licence string in signature order.
            Dim results() As Object = Me.Invoke(p.a(1344406120), New Object() {UserId, License})
            ' This is the only operation here whose answer is a Boolean; the others return a
            ' String, an array, a record or an Integer.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub DeleteRootUserAsync(ByVal UserId As Integer, ByVal License As String)
            Me.DeleteRootUserAsync(UserId, License, Nothing)
        End Sub

        Public Overloads Sub DeleteRootUserAsync(ByVal UserId As Integer, ByVal License As String, ByVal userState As Object)
            If (Me.DeleteRootUserOperationCompleted Is Nothing) Then
                Me.DeleteRootUserOperationCompleted = AddressOf Me.OnDeleteRootUserOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406120), New Object() {UserId, License}, Me.DeleteRootUserOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteRootUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteRootUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteRootUserCompleted(Me, New DeleteRootUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveUser(ByVal relation() As String, ByVal UserInfo As CLS_UsuarioInfo, ByVal License As String) As Integer
            ' The relation array is one parameter and goes first, ahead of the user record and
            ' License, matching the signature.
            Dim results() As Object = Me.Invoke(p.a(1344406141), New Object() {relation, UserInfo, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveUserAsync(ByVal relation() As String, ByVal UserInfo As CLS_UsuarioInfo, ByVal License As String)
            Me.SaveUserAsync(relation, UserInfo, License, Nothing)
        End Sub

        Public Overloads Sub SaveUserAsync(ByVal relation() As String, ByVal UserInfo As CLS_UsuarioInfo, ByVal License As String, ByVal userState As Object)
            If (Me.SaveUserOperationCompleted Is Nothing) Then
                Me.SaveUserOperationCompleted = AddressOf Me.OnSaveUserOperationCompleted
            End If
            ' Sends the three values in the same order as SaveUser.
            Me.InvokeAsync(p.a(1344406141), New Object() {relation, UserInfo, License}, Me.SaveUserOperationCompleted, userState)
        End Sub

        Private Sub OnSaveUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveUserCompleted(Me, New SaveUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDbMinetraConnection", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveDbMinetraConnection(ByVal ConnectionInfo As CLS_SQLConnectionInfo, ByVal LicenseId As Integer, ByVal License As String) As Integer
            ' Sends the connection record, the numeric LicenseId and the License string, in
            ' signature order.
            Dim results() As Object = Me.Invoke(p.a(1344406092), New Object() {ConnectionInfo, LicenseId, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveDbMinetraConnectionAsync(ByVal ConnectionInfo As CLS_SQLConnectionInfo, ByVal LicenseId As Integer, ByVal License As String)
            Me.SaveDbMinetraConnectionAsync(ConnectionInfo, LicenseId, License, Nothing)
        End Sub

        Public Overloads Sub SaveDbMinetraConnectionAsync(ByVal ConnectionInfo As CLS_SQLConnectionInfo, ByVal LicenseId As Integer, ByVal License As String, ByVal userState As Object)
            If (Me.SaveDbMinetraConnectionOperationCompleted Is Nothing) Then
                Me.SaveDbMinetraConnectionOperationCompleted = AddressOf Me.OnSaveDbMinetraConnectionOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406092), New Object() {ConnectionInfo, LicenseId, License}, Me.SaveDbMinetraConnectionOperationCompleted, userState)
        End Sub

        Private Sub OnSaveDbMinetraConnectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveDbMinetraConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveDbMinetraConnectionCompleted(Me, New SaveDbMinetraConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDbMinetraConnection", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDbMinetraConnection(ByVal LicenseId As Integer) As CLS_SQLConnectionInfo
            ' Sends only the LicenseId; no licence string is sent with this read.
            Dim results() As Object = Me.Invoke(p.a(1344406062), New Object() {LicenseId})
            ' The connection record is cast as a whole and returned as deserialized.
            Return CType(results(0),CLS_SQLConnectionInfo)
        End Function

        Public Overloads Sub GetDbMinetraConnectionAsync(ByVal LicenseId As Integer)
            Me.GetDbMinetraConnectionAsync(LicenseId, Nothing)
        End Sub

        Public Overloads Sub GetDbMinetraConnectionAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetDbMinetraConnectionOperationCompleted Is Nothing) Then
                Me.GetDbMinetraConnectionOperationCompleted = AddressOf Me.OnGetDbMinetraConnectionOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406062), New Object() {LicenseId}, Me.GetDbMinetraConnectionOperationCompleted, userState)
        End Sub

        Private Sub OnGetDbMinetraConnectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDbMinetraConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDbMinetraConnectionCompleted(Me, New GetDbMinetraConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteDbMinetraConnection", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteDbMinetraConnection(ByVal ConnectionId As Integer) As Integer
            ' Deletes by numeric ConnectionId alone, with no licence string.
            Dim results() As Object = Me.Invoke(p.a(1344406027), New Object() {ConnectionId})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub DeleteDbMinetraConnectionAsync(ByVal ConnectionId As Integer)
            Me.DeleteDbMinetraConnectionAsync(ConnectionId, Nothing)
        End Sub

        Public Overloads Sub DeleteDbMinetraConnectionAsync(ByVal ConnectionId As Integer, ByVal userState As Object)
            If (Me.DeleteDbMinetraConnectionOperationCompleted Is Nothing) Then
                Me.DeleteDbMinetraConnectionOperationCompleted = AddressOf Me.OnDeleteDbMinetraConnectionOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406027), New Object() {ConnectionId}, Me.DeleteDbMinetraConnectionOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteDbMinetraConnectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteDbMinetraConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteDbMinetraConnectionCompleted(Me, New DeleteDbMinetraConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveLicence(ByVal LicenseInfo As CLS_LicenseInfo) As Integer
            ' Sends the whole licence record as the only parameter.
            Dim results() As Object = Me.Invoke(p.a(1344406507), New Object() {LicenseInfo})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveLicenceAsync(ByVal LicenseInfo As CLS_LicenseInfo)
            Me.SaveLicenceAsync(LicenseInfo, Nothing)
        End Sub

        Public Overloads Sub SaveLicenceAsync(ByVal LicenseInfo As CLS_LicenseInfo, ByVal userState As Object)
            If (Me.SaveLicenceOperationCompleted Is Nothing) Then
                Me.SaveLicenceOperationCompleted = AddressOf Me.OnSaveLicenceOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406507), New Object() {LicenseInfo}, Me.SaveLicenceOperationCompleted, userState)
        End Sub

        Private Sub OnSaveLicenceOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveLicenceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveLicenceCompleted(Me, New SaveLicenceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteLicense(ByVal LicenseInfo As CLS_LicenseInfo) As Integer
            ' Takes a complete CLS_LicenseInfo rather than an id, so the full record is serialized
            ' into the request.
            Dim results() As Object = Me.Invoke(p.a(1344406521), New Object() {LicenseInfo})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub DeleteLicenseAsync(ByVal LicenseInfo As CLS_LicenseInfo)
            Me.DeleteLicenseAsync(LicenseInfo, Nothing)
        End Sub

        Public Overloads Sub DeleteLicenseAsync(ByVal LicenseInfo As CLS_LicenseInfo, ByVal userState As Object)
            If (Me.DeleteLicenseOperationCompleted Is Nothing) Then
                Me.DeleteLicenseOperationCompleted = AddressOf Me.OnDeleteLicenseOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406521), New Object() {LicenseInfo}, Me.DeleteLicenseOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteLicenseCompleted(Me, New DeleteLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveGroup", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveGroup(ByVal Group As CLS_GroupInfo, ByVal License As String) As Integer
            ' The group record goes first and License second, matching the signature.
            Dim results() As Object = Me.Invoke(p.a(1344406477), New Object() {Group, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveGroupAsync(ByVal Group As CLS_GroupInfo, ByVal License As String)
            Me.SaveGroupAsync(Group, License, Nothing)
        End Sub

        Public Overloads Sub SaveGroupAsync(ByVal Group As CLS_GroupInfo, ByVal License As String, ByVal userState As Object)
            If (Me.SaveGroupOperationCompleted Is Nothing) Then
                Me.SaveGroupOperationCompleted = AddressOf Me.OnSaveGroupOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406477), New Object() {Group, License}, Me.SaveGroupOperationCompleted, userState)
        End Sub

        Private Sub OnSaveGroupOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveGroupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveGroupCompleted(Me, New SaveGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RelationImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RelationImport(ByVal Initials As String, ByVal UserId As Integer, ByVal IdServer As Integer, ByVal IdLocal As Integer, ByVal ProjectId As Integer, ByVal License As String) As Integer
            ' Six values go in signature order: Initials, UserId, IdServer, IdLocal, ProjectId,
            ' License. The four Integers sit side by side, so a reordering here would still
            ' serialize and would reach the service with the numbers swapped.
            Dim results() As Object = Me.Invoke(p.a(1344406493), New Object() {Initials, UserId, IdServer, IdLocal, ProjectId, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub RelationImportAsync(ByVal Initials As String, ByVal UserId As Integer, ByVal IdServer As Integer, ByVal IdLocal As Integer, ByVal ProjectId As Integer, ByVal License As String)
            Me.RelationImportAsync(Initials, UserId, IdServer, IdLocal, ProjectId, License, Nothing)
        End Sub

        Public Overloads Sub RelationImportAsync(ByVal Initials As String, ByVal UserId As Integer, ByVal IdServer As Integer, ByVal IdLocal As Integer, ByVal ProjectId As Integer, ByVal License As String, ByVal userState As Object)
            If (Me.RelationImportOperationCompleted Is Nothing) Then
                Me.RelationImportOperationCompleted = AddressOf Me.OnRelationImportOperationCompleted
            End If
            ' Must keep the same six-value order as the blocking call; the userState is passed
            ' separately and is not part of the request.
            Me.InvokeAsync(p.a(1344406493), New Object() {Initials, UserId, IdServer, IdLocal, ProjectId, License}, Me.RelationImportOperationCompleted, userState)
        End Sub

        Private Sub OnRelationImportOperationCompleted(ByVal arg As Object)
            If (Not (Me.RelationImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RelationImportCompleted(Me, New RelationImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SavePuesto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SavePuesto(ByVal Puesto As CLS_PuestoInfo, ByVal License As String) As Integer
            ' The record goes first and License second, matching the signature.
            Dim results() As Object = Me.Invoke(p.a(1344406438), New Object() {Puesto, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SavePuestoAsync(ByVal Puesto As CLS_PuestoInfo, ByVal License As String)
            Me.SavePuestoAsync(Puesto, License, Nothing)
        End Sub

        Public Overloads Sub SavePuestoAsync(ByVal Puesto As CLS_PuestoInfo, ByVal License As String, ByVal userState As Object)
            If (Me.SavePuestoOperationCompleted Is Nothing) Then
                Me.SavePuestoOperationCompleted = AddressOf Me.OnSavePuestoOperationCompleted
            End If
            Me.InvokeAsync(p.a(1344406438), New Object() {Puesto, License}, Me.SavePuestoOperationCompleted, userState)
        End Sub

        Private Sub OnSavePuestoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SavePuestoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SavePuestoCompleted(Me, New SavePuestoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveRelationImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveRelationImport() As Integer
            ' Takes no arguments, like HelloWorld and GetProjects, so the request carries no
            ' parameter elements.
            Dim results() As Object = Me.Invoke(p.a(1344406455), New Object(-1) {})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveRelationImportAsync()
            Me.SaveRelationImportAsync(Nothing)
        End Sub

        Public Overloads Sub SaveRelationImportAsync(ByVal userState As Object)
            If (Me.SaveRelationImportOperationCompleted Is Nothing) Then
                Me.SaveRelationImportOperationCompleted = AddressOf Me.OnSaveRelationImportOperationCompleted
            End If
            ' The empty array matches the blocking call; only the callback and userState differ.
            Me.InvokeAsync(p.a(1344406455), New Object(-1) {}, Me.SaveRelationImportOperationCompleted, userState)
        End Sub

        Private Sub OnSaveRelationImportOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveRelationImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveRelationImportCompleted(Me, New SaveRelationImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveProducto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveProducto(ByVal SateliteInfo As CLS_ProductoSatelliteInfo, ByVal ProjectId As String, ByVal License As String) As Integer
            ' ProjectId is sent as a String here, whereas UpdateVersion and RelationImport take it
            ' as an Integer, so callers holding a number must convert it first.
            Dim results() As Object = Me.Invoke(p.a(1344406428), New Object() {SateliteInfo, ProjectId, License})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub SaveProductoAsync(ByVal SateliteInfo As CLS_ProductoSatelliteInfo, ByVal ProjectId As String, ByVal License As String)
            Me.SaveProductoAsync(SateliteInfo, ProjectId, License, Nothing)
        End Sub

        Public Overloads Sub SaveProductoAsync(ByVal SateliteInfo As CLS_ProductoSatelliteInfo, ByVal ProjectId As String, ByVal License As String, ByVal userState As Object)
            If (Me.SaveProductoOperationCompleted Is Nothing) Then
                Me.SaveProductoOperationCompleted = AddressOf Me.OnSaveProductoOperationCompleted
            End If
            ' Sends the same three values as SaveProducto, in the same order.
            Me.InvokeAsync(p.a(1344406428), New Object() {SateliteInfo, ProjectId, License}, Me.SaveProductoOperationCompleted, userState)
        End Sub

        Private Sub OnSaveProductoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveProductoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveProductoCompleted(Me, New SaveProductoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProducto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProducto(ByVal Id As Integer) As Integer
            ' Deletes by numeric Id alone, with no licence string.
            Dim results() As Object = Me.Invoke(p.a(1344406371), New Object() {Id})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub DeleteProductoAsync(ByVal Id As Integer)
            Me.DeleteProductoAsync(Id, Nothing)
        End Sub

        Public Overloads Sub DeleteProductoAsync(ByVal Id As Integer, ByVal userState As Object)
            If (Me.DeleteProductoOperationCompleted Is Nothing) Then
                Me.DeleteProductoOperationCompleted = AddressOf Me.OnDeleteProductoOperationCompleted
            End If
            ' The single Id is the only request value; the userState stays on the client.
            Me.InvokeAsync(p.a(1344406371), New Object() {Id}, Me.DeleteProductoOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteProductoOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProductoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProductoCompleted(Me, New DeleteProductoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Passes the userState given to an async overload back to the base class, which looks up
        ''' the pending call registered under that object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Returns True only for an absolute URL whose port is 1024 or higher and whose host equals
        ''' the value from p.a(1344405765), ignoring case. Example: a URL with port 8080 passes the
        ''' port test and then depends on the host. A URL with no explicit port uses the scheme
        ''' default, 80 for http or 443 for https, and returns False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before reaching the Uri constructor, which throws
            ' ArgumentNullException for a null string.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A string that is not an absolute URI makes this constructor throw
            ' UriFormatException, which propagates to the constructor or to the Url setter that
            ' called in.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The port test runs first, so the host is only compared for ports of 1024 and up.
            ' OrdinalIgnoreCase compares characters without culture rules, so the match does not
            ' vary with the machine's locale.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, p.a(1344405765), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace
