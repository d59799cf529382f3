Imports LORVAVEX.EVRERA

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks

    ''' <summary>
    ''' Gathers every read and write for tree structure configuration records in one class: rows are
    ''' mapped into CLS_BookTreeStructCfgInfo, written back through the book helpers, deleted,
    ''' searched by example, and two helpers read or rewrite the parent column of another book's
    ''' header table. Each method builds its own CLS_MAESTRA per call to resolve the table, using
    ''' this instance's ConnectionString.
    ''' </summary>
    Public Class CLS_BookTreeStructCfg '// Aqui esta todas las capas Reunidas, para que se facilite el mantenimiento y solo haya 1 sola clase

#Region "Variables Internas 1"

        '// Para Connection String
        Private _ConnectionString As String

        ''' <summary>
        ''' The methods that look up a table by name use this book name. GetSimpleTreeView and
        ''' UpdateTreeHierarchy instead resolve the table from the BookId they receive, and
        ''' GetEntityObject(Row) resolves no table at all.
        ''' </summary>
        Public Const BookName As String = "TreeStructCfg_Sist"

#End Region

#Region "Eventos"

        Public Sub New()

            ' The system connection string is copied only when the global config exists and holds
            ' a non-empty value. Otherwise ConnectionString stays Nothing until the caller sets
            ' it, and the methods pass that Nothing on as their connection string.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If

        End Sub

#End Region

#Region "Propiedades Generales"

        ''' <summary>
        ''' Each method reads this value at call time and hands it to CLS_MAESTRA and to the SQL
        ''' helpers, so setting it after construction redirects all later calls.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

#End Region

#Region "Metodos y Funciones Heredadas"

        ''' <summary>
        ''' Returns Nothing when the table name cannot be resolved or no row matches; otherwise the
        ''' first row is mapped. For example, Id 7 produces "SELECT * FROM T WHERE &lt;Id
        ''' column&gt;=7", with the id written unquoted.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Long) As CLS_BookTreeStructCfgInfo

            Dim objCORE As CLS_BookTreeStructCfgInfo = Nothing
            Try
                Dim CoreData As System.Data.DataTable
                Dim CoreBook As New CLS_MAESTRA
                ' The table lookup gets the same connection string as the query, so the name is
                ' resolved in the database that is then read.
                CoreBook.ConnectionString = Me.ConnectionString
                Dim TableName As String = CoreBook.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Sql As String = String.Format("SELECT * FROM {0} WHERE {1}={2}", TableName, CLS_BookTreeStructCfgInfo.FieldName.Id, Id)
                    ' This overload reads through SQLDisconectedSchema, while the other queries in
                    ' the class go through SqlHelper.
                    CoreData = SQLDisconectedSchema.ExecuteDatatable(Sql, Me.ConnectionString)
                    If CoreData IsNot Nothing AndAlso CoreData.Rows.Count > 0 Then
                        Dim objRow As DataRow = CoreData.Rows(0)
                        objCORE = GetEntityObject(objRow)
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error Interno, Metodo: {0}", ex.Message))
                ' Throw ex rethrows the same exception object, but its stack trace restarts at
                ' this line.
                Throw ex
            End Try
            Return objCORE
        End Function

        ''' <summary>
        ''' Maps one row into an entity and throws when Row is Nothing. Each call also runs a second
        ''' lookup through CLS_BookTreeStructFields.FindBy to load the field configuration, so
        ''' mapping N rows costs N extra queries.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_BookTreeStructCfgInfo
            Try
                Dim obj As New CLS_BookTreeStructCfgInfo

                If Row IsNot Nothing Then
                    With obj
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.Id)) Then
                            .Id = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.Id)
                        End If
                        ' A permission flag is changed only when its column holds exactly 0. NULL,
                        ' 1 or any other value leaves the flag as CLS_BookTreeStructCfgInfo set it
                        ' on construction. Insert and Update write the flags back as 1 or 0, so a
                        ' False written out reads back through this check.
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowAddNew)) AndAlso Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowAddNew) = 0 Then
                            .AllowAddNew = 0
                        End If
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowEdit)) AndAlso Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowEdit) = 0 Then
                            .AllowEdit = 0
                        End If
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowExportExcel)) AndAlso Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowExportExcel) = 0 Then
                            .AllowExportExcel = 0
                        End If
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowMoveTree)) AndAlso Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowMoveTree) = 0 Then
                            .AllowMoveTree = 0
                        End If
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowPrintPreview)) AndAlso Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowPrintPreview) = 0 Then
                            .AllowPrintPreview = 0
                        End If
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowDelete)) AndAlso Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AllowDelete) = 0 Then
                            .AllowDelete = 0
                        End If
                        ' NULL numeric columns are skipped, so the property keeps its constructor
                        ' value and the implicit conversion from DBNull is never attempted.
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.BookId)) Then
                            .BookId = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.BookId)
                        End If
                        ' ToString turns DBNull into an empty string, so Code, Title and
                        ' ParentFieldName are never Nothing after mapping. Trim removes any
                        ' padding stored in the column.
                        .Code = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.Code).ToString.Trim
                        .Title = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.Title).ToString.Trim
                        .ParentFieldName = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.ParentFieldName).ToString.Trim
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.BookCategoryId)) Then
                            .BookCategoryId = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.BookCategoryId)
                        End If
                        ' Unlike the Allow flags, this column is assigned as stored, so any
                        ' non-NULL value goes through the implicit conversion to the property's
                        ' type.
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.IsAccountingCatalog)) Then
                            .IsAccountingCatalog = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.IsAccountingCatalog)
                        End If
                        If Not IsDBNull(Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AccountCaracterNumber)) Then
                            .AccountCaracterNumber = Row.Item(CLS_BookTreeStructCfgInfo.FieldName.AccountCaracterNumber)
                        End If
                        ' The probe carries only TreeCfgId, so the field lookup filters on this
                        ' record's id. It must stay after the Id assignment above; if the Id
                        ' column was NULL, the constructor's Id value is used instead.
                        Dim objFields As New CLS_BookTreeStructFieldInfo
                        objFields.TreeCfgId = .Id
                        .FieldCfg = CLS_BookTreeStructFields.FindBy(objFields)
                    End With
                Else
                    ' A missing row is treated as a caller error. The lookup overload never
                    ' reaches this, because it maps only rows it has found.
                    Throw New Exception("Row es nulo.")
                End If
                Return obj
            Catch ex As Exception
                Console.WriteLine(String.Format("Error Interno, Metodo: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Id is not sent, and the integer returned by InsertinBook goes straight back to the
        ''' caller. Exceptions are logged and rethrown.
        ''' </summary>
        Public Function Insert(ByVal TreeCfgInfo As CLS_BookTreeStructCfgInfo) As Integer
            Try
                Dim Campos As New List(Of CLS_FieldValues)
                With TreeCfgInfo

                    ' Each value is tagged with a ModEnums.FieldType. Code goes as Clave, text as
                    ' Texto and numbers and flags as Numero, and the same tags appear in Update.
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.BookId, .BookId, ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.Code, .Code, ModEnums.FieldType.Clave))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.Title, .Title, ModEnums.FieldType.Texto))
                    ' IIf maps True to 1 and False to 0. GetEntityObject clears a flag only on 0,
                    ' so the stored value round-trips.
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowAddNew, IIf(.AllowAddNew, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowEdit, IIf(.AllowEdit, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowExportExcel, IIf(.AllowExportExcel, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowMoveTree, IIf(.AllowMoveTree, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowPrintPreview, IIf(.AllowPrintPreview, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowDelete, IIf(.AllowDelete, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.ParentFieldName, .ParentFieldName, ModEnums.FieldType.Texto))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.BookCategoryId, .BookCategoryId, ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.IsAccountingCatalog, IIf(.IsAccountingCatalog, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AccountCaracterNumber, .AccountCaracterNumber, ModEnums.FieldType.Numero))

                End With
                ' Nothing is passed as the third argument, and this instance's connection string
                ' is passed explicitly rather than left to InsertinBook.
                Dim Resultado As Integer = InsertinBook(BookName, Campos, Nothing, Me.ConnectionString)
                Return Resultado
            Catch ex As Exception
                Console.WriteLine(String.Format("Error Interno, Metodo: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other methods, a failure here is not rethrown. It is logged and -1 is
        ''' returned, so callers must treat -1 as failure rather than as a result.
        ''' </summary>
        Public Function Update(ByVal TreeCfgInfo As CLS_BookTreeStructCfgInfo) As Long
            Try
                Dim Campos As New List(Of CLS_FieldValues)
                With TreeCfgInfo
                    ' The id is sent both as a field value and as the key argument to
                    ' UpdateinBook, and both come from the same property.
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.Id, .Id, ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.BookId, .BookId, ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.Code, .Code, ModEnums.FieldType.Clave))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.Title, .Title, ModEnums.FieldType.Texto))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowAddNew, IIf(.AllowAddNew, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowEdit, IIf(.AllowEdit, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowExportExcel, IIf(.AllowExportExcel, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowMoveTree, IIf(.AllowMoveTree, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowPrintPreview, IIf(.AllowPrintPreview, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AllowDelete, IIf(.AllowDelete, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.ParentFieldName, .ParentFieldName, ModEnums.FieldType.Texto))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.BookCategoryId, .BookCategoryId, ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.IsAccountingCatalog, IIf(.IsAccountingCatalog, 1, 0), ModEnums.FieldType.Numero))
                    Campos.Add(New CLS_FieldValues(CLS_BookTreeStructCfgInfo.FieldName.AccountCaracterNumber, .AccountCaracterNumber, ModEnums.FieldType.Numero))

                    ' Returning from inside the With block is fine; the result is UpdateinBook's
                    ' value, passed through unchanged.
                    Dim Resultado As Long = UpdateinBook(BookName, Campos, Nothing, .Id, Me.ConnectionString)
                    Return Resultado
                End With
            Catch ex As Exception
                Console.WriteLine(String.Format("Error Interno, Metodo: {0}", ex.Message))
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' There is no Try block, so errors from the lookup or the statement reach the caller
        ''' unwrapped. True is returned whenever the statement runs, whether or not a row matched;
        ''' an unresolved table throws.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Boolean
            Dim objCoreBook As New CLS_MAESTRA
            objCoreBook.ConnectionString = Me.ConnectionString
            Dim TableName As String = objCoreBook.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                ' The Id field name is concatenated in before formatting, so it must not contain
                ' braces. For example, Id 5 produces "DELETE FROM T WHERE <Id column>=5".
                Dim Sql As String = String.Format("DELETE FROM {0} WHERE " & CLS_BookTreeStructCfgInfo.FieldName.Id & "={1}", TableName, Id)
                SqlHelper.ExecuteNonQuery(Sql, Me.ConnectionString)
                Return True
            Else
                Throw New Exception(String.Format("No se puede borrar este elemento, el origen de datos {0} no existe", BookName))
            End If
        End Function

        ''' <summary>
        ''' Query by example: each property that differs from a new CLS_BookTreeStructCfgInfo
        ''' becomes a filter, the filters are joined by AND, and "Id&gt;0" always comes last.
        ''' Returns Nothing, not an empty list, when no row matches. A Nothing argument or an
        ''' unresolved table throws.
        ''' </summary>
        Public Function FindBy(ByVal TreeCfgInfo As CLS_BookTreeStructCfgInfo) As List(Of CLS_BookTreeStructCfgInfo)
            Dim ListaCORE As List(Of CLS_BookTreeStructCfgInfo) = Nothing
            Dim patronBusqueda As New StringBuilder
            Try
                If TreeCfgInfo IsNot Nothing Then
                    Dim Sql As String
                    Dim CoreData As System.Data.DataTable
                    Dim NomTabla As String
                    Dim CoreBook As New CLS_MAESTRA
                    CoreBook.ConnectionString = Me.ConnectionString
                    NomTabla = CoreBook.GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(NomTabla) Then
                        ' objBusca only supplies the defaults. A property left at its default
                        ' value adds no filter, so a search cannot target a value equal to that
                        ' default.
                        Dim objBusca As New CLS_BookTreeStructCfgInfo

                        With patronBusqueda
                            With TreeCfgInfo
                                If TreeCfgInfo.BookId <> objBusca.BookId Then
                                    ' The AND connector is added only when text is already
                                    ' present, so the first filter gets none.
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    ' Numeric values are written inside quotes. For example,
                                    ' BookId 3 becomes "(<BookId column>='3')".
                                    patronBusqueda.Append(String.Format("({0}='{1}')", CLS_BookTreeStructCfgInfo.FieldName.BookId, TreeCfgInfo.BookId))
                                End If
                                If TreeCfgInfo.Id <> objBusca.Id Then
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    patronBusqueda.Append(String.Format("({0}='{1}')", CLS_BookTreeStructCfgInfo.FieldName.Id, TreeCfgInfo.Id))
                                End If
                                ' Trim is called on both titles, so neither may be Nothing; a
                                ' NullReferenceException here is caught and rewrapped. A title
                                ' that differs from the default only in case or surrounding spaces
                                ' adds no filter.
                                If TreeCfgInfo.Title.Trim.ToUpper <> objBusca.Title.Trim.ToUpper Then
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    ' The escaped title is matched with LIKE. No wildcards are
                                    ' added here, so a pattern match happens only if the caller
                                    ' puts wildcards in the value.
                                    patronBusqueda.Append(String.Format("({0} LIKE '{1}')", CLS_BookTreeStructCfgInfo.FieldName.Title, sqlEscape(TreeCfgInfo.Title)))
                                End If
                                ' String.Compare with ignoreCase accepts Nothing on either side,
                                ' so Code and ParentFieldName need no Nothing check, unlike Title.
                                If String.Compare(TreeCfgInfo.Code, objBusca.Code, True) <> 0 Then
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    patronBusqueda.Append(String.Format("({0} LIKE '{1}')", CLS_BookTreeStructCfgInfo.FieldName.Code, sqlEscape(TreeCfgInfo.Code)))
                                End If
                                If String.Compare(TreeCfgInfo.ParentFieldName, objBusca.ParentFieldName, True) <> 0 Then
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    patronBusqueda.Append(String.Format("({0} LIKE '{1}')", CLS_BookTreeStructCfgInfo.FieldName.ParentFieldName, sqlEscape(TreeCfgInfo.ParentFieldName)))
                                End If
                                If TreeCfgInfo.BookCategoryId <> objBusca.BookCategoryId Then
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    patronBusqueda.Append(String.Format("({0}='{1}')", CLS_BookTreeStructCfgInfo.FieldName.BookCategoryId, TreeCfgInfo.BookCategoryId))
                                End If
                                If TreeCfgInfo.AccountCaracterNumber <> objBusca.AccountCaracterNumber Then
                                    If patronBusqueda.ToString.Trim <> String.Empty Then
                                        patronBusqueda.Append(vbCrLf & " AND ")
                                    End If

                                    patronBusqueda.Append(String.Format("({0}='{1}')", CLS_BookTreeStructCfgInfo.FieldName.AccountCaracterNumber, TreeCfgInfo.AccountCaracterNumber))
                                End If


                            End With
                            ' The trailing "(Id>0)" keeps the WHERE clause from ever being empty.
                            ' BookId=3 with Code="A1" yields "(BookId='3') AND (Code LIKE 'A1')
                            ' AND (Id>0)", each part on its own line; with no filters, only
                            ' "(Id>0)" remains.
                            If patronBusqueda.ToString.Trim <> String.Empty Then
                                patronBusqueda.Append(vbCrLf & " AND ")
                            End If

                            patronBusqueda.Append(String.Format("({0}>0)", CLS_BookTreeStructCfgInfo.FieldName.Id))
                        End With
                        ' The sort column Codigo_nun is written literally rather than taken from
                        ' FieldName, so results come back in that column's order.
                        Sql = String.Format("SELECT * FROM {0} WHERE {1} ORDER BY Codigo_nun", NomTabla, patronBusqueda.ToString)
                        CoreData = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
                        If CoreData IsNot Nothing AndAlso CoreData.Rows.Count > 0 Then
                            ListaCORE = New List(Of CLS_BookTreeStructCfgInfo)
                            For Each objRow As DataRow In CoreData.Rows
                                ' Each row goes through GetEntityObject(Row), which also loads
                                ' that record's field configuration.
                                ListaCORE.Add(GetEntityObject(objRow))
                            Next
                        End If
                    Else
                        Throw New Exception(String.Format("No se puede realizar esta operacion, el origen de datos {0} no existe", BookName))
                    End If
                Else
                    Throw New Exception("TreeCfgInfo es nulo.")
                End If
            Catch ex As Exception
                ' Only the message survives. The original exception is replaced with a plain
                ' Exception, so callers cannot catch its type or read its stack trace.
                Dim msj As String = String.Format("Error al consultar los registros por patro de busqueda. Causa: {0}", ex.Message)
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
            Return ListaCORE
        End Function

        ''' <summary>
        ''' Builds the tree's data from the header table of the given BookId: the Id column, the
        ''' parent column, and then every configured field's FieldName and FieldDescription as
        ''' separate columns. It returns Nothing when the table cannot be resolved. The Id column
        ''' name comes from CLS_BookTreeStructCfgInfo, so the target table must use that same column
        ''' name.
        ''' </summary>
        Public Function GetSimpleTreeView(ByVal BookId As Integer, ByVal ParentFieldName As String, ByVal FieldCfg As List(Of CLS_BookTreeStructFieldInfo)) As System.Data.DataTable
            Dim data As System.Data.DataTable = Nothing
            Try

                If FieldCfg IsNot Nothing AndAlso FieldCfg.Count > 0 Then
                    Dim CamposVisibles As New StringBuilder
                    For Each objField As CLS_BookTreeStructFieldInfo In FieldCfg
                        If CamposVisibles.Length > 0 Then CamposVisibles.Append(",")
                        ' Both names are written as select-list entries, so FieldDescription must
                        ' also name a column or expression in the target table. Fields [(A, B),
                        ' (C, D)] with parent "P" give "SELECT <Id>,P,A,B,C,D FROM T ORDER BY A".
                        CamposVisibles.Append(String.Format("{0},{1}", objField.FieldName, objField.FieldDescription))
                    Next
                    Dim Maestra As New CLS_MAESTRA
                    Maestra.ConnectionString = Me.ConnectionString
                    ' This overload resolves the table from the numeric book id, not from
                    ' BookName.
                    Dim HeaderTableName As String = Maestra.GetHeaderTableName(BookId)
                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        Dim Sql As New StringBuilder
                        Sql.Append(String.Format("SELECT {0},{1},", CLS_BookTreeStructCfgInfo.FieldName.Id, ParentFieldName))
                        Sql.Append(CamposVisibles.ToString())
                        Sql.Append(String.Format(" FROM {0} ", HeaderTableName))
                        Sql.Append(" ORDER BY ")
                        ' Rows are sorted by the first configured field only, so the order of
                        ' FieldCfg decides the row order.
                        Sql.Append(String.Format("{0}", FieldCfg(0).FieldName))
                        data = SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
                    End If
                Else
                    ' This message is caught just below and rethrown with the "Error al leer la
                    ' Datatable" prefix.
                    Throw New Exception("La propiedad FieldCfg es nulo")
                End If
            Catch ex As Exception
                Dim msj As String = String.Format("Error al leer la Datatable. Causa: {0}", ex.Message)
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
            Return data
        End Function

        ''' <summary>
        ''' One UPDATE is written per row, setting the parent column to the row's value and keyed by
        ''' its Id, and all of them go to the server in a single ExecuteNonQuery call. An empty
        ''' array executes nothing but still returns True; Nothing throws.
        ''' </summary>
        Public Function UpdateTreeHierarchy(ByVal BookId As Integer, ByVal ParentFieldName As String, ByVal Rows() As DataRow) As Boolean
            Try
                If Rows IsNot Nothing Then
                    If Rows.Length > 0 Then

                        Dim Sqls As New StringBuilder
                        Dim TableName As String
                        Dim Maestra As New CLS_MAESTRA
                        Maestra.ConnectionString = Me.ConnectionString
                        TableName = Maestra.GetHeaderTableName(BookId)

                        For Each objRow As DataRow In Rows
                            ' Single quotes are doubled so each value stays inside its literal. A
                            ' DBNull parent value becomes '' through ToString. Row Id 4 with
                            ' parent 2 gives "UPDATE T SET P='2' WHERE (<Id column>='4');".
                            Sqls.Append(String.Format("UPDATE {0} SET {1}='{2}' ", TableName, ParentFieldName, objRow.Item(ParentFieldName).ToString.Replace("'", "''")))
                            Sqls.Append(String.Format("WHERE (" & CLS_BookTreeStructCfgInfo.FieldName.Id & "='{0}');", objRow.Item(CLS_BookTreeStructCfgInfo.FieldName.Id).ToString.Replace("'", "''")))
                        Next

                        ' The statements are separated by semicolons and sent together as one
                        ' batch.
                        SqlHelper.ExecuteNonQuery(Sqls.ToString, Me.ConnectionString)
                    End If
                    Return True
                Else
                    Throw New Exception("Parametro Rows es nulo.")
                End If
            Catch ex As Exception
                Dim msj As String = String.Format("Error al actualizar la estructura del erbol. Causa: {0}", ex.Message)
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
        End Function

        ''' <summary>
        ''' Returns one row for each record whose Nid is positive, and each row holds the same fixed
        ''' anchor markup as its only column. The filter column is written literally as Nid rather
        ''' than taken from FieldName. An unresolved table throws with the same message text as
        ''' Delete.
        ''' </summary>
        Public Function GetSimpleReport() As System.Data.DataTable
            Try
                Dim objCoreBook As New CLS_MAESTRA
                objCoreBook.ConnectionString = Me.ConnectionString
                Dim TableName As String = objCoreBook.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Sql As New StringBuilder

                    With Sql
                        .AppendLine("SELECT '<a href=""#dialogs"">Reporte</a>'")
                        .AppendLine(String.Format("FROM {0}", TableName))
                        .AppendLine("WHERE (Nid>0)")
                    End With
                    Return SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
                Else
                    Throw New Exception(String.Format("No se puede borrar este elemento, el origen de datos {0} no existe", BookName))
                End If
            Catch ex As Exception
                Dim msj As String = String.Format("Error al leer la Datatable de la maestra. Causa: {0}", ex.Message)
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
        End Function

        ''' <summary>
        ''' Returns a two-column lookup of every record with a positive Nid: the Id column aliased
        ''' as Id and the Title column aliased as Codigo.
        ''' </summary>
        Public Function GetSimpleHelpTable() As System.Data.DataTable
            Try
                Dim objCoreBook As New CLS_MAESTRA
                objCoreBook.ConnectionString = Me.ConnectionString
                Dim TableName As String = objCoreBook.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim Sql As New StringBuilder

                    With Sql
                        .AppendLine(String.Format("SELECT {0} AS Id, {1} AS Codigo", CLS_BookTreeStructCfgInfo.FieldName.Id, CLS_BookTreeStructCfgInfo.FieldName.Title))
                        .AppendLine(String.Format("FROM {0}", TableName))
                        .AppendLine("WHERE (Nid>0)")
                    End With
                    Return SqlHelper.ExecuteDatatable(Sql.ToString, Me.ConnectionString)
                Else
                    Throw New Exception(String.Format("No se puede borrar este elemento, el origen de datos {0} no existe", BookName))
                End If
            Catch ex As Exception
                Dim msj As String = String.Format("Error al leer la Datatable de la maestra. Causa: {0}", ex.Message)
                Console.WriteLine(msj)
                Throw New Exception(msj)
            End Try
        End Function
#End Region

    End Class

End Namespace
