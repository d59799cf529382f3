' Manages files attached to one field of one record through CLS_FileFieldAttachmentDAO. Each
' attachment is identified by the four values BookId, SectionType, RowId and FieldName. Save and
' UploadFile choose between insert and update by asking GetFileName whether a name is already
' stored for that key: Nothing or empty means insert. Both validate first, through
' FileConfigurationIsValid and, in UploadFile, FieldConfigurationIsValid as well. These validators
' never return False: they throw at the first failed check and otherwise return True. Errors in
' Save and UploadFile are printed and rethrown as a new Exception carrying only the formatted
' message.
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
    Public Class CLS_FileFieldAttachmentBAL
        Private objDAO As CLS_FileFieldAttachmentDAO = New CLS_FileFieldAttachmentDAO()

        Public Property ConnectionString() As String
            Get
                Return objDAO.ConnectionString
            End Get
            Set(ByVal Value As String)
                objDAO.ConnectionString = Value
            End Set
        End Property

        Public Function GetFileName(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As String
            Return objDAO.GetFileName(BookId, SectionType, RowId, FieldName)
        End Function

        Public Function GetFileData(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Byte()
            Return objDAO.GetFileData(BookId, SectionType, RowId, FieldName)
        End Function

        ''' <summary>
        ''' Create or updates the offial FieldAttach Info
        ''' </summary>
        ''' <param name="FileFieldInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save(FileFieldInfo As CLS_FileFieldAttachInfo) As Integer
            ' Whether a record exists is decided by the stored file name for the four-part key,
            ' not by FileFieldInfo.Id. On update, the method returns whatever Id the caller put in
            ' FileFieldInfo.
            Try
                Dim ValidConf As Boolean = FileConfigurationIsValid(FileFieldInfo)

                If ValidConf Then
                    Dim FileName = GetFileName(FileFieldInfo.BookId, FileFieldInfo.SectionType, FileFieldInfo.RowId, FileFieldInfo.FieldName)
                    Dim IsNew As Boolean = String.IsNullOrEmpty(FileName)

                    If IsNew Then
                        Return objDAO.Insert(FileFieldInfo)
                    Else
                        objDAO.Update(FileFieldInfo)
                        Return FileFieldInfo.Id
                    End If
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format(p.a(1344462552), ex.Message)
                Console.WriteLine(Msg)
                ' Only the message text reaches the caller. The original exception's type and
                ' stack trace are not attached.
                Throw New Exception(Msg)
            End Try

        End Function

        ''' <summary>
        ''' Checks run in a fixed order, and the first failure throws. The null check comes first so
        ''' that the later property reads never touch Nothing. Example: BookId 0 together with an
        ''' empty FileName reports the book-id error, because that check runs earlier.
        ''' </summary>
        Public Function FileConfigurationIsValid(FileFieldInfo As CLS_FileFieldAttachInfo) As Boolean
            If FileFieldInfo Is Nothing Then Throw New Exception(p.a(1344462519)) '"Invalid, messing file information"
            If FileFieldInfo.BookId <= 0 Then Throw New Exception(p.a(1344462460)) '"Invalid book id"
            If String.IsNullOrEmpty(FileFieldInfo.ContentType) Then Throw New Exception(p.a(1344462390)) '"Content type of file cannot be determated"
            If String.IsNullOrEmpty(FileFieldInfo.FieldName) Then Throw New Exception(p.a(1344462793)) '"Invalid, no field name specified"
            ' FileData must be non-empty. FileSize is checked separately below and is never
            ' compared with FileData.Length here.
            If FileFieldInfo.FileData Is Nothing OrElse FileFieldInfo.FileData.Length <= 0 Then Throw New Exception(p.a(1344462751)) '"Invalid file content"
            If String.IsNullOrEmpty(FileFieldInfo.FileName) Then Throw New Exception(p.a(1344462681)) '"Invalid filename"
            If FileFieldInfo.FileSize <= 0 Then Throw New Exception(p.a(1344462603)) '"Invalid filesize"
            If FileFieldInfo.RowId <= 0 Then Throw New Exception(p.a(1344461029)) '"Invalid row id"
            If String.IsNullOrEmpty(FileFieldInfo.SectionType) Then Throw New Exception(p.a(1344460936)) '"Invalid, no section type (table name) specified"
            If String.IsNullOrEmpty(FileFieldInfo.UserInitials) Then Throw New Exception(p.a(1344460872)) '"Invalid, no user info specified"

            Return True 'All ok
        End Function

        Public Function DeleteFile(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Integer
            ' Returns the DAO's integer result for the delete as it is.
            Return objDAO.Delete(BookId, SectionType, RowId, FieldName)
        End Function
        Public Function DeleteFile(AttachmentId As Integer) As Integer
            Return objDAO.Delete(AttachmentId)
        End Function

        ''' <summary>
        ''' Uploads a file based on an specific configuration
        ''' </summary>
        ''' <param name="BookId"></param>
        ''' <param name="SectionType">Table name</param>
        ''' <param name="RowId">Correlated record id</param>
        ''' <param name="FieldName">Field name</param>
        ''' <param name="UserInitials">initials of current user executing the command</param>
        ''' <param name="FileFullName">Path + name + extension</param>
        ''' <returns>TRUE if saved correctly</returns>
        ''' <remarks></remarks>
        Public Function UploadFile(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String, UserInitials As String, FileFullName As String) As Boolean
            Try
                ' An invalid key throws here, before any file is touched.
                Dim ValidConf As Boolean = FieldConfigurationIsValid(BookId, SectionType, RowId, FieldName)

                If ValidConf Then
                    ' An empty or Nothing FileFullName means "remove the attachment". The stored
                    ' file for the key is deleted and True is returned.
                    If String.IsNullOrEmpty(FileFullName) Then
                        objDAO.Delete(BookId, SectionType, RowId, FieldName)
                        Return True
                    End If
                    ' The file must exist and have an extension; "report.pdf" qualifies, but
                    ' "report" does not. If either test fails, no Return runs, so the function
                    ' returns False and nothing is saved.
                    If System.IO.File.Exists(FileFullName) AndAlso IO.Path.HasExtension(FileFullName) Then
                        Dim FileInfo As New IO.FileInfo(FileFullName)
                        If FileInfo.Exists Then
                            ' The current stored name is read before saving so the method can pick
                            ' Insert or Update below.
                            Dim currentfilename As String = GetFileName(BookId, SectionType, RowId, FieldName)
                            Dim FileData() As Byte = CLS_FileAccess.GetFileAsByteArray(FileInfo.FullName)

                            Dim FFA As New CLS_FileFieldAttachInfo()

                            FFA.BookId = BookId
                            FFA.ContentType = FileInfo.Extension
                            FFA.FieldName = FieldName
                            FFA.FileData = FileData
                            FFA.FileName = FileInfo.Name
                            ' FileSize is taken from the bytes actually read. For a zero-byte
                            ' file, the FileData check in FileConfigurationIsValid throws before
                            ' the size check is reached.
                            FFA.FileSize = FileData.Length
                            FFA.RowId = RowId
                            FFA.SectionType = SectionType
                            ' Now is the local date and time of the machine running this code.
                            FFA.UploadDate = Now
                            FFA.UserInitials = UserInitials

                            Dim ValidFFA As Boolean = FileConfigurationIsValid(FFA)

                            If ValidFFA Then
                                ' The key is new when no file name was stored, so Insert runs;
                                ' otherwise the existing row is updated. Insert's return value is
                                ' not used, and True is returned either way.
                                If String.IsNullOrEmpty(currentfilename) Then
                                    objDAO.Insert(FFA)
                                Else
                                    objDAO.Update(FFA)
                                End If
                            End If

                            Return True 'file correctly uploaded
                        End If
                    End If

                End If
            Catch ex As Exception
                Dim Msg As String = String.Format(p.a(1344460800), ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        Public Function FieldConfigurationIsValid(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Boolean
            ' Same throw-on-first-failure style as FileConfigurationIsValid. RowId must be at
            ' least 1, so zero is rejected as well as negative values.
            If BookId <= 0 Then Throw New Exception(p.a(1344461307)) '"Invalid book id"
            If String.IsNullOrEmpty(SectionType) Then Throw New Exception(p.a(1344461240)) '"Invalid, no section type specified"
            If RowId <= 0 Then Throw New Exception(p.a(1344461145)) '"Invalid, negative row id"
            If String.IsNullOrEmpty(FieldName) Then Throw New Exception(p.a(1344461085)) '"Invalid, no field name specified"

            Return True
        End Function
    End Class
End Namespace
