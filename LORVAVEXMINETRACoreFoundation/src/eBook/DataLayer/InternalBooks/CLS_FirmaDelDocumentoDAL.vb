' Reads and writes rows of the iFirmaDelDocumento book, resolving its physical table once in the
' constructor and reusing it in the select, delete and lookup queries. Queries are composed with
' String.Format and run through SqlHelper. Single-record lookups hand their first or only row to
' GetEntityObject(DataRow), which maps it into a CLS_FirmaDelDocumentoInfo. Insert and Update go
' the other way: they turn an info object into a list of CLS_FieldValues that
' Functions.InsertinBook or UpdateinBook write by book name rather than by table name. The trigger
' helpers at the end query their own trigger tables and do not use the resolved table name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Namespace eBook.DataLayer.InternalBooks

    Public Class CLS_FirmaDelDocumentoDAL

        ''' <summary>
        ''' Physical table name looked up from BookName. It stays empty when the constructor finds
        ''' no system connection string, and every query that formats it into FROM then has no table
        ''' name.
        ''' </summary>
        Private _SchemaName As String = String.Empty
        Public Const BookName As String = "iFirmaDelDocumento"
        ''' <summary>
        ''' Setting this after construction redirects every query, but _SchemaName is resolved only
        ''' in the constructor and is never looked up again.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' Both the global config and a non-empty system connection string are required before
            ' the table lookup runs; otherwise the object keeps no connection and an empty table
            ' name.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso
               (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Else
                Return
            End If
            Dim Mvalue As New CLS_MAESTRA
            ' Resolves the physical table for BookName through CLS_MAESTRA. The select, delete and
            ' lookup queries below format this name into their FROM clause.
            _SchemaName = Mvalue.GetHeaderTableName(BookName)
        End Sub

#Region "Select"


        ''' <summary>
        ''' get the data from the row passed and instantiate a FirmaDelDocumentoInfo object (datarow) 
        ''' </summary>
        ''' <param name="Row">Datarow to extract data from</param>
        ''' <returns>instance of FirmaDelDocumentoInfo with data</returns>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_FirmaDelDocumentoInfo

            ' A Nothing row yields this object with its default field values, not Nothing.
            Dim FirmaDelDocumentoInfo As New CLS_FirmaDelDocumentoInfo
            If Row IsNot Nothing Then
                With FirmaDelDocumentoInfo

                    ' DBNull columns are skipped, leaving the property at its default. A column
                    ' missing from the row makes DataRow.Item throw, so the source query must
                    ' return all of these columns.
                    If Not IsDBNull(Row.Item("Id")) Then .Id = CInt(Row.Item("Id"))
                    If Not IsDBNull(Row.Item("FechaFirmado")) Then .FechaFirmado = CDate(Row.Item("FechaFirmado"))
                    If Not IsDBNull(Row.Item("GrupoFirmante")) Then .GrupoFirmante = CInt(Row.Item("GrupoFirmante"))
                    ' Text columns need no DBNull check, because DBNull.ToString gives an empty
                    ' string, so a null Iniciales becomes empty after Trim.
                    .Iniciales = Row.Item("Iniciales").ToString.Trim
                    If Not IsDBNull(Row.Item("DocId")) Then .DocId = CInt(Row.Item("DocId"))
                    If Not IsDBNull(Row.Item("Ciclo")) Then .Ciclo = CInt(Row.Item("Ciclo"))
                    .FirmaEncriptada = Row.Item("FirmaEncriptada").ToString.Trim
                    If Not IsDBNull(Row.Item("Cancelada")) Then .Cancelada = CInt(Row.Item("Cancelada"))
                    If Not IsDBNull(Row.Item("FechaCancelacion")) Then .FechaCancelacion = CDate(Row.Item("FechaCancelacion"))
                    If Not IsDBNull(Row.Item("GrupoOrden")) Then .GrupoOrden = CInt(Row.Item("GrupoOrden"))
                    If Not IsDBNull(Row.Item("DocumentoBookId")) Then .DocumentoBookId = CInt(Row.Item("DocumentoBookId"))
                    ' CBool turns any non-zero numeric value into True.
                    If Not IsDBNull(Row.Item("Devuelto")) Then .Devuelto = CBool(Row.Item("Devuelto"))
                    If Not IsDBNull(Row.Item("FechaDevolucion")) Then .FechaDevolucion = CDate(Row.Item("FechaDevolucion"))

                End With
            End If

            Return FirmaDelDocumentoInfo

        End Function

        ''' <summary>
        ''' Returns a datatable with all the records in the underlying table, be patient about execution time
        ''' </summary>
        Public Function GetEntityObject() As DataTable

            ' There is no WHERE clause, so the whole table is loaded into memory.
            Dim Sql As String = "SELECT * FROM {0} "
            Sql = String.Format(Sql, _SchemaName)
            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)

        End Function

        ''' <summary>
        ''' Returns the requested record
        ''' </summary>
        ''' <returns> FirmaDelDocumentoInfo object if data or nothing if nothing </returns>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_FirmaDelDocumentoInfo

            Dim Sql As String = "SELECT * FROM {0} where Id={1}"
            ' Id is an Integer and formats as a bare number; for example, Id 42 gives where Id=42.
            Sql = String.Format(Sql, _SchemaName, Id)
            Dim MyDataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)
            ' If several rows share the Id, only the first is mapped. Nothing is returned both
            ' when SqlHelper returns Nothing and when no row matches.
            If MyDataTable IsNot Nothing AndAlso MyDataTable.Rows.Count > 0 Then
                Return GetEntityObject(MyDataTable.Rows(0))
            Else
                Return Nothing
            End If

        End Function

#End Region

#Region "Insert"

        ''' <summary>
        ''' Inserts a record into the underlying table
        ''' </summary>
        ''' <param name="FirmaDelDocumentoInfo">An instance of FirmaDelDocumentoInfo with the data to be added</param>
        ''' <returns>Id of created record</returns>
        Public Function Insert(ByVal FirmaDelDocumentoInfo As CLS_FirmaDelDocumentoInfo) As Integer

            ' With a Nothing argument the function reaches its end without a Return, so VB hands
            ' back 0.
            If (Not FirmaDelDocumentoInfo Is Nothing) Then
                With FirmaDelDocumentoInfo
                    Dim MyFieldValues As New List(Of CLS_FieldValues)
                    ' FechaFirmado is always sent, even when unset, unlike the two optional dates
                    ' below.
                    MyFieldValues.Add(New CLS_FieldValues("FechaFirmado", .FechaFirmado, ModEnums.FieldType.Fecha))
                    MyFieldValues.Add(New CLS_FieldValues("GrupoFirmante", .GrupoFirmante, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("Iniciales", .Iniciales, ModEnums.FieldType.Texto))
                    MyFieldValues.Add(New CLS_FieldValues("DocId", .DocId, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("Ciclo", .Ciclo, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("FirmaEncriptada", .FirmaEncriptada, ModEnums.FieldType.Texto))
                    MyFieldValues.Add(New CLS_FieldValues("Cancelada", .Cancelada, ModEnums.FieldType.SiNo))
                    ' A date equal to Nothing, the unset default, is left out of the field list,
                    ' so no value is written for it. FechaDevolucion follows the same rule.
                    If (.FechaCancelacion <> Nothing) Then
                        MyFieldValues.Add(New CLS_FieldValues("FechaCancelacion", .FechaCancelacion, ModEnums.FieldType.Fecha))
                    End If
                    MyFieldValues.Add(New CLS_FieldValues("GrupoOrden", .GrupoOrden, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("DocumentoBookId", .DocumentoBookId, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("Devuelto", .Devuelto, ModEnums.FieldType.SiNo))
                    If (.FechaDevolucion <> Nothing) Then
                        MyFieldValues.Add(New CLS_FieldValues("FechaDevolucion", .FechaDevolucion, ModEnums.FieldType.Fecha))
                    End If

                    ' Writes by book name, not by _SchemaName, so the insert does not rely on the
                    ' table lookup done in the constructor. The helper's result is returned as the
                    ' new record's Id.
                    Return Functions.InsertinBook(BookName, MyFieldValues, Nothing, ConnectionString)

                End With
            End If

        End Function

#End Region

#Region "Update"

        ''' <summary>
        ''' Updates a record in the underlying table
        ''' </summary>
        ''' <param name="FirmaDelDocumentoInfo">An instance of FirmaDelDocumentoInfo with the data to be updated</param>
        ''' <returns>Id of created record</returns>
        Public Function Update(ByVal FirmaDelDocumentoInfo As CLS_FirmaDelDocumentoInfo) As Integer

            ' As in Insert, Nothing input returns 0 without touching the database.
            If (Not FirmaDelDocumentoInfo Is Nothing) Then
                With FirmaDelDocumentoInfo

                    Dim MyFieldValues As New List(Of CLS_FieldValues)
                    MyFieldValues.Add(New CLS_FieldValues("FechaFirmado", .FechaFirmado, ModEnums.FieldType.Fecha))
                    MyFieldValues.Add(New CLS_FieldValues("GrupoFirmante", .GrupoFirmante, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("Iniciales", .Iniciales, ModEnums.FieldType.Texto))
                    MyFieldValues.Add(New CLS_FieldValues("DocId", .DocId, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("Ciclo", .Ciclo, ModEnums.FieldType.Numero))


                    MyFieldValues.Add(New CLS_FieldValues("Cancelada", .Cancelada, ModEnums.FieldType.SiNo))
                    ' Unset cancellation and return dates are omitted from the update list rather
                    ' than sent as the default date.
                    If (.FechaCancelacion <> Nothing) Then
                        MyFieldValues.Add(New CLS_FieldValues("FechaCancelacion", .FechaCancelacion, ModEnums.FieldType.Fecha))
                    End If
                    MyFieldValues.Add(New CLS_FieldValues("GrupoOrden", .GrupoOrden, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("DocumentoBookId", .DocumentoBookId, ModEnums.FieldType.Numero))
                    MyFieldValues.Add(New CLS_FieldValues("Devuelto", .Devuelto, ModEnums.FieldType.SiNo))
                    If (.FechaDevolucion <> Nothing) Then
                        MyFieldValues.Add(New CLS_FieldValues("FechaDevolucion", .FechaDevolucion, ModEnums.FieldType.Fecha))
                    End If
                    ' The row is targeted by .Id, so the info object must carry the Id of an
                    ' existing record, such as one obtained from GetEntityObject(Id).
                    Return Functions.UpdateinBook(BookName, MyFieldValues, Nothing, .Id, ConnectionString)

                End With

            End If

        End Function

#End Region

#Region "Delete"

        ''' <summary>
        ''' Deletes a record from the underlying table
        ''' </summary>
        ''' <param name="Id">Identifier of record to be deleted</param>
        ''' <returns>Number of records affected</returns>
        Public Function Delete(ByVal Id As Integer) As Integer

            ' SELECT @@ROWCOUNT in the same batch returns how many rows the DELETE removed, which
            ' is 0 when no row had that Id.
            Dim Sql As String = "DELETE  FROM {0} where Id={1}; SELECT @@ROWCOUNT"
            Sql = String.Format(Sql, _SchemaName, Id)

            ' Assigning to the function name sets the return value, and the scalar object is
            ' converted to Integer implicitly.
            Delete = SqlHelper.ExecuteScalar(Sql, ConnectionString)

        End Function

#End Region

#Region "Functional Access"

        ''' <summary>
        ''' Returns all records in the underlying table matching the parameters
        ''' </summary>
        ''' <param name="GroupCode">Group code to retrieve</param>
        ''' <returns>DataTable with all records</returns>
        Public Function GetEntityObjectByGrupo(ByVal GroupCode As Integer) As DataTable

            Dim Sql As String = "SELECT * FROM {0} where {1}={2}"
            ' Filters on the GrupoFirmante column; for example, GroupCode 3 gives where
            ' GrupoFirmante=3.
            Sql = String.Format(Sql, _SchemaName, "GrupoFirmante", GroupCode)

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)

        End Function


        Public Function getEntityObjectByCicloDocumentoDataTable(ByVal CicloId As Integer, ByVal DocId As Integer) As DataTable
            Dim sql As String = "SELECT * FROM {0} WHERE {1} = {2} AND {3} = {4} "
            ' Returns every row for one Ciclo and DocId, including cancelled ones.
            sql = String.Format(sql, _SchemaName, "Ciclo", CicloId, "DocId", DocId)
            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        End Function

        Public Function getEntityObjectByCicloDocumentoCancelar(ByVal CicloId As Integer, ByVal DocId As Integer, ByVal GrupoOrden As Integer) As CLS_FirmaDelDocumentoInfo
            Dim sql As String = "SELECT * FROM {0} WHERE {1} = {2} AND {3} = {4} AND {5} = {6}"
            sql = String.Format(sql, _SchemaName, "Ciclo", CicloId, "DocId", DocId, "GrupoOrden", GrupoOrden)
            Dim dtl As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)
            ' Only an exact single match is mapped. Zero rows, or two or more rows for the same
            ' Ciclo, DocId and GrupoOrden, all yield Nothing.
            If dtl IsNot Nothing AndAlso dtl.Rows.Count = 1 Then
                Return GetEntityObject(dtl.Rows.Item(0))
            Else
                Return Nothing
            End If

        End Function

        Public Function getEntityObjectsbyCicloGrupo(ByVal CicloId As Integer, GrupoId As Integer) As DataTable
            Dim Sql As String = "SELECT * FROM {0} where {1}={2} and {3}={4}"
            ' Filters on Ciclo and GrupoFirmante together.
            Sql = String.Format(Sql, _SchemaName, "Ciclo", CicloId, "GrupoFirmante", GrupoId)
            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        End Function

        ''' <summary>
        ''' Retorna las firmas de documentos en un determinado ciclo
        ''' </summary>
        Public Function getEntityObjectByIdDoc(ByVal IdCiclo As Integer, IdDoc As Integer, Cancelado As Integer) As DataTable
            Dim GroupTable As String = "GroupTable"
            Dim MaestraTable As String = String.Empty
            Dim Mvalue As New CLS_MAESTRA
            ' Resolves the physical table of the GroupTable book so that its TitleBook column can
            ' be joined in.
            MaestraTable = Mvalue.GetHeaderTableName(GroupTable)
            ' The comma join with AA.DocumentoBookId=BB.Id acts as an inner join, so rows whose
            ' DocumentoBookId has no match in the group table are dropped from the result.
            Dim Sql As String = "Select AA.*,BB.TitleBook from {0} AA, {1} BB where AA.DocumentoBookId=BB.Id and AA.Ciclo = {2} and AA.DocId={3} {4}"
            ' Only Cancelado = 1 adds the Cancelada=0 filter and hides cancelled rows; 0 or any
            ' other value returns them all.
            Sql = String.Format(Sql, _SchemaName, MaestraTable, IdCiclo, IdDoc, If(Cancelado = 1, " and Cancelada=0", String.Empty))

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        End Function

        Public Function ExistsDefaultTrigger_Config(trigger As Integer) As Boolean
            Dim query As String
            Dim triel As DataTable
            Try
                query = ""
                ' A trigger value of 0 selects the ResultTrigger default table, and any other
                ' value selects the ResultActionTrigger one.
                query = String.Format("Select Editor as ResultTriggerTable from iDefault_{0}", If(trigger = 0, "ResultTrigger", "ResultActionTrigger"))
                triel = SqlHelper.ExecuteDatatable(query, ConnectionString)
                ' True means the query ran and returned at least one row; an empty table gives
                ' False.
                If Not (triel Is Nothing) AndAlso triel.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try


        End Function


        Public Function ExistsBookTrigger(ByVal trigger As Integer) As Boolean
            Dim query As String
            Dim triel As DataTable
            Try
                query = String.Empty
                ' Same test as ExistsDefaultTrigger_Config, but against the tables prefixed only
                ' with i instead of iDefault_.
                query = String.Format("Select Editor as ResultTriggerTable from i{0}", If(trigger = 0, "ResultTrigger", "ResultActionTrigger"))
                triel = SqlHelper.ExecuteDatatable(query, ConnectionString)
                If Not (triel Is Nothing) AndAlso triel.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function


        Public Function getTriggerData(ByVal trigger As String) As String
            Dim RowIndex As Integer
            Dim TriggerTable As DataTable
            ' Returned when the query fails, when it yields no rows, or when no text falls in the
            ' copied range.
            Dim DefaultValue As String = "DEFAULT_TRIGGER_DATA"
            Dim Searching As Boolean = True
            Try
                Dim Result As String = String.Empty
                Dim query As String = String.Empty
                query = String.Format("QUERY_TRIGGER_TEXT {0}", trigger)
                TriggerTable = SqlHelper.ExecuteDatatable(query, ConnectionString)
                If TriggerTable IsNot Nothing AndAlso TriggerTable.Rows.Count > 0 Then
                    RowIndex = 0
                    ' RowIndex is incremented on every pass in both branches, so it always equals
                    ' the index of the current row.
                    For Each Row As DataRow In TriggerTable.Rows
                        Dim Line As String = Row.Item("TRIGGER_TEXT").ToString.Trim
                        ' Rows are skipped until one whose trimmed text equals TRIGGER_START.
                        ' After that, Searching stays False and every later row goes to the copy
                        ' branch.
                        If Searching AndAlso Line <> "TRIGGER_START" Then
                            RowIndex += 1
                        Else
                            Searching = False
                            ' A row is copied only when its index is at least 5 and it is not the
                            ' last row. For example, with 10 rows and the marker at index 2, rows
                            ' 5 to 8 are concatenated. The marker row itself is copied only if its
                            ' index is already 5 or more.
                            If RowIndex > 4 And RowIndex <= TriggerTable.Rows.Count - 2 Then
                                ' Appends the untrimmed text with no separator; trimming is used
                                ' only to match the marker.
                                Result = Result + TriggerTable.Rows(RowIndex).Item("TRIGGER_TEXT")
                            End If
                            RowIndex += 1
                        End If
                    Next
                    ' If no marker is found, or every copied row is empty, Result stays empty and
                    ' the default is returned.
                    Return If(Not String.IsNullOrEmpty(Result), Result, DefaultValue)
                End If
                Return DefaultValue
            Catch ex As Exception
                Return DefaultValue
            End Try
        End Function

#End Region

    End Class


End Namespace
