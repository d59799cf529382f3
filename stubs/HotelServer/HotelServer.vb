' Hotel server stand-in: a plain replacement for the hotel's property-management server that EVRERA
' BusinessLayer/CLS_Sockets (SimpleMessage, MultipleMessage) talks to for CRM CLS_HotelBAL, which cannot be had here.
' It does no more than that client needs:
' - it listens on 127.0.0.1:<port>; each connection carries ASCII frames, each ended by its Chr(20) pair (the
'   handshake Chr(15) & Chr(20) of VerifyConnection, the TabEst/TabCia records of ReplicateCompany, which end with
'   Chr(20) & Chr(20)), whatever the reads: one read may hold several frames, a frame may span several reads;
' - it writes every frame, as received, to <folder>/frame-NNNN.txt;
' - it answers every frame with the acknowledgement the client expects, Chr(21) & Chr(20), and keeps the
'   connection open until the client closes it.
' It does not check the frames' CRC and sends no other reply. MultipleMessage's own end-of-reply character is a
' hidden string in the client, so this stand-in does not try to match it.
' Usage: mono HotelServer.exe <port> <folder>

Module HotelServer
    Private Const FrameEnd As Byte = 20
    Private Const Enquiry As Byte = 15
    Private ReadOnly Acknowledge As Byte() = {21, 20}

    Private _folder As String
    Private _count As Integer

    Sub Main(args As String())
        Dim port As Integer = CInt(args(0))
        _folder = args(1)
        Directory.CreateDirectory(_folder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Hotel server stand-in on 127.0.0.1:{0}, frames in {1}", port, _folder)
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
                Dim buffer(1023) As Byte
                Dim frame As New List(Of Byte)
                Do
                    Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                    If count = 0 Then Exit Do
                    frame.AddRange(buffer.Take(count))
                    ' One read may hold several frames, and a frame may span reads: each ends with its Chr(20) pair
                    ' (a record closes its body and then itself; the handshake is Chr(15) & Chr(20)). Every frame is
                    ' stored, then each is answered.
                    Dim start As Integer = 0
                    Dim answers As New List(Of Byte)
                    For i As Integer = 0 To frame.Count - 1
                        If frame(i) = FrameEnd AndAlso i > start AndAlso (frame(i - 1) = FrameEnd OrElse frame(i - 1) = Enquiry) Then
                            Dim number As Integer = Interlocked.Increment(_count)
                            File.WriteAllBytes(Path.Combine(_folder, String.Format("frame-{0:0000}.txt", number)), frame.GetRange(start, i + 1 - start).ToArray())
                            answers.AddRange(Acknowledge)
                            start = i + 1
                        End If
                    Next
                    frame.RemoveRange(0, start)
                    If answers.Count > 0 Then stream.Write(answers.ToArray(), 0, answers.Count)
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("Hotel server stand-in: {0}", ex.Message)
        End Try
    End Sub
End Module
