' Reads and writes satellite product records in two stores: a book table in the system database,
' whose real name is looked up at construction, and a table named after BookName, reached through
' the corporate connection string and scoped by project and license serial.
' GetEntityObject(DataRow) is the one mapper behind every typed read, so a change to column
' handling there affects all lookups. System-database inserts and updates go through
' Functions.InsertinBook and UpdateinBook. The corporate-database methods build their SQL text
' directly and pass each text value through SqlText. Each public function rethrows failures as a
' plain Exception carrying the operation name and the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>
    ''' An instance holds the connection string and resolved table name that the constructor reads
    ''' once from [GLOBAL].CONFIG, so create it after that configuration is loaded.
    ''' </summary>
    Public Class CLS_ProductoSatelliteDAL
        ''' <summary>
        ''' Serves as the book key passed to CLS_MAESTRA and Functions, and as the literal table
        ''' name in the corporate-database queries.
        ''' </summary>
        Public Const BookName As String = "ProductoSatelite"
        ''' <summary>
        ''' Stays empty unless the constructor resolves it; the system-database queries bracket it
        ''' as [name], so they depend on that lookup having run.
        ''' </summary>
        Private eBookTableName As String = String.Empty
        ''' <summary>
        ''' Target for the system-database calls; being public, it can be reassigned after
        ''' construction. Most corporate-database methods use [GLOBAL].CONFIG_CORP instead.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' Both the config object and a non-empty DbSystem are required; otherwise
            ' ConnectionString stays Nothing and eBookTableName stays empty.
            If ([GLOBAL].CONFIG IsNot Nothing) AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.DbSystem) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                Dim csMaestra As New CLS_MAESTRA
                ' Maps the logical book name to its physical header table, so the system-database
                ' SQL never uses BookName directly.
                eBookTableName = csMaestra.GetHeaderTableName(BookName)
            End If
        End Sub

        ''' <summary>
        ''' Prepares a value for a single-quoted SQL literal by doubling each apostrophe, e.g.
        ''' O'Neil becomes O''Neil; Nothing yields an empty string, so a missing value is written as
        ''' '' rather than NULL.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As Object) As String
            If value Is Nothing Then Return String.Empty
            Return value.ToString().Replace("'", "''")
        End Function

        ''' <summary>
        ''' Maps one result row to an entity; a Nothing row returns a new entity with default values
        ''' instead of failing.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ProductoSatelliteInfo
            Try
                Dim entityObject As New CLS_ProductoSatelliteInfo
                If Row IsNot Nothing Then
                    With entityObject
                        ' Id keeps its default when the column is DBNull; the text columns below
                        ' need no such check because DBNull converts to an empty string before
                        ' Trim.
                        If Not IsDBNull(Row("Id")) Then .Id = CType(Row("Id"), Integer)
                        .Name = Row("Name").ToString.Trim
                        .Version = Row("Version").ToString.Trim
                        .Description = Row("Description").ToString.Trim
                        .URL = Row("URL").ToString.Trim
                        .ExeFile = Row("ExeFile").ToString.Trim
                        .Icon = Row("Icon").ToString.Trim
                        ' Dates are filled only when the row's table has both date columns, so
                        ' results from tables lacking either still map; an empty value becomes
                        ' Date.MinValue, which the corporate-database writers treat as no date.
                        If Row.Table.Columns.Contains("ExpirationDate") AndAlso Row.Table.Columns.Contains("InstallationDate") Then
                            ' CDate parses the stored text using the current culture, so the text
                            ' must be in a form that culture accepts.
                            .ExpirationDate = If(String.IsNullOrEmpty(Row("ExpirationDate").ToString()), Date.MinValue, CDate(Row("ExpirationDate").ToString.Trim))
                            .InstallationDate = If(String.IsNullOrEmpty(Row("InstallationDate").ToString()), Date.MinValue, CDate(Row("InstallationDate").ToString.Trim))
                        End If
                    End With
                End If
                Return entityObject
            Catch ex As Exception
                ' Only the message is carried into the new exception; the original type and stack
                ' trace are not attached.
                Throw New Exception(String.Format("Error GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_ProductoSatelliteInfo
            Try
                ' Id is an Integer, so it is formatted straight into the statement without
                ' quoting.
                Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE Id = {1}", eBookTableName, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                ' Only the first row is mapped; no match or a Nothing table returns Nothing.
                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return GetEntityObject(dt.Rows(0))
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        Public Function GetEntityObjectByName(ByVal Name As String) As CLS_ProductoSatelliteInfo
            Try
                ' Name is quoted through SqlText; if several rows share the name, whichever the
                ' database returns first is mapped.
                Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE [{1}] = '{2}'", eBookTableName, "Name", SqlText(Name))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return GetEntityObject(dt.Rows(0))
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetEntityObjectByName: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty list, when the table has no rows, so callers must check
        ''' for Nothing before iterating.
        ''' </summary>
        Public Function GetProductos() As List(Of CLS_ProductoSatelliteInfo)
            Try
                Dim Sql As String = String.Format("SELECT * FROM [{0}]", eBookTableName)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Dim products As New List(Of CLS_ProductoSatelliteInfo)

                    For Each row As DataRow In dt.Rows
                        products.Add(GetEntityObject(row))
                    Next

                    Return products
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetProductos: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same query as GetProductos but hands back the raw table, again Nothing when it has no
        ''' rows.
        ''' </summary>
        Public Function GetProductosAsTable() As DataTable
            Try
                Dim Sql As String = String.Format("SELECT * FROM [{0}]", eBookTableName)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return dt
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetProductos: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Sends the six text fields to Functions.InsertinBook under BookName and returns its
        ''' result; Id and both dates are not passed. A Nothing argument skips the call, and the
        ''' function returns the Integer default 0.
        ''' </summary>
        Public Function Insert(ByVal SateliteInfo As CLS_ProductoSatelliteInfo) As Integer
            Try
                If (SateliteInfo IsNot Nothing) Then
                    With SateliteInfo
                        Dim fieldValues As New List(Of CLS_FieldValues)

                        fieldValues.Add(New CLS_FieldValues("Name", .Name, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Description", .Description, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("URL", .URL, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("ExeFile", .ExeFile, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Icon", .Icon, ModEnums.FieldType.Texto))
                        Return Functions.InsertinBook(BookName, fieldValues, Nothing, ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error Insert: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Like Insert, but passes .Id so Functions.UpdateinBook knows which record to change; a
        ''' Nothing argument returns 0.
        ''' </summary>
        Public Function Update(ByVal SateliteInfo As CLS_ProductoSatelliteInfo) As Integer
            Try
                If (SateliteInfo IsNot Nothing) Then
                    With SateliteInfo
                        Dim fieldValues As New List(Of CLS_FieldValues)

                        fieldValues.Add(New CLS_FieldValues("Name", .Name, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Description", .Description, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("URL", .URL, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("ExeFile", .ExeFile, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Icon", .Icon, ModEnums.FieldType.Texto))
                        Return Functions.UpdateinBook(BookName, fieldValues, Nothing, .Id, ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error Update: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Passes only Name and Version, with .Id, to Functions.UpdateinBook; a Nothing argument
        ''' returns 0.
        ''' </summary>
        Public Function UpdateVersion(ByVal SateliteInfo As CLS_ProductoSatelliteInfo) As Integer
            Try
                If (SateliteInfo IsNot Nothing) Then
                    With SateliteInfo
                        Dim fieldValues As New List(Of CLS_FieldValues)

                        fieldValues.Add(New CLS_FieldValues("Name", .Name, ModEnums.FieldType.Texto))
                        fieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.Texto))
                        Return Functions.UpdateinBook(BookName, fieldValues, Nothing, .Id, ConnectionString)
                    End With
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error Update: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Removes by Id from the resolved system table and returns the count
        ''' SqlHelper.ExecuteNonQuery reports.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Dim Sql As String = String.Format("DELETE FROM [{0}] WHERE Id = {1}", eBookTableName, Id)
                Dim affectedRows As Integer = SqlHelper.ExecuteNonQuery(Sql, ConnectionString)

                Return affectedRows
            Catch ex As Exception
                Throw New Exception(String.Format("Error Delete: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns the raw first row rather than an entity. It takes the table name from
        ''' eBookTableName but runs against the corporate connection string, unlike the other Id
        ''' lookups.
        ''' </summary>
        Public Function GetEntityObjectRow(ByVal Id As Integer) As DataRow
            Try
                Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE Id = {1}", eBookTableName, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return dt.Rows(0)
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Looks up by name in the corporate table, limited to the given project and to the license
        ''' serial currently in [GLOBAL].CONFIG, so the same name under another owner is not
        ''' returned.
        ''' </summary>
        Public Function GetEntityObjectByName(ByVal Name As String, ByVal ProjectId As String) As CLS_ProductoSatelliteInfo
            Try
                Dim Sql As New StringBuilder()

                Sql.AppendFormat("SELECT * FROM [{0}] ", BookName)
                Sql.AppendFormat("WHERE [{0}] = '{1}' ", "Name", SqlText(Name))
                Sql.AppendFormat(" AND ProjectId = '{0}'", SqlText(ProjectId))
                Sql.AppendFormat(" AND OwnerLicenseSerial = '{0}'", SqlText([GLOBAL].CONFIG.LicenseSerial))

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return GetEntityObject(dt.Rows(0))
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetEntityObjectByName: {0}", ex.Message))
            End Try
        End Function

        Public Function InsertInDbMinetra(ByVal SateliteInfo As CLS_ProductoSatelliteInfo, ByVal ProjectId As String, ByVal License As String) As Integer
            Try
                Dim Sql As New StringBuilder()

                ' The next SatId is counted per owner and project, scoped by the License argument
                ' and the configured ProjectCode rather than the ProjectId argument.
                Sql.AppendFormat("SELECT MAX(SatId) FROM [{0}] WHERE OwnerLicenseSerial = '{1}' AND ProjectId = '{2}'", BookName, SqlText(License), SqlText([GLOBAL].CONFIG.ProjectCode))

                Dim lastId = SqlHelper.ExecuteScalar(Sql.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
                ' MAX over no rows yields DBNull, so the first record of a scope gets 1; otherwise
                ' a maximum of 7, for example, gives 8. lastId is an Object, so the addition is
                ' late-bound.
                Dim newId As Object = If(Not IsDBNull(lastId), lastId + 1, 1)

                ' The builder is reused for the INSERT, so it is cleared after the MAX query.
                Sql.Clear()
                Sql.AppendFormat("INSERT INTO {0} (SatId,", BookName)
                Sql.Append("ProjectId,")
                Sql.AppendFormat("{0},", "Name")
                Sql.AppendFormat("{0},", "Version")
                Sql.AppendFormat("{0},", "Description")
                Sql.AppendFormat("{0},", "URL")
                Sql.AppendFormat("{0},", "ExeFile")
                Sql.AppendFormat("{0},", "Icon")

                ' Date columns are added only when set; the matching checks on the value side
                ' below must stay in the same order so the date names and values line up.
                If SateliteInfo.ExpirationDate <> Date.MinValue Then
                    Sql.AppendFormat("{0},", "ExpirationDate")
                End If
                If SateliteInfo.InstallationDate <> Date.MinValue Then
                    Sql.AppendFormat("{0},", "InstallationDate")
                End If

                Sql.Append("ReadStatus,")
                Sql.AppendFormat("{0}", "SatelliteLicense")
                Sql.Append(") VALUES (")
                ' newId is written unquoted since it is numeric.
                Sql.AppendFormat("{0}, ", newId)
                Sql.AppendFormat("'{0}',", SqlText(SateliteInfo.Name))
                Sql.AppendFormat("'{0}',", SqlText(SateliteInfo.Version))
                Sql.AppendFormat("'{0}',", SqlText(SateliteInfo.Description))
                Sql.AppendFormat("'{0}',", SqlText(SateliteInfo.URL))
                Sql.AppendFormat("'{0}',", SqlText(SateliteInfo.ExeFile))
                Sql.AppendFormat("'{0}',", SqlText(SateliteInfo.Icon))

                If SateliteInfo.ExpirationDate <> Date.MinValue Then
                    Sql.AppendFormat("'{0}',", SateliteInfo.ExpirationDate.ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                End If
                If SateliteInfo.InstallationDate <> Date.MinValue Then
                    Sql.AppendFormat("'{0}',", SateliteInfo.InstallationDate.ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                End If

                Sql.AppendFormat("'{0}', ", SqlText(ProjectId))
                Sql.AppendFormat("'{0}',", SqlText(License))
                Sql.AppendFormat("'{0}'", SqlText(SateliteInfo.License))
                Sql.Append(")"c)

                ' The statement runs through ExecuteScalar and its result is discarded; the method
                ' returns the SatId computed above rather than anything read back.
                SqlHelper.ExecuteScalar(Sql.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
                Return CInt(newId)
            Catch ex As Exception
                Throw New Exception(String.Format("Error InsertInDbMinetra: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' SateliteInfo.Id is matched against SatId here, so the entity must carry the per-scope
        ''' SatId that InsertInDbMinetra returned. Returns the count SqlHelper reports, 0 when
        ''' nothing in that owner and project matched.
        ''' </summary>
        Public Function UpdateInDbMinetra(ByVal SateliteInfo As CLS_ProductoSatelliteInfo, ByVal ProjectId As String, ByVal License As String) As Integer
            Try
                Dim Sql As New StringBuilder()

                Sql.AppendFormat("UPDATE {0} SET ", BookName)
                Sql.AppendFormat("{0} = '{1}',", "Name", SqlText(SateliteInfo.Name))
                Sql.AppendFormat("{0} = '{1}',", "Version", SqlText(SateliteInfo.Version))
                Sql.AppendFormat("{0} = '{1}',", "Description", SqlText(SateliteInfo.Description))
                Sql.AppendFormat("{0} = '{1}',", "URL", SqlText(SateliteInfo.URL))
                Sql.AppendFormat("{0} = '{1}',", "ExeFile", SqlText(SateliteInfo.ExeFile))
                Sql.AppendFormat("{0} = '{1}',", "Icon", SqlText(SateliteInfo.Icon))

                ' Unset dates are left out of the SET list, so stored dates are not overwritten
                ' with a minimum date.
                If SateliteInfo.ExpirationDate <> Date.MinValue Then
                    Sql.AppendFormat("{0} = '{1}',", "ExpirationDate", SateliteInfo.ExpirationDate.ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                End If
                If SateliteInfo.InstallationDate <> Date.MinValue Then
                    Sql.AppendFormat("{0} = '{1}',", "InstallationDate", SateliteInfo.InstallationDate.ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                End If
                Sql.AppendFormat(" ReadStatus = '{0}' ,", SqlText(License))
                Sql.AppendFormat(" {0} = '{1}' ", "SatelliteLicense", SqlText(SateliteInfo.License))
                ' The WHERE scope uses the License and ProjectId arguments, whereas a new record's
                ' SatId was counted with the configured ProjectCode.
                Sql.AppendFormat("WHERE SatId = {0} AND OwnerLicenseSerial = '{1}' AND ProjectId = '{2}' ", SateliteInfo.Id, SqlText(License), SqlText(ProjectId))

                Dim affectedRows As Integer = SqlHelper.ExecuteNonQuery(Sql.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                Return affectedRows
            Catch ex As Exception
                Throw New Exception(String.Format("Error UpdateInDbMinetra: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Matches the Id column with no project or license filter, unlike UpdateInDbMinetra, which
        ''' keys on SatId within a scope.
        ''' </summary>
        Public Function DeleteInDbMinetra(ByVal Id As Integer) As Integer
            Try
                Dim Sql As New StringBuilder()

                Sql.AppendFormat("DELETE FROM [{0}] WHERE Id = {1}", BookName, Id)
                Dim affectedRows As Integer = SqlHelper.ExecuteNonQuery(Sql.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                Return affectedRows
            Catch ex As Exception
                Throw New Exception(String.Format("Error DeleteInDbMinetra: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns every row of the corporate table across all projects and owners, or Nothing when
        ''' it is empty.
        ''' </summary>
        Public Function GetProductosTable() As DataTable
            Try
                Dim Sql As String = String.Format("SELECT * FROM [{0}]", BookName)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                    Return dt
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("Error GetProductos: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Status has no declared type, so it is Object and every member access below is
        ''' late-bound. The object must expose InstallationDate, ProductoSateliteId, Description,
        ''' Details, Response and Result, or the call fails at run time and is rethrown.
        ''' </summary>
        Public Function SaveBitacora(ByVal Status) As Integer
            Try
                Dim sql As New StringBuilder("INSERT INTO ProductoSateliteBitacora (")

                sql.Append("StatusDate,ProcessDate,Usuario,ProductoSateliteId,")
                sql.Append("Description,Details,Response,Result) VALUES (")

                sql.AppendFormat("'{0}',", Date.Now.ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                ' InstallationDate goes through CDate, so it may arrive as a date or as text the
                ' current culture can parse.
                sql.AppendFormat("'{0}',", CDate(Status.InstallationDate).ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                sql.AppendFormat("'{0}',", Date.Now.ToString(ModEnums.FormatofDate.YYYY_MM_DD))
                ' Uses the logged-in user's initials, or an empty string when no user is set.
                sql.AppendFormat("'{0}',", SqlText(If([GLOBAL].gUsuario IsNot Nothing, [GLOBAL].gUsuario.Iniciales, String.Empty)))
                sql.AppendFormat("'{0}',", SqlText(Status.ProductoSateliteId))
                sql.AppendFormat("'{0}',", SqlText(Status.Description))
                sql.AppendFormat("'{0}',", SqlText(Status.Details))
                sql.AppendFormat("'{0}',", SqlText(Status.Response))
                sql.AppendFormat("'{0}'", SqlText(Status.Result))
                sql.Append(" )")

                Dim affectedRows As Integer = SqlHelper.ExecuteNonQuery(sql.ToString(), [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                Return affectedRows
            Catch ex As Exception
                Throw New Exception(String.Format("Error SaveBitacora: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
