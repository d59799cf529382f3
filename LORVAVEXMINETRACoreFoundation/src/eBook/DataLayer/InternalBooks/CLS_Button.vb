' Reads, writes and searches button records in the header table of the "iProcess" book, converting
' each row to a CLS_ButtonInfo. Each read resolves the table name through GetHeaderTableName,
' builds a SQL string, runs it with SqlHelper.ExecuteDatatable on CONFIG.SystemConnectionString,
' and passes every returned row to the DataRow overload of GetEntityObject, the one place where
' columns become properties. Writes run the other way: Insert and Update turn a CLS_ButtonInfo
' into a list of CLS_FieldValues and pass it, with the book name, to InsertinBook or UpdateinBook,
' while Delete sends its own SQL. Flags are written as 1 or 0, and a stored 1 or NULL reads back
' as True. The three lookups and FindBy print an error's message to the console before rethrowing
' it.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Namespace eBOOK.DataLayer.InternalBooks
	''' <summary>
	''' Shared data-access methods for button rows. Delete is the one instance method, so it alone
	''' needs a CLS_Button object.
	''' </summary>
	Public Class CLS_Button

        ''' <summary>
        ''' Book whose header table holds the buttons. Every method hands it to GetHeaderTableName,
        ''' InsertinBook or UpdateinBook, so changing it points the whole class at another book's
        ''' table.
        ''' </summary>
        Public Const BookName As String = "iProcess"
        ''' <summary>
        ''' Looks up one button by primary key. The Long is formatted straight into the statement,
        ''' so Id 42 gives "select * from T where &lt;Id column&gt;=42". The method returns Nothing
        ''' when the table name is blank or no row matches.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Id As Long) As CLS_ButtonInfo
            Dim Entity As CLS_ButtonInfo = Nothing
            Dim TableName As String
            Dim HasTable As Boolean

            Try

                TableName = GetHeaderTableName(BookName)
                ' A null, empty or all-space table name counts as no table. The method then
                ' returns Nothing instead of throwing.
                HasTable = (TableName IsNot Nothing AndAlso TableName.Trim() <> String.Empty)

                If HasTable Then
                    Dim SQLQuery = String.Format("select * from {0} where {1}={2}", TableName, CLS_ButtonInfo.FieldName.Id, Id)
                    Dim _dataTable = SqlHelper.ExecuteDatatable(SQLQuery, CONFIG.SystemConnectionString)

                    ' Only the first row is mapped. Any further rows with the same key are
                    ' ignored.
                    If (Not _dataTable Is Nothing AndAlso _dataTable.Rows.Count > 0) Then Entity = GetEntityObject(_dataTable.Rows(0))

                End If
            Catch ex As Exception
                ' The message is printed, then the same exception goes on to the caller, so a
                ' failure is never hidden behind a Nothing result.
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try

            Return Entity
        End Function

        ''' <summary>
        ''' Looks up a button by program, section and prompt. A Nothing argument becomes an empty
        ''' string, so it matches rows holding '' in that column, not rows holding NULL. Each value
        ''' goes through Funciones.sqlEscape before it is placed inside quotes.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal ProgramName As String, ByVal SectionName As String, ByVal Prompt As String) As CLS_ButtonInfo
            Dim Entity As CLS_ButtonInfo = Nothing
            Dim TableName As String
            Dim HasTable As Boolean

            Try
                TableName = GetHeaderTableName(BookName)
                HasTable = (TableName IsNot Nothing AndAlso TableName.Trim() <> String.Empty)

                If HasTable Then
                    Dim SQLQuery = New Text.StringBuilder()
                    SQLQuery.AppendLine(String.Format("SELECT * FROM {0}", TableName))
                    SQLQuery.AppendLine(String.Format(" WHERE {0}='{1}'", CLS_ButtonInfo.FieldName.ProgramName, Funciones.sqlEscape(If(ProgramName, String.Empty))))
                    SQLQuery.AppendLine(String.Format(" AND {0}='{1}'", CLS_ButtonInfo.FieldName.ProgramSectionName, Funciones.sqlEscape(If(SectionName, String.Empty))))
                    SQLQuery.AppendLine(String.Format(" AND {0}='{1}'", CLS_ButtonInfo.FieldName.Prompt, Funciones.sqlEscape(If(Prompt, String.Empty))))
                    ' The ascending sort on Id decides which of several matching rows comes back.
                    ' If rows 7 and 3 share the same triple, row 3 is returned.
                    SQLQuery.AppendLine(String.Format(" ORDER BY {0}", CLS_ButtonInfo.FieldName.Id))

                    Dim _dataTable = SqlHelper.ExecuteDatatable(SQLQuery.ToString(), CONFIG.SystemConnectionString)

                    'We are going to get just one row
                    If (Not _dataTable Is Nothing AndAlso _dataTable.Rows.Count > 0) Then Entity = GetEntityObject(_dataTable.Rows(0))

                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try

            Return Entity
        End Function

        ''' <summary>
        ''' Maps one row to a new CLS_ButtonInfo. Numeric columns are read only when not DBNull, so
        ''' a NULL leaves the property at whatever the constructor set. Text columns go through
        ''' ToString.Trim, and DBNull.ToString yields an empty string, so a NULL text column becomes
        ''' "". A Nothing row throws, and the catch prints "Error: Error:Row parameters value can
        ''' NOT be Nothing" before rethrowing.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_ButtonInfo
            Dim Entity As CLS_ButtonInfo = Nothing
            Try

                If (Row IsNot Nothing) Then

                    Entity = New CLS_ButtonInfo

                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.Id))) Then Entity.Id = Row(CLS_ButtonInfo.FieldName.Id)
                    Entity.Description = Row(CLS_ButtonInfo.FieldName.Description).ToString.Trim
                    Entity.ExeFullPath = Row(CLS_ButtonInfo.FieldName.ExeFullPath).ToString.Trim

                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.Order))) Then Entity.Order = Row(CLS_ButtonInfo.FieldName.Order)
                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.ProcessType))) Then Entity.ProcessType = Row(CLS_ButtonInfo.FieldName.ProcessType)
                    Entity.ProgramName = Row(CLS_ButtonInfo.FieldName.ProgramName).ToString.Trim
                    Entity.ProgramSectionName = Row(CLS_ButtonInfo.FieldName.ProgramSectionName).ToString.Trim
                    Entity.Prompt = Row(CLS_ButtonInfo.FieldName.Prompt).ToString.Trim
                    Entity.StoredProcedure = Row(CLS_ButtonInfo.FieldName.StoredProcedure).ToString.Trim
                    Entity.IconPath = Row(CLS_ButtonInfo.FieldName.IconPath).ToString.Trim
                    Entity.ExeParameters = Row(CLS_ButtonInfo.FieldName.ExeParameters).ToString.Trim

                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.OptionType))) Then Entity.MinetraOptionType = Row(CLS_ButtonInfo.FieldName.OptionType)
                    ' Kept as trimmed text, although Insert and Update send it tagged as a number.
                    ' FindBy therefore compares it as a quoted string.
                    Entity.OptionTypeId = Row(CLS_ButtonInfo.FieldName.IdOptionType).ToString.Trim

                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.IdConfiguracion))) Then Entity.IdConfiguracion = Row(CLS_ButtonInfo.FieldName.IdConfiguracion)
                    Entity.MinetraParameters = Row(CLS_ButtonInfo.FieldName.MinetraParameters).ToString.Trim

                    ' Flag rule: a stored 1 or a NULL sets True. Any other value, such as 0 or 2,
                    ' leaves the property as the constructor set it. This pairs with Insert and
                    ' Update, which always write 1 or 0.
                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.UpdateAfterExecution)) AndAlso Row(CLS_ButtonInfo.FieldName.UpdateAfterExecution) = 1) Then Entity.UpdateAfterExecution = True
                    If (IsDBNull(Row(CLS_ButtonInfo.FieldName.UpdateAfterExecution))) Then Entity.UpdateAfterExecution = True

                    ' Same rule for Enabled, so a row whose column was never filled counts as
                    ' enabled.
                    If (Not IsDBNull(Row(CLS_ButtonInfo.FieldName.Enabled)) AndAlso Row(CLS_ButtonInfo.FieldName.Enabled) = 1) Then Entity.Enabled = True
                    If (IsDBNull(Row(CLS_ButtonInfo.FieldName.Enabled))) Then Entity.Enabled = True


                Else
                    Throw New Exception("Error:Row parameters value can NOT be Nothing")
                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("Error: {0}", ex.Message))
                Throw ex
            End Try

            Return Entity
        End Function

        ''' <summary>
        ''' Deletes by Id using a table name from a new CLS_MAESTRA. There is no blank-name check
        ''' and no catch here, so database errors reach the caller without being printed. True comes
        ''' back whenever the statement runs, even if no row had that Id.
        ''' </summary>
        Public Overloads Function Delete(ByVal Id As Integer) As Boolean
            Dim oMaestra As New CLS_MAESTRA()
            Dim TableName As String = oMaestra.GetHeaderTableName(BookName)
            Dim SQLQuery = String.Format("delete from {0} where {1}={2}", TableName, CLS_ButtonInfo.FieldName.Id, Id)
            SqlHelper.ExecuteDatatable(SQLQuery, CONFIG.SystemConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Sends all columns except Id, sixteen in all. The new row's key therefore comes from
        ''' InsertinBook, and its return value is passed back unchanged.
        ''' </summary>
        Public Overloads Shared Function Insert(ByVal ProcessInfo As CLS_ButtonInfo) As Integer
            Dim ValuesToInsert As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With ProcessInfo
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Description, .Description, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ExeFullPath, .ExeFullPath, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Order, .Order, FieldType.Numero))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ProcessType, .ProcessType, FieldType.Numero))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ProgramName, .ProgramName, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ProgramSectionName, .ProgramSectionName, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Prompt, .Prompt, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.StoredProcedure, .StoredProcedure, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.IconPath, .IconPath, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ExeParameters, .ExeParameters, FieldType.Texto))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.OptionType, .MinetraOptionType, FieldType.Numero))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.IdOptionType, .OptionTypeId, FieldType.Numero))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.IdConfiguracion, .IdConfiguracion, FieldType.Numero))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.MinetraParameters, .MinetraParameters, FieldType.Texto))
                ' Booleans become 1 or 0 so that GetEntityObject(DataRow) reads them back with the
                ' same value.
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.UpdateAfterExecution, If(.UpdateAfterExecution, 1, 0), FieldType.Numero))
                ValuesToInsert.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Enabled, If(.Enabled, 1, 0), FieldType.Numero))
            End With

            Dim Id As Integer = InsertinBook(BookName, ValuesToInsert, Nothing)

            Return Id
        End Function

        ''' <summary>
        ''' Sends the same sixteen columns as Insert plus Id. ProcessInfo.Id is also passed on its
        ''' own as the last argument to UpdateinBook, and whatever that returns is the result. There
        ''' is no Nothing check, so a Nothing argument fails at the first property read inside the
        ''' With block.
        ''' </summary>
        Public Overloads Shared Function Update(ByVal ProcessInfo As CLS_ButtonInfo) As Long
            'Traducimos las propiedades del objeto en el DTO.
            Dim ValuesToUpdate As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With ProcessInfo


                ' Id is listed first, ahead of the columns Insert also sends.
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Id, .Id, FieldType.Numero))

                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Description, .Description, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ExeFullPath, .ExeFullPath, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Order, .Order, FieldType.Numero))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ProcessType, .ProcessType, FieldType.Numero))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ProgramName, .ProgramName, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ProgramSectionName, .ProgramSectionName, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Prompt, .Prompt, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.StoredProcedure, .StoredProcedure, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.IconPath, .IconPath, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.ExeParameters, .ExeParameters, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.OptionType, .MinetraOptionType, FieldType.Numero))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.IdOptionType, .OptionTypeId, FieldType.Numero))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.IdConfiguracion, .IdConfiguracion, FieldType.Numero))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.MinetraParameters, .MinetraParameters, FieldType.Texto))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.UpdateAfterExecution, If(.UpdateAfterExecution, 1, 0), FieldType.Numero))
                ValuesToUpdate.Add(New CLS_FieldValues(CLS_ButtonInfo.FieldName.Enabled, If(.Enabled, 1, 0), FieldType.Numero))

            End With

            Dim Id = UpdateinBook(BookName, ValuesToUpdate, Nothing, ProcessInfo.Id)
            Return Id
        End Function

        ''' <summary>
        ''' Query by example. Each of thirteen properties is compared with a freshly constructed
        ''' CLS_ButtonInfo, and only those that differ become equality filters. A property left at
        ''' its constructor value is never filtered on, so that value itself cannot be searched for.
        ''' ProcessType, MinetraParameters, UpdateAfterExecution and Enabled are never filters. When
        ''' nothing matches, the result is Nothing, not an empty list.
        ''' </summary>
        Public Shared Function FindBy(ByVal ProcessInfo As CLS_ButtonInfo) As List(Of CLS_ButtonInfo)
            Dim List As List(Of CLS_ButtonInfo) = Nothing
            Dim SQLQueryBuilder As StringBuilder
            Try
                If (ProcessInfo IsNot Nothing) Then
                    Dim TableName As String = GetHeaderTableName(BookName)
                    ' Unlike the lookups, a name made only of spaces passes this check. A missing
                    ' name throws here instead of returning Nothing.
                    Dim HasTable As Boolean = Not String.IsNullOrEmpty(TableName)

                    If (HasTable) Then

                        ' Baseline holding the constructor's values. Only differences from it turn
                        ' into filters.
                        Dim FromButtonInfo As CLS_ButtonInfo = New CLS_ButtonInfo

                        SQLQueryBuilder = New StringBuilder()
                        With ProcessInfo
                            ' Text properties are compared to the baseline ignoring case. A value
                            ' that differs from the default only in letter case adds no filter.
                            If (String.Compare(.Description, FromButtonInfo.Description, True) <> 0) Then
                                ' The separator is added only once the builder already has text,
                                ' so the first clause has no leading " and". Its " and" is
                                ' inserted at the end.
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.Description, Funciones.sqlEscape(.Description)))
                            End If

                            If (String.Compare(.ExeFullPath, FromButtonInfo.ExeFullPath, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.ExeFullPath, Funciones.sqlEscape(.ExeFullPath)))
                            End If

                            ' Id and Order are written as bare numbers, each clause starting on
                            ' its own line.
                            If (.Id <> FromButtonInfo.Id) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(vbCrLf & " {0}={1}", CLS_ButtonInfo.FieldName.Id, .Id))
                            End If

                            If (.Order <> FromButtonInfo.Order) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(vbCrLf & " {0}={1}", CLS_ButtonInfo.FieldName.Order, .Order))
                            End If

                            If (String.Compare(.ProgramName, FromButtonInfo.ProgramName, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.ProgramName, Funciones.sqlEscape(.ProgramName)))
                            End If

                            If (String.Compare(.ProgramSectionName, FromButtonInfo.ProgramSectionName, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.ProgramSectionName, Funciones.sqlEscape(.ProgramSectionName)))
                            End If

                            If (String.Compare(.Prompt, FromButtonInfo.Prompt, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.Prompt, Funciones.sqlEscape(.Prompt)))
                            End If

                            If (String.Compare(.StoredProcedure, FromButtonInfo.StoredProcedure, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.StoredProcedure, Funciones.sqlEscape(.StoredProcedure)))
                            End If

                            If (String.Compare(.IconPath, FromButtonInfo.IconPath, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.IconPath, Funciones.sqlEscape(.IconPath)))
                            End If

                            If (String.Compare(.ExeParameters, FromButtonInfo.ExeParameters, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.ExeParameters, Funciones.sqlEscape(.ExeParameters)))
                            End If

                            If (String.Compare(.OptionTypeId, FromButtonInfo.OptionTypeId, True) <> 0) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.IdOptionType, Funciones.sqlEscape(.OptionTypeId)))
                            End If

                            If (.MinetraOptionType <> FromButtonInfo.MinetraOptionType) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                ' The option type is converted with CInt and, like IdConfiguracion
                                ' below, written inside quotes, as the text fields are.
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.OptionType, Funciones.sqlEscape(CInt(.MinetraOptionType))))
                            End If

                            If (.IdConfiguracion <> FromButtonInfo.IdConfiguracion) Then
                                If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                                    SQLQueryBuilder.Append(vbCrLf & " and")
                                End If
                                SQLQueryBuilder.Append(String.Format(" {0}='{1}'", CLS_ButtonInfo.FieldName.IdConfiguracion, Funciones.sqlEscape(.IdConfiguracion)))
                            End If

                        End With
                        'Terminar
                        If (SQLQueryBuilder.ToString().Trim() <> String.Empty) Then
                            ' Both inserts go at position 0, so the WHERE added next ends up in
                            ' front of this " and". With Order 3 and Prompt "Run" set, the builder
                            ' holds "\r\n Order=3\r\n and Prompt='Run'", then "\r\n and\r\n
                            ' Order=3...", and finally " WHERE Id > 0\r\n and\r\n Order=3\r\n and
                            ' Prompt='Run'".
                            SQLQueryBuilder.Insert(0, vbCrLf & " and")
                        End If
                        ' Always applied, so rows with a zero or negative Id are never returned.
                        ' Setting .Id to -1 yields "Id > 0 and Id=-1", which matches nothing.
                        SQLQueryBuilder.Insert(0, String.Format(" WHERE {0} > 0", CLS_ButtonInfo.FieldName.Id))

                        ' The filters follow "WHERE Id > 0"; with none the statement is "select * from T
                        ' WHERE Id > 0 order by Order", every button with a positive id, sorted by
                        ' display order.
                        Dim SQLQuery = String.Format("select * from {0} {1} order by {2}", TableName, SQLQueryBuilder.ToString(), CLS_ButtonInfo.FieldName.Order)
                        Dim _dataTable = SqlHelper.ExecuteDatatable(SQLQuery, CONFIG.SystemConnectionString)

                        ' With no rows, List stays Nothing. Callers must test for Nothing before
                        ' looping over the result.
                        If (Not _dataTable Is Nothing AndAlso _dataTable.Rows.Count > 0) Then
                            List = New List(Of CLS_ButtonInfo)
                            For Each Row As DataRow In _dataTable.Rows
                                ' Each row is mapped by the DataRow overload, which throws on a
                                ' row it cannot read and so ends the whole search. Rows keep the
                                ' order from the SQL sort on Order.
                                List.Add(GetEntityObject(Row))
                            Next
                        End If
                    Else
                        ' The message names the book, not the table, since no table name was
                        ' found.
                        Throw New Exception(String.Format("The table {0} does NOT exists", BookName))
                    End If


                Else
                    ' A Nothing example is rejected rather than read as "no filters"; to list
                    ' every button, pass a new CLS_ButtonInfo.
                    Throw New Exception("Error:iProcessInfo can NOT be Nothing")
                End If

            Catch ex As Exception
                ' Every failure, including the two thrown above, reaches the caller as a plain
                ' Exception carrying only this prefixed message. The original type is not
                ' attached, so a Nothing argument surfaces as "Error: Error:iProcessInfo can NOT
                ' be Nothing".
                Dim sError As String = String.Format("Error: {0}", ex.Message)
                Console.WriteLine(sError)
                Throw New Exception(sError)
            End Try
            Return List
        End Function

	End Class
End Namespace
