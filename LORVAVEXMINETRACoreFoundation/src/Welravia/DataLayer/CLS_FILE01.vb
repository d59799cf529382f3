Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.DataLayer
''' <summary>
''' Data access for the Opciones_Menu table, mapping each row to a CLS_MenuOptionInfo. SQL is built
''' as text, with string values passed through Funciones.sqlEscape. The two binary columns, icono
''' and file_data, are kept out of the SQL text and written afterwards through a filled DataTable.
''' </summary>
Public Class CLS_FILE01
    ''' <summary>
    ''' Used by every query in the class. It is Nothing when the parameterless constructor finds no
    ''' global configuration.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' The option's columns other than its icon and file, read when the file is not included.
    ''' </summary>
    Private Const OptionColumns As String = "opc.Id, opc.Id_Menu, opc.Id_Tipo_Item, opc.RUTA_ARCHIVO, opc.DESCRIPCION_CORTA, opc.DESCRIPCION_LARGA, opc.Parametros, opc.FECHA_CREACION, opc.FECHA_MODIFICACION, opc.USUARIO_CREACION, opc.USUARIO_MODIFICACION, opc.FECHA_ARCHIVO, opc.TAMANO_ARCHIVO, opc.URL_DOCUMENTACION, opc.SOURCE_CODE"

    ''' <summary>
    ''' Takes the Welravia connection string from the global configuration when one is loaded.
    ''' Otherwise ConnectionString stays unset until the caller assigns it.
    ''' </summary>
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing Then
            ConnectionString = [GLOBAL].CONFIG.WelraviaConnectionString
        End If
    End Sub

    Public Sub New(ConnectionString As String)
        Me.ConnectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Builds the INSERT text without running it. When Icon or FileData is present, the column name
    ''' is added to the column list and a matching ", null" is added to the values list under the
    ''' same condition, so the counts stay equal. The real bytes are written later by
    ''' SaveFileAndIconData. The new Id is computed inside the statement as MAX(Id)+1, or 1 on an
    ''' empty table because of ISNULL. For example, if the largest Id is 41, the new row gets 42.
    ''' All three dates are formatted as yyyy/MM/dd, so any time of day is dropped.
    ''' </summary>
    Public Function GetInsertString(MenuOption As CLS_MenuOptionInfo) As String
        If MenuOption IsNot Nothing Then
            With MenuOption
                Return "insert into Opciones_Menu (Id, Id_Menu, Id_Tipo_Item, RUTA_ARCHIVO, DESCRIPCION_CORTA, DESCRIPCION_LARGA," _
                        & " Parametros, FECHA_CREACION, FECHA_MODIFICACION, USUARIO_CREACION, USUARIO_MODIFICACION," _
                        & " FECHA_ARCHIVO, TAMANO_ARCHIVO, URL_DOCUMENTACION, SOURCE_CODE" _
                        & IIf(.Icon IsNot Nothing, ", icono", String.Empty) & String.Empty _
                        & IIf(.FileData IsNot Nothing, ", file_data", String.Empty) & ")" _
                        & " values ((SELECT ISNULL(MAX(Id), 0) + 1 FROM Opciones_Menu), " & .MenuId & ", " & .ItemType & ", '" _
                        & Funciones.sqlEscape(.FileFullPath) & "', '" _
                        & Funciones.sqlEscape(.ShortDescription) & "', '" _
                        & Funciones.sqlEscape(.LongDescription) & "', '" _
                        & Funciones.sqlEscape(.Parameters) & "', '" _
                        & Format(.CreationDate, "yyyy/MM/dd") & "', '" _
                        & Format(.ModificationDate, "yyyy/MM/dd") & "', '" _
                        & Funciones.sqlEscape(.CreationUser) & "', '" _
                        & Funciones.sqlEscape(.ModificationUser) & "', '" _
                        & Format(.FileDate, "yyyy/MM/dd") & "', " _
                        & .FileSize & ", '" _
                        & Funciones.sqlEscape(.UrlDocumentation) & "', '" _
                        & Funciones.sqlEscape(.ProgramCode) & "'" _
                        & IIf(.Icon IsNot Nothing, ", null", String.Empty) & String.Empty _
                        & IIf(.FileData IsNot Nothing, ", null", String.Empty) & ");"
            End With
        Else
            Throw New Exception("No object to insert!")
        End If
    End Function

    ''' <summary>
    ''' Runs the INSERT and a SELECT MAX(Id) in one batch, so the scalar returned is the Id just
    ''' computed by the insert. Binary data is saved only after the row exists, because
    ''' SaveFileAndIconData loads that row by Id.
    ''' </summary>
    Public Function Insert(MenuOption As CLS_MenuOptionInfo) As Integer
        If MenuOption IsNot Nothing Then
            With MenuOption
                Dim sqlInsert = GetInsertString(MenuOption)

                Dim OptionId As Integer = SQLDisconectedSchema.ExecuteScalar(sqlInsert & " SELECT MAX(Id) FROM Opciones_Menu", ConnectionString)
                ' The return value is ignored. When neither array has bytes, nothing is written
                ' and the option keeps the null placeholders, if any.
                SaveFileAndIconData(OptionId, .Icon, .FileData)

                Return OptionId
            End With
        Else
            Throw New Exception("Opcion del menu a insertar NULA!!!")
        End If
    End Function

    ''' <summary>
    ''' Loads the row by Id with select *, sets only the arrays that are non-empty, and pushes the
    ''' change back through the adapter. A null or empty array leaves the existing column value
    ''' untouched, so it never clears stored data. The function returns True only when a matching
    ''' row was found and updated. Every other path falls through, and VB's default return gives
    ''' False.
    ''' </summary>
    Public Function SaveFileAndIconData(OptionId As Integer, Icon As Byte(), FileData As Byte()) As Boolean
        If OptionId > 0 AndAlso ((Icon IsNot Nothing AndAlso Icon.Length > 0) OrElse
                (FileData IsNot Nothing AndAlso FileData.Length > 0)) Then
            Dim dataOption As New CLS_SQL_DATA(ConnectionString)
            dataOption.SetDataAdapter_("select * from Opciones_Menu where Id = " & OptionId)

            Dim dt As New DataTable
            dataOption.DataAdapter.Fill(dt)

            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    If Icon IsNot Nothing AndAlso Icon.Length > 0 Then row("icono") = Icon
                    If FileData IsNot Nothing AndAlso FileData.Length > 0 Then row("file_data") = FileData
                Next

                dataOption.DataAdapter.Update(dt)

                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Rewrites every scalar column of the row whose Id matches the object, using the same escaping
    ''' and date format as the insert. Binary data is saved only when the statement reports more
    ''' than zero affected rows, so nothing is written for an Id that does not exist. Any exception,
    ''' including the one for a null argument, is caught. It is written to the console and turned
    ''' into a return value of -1.
    ''' </summary>
    Public Function Update(MenuOption As CLS_MenuOptionInfo) As Integer
        Try
            If MenuOption IsNot Nothing Then
                With MenuOption
                    Dim sql = String.Format("update Opciones_Menu set Id_Menu = {0}, Id_Tipo_Item = {1}, RUTA_ARCHIVO = '{2}', " _
                                            & "DESCRIPCION_CORTA = '{3}', DESCRIPCION_LARGA = '{4}', Parametros = '{5}', FECHA_CREACION = '{6}', " _
                                            & "FECHA_MODIFICACION = '{7}', USUARIO_CREACION = '{8}', USUARIO_MODIFICACION = '{9}', " _
                                            & "FECHA_ARCHIVO = '{10}', TAMANO_ARCHIVO = {11}, URL_DOCUMENTACION = '{12}', " _
                                            & "SOURCE_CODE = '{13}' where Id = {14}",
                                            .MenuId,
                                            .ItemType,
                                            Funciones.sqlEscape(.FileFullPath),
                                            Funciones.sqlEscape(.ShortDescription),
                                            Funciones.sqlEscape(.LongDescription),
                                            Funciones.sqlEscape(.Parameters),
                                            Format(.CreationDate, "yyyy/MM/dd"),
                                            Format(.ModificationDate, "yyyy/MM/dd"),
                                            Funciones.sqlEscape(.CreationUser),
                                            Funciones.sqlEscape(.ModificationUser),
                                            Format(.FileDate, "yyyy/MM/dd"),
                                            .FileSize,
                                            Funciones.sqlEscape(.UrlDocumentation),
                                            Funciones.sqlEscape(.ProgramCode),
                                            .Id)

                    Dim OptionId As Integer = SqlHelper.ExecuteNonQuery(sql, ConnectionString)

                    If OptionId > 0 Then SaveFileAndIconData(.Id, .Icon, .FileData)

                    Return OptionId
                End With
            Else
                Throw New Exception("Opcion del menu a actualizar NULA!!!")
            End If
        Catch ex As Exception
            ' TargetSite names the method where the exception was raised, which may be inside the
            ' SQL helper rather than this method.
            Console.WriteLine(String.Format("Error en {0} : {1}", ex.TargetSite.Name, ex.Message))
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Deletes by the object's Id only; no other property is consulted. Errors, including a null
    ''' argument, are logged and rethrown as a new Exception that carries only the original message.
    ''' </summary>
    Public Function Delete(MenuOption As CLS_MenuOptionInfo) As Integer
        Try
            If MenuOption IsNot Nothing Then
                Dim sql = String.Format("delete from Opciones_Menu where Id = {0}", MenuOption.Id)
                Return SQLDisconectedSchema.ExecuteNonQuery(sql, ConnectionString)
            Else
                Throw New Exception("Opcion del menu a insertar NULA!!!")
            End If
        Catch ex As Exception
            Dim Msg = String.Format("Error Insertando Opcion del Menu en la BD: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Selects either all columns or only OptionColumns, depending on IncludeFile, then maps the
    ''' first row. When no row matches, it returns a new default CLS_MenuOptionInfo, never Nothing.
    ''' Callers must therefore inspect the returned Id, not compare the result with Nothing.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer, IncludeFile As Boolean) As CLS_MenuOptionInfo
        Dim MenuOption As CLS_MenuOptionInfo = Nothing
        Dim sql As String
        Try
            sql = String.Format("select {0} from Opciones_Menu opc where opc.Id = {1}", IIf(IncludeFile, "*", OptionColumns), Id)
            Dim wdt As DataTable = SQLDisconectedSchema.ExecuteDatatable(sql, ConnectionString)

            If wdt IsNot Nothing AndAlso wdt.Rows.Count > 0 Then
                MenuOption = GetEntityObject(wdt.Rows(0), IncludeFile)
            Else
                MenuOption = New CLS_MenuOptionInfo()
            End If
        Catch ex As Exception
            Dim Msg = String.Format("Error en GetEntityObject : {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return MenuOption
    End Function

    ''' <summary>
    ''' Copies one row into a new CLS_MenuOptionInfo. Nullable Id, date and size columns are skipped
    ''' when DBNull, so the object keeps its defaults for them. String columns are converted with
    ''' ToString, which turns DBNull into an empty string, and then trimmed.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow, IncludeFile As Boolean) As CLS_MenuOptionInfo
        Try
            If Row IsNot Nothing Then
                Dim MenuOption As New CLS_MenuOptionInfo()

                With Row
                    If Not IsDBNull(Row("Id")) Then
                        MenuOption.Id = CType(Row("Id"), Integer)
                    End If

                    If Not IsDBNull(Row("Id_Menu")) Then
                        MenuOption.MenuId = CType(Row("Id_Menu"), Integer)
                    End If

                    If Not IsDBNull(Row("Id_Tipo_Item")) Then
                        MenuOption.ItemType = CType(Row("Id_Tipo_Item"), Integer)
                    End If

                    MenuOption.FileFullPath = .Item("RUTA_ARCHIVO").ToString().Trim()
                    MenuOption.ShortDescription = .Item("DESCRIPCION_CORTA").ToString.Trim()
                    MenuOption.LongDescription = .Item("DESCRIPCION_LARGA").ToString.Trim()
                    MenuOption.Parameters = .Item("Parametros").ToString.Trim()

                    ' The IncludeFile test comes first, so the icono column is only read when the
                    ' query selected all columns. OptionColumns does not contain icono, and
                    ' indexing it would throw.
                    If IncludeFile AndAlso Not IsDBNull(Row("icono")) Then MenuOption.Icon = CType(Row("icono"), Byte())
                    If Not IsDBNull(Row("FECHA_CREACION")) Then MenuOption.CreationDate = CDate(Row("FECHA_CREACION"))
                    If Not IsDBNull(Row("FECHA_MODIFICACION")) Then MenuOption.ModificationDate = CDate(Row("FECHA_MODIFICACION"))

                    MenuOption.CreationUser = .Item("USUARIO_CREACION").ToString().Trim()
                    MenuOption.ModificationUser = .Item("USUARIO_MODIFICACION").ToString.Trim()

                    If Not IsDBNull(Row("FECHA_ARCHIVO")) Then MenuOption.FileDate = CDate(Row("FECHA_ARCHIVO"))
                    If Not IsDBNull(Row("TAMANO_ARCHIVO")) Then MenuOption.FileSize = CType(Row("TAMANO_ARCHIVO"), Integer)

                    ' Checks for the column as well, so a table filled without file_data still
                    ' maps cleanly.
                    If IncludeFile AndAlso Row.Table.Columns.Contains("file_data") AndAlso Not IsDBNull(Row("file_data")) Then
                        MenuOption.FileData = CType(Row("file_data"), Byte())
                    End If

                    MenuOption.UrlDocumentation = .Item("URL_DOCUMENTACION").ToString.Trim()
                    MenuOption.ProgramCode = .Item("SOURCE_CODE").ToString.Trim()

                    Return MenuOption
                End With
            Else
                Throw New Exception("No object to insert!")
            End If
        Catch ex As Exception
            Dim Msg = String.Format("Error en GetEntityObject : {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Builds a query by example. Each listed property is compared with a freshly constructed
    ''' CLS_MenuOptionInfo, and only properties that differ from those defaults become equality
    ''' conditions. Dates and FileSize are never used as filters. If nothing differs, the query has
    ''' no WHERE and returns the whole table. When no row matches, the result is Nothing rather than
    ''' an empty list.
    ''' </summary>
    Public Function FindBy(OptionMenu As CLS_MenuOptionInfo, IncludeFile As Boolean) As List(Of CLS_MenuOptionInfo)
        Dim MenuOptionsList As List(Of CLS_MenuOptionInfo) = Nothing

        Try
            If OptionMenu IsNot Nothing Then
                Dim _OptionMenu As New CLS_MenuOptionInfo

                Dim strSql As New StringBuilder
                With OptionMenu
                    ' String properties are compared trimmed and upper-cased, so a value that
                    ' differs from the default only in case or surrounding spaces adds no filter.
                    ' When a filter is added, the untrimmed value is the one used.
                    If .FileFullPath.Trim().ToUpper() <> _OptionMenu.FileFullPath.Trim().ToUpper() Then strSql.Append(ConditionFindStr(strSql.ToString(), "RUTA_ARCHIVO", Funciones.sqlEscape(.FileFullPath)))
                    If .Id <> _OptionMenu.Id Then strSql.Append(ConditionFindStr(strSql.ToString(), "Id", .Id))
                    If .ItemType <> _OptionMenu.ItemType Then strSql.Append(ConditionFindStr(strSql.ToString(), "Id_Tipo_Item", .ItemType))
                    If .LongDescription.Trim().ToUpper() <> _OptionMenu.LongDescription.Trim().ToUpper() Then strSql.Append(ConditionFindStr(strSql.ToString(), "DESCRIPCION_LARGA", Funciones.sqlEscape(.LongDescription)))
                    If .MenuId <> _OptionMenu.MenuId Then strSql.Append(ConditionFindStr(strSql.ToString(), "Id_Menu", .MenuId))
                    If .ModificationUser.Trim().ToUpper() <> _OptionMenu.ModificationUser.Trim().ToUpper() Then strSql.Append(ConditionFindStr(strSql.ToString(), "USUARIO_MODIFICACION", Funciones.sqlEscape(.ModificationUser)))
                    If .CreationUser.Trim().ToUpper() <> _OptionMenu.CreationUser.Trim().ToUpper() Then strSql.Append(ConditionFindStr(strSql.ToString(), "USUARIO_CREACION", Funciones.sqlEscape(.CreationUser)))
                    If .Parameters.Trim().ToUpper() <> _OptionMenu.Parameters.Trim().ToUpper() Then strSql.Append(ConditionFindStr(strSql.ToString(), "Parametros", Funciones.sqlEscape(.Parameters)))
                    If .ShortDescription.Trim().ToUpper() <> _OptionMenu.ShortDescription.Trim().ToUpper() Then strSql.Append(ConditionFindStr(strSql.ToString(), "DESCRIPCION_CORTA", Funciones.sqlEscape(.ShortDescription)))
                    If String.Compare(.UrlDocumentation.Trim(), _OptionMenu.UrlDocumentation.Trim(), True) <> 0 Then strSql.Append(ConditionFindStr(strSql.ToString(), "URL_DOCUMENTACION", Funciones.sqlEscape(.UrlDocumentation)))
                    If String.Compare(.ProgramCode, _OptionMenu.ProgramCode, True) <> 0 Then strSql.Append(ConditionFindStr(strSql.ToString(), "SOURCE_CODE", Funciones.sqlEscape(.ProgramCode)))
                End With

                ' Example: with Id = 5 and MenuId = 2 set, the builder holds " Id = '5' and
                ' Id_Menu = '2'". That becomes "select * from Opciones_Menu where Id = '5' and
                ' Id_Menu = '2'".
                If strSql.ToString().Trim() <> String.Empty Then
                    strSql = New StringBuilder(String.Format(" where {0}", strSql.ToString().Trim()))
                End If

                Dim strSqlComplete As String = String.Format("select * from Opciones_Menu {0}", strSql.ToString().Trim)
                Dim wdt As DataTable = SqlHelper.ExecuteDatatable(strSqlComplete, ConnectionString)

                If wdt IsNot Nothing AndAlso wdt.Rows.Count > 0 Then
                    Dim ProjList = New List(Of CLS_MenuOptionInfo)
                    For Each row As DataRow In wdt.Rows
                        ProjList.Add(GetEntityObject(row, IncludeFile))
                    Next
                    MenuOptionsList = ProjList
                End If
            Else
                Throw New Exception("No object to find!")
            End If
        Catch ex As Exception
            Dim Msg = String.Format("Error en FindBy : {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return MenuOptionsList
    End Function

    ''' <summary>
    ''' The text built so far is passed in, so the first condition gets no leading "and". Every
    ''' value, numeric ones included, is rendered inside single quotes, because the parameter is a
    ''' String.
    ''' </summary>
    Private Function ConditionFindStr(CurrentCondition As String, FieldName As String, Value As String) As String
        Dim strTemp As New StringBuilder()
        If Not String.IsNullOrEmpty(CurrentCondition) Then strTemp.Append(" and ")
        strTemp.Append(String.Format(" {0} = '{1}'", FieldName, Value))
        Return strTemp.ToString()
    End Function

    ''' <summary>
    ''' Returns every option row with all columns, including the binary ones, in no stated order.
    ''' </summary>
    Public Function GetOptionTable() As DataTable
        Try
            Return SQLDisconectedSchema.ExecuteDatatable("select * from Opciones_Menu", ConnectionString)
        Catch ex As Exception
            Dim Msg = String.Format("Error en GetOptionTable : {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Joins each option to its Tipo_Item_Menu row on the item type and sorts by file path. Options
    ''' without a matching item type are left out by the inner join. With IncludeFileData False, the
    ''' option's binary columns are excluded, but all item type columns are still returned.
    ''' </summary>
    Public Function GetOptionTable(IncludeFileData As Boolean) As DataTable
        Try
            Dim sql As String = "select " & IIf(IncludeFileData, "*", OptionColumns & ", tim.*") & " from Opciones_Menu opc, Tipo_Item_Menu tim" _
                & " where opc.ID_TIPO_ITEM = tim.ID order by opc.RUTA_ARCHIVO"
            Return SQLDisconectedSchema.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Dim Msg = String.Format("Error en GetOptionTable : {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function
End Class
End Namespace
