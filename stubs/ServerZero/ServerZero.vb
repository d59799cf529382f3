' ServerZero stand-in: a plain replacement for the ServerZero server that EVRERA BusinessLayer/CLS_ServerZeroClient
' talks to (through TcpSocket.CLS_Client), which cannot be had here. It does no more than that client needs:
' - it listens on 127.0.0.1:<port> and reads one JSON envelope {Type, Key, Data} per line (UTF-8, ended by LF);
' - it appends every line it receives to <folder>/received.log (REGISTER_APPLICATION, REQUEST, RESPONSE);
' - it answers each REQUEST with a RESPONSE envelope whose Data is the JSON of a Response tied to the
'   request's Id (RequestId) with OK = True. Nothing else is answered or routed.
' Usage: mono ServerZero.exe <port> <folder>
Imports System.Web.Script.Serialization

Module ServerZero
    ' Envelope types, numbered as CLS_ServerZeroClient.eMessageType.
    Private Const REQUEST As Integer = 0
    Private Const RESPONSE As Integer = 1

    Private _folder As String
    Private ReadOnly _lock As New Object

    Sub Main(args As String())
        Dim port As Integer = CInt(args(0))
        _folder = args(1)
        Directory.CreateDirectory(_folder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("ServerZero stand-in on 127.0.0.1:{0}, log in {1}", port, _folder)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, New UTF8Encoding(False))
                Dim line As String = reader.ReadLine()
                Do While line IsNot Nothing
                    If line.Length > 0 Then
                        SyncLock _lock
                            File.AppendAllText(Path.Combine(_folder, "received.log"), line & vbLf)
                        End SyncLock
                        Dim reply As String = Answer(line)
                        If reply IsNot Nothing Then
                            Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply & vbLf)
                            stream.Write(bytes, 0, bytes.Length)
                        End If
                    End If
                    line = reader.ReadLine()
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("ServerZero stand-in: {0}", ex.Message)
        End Try
    End Sub

    Private Function Answer(line As String) As String
        Dim json As New JavaScriptSerializer()
        Dim envelope = json.Deserialize(Of Dictionary(Of String, Object))(line)
        If CInt(envelope("Type")) <> REQUEST Then Return Nothing
        ' Data holds the request serialized on its own (the client serializes twice).
        Dim received = json.Deserialize(Of Dictionary(Of String, Object))(CStr(envelope("Data")))
        Dim answered As New Dictionary(Of String, Object) From {
            {"Id", Guid.NewGuid().ToString()}, {"RequestId", received("Id")}, {"OK", True}}
        Return json.Serialize(New Dictionary(Of String, Object) From {
            {"Type", RESPONSE}, {"Key", envelope("Key")}, {"Data", json.Serialize(answered)}})
    End Function
End Module
