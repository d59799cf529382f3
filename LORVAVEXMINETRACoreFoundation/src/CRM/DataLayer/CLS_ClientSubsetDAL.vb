' Reads and writes client subset records, each a name, a description and a stored sentence, in the
' header table of the book named by BookName. Every shared method first resolves that book to its
' physical table name through GetHeaderTableName and then builds SQL text for ExecuteDatatable
' against the system connection string. Rows are mapped to CLS_ClientSubsetInfo objects only
' through GetEntityObject(DataRow), so the lookup by Id and FindBy share that mapping. Insert and
' Update pass field lists to the book layer rather than writing SQL. Every method logs failures to
' the console and rethrows them with its own name prefixed.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects


Namespace CRM.DataLayer
Public Class CLS_ClientSubsetDAL
    ''' <summary>
    ''' Book key for this entity; the table name, inserts and updates are all resolved from it, and
    ''' other DAL classes expose the same constant for their own books.
    ''' </summary>
    Public Const BookName As String = "iCRM_ClientSubset"

#Region "GetEntityObject"
    Public Shared Function GetEntityObject(ByVal Id As Integer) As CLS_ClientSubsetInfo
        Dim ClientSubsetTable As String
        Dim ds As DataTable
        Dim FilterSentence As String
        Dim Result As CLS_ClientSubsetInfo = Nothing

        Try
            ' An empty table name means the book is not loaded; that case throws rather than
            ' returning Nothing.
            ClientSubsetTable = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(ClientSubsetTable) Then
                ' The condition is qualified with the table name, so Id 5 gives "<table>.ID = 5".
                ' Only the first returned row is used.
                FilterSentence = String.Format("{0}.ID = {1}", ClientSubsetTable, Id)
                ds = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(FilterSentence, [GLOBAL].CONFIG.SystemConnectionString)
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    Result = GetEntityObject(ds.Rows(0))
                End If
            Else
                ' Thrown inside the Try, so the caller sees this text after the "GetEntityObject
                ' -> " prefix.
                Throw New Exception(String.Format("No se ha encontrado el libro: {0}", BookName))
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("GetEntityObject -> {0}", ex.Message)
            Console.WriteLine(Message)
            ' The new exception carries only the prefixed message, not the original exception
            ' object. When one of these methods calls another, the prefixes stack, for example
            ' "GetEntityObject -> GetEntityObject -> ...".
            Throw New Exception(Message)
        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Shared row mapper used by the Id lookup and by FindBy. A Nothing row is an error rather than
    ''' an empty result.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_ClientSubsetInfo
        Dim Obj As CLS_ClientSubsetInfo
        Try
            If Row IsNot Nothing Then
                Obj = New CLS_ClientSubsetInfo
                With Obj
                    ' Id keeps its default when the ID column is DBNull.
                    If Not IsDBNull(Row(eBOOK.DataLayer.FieldsNames.ID)) Then
                        .Id = Row(eBOOK.DataLayer.FieldsNames.ID)
                    End If

                    ' ToString on a DBNull column yields an empty string, so these three
                    ' properties are never Nothing after mapping. They are always trimmed.
                    .Nombre = Row("NOMBRE").ToString.Trim
                    .Descripcion = Row("DESCRIPCION").ToString.Trim
                    .Sentencia = Row("SENTENCIA").ToString.Trim

                End With
            Else
                Throw New Exception("El DataRow no fue instanciado.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("GetEntityObject -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Obj
    End Function
#End Region

#Region "Insert"
    ''' <summary>
    ''' Returns whatever InsertinBook returns, which is the value the caller receives as the new
    ''' record's Id. The ID field is not sent, so the book layer supplies it.
    ''' </summary>
    Public Shared Function Insert(ByVal ViewConfig As CLS_ClientSubsetInfo) As Integer
        Dim Lista As List(Of CLS_FieldValues)
        Dim Id As Integer

        Try
            If ViewConfig IsNot Nothing Then
                With ViewConfig
                    'Encabezado
                    Lista = New List(Of CLS_FieldValues)
                    Lista.Add(New CLS_FieldValues("NOMBRE", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Lista.Add(New CLS_FieldValues("DESCRIPCION", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Lista.Add(New CLS_FieldValues("SENTENCIA", .Sentencia, eBOOK.DataLayer.ModEnums.FieldType.Texto))

                    ' Nothing is passed for the third argument, so only the header fields in Lista
                    ' are written.
                    Id = eBOOK.DataLayer.Functions.InsertinBook(BookName, Lista, Nothing)

                End With
            Else
                Throw New Exception("El Objeto de Consulta No Existe.")
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("Insert -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Id
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Unlike Insert, the field list starts with the ID as a numeric field, and the same Id is
    ''' passed separately to identify the record. The return value comes from UpdateinBook.
    ''' </summary>
    Public Shared Function Update(ByVal ViewConfig As CLS_ClientSubsetInfo) As Integer
        Dim Lista As List(Of CLS_FieldValues)
        Dim Id As Integer


        Try
            If ViewConfig IsNot Nothing Then

                With ViewConfig
                    'Encabezado
                    Lista = New List(Of CLS_FieldValues)
                    Lista.Add(New CLS_FieldValues(eBOOK.DataLayer.FieldsNames.ID, .Id, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Lista.Add(New CLS_FieldValues("NOMBRE", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Lista.Add(New CLS_FieldValues("DESCRIPCION", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Lista.Add(New CLS_FieldValues("SENTENCIA", .Sentencia, eBOOK.DataLayer.ModEnums.FieldType.Texto))

                    Id = eBOOK.DataLayer.Functions.UpdateinBook(BookName, Lista, Nothing, .Id)

                End With
            Else
                Throw New Exception("El Objeto de Consulta No Existe.")
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("Update -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Id
    End Function
#End Region

#Region "FindBy"
    ''' <summary>
    ''' Query by example. A property becomes a criterion only when it differs from the value held by
    ''' a freshly constructed CLS_ClientSubsetInfo, so properties left at their defaults are
    ''' ignored. Returns Nothing, not an empty list, when no rows match.
    ''' </summary>
    Public Shared Function FindBy(ByVal ViewConfig As CLS_ClientSubsetInfo) As List(Of CLS_ClientSubsetInfo)
        Dim ClientSubsetTable As String
        Dim ds As DataTable
        Dim FilterSentence As String
        Dim Result As List(Of CLS_ClientSubsetInfo) = Nothing
        Dim Lista As List(Of CLS_ClientSubsetInfo)

        Try
            If ViewConfig IsNot Nothing Then

                'Libros / Grid
                ClientSubsetTable = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)


                If Not String.IsNullOrEmpty(ClientSubsetTable) Then
                    ' ObjCriteria is never changed; it serves only as the baseline of default
                    ' values.
                    Dim ObjCriteria As New CLS_ClientSubsetInfo
                    Dim SearchSentence As New System.Text.StringBuilder
                    Dim ClientSubset As CLS_ClientSubsetInfo

                    With ViewConfig

                        With ObjCriteria
                            ClientSubset = ViewConfig

                            If ClientSubset.Id <> .Id Then
                                ' Each criterion is prefixed with " AND " only when something has
                                ' already been appended. This keeps the clauses correctly joined
                                ' regardless of which properties are set.
                                If Not String.IsNullOrEmpty(SearchSentence.ToString.Trim) Then
                                    SearchSentence.Append(" AND ")
                                End If
                                SearchSentence.Append(String.Format("{0} = {1}", eBOOK.DataLayer.FieldsNames.ID, ClientSubset.Id))

                            End If

                            'Nombre
                            If ClientSubset.Nombre.Trim.ToUpper <> .Nombre.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(SearchSentence.ToString.Trim) Then
                                    SearchSentence.Append(" AND ")
                                End If
                                SearchSentence.Append(String.Format("{0} = '{1}'", "NOMBRE", Funciones.sqlEscape(ClientSubset.Nombre)))
                            End If

                            If ClientSubset.Descripcion.Trim.ToUpper <> .Descripcion.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(SearchSentence.ToString.Trim) Then
                                    SearchSentence.Append(" AND ")
                                End If
                                SearchSentence.Append(String.Format("{0} = '{1}'", "DESCRIPCION", Funciones.sqlEscape(ClientSubset.Descripcion)))
                            End If

                            If ClientSubset.Sentencia.Trim.ToUpper <> .Sentencia.Trim.ToUpper Then
                                If Not String.IsNullOrEmpty(SearchSentence.ToString.Trim) Then
                                    SearchSentence.Append(" AND ")
                                End If
                                SearchSentence.Append(String.Format("{0} = '{1}'", "SENTENCIA", Funciones.sqlEscape(ClientSubset.Sentencia)))
                            End If

                        End With

                    End With

                    ' The trailing "1=1" keeps the WHERE clause valid when no criterion was added.
                    ' In that case every row is returned. With Id 5 and Nombre "Ventas" set, the
                    ' clause becomes "<ID> = 5 AND NOMBRE = 'Ventas' AND 1=1".
                    If Not String.IsNullOrEmpty(SearchSentence.ToString) Then

                        SearchSentence.Append(" AND ")

                    End If

                    SearchSentence.Append("1=1")

                    ' The criteria sit in a subquery over the same table, and the outer condition
                    ' selects rows whose ID is in that set, qualified by the table name.
                    FilterSentence = String.Format("{0}.{2} IN (SELECT {2} FROM {0} WHERE {1})", ClientSubsetTable, SearchSentence.ToString, eBOOK.DataLayer.FieldsNames.ID)
                    ds = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(FilterSentence, [GLOBAL].CONFIG.SystemConnectionString)

                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        Lista = New List(Of CLS_ClientSubsetInfo)
                        ' Each row goes through GetEntityObject, so a failure in any one row
                        ' aborts the whole search.
                        For Each Row As DataRow In ds.Rows
                            Lista.Add(GetEntityObject(Row))
                        Next

                        Result = Lista
                    End If
                End If

            Else
                Throw New Exception("El Objeto de Consulta No Existe.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("FindBy -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result
    End Function
#End Region

#Region "GetSimpleReport"
    ''' <summary>
    ''' Unlike the other queries, this one passes a complete SELECT statement listing every column
    ''' of the header table. The DataTable is returned as is, with no mapping to objects.
    ''' </summary>
    Public Shared Function GetSimpleReport() As DataTable
        Dim MainTable As String
        Dim SelectSentence As System.Text.StringBuilder
        Dim Result As DataTable
        Dim Message As String

        Try

            MainTable = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(MainTable) Then
                SelectSentence = New System.Text.StringBuilder()

                With SelectSentence
                    .AppendLine(String.Format("Select * From {0}", MainTable))

                End With

                Result = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(SelectSentence.ToString, [GLOBAL].CONFIG.SystemConnectionString)

            Else
                ' The "not loaded" message differs from the "not found" text used in
                ' GetEntityObject, though the condition checked is the same.
                Throw New Exception(String.Format("No se encuentra cargado el libro: {0}", BookName))
            End If
        Catch ex As Exception
            Message = String.Format("GetSimpleReport -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result
    End Function
#End Region

#Region "GetSimpleHelpTable"
    ''' <summary>
    ''' Returns only the ID and NOMBRE columns for every row, a two-column id/name table.
    ''' </summary>
    Public Shared Function GetSimpleHelpTable() As DataTable
        Dim MainTable As String
        Dim SelectSentence As System.Text.StringBuilder
        Dim Result As DataTable
        Dim Message As String

        Try
            MainTable = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(MainTable) Then
                SelectSentence = New System.Text.StringBuilder()

                With SelectSentence

                    .AppendLine(String.Format("Select {0},{1} From {2}", eBOOK.DataLayer.FieldsNames.ID, "NOMBRE", MainTable))

                End With

                Result = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(SelectSentence.ToString, [GLOBAL].CONFIG.SystemConnectionString)

            Else
                Throw New Exception(String.Format("No se encuentra cargado el libro: {0}", BookName))
            End If

        Catch ex As Exception
            Message = String.Format("GetSimpleHelpTable -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result
    End Function
#End Region


    ''' <summary>
    ''' This is an instance method, unlike the rest of the class, so it needs an object of this
    ''' class. The returned text starts at the column list rather than with a SELECT keyword.
    ''' </summary>
    Public Function GetDefaultViewQuery() As String

        Dim Result As String = String.Empty
        Dim ClientSubsetTable As String
        Dim ClientSubsetDetailTable As String
        Dim CustomerTable As String

        Try
            ' All three book tables must resolve. If any one is empty, the method returns an empty
            ' string instead of throwing.
            ClientSubsetTable = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
            ClientSubsetDetailTable = eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_ClientSubsetDetailDAL.BookName)
            CustomerTable = eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_CustomerDAL.BookName)

            If Not String.IsNullOrEmpty(ClientSubsetTable) AndAlso Not String.IsNullOrEmpty(ClientSubsetDetailTable) AndAlso Not String.IsNullOrEmpty(CustomerTable) Then
                Dim SelectDefaultViewQuery As System.Text.StringBuilder

                SelectDefaultViewQuery = New System.Text.StringBuilder()
                ' Output columns are the subset's ID and NOMBRE, aliased CS, followed by the
                ' customer's NOMBRE and CODIGO, aliased C.
                SelectDefaultViewQuery.AppendFormat("{1}.{0}, {1}.{2}", eBOOK.DataLayer.FieldsNames.ID, "CS", "NOMBRE")
                SelectDefaultViewQuery.AppendFormat(", {0}.{1}, {0}.{2}", "C", "NOMBRE", "CODIGO")
                SelectDefaultViewQuery.AppendFormat(" FROM {0} CS", ClientSubsetTable)
                ' Both joins are LEFT JOINs, so a subset with no detail rows still appears once,
                ' with empty customer columns. A subset with three details appears three times.
                SelectDefaultViewQuery.AppendFormat(" LEFT JOIN {0} D ON D.{1} = CS.ID", ClientSubsetDetailTable, "ID_ClientSubset")
                SelectDefaultViewQuery.AppendFormat(" LEFT JOIN {0} C ON C.ID = D.{1}", CustomerTable, eBOOK.DataLayer.FieldsNames.ID_Customer)
                ' Rows are ordered by subset ID, which keeps each subset's detail rows grouped
                ' together.
                SelectDefaultViewQuery.AppendFormat(" ORDER BY {0}.{1}", "CS", eBOOK.DataLayer.FieldsNames.ID)

                Result = SelectDefaultViewQuery.ToString

            End If

        Catch ex As Exception
            Dim Message As String = String.Format("GetDefaultViewQuery -> {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return Result

    End Function

End Class
End Namespace
