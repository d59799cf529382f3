Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the documents returned in their signing cycles (iCicloDocDevuelto book) and the trigger that keeps them.
    ''' </summary>
    Public Class CLS_CicloDocDevueltoDAL

        ''' <summary>
        ''' Also forms TriggerCode below, "TRG_iCicloDocDevuelto", and names the book for both the
        ''' header and detail table lookups.
        ''' </summary>
        Public Const BookName As String = "iCicloDocDevuelto"

        ''' <summary>
        ''' This is Nothing when the global configuration lacks a system connection string. Set it
        ''' before calling any member, since each one reads it at call time.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Throws on a missing header table, so no CRUD statement is built with an empty name.
        ''' HeaderTableName below returns the raw lookup without this check.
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
        ''' Integer and date columns are read only when not null; otherwise the property keeps its
        ''' default. Text columns are always read: a null becomes "" through ToString, and Trim
        ''' drops outer spaces, so "  Falta firma " gives "Falta firma". CInt rounds halves to even,
        ''' so a CostoDocumento of 12.5 becomes 12 and 13.5 becomes 14.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_CicloDocDevueltoInfo
            Dim Info As New CLS_CicloDocDevueltoInfo
            With Info
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.Id)) Then .Id = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.Id))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.BookId)) Then .BookId = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.BookId))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.Pagina)) Then .Pagina = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.Pagina))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.TotalPaginas)) Then .TotalPaginas = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.TotalPaginas))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.IdDocumento)) Then .IdDocumento = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.IdDocumento))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.NumeroPaginaDocumento)) Then .NumeroPaginaDocumento = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.NumeroPaginaDocumento))
                .Comentario = Row(CLS_CicloDocDevueltoInfo.FieldNames.Comentario).ToString.Trim
                .UsuarioDevuelve = Row(CLS_CicloDocDevueltoInfo.FieldNames.UsuarioDevuelve).ToString.Trim
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.FechaDevuelve)) Then .FechaDevuelve = CDate(Row(CLS_CicloDocDevueltoInfo.FieldNames.FechaDevuelve))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.CostoDocumento)) Then .CostoDocumento = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.CostoDocumento))
                If Not IsDBNull(Row(CLS_CicloDocDevueltoInfo.FieldNames.NumeroTomos)) Then .NumeroTomos = CInt(Row(CLS_CicloDocDevueltoInfo.FieldNames.NumeroTomos))
                .CodigoBarras = Row(CLS_CicloDocDevueltoInfo.FieldNames.CodigoBarras).ToString.Trim
                .ComentarioEstado = Row(CLS_CicloDocDevueltoInfo.FieldNames.ComentarioEstado).ToString.Trim
                .Usuario = Row(CLS_CicloDocDevueltoInfo.FieldNames.Usuario).ToString.Trim
            End With
            Return Info
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CicloDocDevueltoInfo
            ' Returns Nothing when no row has that Id, and the first row when several do.
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_CicloDocDevueltoInfo.FieldNames.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Thirteen fields, each tagged Numero, Texto or Fecha to match its property. Id is
        ''' excluded because Update passes it as the key. A new column must be added both here and
        ''' in GetEntityObject(Row) to round-trip.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_CicloDocDevueltoInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.BookId, Info.BookId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.Pagina, Info.Pagina, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.TotalPaginas, Info.TotalPaginas, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.IdDocumento, Info.IdDocumento, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.NumeroPaginaDocumento, Info.NumeroPaginaDocumento, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.Comentario, Info.Comentario, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.UsuarioDevuelve, Info.UsuarioDevuelve, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.FechaDevuelve, Info.FechaDevuelve, ModEnums.FieldType.Fecha))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.CostoDocumento, Info.CostoDocumento, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.NumeroTomos, Info.NumeroTomos, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.CodigoBarras, Info.CodigoBarras, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.ComentarioEstado, Info.ComentarioEstado, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_CicloDocDevueltoInfo.FieldNames.Usuario, Info.Usuario, ModEnums.FieldType.Texto))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_CicloDocDevueltoInfo) As Integer
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_CicloDocDevueltoInfo) As Integer
            ' Info.Id picks the record. All thirteen fields are written, so an Info not fully
            ' loaded first overwrites the unread fields with defaults.
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            ' Removes only the header row with that Id.
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_CicloDocDevueltoInfo.FieldNames.Id), ConnectionString, Id)
        End Function

        ''' <summary>Code of this book's trigger in the iTriggersSQL book.</summary>
        Private Const TriggerCode As String = "TRG_" & BookName

        ''' <summary>
        ''' Unlike TableName, this does not throw; a missing table yields whatever the lookup
        ''' returns.
        ''' </summary>
        Public ReadOnly Property HeaderTableName As String
            Get
                Return Functions.GetHeaderTableName(BookName, ConnectionString)
            End Get
        End Property

        ''' <summary>
        ''' Looked up anew on each access. ExistsBookTrigger checks this table for a trigger.
        ''' </summary>
        Public ReadOnly Property DetailTableName As String
            Get
                Return Functions.GetDetailTableName(BookName, ConnectionString)
            End Get
        End Property

        ''' <summary>True when the detail table already has a trigger in the database.</summary>
        Public Function ExistsBookTrigger() As Boolean
            ' OBJECT_ID gives NULL for an unknown table, so the count is 0 and the result is
            ' False. Any trigger on the table counts, whatever its name.
            Dim Result As Object = ModBookQuery.Scalar("SELECT COUNT(*) FROM sys.triggers WHERE parent_id = OBJECT_ID(@p0)", ConnectionString, DetailTableName)
            Return Result IsNot Nothing AndAlso Not IsDBNull(Result) AndAlso CInt(Result) > 0
        End Function

        ''' <summary>True when the iTriggersSQL book keeps this book's trigger.</summary>
        Public Function ExistsDefaultTrigger_Config() As Boolean
            ' Looks up by TriggerCode, so "TRG_iCicloDocDevuelto" is this book's key in
            ' iTriggersSQL.
            Return CLS_TriggersSQL_DAL.GetEntityObjectsByCode(TriggerCode) IsNot Nothing
        End Function

        ''' <summary>Text of the trigger the database has on the detail table of the book.</summary>
        Public Function getTriggerData(ByVal BookName As String) As String
            ' The parameter hides the class constant, so this can read another book's trigger.
            ' ActualizaCampoTriggerScript passes this class's own name.
            Dim Table As String = Functions.GetDetailTableName(BookName, ConnectionString)
            Dim Result As Object = ModBookQuery.Scalar("SELECT TOP 1 OBJECT_DEFINITION(object_id) FROM sys.triggers WHERE parent_id = OBJECT_ID(@p0)", ConnectionString, Table)
            ' A SQL NULL, including the case of no trigger at all, ends as an empty string.
            If Result Is Nothing OrElse IsDBNull(Result) Then Return String.Empty
            Return Result.ToString
        End Function

        ''' <summary>Removes this book's trigger record from the iTriggersSQL book, if any.</summary>
        Public Sub DeleteFieldIfExists()
            ' With no record, nothing is deleted. The database trigger itself is never touched
            ' here.
            Dim Config As CLS_TriggersSQL_Info = CLS_TriggersSQL_DAL.GetEntityObjectsByCode(TriggerCode)
            If Config IsNot Nothing Then CLS_TriggersSQL_DAL.Delete(Config.Id)
        End Sub

        ''' <summary>Copies the trigger the database has into this book's trigger record.</summary>
        Public Sub ActualizaCampoTriggerScript()
            Dim Config As CLS_TriggersSQL_Info = CLS_TriggersSQL_DAL.GetEntityObjectsByCode(TriggerCode)
            ' Both conditions must hold: the config record exists and the table has a trigger;
            ' otherwise nothing is written. AndAlso skips the database check when there is no
            ' record.
            If Config IsNot Nothing AndAlso ExistsBookTrigger() Then
                ' Here BookName is the class constant, so the stored script comes from this book's
                ' own detail table.
                Config.TriggerScript = getTriggerData(BookName)
                CLS_TriggersSQL_DAL.Update(Config)
            End If
        End Sub

    End Class
End Namespace
