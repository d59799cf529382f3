Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MinetraLicenseService
    
    ''' <summary>
    ''' Typed SOAP client for the licensing service. Each operation comes as a blocking method, two
    ''' async overloads, and a private completion callback that raises the matching Completed event.
    ''' The binding name and namespace here must match the service's description, or the requests
    ''' will not match what the server expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing field for the authentication header. It stays Nothing until the caller assigns
        ''' AuthSoapHdValue. Every operation below sends whatever it holds at the moment of the
        ''' call.
        ''' </summary>
        Private authSoapHdValueField As AuthSoapHd
        
        ''' <summary>
        ''' Completion delegates, one per operation. Each is created on the first async call of its
        ''' operation and then reused, so later calls allocate no new delegate.
        ''' </summary>
        Private helloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by the two-argument GetLicenseOwnerAsync the first time it runs and pointed at
        ''' OnGetLicenseOwnerOperationCompleted. Nothing in this class sets it back to Nothing, so
        ''' once built it lasts as long as the client.
        ''' </summary>
        Private getLicenseOwnerOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by CreateProjectAsync on first use and passed to every later InvokeAsync for
        ''' CreateProject, so all of its completions go to OnCreateProjectOperationCompleted.
        ''' </summary>
        Private createProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Points at OnUpdateProjectVersionOperationCompleted once UpdateProjectVersionAsync has
        ''' run. Until then it is Nothing and no code reads it.
        ''' </summary>
        Private updateProjectVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the GetProjects completion callback. Only GetProjectsAsync creates it and reads
        ''' it, when it starts a call.
        ''' </summary>
        Private getProjectsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' GetLicenseAsync creates this on its first call. It sends completions to
        ''' OnGetLicenseOperationCompleted, which raises GetLicenseCompleted.
        ''' </summary>
        Private getLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for CanCreateNewProject calls, built lazily by
        ''' CanCreateNewProjectAsync and shared by every later call, whatever its userState.
        ''' </summary>
        Private canCreateNewProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Bound lazily to OnVerifyLicenseExpirationOperationCompleted by
        ''' VerifyLicenseExpirationAsync.
        ''' </summary>
        Private verifyLicenseExpirationOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for SaveSecurityInfo completions. SaveSecurityInfoAsync sets it once and reuses
        ''' it for calls with any userState.
        ''' </summary>
        Private saveSecurityInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by RecoverSecurityCodeAsync. Every RecoverSecurityCode completion passes through the
        ''' method it names, whether the call succeeded, failed or was cancelled.
        ''' </summary>
        Private recoverSecurityCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Built on the first GetMinetraConnectionInfoAsync call. That operation takes no
        ''' arguments, but the callback still receives the full completion arguments.
        ''' </summary>
        Private getMinetraConnectionInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Sends GetDatabaseUse completions to OnGetDatabaseUseOperationCompleted. It is created
        ''' lazily by GetDatabaseUseAsync.
        ''' </summary>
        Private getDatabaseUseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Created by DeleteProjectAsync the first time it runs. A cancelled delete still reaches
        ''' the callback it names, with Cancelled set.
        ''' </summary>
        Private deleteProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetProject. It is kept apart from the GetProjectByCode one below, so the
        ''' two lookups raise separate events.
        ''' </summary>
        Private getProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetProjectByCode, bound by GetProjectByCodeAsync on its first call.
        ''' </summary>
        Private getProjectByCodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for LoadBlacklist. It is kept apart from the LoadBlacklistIndividual
        ''' one below, so each operation raises its own event.
        ''' </summary>
        Private loadBlacklistOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for LoadBlacklistIndividual, bound lazily by
        ''' LoadBlacklistIndividualAsync.
        ''' </summary>
        Private loadBlacklistIndividualOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by ExistsRFCAsync on first use and pointed at OnExistsRFCOperationCompleted.
        ''' </summary>
        Private existsRFCOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set by ListasRFCAsync on first use. Its completions then raise ListasRFCCompleted.
        ''' </summary>
        Private listasRFCOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for CreateDemoLicense, created by CreateDemoLicenseAsync.
        ''' </summary>
        Private createDemoLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetSatelliteSerialKey. It is separate from the
        ''' GetProjectSerialKey field below, even though both operations return
        ''' CLS_SatelliteSerialKeyInfo data.
        ''' </summary>
        Private getSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RegisterSatellite. RegisterSatelliteAsync binds it once.
        ''' </summary>
        Private registerSatelliteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for UnregisterSatellite. It is created only when
        ''' UnregisterSatelliteAsync first runs.
        ''' </summary>
        Private unregisterSatelliteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Bound by SatelliteSerialIsValidForRegisterAsync to its matching completion method.
        ''' </summary>
        Private satelliteSerialIsValidForRegisterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for RegisterSatelliteSerialKey, separate from the one used by
        ''' RegisterSatellite.
        ''' </summary>
        Private registerSatelliteSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetProjectSerialKey, bound by GetProjectSerialKeyAsync.
        ''' </summary>
        Private getProjectSerialKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetTrainingSatellites, which takes no parameters.
        ''' </summary>
        Private getTrainingSatellitesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for CreateTrainingProject, set lazily on the first async call.
        ''' </summary>
        Private createTrainingProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetObtenerVersion. The event it leads to carries the results of
        ''' a DataTable-returning call.
        ''' </summary>
        Private getObtenerVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetVersionByLicenseAndProject.
        ''' </summary>
        Private getVersionByLicenseAndProjectOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetObtenerUrlDescarga, bound by its async method.
        ''' </summary>
        Private getObtenerUrlDescargaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetFoliosLicense. The get and set folio operations each have
        ''' their own field.
        ''' </summary>
        Private getFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for SetFoliosLicense, separate from the GetFoliosLicense one.
        ''' </summary>
        Private setFoliosLicenseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GetFoliosDescargados.
        ''' </summary>
        Private getFoliosDescargadosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for SaveInfoCambioCFDI33, the last of the per-operation delegates.
        ''' </summary>
        Private saveInfoCambioCFDI33OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has chosen a credential setting, or once the service URL was not
        ''' local at construction. While it is False, the Url setter may switch default credentials
        ''' off on its own.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from application settings. For a local endpoint it turns on the
        ''' current Windows credentials, and it records that this choice was automatic rather than
        ''' the caller's.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first. When the Url setter called next checks the old
            ' address, it therefore reads the base class's starting value, not a value set by this
            ' class.
            MyBase.New
            ' Assigned through this class's Url setter rather than the base one, so the credential
            ' rule in that setter also runs here.
            Me.Url = My.MySettings.Default.PrivoRia_MinetraLicenseService_Service
            ' Decides whether default credentials are turned on automatically. See
            ' IsLocalFileSystemWebService for the host and port rule.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Going through this class's setter also sets the explicit flag to True. The next
                ' line must stay after it to put the flag back to False. Swap the two and the flag
                ' ends up True, and later URL changes would never turn the credentials off.
                Me.UseDefaultCredentials = true
                ' So the flag can be False only on an instance whose configured address counted as
                ' local at construction, and only until the caller assigns UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint, credential handling is left entirely to the caller.
                ' Later URL changes never alter UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The SoapHeader attributes on every operation name this property by its string name.
        ''' Renaming it without updating those attribute strings breaks every call. Assigning
        ''' Nothing leaves the calls without a usable header value.
        ''' </summary>
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                ' Returns Nothing until something has been assigned. The property does no lazy
                ' creation.
                Return Me.authSoapHdValueField
            End Get
            Set
                ' Stored as given, with no check. One assignment serves every later call on this
                ' instance until it is replaced.
                Me.authSoapHdValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base Url so that changing endpoints can also reset the automatic credential
        ''' choice.
        ''' </summary>
        Public Overloads Property Url() As String
            Get
                ' Reading goes straight to the base property. Only the setter adds behaviour.
                Return MyBase.Url
            End Get
            Set
                ' This check must read the current address through MyBase.Url before the new value
                ' is stored. It fires only when all three hold: the old address counts as local,
                ' the caller never set credentials, and the new address does not count as local.
                ' Example: going from a local address to a remote one with no explicit setting
                ' turns default credentials off; going from remote to local changes nothing.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Written through MyBase on purpose. Going through this class's property would
                    ' mark the setting as explicit and stop later automatic resets.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored last, so the check above sees the old address and not the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment by the caller, True or False, is
        ''' remembered as explicit.
        ''' </summary>
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                ' Reading leaves useDefaultCredentialsSetExplicitly untouched. Only the setter
                ' changes it.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Example: the client is built against a local address, the caller then sets this
                ' to True, and Url later moves to a remote address. Credentials stay True, because
                ' the flag became True here.
                MyBase.UseDefaultCredentials = value
                ' After this, the Url setter never changes credentials again for the life of this
                ' instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from the completion callback of the matching async call. When InvokeAsync is
        ''' called from a thread that has a synchronization context, such as a UI thread, the
        ''' handler runs on that context.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetLicenseOwnerOperationCompleted with arguments built from that call's
        ''' results, error, cancel flag and userState.
        ''' </summary>
        Public Event GetLicenseOwnerCompleted As GetLicenseOwnerCompletedEventHandler
        
        ''' <summary>
        ''' Raised once for each CreateProjectAsync call whose completion finds a handler attached.
        ''' </summary>
        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnUpdateProjectVersionOperationCompleted. Handlers attached after a call has
        ''' finished do not see that call.
        ''' </summary>
        Public Event UpdateProjectVersionCompleted As UpdateProjectVersionCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetProjectsAsync call finishes. The array result travels inside the event
        ''' arguments.
        ''' </summary>
        Public Event GetProjectsCompleted As GetProjectsCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetLicenseOperationCompleted for each finished GetLicenseAsync call.
        ''' </summary>
        Public Event GetLicenseCompleted As GetLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a CanCreateNewProjectAsync call finishes, including when it fails or is
        ''' cancelled.
        ''' </summary>
        Public Event CanCreateNewProjectCompleted As CanCreateNewProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnVerifyLicenseExpirationOperationCompleted.
        ''' </summary>
        Public Event VerifyLicenseExpirationCompleted As VerifyLicenseExpirationCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a SaveSecurityInfoAsync call finishes.
        ''' </summary>
        Public Event SaveSecurityInfoCompleted As SaveSecurityInfoCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnRecoverSecurityCodeOperationCompleted.
        ''' </summary>
        Public Event RecoverSecurityCodeCompleted As RecoverSecurityCodeCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetMinetraConnectionInfoAsync call finishes.
        ''' </summary>
        Public Event GetMinetraConnectionInfoCompleted As GetMinetraConnectionInfoCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetDatabaseUseOperationCompleted.
        ''' </summary>
        Public Event GetDatabaseUseCompleted As GetDatabaseUseCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a DeleteProjectAsync call finishes. Check Cancelled and Error before
        ''' trusting the outcome.
        ''' </summary>
        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetProjectOperationCompleted only. GetProjectByCode has its own event.
        ''' </summary>
        Public Event GetProjectCompleted As GetProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetProjectByCodeAsync call finishes.
        ''' </summary>
        Public Event GetProjectByCodeCompleted As GetProjectByCodeCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnLoadBlacklistOperationCompleted.
        ''' </summary>
        Public Event LoadBlacklistCompleted As LoadBlacklistCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a LoadBlacklistIndividualAsync call finishes.
        ''' </summary>
        Public Event LoadBlacklistIndividualCompleted As LoadBlacklistIndividualCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnExistsRFCOperationCompleted.
        ''' </summary>
        Public Event ExistsRFCCompleted As ExistsRFCCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a ListasRFCAsync call finishes.
        ''' </summary>
        Public Event ListasRFCCompleted As ListasRFCCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnCreateDemoLicenseOperationCompleted.
        ''' </summary>
        Public Event CreateDemoLicenseCompleted As CreateDemoLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetSatelliteSerialKeyAsync call finishes.
        ''' </summary>
        Public Event GetSatelliteSerialKeyCompleted As GetSatelliteSerialKeyCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnRegisterSatelliteOperationCompleted.
        ''' </summary>
        Public Event RegisterSatelliteCompleted As RegisterSatelliteCompletedEventHandler
        
        ''' <summary>
        ''' Raised when an UnregisterSatelliteAsync call finishes.
        ''' </summary>
        Public Event UnregisterSatelliteCompleted As UnregisterSatelliteCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnSatelliteSerialIsValidForRegisterOperationCompleted.
        ''' </summary>
        Public Event SatelliteSerialIsValidForRegisterCompleted As SatelliteSerialIsValidForRegisterCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a RegisterSatelliteSerialKeyAsync call finishes.
        ''' </summary>
        Public Event RegisterSatelliteSerialKeyCompleted As RegisterSatelliteSerialKeyCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetProjectSerialKeyOperationCompleted.
        ''' </summary>
        Public Event GetProjectSerialKeyCompleted As GetProjectSerialKeyCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetTrainingSatellitesAsync call finishes.
        ''' </summary>
        Public Event GetTrainingSatellitesCompleted As GetTrainingSatellitesCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnCreateTrainingProjectOperationCompleted.
        ''' </summary>
        Public Event CreateTrainingProjectCompleted As CreateTrainingProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetObtenerVersionAsync call finishes.
        ''' </summary>
        Public Event GetObtenerVersionCompleted As GetObtenerVersionCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetVersionByLicenseAndProjectOperationCompleted.
        ''' </summary>
        Public Event GetVersionByLicenseAndProjectCompleted As GetVersionByLicenseAndProjectCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a GetObtenerUrlDescargaAsync call finishes.
        ''' </summary>
        Public Event GetObtenerUrlDescargaCompleted As GetObtenerUrlDescargaCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetFoliosLicenseOperationCompleted.
        ''' </summary>
        Public Event GetFoliosLicenseCompleted As GetFoliosLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a SetFoliosLicenseAsync call finishes.
        ''' </summary>
        Public Event SetFoliosLicenseCompleted As SetFoliosLicenseCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnGetFoliosDescargadosOperationCompleted.
        ''' </summary>
        Public Event GetFoliosDescargadosCompleted As GetFoliosDescargadosCompletedEventHandler
        
        ''' <summary>
        ''' Raised when a SaveInfoCambioCFDI33Async call finishes, and it is the last of the
        ''' Completed events.
        ''' </summary>
        Public Event SaveInfoCambioCFDI33Completed As SaveInfoCambioCFDI33CompletedEventHandler
        
        ''' <summary>
        ''' The SOAP action, request and response namespaces, and the literal wrapped style must
        ''' match the service's description. In wrapped style, each parameter name becomes an XML
        ''' element name. Renaming a parameter of any operation below therefore changes the message
        ''' sent, even though the code still compiles.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function HelloWorld() As String
            ' Invoke takes the name of a method on this class and reads that method's SOAP
            ' attributes, including the header binding. An empty array is passed because this
            ' operation has no parameters.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407140), New Object(-1) {})
            ' The first element of the result array holds the service's return value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the call without a user state. A call started this way gives CancelAsync nothing
        ''' specific to match.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            ' Forwards with Nothing, so the delegate setup and the InvokeAsync call exist only in
            ' the two-argument overload.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns as soon as the request is started. The outcome, including any fault or transport
        ''' error, arrives only through HelloWorldCompleted.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Builds the completion delegate once and keeps it for all later calls of this
            ' operation.
            If (Me.helloWorldOperationCompleted Is Nothing) Then
                ' AddressOf Me binds the callback to this instance, so the Completed event is
                ' raised on the same client object that started the call.
                Me.helloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' userState is handed back unchanged in the event args. It is also the key that
            ' CancelAsync uses to find this pending call.
            Me.InvokeAsync(Global.p.a(1344407140), New Object(-1) {}, Me.helloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the async call finishes, whether it succeeds, fails or is cancelled.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the result is dropped without being read, and any error
            ' in it goes unseen.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The object that InvokeAsync passes to the completion delegate is an
                ' InvokeCompletedEventArgs, so this cast matches what the callback receives.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are passed through unchanged. Handlers should
                ' check Error and Cancelled before reading the result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With no Direction given, the SoapHeader attribute sends AuthSoapHdValue in the request
        ''' only, and nothing from the response is written back into that property.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicenseOwner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetLicenseOwner(ByVal LicenseId As Integer) As CLS_ClientInfo
            ' The values in the parameter array must follow the order of the method's parameters,
            ' because Invoke maps them by position onto the wrapped request elements.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407157), New Object() {LicenseId})
            ' The returned object is whatever the response deserializes to. If the response
            ' carries a null value, this is Nothing and the caller must check for it.
            Return CType(results(0),CLS_ClientInfo)
        End Function
        
        ''' <summary>
        ''' Forwards the license ID unchanged with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer)
            Me.GetLicenseOwnerAsync(LicenseId, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenseOwnerAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            ' This branch runs only on the first async call. After it sets the field, every later
            ' call skips it.
            If (Me.getLicenseOwnerOperationCompleted Is Nothing) Then
                Me.getLicenseOwnerOperationCompleted = AddressOf Me.OnGetLicenseOwnerOperationCompleted
            End If
            ' The same method-name argument and the same argument array as the blocking
            ' GetLicenseOwner are used, so both paths send an identical request.
            Me.InvokeAsync(Global.p.a(1344407157), New Object() {LicenseId}, Me.getLicenseOwnerOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseOwnerOperationCompleted(ByVal arg As Object)
            ' GetLicenseOwnerCompletedEvent is the event's own handler list. It is Nothing until a
            ' handler is added, and in that case the completion is not wrapped or delivered.
            If (Not (Me.GetLicenseOwnerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is handed over as it is. No typed value is read out of it
                ' here.
                RaiseEvent GetLicenseOwnerCompleted(Me, New GetLicenseOwnerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Use:=Literal means the body follows the service's schema directly, with no SOAP encoding
        ''' type markers. The element layout of ProjectInfo comes from the public members of
        ''' CLS_ProjectInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            ' The whole CLS_ProjectInfo object is serialized as one request element. Only its
            ' public serializable members reach the service.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407135), New Object() {ProjectInfo})
            ' Under Option Strict Off, CType turns a Nothing result into 0. A return of 0
            ' therefore cannot be told apart from an empty value in the response.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Forwards the same ProjectInfo reference with a Nothing userState.
        ''' </summary>
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo)
            Me.CreateProjectAsync(ProjectInfo, Nothing)
        End Sub
        
        Public Overloads Sub CreateProjectAsync(ByVal ProjectInfo As CLS_ProjectInfo, ByVal userState As Object)
            If (Me.createProjectOperationCompleted Is Nothing) Then
                Me.createProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' If a non-Nothing userState is passed while an earlier call using that same object is
            ' still pending, InvokeAsync throws an ArgumentException and does not start a second
            ' call.
            Me.InvokeAsync(Global.p.a(1344407135), New Object() {ProjectInfo}, Me.createProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the new project ID from the response is discarded, so a
            ' caller that needs it must subscribe before starting the call.
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result is delivered only through the event arguments. Nothing is stored on
                ' this client.
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string ends in the operation name and must equal the action the service
        ''' publishes for UpdateProjectVersion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            ' Two arguments, sent in this order. Swapping ProjectId and ProductVersion in the
            ' array would no longer match the method signature that Invoke maps them against.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407075), New Object() {ProjectId, ProductVersion})
            ' CType turns a Nothing result into False. A False return can mean either a refusal or
            ' an empty value.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Both values are forwarded in the same order, followed by a Nothing userState.
        ''' </summary>
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String)
            Me.UpdateProjectVersionAsync(ProjectId, ProductVersion, Nothing)
        End Sub
        
        Public Overloads Sub UpdateProjectVersionAsync(ByVal ProjectId As Integer, ByVal ProductVersion As String, ByVal userState As Object)
            If (Me.updateProjectVersionOperationCompleted Is Nothing) Then
                Me.updateProjectVersionOperationCompleted = AddressOf Me.OnUpdateProjectVersionOperationCompleted
            End If
            ' Uses the same two-element array, in the same order, as the blocking
            ' UpdateProjectVersion.
            Me.InvokeAsync(Global.p.a(1344407075), New Object() {ProjectId, ProductVersion}, Me.updateProjectVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateProjectVersionOperationCompleted(ByVal arg As Object)
            ' Returns early with no handler attached, so a Boolean outcome that nobody listens for
            ' is dropped.
            If (Not (Me.UpdateProjectVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateProjectVersionCompleted(Me, New UpdateProjectVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Each request element here is a single string, SerialKey, under the wrapper element named
        ''' for the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            ' A null array in the response stays Nothing here rather than becoming an empty array.
            ' Callers should check for Nothing before looping.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407054), New Object() {SerialKey})
            ' If the service returns a SOAP fault, Invoke throws a SoapException and this line is
            ' never reached. Transport failures surface as a WebException. The array is returned
            ' exactly as deserialized, so an empty array and Nothing remain different outcomes.
            Return CType(results(0),CLS_ProjectInfo())
        End Function
        
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String)
            ' Forwards the serial key with a Nothing userState.
            Me.GetProjectsAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectsAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.getProjectsOperationCompleted Is Nothing) Then
                Me.getProjectsOperationCompleted = AddressOf Me.OnGetProjectsOperationCompleted
            End If
            ' Starts the request and returns at once. The array result appears only in
            ' GetProjectsCompleted.
            Me.InvokeAsync(Global.p.a(1344407054), New Object() {SerialKey}, Me.getProjectsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed call still raises the event. In that case Error is set and the result
                ' should not be read.
                RaiseEvent GetProjectsCompleted(Me, New GetProjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the same single SerialKey element as GetProjects under a different action, so the
        ''' two calls return different shapes from the same input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            ' SerialKey goes out unchanged. No trimming or case folding is done on this side.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407068), New Object() {SerialKey})
            ' CType on a Nothing response gives Nothing for this class type, so an empty response
            ' does not throw here.
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String)
            ' Forwards with a Nothing userState.
            Me.GetLicenseAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetLicenseAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.getLicenseOperationCompleted Is Nothing) Then
                Me.getLicenseOperationCompleted = AddressOf Me.OnGetLicenseOperationCompleted
            End If
            ' Same method-name argument and array as the blocking GetLicense.
            Me.InvokeAsync(Global.p.a(1344407068), New Object() {SerialKey}, Me.getLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The license object reaches handlers only through the event arguments.
                RaiseEvent GetLicenseCompleted(Me, New GetLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Its action and wrapper differ from GetLicense, although both take a single SerialKey.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            ' The answer comes from the service at the time of the call. This proxy caches nothing
            ' between calls.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407533), New Object() {SerialKey})
            ' CType gives False for a Nothing result, so an empty response reads the same as a
            ' refusal.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String)
            ' Forwards with a Nothing userState.
            Me.CanCreateNewProjectAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub CanCreateNewProjectAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.canCreateNewProjectOperationCompleted Is Nothing) Then
                Me.canCreateNewProjectOperationCompleted = AddressOf Me.OnCanCreateNewProjectOperationCompleted
            End If
            ' Starts the check and returns at once. Code that must wait for the answer has to act
            ' in CanCreateNewProjectCompleted.
            Me.InvokeAsync(Global.p.a(1344407533), New Object() {SerialKey}, Me.canCreateNewProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCanCreateNewProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CanCreateNewProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CanCreateNewProjectCompleted(Me, New CanCreateNewProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A single SerialKey element again. The response is read as a plain string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            ' Returns the service's string unchanged. This side does not parse it or treat any
            ' particular value as an expiry.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407499), New Object() {SerialKey})
            ' A Nothing response stays Nothing, so callers that compare this string should allow
            ' for that.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String)
            ' Forwards with a Nothing userState.
            Me.VerifyLicenseExpirationAsync(SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub VerifyLicenseExpirationAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.verifyLicenseExpirationOperationCompleted Is Nothing) Then
                Me.verifyLicenseExpirationOperationCompleted = AddressOf Me.OnVerifyLicenseExpirationOperationCompleted
            End If
            ' Same method-name argument and array as the blocking VerifyLicenseExpiration.
            Me.InvokeAsync(Global.p.a(1344407499), New Object() {SerialKey}, Me.verifyLicenseExpirationOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerifyLicenseExpirationOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerifyLicenseExpirationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerifyLicenseExpirationCompleted(Me, New VerifyLicenseExpirationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' In wrapped style, each of the five parameter names, LicenseId, SecurityCode, Email,
        ''' SecretQuestion and SecretAnswer, becomes its own request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            ' Five values, sent in the order of the method's parameters. Every argument goes into
            ' the request body as written, with no change on this side.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407509), New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})
            ' False covers both an explicit refusal and a Nothing result.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String)
            ' Forwards all five values in order, followed by a Nothing userState.
            Me.SaveSecurityInfoAsync(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer, Nothing)
        End Sub
        
        Public Overloads Sub SaveSecurityInfoAsync(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String, ByVal userState As Object)
            If (Me.saveSecurityInfoOperationCompleted Is Nothing) Then
                Me.saveSecurityInfoOperationCompleted = AddressOf Me.OnSaveSecurityInfoOperationCompleted
            End If
            ' The five-element array must match the blocking call's array element for element. A
            ' reordering here would send values under the wrong element names.
            Me.InvokeAsync(Global.p.a(1344407509), New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer}, Me.saveSecurityInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveSecurityInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveSecurityInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveSecurityInfoCompleted(Me, New SaveSecurityInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only a LicenseId element is sent, under the RecoverSecurityCode action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            ' Only the license ID is sent. Any follow-up action is up to the service.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407484), New Object() {LicenseId})
            ' A Nothing result becomes False under the same Boolean conversion.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer)
            ' Forwards the license ID with a Nothing userState.
            Me.RecoverSecurityCodeAsync(LicenseId, Nothing)
        End Sub
        
        Public Overloads Sub RecoverSecurityCodeAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.recoverSecurityCodeOperationCompleted Is Nothing) Then
                Me.recoverSecurityCodeOperationCompleted = AddressOf Me.OnRecoverSecurityCodeOperationCompleted
            End If
            ' Same method-name argument and array as the blocking RecoverSecurityCode.
            Me.InvokeAsync(Global.p.a(1344407484), New Object() {LicenseId}, Me.recoverSecurityCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnRecoverSecurityCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecoverSecurityCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecoverSecurityCodeCompleted(Me, New RecoverSecurityCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' An operation with no parameters still carries the header attribute, so AuthSoapHdValue
        ''' goes with the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            ' No parameters, so an empty array is passed. The call still carries the
            ' authentication header.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407450), New Object(-1) {})
            ' For this class type, Nothing stays Nothing. No default CLS_ServerInfo is built.
            Return CType(results(0),CLS_ServerInfo)
        End Function
        
        Public Overloads Sub GetMinetraConnectionInfoAsync()
            ' Forwards with a Nothing userState.
            Me.GetMinetraConnectionInfoAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetMinetraConnectionInfoAsync(ByVal userState As Object)
            If (Me.getMinetraConnectionInfoOperationCompleted Is Nothing) Then
                Me.getMinetraConnectionInfoOperationCompleted = AddressOf Me.OnGetMinetraConnectionInfoOperationCompleted
            End If
            ' Passes an empty array, matching the blocking call.
            Me.InvokeAsync(Global.p.a(1344407450), New Object(-1) {}, Me.getMinetraConnectionInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMinetraConnectionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMinetraConnectionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMinetraConnectionInfoCompleted(Me, New GetMinetraConnectionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A single ProjectId element is sent as an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseUse", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetDatabaseUse(ByVal ProjectId As Integer) As Integer
            ' CType turns a Nothing result into 0.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407397), New Object() {ProjectId})
            ' Example: a response of 12 returns 12. An empty response returns 0, the same as a
            ' real zero.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer)
            ' Forwards the project ID with a Nothing userState.
            Me.GetDatabaseUseAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetDatabaseUseAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.getDatabaseUseOperationCompleted Is Nothing) Then
                Me.getDatabaseUseOperationCompleted = AddressOf Me.OnGetDatabaseUseOperationCompleted
            End If
            ' Same method-name argument and array as the blocking GetDatabaseUse.
            Me.InvokeAsync(Global.p.a(1344407397), New Object() {ProjectId}, Me.getDatabaseUseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDatabaseUseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDatabaseUseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDatabaseUseCompleted(Me, New GetDatabaseUseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeleteProject sends the same ProjectId element as GetProject. Only the action tells the
        ''' service which operation to run.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            ' A False result and a Nothing result both end up as False.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407374), New Object() {ProjectId})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            ' Forwards with a Nothing userState.
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.deleteProjectOperationCompleted Is Nothing) Then
                Me.deleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' A pending delete can be stopped through CancelAsync only if it was started with a
            ' userState the caller still holds.
            Me.InvokeAsync(Global.p.a(1344407374), New Object() {ProjectId}, Me.deleteProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers for a cancelled delete see Cancelled set.
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A single ProjectId element, the same input shape as DeleteProject and GetDatabaseUse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            ' The result can be Nothing when the response carries a null value, for example when
            ' no project matches.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407378), New Object() {ProjectId})
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer)
            ' Forwards with a Nothing userState.
            Me.GetProjectAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.getProjectOperationCompleted Is Nothing) Then
                Me.getProjectOperationCompleted = AddressOf Me.OnGetProjectOperationCompleted
            End If
            ' Same method-name argument and array as the blocking GetProject.
            Me.InvokeAsync(Global.p.a(1344407378), New Object() {ProjectId}, Me.getProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectCompleted(Me, New GetProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two string elements, SerialKey and ProjectCode, under the GetProjectByCode wrapper.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectByCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectByCode(ByVal SerialKey As String, ByVal ProjectCode As String) As CLS_ProjectInfo
            ' The argument order must stay SerialKey then ProjectCode, matching the method
            ' signature.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407331), New Object() {SerialKey, ProjectCode})
            ' No fallback lookup is made. A Nothing result is returned as it is.
            Return CType(results(0),CLS_ProjectInfo)
        End Function
        
        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String)
            ' Forwards both strings in order with a Nothing userState.
            Me.GetProjectByCodeAsync(SerialKey, ProjectCode, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectByCodeAsync(ByVal SerialKey As String, ByVal ProjectCode As String, ByVal userState As Object)
            If (Me.getProjectByCodeOperationCompleted Is Nothing) Then
                Me.getProjectByCodeOperationCompleted = AddressOf Me.OnGetProjectByCodeOperationCompleted
            End If
            ' Same array order as the blocking GetProjectByCode: SerialKey, then ProjectCode.
            Me.InvokeAsync(Global.p.a(1344407331), New Object() {SerialKey, ProjectCode}, Me.getProjectByCodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectByCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectByCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectByCodeCompleted(Me, New GetProjectByCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No request elements beyond the empty wrapper. The header is the only data sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklist", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function LoadBlacklist() As Integer
            ' No parameters. The Integer comes straight from the service, and a Nothing result
            ' becomes 0.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407306), New Object(-1) {})
            ' The Integer is returned without interpretation on this side.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LoadBlacklistAsync()
            ' Forwards with a Nothing userState.
            Me.LoadBlacklistAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadBlacklistAsync(ByVal userState As Object)
            If (Me.loadBlacklistOperationCompleted Is Nothing) Then
                Me.loadBlacklistOperationCompleted = AddressOf Me.OnLoadBlacklistOperationCompleted
            End If
            ' Passes an empty array, matching the blocking LoadBlacklist.
            Me.InvokeAsync(Global.p.a(1344407306), New Object(-1) {}, Me.loadBlacklistOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadBlacklistOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadBlacklistCompleted(Me, New LoadBlacklistCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadBlacklistIndividual", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function LoadBlacklistIndividual() As Integer
            ' Same shape as LoadBlacklist but a separate SOAP action. The two must not be merged,
            ' since each attribute names a distinct operation.
            Dim results() As Object = Me.Invoke(Global.p.a(1344407326), New Object(-1) {})
            ' As with LoadBlacklist, a Nothing result becomes 0.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LoadBlacklistIndividualAsync()
            ' Forwards with a Nothing userState.
            Me.LoadBlacklistIndividualAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoadBlacklistIndividualAsync(ByVal userState As Object)
            If (Me.loadBlacklistIndividualOperationCompleted Is Nothing) Then
                Me.loadBlacklistIndividualOperationCompleted = AddressOf Me.OnLoadBlacklistIndividualOperationCompleted
            End If
            ' Uses its own method-name argument, not LoadBlacklist's, so it reaches a different
            ' operation.
            Me.InvokeAsync(Global.p.a(1344407326), New Object(-1) {}, Me.loadBlacklistIndividualOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadBlacklistIndividualOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadBlacklistIndividualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadBlacklistIndividualCompleted(Me, New LoadBlacklistIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is named RFC, so the request element is named RFC as well.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistsRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function ExistsRFC(ByVal RFC As String) As Integer
            ' The result is an Integer rather than a Boolean, so callers must read it by the
            ' service's own value rules, not as true or false.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405752), New Object() {RFC})
            ' Nothing becomes 0 under Option Strict Off, so 0 may be a real answer or an empty
            ' one.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub ExistsRFCAsync(ByVal RFC As String)
            ' Forwards with a Nothing userState.
            Me.ExistsRFCAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ExistsRFCAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.existsRFCOperationCompleted Is Nothing) Then
                Me.existsRFCOperationCompleted = AddressOf Me.OnExistsRFCOperationCompleted
            End If
            ' Same method-name argument and array as the blocking ExistsRFC.
            Me.InvokeAsync(Global.p.a(1344405752), New Object() {RFC}, Me.existsRFCOperationCompleted, userState)
        End Sub
        
        Private Sub OnExistsRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExistsRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExistsRFCCompleted(Me, New ExistsRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same single RFC element as ExistsRFC, but under a different action and with an
        ''' array response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ListasRFC", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function ListasRFC(ByVal RFC As String) As String()
            ' A null array in the response stays Nothing, so check for it before indexing.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405704), New Object() {RFC})
            Return CType(results(0),String())
        End Function
        
        Public Overloads Sub ListasRFCAsync(ByVal RFC As String)
            ' Forwards with a Nothing userState.
            Me.ListasRFCAsync(RFC, Nothing)
        End Sub
        
        Public Overloads Sub ListasRFCAsync(ByVal RFC As String, ByVal userState As Object)
            If (Me.listasRFCOperationCompleted Is Nothing) Then
                Me.listasRFCOperationCompleted = AddressOf Me.OnListasRFCOperationCompleted
            End If
            ' Same method-name argument and array as the blocking ListasRFC.
            Me.InvokeAsync(Global.p.a(1344405704), New Object() {RFC}, Me.listasRFCOperationCompleted, userState)
        End Sub
        
        Private Sub OnListasRFCOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListasRFCCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListasRFCCompleted(Me, New ListasRFCCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The whole CLS_ClientInfo is sent as one element named ClientInfo, laid out from that
        ''' class's public members.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateDemoLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateDemoLicense(ByVal ClientInfo As CLS_ClientInfo) As CLS_LicenseInfo
            ' The client data is sent as one serialized object. The license that comes back can be
            ' Nothing.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405720), New Object() {ClientInfo})
            Return CType(results(0),CLS_LicenseInfo)
        End Function
        
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo)
            ' Forwards the client object with a Nothing userState.
            Me.CreateDemoLicenseAsync(ClientInfo, Nothing)
        End Sub
        
        Public Overloads Sub CreateDemoLicenseAsync(ByVal ClientInfo As CLS_ClientInfo, ByVal userState As Object)
            If (Me.createDemoLicenseOperationCompleted Is Nothing) Then
                Me.createDemoLicenseOperationCompleted = AddressOf Me.OnCreateDemoLicenseOperationCompleted
            End If
            ' Same method-name argument and array as the blocking CreateDemoLicense.
            Me.InvokeAsync(Global.p.a(1344405720), New Object() {ClientInfo}, Me.createDemoLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateDemoLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateDemoLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateDemoLicenseCompleted(Me, New CreateDemoLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two string elements, ProgramCode then SerialKey, named after the parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' The argument order is ProgramCode then SerialKey. This is the reverse of
            ' GetProjects-style calls, and the array must follow this method's signature.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405664), New Object() {ProgramCode, SerialKey})
            ' For this class type, Nothing stays Nothing. No default key info is built.
            Return CType(results(0),CLS_SatelliteSerialKeyInfo)
        End Function
        
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            ' Forwards both strings in order with a Nothing userState.
            Me.GetSatelliteSerialKeyAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub GetSatelliteSerialKeyAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.getSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.getSatelliteSerialKeyOperationCompleted = AddressOf Me.OnGetSatelliteSerialKeyOperationCompleted
            End If
            ' Same order as the blocking call: ProgramCode, then SerialKey.
            Me.InvokeAsync(Global.p.a(1344405664), New Object() {ProgramCode, SerialKey}, Me.getSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSatelliteSerialKeyCompleted(Me, New GetSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Decimal parameter serializes as an XML decimal. Passing an Integer value here widens
        ''' it to Decimal before it is boxed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
            ' ProjectId is a Decimal here, unlike the Integer used by most calls, and it is
            ' serialized as a decimal element. The type must match the service's declared
            ' parameter. The result is a Long, and a Nothing result becomes 0.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405644), New Object() {ProjectId, ProgramCode})
            Return CType(results(0),Long)
        End Function
        
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            ' Forwards the Decimal ProjectId and ProgramCode with a Nothing userState.
            Me.RegisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        Public Overloads Sub RegisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.registerSatelliteOperationCompleted Is Nothing) Then
                Me.registerSatelliteOperationCompleted = AddressOf Me.OnRegisterSatelliteOperationCompleted
            End If
            ' The boxed Decimal in this array keeps its type, so the async request matches the
            ' blocking one.
            Me.InvokeAsync(Global.p.a(1344405644), New Object() {ProjectId, ProgramCode}, Me.registerSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteCompleted(Me, New RegisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same two elements as RegisterSatellite, but under the UnregisterSatellite action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
            ' Same argument types and order as RegisterSatellite: a Decimal ProjectId, then
            ' ProgramCode.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405652), New Object() {ProjectId, ProgramCode})
            ' Nothing becomes False here.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String)
            ' Forwards with a Nothing userState.
            Me.UnregisterSatelliteAsync(ProjectId, ProgramCode, Nothing)
        End Sub
        
        Public Overloads Sub UnregisterSatelliteAsync(ByVal ProjectId As Decimal, ByVal ProgramCode As String, ByVal userState As Object)
            If (Me.unregisterSatelliteOperationCompleted Is Nothing) Then
                Me.unregisterSatelliteOperationCompleted = AddressOf Me.OnUnregisterSatelliteOperationCompleted
            End If
            ' Same method-name argument and array as the blocking UnregisterSatellite.
            Me.InvokeAsync(Global.p.a(1344405652), New Object() {ProjectId, ProgramCode}, Me.unregisterSatelliteOperationCompleted, userState)
        End Sub
        
        Private Sub OnUnregisterSatelliteOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnregisterSatelliteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UnregisterSatelliteCompleted(Me, New UnregisterSatelliteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ProgramCode then SerialKey, the same pair and order as GetSatelliteSerialKey, under a
        ''' different action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            ' Returns the service's string unchanged. This side does not map it to valid or
            ' invalid.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405618), New Object() {ProgramCode, SerialKey})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String)
            ' Forwards both strings with a Nothing userState.
            Me.SatelliteSerialIsValidForRegisterAsync(ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub SatelliteSerialIsValidForRegisterAsync(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.satelliteSerialIsValidForRegisterOperationCompleted Is Nothing) Then
                Me.satelliteSerialIsValidForRegisterOperationCompleted = AddressOf Me.OnSatelliteSerialIsValidForRegisterOperationCompleted
            End If
            ' Same method-name argument and array as the blocking call.
            Me.InvokeAsync(Global.p.a(1344405618), New Object() {ProgramCode, SerialKey}, Me.satelliteSerialIsValidForRegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnSatelliteSerialIsValidForRegisterOperationCompleted(ByVal arg As Object)
            If (Not (Me.SatelliteSerialIsValidForRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SatelliteSerialIsValidForRegisterCompleted(Me, New SatelliteSerialIsValidForRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Three elements named ProjectId, ProgramCode and SerialKey, sent in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ' Three arguments in signature order. Here ProjectId is an Integer, unlike the Decimal
            ' in RegisterSatellite.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405546), New Object() {ProjectId, ProgramCode, SerialKey})
            ' Nothing becomes False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String)
            ' Forwards all three values with a Nothing userState.
            Me.RegisterSatelliteSerialKeyAsync(ProjectId, ProgramCode, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub RegisterSatelliteSerialKeyAsync(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.registerSatelliteSerialKeyOperationCompleted Is Nothing) Then
                Me.registerSatelliteSerialKeyOperationCompleted = AddressOf Me.OnRegisterSatelliteSerialKeyOperationCompleted
            End If
            ' The three-element array must follow the blocking call's order exactly.
            Me.InvokeAsync(Global.p.a(1344405546), New Object() {ProjectId, ProgramCode, SerialKey}, Me.registerSatelliteSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegisterSatelliteSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterSatelliteSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterSatelliteSerialKeyCompleted(Me, New RegisterSatelliteSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A single Integer ProjectId element. The response is an array of the same key-info type
        ''' that GetSatelliteSerialKey returns singly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetProjectSerialKey(ByVal ProjectId As Integer) As CLS_SatelliteSerialKeyInfo()
            ' Returns an array that can be Nothing when the response holds a null value.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405515), New Object() {ProjectId})
            Return CType(results(0),CLS_SatelliteSerialKeyInfo())
        End Function
        
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer)
            ' Forwards with a Nothing userState.
            Me.GetProjectSerialKeyAsync(ProjectId, Nothing)
        End Sub
        
        Public Overloads Sub GetProjectSerialKeyAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.getProjectSerialKeyOperationCompleted Is Nothing) Then
                Me.getProjectSerialKeyOperationCompleted = AddressOf Me.OnGetProjectSerialKeyOperationCompleted
            End If
            ' Same method-name argument and array as the blocking GetProjectSerialKey.
            Me.InvokeAsync(Global.p.a(1344405515), New Object() {ProjectId}, Me.getProjectSerialKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProjectSerialKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectSerialKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectSerialKeyCompleted(Me, New GetProjectSerialKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameterless, like HelloWorld. The header is the only input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrainingSatellites", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetTrainingSatellites() As CLS_SatelliteInfo()
            ' No parameters. The array can be Nothing when the response holds a null value.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405521), New Object(-1) {})
            Return CType(results(0),CLS_SatelliteInfo())
        End Function
        
        Public Overloads Sub GetTrainingSatellitesAsync()
            ' Forwards with a Nothing userState.
            Me.GetTrainingSatellitesAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetTrainingSatellitesAsync(ByVal userState As Object)
            If (Me.getTrainingSatellitesOperationCompleted Is Nothing) Then
                Me.getTrainingSatellitesOperationCompleted = AddressOf Me.OnGetTrainingSatellitesOperationCompleted
            End If
            ' Passes an empty array, matching the blocking call.
            Me.InvokeAsync(Global.p.a(1344405521), New Object(-1) {}, Me.getTrainingSatellitesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTrainingSatellitesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTrainingSatellitesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTrainingSatellitesCompleted(Me, New GetTrainingSatellitesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two elements, TrainingProjectId then SerialKey, named after the parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateTrainingProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function CreateTrainingProject(ByVal TrainingProjectId As Integer, ByVal SerialKey As String) As Integer
            ' CType turns a Nothing result into 0.
            Dim results() As Object = Me.Invoke(Global.p.a(1344406013), New Object() {TrainingProjectId, SerialKey})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String)
            ' Forwards both values in order with a Nothing userState.
            Me.CreateTrainingProjectAsync(TrainingProjectId, SerialKey, Nothing)
        End Sub
        
        Public Overloads Sub CreateTrainingProjectAsync(ByVal TrainingProjectId As Integer, ByVal SerialKey As String, ByVal userState As Object)
            If (Me.createTrainingProjectOperationCompleted Is Nothing) Then
                Me.createTrainingProjectOperationCompleted = AddressOf Me.OnCreateTrainingProjectOperationCompleted
            End If
            ' Same method-name argument and array as the blocking CreateTrainingProject.
            Me.InvokeAsync(Global.p.a(1344406013), New Object() {TrainingProjectId, SerialKey}, Me.createTrainingProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateTrainingProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateTrainingProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateTrainingProjectCompleted(Me, New CreateTrainingProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameterless. The response body holds a serialized DataTable rather than a simple
        ''' value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetObtenerVersion() As DataTable
            ' The DataTable is rebuilt from the schema and rows carried in the response. Column
            ' names come from the service, not from this code.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405977), New Object(-1) {})
            ' The cast only checks the type. An empty table and Nothing are different results, and
            ' callers must tell them apart.
            Return CType(results(0),DataTable)
        End Function
        
        Public Overloads Sub GetObtenerVersionAsync()
            ' Forwards with a Nothing userState.
            Me.GetObtenerVersionAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetObtenerVersionAsync(ByVal userState As Object)
            If (Me.getObtenerVersionOperationCompleted Is Nothing) Then
                Me.getObtenerVersionOperationCompleted = AddressOf Me.OnGetObtenerVersionOperationCompleted
            End If
            ' Passes an empty array, matching the blocking GetObtenerVersion.
            Me.InvokeAsync(Global.p.a(1344405977), New Object(-1) {}, Me.getObtenerVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetObtenerVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetObtenerVersionCompleted(Me, New GetObtenerVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request elements are named License and Project, after the parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVersionByLicenseAndProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetVersionByLicenseAndProject(ByVal License As String, ByVal Project As String) As DataTable
            ' Both arguments are strings, sent in the order License then Project.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405921), New Object() {License, Project})
            ' The table's columns and rows are whatever the service sent. This side checks
            ' neither.
            Return CType(results(0),DataTable)
        End Function
        
        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String)
            ' Forwards both strings in order with a Nothing userState.
            Me.GetVersionByLicenseAndProjectAsync(License, Project, Nothing)
        End Sub
        
        Public Overloads Sub GetVersionByLicenseAndProjectAsync(ByVal License As String, ByVal Project As String, ByVal userState As Object)
            If (Me.getVersionByLicenseAndProjectOperationCompleted Is Nothing) Then
                Me.getVersionByLicenseAndProjectOperationCompleted = AddressOf Me.OnGetVersionByLicenseAndProjectOperationCompleted
            End If
            ' Same array order as the blocking call: License, then Project.
            Me.InvokeAsync(Global.p.a(1344405921), New Object() {License, Project}, Me.getVersionByLicenseAndProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVersionByLicenseAndProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionByLicenseAndProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionByLicenseAndProjectCompleted(Me, New GetVersionByLicenseAndProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A single string element. Its name comes from the parameter, underscore included.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetObtenerUrlDescarga", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetObtenerUrlDescarga(ByVal Version_Solicitada As String) As String
            ' The parameter name Version_Solicitada is also the name of the request element, so
            ' renaming it changes the message.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405893), New Object() {Version_Solicitada})
            ' The returned string is not checked as an address. It is passed back as it is.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String)
            ' Forwards with a Nothing userState.
            Me.GetObtenerUrlDescargaAsync(Version_Solicitada, Nothing)
        End Sub
        
        Public Overloads Sub GetObtenerUrlDescargaAsync(ByVal Version_Solicitada As String, ByVal userState As Object)
            If (Me.getObtenerUrlDescargaOperationCompleted Is Nothing) Then
                Me.getObtenerUrlDescargaOperationCompleted = AddressOf Me.OnGetObtenerUrlDescargaOperationCompleted
            End If
            ' Same method-name argument and array as the blocking GetObtenerUrlDescarga.
            Me.InvokeAsync(Global.p.a(1344405893), New Object() {Version_Solicitada}, Me.getObtenerUrlDescargaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetObtenerUrlDescargaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetObtenerUrlDescargaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetObtenerUrlDescargaCompleted(Me, New GetObtenerUrlDescargaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A single License string element. The response is read as an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetFoliosLicense(ByVal License As String) As Integer
            ' CType turns a Nothing result into 0, so a zero balance and an empty value look the
            ' same.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405857), New Object() {License})
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String)
            ' Forwards with a Nothing userState.
            Me.GetFoliosLicenseAsync(License, Nothing)
        End Sub
        
        Public Overloads Sub GetFoliosLicenseAsync(ByVal License As String, ByVal userState As Object)
            If (Me.getFoliosLicenseOperationCompleted Is Nothing) Then
                Me.getFoliosLicenseOperationCompleted = AddressOf Me.OnGetFoliosLicenseOperationCompleted
            End If
            ' Same method-name argument and array as the blocking GetFoliosLicense.
            Me.InvokeAsync(Global.p.a(1344405857), New Object() {License}, Me.getFoliosLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFoliosLicenseCompleted(Me, New GetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The element is named Movimiento, and its layout comes from the public members of
        ''' CLS_FoliosControlInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetFoliosLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SetFoliosLicense(ByVal Movimiento As CLS_FoliosControlInfo) As String
            ' The movement object is serialized whole. The returned string is passed back
            ' unchanged.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405832), New Object() {Movimiento})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo)
            ' Forwards the movement object with a Nothing userState.
            Me.SetFoliosLicenseAsync(Movimiento, Nothing)
        End Sub
        
        Public Overloads Sub SetFoliosLicenseAsync(ByVal Movimiento As CLS_FoliosControlInfo, ByVal userState As Object)
            If (Me.setFoliosLicenseOperationCompleted Is Nothing) Then
                Me.setFoliosLicenseOperationCompleted = AddressOf Me.OnSetFoliosLicenseOperationCompleted
            End If
            ' Same method-name argument and array as the blocking SetFoliosLicense.
            Me.InvokeAsync(Global.p.a(1344405832), New Object() {Movimiento}, Me.setFoliosLicenseOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetFoliosLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetFoliosLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetFoliosLicenseCompleted(Me, New SetFoliosLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two Integer elements, IdLicencia then IdProyecto.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFoliosDescargados", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetFoliosDescargados(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer) As DataTable
            ' The element names IdLicencia and IdProyecto come from these parameter names and must
            ' match what the service expects.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405843), New Object() {IdLicencia, IdProyecto})
            ' A Nothing response stays Nothing. An empty table is a separate outcome.
            Return CType(results(0),DataTable)
        End Function
        
        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer)
            ' Forwards both IDs in order with a Nothing userState.
            Me.GetFoliosDescargadosAsync(IdLicencia, IdProyecto, Nothing)
        End Sub
        
        Public Overloads Sub GetFoliosDescargadosAsync(ByVal IdLicencia As Integer, ByVal IdProyecto As Integer, ByVal userState As Object)
            If (Me.getFoliosDescargadosOperationCompleted Is Nothing) Then
                Me.getFoliosDescargadosOperationCompleted = AddressOf Me.OnGetFoliosDescargadosOperationCompleted
            End If
            ' Same order as the blocking call: IdLicencia, then IdProyecto.
            Me.InvokeAsync(Global.p.a(1344405843), New Object() {IdLicencia, IdProyecto}, Me.getFoliosDescargadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFoliosDescargadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFoliosDescargadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFoliosDescargadosCompleted(Me, New GetFoliosDescargadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' One string element named paramsString. The response is read as an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveInfoCambioCFDI33", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function SaveInfoCambioCFDI33(ByVal paramsString As String) As Integer
            ' paramsString is sent as a single string. Any structure inside it is left to the
            ' caller and the service.
            Dim results() As Object = Me.Invoke(Global.p.a(1344405822), New Object() {paramsString})
            ' Nothing becomes 0 under Option Strict Off.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String)
            ' Forwards with a Nothing userState.
            Me.SaveInfoCambioCFDI33Async(paramsString, Nothing)
        End Sub
        
        Public Overloads Sub SaveInfoCambioCFDI33Async(ByVal paramsString As String, ByVal userState As Object)
            If (Me.saveInfoCambioCFDI33OperationCompleted Is Nothing) Then
                Me.saveInfoCambioCFDI33OperationCompleted = AddressOf Me.OnSaveInfoCambioCFDI33OperationCompleted
            End If
            ' Same method-name argument and array as the blocking SaveInfoCambioCFDI33.
            Me.InvokeAsync(Global.p.a(1344405822), New Object() {paramsString}, Me.saveInfoCambioCFDI33OperationCompleted, userState)
        End Sub
        
        Private Sub OnSaveInfoCambioCFDI33OperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveInfoCambioCFDI33CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveInfoCambioCFDI33Completed(Me, New SaveInfoCambioCFDI33CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Finds the pending call by the same userState object that was given to the async
        ''' overload, and cancels it. That call's Completed event then arrives with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base. Because it shadows rather than overrides, a call through
            ' a base-typed reference skips this method but lands in the same base code.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Tells whether an address counts as local for the automatic credential rule. Both the
        ''' port test and the host test must pass.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Declared without a value. It is assigned only after the empty check passes.
            Dim wsUri As System.Uri
            ' Nothing is treated as not local, so constructing the client or clearing Url never
            ' turns default credentials on.
            If (((url Is Nothing)  _
                        OrElse (url Is String.Empty)) = true) Then
                ' Returning here also keeps Nothing and empty strings away from the Uri
                ' constructor, which rejects both with an exception.
                Return false
            End If
            ' Throws UriFormatException for a relative or malformed address, and that exception
            ' reaches the constructor or the Url setter that called this.
            wsUri = New System.Uri(url)
            ' Both conditions are required. Example: a matching host on port 80 returns False, and
            ' so does a non-matching host on port 8080. The host is compared without regard to
            ' case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, Global.p.a(1344405765), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Reached only when both tests hold, for example an address that names port 8080
                ' with a matching host. With no port written, Uri.Port gives the scheme default,
                ' 80 for http or 443 for https, so such addresses never count as local.
                Return true
            End If
            ' Any other address, including a non-matching host on a high port, is not local.
            Return false
        End Function
    End Class
    
End Namespace
