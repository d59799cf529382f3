' Wraps FtpWebRequest calls on an FTP server: deleting files, checking whether a file or folder
' exists, creating folders, uploading and downloading. Each shared method builds one request from
' a full ftp URI plus an optional user name and password, and no state is kept between calls. The
' three upload methods share the same 2048-byte copy loop from a local FileStream into the request
' stream. They differ only in how the remote name is chosen: UploadFileUsingFTP probes with
' FileExist until it finds a free numbered name, while the other two write to the name they are
' given. CreateFolder checks FolderExist before MakeDirectory, and CreateFolderFast goes straight
' to MakeDirectory. Apart from FileExist and FolderExist, failures are written to the console and
' rethrown as a plain Exception carrying the message.
Imports System.IO
Imports System.Net

Namespace BusinessLayer
Public Class CLS_FTP

    ''' <summary>
    ''' Sends a DeleteFile request for the exact path given; GetResponse throws if the server
    ''' refuses, for example for a missing file, and that error is wrapped and rethrown.
    ''' </summary>
    Public Shared Sub DeleteFile(ByVal CompleteFTPPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
        Try
            Dim ftp_Request As FtpWebRequest = CType(WebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)

            ftp_Request.Credentials = New System.Net.NetworkCredential(UName, PWD)
            ftp_Request.Method = WebRequestMethods.Ftp.DeleteFile
            ' UsePassive = False selects active-mode FTP for this request.
            ftp_Request.UsePassive = False


            Dim ftp_Response As FtpWebResponse = CType(ftp_Request.GetResponse(), FtpWebResponse)

            ftp_Response.Close()

            Return
        Catch ex As Exception
            ' The wrapping keeps only the message text, so callers always receive a plain
            ' Exception whatever the original exception type was.
            Dim message As String = String.Format("Exception DeleteFile(). Exception message: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

    End Sub
    ''' <summary>
    ''' Any failure gives False, whether it is a malformed URI, rejected credentials, a network
    ''' error or a missing file; only a successful GetFileSize response yields True.
    ''' </summary>
    Public Shared Function FileExist(ByVal FtpFilePath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        Try
            Dim ftpRequest As FtpWebRequest = CType(WebRequest.Create(New Uri(FtpFilePath)), FtpWebRequest)
            ftpRequest.Credentials = New NetworkCredential(UName, PWD)
            ftpRequest.Method = WebRequestMethods.Ftp.GetFileSize
            ftpRequest.UsePassive = False

            Dim response As FtpWebResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)
            response.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gives True only when a ListDirectory on dir gets a response, and a failing response gives
    ''' False. Errors before the request is sent, such as a malformed URI, reach the outer handler
    ''' and are rethrown.
    ''' </summary>
    Public Shared Function FolderExist(ByVal dir As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
        Dim res As Boolean = False
        Try

            Dim ftp_Request = CType(WebRequest.Create(New Uri(dir)), FtpWebRequest)

            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ftp_Request.Method = WebRequestMethods.Ftp.ListDirectory

            'user binary, set true if any file needs to be transfared in a binary format
            ftp_Request.UseBinary = True

            ftp_Request.UsePassive = False

            Dim ftp_Response As FtpWebResponse = Nothing
            Try
                ' The inner Try turns a failed GetResponse into False instead of letting it reach
                ' the outer handler that rethrows.
                ftp_Response = CType(ftp_Request.GetResponse(), FtpWebResponse)
                ftp_Response.Close()
                res = True
            Catch
                If ftp_Response IsNot Nothing Then
                    ftp_Response.Close()
                End If
                res = False
            End Try
        Catch ex As Exception
            Dim message As String = "Exception FolderExist(). Exception Message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return res
    End Function

    Public Shared Sub CreateFolder(ByVal Folder As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
        Try
            ' The local variable holds the negation of FolderExist, so it is True when the folder
            ' is missing. The early return below therefore fires when the folder already exists,
            ' and MakeDirectory is only sent for a folder that is not there.
            Dim FolderExist As Boolean = Not CLS_FTP.FolderExist(Folder, UName, PWD)

            If Not FolderExist Then
                Return
            End If

            Dim ftp_Request = CType(WebRequest.Create(New Uri(Folder)), FtpWebRequest)

            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ftp_Request.Method = WebRequestMethods.Ftp.MakeDirectory
            Dim ftp_Response As FtpWebResponse = CType(ftp_Request.GetResponse(), FtpWebResponse)
            ftp_Response.Close()

        Catch ex As Exception
            Dim message As String = "Exception CreateFolder(). Exception Message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Sub
    ''' <summary>
    ''' Skips the existence probe and saves one round trip. MakeDirectory on a folder that already
    ''' exists makes GetResponse throw, and that error is rethrown.
    ''' </summary>
    Public Shared Sub CreateFolderFast(ByVal Folder As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
        Try
            Dim ftp_Request As FtpWebRequest = CType(WebRequest.Create(New Uri(Folder)), FtpWebRequest)

            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ftp_Request.Method = WebRequestMethods.Ftp.MakeDirectory
            Dim ftp_Response As FtpWebResponse = CType(ftp_Request.GetResponse(), FtpWebResponse)
            ftp_Response.Close()

            Return
        Catch ex As Exception
            Dim message As String = "Exception CreateFolder(). Exception Message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Sub


    ''' <summary>
    ''' Uploads to FTPPath followed by FileName without overwriting, and returns the name actually
    ''' used. FTPPath is concatenated directly, so it must end with its separator for the file to
    ''' land inside that folder.
    ''' </summary>
    Public Shared Function UploadFileUsingFTP(ByVal FTPPath As String, ByVal FileName As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As String
        Dim ftp_Request As FtpWebRequest

        Dim ExtensionFile As String

        Dim fileName_Renamed As String = Nothing

        Try
            Dim fileInfo_Renamed As FileInfo = New FileInfo(CompleteLocalPath)

            ' The extension starts at the first dot, so "report.tar.gz" splits into "report" and
            ' ".tar.gz". For a name without a dot, IndexOf returns -1 and Substring throws, so the
            ' upload fails through the catch.
            ExtensionFile = FileName.Substring(FileName.IndexOf("."))
            FileName = FileName.Remove(FileName.IndexOf("."))

            ' On a clash a counter in parentheses is added until FileExist reports no file: with
            ' "a.txt" and "a(1).txt" present, the upload goes to "a(2).txt". Because FileExist
            ' returns False on any error, a failing probe also ends the search.
            If FileExist(FTPPath + FileName & ExtensionFile, UName, PWD) Then
                Dim Cont As Integer = 1 ' inicializamos el contador, para la primera vuelta tendra el valor 2
                fileName_Renamed = String.Format("{0}({1})", FileName, Cont)
                While FileExist(FTPPath + fileName_Renamed & ExtensionFile, UName, PWD)
                    Cont += 1 ' incrementamos el contador
                    fileName_Renamed = String.Format("{0}({1})", FileName, Cont)
                End While
                FileName = fileName_Renamed
            End If


            ftp_Request = CType(WebRequest.Create(New Uri(FTPPath + FileName & ExtensionFile)), FtpWebRequest)


            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ' KeepAlive = False closes the control connection after this request instead of
            ' keeping it for reuse.
            ftp_Request.KeepAlive = False
            ftp_Request.UsePassive = False

            ' Specify the command to be executed.
            ftp_Request.Method = WebRequestMethods.Ftp.UploadFile

            ' Specify the data transfer type.
            ftp_Request.UseBinary = True

            ' The exact local size is set before the request stream is opened.
            ftp_Request.ContentLength = fileInfo_Renamed.Length


            ' Copies in chunks of up to 2048 bytes until Read returns 0, so the whole file is
            ' never held in memory.
            Using fileStream_Renamed As FileStream = fileInfo_Renamed.OpenRead()
            Dim buff As Integer = 2048
            Dim buffer(buff) As Byte
            Dim contentLen As Integer

            Using ftpStream As Stream = ftp_Request.GetRequestStream()

            contentLen = fileStream_Renamed.Read(buffer, 0, buff)

            Do While contentLen <> 0
                ftpStream.Write(buffer, 0, contentLen)
                contentLen = fileStream_Renamed.Read(buffer, 0, buff)
            Loop
            fileStream_Renamed.Close()
            ftpStream.Close()
            End Using
            End Using
            ' Returns the possibly renumbered name with its extension, so the caller knows where
            ' the file landed.
            UploadFileUsingFTP = FileName & ExtensionFile
        Catch ex As Exception
            Dim message As String = "Exception uploding file on FTP server. Exception Message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try


    End Function
    ''' <summary>
    ''' Writes to FTPPath followed by TargetFile with no existence check, so an existing remote file
    ''' of that name is overwritten. The return value is the local file's name, not TargetFile.
    ''' </summary>
    Public Shared Function UploadFileUsingFTPToTargetFile(ByVal FTPPath As String, ByVal CompleteLocalPath As String, ByVal TargetFile As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As String
        Dim ftp_Request As FtpWebRequest

        Try
            Dim fileInfo_Renamed As FileInfo = New FileInfo(CompleteLocalPath)

            ftp_Request = CType(WebRequest.Create(New Uri(FTPPath + TargetFile)), FtpWebRequest)


            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ftp_Request.KeepAlive = False
            ftp_Request.UsePassive = False

            ' Specify the command to be executed.
            ftp_Request.Method = WebRequestMethods.Ftp.UploadFile

            ' Specify the data transfer type.
            ftp_Request.UseBinary = True

            ftp_Request.ContentLength = fileInfo_Renamed.Length


            Using fileStream_Renamed As FileStream = fileInfo_Renamed.OpenRead()
            Dim buff As Integer = 2048
            Dim buffer(buff) As Byte
            Dim contentLen As Integer

            Using ftpStream As Stream = ftp_Request.GetRequestStream()

            contentLen = fileStream_Renamed.Read(buffer, 0, buff)

            Do While contentLen <> 0
                ftpStream.Write(buffer, 0, contentLen)
                contentLen = fileStream_Renamed.Read(buffer, 0, buff)
            Loop
            fileStream_Renamed.Close()
            ftpStream.Close()
            End Using
            End Using
            UploadFileUsingFTPToTargetFile = fileInfo_Renamed.Name
        Catch ex As Exception
            Dim message As String = "Exception uploding file on FTP server. Exception Message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)

        End Try
    End Function
    ''' <summary>
    ''' Same upload to a complete remote path, with no renaming and no existence check; nothing is
    ''' returned.
    ''' </summary>
    Public Shared Sub ReplaceUploadFileUsingFTP(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
        Dim ftp_Request As FtpWebRequest
        Try


            Dim fileInfo_Renamed As FileInfo = New FileInfo(CompleteLocalPath)

            ftp_Request = CType(WebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)


            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ftp_Request.KeepAlive = False
            ftp_Request.UsePassive = False

            ' Specify the command to be executed.
            ftp_Request.Method = WebRequestMethods.Ftp.UploadFile

            ' Specify the data transfer type.
            ftp_Request.UseBinary = True

            ftp_Request.ContentLength = fileInfo_Renamed.Length


            Using fileStream_Renamed As FileStream = fileInfo_Renamed.OpenRead()
            Dim buff As Integer = 2048
            Dim buffer(buff) As Byte
            Dim contentLen As Integer

            Using ftpStream As Stream = ftp_Request.GetRequestStream()

            contentLen = fileStream_Renamed.Read(buffer, 0, buff)

            Do While contentLen <> 0
                ftpStream.Write(buffer, 0, contentLen)
                contentLen = fileStream_Renamed.Read(buffer, 0, buff)
            Loop
            fileStream_Renamed.Close()
            ftpStream.Close()
            End Using
            End Using
        Catch ex As Exception
            Dim message As String = "Exception CreateFolder(). Exception Message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the remote file into CompleteLocalPath, which FileMode.Create creates or truncates.
    ''' A failure part-way through the transfer leaves the part already written in that local file.
    ''' </summary>
    Public Shared Sub DownLoadFile(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
        Dim ftp_Request As FtpWebRequest
        Dim ftp_Response As FtpWebResponse = Nothing

        Dim ftpStream_Renamed As Stream = Nothing

        Dim fileStream_Renamed As FileStream = Nothing

        Try
            ftp_Request = CType(WebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)

            ftp_Request.Credentials = New NetworkCredential(UName, PWD)
            ftp_Request.Method = WebRequestMethods.Ftp.DownloadFile
            ftp_Request.KeepAlive = False
            ftp_Request.UseBinary = True
            ftp_Response = CType(ftp_Request.GetResponse(), FtpWebResponse)
            ftpStream_Renamed = ftp_Response.GetResponseStream()
            fileStream_Renamed = New FileStream(CompleteLocalPath, FileMode.Create)
            Dim buff As Byte() = New Byte(2047) {}
            ' Starts at 1 only so the loop is entered; the final pass reads 0 bytes, writes
            ' nothing and ends the loop.
            Dim contentLen As Integer = 1

            While contentLen <> 0
                contentLen = ftpStream_Renamed.Read(buff, 0, buff.Length)
                fileStream_Renamed.Write(buff, 0, contentLen)
            End While
            ftpStream_Renamed.Close()
            fileStream_Renamed.Flush()
            fileStream_Renamed.Close()
            ftpStream_Renamed.Close()
            ftp_Response.Close()
            ftp_Request = Nothing
        Catch ex As Exception
            Dim message As String = "Exception Download(). Exception message: " + ex.Message
            Console.WriteLine(message)
            Throw New Exception(message)
        Finally
            If fileStream_Renamed IsNot Nothing Then fileStream_Renamed.Close()
            If ftpStream_Renamed IsNot Nothing Then ftpStream_Renamed.Close()
            If ftp_Response IsNot Nothing Then ftp_Response.Close()
        End Try
    End Sub


End Class
End Namespace
