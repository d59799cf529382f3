Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Funciones comunes de los libros: nombres de sus tablas, alta y cambio de registros.
    ''' </summary>
    Public Module Functions
        Public Const StateIdField As String = "IdEstado"
        Public Const StateFieldName As String = "Estado"
        Public Const ClientCodeField As String = "Clave"
        Public Const ClientNameField As String = "Nombre"
        Public Const ClientComercialNameField As String = "NombreComercial"

        ''' <summary>
        ''' Columna del detalle que lo liga con el encabezado (CLS_MAESTRA.sqlDetCreateFields).
        ''' </summary>
        Public Const DetailHeaderField As String = "CVE_ENC"

        ''' <summary>
        ''' Columnas fijas de las tablas de los libros (CLS_MAESTRA.sqlEncCreateFields / sqlDetCreateFields).
        ''' </summary>
        Public ReadOnly ReservedNames As String() = {"CVE_ENC", "IdReg", "CVE_BLOQ", "NUM_DOC", "FHA_ALTA", "FHA_CAMBIO", "USUARIO", "ULTIMOUSR",
                                                      "ACTUALIZADO", "NUMDOCPADRE", "BLQPADRE", "CONT_ENC", "ELIMINADO", "FHA_BAJA", "USR_BAJA",
                                                      "Deleted", "DeletedAt", "CLS_deleted", "ConsecNumber", "idDet", "CONT_DET"}

        ''' <summary>
        ''' Compares after trimming and upper-casing both sides, so " cve_enc " matches the reserved
        ''' CVE_ENC. FieldName must not be Nothing, because calling Trim on it would throw.
        ''' </summary>
        Public Function isReservedName(ByVal FieldName As String) As Boolean
            For Each ReservedName As String In ReservedNames
                If ReservedName.Trim.ToUpper = FieldName.Trim.ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Every public entry point passes its connection string through here. Nothing or an empty
        ''' string falls back to the system connection string of the global configuration. When that
        ''' configuration is absent, the argument comes back unchanged.
        ''' </summary>
        Private Function DefaultConnection(ByVal ConnectionString As String) As String
            If String.IsNullOrEmpty(ConnectionString) AndAlso [GLOBAL].CONFIG IsNot Nothing Then
                Return [GLOBAL].CONFIG.SystemConnectionString
            End If
            Return ConnectionString
        End Function

#Region "Nombres de las tablas"
        ''' <summary>
        ''' Overloads without a connection string pass Nothing, so the lookup uses the system
        ''' connection. Each call builds a new CLS_MAESTRA for its own lookup.
        ''' </summary>
        Public Function GetHeaderTableName(ByVal BookName As String) As String
            Return GetHeaderTableName(BookName, CStr(Nothing))
        End Function

        Public Function GetHeaderTableName(ByVal BookName As String, ByVal ConnectionString As String) As String
            Return New CLS_MAESTRA With {.ConnectionString = DefaultConnection(ConnectionString)}.GetHeaderTableName(BookName)
        End Function

        ''' <summary>
        ''' This overload sets no connection string on CLS_MAESTRA. It hands over the caller's
        ''' transaction in its place.
        ''' </summary>
        Public Function GetHeaderTableName(ByVal BookName As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As String
            Return New CLS_MAESTRA().GetHeaderTableName(BookName, Transaction)
        End Function

        Public Function GetHeaderTableName(ByVal BookId As Int32) As String
            Return GetHeaderTableName(BookId, CStr(Nothing))
        End Function

        Public Function GetHeaderTableName(ByVal BookId As Int32, ByVal ConnectionString As String) As String
            Return New CLS_MAESTRA With {.ConnectionString = DefaultConnection(ConnectionString)}.GetHeaderTableName(BookId)
        End Function

        ''' <summary>
        ''' Detail table names are resolved the same way as header names, either by book name or by
        ''' book Id.
        ''' </summary>
        Public Function GetDetailTableName(ByVal BookName As String) As String
            Return GetDetailTableName(BookName, CStr(Nothing))
        End Function

        Public Function GetDetailTableName(ByVal BookName As String, ByVal ConnectionString As String) As String
            Return New CLS_MAESTRA With {.ConnectionString = DefaultConnection(ConnectionString)}.GetDetailTableName(BookName)
        End Function

        Public Function GetDetailTableName(ByVal BookId As Int32) As String
            Return GetDetailTableName(BookId, CStr(Nothing))
        End Function

        Public Function GetDetailTableName(ByVal BookId As Int32, ByVal ConnectionString As String) As String
            Return New CLS_MAESTRA With {.ConnectionString = DefaultConnection(ConnectionString)}.GetDetailTableName(BookId)
        End Function
#End Region

#Region "Consultas"
        ''' <summary>
        ''' Tabla vacía con las columnas (nombre y tipo) de la tabla indicada.
        ''' </summary>
        Public Function getTableSchema(ByVal TableName As String, Optional ByVal ConnectionString As String = Nothing) As DataTable
            ' Callers in this module pass the table name already in brackets. The resulting
            ' columns feed GetIdentityField and the Id-column check in InsertinTables.
            Return SqlHelper.GetTableWithNoData(TableName, DefaultConnection(ConnectionString))
        End Function

        ''' <summary>
        ''' Columnas indicadas (todas si es Nothing) de los registros de una tabla que cumplen el filtro.
        ''' </summary>
        Public Function GetSimpleQueryTable(ByVal Fields As String(), ByVal TableName As String, ByVal FilterString As String) As DataTable
            ' The filter text is appended verbatim after WHERE, so it must be a complete SQL
            ' condition. An empty or Nothing filter returns every row, always read through the
            ' system connection.
            Return SqlHelper.ExecuteDatatable(GetSelect(Fields, TableName) & If(String.IsNullOrEmpty(FilterString), String.Empty, " WHERE " & FilterString), DefaultConnection(Nothing))
        End Function

        ''' <summary>
        ''' Columnas indicadas (todas si es Nothing) de los registros de una tabla que cumplen los filtros
        ''' (unidos con AND salvo que el filtro indique OR).
        ''' </summary>
        Public Function GetSimpleQueryTable(ByVal Fields As String(), ByVal TableName As String, ByVal Filters As CLS_GENERAL_FILTER()) As DataTable
            ' Each filter becomes "[Field] comparator @pN", with its value as a parameter. N is
            ' the count of parameters added so far, so names run @p0, @p1 and so on. Nothing
            ' entries are skipped without using up a number.
            Using cmd As New SqlCommand()
                Dim Where As New System.Text.StringBuilder()
                If Filters IsNot Nothing Then
                    For Each Filter As CLS_GENERAL_FILTER In Filters
                        If Filter Is Nothing Then Continue For
                        Dim ParamName As String = "@p" & cmd.Parameters.Count
                        ' A filter's join operator decides how it attaches to the condition built
                        ' so far, so the first filter's operator is never used. No parentheses are
                        ' added, so SQL's precedence of AND over OR applies: filters A, B (And), C
                        ' (Or) read as (A AND B) OR C.
                        If Where.Length > 0 Then Where.Append(If(Filter.JoinOperator = CLS_GENERAL_FILTER.JoinFilterOperator.Or, " OR ", " AND "))
                        Where.AppendFormat("[{0}] {1} {2}", Filter.FieldName, Filter.ComparatorText, ParamName)
                        ' A Nothing value goes to the server as NULL.
                        cmd.Parameters.AddWithValue(ParamName, If(Filter.Value, DBNull.Value))
                    Next
                End If
                ' With no usable filters, the WHERE clause is dropped and every row comes back.
                cmd.CommandText = GetSelect(Fields, TableName) & If(Where.Length > 0, " WHERE " & Where.ToString, String.Empty)
                Using cn As New SqlConnection(DefaultConnection(Nothing))
                    cn.Open()
                    cmd.Connection = cn
                    ' The result table is named after the table. When nothing matches, it still
                    ' receives the query's columns.
                    Dim Result As New DataTable(TableName)
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(Result)
                    End Using
                    Return Result
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Fields are joined as written, without brackets, so each entry can be any select
        ''' expression. Nothing or an empty array selects every column. The table name is also
        ''' inserted exactly as given.
        ''' </summary>
        Private Function GetSelect(ByVal Fields As String(), ByVal TableName As String) As String
            Dim Columns As String = "*"
            If Fields IsNot Nothing AndAlso Fields.Length > 0 Then Columns = String.Join(",", Fields)
            Return String.Format("SELECT {0} FROM {1}", Columns, TableName)
        End Function
#End Region

#Region "Alta y cambio de registros"
        ''' <summary>
        ''' Valor que se envía a la base de datos según el tipo del campo.
        ''' </summary>
        Public Function GetParameterValue(ByVal Field As CLS_FieldValues) As Object
            Dim Value As Object = Field.Value
            ' Nothing and DBNull both go as NULL before the field type is looked at.
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            Select Case Field.FieldType
                ' Date values pass through, and text that parses as a date is converted. Anything
                ' else becomes NULL instead of raising an error.
                Case ModEnums.FieldType.Fecha
                    If TypeOf Value Is Date Then Return Value
                    If IsDate(Value) Then Return CDate(Value)
                    Return DBNull.Value
                ' Number and yes/no fields share one path. True gives 1 and False gives 0. Text is
                ' trimmed: blank text gives NULL, numeric text such as " 12.5 " becomes the
                ' Decimal 12.5, and "true" or "False" become 1 or 0. An enum gives its Int32
                ' value.
                Case ModEnums.FieldType.Numero, ModEnums.FieldType.SiNo
                    If TypeOf Value Is Boolean Then Return If(CBool(Value), 1, 0)
                    If TypeOf Value Is String Then
                        If CStr(Value).Trim = String.Empty Then Return DBNull.Value
                        If IsNumeric(Value) Then Return CDec(Value)
                        Dim Flag As Boolean
                        If Boolean.TryParse(CStr(Value).Trim, Flag) Then Return If(Flag, 1, 0)
                    End If
                    If TypeOf Value Is [Enum] Then Return Convert.ToInt32(Value)
                    ' Anything else, including text that is neither numeric nor Boolean, is sent
                    ' unchanged for the server to convert.
                    Return Value
                Case Else
                    ' Every other field type is sent as its string form.
                    Return CStr(Value)
            End Select
        End Function

        ''' <summary>
        ''' Names and Params grow in step, so the same index pairs a column with its parameter;
        ''' UpdateinTables relies on this to build its SET list. Nothing fields and fields with no
        ''' name are skipped, and names are trimmed and bracketed. Parameter numbers continue from
        ''' the parameters already on the command.
        ''' </summary>
        Private Sub AddFieldParameters(ByVal cmd As SqlCommand, ByVal Values As List(Of CLS_FieldValues), ByVal Names As List(Of String), ByVal Params As List(Of String))
            For Each Field As CLS_FieldValues In Values
                If Field Is Nothing OrElse String.IsNullOrEmpty(Field.FieldName) Then Continue For
                Dim ParamName As String = "@p" & cmd.Parameters.Count
                Names.Add("[" & Field.FieldName.Trim & "]")
                Params.Add(ParamName)
                cmd.Parameters.AddWithValue(ParamName, GetParameterValue(Field))
            Next
        End Sub

        Private Sub InsertDetails(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal DetailTable As String, ByVal HeaderId As Integer, ByVal Details As List(Of List(Of CLS_FieldValues)))
            For Each Row As List(Of CLS_FieldValues) In Details
                If Row Is Nothing OrElse Row.Count = 0 Then Continue For
                Using cmd As New SqlCommand(String.Empty, cn, tr)
                    Dim Names As New List(Of String) From {"[" & DetailHeaderField & "]"}
                    Dim Params As New List(Of String) From {"@HeaderId"}
                    cmd.Parameters.AddWithValue("@HeaderId", HeaderId)
                    AddFieldParameters(cmd, Row, Names, Params)
                    cmd.CommandText = String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", DetailTable, String.Join(",", Names), String.Join(",", Params))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ''' <summary>
        ''' Inserta un registro (encabezado y renglones de detalle) en un libro.
        ''' </summary>
        ''' <returns>Id del nuevo encabezado.</returns>
        Public Function InsertinBook(ByVal BookName As String, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), Optional ByVal ConnectionString As String = Nothing) As Integer
            ' The connection string is resolved once here, so the table lookups and the insert all
            ' use the same string.
            ConnectionString = DefaultConnection(ConnectionString)
            Return InsertinTables(GetHeaderTableName(BookName, ConnectionString), BookName, Values, Details, ConnectionString)
        End Function

        Public Function InsertinBook(ByVal BookId As Integer, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), Optional ByVal ConnectionString As String = Nothing) As Integer
            ConnectionString = DefaultConnection(ConnectionString)
            Return InsertinTables(GetHeaderTableName(BookId, ConnectionString), BookId, Values, Details, ConnectionString)
        End Function

        ''' <summary>
        ''' Igual que InsertinBook, con el libro dado por su Id o por su nombre.
        ''' </summary>
        Public Function DInsert(ByVal Book As Object, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), Optional ByVal ConnectionString As String = Nothing) As Integer
            ' Any Book that is not a String goes through CInt, so Nothing is taken as book Id 0.
            If TypeOf Book Is String Then Return InsertinBook(CStr(Book), Values, Details, ConnectionString)
            Return InsertinBook(CInt(Book), Values, Details, ConnectionString)
        End Function

        Private Function InsertinTables(ByVal HeaderTable As String, ByVal Book As Object, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal ConnectionString As String) As Integer
            ' Both checks run before any connection opens. A missing header table or an empty
            ' value list therefore fails without touching the database.
            If String.IsNullOrEmpty(HeaderTable) Then Throw New Exception(String.Format("No existe la tabla del libro {0}.", Book))
            If Values Is Nothing OrElse Values.Count = 0 Then Throw New Exception("No hay valores para insertar.")
            Dim DetailTable As String = Nothing
            ' The detail table is looked up only when detail rows are given. Nothing or an empty
            ' list inserts the header alone.
            If Details IsNot Nothing AndAlso Details.Count > 0 Then
                ' Book keeps the caller's form, a name or an Id, so the detail lookup uses the
                ' same key as the header lookup.
                DetailTable = If(TypeOf Book Is String, GetDetailTableName(CStr(Book), ConnectionString), GetDetailTableName(CInt(Book), ConnectionString))
                If String.IsNullOrEmpty(DetailTable) Then Throw New Exception(String.Format("No existe la tabla de detalle del libro {0}.", Book))
            End If
            ' A book's own Id field (declared Autoincrementable) that the values leave empty takes the new record's number.
            Dim IdentityField As String = GetIdentityField(HeaderTable, ConnectionString)
            ' NumberId is True only when three things hold. The identity column is not the Id
            ' field itself. The header table has an Id column. No value for Id gives a nonzero
            ' number through Val. So a supplied Id of 15 is kept, while a blank or 0 gets
            ' replaced.
            Dim NumberId As Boolean = Not String.Equals(IdentityField, ModEnums.Fields.Id, StringComparison.OrdinalIgnoreCase) AndAlso getTableSchema("[" & HeaderTable & "]", ConnectionString).Columns.Contains(ModEnums.Fields.Id) AndAlso
                Not Values.Exists(Function(v) v IsNot Nothing AndAlso String.Equals(v.FieldName, ModEnums.Fields.Id, StringComparison.OrdinalIgnoreCase) AndAlso Val(v.Value) <> 0)

            ' The header insert, the optional Id copy and all detail inserts share one
            ' transaction.
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                Dim tr As SqlTransaction = cn.BeginTransaction()
                Try
                    Dim NewId As Integer
                    Using cmd As New SqlCommand(String.Empty, cn, tr)
                        Dim Names As New List(Of String), Params As New List(Of String)
                        AddFieldParameters(cmd, Values, Names, Params)
                        ' The record's number (NUM_DOC) is its key unless a value is given, as CLS_Book_Document numbers documents.
                        cmd.CommandText = String.Format("INSERT INTO [{0}] ({1}) VALUES ({2}); DECLARE @NewId INT = SCOPE_IDENTITY(); " &
                                                        "UPDATE [{0}] SET NUM_DOC = @NewId WHERE CVE_ENC = @NewId AND NUM_DOC IS NULL; SELECT @NewId", HeaderTable, String.Join(",", Names), String.Join(",", Params))
                        ' The batch inserts the header, reads SCOPE_IDENTITY() into @NewId, sets
                        ' NUM_DOC to it only when NUM_DOC is still NULL, and returns it. For
                        ' example, a new key of 57 with no NUM_DOC leaves NUM_DOC at 57, while a
                        ' given NUM_DOC of 12 stays 12. The UPDATE matches on CVE_ENC, so CVE_ENC
                        ' must be the identity column. Without an identity column, @NewId is NULL,
                        ' CInt fails and everything rolls back.
                        NewId = CInt(cmd.ExecuteScalar())
                    End Using
                    If NumberId Then
                        ' Copies the new key into the Id column of the row just inserted, found
                        ' through the identity field. A new record 57 thus ends up with Id 57.
                        Using cmd As New SqlCommand(String.Format("UPDATE [{0}] SET [{1}] = @Id WHERE [{2}] = @Id", HeaderTable, ModEnums.Fields.Id, IdentityField), cn, tr)
                            cmd.Parameters.AddWithValue("@Id", NewId)
                            cmd.ExecuteNonQuery()
                        End Using
                    End If
                    ' Details go in after the header so that they can carry its new key.
                    If DetailTable IsNot Nothing Then InsertDetails(cn, tr, DetailTable, NewId, Details)
                    tr.Commit()
                    Return NewId
                Catch ex As Exception
                    ' On any failure, the whole transaction is undone and the message is written
                    ' to the console. A new exception is then thrown carrying the book and the
                    ' original message; the original exception is not attached as its inner
                    ' exception.
                    tr.Rollback()
                    Dim Message As String = String.Format("No fue posible insertar el registro en el libro {0}. => {1}", Book, ex.Message)
                    Console.WriteLine(Message)
                    Throw New Exception(Message)
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Actualiza el encabezado Id de un libro; si se dan renglones de detalle, reemplazan a los que tenía.
        ''' </summary>
        ''' <returns>Registros de encabezado actualizados.</returns>
        Public Function UpdateinBook(ByVal BookName As String, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal Id As Long, Optional ByVal ConnectionString As String = Nothing) As Integer
            ' Id is a value of the header's key column, as chosen by GetIdentityField, not a book
            ' Id.
            ConnectionString = DefaultConnection(ConnectionString)
            Return UpdateinTables(GetHeaderTableName(BookName, ConnectionString), BookName, Values, Details, Id, ConnectionString)
        End Function

        Public Function UpdateinBook(ByVal BookId As Integer, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal Id As Long, Optional ByVal ConnectionString As String = Nothing) As Integer
            ConnectionString = DefaultConnection(ConnectionString)
            Return UpdateinTables(GetHeaderTableName(BookId, ConnectionString), BookId, Values, Details, Id, ConnectionString)
        End Function

        ''' <summary>
        ''' Columna identidad de la tabla (la que devuelve SCOPE_IDENTITY() al insertar); si no la hay, su llave primaria.
        ''' </summary>
        Private Function GetIdentityField(ByVal TableName As String, ByVal ConnectionString As String) As String
            ' The columns come from an empty query of the table, so only what SqlHelper marks on
            ' them decides the result. The first AutoIncrement column wins, then the first
            ' primary-key column. Only when neither is marked does ModEnums.GetFieldFromBookString
            ' supply the name.
            Dim Schema As DataTable = getTableSchema("[" & TableName & "]", ConnectionString)
            For Each Column As DataColumn In Schema.Columns
                If Column.AutoIncrement Then Return Column.ColumnName
            Next
            If Schema.PrimaryKey.Length > 0 Then Return Schema.PrimaryKey(0).ColumnName
            Return ModEnums.GetFieldFromBookString(TableName, ModEnums.UFC_BOOK.HDR_ID)
        End Function

        Private Function UpdateinTables(ByVal HeaderTable As String, ByVal Book As Object, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal Id As Long, ByVal ConnectionString As String) As Integer
            If String.IsNullOrEmpty(HeaderTable) Then Throw New Exception(String.Format("No existe la tabla del libro {0}.", Book))
            Dim DetailTable As String = Nothing
            ' Details of Nothing leave the stored detail rows alone. An empty list still finds the
            ' detail table, so it deletes every detail row of this record without adding any.
            If Details IsNot Nothing Then
                DetailTable = If(TypeOf Book Is String, GetDetailTableName(CStr(Book), ConnectionString), GetDetailTableName(CInt(Book), ConnectionString))
            End If
            Dim IdField As String = GetIdentityField(HeaderTable, ConnectionString)

            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                Dim tr As SqlTransaction = cn.BeginTransaction()
                Try
                    Dim Result As Integer = 0
                    ' With no header values, the header is left as it is and 0 is returned, but
                    ' details can still be replaced.
                    If Values IsNot Nothing AndAlso Values.Count > 0 Then
                        Using cmd As New SqlCommand(String.Empty, cn, tr)
                            Dim Names As New List(Of String), Params As New List(Of String)
                            ' Neither the key nor IdReg, the header's computed copy of it, is written.
                            AddFieldParameters(cmd, Values.Where(Function(f) f IsNot Nothing AndAlso String.Compare(Trim(f.FieldName), IdField, True) <> 0 AndAlso String.Compare(Trim(f.FieldName), "IdReg", True) <> 0).ToList(), Names, Params)
                            ' Each bracketed name is paired with its parameter by index, giving
                            ' for example "[A] = @p0,[B] = @p1".
                            Dim Sets As New List(Of String)
                            For i As Integer = 0 To Names.Count - 1
                                Sets.Add(Names(i) & " = " & Params(i))
                            Next
                            ' @Id is not of the @pN form, so it cannot clash with the field
                            ' parameters.
                            cmd.Parameters.AddWithValue("@Id", Id)
                            cmd.CommandText = String.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @Id", HeaderTable, String.Join(",", Sets), IdField)
                            ' Result is the number of header rows the UPDATE touched, which is 0
                            ' when no row has that key.
                            Result = cmd.ExecuteNonQuery()
                        End Using
                    End If
                    ' Details are replaced wholesale inside the same transaction as the header
                    ' update. All rows whose CVE_ENC is Id are deleted, then the new rows are
                    ' inserted.
                    If Not String.IsNullOrEmpty(DetailTable) Then
                        Using cmd As New SqlCommand(String.Format("DELETE FROM [{0}] WHERE [{1}] = @Id", DetailTable, DetailHeaderField), cn, tr)
                            cmd.Parameters.AddWithValue("@Id", Id)
                            cmd.ExecuteNonQuery()
                        End Using
                        InsertDetails(cn, tr, DetailTable, CInt(Id), Details)
                    End If
                    tr.Commit()
                    Return Result
                Catch ex As Exception
                    ' A failure rolls back both the header update and the detail replacement. It
                    ' is reported the same way as in InsertinTables.
                    tr.Rollback()
                    Dim Message As String = String.Format("No fue posible actualizar el registro {0} del libro {1}. => {2}", Id, Book, ex.Message)
                    Console.WriteLine(Message)
                    Throw New Exception(Message)
                End Try
            End Using
        End Function
#End Region
    End Module
End Namespace
