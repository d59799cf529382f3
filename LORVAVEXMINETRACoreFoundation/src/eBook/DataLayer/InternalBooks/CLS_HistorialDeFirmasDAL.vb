Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the signature history of the documents (iHistorialDeFirmas book).
    ''' </summary>
    Public Class CLS_HistorialDeFirmasDAL

        Public Const BookName As String = "iHistorialDeFirmas"

        Public Property ConnectionString As String

        Public Sub New()
            ' The configuration object and its connection string are both checked, so a missing
            ' configuration or an empty string leaves ConnectionString as Nothing instead of
            ' throwing here; in that case the caller must set the property before any other call.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' The physical table name is looked up again on every query and delete, using the current
        ''' ConnectionString.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            ' An unknown book throws before any SQL is built or sent, so no statement ever runs
            ' against an empty table name.
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Return ModBookQuery.QueryTable(Sql, ConnectionString, Values)
        End Function


        ''' <summary>
        ''' A numeric, date or flag column holding DBNull is skipped, so that property keeps the
        ''' default of a new object. Text columns go through ToString, so DBNull becomes an empty
        ''' string rather than Nothing. The row must contain every column named here, or the indexer
        ''' throws.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_HistorialDeFirmasInfo
            Dim Info As New CLS_HistorialDeFirmasInfo
            With Info
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.Id)) Then .Id = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.Id))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.FechaVisto)) Then .FechaVisto = CDate(Row(CLS_HistorialDeFirmasInfo.FieldName.FechaVisto))
                .Iniciales = Row(CLS_HistorialDeFirmasInfo.FieldName.Iniciales).ToString.Trim
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante)) Then .GrupoFirmante = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.docId)) Then .DocId = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.docId))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.Ciclo)) Then .Ciclo = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.Ciclo))
                .FirmaEncriptada = Row(CLS_HistorialDeFirmasInfo.FieldName.FirmaEncriptada).ToString.Trim
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.Cancelada)) Then .Cancelada = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.Cancelada))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.FechaCancelacion)) Then .FechaCancelacion = CDate(Row(CLS_HistorialDeFirmasInfo.FieldName.FechaCancelacion))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.GrupoOrden)) Then .GrupoOrden = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.GrupoOrden))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.DocumentoBookId)) Then .DocumentoBookId = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.DocumentoBookId))
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.OrdenPaso)) Then .OrdenPaso = CInt(Row(CLS_HistorialDeFirmasInfo.FieldName.OrdenPaso))
                ' CBool turns a numeric column value into a flag: 0 gives False and any other
                ' number gives True.
                If Not IsDBNull(Row(CLS_HistorialDeFirmasInfo.FieldName.Devuelto)) Then .Devuelto = CBool(Row(CLS_HistorialDeFirmasInfo.FieldName.Devuelto))
            End With
            Return Info
        End Function

        ''' <summary>
        ''' Only the first row is mapped, and Nothing is returned when the table is missing or has
        ''' no rows.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_HistorialDeFirmasInfo
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_HistorialDeFirmasInfo.FieldName.Id), Id)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Returns the raw table for the whole book, without mapping the rows to objects.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Return Query(String.Format("SELECT * FROM {0}", TableName()))
        End Function

        ''' <summary>
        ''' A Nothing code is searched as an empty string. When several rows share the same
        ''' Iniciales, only the first row returned is used, and with no ORDER BY the statement does
        ''' not fix which row that is.
        ''' </summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_HistorialDeFirmasInfo
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_HistorialDeFirmasInfo.FieldName.Iniciales), If(Code, String.Empty))
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(dt.Rows(0))
        End Function

        ''' <summary>
        ''' Id is left out of the list. Insert lets InsertinBook produce the key, and Update passes
        ''' Info.Id separately to pick the row.
        ''' </summary>
        Private Function FieldValues(ByVal Info As CLS_HistorialDeFirmasInfo) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            ' An unset date (0001-01-01, out of the database's range) is written as no date (NULL).
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.FechaVisto, If(Info.FechaVisto > New Date(1901, 1, 1), CObj(Info.FechaVisto), Nothing), ModEnums.FieldType.Fecha))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.Iniciales, Info.Iniciales, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante, Info.GrupoFirmante, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.docId, Info.DocId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.Ciclo, Info.Ciclo, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.FirmaEncriptada, Info.FirmaEncriptada, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.Cancelada, Info.Cancelada, ModEnums.FieldType.Numero))
            ' The same cutoff applies here as for FechaVisto. A cancellation date on or before
            ' 1901-01-01, such as 1900-06-30, is written as NULL and reads back as the default
            ' date.
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.FechaCancelacion, If(Info.FechaCancelacion > New Date(1901, 1, 1), CObj(Info.FechaCancelacion), Nothing), ModEnums.FieldType.Fecha))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.GrupoOrden, Info.GrupoOrden, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.DocumentoBookId, Info.DocumentoBookId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.OrdenPaso, Info.OrdenPaso, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_HistorialDeFirmasInfo.FieldName.Devuelto, Info.Devuelto, ModEnums.FieldType.SiNo))
            Return Values
        End Function

        Public Function Insert(ByVal Info As CLS_HistorialDeFirmasInfo) As Integer
            ' The value from InsertinBook is returned unchanged, and Info itself is not modified.
            Return Functions.InsertinBook(BookName, FieldValues(Info), Nothing, ConnectionString)
        End Function

        Public Function Update(ByVal Info As CLS_HistorialDeFirmasInfo) As Integer
            ' Every listed column is overwritten on the row chosen by Info.Id. Early dates
            ' therefore become NULL, and blank text replaces any stored text.
            Return Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, ConnectionString)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            ' Returns whatever Execute reports for the delete. No check is made that a row
            ' existed.
            Return ModBookQuery.Execute(String.Format("DELETE FROM {0} WHERE {1} = @p0", TableName(), CLS_HistorialDeFirmasInfo.FieldName.Id), ConnectionString, Id)
        End Function

        ''' <summary>The signatures of one signer group.</summary>
        Public Function GetEntityObjectByGrupo(ByVal GrupoId As Integer) As DataTable
            ' Rows come back in ascending FechaVisto order.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 ORDER BY {2}", TableName(), CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante, CLS_HistorialDeFirmasInfo.FieldName.FechaVisto), GrupoId)
        End Function

        ''' <summary>The signatures of one document in one cycle by one user and group.</summary>
        Public Function getEntityObjectByCicloDocumentoDataTable(ByVal CicloId As Integer, ByVal DocId As Integer, ByVal Iniciales As String, ByVal IdGrupo As Integer) As DataTable
            ' The four placeholders take CicloId, DocId, Iniciales and IdGrupo in that order, and
            ' a Nothing Iniciales is matched as an empty string.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 AND {2} = @p1 AND {3} = @p2 AND {4} = @p3", TableName(), CLS_HistorialDeFirmasInfo.FieldName.Ciclo, CLS_HistorialDeFirmasInfo.FieldName.docId, CLS_HistorialDeFirmasInfo.FieldName.Iniciales, CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante),
                         CicloId, DocId, If(Iniciales, String.Empty), IdGrupo)
        End Function

        ''' <summary>The signatures of one group in one cycle.</summary>
        Public Function getEntityObjectsbyCicloGrupo(ByVal CicloId As Integer, ByVal GrupoId As Integer) As DataTable
            ' CicloId fills @p0 and GrupoId fills @p1. The statement has no ORDER BY, so the row
            ' order is not fixed.
            Return Query(String.Format("SELECT * FROM {0} WHERE {1} = @p0 AND {2} = @p1", TableName(), CLS_HistorialDeFirmasInfo.FieldName.Ciclo, CLS_HistorialDeFirmasInfo.FieldName.GrupoFirmante), CicloId, GrupoId)
        End Function

    End Class
End Namespace
