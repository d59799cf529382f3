' Stores, replaces, removes and reads file attachments in the EBK_File_Field_Attachment table,
' where each attachment belongs to one field of one row in one section of a book. Rows are found
' by the four keys BookId, SectionType, RowId and FieldName, or by Id for one Delete overload.
' Insert calls a stored procedure and Update runs statement text, both through a CLS_SQL_DATA
' command whose connection is opened and then closed in Finally. The deletes and reads hand
' formatted SQL text to SqlHelper with the ConnectionString property. Every method turns a failure
' into a new Exception that carries only the original message.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer
    Public Class CLS_FileFieldAttachmentDAO
        ''' <summary>
        ''' Holds whatever the constructor copied from configuration, and stays Nothing when no
        ''' configuration was loaded, so a caller must set it before any call in that case.
        ''' </summary>
        Public Property ConnectionString As String
        Public Sub New()


            ' The config object and its string are both tested, so a missing config or an empty
            ' string leaves ConnectionString unset rather than throwing here.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso
         Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then

                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString

            End If

        End Sub


        ''' <summary>
        ''' Returns the first column of the first row that the insert procedure yields; if the
        ''' procedure returns no rows, the Nothing result converts to 0.
        ''' </summary>
        Public Function Insert(FileFieldInfo As CLS_FileFieldAttachInfo) As Integer

            Dim sqlcmd As CLS_SQL_DATA = New CLS_SQL_DATA(ConnectionString)
            Try
                ' This throw sits inside the Try, so the caller receives "Error in Inserting the
                ' data No Data Entity Provided" rather than this bare message.
                If FileFieldInfo Is Nothing Then
                    Throw New Exception("No Data Entity Provided")
                End If
                Dim InsertedId As Integer
                With sqlcmd
                    ' The connection comes from SetConnection_ and must be attached to Command
                    ' before Open, because the Finally block closes sqlcmd.Connection.
                    .SetConnection_()
                    .Command.Connection = .Connection
                    .Command.Connection.Open()
                    .Command.CommandText = "[Proc_CGA_EBK_File_Field_Attachment_Insert]"
                    .Command.CommandType = CommandType.StoredProcedure
                    ' The fourth argument is a source column name used only for DataAdapter
                    ' mapping; here each value is assigned directly below.
                    .Command.Parameters.Add(New SqlParameter("@FileName", SqlDbType.NVarChar, 255, "FileName"))
                    ' Real maps to a single-precision float, so FileSize is held to about seven
                    ' significant digits.
                    .Command.Parameters.Add(New SqlParameter("@FileSize", SqlDbType.Real, 4, "FileSize"))
                    ' The size is Int32.MaxValue, which lets the binary parameter carry data up to
                    ' the varbinary(max) limit.
                    .Command.Parameters.Add(New SqlParameter("@FileData", SqlDbType.VarBinary, 2147483647, "FileData"))
                    .Command.Parameters.Add(New SqlParameter("@ContentType", SqlDbType.NVarChar, 30, "ContentType"))
                    .Command.Parameters.Add(New SqlParameter("@BookId", SqlDbType.Int, 4, "BookId"))
                    ' SectionType is sent as a single fixed-length character.
                    .Command.Parameters.Add(New SqlParameter("@SectionType", SqlDbType.Char, 1, "SectionType"))
                    .Command.Parameters.Add(New SqlParameter("@RowId", SqlDbType.Int, 4, "RowId"))
                    .Command.Parameters.Add(New SqlParameter("@FieldName", SqlDbType.NVarChar, 50, "FieldName"))
                    .Command.Parameters.Add(New SqlParameter("@UserInitials", SqlDbType.NVarChar, 6, "UserInitials"))

                    .Command.Parameters("@FileName").Value = FileFieldInfo.FileName
                    .Command.Parameters("@FileSize").Value = FileFieldInfo.FileSize
                    .Command.Parameters("@FileData").Value = FileFieldInfo.FileData
                    .Command.Parameters("@ContentType").Value = FileFieldInfo.ContentType
                    .Command.Parameters("@BookId").Value = FileFieldInfo.BookId
                    .Command.Parameters("@SectionType").Value = FileFieldInfo.SectionType
                    .Command.Parameters("@RowId").Value = FileFieldInfo.RowId
                    .Command.Parameters("@FieldName").Value = FileFieldInfo.FieldName
                    .Command.Parameters("@UserInitials").Value = FileFieldInfo.UserInitials

                    ' ExecuteScalar returns an Object that is converted implicitly to Integer on
                    ' assignment.
                    InsertedId = .Command.ExecuteScalar()
                    Return InsertedId
                End With

            Catch ex As Exception
                ' Only ex.Message is kept: the original exception type and stack trace are not
                ' attached to the new exception.
                Dim errmsg As String = String.Format("Error in Inserting the data {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally
                ' Finally runs after the Return inside the With block as well, so the connection
                ' is closed on success and on failure.
                If sqlcmd.Connection IsNot Nothing Then sqlcmd.Connection.Close()
            End Try

        End Function


        ''' <summary>
        ''' Returns the count of rows changed, which is 0 when no row matches the four keys.
        ''' </summary>
        Public Function Update(FileFieldInfo As CLS_FileFieldAttachInfo) As Integer

            Dim sqlcmd As CLS_SQL_DATA = New CLS_SQL_DATA(ConnectionString)
            Try
                If FileFieldInfo Is Nothing Then
                    Throw New Exception("No Data Entity Provided")
                End If
                Dim InsertedId As Integer
                With sqlcmd
                    .SetConnection_()
                    .Command.Connection = .Connection
                    .Command.Connection.Open()
                    ' Only the file columns change. The four key values go into the statement
                    ' text, and each single quote in SectionType and FieldName is doubled, so
                    ' O'Brien becomes O''Brien inside the literal. Every row that matches all four
                    ' keys is updated, and their number comes back.
                    .Command.CommandText = String.Format("Update EBK_File_Field_Attachment SET FileName = @FileName, FileSize = @FileSize, FileData = @FileData, ContentType = @ContentType WHERE  BookId  = {0}   AND  SectionType  = '{1}'   AND  RowId  = {2}   AND  FieldName  = '{3}' ; SELECT @@ROWCOUNT", FileFieldInfo.BookId, Replace(FileFieldInfo.SectionType, "'", "''"), FileFieldInfo.RowId, Replace(FileFieldInfo.FieldName, "'", "''"))
                    .Command.Parameters.Add(New SqlParameter("@FileName", SqlDbType.NVarChar, 255, "FileName"))
                    .Command.Parameters.Add(New SqlParameter("@FileSize", SqlDbType.Real, 4, "FileSize"))
                    .Command.Parameters.Add(New SqlParameter("@FileData", SqlDbType.VarBinary, 2147483647, "FileData"))
                    .Command.Parameters.Add(New SqlParameter("@ContentType", SqlDbType.NVarChar, 30, "ContentType"))
                    .Command.Parameters.Add(New SqlParameter("@BookId", SqlDbType.Int, 4, "BookId"))
                    .Command.Parameters.Add(New SqlParameter("@SectionType", SqlDbType.Char, 1, "SectionType"))
                    .Command.Parameters.Add(New SqlParameter("@RowId", SqlDbType.Int, 4, "RowId"))
                    .Command.Parameters.Add(New SqlParameter("@FieldName", SqlDbType.NVarChar, 50, "FieldName"))
                    .Command.Parameters.Add(New SqlParameter("@UserInitials", SqlDbType.NVarChar, 6, "UserInitials"))

                    .Command.Parameters("@FileName").Value = FileFieldInfo.FileName
                    .Command.Parameters("@FileSize").Value = FileFieldInfo.FileSize
                    .Command.Parameters("@FileData").Value = FileFieldInfo.FileData
                    .Command.Parameters("@ContentType").Value = FileFieldInfo.ContentType
                    .Command.Parameters("@BookId").Value = FileFieldInfo.BookId
                    .Command.Parameters("@SectionType").Value = FileFieldInfo.SectionType
                    .Command.Parameters("@RowId").Value = FileFieldInfo.RowId
                    .Command.Parameters("@FieldName").Value = FileFieldInfo.FieldName
                    .Command.Parameters("@UserInitials").Value = FileFieldInfo.UserInitials

                    ' The second statement, SELECT @@ROWCOUNT, supplies the scalar, so the value
                    ' is the update count rather than an identity.
                    InsertedId = .Command.ExecuteScalar()
                    Return InsertedId
                End With

            Catch ex As Exception
                Dim errmsg As String = String.Format("Error in Updating the data {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            Finally
                If sqlcmd.Connection IsNot Nothing Then sqlcmd.Connection.Close()
            End Try

        End Function


        ''' <summary>
        ''' The result is whatever SqlHelper.ExecuteNonQuery reports for the DELETE, and that helper
        ''' opens and closes its own connection from ConnectionString.
        ''' </summary>
        Public Function Delete(Id As Integer) As Integer

            Dim sqlstr As String
            Try
                'Delete certain row from the table
                sqlstr = String.Format("DELETE FROM EBK_File_Field_Attachment WHERE Id= {0}", Id)
                Dim result As Integer = SqlHelper.ExecuteNonQuery(sqlstr, Me.ConnectionString)
                Return result
            Catch ex As Exception
                Dim errmsg As String = String.Format("Error in Deleting the data {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            End Try

        End Function

        ''' <summary>
        ''' The text is built the same way as in Update; for example, keys 12, "A", 3, "Photo" give
        ''' WHERE BookId = 12 AND SectionType = 'A' AND RowId = 3 AND FieldName = 'Photo'. Every
        ''' matching row is removed.
        ''' </summary>
        Public Function Delete(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Integer

            Dim sqlstr As String
            Try
                'Delete certain row from the table
                sqlstr = String.Format("DELETE FROM EBK_File_Field_Attachment WHERE  BookId  = {0}   AND  SectionType  = '{1}'   AND  RowId  = {2}   AND  FieldName  = '{3}'", BookId, Replace(SectionType, "'", "''"), RowId, Replace(FieldName, "'", "''"))
                Dim result As Integer = SqlHelper.ExecuteNonQuery(sqlstr, Me.ConnectionString)
                Return result
            Catch ex As Exception
                Dim errmsg As String = String.Format("Error in Deleting the data {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            End Try

        End Function

        ''' <summary>
        ''' Returns an empty string both when no row matches and when the stored name is empty, so
        ''' the two cases look the same to the caller.
        ''' </summary>
        Public Function GetFileName(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As String
            Dim sqlstr As String
            Dim fileStr As String = String.Empty
            Dim table As DataTable
            Try
                sqlstr = String.Format("SELECT FileName FROM EBK_File_Field_Attachment WHERE BookId={0} and SectionType='{1}' and RowId ={2} and FieldName='{3}'", BookId, Replace(SectionType, "'", "''"), RowId, Replace(FieldName, "'", "''"))
                table = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

                If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                    ' Only the first row is read if several rows share the keys; Trim strips
                    ' padding, and a null column gives an empty string through ToString.
                    fileStr = table.Rows(0)("FileName").ToString().Trim
                Else
                    fileStr = String.Empty
                End If

            Catch ex As Exception
                Dim errmsg As String = String.Format("Error in getting File name from the data {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            End Try

            Return fileStr

        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches the keys, so callers must test for Nothing before
        ''' they use the bytes.
        ''' </summary>
        Public Function GetFileData(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Byte()
            Dim sqlstr As String
            Dim data As Byte() = Nothing
            Dim table As DataTable
            Try
                sqlstr = String.Format("SELECT FileData FROM EBK_File_Field_Attachment WHERE BookId={0} and SectionType='{1}' and RowId ={2} and FieldName='{3}'", BookId, Replace(SectionType, "'", "''"), RowId, Replace(FieldName, "'", "''"))
                table = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)
                If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                    ' The column value is an Object that is converted to Byte() on assignment; the
                    ' first matching row wins.
                    data = table.Rows(0)("FileData")
                Else
                    data = Nothing
                End If

            Catch ex As Exception
                Dim errmsg As String = String.Format("Error in getting File data from the data {0}", ex.Message)
                Console.WriteLine(errmsg)
                Throw New Exception(errmsg)
            End Try

            Return data

        End Function

    End Class
End Namespace
