Imports System.Net.Sockets
Imports System.Text

Namespace BusinessLayer
''' <summary>
''' Every call opens its own connection, sends the whole message and closes it after reading.
''' </summary>
Public Class CLS_Sockets
    ''' <summary>
    ''' Returns a string with information from an specific server
    ''' </summary>
    ''' <param name="server">Server's name</param>
    ''' <param name="Port">Port</param>
    ''' <param name="Message">Tramite identify</param>
    ''' <returns>String</returns>
    Public Shared Function SimpleMessage(ByVal server As String, ByVal Port As Integer, ByVal Message As String) As String
        ' If the server closes without sending anything, the result is an empty string.
        Dim returnMessage As String = String.Empty
        Try
            Using client As TcpClient = New TcpClient(server, Port)
                ' ASCII encoding turns characters outside 0–127 into '?', both here and when
                ' decoding the reply.
                Dim data As [Byte]() = Encoding.ASCII.GetBytes(Message)
                ' Get a client stream for reading and writing.
                Dim stream As NetworkStream = client.GetStream()
                ' Send the message to the connected TcpServer. 
                stream.Write(data, 0, data.Length)
                Console.WriteLine(p.a(273220300), Message)

                ' Receive the TcpServer.response.
                ' Buffer to store the response bytes.
                data = New [Byte](256) {}
                ' String to store the response ASCII representation.
                Dim responseData As [String] = String.Empty
                ' Read the first batch of the TcpServer response bytes.
                Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                ' Only one Read is made, so the reply is whatever arrived first, at most 257 bytes
                ' (the buffer's upper bound is 256). Anything later is left unread.
                responseData = Encoding.ASCII.GetString(data, 0, bytes)
                Console.WriteLine(p.a(273220284), responseData)
                stream.Close()
                client.Close()
                returnMessage = responseData
            End Using
        Catch e As ArgumentNullException
            ' A null server name from the TcpClient constructor lands here. The original exception
            ' is kept as the inner exception.
            Throw New Exception(p.a(273220264), e)
        Catch e As SocketException
            Console.WriteLine(p.a(273220233), e)
            ' Callers get a plain Exception carrying only the message. The SocketException itself
            ' is logged but not attached.
            Throw New Exception(e.Message)
        End Try
        Return returnMessage
    End Function
    ''' <summary>
    ''' Returns a string with information from an specific server
    ''' </summary>
    ''' <param name="server">Server's name</param>
    ''' <param name="Port">Port</param>
    ''' <param name="TimeOut">Limit of time the server has to response.</param>
    ''' <param name="Message">Tramite identify</param>
    ''' <returns></returns>
    Public Shared Function SimpleMessage(ByVal server As String, ByVal Port As Integer, ByVal TimeOut As Integer, ByVal Message As String) As String
        Dim returnMessage As String = String.Empty
        Try
            Using client As TcpClient = New TcpClient(server, Port)
                Dim data As [Byte]() = Encoding.ASCII.GetBytes(Message)
                ' Get a client stream for reading and writing.
                Dim stream As NetworkStream = client.GetStream()
                ' Send the message to the connected TcpServer. 
                stream.Write(data, 0, data.Length)
                Console.WriteLine(p.a(273220300), Message)

                ' Receive the TcpServer.response.
                ' Buffer to store the response bytes.
                data = New [Byte](256) {}
                ' String to store the response ASCII representation.
                Dim responseData As [String] = String.Empty
                ' This is set after the request is written, so it limits only the wait for the
                ' reply.
                client.ReceiveTimeout = TimeOut
                ' Read the first batch of the TcpServer response bytes.
                Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                responseData = Encoding.ASCII.GetString(data, 0, bytes)
                Console.WriteLine(p.a(273220284), responseData)
                stream.Close()
                client.Close()
                returnMessage = responseData
            End Using
        Catch e As ArgumentNullException
            Throw New Exception(p.a(273220264), e)
        Catch e As SocketException
            Console.WriteLine(p.a(273220233), e)
            Throw New Exception(e.Message)
        End Try
        Return returnMessage
    End Function
    ''' <summary>
    ''' Returns a string with information from an specific server
    ''' </summary>
    ''' <param name="server">Server's name</param>
    ''' <param name="Port">Port</param>
    ''' <param name="TimeOut">Limit of time the server has to response.</param>
    ''' <param name="Message">Tramite identify</param>
    ''' <returns></returns>
    Public Shared Function MultipleMessage(ByVal server As String, ByVal Port As Integer, ByVal TimeOut As Integer, ByVal Message As String) As String
        Dim returnMessage As String = String.Empty
        Try
            Using client As TcpClient = New TcpClient(server, Port)
                Dim data As [Byte]() = Encoding.ASCII.GetBytes(Message)
                ' Get a client stream for reading and writing.
                Dim stream As NetworkStream = client.GetStream()
                ' Send the message to the connected TcpServer. 
                stream.Write(data, 0, data.Length)
                Console.WriteLine(p.a(273220300), Message)

                ' Receive the TcpServer.response.
                ' Buffer to store the response bytes.
                data = New [Byte](256) {}
                ' String to store the response ASCII representation.
                Dim responseData As [String] = String.Empty
                ' The timeout is in milliseconds and limits each Read separately. Zero means wait
                ' indefinitely.
                client.ReceiveTimeout = TimeOut
                Dim allResponseData As [String] = String.Empty
                ' Batches are joined until a batch ends with the terminator or the server closes.
                ' There is no size limit on the joined text.
                Do
                    Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                    ' Zero bytes means the server closed the connection, and whatever has been
                    ' collected so far is returned.
                    If bytes = 0 Then
                        Exit Do
                    End If
                    responseData = Encoding.ASCII.GetString(data, 0, bytes)
                    allResponseData += responseData
                    ' bytes is at least 1 here, so Substring always has a character to read. Only
                    ' the last character of each batch is tested, so a terminator followed by more
                    ' bytes in the same batch does not end the loop.
                    If responseData.Substring(responseData.Length - 1, 1) = p.a(273219948) Then
                        Exit Do
                    End If
                Loop
                Console.WriteLine(p.a(273220284), allResponseData)
                stream.Close()
                client.Close()
                returnMessage = allResponseData
            End Using
        Catch e As ArgumentNullException
            Throw New Exception(p.a(273220264), e)
        Catch e As SocketException
            Console.WriteLine(p.a(273220233), e)
            Throw New Exception(e.Message)
        End Try
        Return returnMessage
    End Function
End Class
End Namespace
