' Stores and retrieves file attachments through the data-layer CLS_FileAttach, addressing records
' either by their own Id or by a ProgramSec and IdSec pair. Most methods pass straight through to
' objDao. The logic added here is choosing between insert and update in Save, reading a local file
' into bytes in UploadFileData, and writing stored bytes to disk in DownloadFileData.
' UploadFileData ends by calling Save, and DownloadFileData fetches bytes through GetFileData, so
' every database call goes through the one objDao instance. Failures in Save, DownloadFileData and
' UpdateTempCrystal are printed to the console and then rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.IO

Namespace eBook.BusinessLayer
    Public Class CLS_FileAttach

        ''' <summary>
        ''' One DAO per wrapper instance. ConnectionString reads and writes this DAO's value, so a
        ''' value set there applies to every later call on the same instance.
        ''' </summary>
        Private objDao As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_FileAttach = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_FileAttach()

        Public Property ConnectionString() As String
            Get
                Return objDao.ConnectionString
            End Get
            Set(ByVal Value As String)
                objDao.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Retrieve a record, optionally with the data file
        ''' </summary>
        ''' <param name="ProgramSec"></param>
        ''' <param name="SectionId"></param>
        ''' <returns>object containing the file attach info</returns>
        ''' <remarks></remarks>

        Public Function GetFileAttach(ProgramSec As String, SectionId As Integer, IncludeFileData As Boolean) As CLS_FileAttachInfo
            Return objDao.GetFileAttach(ProgramSec, SectionId, IncludeFileData)
        End Function


        Public Function GetFileAttach(Id As Integer, IncludeFileData As Boolean) As CLS_FileAttachInfo
            Return objDao.GetFileAttach(Id, IncludeFileData)
        End Function

        Public Function GetFileData(Id As Integer) As Byte()
            Return objDao.GetFileData(Id)
        End Function

        Public Function GetFileData(ProgramSec As String, IdSec As Integer) As Byte()
            Return objDao.GetFileData(ProgramSec, IdSec)
        End Function

        ''' <summary>
        ''' An Id above zero is treated as an existing record: it is updated and its own Id is
        ''' returned. An Id of zero or below is inserted, and Insert's result is returned. Example:
        ''' Id 12 calls Update and returns 12, while Id 0 calls Insert.
        ''' </summary>
        Public Function Save(ByVal FileAttachInfo As CLS_FileAttachInfo) As Integer
            Try
                With FileAttachInfo
                    If .Id > 0 Then
                        objDao.Update(FileAttachInfo)
                        Return .Id
                    Else
                        Return objDao.Insert(FileAttachInfo)
                    End If
                End With
            Catch ex As Exception
                ' The formatted message is printed, and the original exception object is then
                ' thrown again to the caller.
                Dim Msg As String = String.Format(p.a(1344462314), ex.Message)
                Console.WriteLine(Msg)
                Throw ex
            End Try
        End Function

        Public Sub Delete(Id As Integer)
            objDao.Delete(Id)
        End Sub

        ''' <summary>
        ''' Returns the full output path. The file name is appended to the adjusted Path by plain
        ''' concatenation, with no separator added here.
        ''' </summary>
        Public Function DownloadFileData(FileAttachInfo As CLS_FileAttachInfo, Path As String) As String
            Dim FileName As String = String.Empty
            Dim OutputFileName As String = String.Empty

            Try
                ' A Path that is Nothing, empty or only whitespace goes to the exception in the
                ' outer Else branch. That exception passes through this method's own Catch, so it
                ' is printed before being rethrown.
                If Path IsNot Nothing AndAlso Path.Trim() <> String.Empty Then
                    Path = PROCNASA.Funciones.mod_path_(Path)
                    'check if file info has name
                    If Not String.IsNullOrEmpty(FileAttachInfo.FileName) Then
                        ' A missing target folder is created, so the write below does not fail
                        ' just because the folder does not exist yet.
                        If Not Directory.Exists(Path) Then
                            Directory.CreateDirectory(Path)
                        End If
                        OutputFileName = Path + FileAttachInfo.FileName
                        Dim DownloadFile As New FileInfo(OutputFileName)
                        If FileAttachInfo.FileData Is Nothing OrElse Not (FileAttachInfo.FileData.Length > 0) Then
                            FileAttachInfo.FileData = GetFileData(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec)
                        End If
                        ' If no file exists at the target, fresh bytes are fetched and written
                        ' when they are not Nothing. If a file exists but its length differs from
                        ' FileSize, bytes are fetched and written only when non-empty. If the
                        ' lengths match, the existing file is kept. Example: FileSize 2048 with a
                        ' 1024-byte file on disk means the file is rewritten.
                        If Not DownloadFile.Exists Then
                            FileAttachInfo.FileData = GetFileData(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec)
                            If FileAttachInfo.FileData IsNot Nothing Then
                                CLS_FileAccess.WriteFile(OutputFileName, FileAttachInfo.FileData)
                            End If
                        ElseIf DownloadFile.Length <> FileAttachInfo.FileSize Then
                            FileAttachInfo.FileData = GetFileData(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec)
                            If FileAttachInfo.FileData IsNot Nothing AndAlso FileAttachInfo.FileData.Length > 0 Then
                                CLS_FileAccess.WriteFile(OutputFileName, FileAttachInfo.FileData)
                            End If
                        End If


                        ' The path is returned even when nothing was written, for instance when
                        ' the fetched data was Nothing.
                        Return OutputFileName
                    Else
                        Throw New Exception(p.a(1344462325)) '"File name cannot be empty"
                    End If
                Else
                    Throw New Exception(p.a(1344462241)) '"Please specify a valid Path"
                End If
            Catch ex As Exception
                Dim Msg As String = p.a(1344462185) & ex.Message
                Console.WriteLine(Msg)
                Throw ex
            End Try
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return objDao.GetSimpleHelpTable()
        End Function
        ''' <summary>
        ''' Reads the whole file into memory, enforces the size limit, fills FileName, FileData and
        ''' ContentType, and then saves through Save. Save inserts or updates depending on
        ''' FileAttachInfo.Id. FileSize is not set here.
        ''' </summary>
        Public Function UploadFileData(FileAttachInfo As CLS_FileAttachInfo, FileFullName As String) As Integer
            Try
                Dim UploadedFile As New FileInfo(FileFullName)
                If UploadedFile.Exists Then
                    Using Arch As FileStream = New FileStream(UploadedFile.FullName, FileMode.Open, FileAccess.Read)
                        Dim FileData() As Byte = New Byte(CInt(Arch.Length) - 1) {}
                        Arch.Read(FileData, 0, CInt(Arch.Length))

                        'Checks the range
                        If Arch.Length > 10485760 Then  'from 0 to 10Mb
                            Throw New Exception(p.a(1344462145)) '"File size out of range"
                        End If

                        With FileAttachInfo
                            .FileName = UploadedFile.Name
                            .FileData = FileData
                            ' FileInfo.Extension includes the leading dot, so "report.pdf" stores
                            ' ".pdf" as the content type.
                            .ContentType = UploadedFile.Extension
                        End With

                        Arch.Close()
                    End Using

                    ' Called after the Using block, so the file stream is already closed when the
                    ' database save runs.
                    Return Save(FileAttachInfo)
                Else
                    Throw New Exception(p.a(1344462140)) '"File  not exists or not accessible"
                End If
            Catch ex As Exception
                ' Unlike Save and DownloadFileData, this path rethrows without printing anything.
                Throw ex
            End Try
        End Function

        Public Function FindBy(ByVal FileAttach As CLS_FileAttachInfo, IncludeFile As Boolean) As List(Of CLS_FileAttachInfo)
            Return objDao.FindBy(FileAttach, IncludeFile)
        End Function

        Public Function SimpleHelpFindBy(ByVal FileAttach As CLS_FileAttachInfo) As List(Of CLS_FileAttachInfo)
            Return objDao.SimpleHelpFindBy(FileAttach)
        End Function

        Public Function UpdateTempCrystal(idEf_TemCrystal As Integer, filedata() As Byte) As Integer
            Try
                ' Forwards the id and bytes to the DAO's UpdatedbEf_TempCrystal and returns its
                ' integer result unchanged.
                Dim ret = objDao.UpdatedbEf_TempCrystal(idEf_TemCrystal, filedata)
                Return ret
            Catch ex As Exception
                Dim Msg As String = String.Format(p.a(1344462568), ex.Message)
                Console.WriteLine(Msg)
                Throw ex
            End Try
        End Function

    End Class

End Namespace
