Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' The subsets each integrator configuration uses (iIntegradorSubConjuntos book).
    ''' </summary>
    Public Class CLS_SubConjuntosIntegradorDAL

        ''' <summary>
        ''' Book name resolved to a table on each call and passed to the shared insert and update
        ''' helpers.
        ''' </summary>
        Public Const BookName As String = "iIntegradorSubConjuntos"

        ''' <summary>
        ''' Read from the global configuration on every access, so there is no per-instance state
        ''' and all members are Shared. It is Nothing when no configuration is loaded.
        ''' </summary>
        Private Shared ReadOnly Property ConnectionString As String
            Get
                If [GLOBAL].CONFIG Is Nothing Then Return Nothing
                Return [GLOBAL].CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>
        ''' Throws with the book name before any SQL is built when the book has no table, so every
        ''' query method below stops at this point.
        ''' </summary>
        Private Shared Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        ''' <summary>
        ''' Null numeric columns leave the defaults of Id, IntegradorId and SubconjuntoId in place.
        ''' SubconjuntoName is trimmed, and a null name becomes an empty string.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_SubConjuntosIntegradorInfo
            Dim Info As New CLS_SubConjuntosIntegradorInfo
            With Info
                If Not IsDBNull(Row(CLS_SubConjuntosIntegradorInfo.FieldName.Id)) Then .Id = CInt(Row(CLS_SubConjuntosIntegradorInfo.FieldName.Id))
                If Not IsDBNull(Row(CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId)) Then .IntegradorId = CInt(Row(CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId))
                If Not IsDBNull(Row(CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId)) Then .SubconjuntoId = CInt(Row(CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId))
                .SubconjuntoName = Row(CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoName).ToString.Trim
            End With
            Return Info
        End Function

        Public Shared Function GetEntityObject(ByVal Id As Integer) As CLS_SubConjuntosIntegradorInfo
            Dim dt As DataTable = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_SubConjuntosIntegradorInfo.FieldName.Id), ConnectionString, Id)
            ' An id with no record gives Nothing, not an empty object.
            If dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>Id of the record that ties the subset to the integrator; 0 when there is none.</summary>
        Public Shared Function GetIdRelacion_IntegradorIdSubConjuntoId(ByVal IntegradorId As Integer, ByVal SubconjuntoId As Integer) As Integer
            ' Both ids are bound as parameters. A pair with no record yields Nothing or DBNull,
            ' and both map to 0 below; for example, integrator 5 with subset 9 not tied returns 0.
            Dim Result As Object = ModBookQuery.Scalar(String.Format("SELECT {0} FROM {1} WHERE {2} = @p0 AND {3} = @p1", CLS_SubConjuntosIntegradorInfo.FieldName.Id, TableName(),
                                                                     CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId, CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId),
                                                       ConnectionString, IntegradorId, SubconjuntoId)
            If Result Is Nothing OrElse IsDBNull(Result) Then Return 0
            Return CInt(Result)
        End Function

        ''' <summary>The records of the integrator (IntegradorId) and/or subset (SubconjuntoId) given; all of them when neither is.</summary>
        Public Shared Function FindBy(ByVal Info As CLS_SubConjuntosIntegradorInfo) As List(Of CLS_SubConjuntosIntegradorInfo)
            ' Each half switches itself off when its parameter is 0, because "@p0 = 0" is then
            ' true for every row. IntegradorId 3 with SubconjuntoId 0 lists every subset of
            ' integrator 3, and 0/0 lists all records.
            Dim Sql As String = String.Format("SELECT * FROM {0} WHERE (@p0 = 0 OR {1} = @p0) AND (@p1 = 0 OR {2} = @p1)", TableName(),
                                              CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId, CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId)
            Dim Result As New List(Of CLS_SubConjuntosIntegradorInfo)
            ' A Nothing Info is queried as both ids 0 and so returns every record.
            For Each Row As DataRow In ModBookQuery.QueryTable(Sql, ConnectionString, If(Info Is Nothing, 0, Info.IntegradorId), If(Info Is Nothing, 0, Info.SubconjuntoId)).Rows
                Result.Add(GetEntityObject(Row))
            Next
            Return Result
        End Function

        ''' <summary>Id and name of the subsets of one integrator configuration.</summary>
        Public Shared Function getSimpleTableByIdConfig(ByVal IntegradorId As Integer) As DataTable
            ' Id here is the subset's id, not the id of the record that ties it to the integrator;
            ' Nombre is the stored subset name.
            Return ModBookQuery.QueryTable(String.Format("SELECT {0} AS Id, {1} AS Nombre FROM {2} WHERE {3} = @p0", CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId,
                                                         CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoName, TableName(), CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId),
                                           ConnectionString, IntegradorId)
        End Function

        ''' <summary>
        ''' Insert and Update both use this list, so they write the same three columns. The record's
        ''' own Id is never among them.
        ''' </summary>
        Private Shared Function FieldValues(ByVal Info As CLS_SubConjuntosIntegradorInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_SubConjuntosIntegradorInfo.FieldName.IntegradorId, Info.IntegradorId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoId, Info.SubconjuntoId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SubConjuntosIntegradorInfo.FieldName.SubconjuntoName, Info.SubconjuntoName, ModEnums.FieldType.Texto))
            Return Values
        End Function

        Public Shared Function Insert(ByVal Info As CLS_SubConjuntosIntegradorInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Shared Function Update(ByVal Info As CLS_SubConjuntosIntegradorInfo) As Integer
            ' Info.Id picks the record, and IntegradorId, SubconjuntoId and SubconjuntoName are
            ' all overwritten from Info.
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function
    End Class
End Namespace
