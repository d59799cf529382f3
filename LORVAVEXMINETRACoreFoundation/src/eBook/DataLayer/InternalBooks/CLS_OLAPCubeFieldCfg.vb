' Reads and writes configuration records for OLAP cube fields kept in the system book named by
' BookName, mapping each header-table row to a CLS_OLAPCubeFieldsCfgInfo entity. Lookups resolve
' the physical table name through Functions.GetHeaderTableName on every call, build a SQL string
' and run it on the system connection. They then pass each row to the DataRow overload of
' GetEntityObject, the one place where columns map to properties. FindBy turns each searchable
' property that differs from a freshly constructed entity into a filter and returns at most ten
' matches, while Insert and Update send the same seven columns as CLS_FieldValues lists to the
' book functions, Update adding the key. Every method logs errors to the console before throwing.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.SentenceBuilders

Namespace eBOOK.DataLayer.InternalBooks
''' <summary>Clase para manipular el Libro Interno de sistema "eOLAPCubeField_Sist"</summary>
Public Class CLS_OLAPCubeFieldCfg
    ''' <summary>
    ''' Book name used to look up the physical header table.
    ''' </summary>
    Public Const BookName As String = "eOLAPCubeField_Sist"
    ''' <summary>The key column: the record's number (NUM_DOC), which the book gives each new record.</summary>
    Private Const KeyColumn As String = "NUM_DOC"

#Region " Consultas "

    ''' <summary>Consulta un objeto de tipo CLS_OLAPCubeFieldsCfgInfo por clave primaria. Devuelve un valor de "Nothing" si no se encuentra el objeto en el Libro de Datos.</summary>
    ''' <param name="Id">Identificador de CLS_OLAPCubeFieldsCfgInfo.</param>
    Public Shared Function GetEntityObject(ByVal Id As Long) As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
        ' Stays Nothing when the book has no header table or no row matches, so callers must check
        ' for Nothing rather than expect an exception in those cases.
        Dim objEntity As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo = Nothing
        Try
            Dim SystemTableName As String = Functions.GetHeaderTableName(BookName) '--> Determina el nombre físico de la tabla cabecera del Libro de Datos.
            If Not String.IsNullOrEmpty(SystemTableName) Then
                ' Id is a Long, so it is formatted as a bare number; for Id 42 the condition reads
                ' [NUM_DOC]=42.
                Dim SqlCmdText As String = String.Format("Select * from [{0}] Where [{1}]={2}", SystemTableName, KeyColumn, Id)
                Dim result As DataTable = SQLDisconectedSchema.ExecuteDatatable(SqlCmdText, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                    ' If several rows came back, only the first would be mapped.
                    Dim row As DataRow = result.Rows(0)
                    'Nota: Si se requiere consultar los fields a ficheros, el Row puede ser enviado al método GetEntityObject(ByVal Row As DataRow)
                    objEntity = GetEntityObject(row)
                End If
            End If
        Catch ex As System.Exception
            Console.WriteLine(String.Format("Error al crear el objeto. Detalles: {0}", ex.Message))
            Throw ex
        End Try
        Return objEntity
    End Function

    ''' <summary>Construye un objeto de tipo "CLS_OLAPCubeFieldsCfgInfo" a partir de un DataRow. Devuelve NULL(Nothing) si el objeto no se puede construir.</summary>
    ''' <param name="Row">Datarow a partir del cual se crea el objeto.</param>
    Public Shared Function GetEntityObject(ByVal Row As DataRow) As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
        ' The entity is created before the null check, and any column that holds DBNull leaves the
        ' value the entity's constructor gave it.
        Dim objEntity As New MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
        Try
            If Row IsNot Nothing Then
                With objEntity
                    ' Numeric columns are assigned only when not DBNull, because converting DBNull
                    ' to a numeric property raises an invalid cast at run time.
                    If Not IsDBNull(Row(KeyColumn)) Then .Id = Row(KeyColumn)
                    ' Text columns need no DBNull check: DBNull.ToString gives an empty string, so
                    ' a null caption becomes empty, and outer spaces are trimmed on read.
                    .Caption = Row("SL_Caption").ToString.Trim
                    .FieldName = Row("SL_FieldName").ToString.Trim
                    If Not IsDBNull(Row("SL_Width")) Then .Width = Row("SL_Width")
                    If Not IsDBNull(Row("B_OLAPCube_Id")) Then .OLAPCubeId = Row("B_OLAPCube_Id")
                    .formatString = Row("SL_formatString").ToString.Trim
                    If Not IsDBNull(Row("SL_formatType")) Then .formatType = Row("SL_formatType")
                    If Not IsDBNull(Row("SL_area")) Then .area = Row("SL_area")
                End With
                Return objEntity
            Else
                ' A Nothing row raises an exception rather than yielding Nothing; the Catch below
                ' logs it and passes it on to the caller.
                Throw New System.Exception("El Row enviado esta vacio")
            End If
        Catch ex As System.Exception
            Console.WriteLine(String.Format("Error al crear el objeto. Detalles: {0}", ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>Retorna una colección de hasta 10 elementos que satisfacen al objeto recibido como parámetro.</summary>
    ''' <param name="FieldCfgInfo">Objeto con la información de la búsqueda.</param>
    Public Shared Function FindBy(ByVal FieldCfgInfo As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) As List(Of MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo)
        ' Stays Nothing when the query returns no rows, so a search with no matches yields Nothing
        ' rather than an empty list.
        Dim listaEntidades As List(Of MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) = Nothing
        Try
            'Validaciones
            If FieldCfgInfo IsNot Nothing Then
                Dim SystemTableName As String = Functions.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(SystemTableName) Then
                    ' A new entity supplies the default of each searchable property, and only
                    ' properties that differ from it become filters, so a search object left at
                    ' its defaults matches any record whose key is not -1, capped at ten.
                    Dim description As New MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo
                    Dim SentenceWhere As New System.Text.StringBuilder
                    With FieldCfgInfo
                        ' Text filters compare trimmed, upper-cased values, so a caption that
                        ' differs from the default only in case or outer spaces adds no filter;
                        ' when one is added, the untrimmed value is escaped and matched anywhere
                        ' in the column with LIKE.
                        If .Caption.Trim.ToUpper <> description.Caption.Trim.ToUpper Then
                            ' The AND separator is added only after an earlier condition, so the
                            ' clause never starts with AND.
                            If SentenceWhere.ToString.Trim <> String.Empty Then SentenceWhere.Append(" AND ")
                            SentenceWhere.Append(String.Format("[{0}] LIKE '%{1}%'", "SL_Caption", LORVAVEX.EVRERA.Funciones.sqlEscape(.Caption)))
                        End If

                        If .FieldName.Trim.ToUpper <> description.FieldName.Trim.ToUpper Then
                            If SentenceWhere.ToString.Trim <> String.Empty Then SentenceWhere.Append(" AND ")
                            SentenceWhere.Append(String.Format("[{0}] LIKE '%{1}%'", "SL_FieldName", LORVAVEX.EVRERA.Funciones.sqlEscape(.FieldName)))
                        End If

                        If .Id <> description.Id Then
                            If SentenceWhere.ToString.Trim <> String.Empty Then SentenceWhere.Append(" AND ")
                            SentenceWhere.Append(String.Format("[{0}] = {1}", KeyColumn, .Id))
                        End If

                        If .OLAPCubeId <> description.OLAPCubeId Then
                            If SentenceWhere.ToString.Trim <> String.Empty Then SentenceWhere.Append(" AND ")
                            SentenceWhere.Append(String.Format("[{0}] = {1}", "B_OLAPCube_Id", .OLAPCubeId))
                        End If

                        ' Width is the last property checked: formatString, formatType and area
                        ' never narrow the search.
                        If .Width <> description.Width Then
                            If SentenceWhere.ToString.Trim <> String.Empty Then SentenceWhere.Append(" AND ")
                            SentenceWhere.Append(String.Format("[{0}] = {1}", "SL_Width", .Width))
                        End If
                    End With

                    'Preparar la sentencia
                    If SentenceWhere.ToString.Trim <> String.Empty Then SentenceWhere.Append(" AND ")
                    ' This clause is always appended, so the WHERE is never empty and rows with
                    ' key -1 are always excluded. With only OLAPCubeId = 5 set, the result is
                    ' "[B_OLAPCube_Id] = 5 AND [NUM_DOC] <> -1".
                    SentenceWhere.Append(String.Format("[{0}] <> -1", KeyColumn))

                    ' TOP 10 caps the result at ten rows; with no ORDER BY, the database decides
                    ' which ten come back when more match.
                    Dim lsSQL As String = String.Format("Select TOP 10 * from [{0}] Where {1}", SystemTableName, SentenceWhere.ToString)
                    Dim dtResult As DataTable = SQLDisconectedSchema.ExecuteDatatable(lsSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                        Dim ListaEnt As New List(Of MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo)
                        For Each Row As DataRow In dtResult.Rows
                            ' Each row goes through the same mapping as the single lookup, so one
                            ' row that fails to map aborts the whole search.
                            ListaEnt.Add(GetEntityObject(Row))
                        Next
                        listaEntidades = ListaEnt
                    End If
                    Return listaEntidades
                Else
                    ' When the book name resolves to no table, FindBy raises an error, whereas
                    ' GetEntityObject by Id returns Nothing in that case.
                    Throw New Exception(String.Format("El libro de datos '{0}' no cuenta con una definición", BookName))
                End If
            Else
                Throw New Exception("El parametro 'FieldCfgInfo' debe de estar lleno con los datos por los cuales se desea buscar. No debe de estar vacio")
            End If
        Catch ex As System.Exception
            Dim ls_info As String = String.Format("Error al buscar por campos específicos. Detalles: {0}", ex.Message)
            Console.WriteLine(ls_info)
            ' The caught exception, including those raised above for a missing parameter or book,
            ' is replaced by a new one whose message is this text followed by the original
            ' message.
            Throw New Exception(ls_info)
        End Try
        Return listaEntidades
    End Function
#End Region

#Region " Inserciones "
    '-->Insertar OLAPCube en el Libro de Datos eOLAPCubeField_Sist
    Public Shared Function Insert(ByVal FieldCfgInfo As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) As Integer
        Try
            ' The key column is left out, since the book gives each new record its number;
            ' whatever InsertinBook returns is passed back as the Id.
            Dim ListaValores As New List(Of CLS_FieldValues)
            With FieldCfgInfo

                ' Column names and field types here must match those read in GetEntityObject(Row)
                ' and written by Update, or saved values will not read back into the same
                ' properties.
                ListaValores.Add(New CLS_FieldValues("SL_Caption", .Caption, ModEnums.FieldType.Texto))
                ListaValores.Add(New CLS_FieldValues("SL_FieldName", .FieldName, ModEnums.FieldType.Texto))
                ListaValores.Add(New CLS_FieldValues("B_OLAPCube_Id", .OLAPCubeId, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_Width", .Width, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_formatString", .formatString, ModEnums.FieldType.Texto))
                ListaValores.Add(New CLS_FieldValues("SL_formatType", .formatType, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_area", .area, ModEnums.FieldType.Numero))

            End With

            Dim Id As Integer = MINETRA.CoreFoundation.eBook.DataLayer.Functions.InsertinBook(BookName, ListaValores, Nothing)

            Return Id
        Catch ex As System.Exception
            Dim info_adicional As String = String.Format("Error al insertar el objeto FielcfgInfo. Detalles: {0}", ex.Message)
            Console.WriteLine(info_adicional)
            Throw New Exception(info_adicional)
        End Try
    End Function
#End Region

#Region " Actualizaciones "
    '-->Actualizar OLAPCube en el Libro de Datos eOLAPCubeField_Sist
    Public Shared Function Update(ByVal FieldCfgInfo As MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo) As Long

        'Bloque de actualización
        Try

            ' Unlike Insert, the list begins with the key column, and the same Id is also passed
            ' on its own to UpdateinBook as the record to change.
            Dim ListaValores As New List(Of CLS_FieldValues)

            With FieldCfgInfo

                ListaValores.Add(New CLS_FieldValues(KeyColumn, .Id, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_Caption", .Caption, ModEnums.FieldType.Texto))
                ListaValores.Add(New CLS_FieldValues("SL_FieldName", .FieldName, ModEnums.FieldType.Texto))
                ListaValores.Add(New CLS_FieldValues("B_OLAPCube_Id", .OLAPCubeId, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_Width", .Width, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_formatString", .formatString, ModEnums.FieldType.Texto))
                ListaValores.Add(New CLS_FieldValues("SL_formatType", .formatType, ModEnums.FieldType.Numero))
                ListaValores.Add(New CLS_FieldValues("SL_area", .area, ModEnums.FieldType.Numero))

                ' The value from UpdateinBook goes straight to the caller; the Return inside the
                ' With block leaves the function at once.
                Dim resultId As Long = MINETRA.CoreFoundation.eBook.DataLayer.Functions.UpdateinBook(BookName, ListaValores, Nothing, .Id)

                Return resultId
            End With
        Catch ex As System.Exception
            ' Failures are logged and thrown again as a new exception that carries the original
            ' message, as in Insert.
            Dim info_adicional As String = String.Format("Error al insertar el objeto FielcfgInfo. Detalles: {0}", ex.Message)
            Console.WriteLine(info_adicional)
            Throw New Exception(info_adicional)
        End Try

    End Function
#End Region


End Class
End Namespace
