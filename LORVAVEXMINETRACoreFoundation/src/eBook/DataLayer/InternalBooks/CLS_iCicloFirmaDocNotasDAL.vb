Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the notes written on the documents of the signing cycles (iCicloFirmaDocNotas book).
    ''' </summary>
    Public Class CLS_iCicloFirmaDocNotasDAL

        ''' <summary>
        ''' BookName is the one key used both to resolve the physical table and to address the book
        ''' in the shared insert and update helpers.
        ''' </summary>
        Public Const BookName As String = "iCicloFirmaDocNotas"

        Public Property ConnectionString As String

        ''' <summary>
        ''' The system connection string is copied only when the global configuration exists and its
        ''' string is non-empty. Otherwise ConnectionString stays Nothing, and the caller must set
        ''' it before any other method runs.
        ''' </summary>
        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' The physical table is resolved again on every call rather than cached. An unresolved
        ''' book throws here, so no SQL is ever built around an empty table name.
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
        ''' Integer columns are converted with CInt only when not DBNull, so a null keeps the
        ''' property default. Text columns go through ToString.Trim, which turns DBNull into an
        ''' empty string. Cancelada is not read here. A column missing from the row makes the
        ''' indexer throw.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_iCicloFirmaDocNotasInfo
            Dim Info As New CLS_iCicloFirmaDocNotasInfo
            With Info
                If Not IsDBNull(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.Id)) Then .Id = CInt(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.Id))
                .Observaciones = Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.Observaciones).ToString.Trim
                .Fecha = Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.Fecha).ToString.Trim
                If Not IsDBNull(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.CicloId)) Then .CicloId = CInt(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.CicloId))
                If Not IsDBNull(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.DocId)) Then .DocId = CInt(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.DocId))
                If Not IsDBNull(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.Regional)) Then .Regional = CInt(Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.Regional))
                .EsADM = Row(CLS_iCicloFirmaDocNotasInfo.FieldNames.EsADM).ToString.Trim
            End With
            Return Info
        End Function

        ''' <summary>
        ''' When no row matches, the result is Nothing rather than an error. If several rows match,
        ''' only the first is used.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_iCicloFirmaDocNotasInfo
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_iCicloFirmaDocNotasInfo.FieldNames.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Id is left out because Update passes it separately as the row key. Cancelada is also
        ''' left out, so Insert and Update never change it; only CancelarNota sets it. Fecha is sent
        ''' as Texto, matching how it is read back.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_iCicloFirmaDocNotasInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_iCicloFirmaDocNotasInfo.FieldNames.Observaciones, Info.Observaciones, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_iCicloFirmaDocNotasInfo.FieldNames.Fecha, Info.Fecha, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_iCicloFirmaDocNotasInfo.FieldNames.CicloId, Info.CicloId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iCicloFirmaDocNotasInfo.FieldNames.DocId, Info.DocId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iCicloFirmaDocNotasInfo.FieldNames.Regional, Info.Regional, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_iCicloFirmaDocNotasInfo.FieldNames.EsADM, Info.EsADM, ModEnums.FieldType.Texto))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_iCicloFirmaDocNotasInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_iCicloFirmaDocNotasInfo) As Integer
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        ''' <summary>
        ''' This removes the row outright, whereas CancelarNota keeps the row and only sets
        ''' Cancelada to 1.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_iCicloFirmaDocNotasInfo.FieldNames.Id), ConnectionString, Id)
        End Function

        ''' <summary>Marks the note as cancelled (delete mark); it stays in the book.</summary>
        Public Function CancelarNota(ByVal Id As Integer) As Integer
            Return ModBookQuery.Execute(String.Format("UPDATE {0} SET {1} = 1 WHERE {2} = @p0", TableName(), CLS_iCicloFirmaDocNotasInfo.FieldNames.Cancelada, CLS_iCicloFirmaDocNotasInfo.FieldNames.Id), ConnectionString, Id)
        End Function

        ''' <summary>The notes of one document in one cycle that are not cancelled.</summary>
        Public Function GetNotasByIdDoc(ByVal IdCiclo As Integer, ByVal IdDocumento As Integer) As DataTable
            ' ISNULL(Cancelada, 0) = 0 treats a NULL as not cancelled, so notes never passed to
            ' CancelarNota are included. Results are ordered by Id ascending, which is the order
            ' in which rows were numbered.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 AND {2} = @p1 AND ISNULL({3}, 0) = 0 ORDER BY {4}", TableName(), CLS_iCicloFirmaDocNotasInfo.FieldNames.CicloId, CLS_iCicloFirmaDocNotasInfo.FieldNames.DocId, CLS_iCicloFirmaDocNotasInfo.FieldNames.Cancelada, CLS_iCicloFirmaDocNotasInfo.FieldNames.Id),
                         IdCiclo, IdDocumento)
        End Function

    End Class
End Namespace
