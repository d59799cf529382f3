' Local file helpers for writing, reading, loading into byte arrays and moving files. WriteFile,
' WriteTextFile and ReadTextFile share one retry pattern: up to three attempts with a one-second
' pause between them. The third failure is rethrown to an outer handler that logs it to the
' console. The byte-array loaders read a whole file or stream into one array sized from its
' length. The two MoveToDirectory overloads differ only in whether the file keeps its own name.
Imports System
Imports System.IO
Imports System.Threading

Namespace BusinessLayer
Public Class CLS_FileAccess
    ''' <summary>
    ''' Invalid input (a null or blank path, or null or empty data) is thrown inside the retry loop.
    ''' It is therefore retried as well and only fails after about two seconds of pauses.
    ''' </summary>
    Public Shared Function WriteFile(ByVal FileFullName As String, ByVal Data() As Byte) As Boolean
        Try
            Dim x As Integer = 0
            While x < 3
                Try

                    If FileFullName IsNot Nothing AndAlso FileFullName.Trim() <> String.Empty AndAlso Data IsNot Nothing AndAlso Data.Length > 0 Then
                        Using FileStream As FileStream = New FileStream(FileFullName, FileMode.Create, FileAccess.Write)
                            FileStream.Write(Data, 0, Data.Length)
                            FileStream.Close()
                        End Using
                        Return True
                    Else
                        Throw New Exception("Main Properties not set.")
                    End If
                Catch ex As Exception
                    x += 1
                    If x < 3 Then
                        Thread.Sleep(1000)
                    Else
                        Throw ex
                    End If
                End Try
            End While
        Catch ex As Exception
            Console.WriteLine(String.Format("Exception WriteFile(). Exception message: {0}", ex.Message))
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Reads from the stream's current position up to Length bytes, so the stream must support
    ''' Length, and a length above Int32.MaxValue makes Convert.ToInt32 throw. Stopping on a
    ''' zero-byte read leaves the rest of the array zero-filled. The stream is closed here, so the
    ''' caller cannot use it afterwards.
    ''' </summary>
    Public Shared Function GetStreamAsByteArray(ByVal stream As System.IO.Stream) As Byte()

        Dim streamLength As Integer = Convert.ToInt32(stream.Length)
        Dim fileData As Byte() = New Byte(streamLength - 1) {}

        ' Read the file into a byte array
        Dim offset As Integer = 0
        While offset < streamLength
            Dim bytesRead As Integer = stream.Read(fileData, offset, streamLength - offset)
            If bytesRead = 0 Then Exit While
            offset += bytesRead
        End While
        stream.Close()

        Return fileData
    End Function

    ''' <summary>
    ''' StreamWriter(FileName) creates or overwrites the file. Two failed attempts are retried, and
    ''' the third is thrown with a message that includes the file name.
    ''' </summary>
    Public Shared Function WriteTextFile(ByVal FileName As String, ByVal TextContent As String) As Boolean
        Try
            Dim x As Integer = 0
            While x < 3
                Try
                    Using sw As StreamWriter = New StreamWriter(FileName)
                        sw.Write(TextContent)
                    End Using

                    Return True
                Catch ex As Exception
                    x += 1
                    If x < 3 Then
                        Thread.Sleep(1000)
                    Else
                        Throw ex
                    End If
                End Try
            End While
        Catch ex As Exception
            Dim message As String = String.Format("Exception WriteTextFile.{0}.File:{1}", ex.Message, FileName)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function


    ''' <summary>
    ''' A missing file counts as a failed attempt, so it is checked three times, a second apart,
    ''' before the call fails. Exit While leaves the loop after the first successful read.
    ''' </summary>
    Public Shared Function ReadTextFile(ByVal FileName As String) As String

        Dim strContent As String = Nothing
        Try


            Dim x As Integer = 0
            While x < 3
                Try
                    If Not String.IsNullOrEmpty(FileName) AndAlso IO.File.Exists(FileName) Then
                        'Pass the file path and the file name to the StreamReader constructor.
                        Using sr As StreamReader = New StreamReader(FileName)
                            'Read the whole text.
                            strContent = sr.ReadToEnd()
                        End Using

                    Else
                        Throw New Exception("Main Properties not set or file does not exist.")
                    End If
                    Exit While
                Catch ex As Exception
                    x += 1
                    If x < 3 Then
                        Thread.Sleep(1000)
                    Else
                        Throw ex
                    End If
                End Try
            End While
        Catch ex As Exception
            Dim message As String = String.Format("Main Properties not set. Exception message readTextFile(): {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return strContent
    End Function

    Public Shared Function GetFileAsByteArray(ByVal FileName As String) As Byte()

        Dim file As FileStream
        Try
            Dim bytesRet As Byte() = Nothing
            ' FileShare.Read lets other readers open the file while it is being loaded. CInt on
            ' the length overflows for files of 2 GB or more.
            file = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)

            Using (file)
                bytesRet = New Byte(CInt(file.Length) - 1) {}
                file.Read(bytesRet, 0, bytesRet.Length)
                file.Close()
            End Using
            Return bytesRet

        Catch ex As Exception
            Dim message As String = String.Format("Exception reading file as Byte Array. Exception message: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function
    ''' <summary>
    ''' Moves FilePath into TargetDirectory under its own name, creating the directory and replacing
    ''' any file already there: "C:\in\a.xml" moved to "C:\done" ends up as "C:\done\a.xml". When
    ''' the directory is empty or the source is missing, the function returns False by falling
    ''' through.
    ''' </summary>
    Public Shared Function MoveToDirectory(ByVal FilePath As String, ByVal TargetDirectory As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso IO.File.Exists(FilePath) Then

                Dim fileInfo As FileInfo = New FileInfo(FilePath)

                If Not IO.Directory.Exists(TargetDirectory) Then
                    IO.Directory.CreateDirectory(TargetDirectory)
                End If

                Dim TargetPath As String = Path.Combine(TargetDirectory, fileInfo.Name)

                ' Identical paths skip the delete and the move; otherwise the delete would remove
                ' the source itself. The comparison is on the path strings as given and is
                ' case-sensitive.
                If String.Compare(FilePath, TargetPath) <> 0 Then

                    If IO.File.Exists(TargetPath) Then
                        IO.File.Delete(TargetPath)
                    End If

                    IO.File.Move(FilePath, TargetPath)

                End If

                Return True
            End If
        Catch ex As Exception

            Dim message As String = String.Format("Exception Moving File To ProcessDirectory. Exception Message: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, except the file is stored under TargetName instead of its own
    ''' name.
    ''' </summary>
    Public Shared Function MoveToDirectory(ByVal FilePath As String, ByVal TargetDirectory As String, ByVal TargetName As String) As Boolean
        Try
            Dim TargetPath As String
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso IO.File.Exists(FilePath) Then

                Dim fileInfo As FileInfo = New FileInfo(FilePath)

                If Not IO.Directory.Exists(TargetDirectory) Then
                    IO.Directory.CreateDirectory(TargetDirectory)
                End If

                TargetPath = Path.Combine(TargetDirectory, TargetName)

                If String.Compare(FilePath, TargetPath) <> 0 Then

                    If IO.File.Exists(TargetPath) Then
                        IO.File.Delete(TargetPath)
                    End If

                    IO.File.Move(FilePath, TargetPath)

                End If

                Return True
            End If
        Catch ex As Exception

            Dim message As String = String.Format("Exception Moving File To ProcessDirectory. Exception Message: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function


End Class
End Namespace
