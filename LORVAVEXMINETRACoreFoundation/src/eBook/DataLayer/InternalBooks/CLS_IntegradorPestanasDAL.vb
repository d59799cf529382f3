' Reads and writes the tab records of the "iIntegradorPestanas" book through the connection held
' in ConnectionString. Each query method first asks CLS_MAESTRA for the book's table name, builds
' the SQL by string formatting, runs it with SqlHelper.ExecuteDatatable, and turns rows into
' CLS_IntegradorPestanasInfo through the DataRow overload of GetEntityObject. Insert and Update
' instead pass a list of CLS_FieldValues to Functions.InsertinBook or UpdateinBook, giving them
' the book name rather than a table name. Every method catches any exception, writes a prefixed
' message to the console and throws a new Exception that carries only that message text, not the
' inner exception.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
    Public Class CLS_IntegradorPestanasDAL
        ''' <summary>
        ''' The methods below pass the same literal "iIntegradorPestanas" directly rather than
        ''' reading this constant, so renaming the book means changing every occurrence.
        ''' </summary>
        Public Const BookName As String = "iIntegradorPestanas"

        ''' <summary>
        ''' Shared by every call in this class: it goes to each CLS_MAESTRA instance, to SqlHelper
        ''' and to the Functions helpers.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()

            ' Both checks must pass before anything is copied; if CONFIG is Nothing or its string
            ' is empty, ConnectionString stays Nothing and the caller must set it before using any
            ' data method.
            If [GLOBAL].CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                End If
            End If

        End Sub

        ''' <summary>
        ''' Obtiene un objeto entidad del libro CLS_IntegradorPestanas 
        ''' </summary>
        ''' <returns>Instancia de objeto complejo CLS_IntegradorPestanasInfo</returns>
        ''' <history>
        ''' 	10/08/2015 Created
        ''' </history>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_IntegradorPestanasInfo
            ' Returns Nothing when no row has the given Id, because the function then ends without
            ' reaching a Return.
            Try
                Dim bookControl As New CLS_MAESTRA()
                bookControl.ConnectionString = Me.ConnectionString

                ' An empty or null table name takes the Else branch and throws, which the Catch
                ' below wraps into the prefixed message.
                Dim tableName As String = bookControl.GetHeaderTableName("iIntegradorPestanas")

                If Not String.IsNullOrEmpty(tableName) Then
                    ' Id is an Integer, so it lands in the text as a plain number; for example, Id
                    ' = 7 yields "select * from <table> where id=7".
                    Dim sql As String = String.Format("select * from {0} where id={1}", tableName, Id)

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Only the first matching row is mapped; any further rows with the same id
                        ' are ignored.
                        Return GetEntityObject(dt.Rows(0))
                    End If

                Else
                    Throw New Exception(String.Format("No es posible obtener el objeto de la tabla {0}", "iIntegradorPestanas"))
                End If

            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::GetEntityObject::Error al obtener el objeto de datos. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Looks up the Id of one tab by its configuration and page name, returning 0 when no row
        ''' matches.
        ''' </summary>
        Public Function GetTabId_ByIntregadorIdAndTabName(ByVal idIntegrador As Integer, ByVal PageName As String) As Integer
            Dim id As Integer = 0
            Try
                Dim bookControl As New CLS_MAESTRA()
                bookControl.ConnectionString = Me.ConnectionString

                Dim tableName As String = bookControl.GetHeaderTableName("iIntegradorPestanas")
                If Not String.IsNullOrEmpty(tableName) Then
                    ' Single quotes are doubled so that a name like O'Neil becomes 'O''Neil'
                    ' inside the literal. The value becomes the LIKE pattern, so % or _ in
                    ' PageName act as wildcards. Only the column is lowered; the argument goes in
                    ' as given.
                    Dim sql As String = String.Format("select id from {0} where idConfiguracion={1} and lower(PageName) like '{2}'", tableName, idIntegrador, Replace(PageName, "'", "''"))
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' The Id is read as text, trimmed and converted; a value that is not
                        ' numeric makes CType throw, and the Catch wraps that error.
                        id = CType(dt.Rows(0)("Id").ToString.Trim, Integer)
                        Return id
                    End If
                Else
                    Throw New Exception(String.Format("No es posible obtener el objeto de la tabla {0}", "iIntegradorPestanas"))
                End If
            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::GetEntityObject::Error al obtener el objeto de datos. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try
            ' Reached only when the query returns no rows, so the result stays 0.
            Return id
        End Function

        ''' <summary>
        ''' Maps one DataRow to an entity; both the Id lookup and FindBy build their results through
        ''' this method. A Nothing row throws instead of returning Nothing.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As CLS_IntegradorPestanasInfo
            Try
                If Row IsNot Nothing Then
                    Dim info As New CLS_IntegradorPestanasInfo
                    With info
                        ' Every column named here must exist in the row, or the DataRow indexer
                        ' throws; the "select *" queries in this class provide them. Nullable
                        ' columns are skipped on DBNull, so those properties keep whatever
                        ' defaults a new info object has.
                        If Not IsDBNull(Row("conbook_eb_iIntegradorPestanas")) Then
                            .BookId = Row("conbook_eb_iIntegradorPestanas")
                        End If

                        If Not IsDBNull(Row("Id")) Then
                            .Id = Row("Id")
                        End If

                        ' Text columns need no DBNull check, because DBNull.ToString() gives an
                        ' empty string; values are trimmed before they are stored.
                        .PageDescription = Row("PageDescription").ToString().Trim()
                        .PageName = Row("PageName").ToString().Trim()
                        .RelationFieldName = Row("RelationFieldName").ToString().Trim()

                        If Not IsDBNull(Row("RelationType")) Then
                            ' RelationType is stored as a number and is cast to the entity's
                            ' eRelationType enum.
                            .RelationType = CType(Row("RelationType"), CLS_IntegradorPestanasInfo.eRelationType)
                        End If

                        If Not IsDBNull(Row("idConfiguracion")) Then
                            .IdConfiguracion = Row("idConfiguracion")
                        End If

                        If Not IsDBNull(Row("ViewId")) Then
                            .ViewId = Row("ViewId")
                        End If
                        If Not IsDBNull(Row("OrderIndex")) Then
                            .OrderIndex = Row("OrderIndex")
                        End If
                        If Not IsDBNull(Row("CampoPadreRelacional")) Then
                            .CampoPadreRelacional = Row("CampoPadreRelacional")
                        End If
                    End With
                    Return info
                Else
                    Throw New Exception("No es posible obtener el objeto de la fila")
                End If
            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::GetEntityObject::Error al obtener el objeto de datos. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever Functions.InsertinBook returns. Id is not in the field list, so any Id
        ''' set on the argument is not written by this call.
        ''' </summary>
        Public Function Insert(ByVal Additional As CLS_IntegradorPestanasInfo) As Integer
            Dim result As Integer
            Try
                If Additional IsNot Nothing Then
                    With Additional
                        Dim fields As New List(Of CLS_FieldValues)
                        ' Each entry pairs a column name with its value and a FieldType; numeric
                        ' columns use Numero and text columns use Texto, and the Functions helper
                        ' receives that type with each value.
                        fields.Add(New CLS_FieldValues("conbook_eb_iIntegradorPestanas", .BookId, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("PageDescription", .PageDescription, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("PageName", .PageName, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("RelationFieldName", .RelationFieldName, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("RelationType", CType(.RelationType, CLS_IntegradorPestanasInfo.eRelationType), ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("idConfiguracion", .IdConfiguracion, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("ViewId", .ViewId, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("OrderIndex", .OrderIndex, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("CampoPadreRelacional", .CampoPadreRelacional, ModEnums.FieldType.Texto))

                        ' Receives the book name, not the table name from CLS_MAESTRA, plus
                        ' Nothing as the third argument.
                        result = Functions.InsertinBook("iIntegradorPestanas", fields, Nothing, Me.ConnectionString)
                    End With
                Else
                    Throw New Exception("No se puede insertar un objeto nulo en el libro")
                End If
            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::Insert::Error al actualizar el objeto. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Same field list as Insert, plus Id first; .Id is also passed separately to UpdateinBook
        ''' to pick the record to change.
        ''' </summary>
        Public Function Update(ByVal Additional As CLS_IntegradorPestanasInfo) As Integer
            Dim result As Integer

            Try
                If Additional IsNot Nothing Then
                    With Additional
                        Dim fields As New List(Of CLS_FieldValues)
                        fields.Add(New CLS_FieldValues("Id", .Id, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("conbook_eb_iIntegradorPestanas", .BookId, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("PageDescription", .PageDescription, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("PageName", .PageName, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("RelationFieldName", .RelationFieldName, ModEnums.FieldType.Texto))
                        fields.Add(New CLS_FieldValues("RelationType", CType(.RelationType, CLS_IntegradorPestanasInfo.eRelationType), ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("idConfiguracion", .IdConfiguracion, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("ViewId", .ViewId, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("OrderIndex", .OrderIndex, ModEnums.FieldType.Numero))
                        fields.Add(New CLS_FieldValues("CampoPadreRelacional", .CampoPadreRelacional, ModEnums.FieldType.Texto))
                        result = Functions.UpdateinBook("iIntegradorPestanas", fields, Nothing, .Id, Me.ConnectionString)
                    End With
                Else
                    Throw New Exception("No se puede insertar un objeto nulo en el libro")
                End If
            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::Update::Error al actualizar el objeto. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Query by example: a fresh CLS_IntegradorPestanasInfo supplies default values, and each
        ''' listed property of Additional that differs from its default adds one condition. A
        ''' property left at its default does not filter, so a search for a value equal to the
        ''' default cannot be expressed. ViewId and CampoPadreRelacional never filter. Returns
        ''' Nothing when no rows match or the table name is empty; only a Nothing argument throws.
        ''' </summary>
        Public Function FindBy(ByVal Additional As CLS_IntegradorPestanasInfo) As List(Of CLS_IntegradorPestanasInfo)

            Dim oList As List(Of CLS_IntegradorPestanasInfo) = Nothing

            Try
                If Additional IsNot Nothing Then
                    Dim bookControl As New CLS_MAESTRA()
                    bookControl.ConnectionString = Me.ConnectionString

                    Dim tableName As String = bookControl.GetHeaderTableName("iIntegradorPestanas")
                    If Not String.IsNullOrEmpty(tableName) Then
                        Dim info As New CLS_IntegradorPestanasInfo
                        Dim sql As New Text.StringBuilder()
                        With Additional

                            If .BookId <> info.BookId Then
                                ' " AND " is added only when the builder already holds a
                                ' condition, so conditions join as "a AND b" with no leading AND.
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If
                                ' For example, BookId = 3 and Id = 12, both differing from the
                                ' defaults, build "conbook_eb_iIntegradorPestanas= 3 AND Id= 12".
                                sql.Append(String.Format("{0}= {1}", "conbook_eb_iIntegradorPestanas", .BookId))
                            End If

                            If .Id <> info.Id Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If
                                sql.Append(String.Format("{0}= {1}", "Id", .Id))
                            End If

                            ' Text properties are compared trimmed and upper-cased, so a change
                            ' only in case or surrounding spaces adds no condition. Trim is called
                            ' on both objects, so these properties must not be Nothing on either.
                            If .PageDescription.Trim().ToUpper() <> info.PageDescription.Trim().ToUpper() Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If
                                ' The result of Funciones.sqlEscape is placed right after LIKE,
                                ' with no quotes added here.
                                sql.Append(String.Format("{0} LIKE {1}", "PageDescription", Funciones.sqlEscape(.PageDescription)))
                            End If

                            If .PageName.Trim().ToUpper() <> info.PageName.Trim().ToUpper() Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If
                                sql.Append(String.Format("{0} LIKE {1}", "PageName", Funciones.sqlEscape(.PageName)))
                            End If

                            If .RelationFieldName.Trim().ToUpper() <> info.RelationFieldName.Trim().ToUpper() Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If
                                sql.Append(String.Format("{0} LIKE {1}", "RelationFieldName", Funciones.sqlEscape(.RelationFieldName)))
                            End If

                            If .RelationType <> info.RelationType Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If
                                ' The enum is written as its integer value through CInt, the same
                                ' number that GetEntityObject reads back from this column.
                                sql.Append(String.Format("{0}= {1}", "RelationType", CInt(.RelationType)))
                            End If

                            If (.IdConfiguracion <> info.IdConfiguracion) Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If

                                sql.Append(String.Format("{0}= {1}", "idConfiguracion", .IdConfiguracion))
                            End If
                            If (.OrderIndex <> info.OrderIndex) Then
                                If Not String.IsNullOrEmpty(sql.ToString().Trim()) Then
                                    sql.Append(" AND ")
                                End If

                                sql.Append(String.Format("{0}= {1}", "OrderIndex", .OrderIndex))
                            End If

                        End With

                        ' The always-true " 1.1=1.1 " keeps the WHERE clause valid when no
                        ' property differs. With all defaults the query becomes "where  1.1=1.1 "
                        ' and returns every row.
                        If Not String.IsNullOrEmpty(sql.ToString()) Then
                            sql.Append(" AND ")
                        End If
                        sql.Append(" 1.1=1.1 ")

                        ' Results are sorted by OrderIndex in ascending order.
                        Dim findSql As String = String.Format("select * from {0} where {1} order by {2} asc", tableName, sql.ToString, "OrderIndex")

                        Dim dt = SqlHelper.ExecuteDatatable(findSql, Me.ConnectionString)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            oList = New List(Of CLS_IntegradorPestanasInfo)
                            For Each Row As DataRow In dt.Rows
                                ' Each row goes through the DataRow overload; if one row fails to
                                ' map, the whole call throws and no partial list is returned.
                                oList.Add(GetEntityObject(Row))
                            Next
                            Return oList
                        End If
                    End If
                Else
                    Throw New Exception("No es posible obtener el objeto del Libro CLS_IntegradorPestanas")
                End If
            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::FindBy::Error al obtener el objeto de datos. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try

            Return oList
        End Function


        ''' <summary>
        ''' Joins the header table found through CLS_MAESTRA (alias t2) with the
        ''' conbook_eb_iIntegradorPestanas table (alias t5), matching t5's
        ''' conbook_eb_iIntegradorPestanas column to t2.Id. It returns idConfiguracion from the
        ''' header with the tab columns for every configuration, sorted by the tab's OrderIndex. The
        ''' DataTable from SqlHelper is returned as is, with no empty check.
        ''' </summary>
        Public Function GetSimpleReport() As DataTable

            Try
                Dim bookControl As New CLS_MAESTRA()
                bookControl.ConnectionString = Me.ConnectionString

                Dim tableName As String = bookControl.GetHeaderTableName("iIntegradorPestanas")
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim sql As New System.Text.StringBuilder()
                    With sql
                        ' Each fragment is added with AppendLine, so the SQL spans several lines.
                        ' Leading spaces and commas in the fragments keep the tokens apart.
                        .AppendLine(String.Format("select t2.{0}", "idConfiguracion"))
                        .AppendLine(String.Format(",t5.{0}", "Id", "IdPestana"))
                        .AppendLine(String.Format(",t5.{0},t5.{1}", "PageName", "PageDescription"))
                        .AppendLine(String.Format(",t5.{0},t5.{1}", "RelationFieldName", "RelationType"))
                        .AppendLine(String.Format(",t5.{0}", "OrderIndex"))
                        .AppendLine(String.Format(" from {0} t2", tableName))
                        ' This table name is fixed in the text, unlike the header table, whose
                        ' name comes from GetHeaderTableName.
                        .AppendLine(String.Format(" join conbook_eb_iIntegradorPestanas t5 on t5.{0}", "conbook_eb_iIntegradorPestanas"))
                        .AppendLine(String.Format("=t2.{0}", "Id"))
                        .AppendLine(String.Format(" order by t5.{0}", "OrderIndex"))
                    End With

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql.ToString, Me.ConnectionString)
                    Return dt

                Else
                    Throw New Exception(String.Format("No se ha encontrado el libro: [{0}]", "iIntegradorPestanas"))
                End If

            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::GetSimpleReport::Error al obtener la cosnulta. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try

        End Function

        ''' <summary>
        ''' Builds the same join as GetSimpleReport, limited to one configuration. idConfig is an
        ''' Integer and goes into the text as a plain number; for example, idConfig = 4 adds " where
        ''' t2.idConfiguracion=4".
        ''' </summary>
        Public Function GetSimpleReportByIdConfig(idConfig As Integer) As DataTable

            Try
                Dim bookControl As New CLS_MAESTRA()
                bookControl.ConnectionString = Me.ConnectionString

                Dim tableName As String = bookControl.GetHeaderTableName("iIntegradorPestanas")
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim sql As New System.Text.StringBuilder()
                    With sql
                        .AppendLine(String.Format("select t2.{0}", "idConfiguracion"))
                        .AppendLine(String.Format(",t5.{0}", "Id", "IdPestana"))
                        .AppendLine(String.Format(",t5.{0},t5.{1}", "PageName", "PageDescription"))
                        .AppendLine(String.Format(",t5.{0},t5.{1}", "RelationFieldName", "RelationType"))
                        .AppendLine(String.Format(",t5.{0}", "OrderIndex"))
                        .AppendLine(String.Format(" from {0} t2", tableName))
                        .AppendLine(String.Format(" join conbook_eb_iIntegradorPestanas t5 on t5.{0}", "conbook_eb_iIntegradorPestanas"))
                        .AppendLine(String.Format("=t2.{0}", "Id"))
                        .AppendLine(String.Format(" where t2.{0}={1}", "idConfiguracion", idConfig))
                        ' Unlike GetSimpleReport, the sort key here is t2.OrderIndex, taken from
                        ' the header table rather than the tab table.
                        .AppendLine(String.Format(" order by t2.{0}", "OrderIndex"))
                    End With

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql.ToString, Me.ConnectionString)
                    Return dt

                Else
                    Throw New Exception(String.Format("No se ha encontrado el libro: [{0}]", "iIntegradorPestanas"))
                End If

            Catch ex As Exception
                Dim errorMsg As String = String.Format("CLS_IntegradorPestanasDAL::GetSimpleReport::Error al obtener la cosnulta. Error: [{0}]", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try

        End Function


    End Class
End Namespace
