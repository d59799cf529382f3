Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace TcpSocket
    ''' <summary>
    ''' Cliente TCP del motor ServerZero. Cada mensaje viaja como una línea de texto UTF-8 terminada
    ''' en vbLf (los JSON que envía CLS_ServerZeroClient no llevan saltos de línea). Connect abre la
    ''' conexión en un hilo propio y, si no se puede o se pierde, lo vuelve a intentar cada
    ''' ReconnectionTime milisegundos hasta que se llama Disconnect. Los eventos se lanzan desde ese hilo.
    ''' </summary>
    Public Class CLS_Client
        Public Delegate Sub ServerConnection(sender As CLS_Client, e As ServerConnectionEventArgs)
        Public Delegate Sub ClientReceive(sender As CLS_Client, Data As String)

        ''' <summary>
        ''' Se lanza al conectar con el servidor y al perder la conexión (o al fallar el primer intento).
        ''' Un Disconnect pedido por la aplicación no lo lanza.
        ''' </summary>
        Public Event OnServerConnection As ServerConnection

        ''' <summary>
        ''' Se lanza por cada mensaje recibido del servidor.
        ''' </summary>
        Public Event OnReceive As ClientReceive

        Private ReadOnly _lock As New Object
        Private _stream As NetworkStream
        Private _tcp As TcpClient
        Private _stop As ManualResetEvent

        ''' <summary>
        ''' True mientras hay conexión abierta con el servidor.
        ''' </summary>
        Public ReadOnly Property Connecting As Boolean

        Public Sub Connect(HostName As String, Port As Integer, ReconnectionTime As Integer)
            Disconnect()
            Dim lStop As New ManualResetEvent(False)
            _stop = lStop
            Dim lThread As New Thread(Sub() Listen(HostName, Port, ReconnectionTime, lStop))
            lThread.IsBackground = True
            lThread.Start()
        End Sub

        Public Sub Disconnect()
            If _stop Is Nothing Then Return
            _stop.Set()
            SyncLock _lock
                If _tcp IsNot Nothing Then _tcp.Close()
            End SyncLock
        End Sub

        Public Sub Send(Data As String)
            SyncLock _lock
                If Not _Connecting Then Throw New Exception("No hay conexión con el servidor")
                Dim lBytes As Byte() = Encoding.UTF8.GetBytes(Data & vbLf)
                _stream.Write(lBytes, 0, lBytes.Length)
            End SyncLock
        End Sub

        Private Sub Listen(HostName As String, Port As Integer, ReconnectionTime As Integer, StopSignal As ManualResetEvent)
            Dim lReported As Boolean? = Nothing
            Do
                Dim lTcp As New TcpClient
                Dim lMessage As String
                Try
                    SyncLock _lock
                        If StopSignal.WaitOne(0) Then Exit Do
                        _tcp = lTcp
                    End SyncLock
                    lTcp.Connect(HostName, Port)
                    Dim lStream As NetworkStream = lTcp.GetStream()
                    SyncLock _lock
                        _stream = lStream
                        _Connecting = True
                    End SyncLock
                    lReported = True
                    RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = True, .Message = String.Format("Conectado a {0}:{1}", HostName, Port)})
                    Using lReader As New StreamReader(lStream, New UTF8Encoding(False))
                        Dim lLine As String = lReader.ReadLine()
                        Do While lLine IsNot Nothing
                            If lLine.Length > 0 Then RaiseEvent OnReceive(Me, lLine)
                            lLine = lReader.ReadLine()
                        Loop
                    End Using
                    lMessage = "El servidor cerró la conexión"
                Catch ex As Exception
                    lMessage = ex.Message
                End Try
                SyncLock _lock
                    _Connecting = False
                    _stream = Nothing
                    _tcp = Nothing
                    lTcp.Close()
                End SyncLock
                If StopSignal.WaitOne(0) Then Exit Do
                If Not lReported.HasValue OrElse lReported.Value Then
                    lReported = False
                    RaiseEvent OnServerConnection(Me, New ServerConnectionEventArgs With {.IsConnected = False, .Message = lMessage})
                End If
            Loop Until StopSignal.WaitOne(ReconnectionTime)
        End Sub

        Public Class ServerConnectionEventArgs
            Inherits EventArgs
            Public Property IsConnected As Boolean
            Public Property Message As String
        End Class
    End Class
End Namespace
