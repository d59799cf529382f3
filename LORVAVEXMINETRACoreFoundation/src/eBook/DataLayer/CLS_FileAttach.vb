' Stores and retrieves file attachments in the FileAttach table, where each row holds a file's
' name, size, content type, binary data and a (ProgramSec, IdSec) pair that links it to an owning
' record. Insert and Update send parameterized statements through SqlHelper.ExecuteScalar, while
' Delete and the data-only update open and close their own SqlConnection. The lookups build SELECT
' text, read it into a DataTable through SqlHelper.ExecuteDatatable, and turn rows into
' CLS_FileAttachInfo objects, mostly through the shared GetFileAttachFromDataRow. Every method
' reads the ConnectionString property, so it must hold a value before any call. Most failures are
' written to the console and rethrown as a new exception whose Spanish message keeps only the
' inner text.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer

    Public Class CLS_FileAttach

        ''' <summary>
        ''' Connection string used by every data call in the class; a new instance leaves it Nothing
        ''' when no global configuration or system connection string exists, and the caller must
        ''' then assign it.
        ''' </summary>
        Public Property ConnectionString As String

#Region " Constructors "

        Sub New()
            ' Copies the configured string only when the configuration object exists and the value
            ' is non-empty; otherwise the property keeps its default of Nothing.
            If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

#End Region

#Region " ABM Methods  "

        ''' <summary>
        ''' Inserts one row and returns the identity value the server generated for it. FileSize is
        ''' not read from FileAttachInfo.FileSize but computed from FileData.Length, so FileData
        ''' must be non-null; a 2048-byte array stores 2048. AttachDate is not in the column list,
        ''' so this method never supplies it.
        ''' </summary>
        Public Function Insert(ByVal FileAttachInfo As CLS_FileAttachInfo) As Integer

            Dim Command As SqlCommand
            Try

                Command = New SqlCommand

                With Command

                    .CommandType = CommandType.Text

                    ' Two statements run in one batch: the INSERT...SELECT of the parameters, then
                    ' SELECT @@IDENTITY, whose single value ExecuteScalar returns. @@IDENTITY is
                    ' the last identity produced in the session, which in SQL Server includes
                    ' identities generated by triggers.
                    .CommandText = "INSERT INTO FileAttach (FileName, FileSize, FileData, ContentType,ProgramSec,IdSec) SELECT @FileName, @FileSize, @FileData,@ContentType,@ProgramSec,@IdSec  SELECT @@IDENTITY"


                    ' The sizes fix the parameter lengths: 255 characters for the name, 30 for the
                    ' content type and 50 for ProgramSec. Integer.MaxValue on the VarBinary
                    ' parameter allows data of any length. The fourth argument names a source
                    ' column, which only data-adapter binding uses.
                    .Parameters.Add(New SqlParameter("@FileName", SqlDbType.NVarChar, 255, "FileName"))
                    .Parameters.Add(New SqlParameter("@FileSize", SqlDbType.Real, 4, "FileSize"))
                    .Parameters.Add(New SqlParameter("@FileData", SqlDbType.VarBinary, Integer.MaxValue, "FileData"))
                    .Parameters.Add(New SqlParameter("@ContentType", SqlDbType.NVarChar, 30, "ContentType"))
                    .Parameters.Add(New SqlParameter("@ProgramSec", SqlDbType.NVarChar, 50, "ProgramSec"))
                    .Parameters.Add(New SqlParameter("@IdSec", SqlDbType.Int, 4, "IdSec"))


                    .Parameters("@FileName").Value = FileAttachInfo.FileName
                    ' The Integer array length is stored in the Real-typed FileSize parameter, so
                    ' the size always matches the bytes actually sent.
                    .Parameters("@FileSize").Value = FileAttachInfo.FileData.Length
                    .Parameters("@FileData").Value = FileAttachInfo.FileData
                    .Parameters("@ContentType").Value = FileAttachInfo.ContentType
                    .Parameters("@ProgramSec").Value = FileAttachInfo.ProgramSec
                    .Parameters("@IdSec").Value = FileAttachInfo.IdSec

                End With

                ' The scalar result is converted implicitly to the Integer return type; an
                ' identity returned as a numeric 57 becomes 57.
                Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(Command, ConnectionString)

            Catch ex As Exception
                Console.WriteLine("Exception message: " + ex.ToString())
                ' Rethrows the same exception object after writing its full text, including the
                ' stack, to the console.
                Throw ex
            Finally
                ' Disposes the command whether the insert succeeded or failed.
                Command.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Overwrites every stored column of the row whose Id matches FileAttachInfo.Id and returns
        ''' the Id selected back from that row. As in Insert, FileSize is recomputed from FileData,
        ''' so the data must be passed again even when only the metadata changes.
        ''' </summary>
        Public Function Update(ByVal FileAttachInfo As CLS_FileAttachInfo) As Integer
            Dim Command As SqlCommand
            Dim R As Integer
            Try
                Command = New SqlCommand
                With Command
                    .CommandType = CommandType.Text
                    ' The Id is formatted into the text as a number, while all other values travel
                    ' as parameters. The trailing SELECT gives ExecuteScalar a value to return,
                    ' namely the updated row's Id.
                    .CommandText = String.Format("UPDATE FileAttach SET FileName = @FileName, FileSize = @FileSize,FileData = @FileData, ContentType = @ContentType,ProgramSec = @ProgramSec,IdSec = @IdSec  WHERE Id = {0} SELECT Id FROM FileAttach WHERE Id = {0}", FileAttachInfo.Id)

                    .Parameters.Add(New SqlParameter("@FileName", SqlDbType.NVarChar, 255, "FileName"))
                    .Parameters.Add(New SqlParameter("@FileSize", SqlDbType.Real, 4, "FileSize"))
                    .Parameters.Add(New SqlParameter("@FileData", SqlDbType.VarBinary, Integer.MaxValue, "FileData"))
                    .Parameters.Add(New SqlParameter("@ContentType", SqlDbType.NVarChar, 30, "ContentType"))
                    .Parameters.Add(New SqlParameter("@ProgramSec", SqlDbType.NVarChar, 50, "ProgramSec"))
                    .Parameters.Add(New SqlParameter("@IdSec", SqlDbType.Int, 4, "IdSec"))


                    .Parameters("@FileName").Value = FileAttachInfo.FileName
                    ' The length of the array passed here becomes the new FileSize; a 10-byte
                    ' array stores 10 regardless of the size held in FileAttachInfo.
                    .Parameters("@FileSize").Value = FileAttachInfo.FileData.Length
                    .Parameters("@FileData").Value = FileAttachInfo.FileData
                    .Parameters("@ContentType").Value = FileAttachInfo.ContentType
                    .Parameters("@ProgramSec").Value = FileAttachInfo.ProgramSec
                    .Parameters("@IdSec").Value = FileAttachInfo.IdSec



                End With
                ' The scalar value is converted to Integer and kept so it can be returned after
                ' the Finally block runs.
                Dim Result As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(Command, ConnectionString)
                R = Result
            Catch ex As Exception
                Dim Message As String = String.Format("Error al modificar la informacion: {0}", ex.Message)
                Console.WriteLine(Message)
                ' The new exception carries only ex.Message; the original exception is not
                ' attached as its inner exception.
                Throw New Exception(Message)
            Finally
                Command.Dispose()
            End Try
            Return R
        End Function

        ''' <summary>
        ''' Deletes the row with the given Id over a connection opened and closed within the call.
        ''' If no row matches, ExecuteNonQuery affects zero rows and no error is raised.
        ''' </summary>
        Public Sub Delete(ByVal Id As Integer)
            Dim Connection As SqlConnection = Nothing
            Dim Command As SqlCommand = Nothing
            Try
                Connection = New SqlConnection(Me.ConnectionString)

                Connection.Open()

                Command = New SqlCommand
                With Command
                    .Connection = Connection
                    .CommandType = CommandType.Text
                    ' Id is an Integer, so the concatenation always yields a numeric condition
                    ' such as "DELETE FROM FileAttach WHERE Id = 42".
                    .CommandText = "DELETE FROM FileAttach WHERE Id = " & Id
                    .ExecuteNonQuery()
                End With

            Catch ex As Exception
                Dim Message As String = String.Format("Error al eliminar el registro: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            Finally
                ' The steps run in order: close the connection, dispose the command, dispose the
                ' connection. Each is guarded because the failure may have happened before that
                ' object was created.
                If Connection IsNot Nothing Then Connection.Close()
                If Command IsNot Nothing Then Command.Dispose()
                If Connection IsNot Nothing Then Connection.Dispose()
            End Try

        End Sub


        ''' <summary>
        ''' Finds the attachment linked to a (ProgramSec, IdSec) pair. When no row exists it returns
        ''' a new CLS_FileAttachInfo that holds only those two keys instead of Nothing, so a caller
        ''' can fill in the file and pass it to Insert. When several rows match, only the first row
        ''' returned is used.
        ''' </summary>
        Public Function GetFileAttach(ByVal ProgramSec As String, IdSec As Integer, IncludeFile As Boolean) As CLS_FileAttachInfo
            Try
                Dim FileAttach As CLS_FileAttachInfo = Nothing
                ' The column list is SPECIFIC_FIELDS, plus ",FileData" when IncludeFile is True,
                ' so the binary is fetched only on request. Single quotes in ProgramSec are
                ' doubled; a value a'b is written as 'a''b' in the literal.
                Dim strCommand As String = String.Format("SELECT {0}{1} from FileAttach Where ProgramSec='{2}' AND  IdSec={3} ", _
                                            CLS_FileAttachInfo.SPECIFIC_FIELDS, IIf(IncludeFile, ",FileData", String.Empty), Replace(ProgramSec, "'", "''"), IdSec)

                Dim mDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strCommand, ConnectionString)
                ' A Nothing table and an empty table are treated alike, as "no match".
                Dim mHasRows As Boolean = If(Not mDataTable Is Nothing, mDataTable.Rows.Count > 0, False)

                Dim mFileAttachInfo As CLS_FileAttachInfo = Nothing

                If mHasRows Then
                    FileAttach = GetFileAttachFromDataRow(mDataTable.Rows(0))
                Else
                    mFileAttachInfo = New CLS_FileAttachInfo
                    mFileAttachInfo.IdSec = IdSec
                    mFileAttachInfo.ProgramSec = ProgramSec
                    FileAttach = mFileAttachInfo
                End If

                Return FileAttach
            Catch ex As Exception
                Dim Message As String = String.Format("Error al Buscar la información: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


        ''' <summary>
        ''' Looks up a row by its primary Id. Unlike the (ProgramSec, IdSec) overload, it returns
        ''' Nothing when no row matches.
        ''' </summary>
        Public Function GetFileAttach(ByVal Id As Integer, IncludeFile As Boolean) As CLS_FileAttachInfo
            Try
                Dim FileAttach As CLS_FileAttachInfo = Nothing
                Dim strCommand As String = String.Format("SELECT {0}{1} from FileAttach Where Id={2}", _
                                            CLS_FileAttachInfo.SPECIFIC_FIELDS, IIf(IncludeFile, ",FileData", String.Empty), Id)


                Dim mDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strCommand, ConnectionString)
                Dim mHasRows As Boolean = If(Not mDataTable Is Nothing, mDataTable.Rows.Count > 0, False)


                If mHasRows Then
                    FileAttach = GetFileAttachFromDataRow(mDataTable.Rows(0))
                End If

                Return FileAttach
            Catch ex As Exception
                Dim Message As String = String.Format("Error al Buscar la información: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Copies one DataRow into a new CLS_FileAttachInfo. Id, FileSize, AttachDate and IdSec are
        ''' assigned only when they are not DBNull, so otherwise they keep the defaults of a new
        ''' object. Text columns pass through ToString, so DBNull becomes an empty string, which is
        ''' then trimmed.
        ''' </summary>
        Private Function GetFileAttachFromDataRow(ByVal dr As DataRow) As CLS_FileAttachInfo
            Try
                Dim FileAttach As CLS_FileAttachInfo = Nothing
                Dim HasRows As Boolean = dr IsNot Nothing

                If HasRows Then

                    Dim mFileAttachInfo As New CLS_FileAttachInfo
                    With mFileAttachInfo
                        If Not IsDBNull(dr(CLS_FileAttachInfo.COL_ID)) Then
                            .Id = dr(CLS_FileAttachInfo.COL_ID)
                        End If
                        .FileName = dr(CLS_FileAttachInfo.COL_FILENAME).ToString.Trim

                        If Not IsDBNull(dr(CLS_FileAttachInfo.COL_FILESIZE)) Then
                            .FileSize = dr(CLS_FileAttachInfo.COL_FILESIZE)
                        End If

                        If Not IsDBNull(dr(CLS_FileAttachInfo.COL_ATTACHDATE)) Then
                            .AttachDate = dr(CLS_FileAttachInfo.COL_ATTACHDATE)
                        End If
                        .ContentType = dr(CLS_FileAttachInfo.COL_CONTENTTYPE).ToString.Trim
                        .ProgramSec = dr(CLS_FileAttachInfo.COL_PROGRAMSEC).ToString.Trim
                        If Not IsDBNull(dr(CLS_FileAttachInfo.COL_IDSEC)) Then
                            .IdSec = dr(CLS_FileAttachInfo.COL_IDSEC)
                        End If


                        ' FileData exists in the row only when the query added it (IncludeFile
                        ' True), so the code checks both that the column is present and that its
                        ' value is non-null before reading; otherwise the property keeps its
                        ' default.
                        Dim ExistFileData As Boolean = dr.Table.Columns.Contains(CLS_FileAttachInfo.COL_FILEDATA) AndAlso Not IsDBNull(dr(CLS_FileAttachInfo.COL_FILEDATA))

                        If ExistFileData Then
                            .FileData = dr(CLS_FileAttachInfo.COL_FILEDATA)
                        End If
                    End With
                    FileAttach = mFileAttachInfo
                    Return FileAttach
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("Error al Buscar la información: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns every row's Id with a display text made of the file name followed by the attach
        ''' date in parentheses, sorted by name; "report.pdf" becomes "report.pdf (" plus the date
        ''' text plus ")". The CAST uses the server's default date-to-text format. With SQL Server's
        ''' default null handling, a NULL AttachDate makes the whole ShortDescription NULL.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Const Statement As String = "SELECT Id, FileName + ' (' + CAST(AttachDate AS nvarchar(20)) + ')'" & _
                                        " AS  [ShortDescription] FROM FileAttach ORDER BY FileName"
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        ''' Returns only the binary content of the row with the given Id, or Nothing when no row
        ''' matches, without loading any metadata columns.
        ''' </summary>
        Public Function GetFileData(ByVal Id As Integer) As Byte()
            Dim FileData As Byte() = Nothing
            Try

                Dim strCommand As String = String.Format("SELECT FileData from FileAttach Where Id={0}", Id)

                Dim mDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strCommand, ConnectionString, 99)
                Dim mHasRows As Boolean = If(Not mDataTable Is Nothing, mDataTable.Rows.Count > 0, False)

                If mHasRows Then
                    ' The varbinary cell is read as a byte array and assigned through implicit
                    ' conversion.
                    FileData = mDataTable.Rows(0).Item(CLS_FileAttachInfo.COL_FILEDATA)
                End If

            Catch ex As Exception
                Dim Message As String = String.Format("Error al Obtener la Data del Archivo: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return FileData
        End Function


        ''' <summary>
        ''' Same as the Id overload, but finds the row by the (ProgramSec, IdSec) pair with the
        ''' quote doubling used in GetFileAttach; when several rows match, the first row returned
        ''' supplies the data.
        ''' </summary>
        Public Function GetFileData(ByVal ProgramSec As String, IdSec As Integer) As Byte()
            Dim FileData As Byte() = Nothing
            Try

                Dim strCommand As String = String.Format("SELECT FileData from FileAttach Where ProgramSec='{0}' AND  IdSec={1}", _
                                            Replace(ProgramSec, "'", "''"), IdSec)

                Dim mDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strCommand, ConnectionString)
                Dim mHasRows As Boolean = If(Not mDataTable Is Nothing, mDataTable.Rows.Count > 0, False)

                If mHasRows Then
                    FileData = mDataTable.Rows(0).Item(CLS_FileAttachInfo.COL_FILEDATA)
                End If

            Catch ex As Exception
                Dim Message As String = String.Format("Error al Obtener la Data del Archivo: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return FileData
        End Function

        ''' <summary>
        ''' Builds a query by example. Each property of AttachFile that differs from a freshly
        ''' constructed CLS_FileAttachInfo becomes one condition, and the conditions are joined with
        ''' AND; FileName "a.pdf" with IdSec 7 gives "Where FileName = 'a.pdf' AND IdSec = 7". When
        ''' nothing differs there is no WHERE clause and every row is returned. The method returns
        ''' Nothing, not an empty list, when no row matches.
        ''' </summary>
        Public Function FindBy(ByVal AttachFile As CLS_FileAttachInfo, IncludeFile As Boolean) As List(Of CLS_FileAttachInfo)
            Try

                ' Only a Nothing argument counts as "no search fields"; an object left at its
                ' defaults passes this check and searches everything.
                Dim mHasFieldsToSearch As Boolean = Not AttachFile Is Nothing
                If mHasFieldsToSearch Then

                    ' The default instance serves as the reference for "not set", so a property
                    ' whose value equals its default can never be used as a search condition.
                    Dim NewAttachFile = New CLS_FileAttachInfo
                    Dim EmptyAttachFileEmpty As CLS_FileAttachInfo = NewAttachFile

                    Dim mCriteria As String = String.Empty

                    'INICIO: Logica para obtener los criterios de Busqueda
                    '------------------------------------------------------------------------------------------------------------

                    'En la Orden de los IF debe estar el ORDEN DE RELEVANCIA

                    Dim mCompareAttachDate As Boolean = Date.Compare(AttachFile.AttachDate, EmptyAttachFileEmpty.AttachDate) <> 0
                    If mCompareAttachDate Then
                        ' Despite its name, mHasCriteria is True while the criteria string is
                        ' still empty, which means this condition is written first and without a
                        ' leading AND.
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            ' Exact match, time part and milliseconds included. The date is written
                            ' in ISO 8601 form, which the server reads the same under any culture.
                            mCriteria += String.Format(Globalization.CultureInfo.InvariantCulture, " AttachDate = '{0:yyyy-MM-ddTHH:mm:ss.fff}' ", AttachFile.AttachDate)
                        Else
                            mCriteria += String.Format(Globalization.CultureInfo.InvariantCulture, " AND AttachDate = '{0:yyyy-MM-ddTHH:mm:ss.fff}' ", AttachFile.AttachDate)
                        End If


                    End If


                    ' Trim and ToUpper are called on ContentType in both objects, so the property
                    ' must not be Nothing, and a value that differs from the default only in case
                    ' or surrounding spaces is treated as not set.
                    Dim mCompareContentType As Boolean = AttachFile.ContentType.Trim.ToUpper <> EmptyAttachFileEmpty.ContentType.Trim.ToUpper
                    If (mCompareContentType) Then

                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            ' ContentType is matched as a substring, so "pdf" finds
                            ' "application/pdf"; FileName and ProgramSec below use equality
                            ' instead.
                            mCriteria += String.Format(" ContentType LIKE '%{0}%' ", AttachFile.ContentType.Replace("'", "''"))
                        Else
                            mCriteria += String.Format(" AND ContentType LIKE '%{0}%' ", AttachFile.ContentType.Replace("'", "''"))
                        End If

                    End If

                    Dim mCompareFileName As Boolean = AttachFile.FileName.Trim.ToUpper <> EmptyAttachFileEmpty.FileName.Trim.ToUpper
                    If mCompareFileName Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += String.Format(" FileName = '{0}' ", AttachFile.FileName.Replace("'", "''"))
                        Else
                            mCriteria += String.Format(" AND FileName = '{0}' ", AttachFile.FileName.Replace("'", "''"))
                        End If
                    End If


                    ' Integer criteria are concatenated as plain numbers, so no quoting is needed;
                    ' Id 15 adds " Id = 15" or " AND Id = 15".
                    Dim mCompareIDAttachFile As Boolean = Not AttachFile.Id = EmptyAttachFileEmpty.Id
                    If mCompareIDAttachFile Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += " Id = " & AttachFile.Id
                        Else
                            mCriteria += " AND Id = " & AttachFile.Id
                        End If

                    End If


                    Dim mCompareIdSec As Boolean = Not AttachFile.IdSec = EmptyAttachFileEmpty.IdSec
                    If mCompareIdSec Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += " IdSec = " & AttachFile.IdSec
                        Else
                            mCriteria += " AND IdSec = " & AttachFile.IdSec
                        End If
                    End If


                    ' As with the other text fields, ProgramSec is compared trimmed and
                    ' upper-cased against the default, but the value written into the SQL is the
                    ' untrimmed original with its quotes doubled.
                    Dim mCompareProgramSec As Boolean = AttachFile.ProgramSec.Trim.ToUpper <> EmptyAttachFileEmpty.ProgramSec.Trim.ToUpper
                    If mCompareProgramSec Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += String.Format(" ProgramSec = '{0}' ", AttachFile.ProgramSec.Replace("'", "''"))
                        Else
                            mCriteria += String.Format(" AND ProgramSec = '{0}' ", AttachFile.ProgramSec.Replace("'", "''"))
                        End If

                    End If
                    ' "Where" is prefixed only when at least one condition was added, so an
                    ' all-default filter produces a bare SELECT over the whole table.
                    Dim mHasCriteriaFinal As Boolean = mCriteria.Trim <> String.Empty
                    If mHasCriteriaFinal Then
                        mCriteria = " Where " & mCriteria
                    End If

                    'FIN: Logic para obtener los criterios de Busqueda        
                    '---------------------------------------------------------------------------------------------------------------------

                    Dim strCommand As String = String.Format("SELECT {0}{1} from FileAttach {2}", _
                                                CLS_FileAttachInfo.SPECIFIC_FIELDS, IIf(IncludeFile, ",FileData", String.Empty), mCriteria)

                    Dim mDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strCommand, ConnectionString)
                    Dim mHasRows As Boolean = If(Not mDataTable Is Nothing, mDataTable.Rows.Count > 0, False)

                    If mHasRows Then
                        Dim ListResult As New List(Of CLS_FileAttachInfo)
                        For Each dr As DataRow In mDataTable.Rows
                            ' Each row goes through GetFileAttachFromDataRow, so FileData is
                            ' filled only when IncludeFile added that column.
                            ListResult.Add(GetFileAttachFromDataRow(dr))
                        Next
                        Return ListResult
                    End If
                Else
                    ' Thrown inside the Try, so the Catch below replaces it with the generic
                    ' search message that embeds this text.
                    Throw New Exception("Debe Especificarse la informacion del Archivo que Desea Buscar")

                End If

            Catch ex As Exception
                Dim Message As String = String.Format("Error al intentar buscar la informacion: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            ' Reached when the query returned no rows.
            Return Nothing
        End Function

        ''' <summary>
        ''' Applies the same criteria as FindBy but selects only Id, FileName, ProgramSec and IdSec,
        ''' giving a light list for pickers. Objects are built directly in the loop instead of
        ''' through GetFileAttachFromDataRow, so FileSize, AttachDate, ContentType and FileData stay
        ''' at their defaults.
        ''' </summary>
        Public Function SimpleHelpFindBy(ByVal AttachFile As CLS_FileAttachInfo) As List(Of CLS_FileAttachInfo)
            Try

                Dim mStatement As String

                Dim mHasFieldsToSearch As Boolean = Not AttachFile Is Nothing
                If mHasFieldsToSearch Then

                    Dim NewAttachFile = New CLS_FileAttachInfo
                    Dim EmptyAttachFileEmpty As CLS_FileAttachInfo = NewAttachFile

                    Dim mCriteria As String = String.Empty

                    'INICIO: Logica para obtener los criterios de Busqueda
                    '------------------------------------------------------------------------------------------------------------

                    'En la Orden de los IF debe estar el ORDEN DE RELEVANCIA

                    Dim mCompareAttachDate As Boolean = Date.Compare(AttachFile.AttachDate, EmptyAttachFileEmpty.AttachDate) <> 0
                    If mCompareAttachDate Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += String.Format(Globalization.CultureInfo.InvariantCulture, " AttachDate = '{0:yyyy-MM-ddTHH:mm:ss.fff}' ", AttachFile.AttachDate)
                        Else
                            mCriteria += String.Format(Globalization.CultureInfo.InvariantCulture, " AND AttachDate = '{0:yyyy-MM-ddTHH:mm:ss.fff}' ", AttachFile.AttachDate)
                        End If


                    End If


                    Dim mCompareContentType As Boolean = AttachFile.ContentType.Trim.ToUpper <> EmptyAttachFileEmpty.ContentType.Trim.ToUpper
                    If (mCompareContentType) Then

                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += String.Format(" ContentType LIKE '%{0}%' ", AttachFile.ContentType.Replace("'", "''"))
                        Else
                            mCriteria += String.Format(" AND ContentType LIKE '%{0}%' ", AttachFile.ContentType.Replace("'", "''"))
                        End If

                    End If

                    Dim mCompareFileName As Boolean = AttachFile.FileName.Trim.ToUpper <> EmptyAttachFileEmpty.FileName.Trim.ToUpper
                    If mCompareFileName Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += String.Format(" FileName = '{0}' ", AttachFile.FileName.Replace("'", "''"))
                        Else
                            mCriteria += String.Format(" AND FileName = '{0}' ", AttachFile.FileName.Replace("'", "''"))
                        End If
                    End If


                    Dim mCompareIDAttachFile As Boolean = Not AttachFile.Id = EmptyAttachFileEmpty.Id
                    If mCompareIDAttachFile Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += " Id = " & AttachFile.Id
                        Else
                            mCriteria += " AND Id = " & AttachFile.Id
                        End If

                    End If


                    Dim mCompareIdSec As Boolean = Not AttachFile.IdSec = EmptyAttachFileEmpty.IdSec
                    If mCompareIdSec Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += " IdSec = " & AttachFile.IdSec
                        Else
                            mCriteria += " AND IdSec = " & AttachFile.IdSec
                        End If
                    End If


                    Dim mCompareProgramSec As Boolean = AttachFile.ProgramSec.Trim.ToUpper <> EmptyAttachFileEmpty.ProgramSec.Trim.ToUpper
                    If mCompareProgramSec Then
                        Dim mHasCriteria As Boolean = mCriteria.Trim = String.Empty
                        If mHasCriteria Then
                            mCriteria += String.Format(" ProgramSec = '{0}' ", AttachFile.ProgramSec.Replace("'", "''"))
                        Else
                            mCriteria += String.Format(" AND ProgramSec = '{0}' ", AttachFile.ProgramSec.Replace("'", "''"))
                        End If

                    End If


                    ' As in FindBy, an all-default filter leaves mCriteria empty and the statement
                    ' lists every row.
                    Dim mHasCriteriaFinal As Boolean = mCriteria.Trim <> String.Empty
                    If mHasCriteriaFinal Then
                        mCriteria = " Where " & mCriteria
                    End If

                    'FIN: Logic para obtener los criterios de Busqueda        
                    '---------------------------------------------------------------------------------------------------------------------

                    mStatement = "SELECT Id, FileName, ProgramSec, IdSec  from FileAttach " & mCriteria

                    ' Uses the ConnectionString property, like the rest of the class.
                    Dim mDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(mStatement, ConnectionString)
                    Dim mHasRows As Boolean = If(Not mDataTable Is Nothing, mDataTable.Rows.Count > 0, False)

                    If mHasRows Then
                        Dim ListResult As New List(Of CLS_FileAttachInfo)
                        For Each dr As DataRow In mDataTable.Rows
                            ' Id and IdSec are turned into trimmed text and then converted back to
                            ' Integer on assignment; a stored 42 travels as "42" and arrives as
                            ' 42.
                            ListResult.Add(New CLS_FileAttachInfo With {.Id = dr(CLS_FileAttachInfo.COL_ID).ToString.Trim, _
                                                                        .FileName = dr(CLS_FileAttachInfo.COL_FILENAME).ToString.Trim, _
                                                                        .ProgramSec = dr(CLS_FileAttachInfo.COL_PROGRAMSEC).ToString.Trim, _
                                                                        .IdSec = dr(CLS_FileAttachInfo.COL_IDSEC).ToString.Trim})
                        Next
                        Return ListResult
                    End If
                Else
                    ' The Catch below wraps this message, just as in FindBy.
                    Throw New Exception("Debe Especificarse la informacion del Archivo que Desea Buscar")

                End If

            Catch ex As Exception
                Dim Message As String = String.Format("Error al intentar buscar la informacion: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            Return Nothing
        End Function


        ''' <summary>
        ''' Replaces only the binary content of the row whose Id is given and leaves FileSize and
        ''' the other columns as they are. When filedata is Nothing, no connection is opened and
        ''' nothing is sent.
        ''' </summary>
        Public Function UpdatedbEf_TempCrystal(ByVal idEF_TempCrystal As Integer, ByVal filedata As Byte()) As Integer

            If Not filedata Is Nothing Then
                Dim Connection As SqlConnection = Nothing
                Dim Command As SqlCommand = Nothing
                Try
                    Connection = New SqlConnection(Me.ConnectionString)

                    Connection.Open()

                    Command = New SqlCommand
                    With Command
                        .Connection = Connection
                        .CommandType = CommandType.Text
                        ' The Id is formatted as a number and the bytes travel as a VarBinary
                        ' parameter, the same way Update sends them.
                        .CommandText = String.Format("UPDATE FileAttach SET FileData = @FileData WHERE Id = {0}", idEF_TempCrystal)


                        .Parameters.Add(New SqlParameter("@FileData", SqlDbType.VarBinary, Integer.MaxValue, "FileData"))
                        .Parameters("@FileData").Value = filedata
                        ' ExecuteScalar runs the UPDATE; the value it returns is not used.
                        .ExecuteScalar()
                    End With

                Catch ex As Exception
                    Dim Message As String = String.Format("Error al intentar Actualizar el FileData digital: {0}", ex.Message)
                    Console.WriteLine(Message)
                    Throw New Exception(Message)
                Finally
                    ' The cleanup runs in the same guarded order as in Delete.
                    If Connection IsNot Nothing Then Connection.Close()
                    If Command IsNot Nothing Then Command.Dispose()
                    If Connection IsNot Nothing Then Connection.Dispose()
                End Try
            End If

        End Function
#End Region

    End Class

End Namespace
