' Wraps a CLS_Client socket connection in a small JSON message protocol. Outgoing requests and
' responses are serialized and placed in a MessageType envelope whose Data holds the inner JSON,
' and the envelope is serialized again before sending. Incoming text takes the reverse path in
' lClientOnReceive, which reads the envelope Type and raises OnResquest, OnResponse or
' OnMonitoring with the decoded payload. Connection changes reported by CLS_Client drive
' OnStatusChange and OnServerZeroConnection, and a successful connection also sends a
' REGISTER_APPLICATION message carrying ClientInfo. The expected order is to construct with a
' valid Client_Info, subscribe to the events, then call Connect.
Imports LORVAVEX.EVRERA.TcpSocket

Namespace BusinessLayer
    Public Class CLS_ServerZeroClient
#Region "Eventos"
        ''' <summary>
        ''' Evento que se lanza cuando se recibe una solicitud desde el servidor
        ''' </summary>
        Public Event OnResquest As ServerZeroRequestHandler

        ''' <summary>
        ''' Evento que se lanza cuando se recibe una respuesta desde el servidor
        ''' </summary>
        Public Event OnResponse As ServerZeroResponseHandler

        ''' <summary>
        ''' Evento que se lanza cuando se detecta una conexión o una desconexión del servidor
        ''' </summary>
        Public Event OnServerZeroConnection As ServerConnectionHandler

        ''' <summary>
        ''' Evento que se lanza cuando hay una actualización del estado de monitoreo
        ''' </summary>
        Public Event OnMonitoring As ServerMonitoringHandler

        ''' <summary>
        ''' Evento que se lanza cuando hay una actualización del estado del cliente
        ''' </summary>
        Public Event OnStatusChange As StatusChangeHandler
#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Created with the instance and never reassigned in this class, so the IsNot Nothing
        ''' checks in Connect and Disconnect always pass; SendRequest and SendResponse use it
        ''' without a check.
        ''' </summary>
        Private _client As New CLS_Client()

        ''' <summary>
        ''' Devuelve la información del cliente
        ''' </summary>
        Public ReadOnly Property ClientInfo As Client_Info

        ''' <summary>
        ''' Devuelve un booleano indicando si la aplicación está conectada al motor estático
        ''' </summary>
        Public ReadOnly Property Connecting As Boolean
            Get
                ' Reports CLS_Client's own flag unchanged, since this class keeps no connection
                ' state of its own.
                Return _client.Connecting
            End Get
        End Property

#End Region

#Region "Declaraciones Públicas"
        ''' <summary>
        ''' Raises DESCONECTADO first so listeners start from a known state. CONECTADO or
        ''' ERROR_DE_CONEXION follows only when CLS_Client later reports a connection change.
        ''' ReconnectionTime is passed through as given and defaults to 1000.
        ''' </summary>
        Public Sub Connect(HostName As String, Port As Integer, Optional ReconnectionTime As Integer = 1000)
            OnStatusChanged(eStatus.DESCONECTADO)
            If _client IsNot Nothing Then
                _client.Connect(HostName, Port, ReconnectionTime)
            End If
        End Sub

        Public Sub Disconnect()
            If _client IsNot Nothing Then
                _client.Disconnect()
            End If
            ' Raised after the disconnect call, so listeners see DESCONECTADO even if the client
            ' was never connected.
            OnStatusChanged(eStatus.DESCONECTADO)
        End Sub

        Public Sub SendRequest(request As Request)
            If request Is Nothing Then
                ' A missing request is rejected before anything is serialized or sent.
                Throw New Exception(p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x60964A2"))
            End If

            ' The request is serialized into the envelope's Data, and then the whole envelope is
            ' serialized again, so the text on the wire is JSON holding a JSON string.
            ' lClientOnReceive undoes both steps on the receiving side.
            Dim lMessageType As New MessageType With {.Type = eMessageType.REQUEST, .Data = CLS_Json.SerializeObject(request)}
            Dim llMessageJSON As String = CLS_Json.SerializeObject(lMessageType)

            _client.Send(llMessageJSON)
        End Sub

        Public Sub SendResponse(response As Response)
            If response Is Nothing Then
                Throw New Exception(p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x60964A4"))
            End If

            ' Uses the same two-step wrapping as SendRequest, tagged RESPONSE so the receiver
            ' raises OnResponse. Building it with New Response(requestId) makes the reply carry
            ' the request's Id.
            Dim lMessageType As New MessageType With {.Type = eMessageType.RESPONSE, .Data = CLS_Json.SerializeObject(response)}
            Dim lMessageJSON As String = CLS_Json.SerializeObject(lMessageType)

            _client.Send(lMessageJSON)
        End Sub
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Id, Module and Name must be non-empty, and each failure throws its own exception;
        ''' Description, Alias and Monitorable are not checked. Handlers are attached here, so
        ''' connection and receive events from CLS_Client only reach an instance that passed
        ''' validation.
        ''' </summary>
        Public Sub New(ClientInfo As Client_Info)
            If ClientInfo Is Nothing Then
                Throw New Exception(p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x60964A5"))
            End If

            If String.IsNullOrEmpty(ClientInfo.Id) Then
                Throw New Exception(p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x609648C"))
            End If

            If String.IsNullOrEmpty(ClientInfo.Module) Then
                Throw New Exception(p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x60964C4"))
            End If

            If String.IsNullOrEmpty(ClientInfo.Name) Then
                Throw New Exception(p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x60964C5"))
            End If

            _ClientInfo = ClientInfo
            AddHandler _client.OnServerConnection, New CLS_Client.ServerConnection(AddressOf lClienteOnServerConnection)
            AddHandler _client.OnReceive, New CLS_Client.ClientReceive(AddressOf lClientOnReceive)

        End Sub
#End Region

#Region "Declaraciones Privadas"

        ''' <summary>
        ''' Este evento se activa cuando la aplicación recibe una señal que indica que
        ''' el puerto del motor estático está activo o inactivo.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="EventArgs"></param>
        Private Sub lClienteOnServerConnection(sender As CLS_Client, EventArgs As CLS_Client.ServerConnectionEventArgs)
            Try
                Dim lIsConnected As Boolean
                lIsConnected = EventArgs.IsConnected
                If lIsConnected Then
                    ' Status is raised before the registration is sent. If an OnStatusChange
                    ' handler throws, the Catch below swallows it, and neither the registration
                    ' nor OnServerZeroConnection happens.
                    OnStatusChanged(eStatus.CONECTADO)
                    'Register Client
                    Dim lMessageType As New MessageType With {.Type = eMessageType.REGISTER_APPLICATION, .Data = CLS_Json.SerializeObject(ClientInfo)}
                    ' Registration is sent each time CLS_Client reports a connection, so every
                    ' reconnect registers the same ClientInfo again.
                    _client.Send(CLS_Json.SerializeObject(lMessageType))
                Else
                    OnStatusChanged(eStatus.ERROR_DE_CONEXION)
                End If
                ' Raised for both outcomes, copying IsConnected and the client's message.
                RaiseEvent OnServerZeroConnection(New ConnectionStatus With {.IsConnected = EventArgs.IsConnected, .MessageResult = EventArgs.Message})
            Catch ex As Exception
                Console.WriteLine($"Error: {ex.Message}")
            End Try
        End Sub

        Private Sub lClientOnReceive(sender As CLS_Client, Data As String)
            Try
                ' If Data is not a MessageType envelope, lMessageType is Nothing and reading Type
                ' throws. The Catch then writes the message to the console, and the data is
                ' dropped.
                Dim lMessageType = TryCast(CLS_Json.DeserializeObject(Data, GetType(MessageType)), MessageType)
                Select Case lMessageType.Type
                    Case eMessageType.REQUEST
                        ' A payload that does not convert comes back as Nothing from TryCast and
                        ' is ignored without raising any event.
                        Dim lRequest = TryCast(CLS_Json.DeserializeObject(lMessageType.Data, GetType(Request)), Request)
                        If lRequest IsNot Nothing Then
                            RaiseEvent OnResquest(Me, lRequest)
                        End If
                    Case eMessageType.RESPONSE
                        Dim lResponse = TryCast(CLS_Json.DeserializeObject(lMessageType.Data, GetType(Response)), Response)
                        If lResponse IsNot Nothing Then
                            RaiseEvent OnResponse(Me, lResponse)
                        End If
                    Case eMessageType.MONITORING_STATUS
                        Dim lValue = TryCast(CLS_Json.DeserializeObject(lMessageType.Data, GetType(MonitoringStatus)), MonitoringStatus)
                        If lValue IsNot Nothing Then
                            ' For example, IsMonitoring True gives MONITOREANDO and False goes
                            ' back to CONECTADO. The status is raised before OnMonitoring.
                            OnStatusChanged(If(lValue.IsMonitoring, eStatus.MONITOREANDO, eStatus.CONECTADO))
                            RaiseEvent OnMonitoring(lValue)
                        End If
                    ' Registration messages that arrive are accepted without action, and any
                    ' unlisted Type passes through the Select silently.
                    Case eMessageType.REGISTER_APPLICATION
                        ' Do nothing.
                End Select
            Catch ex As Exception
                Console.WriteLine($"Error: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Every status change in this class is raised through this single point.
        ''' </summary>
        Private Sub OnStatusChanged(Status As eStatus)
            RaiseEvent OnStatusChange(Status)
        End Sub

#End Region

#Region "Clases Auxiliares"

        ''' <summary>
        ''' Payload of the REGISTER_APPLICATION message. The constructor requires Id, Module and
        ''' Name, and Monitorable defaults to True.
        ''' </summary>
        Public Class Client_Info
            Public Property Id As String
            Public Property [Module] As String
            Public Property Name As String
            Public Property Description As String
            Public Property [Alias] As String
            Public Property Monitorable As Boolean = True
        End Class

        Public Class MonitoringStatus
            Public Property IsMonitoring As Boolean
        End Class
#End Region

#Region "Requests & Responses"

        ''' <summary>
        ''' Each new Request gets a fresh GUID Id and a UTC creation time; a deserialized request
        ''' can overwrite both through the setters.
        ''' </summary>
        Public Class Request
            Public Sub New()
                Id = Guid.NewGuid.ToString()
                _RequestDate = DateTime.UtcNow
            End Sub
            Public Property Id As String
            Public Property ResquestType As eRequestType
            Public Property Description As String
            Public Property Data As String
            Public Property RequestDate As DateTime
                Set(value As DateTime)
                    ' SpecifyKind relabels the value as UTC without shifting it, so a local 10:00
                    ' is stored as 10:00 UTC rather than converted.
                    _RequestDate = DateTime.SpecifyKind(value, DateTimeKind.Utc)
                End Set
                Get
                    Return DateTime.SpecifyKind(_RequestDate, DateTimeKind.Utc)
                End Get
            End Property
            Private _RequestDate As DateTime
        End Class
        Public Class Response
            Public Sub New()
                Id = Guid.NewGuid.ToString()
                _ResponseDate = DateTime.UtcNow
            End Sub
            ''' <summary>
            ''' RequestId ties the reply to the Request whose Id the caller passes, while the
            ''' response still gets its own new Id.
            ''' </summary>
            Public Sub New(RequestId As String)
                Id = Guid.NewGuid.ToString()
                _ResponseDate = DateTime.UtcNow
                Me.RequestId = RequestId
            End Sub
            Public Property Id As String
            Public Property RequestId As String
            Public Property OK As Boolean
            Public Property Description As String
            Public Property Data As String
            Public Property ResponseDate As DateTime
                Set(value As DateTime)
                    _ResponseDate = DateTime.SpecifyKind(value, DateTimeKind.Utc)
                End Set
                Get
                    Return DateTime.SpecifyKind(_ResponseDate, DateTimeKind.Utc)
                End Get
            End Property
            Private _ResponseDate As DateTime
        End Class

        Public Enum eRequestType
            ESTATUS
            INICIAR_PROCESO
            DETENER_PROCESO
            CERRARSE
            GUARDAR_EN_BITACORA
            PROCESAR_VARIABLE
        End Enum

        ''' <summary>
        ''' The explicit value skips 2: DESCONECTADO is 0, CONECTADO 1, MONITOREANDO 3 and
        ''' ERROR_DE_CONEXION 4.
        ''' </summary>
        Public Enum eStatus
            DESCONECTADO
            CONECTADO
            MONITOREANDO = 3
            ERROR_DE_CONEXION
        End Enum

        Public Delegate Sub StatusChangeHandler(Status As eStatus)

#End Region

        Public Delegate Sub ServerZeroRequestHandler(sender As CLS_ServerZeroClient, e As Request)
        Public Delegate Sub ServerZeroResponseHandler(sender As CLS_ServerZeroClient, e As Response)
        Public Delegate Sub ServerConnectionHandler(e As ConnectionStatus)
        Public Delegate Sub ServerMonitoringHandler(e As MonitoringStatus)

        ''' <summary>
        ''' Holds a host, a port and an enabled flag, with Port defaulting to 3578 and Enabled to
        ''' False. HostName and Port match the parameters that Connect takes.
        ''' </summary>
        Public Class ConnectionInfo
            Public Property Enabled As Boolean = False
            Public Property HostName As String = p.GetString("Marta Ruiz", "24/10/2023", "04/06/2024", "0x60964ED")
            Public Property Port As Integer = 3578
        End Class

        ''' <summary>
        ''' Envelope for every message sent or received. Type decides how lClientOnReceive decodes
        ''' Data, which holds the payload as a JSON string.
        ''' </summary>
        Public Class MessageType
            Public Property Type As eMessageType
            Public Property Key As String
            Public Property Data As String
        End Class

        Public Enum eMessageType
            REQUEST
            RESPONSE
            REGISTER_APPLICATION
            MONITORING_STATUS
        End Enum

        ''' <summary>
        ''' Event argument built in lClienteOnServerConnection from CLS_Client's connection event
        ''' arguments.
        ''' </summary>
        Public Class ConnectionStatus
            Public Property IsConnected As Boolean
            Public Property MessageResult As String
        End Class

    End Class
End Namespace
