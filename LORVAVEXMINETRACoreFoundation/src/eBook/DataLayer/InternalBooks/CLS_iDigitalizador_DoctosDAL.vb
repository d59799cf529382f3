Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the scanned documents of the signing cycles (iDigitalizador_Doctos book).
    ''' </summary>
    Public Class CLS_iDigitalizador_DoctosDAL

        ''' <summary>
        ''' BookName is the key for both the table lookup in TableName and the shared InsertinBook
        ''' and UpdateinBook helpers.
        ''' </summary>
        Public Const BookName As String = "iDigitalizador_Doctos"

        Public Property ConnectionString As String

        ''' <summary>
        ''' ConnectionString stays Nothing unless the global configuration supplies a non-empty
        ''' system connection string. In that case callers must set it before any call.
        ''' </summary>
        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' The table name is looked up on each call, and a book with no registered table throws
        ''' before any SQL is built.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Return ModBookQuery.QueryTable(Sql, ConnectionString, Values)
        End Function


        ''' <summary>
        ''' Integer columns are assigned with CInt only when not DBNull, and a value outside the
        ''' Integer range makes CInt throw. Text columns use ToString.Trim, so DBNull reads as an
        ''' empty string. Eliminado is not read, so the entity does not show whether a row is marked
        ''' deleted.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_iDigitalizador_DoctosInfo
            Dim Info As New CLS_iDigitalizador_DoctosInfo
            With Info
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.Id)) Then .Id = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.Id))
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId)) Then .CicloId = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId))
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId)) Then .GrupoFirmanteId = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId))
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.DocId)) Then .DocId = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.DocId))
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.BookId)) Then .BookId = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.BookId))
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.Longitud)) Then .Longitud = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.Longitud))
                If Not IsDBNull(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.MD5complete)) Then .MD5complete = CInt(Row(CLS_iDigitalizador_DoctosInfo.FieldNames.MD5complete))
                .ArchivoNombre = Row(CLS_iDigitalizador_DoctosInfo.FieldNames.ArchivoNombre).ToString.Trim
                .Enviar = Row(CLS_iDigitalizador_DoctosInfo.FieldNames.Enviar).ToString.Trim
                .Extension = Row(CLS_iDigitalizador_DoctosInfo.FieldNames.Extension).ToString.Trim
            End With
            Return Info
        End Function

        ''' <summary>
        ''' No match returns Nothing, and only the first of several matching rows is used.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_iDigitalizador_DoctosInfo
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Id is left out because Update sends it apart as the row key. Eliminado is left out too,
        ''' so only DeletedIndicatorByNumDoc sets it.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_iDigitalizador_DoctosInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId, Info.CicloId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId, Info.GrupoFirmanteId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.DocId, Info.DocId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.BookId, Info.BookId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.Longitud, Info.Longitud, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.MD5complete, Info.MD5complete, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.ArchivoNombre, Info.ArchivoNombre, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.Enviar, Info.Enviar, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_iDigitalizador_DoctosInfo.FieldNames.Extension, Info.Extension, ModEnums.FieldType.Texto))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_iDigitalizador_DoctosInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_iDigitalizador_DoctosInfo) As Integer
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        ''' <summary>Removes one scanned document of a cycle and signer group.</summary>
        Public Function Delete(ByVal Id As Integer, ByVal CicloId As Integer, ByVal GrupoFirmanteId As Integer) As Integer
            ' All three keys must match before the row is removed. For example, Id 5 under cycle 3
            ' is untouched when the call passes cycle 4.
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0 AND {2} = @p1 AND {3} = @p2", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.Id, CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId, CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId),
                                        ConnectionString, Id, CicloId, GrupoFirmanteId)
        End Function

        ''' <summary>
        ''' The row is removed by Id alone, whatever its cycle or signer group. It is removed
        ''' physically, unlike DeletedIndicatorByNumDoc.
        ''' </summary>
        Public Function DeleteByNumDoc(ByVal Id As Integer) As Integer
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.Id), ConnectionString, Id)
        End Function

        ''' <summary>Marks the scanned document as deleted; it stays in the book.</summary>
        Public Function DeletedIndicatorByNumDoc(ByVal Id As Integer) As Integer
            ' Eliminado is set to 1 and the row is kept. The GetDigitalDocuments queries then skip
            ' the row, while GetDeleteRule counts it.
            Return ModBookQuery.Execute(String.Format("UPDATE {0} SET {1} = 1 WHERE {2} = @p0", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.Eliminado, CLS_iDigitalizador_DoctosInfo.FieldNames.Id), ConnectionString, Id)
        End Function

        ''' <summary>
        ''' True when the scanned documents of this cycle and group are only marked as deleted
        ''' (some of them already are), False when they are removed.
        ''' </summary>
        Public Function GetDeleteRule(ByVal CicloId As Integer, ByVal GrupoFirmanteId As Integer) As Boolean
            ' Rows of the cycle and group with Eliminado = 1 are counted. For example, if two of
            ' five rows are marked, the count is 2 and the result is True. If none are marked, the
            ' count is 0 and the result is False.
            Dim Result As Object = ModBookQuery.Scalar(String.Format("SELECT COUNT(*) FROM {0} WHERE {1} = @p0 AND {2} = @p1 AND {3} = 1", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId, CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId, CLS_iDigitalizador_DoctosInfo.FieldNames.Eliminado),
                                                       ConnectionString, CicloId, GrupoFirmanteId)
            ' A Nothing or DBNull result from Scalar yields False rather than an error, thanks to
            ' the short-circuit checks before CInt.
            Return Result IsNot Nothing AndAlso Not IsDBNull(Result) AndAlso CInt(Result) > 0
        End Function

        ''' <summary>The scanned documents (not deleted) of a document in a cycle for a signer group.</summary>
        Public Function GetDigitalDocumentsByDocId(ByVal CicloId As Integer, ByVal DocId As Integer, ByVal GrupoFirmanteId As Integer) As DataTable
            ' ISNULL(Eliminado, 0) = 0 treats a NULL as not deleted, so rows never marked are
            ' returned alongside those explicitly set to 0.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 AND {2} = @p1 AND {3} = @p2 AND ISNULL({4}, 0) = 0", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId, CLS_iDigitalizador_DoctosInfo.FieldNames.DocId, CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId, CLS_iDigitalizador_DoctosInfo.FieldNames.Eliminado),
                         CicloId, DocId, GrupoFirmanteId)
        End Function

        ''' <summary>The same by the book of the document instead of the cycle.</summary>
        Public Function GetDigitalDocuments69ByDocId(ByVal BookId As Integer, ByVal DocId As Integer, ByVal GrupoFirmanteId As Integer) As DataTable
            ' This uses the same filter as GetDigitalDocumentsByDocId but keys on BookId instead
            ' of CicloId. Matching rows are therefore returned whatever cycle they belong to.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 AND {2} = @p1 AND {3} = @p2 AND ISNULL({4}, 0) = 0", TableName(), CLS_iDigitalizador_DoctosInfo.FieldNames.BookId, CLS_iDigitalizador_DoctosInfo.FieldNames.DocId, CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId, CLS_iDigitalizador_DoctosInfo.FieldNames.Eliminado),
                         BookId, DocId, GrupoFirmanteId)
        End Function

        ''' <summary>Contents of a stored file (FileAttach) by its id.</summary>
        Public Function GetDocumentFileFromDb(ByVal Folio As Integer) As Byte()
            ' The FileAttach table is named directly in the SQL rather than resolved through
            ' TableName. This read therefore does not depend on the book's registration.
            Dim Result As Object = ModBookQuery.Scalar("SELECT FileData FROM FileAttach WHERE Id = @p0", ConnectionString, Folio)
            ' No matching row and a NULL FileData both return Nothing. If the column does not hold
            ' binary data, the CType on the next line throws.
            If Result Is Nothing OrElse IsDBNull(Result) Then Return Nothing
            Return CType(Result, Byte())
        End Function

    End Class
End Namespace
