' Reads and writes batch-signature records, each made of a header row plus detail rows that link
' documents to the batch through IdLote. The constructor resolves both table names from the book
' key once, so every query depends on that lookup having run with a configured system connection.
' Reads build SQL text, run it through SqlHelper against ConnectionString, and copy the columns
' into CLS_FirmaPorLoteInfo and its Detalle list. Inserts and updates instead hand field lists to
' InsertinBook and UpdateinBook under the same book name. The detail delete and the returned flag
' both reach the detail rows through a header that must also match cycle and step.
Imports System.Data.OleDb
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Common.Types
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer.InternalBooks

    Public Class CLS_FirmasPorLoteDAL

#Region "Private fields"

        ''' <summary>
        ''' Book key passed to CLS_MAESTRA for the table names and to InsertinBook and UpdateinBook,
        ''' so changing it points every method at other tables.
        ''' </summary>
        Public Const BookName As String = "iFirmasPorLote"

        ''' <summary>
        ''' Header table name. It stays empty when the constructor finds no configuration, and the
        ''' formatted SQL then has no table name.
        ''' </summary>
        Private _tableName As String = String.Empty
        ''' <summary>
        ''' Detail table with one row per document in a batch, tied to the header through IdLote.
        ''' </summary>
        Private _tableDETName As String = String.Empty
        Private _connectionString As String

#End Region

#Region "Constructors"

        Public Sub New()
            ' Both a configuration object and a non-empty system connection string are required.
            ' Otherwise the connection string stays Nothing and neither table name is resolved,
            ' and setting ConnectionString later does not fill the names in.
            If (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)) Then
                _connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                Dim bookDAL As New CLS_MAESTRA

                ' Header and detail names come from the same book key, which keeps the two tables
                ' paired.
                _tableName = bookDAL.GetHeaderTableName(BookName)
                _tableDETName = bookDAL.GetDetailTableName(BookName)
            End If
        End Sub

#End Region

#Region "Public properties"

        Public Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = value
            End Set
        End Property

#End Region

#Region "Public Methods"

        Public Function GetNextFolio() As Integer

            ' A Nothing result table leaves the function without a Return. The
            ' caller then receives 0, the same as for an empty table, and cannot tell the two
            ' cases apart. Errors are passed on to the caller.
            Try
                Dim data As New DataTable

                Dim strSQL As String
                Dim ds As DataTable

                ' Sorting ascending and taking the last row yields the largest stored folio
                ' itself. For folios 3, 7 and 12 the result is 12.
                strSQL = String.Format("SELECT FolioLote FROM {0} order by FolioLote asc", _tableName)
                ds = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                If ds IsNot Nothing Then
                    If ds.Rows.Count > 0 Then
                        Dim row As DataRow
                        row = ds.Rows(ds.Rows.Count - 1)
                        ' The column value comes back as Object and is converted implicitly to
                        ' Integer on return.
                        Return row("FolioLote")
                    Else
                        Return 0
                    End If
                End If
            Catch
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Permite devolver la Entidad a partir de una fila de datos
        ''' </summary>
        ''' <param name="Row">Row</param>
        ''' <returns>object</returns>
        Public Function GetEntityObject(Row As DataRow) As CLS_FirmaPorLoteInfo

            ' A missing row is reported with the shared PrimaryKeyNotSupportedException message
            ' text, not with an ArgumentNullException.
            If Row Is Nothing Then

                Throw New Exception(Constants.PrimaryKeyNotSupportedException)

            End If

            Dim FirmasPorLote As New CLS_FirmaPorLoteInfo

            ' Each DBNull column leaves the property at whatever default CLS_FirmaPorLoteInfo
            ' gives it. Every listed column must exist in the row, because the DataRow indexer
            ' throws ArgumentException for an unknown column name.
            With FirmasPorLote
                If Not IsDBNull(Row("Id")) Then .Id = CType(Row("Id"), Integer)
                If Not IsDBNull(Row("ClaveLote")) Then .ClaveLote = Row("ClaveLote")
                If Not IsDBNull(Row("DescripcionLote")) Then .DescripcionLote = Row("DescripcionLote")
                If Not IsDBNull(Row("FechaFirmado")) Then .FechaFirmado = Row("FechaFirmado")
                If Not IsDBNull(Row("FolioLote")) Then .FolioLote = Row("FolioLote")
                If Not IsDBNull(Row("CicloFirmaId")) Then .CicloFirmaId = Row("CicloFirmaId")
                If Not IsDBNull(Row("Paso")) Then .Paso = Row("Paso")
            End With

            Return FirmasPorLote

        End Function

        ''' <summary>
        ''' Permite devolver la tabla sin ninguna restriccion
        ''' </summary>
        ''' <returns>DataTable</returns>
        Public Function GetEntityObject() As DataTable

            Dim strSQL As String
            Dim ds As DataTable

            ' Returns every column and every row of the header table. Detail rows are not
            ' included.
            strSQL = String.Format("SELECT * FROM {0}", _tableName)
            ds = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)

            Return ds

        End Function

        ''' <summary>
        '''  Permite devolver la entidad a partir de la llave primaria
        ''' </summary>
        ''' <param name="Id">Integer</param>
        ''' <returns>CLS_FirmaPorLoteInfo</returns>
        Public Function GetEntityObject(Id As Integer) As CLS_FirmaPorLoteInfo
            Try
                Dim strSQL As String
                Dim ds As DataTable
                Dim row As DataRow
                Dim FirmasPorLotedet As CLS_FirmasPorLoteDETInfo

                ' The same Id is used twice: first as the header key here, then as IdLote in the
                ' detail query below.
                strSQL = String.Format("SELECT * FROM {0} WHERE Id = {1}", _tableName, Id)
                ds = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                Dim FirmasPorLote As New CLS_FirmaPorLoteInfo

                ' Only the first row is read. When none is found, the object keeps its defaults
                ' but is still returned, and detail rows matching IdLote are still added to it.
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    With FirmasPorLote
                        ' IIf evaluates both branches, so each column is read even when it is
                        ' DBNull. The DBNull branch simply keeps the current property value.
                        .Id = IIf(IsDBNull(ds.Rows(0)("Id")), .Id, ds.Rows(0)("Id"))
                        .ClaveLote = IIf(IsDBNull(ds.Rows(0)("ClaveLote")), .ClaveLote, ds.Rows(0)("ClaveLote"))
                        .DescripcionLote = IIf(IsDBNull(ds.Rows(0)("DescripcionLote")), .DescripcionLote, ds.Rows(0)("DescripcionLote"))
                        .FechaFirmado = IIf(IsDBNull(ds.Rows(0)("FechaFirmado")), .FechaFirmado, ds.Rows(0)("FechaFirmado"))
                        .FolioLote = IIf(IsDBNull(ds.Rows(0)("FolioLote")), .FolioLote, ds.Rows(0)("FolioLote"))
                        .CicloFirmaId = IIf(IsDBNull(ds.Rows(0)("CicloFirmaId")), .CicloFirmaId, ds.Rows(0)("CicloFirmaId"))
                        .Paso = IIf(IsDBNull(ds.Rows(0)("Paso")), .Paso, ds.Rows(0)("Paso"))
                    End With
                End If

                strSQL = String.Format("SELECT * FROM {0} WHERE IdLote = {1}", _tableDETName, Id)
                ds = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)

                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then

                    For Each row In ds.Rows
                        FirmasPorLotedet = New CLS_FirmasPorLoteDETInfo
                        ' DBNull detail values become 0 or False instead of being skipped as in
                        ' the row-based header mapping.
                        FirmasPorLotedet.IdLote = If(IsDBNull(row("IdLote")), 0, row("IdLote"))
                        FirmasPorLotedet.IdDocumento = If(IsDBNull(row("IdDocumento")), 0, row("IdDocumento"))
                        FirmasPorLotedet.Devuelto = If(IsDBNull(row("Devuelto")), False, row("Devuelto"))
                        FirmasPorLote.Detalle.Add(FirmasPorLotedet)
                    Next row

                End If
                Return FirmasPorLote

            Catch ex As Exception
                ' A failure in either query is written to the console and rethrown as a new
                ' Exception carrying only the prefixed message text. Callers therefore see neither
                ' the original exception type nor any inner exception.
                Dim errorMessage As String = String.Format("Ocurrio el siguiente error tratando de extraer la Firma por Lote. Error: {0}", ex.Message)

                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)

            End Try
        End Function

        ''' <summary>
        ''' Permite insertar el registro
        ''' </summary>
        ''' <param name="FirmasPorLote">FirmasPorLote</param>
        ''' <returns>Id Insertado</returns>
        Public Function Insert(FirmasPorLote As CLS_FirmaPorLoteInfo) As Integer

            ' Nothing is rejected before any field is read.
            If FirmasPorLote Is Nothing Then
                Throw New Exception("Item a insertar no puede ser Nothing")
            End If

            ' Id is left out of the header fields. The method returns whatever Id InsertinBook
            ' reports.
            Dim values As New List(Of CLS_FieldValues)
            With FirmasPorLote
                values.Add(New CLS_FieldValues("ClaveLote", .ClaveLote, FieldType.Texto))
                values.Add(New CLS_FieldValues("DescripcionLote", .DescripcionLote, FieldType.Texto))
                values.Add(New CLS_FieldValues("FechaFirmado", .FechaFirmado, FieldType.Fecha))
                values.Add(New CLS_FieldValues("FolioLote", .FolioLote, FieldType.Numero))
                values.Add(New CLS_FieldValues("CicloFirmaId", .CicloFirmaId, FieldType.Numero))
                values.Add(New CLS_FieldValues("Paso", .Paso, FieldType.Numero))
            End With
            ' Each detail item becomes its own field list, in Detalle order. IdLote is sent as
            ' already stored on each item.
            Dim valuesdet As New List(Of List(Of CLS_FieldValues))
            For Each cosa As CLS_FirmasPorLoteDETInfo In FirmasPorLote.Detalle
                Dim other As New List(Of CLS_FieldValues)
                With cosa
                    other.Add(New CLS_FieldValues("IdLote", .IdLote, FieldType.Numero))
                    other.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, FieldType.Numero))
                    other.Add(New CLS_FieldValues("Devuelto", .Devuelto, FieldType.SiNo))
                End With
                valuesdet.Add(other)
            Next
            ' Header and detail lists go together under BookName, using this instance's
            ' ConnectionString.
            Dim id As Integer = InsertinBook(BookName, values, valuesdet, ConnectionString)
            Return id

        End Function
        ''' <summary>
        ''' Permite actualizar el registro
        ''' </summary>
        ''' <param name="FirmasPorLote">FirmasPorLote</param>
        ''' <returns>Integer</returns>
        Public Function update(FirmasPorLote As CLS_FirmaPorLoteInfo) As Integer

            ' Header and detail lists are built exactly as in Insert, so a column added there must
            ' be added here too.
            Dim values As New List(Of CLS_FieldValues)
            With FirmasPorLote
                values.Add(New CLS_FieldValues("ClaveLote", .ClaveLote, FieldType.Texto))
                values.Add(New CLS_FieldValues("DescripcionLote", .DescripcionLote, FieldType.Texto))
                values.Add(New CLS_FieldValues("FechaFirmado", .FechaFirmado, FieldType.Fecha))
                values.Add(New CLS_FieldValues("FolioLote", .FolioLote, FieldType.Numero))
                values.Add(New CLS_FieldValues("CicloFirmaId", .CicloFirmaId, FieldType.Numero))
                values.Add(New CLS_FieldValues("Paso", .Paso, FieldType.Numero))
            End With
            Dim valuesdet As New List(Of List(Of CLS_FieldValues))
            For Each cosa As CLS_FirmasPorLoteDETInfo In FirmasPorLote.Detalle
                Dim other As New List(Of CLS_FieldValues)
                With cosa
                    other.Add(New CLS_FieldValues("IdLote", .IdLote, FieldType.Numero))
                    other.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, FieldType.Numero))
                    other.Add(New CLS_FieldValues("Devuelto", .Devuelto, FieldType.SiNo))
                End With
                valuesdet.Add(other)
            Next
            ' The record is located by FirmasPorLote.Id, and the result is whatever UpdateinBook
            ' returns. No connection string is passed in this call.
            Return UpdateinBook(BookName, values, valuesdet, FirmasPorLote.Id)

        End Function

        ''' <summary>
        ''' Permite eliminar un registro
        ''' </summary>
        ''' <param name="Id">Integer</param>
        ''' <returns>Boolean</returns>
        Public Function Delete(Id As Integer) As Boolean

            Dim strSQL As String

            ' Only header rows are targeted, and the statement leaves the detail table alone. True
            ' is returned whatever the affected row count, so an unknown Id also yields True,
            ' while database errors propagate.
            strSQL = String.Format("DELETE FROM {0} WHERE Id = {1}", _tableName, Id)
            SqlHelper.ExecuteNonQuery(strSQL, ConnectionString)

            Return True

        End Function

        ''' <summary>
        ''' Permite eliminar un registro del detalle
        ''' </summary>
        ''' <param name="Id">identificador</param>
        ''' <param name="CicloId">identificador</param>
        ''' <param name="Paso">identificador</param>
        ''' <returns>Boolean</returns>
        Public Function DeleteDET(Id As Integer, CicloId As Integer, Paso As Integer) As Boolean
            Dim Result As Boolean
            Dim strSQL As String

            ' The subquery yields the header Id only when that header also has the given
            ' CicloFirmaId and Paso. For Id 5, cycle 2 and step 1 against a header stored with
            ' Paso 3, it yields no row, so no detail row matches and the method returns False.
            strSQL = String.Format("DELETE FROM {0} WHERE IdLote=(SELECT Id FROM {1} WHERE Id={2} AND CicloFirmaId={3} AND Paso={4})", _tableDETName, _tableName, Id, CicloId, Paso)
            ' True means at least one detail row was deleted.
            Result = SqlHelper.ExecuteNonQuery(strSQL, ConnectionString) > 0

            Return Result

        End Function

        ''' <summary>
        ''' Permite marcar el documento del lote como devuelto
        ''' </summary>
        ''' <param name="Id">identificador</param>
        ''' <param name="CicloId">identificador</param>
        ''' <param name="Paso">identificador</param>
        ''' <returns>Boolean</returns>
        Public Function MarcarDevueltoLoteDet(Id As Integer, CicloId As Integer, Paso As Integer) As Boolean
            Dim Result As Boolean
            Dim strSQL As String

            ' Every detail row of the matching batch is flagged, not a single document. The same
            ' header match on cycle and step applies as in DeleteDET.
            strSQL = String.Format("UPDATE {0} SET Devuelto =1 WHERE IdLote=(SELECT Id FROM {1} WHERE Id={2} AND CicloFirmaId={3} AND Paso={4})", _tableDETName, _tableName, Id, CicloId, Paso)
            ' False covers both a header that does not match and a matching batch with no detail
            ' rows.
            Result = SqlHelper.ExecuteNonQuery(strSQL, ConnectionString) > 0

            Return Result

        End Function

        ''' <summary>
        ''' Permite obtener el datatable de ayuda
        ''' </summary>
        ''' <returns>DataTable</returns>
        Public Function GetSimpleHelpTable() As DataTable

            Dim dt As DataTable
            Dim strSQL As String

            ' Only Id and DescripcionLote are selected, giving a two-column list of all batches
            ' for lookup use.
            strSQL = String.Format("SELECT {0}, {1} FROM {2}", "Id", "DescripcionLote", _tableName)
            dt = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)

            Return dt

        End Function

#End Region

    End Class

End Namespace
