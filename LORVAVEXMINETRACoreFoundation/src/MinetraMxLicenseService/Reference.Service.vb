' Client proxy that calls a SOAP web service over HTTP for license, project, security-code and
' satellite operations. Each operation is offered as a blocking function and as an event-based
' asynchronous pair. The blocking function packs its arguments into an object array, passes it to
' the inherited Invoke, and casts element 0 of the reply to the declared return type. The
' asynchronous overloads pass the same array to InvokeAsync with a completion delegate created on
' first use; that delegate turns the library's InvokeCompletedEventArgs into a per-operation
' event. Every operation carries the SoapHeader attribute naming AuthSoapHdValue, so that property
' is state shared by all calls and must be set before any call whose header should carry data. The
' endpoint comes from application settings, and the Url and UseDefaultCredentials overrides share
' a private flag so that default credentials switched on automatically for a local endpoint are
' switched off again when the URL moves elsewhere.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraMxLicenseService
    
    ''' <summary>
    ''' Derives from SoapHttpClientProtocol, so the inherited Invoke and InvokeAsync handle SOAP
    ''' serialization, HTTP transport and fault handling. The binding name ServiceSoap ties the
    ''' methods below to that binding of the service. DebuggerStepThrough makes the debugger step
    ''' over this class's code rather than into it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for AuthSoapHdValue. The SoapHeader attribute on each web method names
        ''' that property, so the library reads whatever object is stored here when each call is
        ''' made and writes it into the request envelope. Assign it before calling, not after.
        ''' </summary>
        Private AuthSoapHdValueField As AuthSoapHd
        
        ''' <summary>
        ''' Each OperationCompleted field holds the delegate passed to InvokeAsync for one
        ''' operation. It stays Nothing until the first asynchronous call of that operation fills
        ''' it, and it is then reused, so repeated calls do not build a new delegate each time.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same fill-on-first-use pattern, one field per operation. Each field is only ever set to
        ''' its own On...OperationCompleted handler, so a field that is not Nothing always points at
        ''' that handler.
        ''' </summary>
        Private GetLicenseOwnerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateProjectVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CanCreateNewProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private VerifyLicenseExpirationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SaveSecurityInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RecoverSecurityCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMinetraConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDatabaseUseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectByCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateDemoLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UnregisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SatelliteSerialIsValidForRegisterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegisterSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProjectSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetTrainingSatellitesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateTrainingProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor's automatic choice for a local endpoint stands. The
        ''' UseDefaultCredentials setter turns it True, and the constructor also sets it True for a
        ''' non-local endpoint. The Url setter reads it to decide whether that automatic choice may
        ''' be undone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint URL is read from the application settings entry. The assignment runs
            ' through this class's overloaded Url setter, not the base property, so the
            ' credentials rule in that setter applies from the start.
            Me.Url = My.MySettings.Default.PrivoRia_MinetraMxLicenseService_Service
            ' A local endpoint, as IsLocalFileSystemWebService defines it, gets the process's
            ' default credentials. Any other endpoint leaves the base class's credential setting
            ' alone.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the overloaded UseDefaultCredentials setter, which also sets
                ' the explicit flag to True. The next line must follow it to mark the choice as
                ' automatic again; without it, a later move to a remote URL would keep sending
                ' default credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as an explicit choice. For such an instance the Url
                ' setter's condition can never hold, so later URL changes never touch
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                Return Me.AuthSoapHdValueField
            End Get
            Set
                Me.AuthSoapHdValueField = value
            End Set
        End Property
        
        Public Overloads Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Undo the automatic choice only when all three hold: the current URL is local,
                ' nobody set UseDefaultCredentials, and the new URL is not local. For example,
                ' after construction against a local address on port 8080, setting Url to a remote
                ' host drops the base flag to False. Because AndAlso short-circuits, the new value
                ' is parsed only when the first two conditions hold, so a malformed value throws
                ' UriFormatException here only in that state.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, not Me.UseDefaultCredentials, so the
                    ' explicit flag stays False. Switching back to a local URL afterwards does not
                    ' turn default credentials on again, because only the constructor does that.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the credentials decision, because the check above
                ' must see the old URL in MyBase.Url. Swapping these lines would compare the new
                ' URL with itself.
                MyBase.Url = value
            End Set
        End Property
        
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even one that repeats the current value, marks the choice as
                ' explicit.
                MyBase.UseDefaultCredentials = value
                ' Nothing but the constructor sets this back to False, so after this the Url
                ' setter never changes credentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenseOwnerCompleted As GetLicenseOwnerCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateProjectVersionCompleted As UpdateProjectVersionCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLicenseCompleted As GetLicenseCompletedEventHandler
        
        '''<remarks/>
        Public Event CanCreateNewProjectCompleted As CanCreateNewProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event VerifyLicenseExpirationCompleted As VerifyLicenseExpirationCompletedEventHandler
        
        '''<remarks/>
        Public Event SaveSecurityInfoCompleted As SaveSecurityInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event RecoverSecurityCodeCompleted As RecoverSecurityCodeCompletedEventHandler
        
        '''<remarks/>
        Public Event GetMinetraConnectionInfoCompleted As GetMinetraConnectionInfoCompletedEventHandler
        
        '''<remarks/>
        Public Event GetDatabaseUseCompleted As GetDatabaseUseCompletedEventHandler
        
        '''<remarks/>
        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectCompleted As GetProjectCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectByCodeCompleted As GetProjectByCodeCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateDemoLicenseCompleted As CreateDemoLicenseCompletedEventHandler
        
        '''<remarks/>
        Public Event GetSatelliteSerialKeyCompleted As GetSatelliteSerialKeyCompletedEventHandler
        
        '''<remarks/>
        Public Event RegisterSatelliteCompleted As RegisterSatelliteCompletedEventHandler
        
        '''<remarks/>
        Public Event UnregisterSatelliteCompleted As UnregisterSatelliteCompletedEventHandler
        
        '''<remarks/>
        Public Event SatelliteSerialIsValidForRegisterCompleted As SatelliteSerialIsValidForRegisterCompletedEventHandler
        
        '''<remarks/>
        Public Event RegisterSatelliteSerialKeyCompleted As RegisterSatelliteSerialKeyCompletedEventHandler
        
        '''<remarks/>
        Public Event GetProjectSerialKeyCompleted As GetProjectSerialKeyCompletedEventHandler
        
        '''<remarks/>
        Public Event GetTrainingSatellitesCompleted As GetTrainingSatellitesCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateTrainingProjectCompleted As CreateTrainingProjectCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke sends the request and blocks the calling thread until the reply or a SOAP
            ' fault arrives; a fault surfaces as an exception here. Invoke treats its first
            ' argument as the name of a method on this class, whose SOAP attributes drive the
            ' request. New Object(-1) {} is a zero-length argument array because this operation
            ' takes no parameters.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407140), New Object(-1) {})
            ' results(0) holds the return value. CType to String leaves a Nothing reply as Nothing
            ' rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Delegates to the two-argument overload with Nothing as userState, so the completed
            ' event for this call reports Nothing in UserState.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the completion delegate on first use and keeps it, so every later
            ' HelloWorldAsync call passes the same delegate.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' InvokeAsync returns at once. When the exchange ends, the library calls the
            ' completion delegate with an InvokeCompletedEventArgs, posted to the synchronization
            ' context captured at this call, such as a UI thread. userState travels with the call
            ' and comes back unchanged.
            Me.InvokeAsync(Global.p.a(1344407140), New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the delegate field VB creates behind the
            ' HelloWorldCompleted event. Testing it skips building event arguments when nobody has
            ' subscribed; in that case the result and any error are silently dropped.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The library passes InvokeCompletedEventArgs to the SendOrPostCallback given to
                ' InvokeAsync, and this handler is only given there, so the cast matches what
                ' arrives.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across unchanged. A failed or
                ' cancelled call still reaches this line, with Error set or Cancelled True, so
                ' handlers should inspect those before using the result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLicenseOwner(ByVal LicenseId As Integer) As CLS_ClientInfo
            ' The Integer LicenseId is boxed into a one-element array. The library serializes the
            ' array by position against this function's parameter list, so the order of elements
            ' must match the order of parameters.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407157), New Object() {LicenseId})
            ' The cast yields the owner record from the reply; it throws InvalidCastException only
            ' if results(0) holds an incompatible object.
            Return CType(results(0),CLS_ClientInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer)
            ' Convenience overload that forwards with no userState.
            Me.GetLicenseOwnerAsync(LicenseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetLicenseOwnerOperationCompleted Is Nothing) Then
                Me.GetLicenseOwnerOperationCompleted = AddressOf Me.OnGetLicenseOwnerOperationCompleted
            End If
            ' Builds the same one-element array as the blocking call, so both paths put identical
            ' data in the request.
            Me.InvokeAsync(Global.p.a(1344407157), New Object() {LicenseId}, Me.GetLicenseOwnerOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseOwnerOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseOwnerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is handed to the event arguments; its element 0 is the
                ' value the blocking GetLicenseOwner would return.
                RaiseEvent GetLicenseOwnerCompleted(Me, New GetLicenseOwnerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            ' The project record travels as the single argument and is serialized with its public
            ' members under the document/literal style set on this method.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407135), New Object() {ProjectInfo})
            ' CType unboxes the Integer reply. If results(0) were Nothing, VB conversion would
            ' give 0 instead of throwing, so 0 cannot be told apart from an empty reply at this
            ' level.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
            Me.CreateProjectAsync(ProjectInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' The callback and userState pair here is the only link between this request and the
            ' CreateProjectCompleted event that reports it.
            Me.InvokeAsync(Global.p.a(1344407135), New Object() {ProjectInfo}, Me.CreateProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            ' ProjectId and ProductVersion go in that order; a Nothing ProductVersion is boxed as
            ' Nothing and passed to the serializer unchanged.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407075), New Object() {ProjectId, ProductVersion})
            ' A Nothing in results(0) would convert to False under VB rules, the same value as a
            ' refused update.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String)
            Me.UpdateProjectVersionAsync(ProjectId, ProductVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String, ByVal userState As Object)
            If (Me.UpdateProjectVersionOperationCompleted Is Nothing) Then
                Me.UpdateProjectVersionOperationCompleted = AddressOf Me.OnUpdateProjectVersionOperationCompleted
            End If
            ' Must build the array in the same order as the blocking form, or the two paths would
            ' send the arguments swapped.
            Me.InvokeAsync(Global.p.a(1344407075), New Object() {ProjectId, ProductVersion}, Me.UpdateProjectVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateProjectVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateProjectVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState here is the object passed to the three-argument overload, or Nothing
                ' when the two-argument overload was used.
                RaiseEvent UpdateProjectVersionCompleted(Me, New UpdateProjectVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            ' Sends one SerialKey string; the reply element is an array of project records rather
            ' than a single record.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407054), New Object() {SerialKey})
            ' CType of Nothing to an array type gives Nothing, so callers should check for Nothing
            ' as well as for a zero-length array before looping over projects.
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String)
            Me.GetProjectsAsync(SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetProjectsOperationCompleted Is Nothing) Then
                Me.GetProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            ' Same single-SerialKey array as the blocking form; results arrive only through
            ' GetProjectsCompleted.
            Me.InvokeAsync(Global.p.a(1344407054), New Object() {SerialKey}, Me.GetProjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            ' Same one-string argument shape as GetProjects and CanCreateNewProject; only the
            ' method name argument and the result cast differ.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407068), New Object() {SerialKey})
            ' Returns one license record for the serial key; under Option Strict Off the cast is
            ' checked only at run time.
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String)
            Me.GetLicenseAsync(SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetLicenseOperationCompleted Is Nothing) Then
                Me.GetLicenseOperationCompleted = AddressOf Me.OnGetLicenseOperationCompleted
            End If
            ' Starts the request without blocking; the license record is read from the completed
            ' event's results.
            Me.InvokeAsync(Global.p.a(1344407068), New Object() {SerialKey}, Me.GetLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLicenseCompleted(Me, New GetLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            ' Asks the service about the same SerialKey used by GetProjects and GetLicense; the
            ' decision is made remotely and this method only relays it.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407533), New Object() {SerialKey})
            ' As with other Boolean replies here, a Nothing element would become False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String)
            Me.CanCreateNewProjectAsync(SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.CanCreateNewProjectOperationCompleted Is Nothing) Then
                Me.CanCreateNewProjectOperationCompleted = AddressOf Me.OnCanCreateNewProjectOperationCompleted
            End If
            ' Asynchronous form of the same check; the Boolean answer reaches the caller only
            ' through CanCreateNewProjectCompleted.
            Me.InvokeAsync(Global.p.a(1344407533), New Object() {SerialKey}, Me.CanCreateNewProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCanCreateNewProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanCreateNewProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CanCreateNewProjectCompleted(Me, New CanCreateNewProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            ' The reply is text, returned as is; this class does not parse it into a date or a
            ' status.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407499), New Object() {SerialKey})
            ' Nothing stays Nothing, so callers should not assume a non-empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String)
            Me.VerifyLicenseExpirationAsync(SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.VerifyLicenseExpirationOperationCompleted Is Nothing) Then
                Me.VerifyLicenseExpirationOperationCompleted = AddressOf Me.OnVerifyLicenseExpirationOperationCompleted
            End If
            ' Each Async call with a distinct userState can be cancelled on its own through
            ' CancelAsync.
            Me.InvokeAsync(Global.p.a(1344407499), New Object() {SerialKey}, Me.VerifyLicenseExpirationOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerifyLicenseExpirationOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerifyLicenseExpirationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerifyLicenseExpirationCompleted(Me, New VerifyLicenseExpirationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            ' Five arguments in the order LicenseId, SecurityCode, Email, SecretQuestion,
            ' SecretAnswer. With the wrapped parameter style each becomes a child element of the
            ' request body under its parameter name.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407509), New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
            ' The Boolean is whatever the service reports; Nothing converts to False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String)
            Me.SaveSecurityInfoAsync(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String, ByVal userState As Object)
            If (Me.SaveSecurityInfoOperationCompleted Is Nothing) Then
                Me.SaveSecurityInfoOperationCompleted = AddressOf Me.OnSaveSecurityInfoOperationCompleted
            End If
            ' The asynchronous overload builds its own five-element array, so any change to the
            ' parameter order must be made in both places together.
            Me.InvokeAsync(Global.p.a(1344407509), New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer}, Me.SaveSecurityInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveSecurityInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveSecurityInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveSecurityInfoCompleted(Me, New SaveSecurityInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            ' Only the license id is sent; the SOAP header still goes with it, as with every
            ' operation in this class.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407484), New Object() {LicenseId})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer)
            Me.RecoverSecurityCodeAsync(LicenseId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.RecoverSecurityCodeOperationCompleted Is Nothing) Then
                Me.RecoverSecurityCodeOperationCompleted = AddressOf Me.OnRecoverSecurityCodeOperationCompleted
            End If
            ' Same one-element array as the blocking form; the Boolean result arrives in
            ' RecoverSecurityCodeCompleted.
            Me.InvokeAsync(Global.p.a(1344407484), New Object() {LicenseId}, Me.RecoverSecurityCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecoverSecurityCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecoverSecurityCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecoverSecurityCodeCompleted(Me, New RecoverSecurityCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            ' Takes no arguments, so New Object(-1) {} gives a zero-length array, yet the call
            ' still carries the AuthSoapHd header.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407450), New Object(-1) {})
            ' A single server-information record is returned; nothing in this class stores or
            ' caches it between calls.
            Return CType(results(0),CLS_ServerInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetMinetraConnectionInfoAsync()
            Me.GetMinetraConnectionInfoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetMinetraConnectionInfoAsync(ByVal userState As Object)
            If (Me.GetMinetraConnectionInfoOperationCompleted Is Nothing) Then
                Me.GetMinetraConnectionInfoOperationCompleted = AddressOf Me.OnGetMinetraConnectionInfoOperationCompleted
            End If
            ' A second call before the first completes starts another independent request; both
            ' raise the same event, told apart only by userState.
            Me.InvokeAsync(Global.p.a(1344407450), New Object(-1) {}, Me.GetMinetraConnectionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMinetraConnectionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMinetraConnectionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMinetraConnectionInfoCompleted(Me, New GetMinetraConnectionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
            ' The project id is sent as an Integer; the reply is also an Integer.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407397), New Object() {ProjectId})
            ' As in CreateProject, a Nothing element would convert to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer)
            Me.GetDatabaseUseAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetDatabaseUseOperationCompleted Is Nothing) Then
                Me.GetDatabaseUseOperationCompleted = AddressOf Me.OnGetDatabaseUseOperationCompleted
            End If
            ' The completed event's UserState matches the userState given here, which is how a
            ' caller can link a reply back to a ProjectId when several are in flight.
            Me.InvokeAsync(Global.p.a(1344407397), New Object() {ProjectId}, Me.GetDatabaseUseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDatabaseUseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDatabaseUseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDatabaseUseCompleted(Me, New GetDatabaseUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' The request carries only the project id; whether anything is removed is decided by
            ' the service and reported in the Boolean.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407374), New Object() {ProjectId})
            ' False covers both a refusal and a Nothing element, since Nothing converts to False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.DeleteProjectOperationCompleted Is Nothing) Then
                Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' Asynchronous form; the deletion outcome is available only after
            ' DeleteProjectCompleted fires.
            Me.InvokeAsync(Global.p.a(1344407374), New Object() {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            ' Looks up by numeric id and returns one record, unlike GetProjects, which takes a
            ' serial key and returns an array.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407378), New Object() {ProjectId})
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer)
            Me.GetProjectAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectOperationCompleted Is Nothing) Then
                Me.GetProjectOperationCompleted = AddressOf Me.OnGetProjectOperationCompleted
            End If
            Me.InvokeAsync(Global.p.a(1344407378), New Object() {ProjectId}, Me.GetProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectCompleted(Me, New GetProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            ' SerialKey comes first and ProjectCode second; both are strings, so swapped arguments
            ' would compile and be sent without complaint.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407331), New Object() {SerialKey, ProjectCode})
            ' One record, or Nothing if results(0) is Nothing.
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String)
            Me.GetProjectByCodeAsync(SerialKey, ProjectCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String, ByVal userState As Object)
            If (Me.GetProjectByCodeOperationCompleted Is Nothing) Then
                Me.GetProjectByCodeOperationCompleted = AddressOf Me.OnGetProjectByCodeOperationCompleted
            End If
            ' Keeps the same SerialKey-then-ProjectCode order as the blocking form.
            Me.InvokeAsync(Global.p.a(1344407331), New Object() {SerialKey, ProjectCode}, Me.GetProjectByCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectByCodeCompleted(Me, New GetProjectByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateDemoLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateDemoLicense(ByVal ClientInfo As CLS_ClientInfo) As CLS_LicenseInfo
            ' Sends the client record and receives a license record, the same type GetLicense
            ' returns.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405720), New Object() {ClientInfo})
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo)
            Me.CreateDemoLicenseAsync(ClientInfo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo, ByVal userState As Object)
            If (Me.CreateDemoLicenseOperationCompleted Is Nothing) Then
                Me.CreateDemoLicenseOperationCompleted = AddressOf Me.OnCreateDemoLicenseOperationCompleted
            End If
            ' The CLS_ClientInfo object is placed in the array and serialized when the request is
            ' sent.
            Me.InvokeAsync(Global.p.a(1344405720), New Object() {ClientInfo}, Me.CreateDemoLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateDemoLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateDemoLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateDemoLicenseCompleted(Me, New CreateDemoLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' ProgramCode comes first and SerialKey second, the reverse of GetProjectByCode's
            ' SerialKey-first order; both are strings, so a swap would still compile.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405664), New Object() {ProgramCode, SerialKey})
            ' Returns a single serial-key record here, whereas GetProjectSerialKey returns an
            ' array of the same type.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.GetSatelliteSerialKeyAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.GetSatelliteSerialKeyOperationCompleted = AddressOf Me.OnGetSatelliteSerialKeyOperationCompleted
            End If
            ' Same ProgramCode-then-SerialKey order as the blocking form.
            Me.InvokeAsync(Global.p.a(1344405664), New Object() {ProgramCode, SerialKey}, Me.GetSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSatelliteSerialKeyCompleted(Me, New GetSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
            ' ProjectId is a Decimal here, unlike the Integer ids in GetProject and
            ' RegisterSatelliteSerialKey. An Integer from the caller widens to Decimal implicitly,
            ' and the boxed Decimal is serialized as a decimal value; for example, project 42 is
            ' sent as 42.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405644), New Object() {ProjectId, ProgramCode})
            ' The reply is unboxed as a 64-bit Long; a Nothing element would become 0.
            Return CType(results(0),Long)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            Me.RegisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.RegisterSatelliteOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteOperationCompleted = AddressOf Me.OnRegisterSatelliteOperationCompleted
            End If
            ' The Decimal ProjectId is boxed as a Decimal, matching the blocking form.
            Me.InvokeAsync(Global.p.a(1344405644), New Object() {ProjectId, ProgramCode}, Me.RegisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteCompleted(Me, New RegisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
            ' Mirrors RegisterSatellite's argument types, Decimal then String, but returns a
            ' Boolean instead of a Long.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405652), New Object() {ProjectId, ProgramCode})
            ' False covers both a refusal and a Nothing element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            Me.UnregisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.UnregisterSatelliteOperationCompleted Is Nothing) Then
                Me.UnregisterSatelliteOperationCompleted = AddressOf Me.OnUnregisterSatelliteOperationCompleted
            End If
            ' Same Decimal-and-String array as the blocking form.
            Me.InvokeAsync(Global.p.a(1344405652), New Object() {ProjectId, ProgramCode}, Me.UnregisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUnregisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnregisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UnregisterSatelliteCompleted(Me, New UnregisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            ' ProgramCode then SerialKey, as in GetSatelliteSerialKey; the answer is text rather
            ' than a Boolean, despite the question-like operation name.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405618), New Object() {ProgramCode, SerialKey})
            ' Returned without parsing; Nothing stays Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.SatelliteSerialIsValidForRegisterAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.SatelliteSerialIsValidForRegisterOperationCompleted Is Nothing) Then
                Me.SatelliteSerialIsValidForRegisterOperationCompleted = AddressOf Me.OnSatelliteSerialIsValidForRegisterOperationCompleted
            End If
            ' The textual answer arrives in SatelliteSerialIsValidForRegisterCompleted.
            Me.InvokeAsync(Global.p.a(1344405618), New Object() {ProgramCode, SerialKey}, Me.SatelliteSerialIsValidForRegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnSatelliteSerialIsValidForRegisterOperationCompleted(ByVal arg As Object)
            If (Not (Me.SatelliteSerialIsValidForRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SatelliteSerialIsValidForRegisterCompleted(Me, New SatelliteSerialIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ' Three arguments in the order ProjectId as Integer, ProgramCode, SerialKey; the id
            ' type here differs from the Decimal used by RegisterSatellite.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405546), New Object() {ProjectId, ProgramCode, SerialKey})
            ' Boolean outcome; Nothing converts to False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String)
            Me.RegisterSatelliteSerialKeyAsync(ProjectId, ProgramCode, SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.RegisterSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.RegisterSatelliteSerialKeyOperationCompleted = AddressOf Me.OnRegisterSatelliteSerialKeyOperationCompleted
            End If
            ' The async overload keeps the same three-element order.
            Me.InvokeAsync(Global.p.a(1344405546), New Object() {ProjectId, ProgramCode, SerialKey}, Me.RegisterSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteSerialKeyCompleted(Me, New RegisterSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
            ' Sends one Integer id and expects an array of serial-key records.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405515), New Object() {ProjectId})
            ' CType of Nothing to an array type gives Nothing, so an empty result may arrive as
            ' Nothing rather than a zero-length array.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer)
            Me.GetProjectSerialKeyAsync(ProjectId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectSerialKeyOperationCompleted Is Nothing) Then
                Me.GetProjectSerialKeyOperationCompleted = AddressOf Me.OnGetProjectSerialKeyOperationCompleted
            End If
            ' Same single-Integer array as the blocking form.
            Me.InvokeAsync(Global.p.a(1344405515), New Object() {ProjectId}, Me.GetProjectSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectSerialKeyCompleted(Me, New GetProjectSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
            ' No arguments; the reply is an array of satellite records.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405521), New Object(-1) {})
            ' As with the other array results, check for Nothing before iterating.
            Return CType(results(0),CLS_SatelliteInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTrainingSatellitesAsync()
            Me.GetTrainingSatellitesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTrainingSatellitesAsync(ByVal userState As Object)
            If (Me.GetTrainingSatellitesOperationCompleted Is Nothing) Then
                Me.GetTrainingSatellitesOperationCompleted = AddressOf Me.OnGetTrainingSatellitesOperationCompleted
            End If
            ' Sends a zero-length array; the satellite list reaches the caller through
            ' GetTrainingSatellitesCompleted.
            Me.InvokeAsync(Global.p.a(1344405521), New Object(-1) {}, Me.GetTrainingSatellitesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTrainingSatellitesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTrainingSatellitesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTrainingSatellitesCompleted(Me, New GetTrainingSatellitesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            ' TrainingProjectId then SerialKey; an Integer identifier comes back.
            Dim results() As Object = Me.Invoke(Global.p.a(1344406013), New Object() {TrainingProjectId, SerialKey})
            ' A Nothing element would convert to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String)
            Me.CreateTrainingProjectAsync(TrainingProjectId, SerialKey, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.CreateTrainingProjectOperationCompleted Is Nothing) Then
                Me.CreateTrainingProjectOperationCompleted = AddressOf Me.OnCreateTrainingProjectOperationCompleted
            End If
            ' Same Integer-then-String order as the blocking form.
            Me.InvokeAsync(Global.p.a(1344406013), New Object() {TrainingProjectId, SerialKey}, Me.CreateTrainingProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateTrainingProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateTrainingProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error is set when the request failed, and Cancelled is True after CancelAsync
                ' with the matching userState.
                RaiseEvent CreateTrainingProjectCompleted(Me, New CreateTrainingProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Shadows hides the base method only for code that holds a Service reference. The body
            ' forwards to the base class, which cancels the pending call started with this same
            ' userState, so each Async call that may need cancelling should get its own userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and String.Empty are rejected first, because the Uri constructor below would
            ' throw on either.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Any other string must be an absolute URI. A relative or malformed value throws
            ' UriFormatException out of this function, and so out of the Url setter that called
            ' it.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are required: a port of at least 1024, and a host equal, ignoring
            ' case, to the value from Global.p.a. Uri.Port reports the scheme's default port when
            ' none is written, so a plain http address gives 80 and returns False even with a
            ' matching host; the same host with port 8080 returns True.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, Global.p.a(1344405765), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Everything else counts as not local, including a matching host on a port below 1024.
            Return false
        End Function
    End Class
    
End Namespace
