Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.DefaultBooks
''' <summary>
''' Data access for the "eSupplier" book, written like CLS_ClientDAL over the columns of
''' CLS_SupplierInfo.FieldName; values go to the statements as parameters. With Transaction set,
''' the reads run inside that transaction.
''' </summary>
Public Class CLS_SupplierDAO

    ''' <summary>
    ''' Passed to CLS_MAESTRA to resolve the physical table and to Functions.InsertinBook and
    ''' Functions.UpdateinBook as the book to write.
    ''' </summary>
    Public Const BookName As String = "eSupplier"

    ''' <summary>
    ''' Used by reads only while Transaction is Nothing; Insert, Update and UpdateObservacion always
    ''' pass it, whether or not Transaction is set.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' When set, TableName and Query run on its Connection and Transaction, so reads see rows the
    ''' caller has not yet committed.
    ''' </summary>
    Public Property Transaction As CLS_SqlCommandWithTransaction

    ''' <summary>
    ''' The system connection string is copied only when the global configuration exists and holds a
    ''' non-empty value; otherwise ConnectionString stays Nothing until the caller sets it.
    ''' </summary>
    Public Sub New()
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Looks up the header table for BookName on every call, with no caching. A null or empty name
    ''' throws, so every read fails with the "not installed" message when the book is missing.
    ''' </summary>
    Private Function TableName() As String
        Dim Config As New CLS_MAESTRA
        Dim Name As String
        If Transaction IsNot Nothing Then
            Name = Config.GetHeaderTableName(BookName, Transaction)
        Else
            Config.ConnectionString = Me.ConnectionString
            Name = Config.GetHeaderTableName(BookName)
        End If
        If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("El Libro '{0}', No se encuentra Instalado.", BookName))
        Return Name
    End Function

    Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        If Transaction Is Nothing Then Return ModBookQuery.QueryTable(Sql, Me.ConnectionString, Values)
        ' Only the command and the adapter are disposed here; the connection and transaction stay
        ' with the caller's Transaction object.
        Using Command As New SqlCommand(Sql, Transaction.Connection, Transaction.Transaction)
            For idx As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@p" & idx, If(Values(idx), DBNull.Value))
            Next
            Using Adapter As New SqlDataAdapter(Command)
                Dim Table As New DataTable
                Adapter.Fill(Table)
                Return Table
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching Condition mapped to an entity, or Nothing when no row
    ''' matches; extra matching rows are ignored. Any failure, including a missing table, is
    ''' rethrown as a new Exception whose message carries only the original message text.
    ''' </summary>
    Private Function FirstSupplier(ByVal Condition As String, ByVal ParamArray Values() As Object) As CLS_SupplierInfo
        Try
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1}", TableName(), Condition), Values)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Return GetEntityObject(dt.Rows(0))
            Return Nothing
        Catch ex As Exception
            Dim Msg As String = String.Format("Ocurrio un problema al tratar de Obtener la Información del Proveedor. Error: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Text columns go through ToString.Trim, so a DBNull becomes an empty string. Numeric columns
    ''' are assigned only when not DBNull, keeping the new object's initial value otherwise. Every
    ''' column read here must exist in the row, or the DataRow indexer throws.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_SupplierInfo
        If Row Is Nothing Then Throw New Exception("La fila de Datos no puede estar vacío.")
        Dim Supplier As New CLS_SupplierInfo
        With Supplier
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.Id)) Then .Id = Row(CLS_SupplierInfo.FieldName.Id)
            .Clave = Row(CLS_SupplierInfo.FieldName.Clave).ToString.Trim
            .RFC = Row(CLS_SupplierInfo.FieldName.RFC).ToString.Trim
            .NombreComercial = Row(CLS_SupplierInfo.FieldName.NombreComercial).ToString.Trim
            .RazonSocial = Row(CLS_SupplierInfo.FieldName.RazonSocial).ToString.Trim
            .Calle = Row(CLS_SupplierInfo.FieldName.Calle).ToString.Trim
            .NoExterior = Row(CLS_SupplierInfo.FieldName.NoExterior).ToString.Trim
            .NoInterior = Row(CLS_SupplierInfo.FieldName.NoInterior).ToString.Trim
            .Referencia = Row(CLS_SupplierInfo.FieldName.Referencia).ToString.Trim
            .Colonia = Row(CLS_SupplierInfo.FieldName.Colonia).ToString.Trim
            .Localidad = Row(CLS_SupplierInfo.FieldName.Localidad).ToString.Trim
            .Municipio = Row(CLS_SupplierInfo.FieldName.Municipio).ToString.Trim
            .Estado = Row(CLS_SupplierInfo.FieldName.Estado).ToString.Trim
            .Pais = Row(CLS_SupplierInfo.FieldName.Pais).ToString.Trim
            .Telefono = Row(CLS_SupplierInfo.FieldName.Telefono).ToString.Trim
            .Telefono2 = Row(CLS_SupplierInfo.FieldName.Telefono2).ToString.Trim
            .Fax = Row(CLS_SupplierInfo.FieldName.Fax).ToString.Trim
            .Web = Row(CLS_SupplierInfo.FieldName.Web).ToString.Trim
            .Email = Row(CLS_SupplierInfo.FieldName.Email).ToString.Trim
            .CodigoPostal = Row(CLS_SupplierInfo.FieldName.CodigoPostal).ToString.Trim
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.IdEstado)) Then .IdEstado = Row(CLS_SupplierInfo.FieldName.IdEstado)
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.ParentId)) Then .ParentId = Row(CLS_SupplierInfo.FieldName.ParentId)
            ' IsActive is set to True only when the column equals 1; NULL or any other value
            ' leaves the property as a new CLS_SupplierInfo has it.
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.IsActive)) AndAlso Row(CLS_SupplierInfo.FieldName.IsActive) = 1 Then .IsActive = True
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.RFCType)) Then .RFCType = Row(CLS_SupplierInfo.FieldName.RFCType)
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.CoreBusinessId)) Then .CoreBusinessId = Row(CLS_SupplierInfo.FieldName.CoreBusinessId)
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.ExecutiveId)) Then .ExecutiveId = Row(CLS_SupplierInfo.FieldName.ExecutiveId)
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.MarketSegmentId)) Then .MarketSegmentId = Row(CLS_SupplierInfo.FieldName.MarketSegmentId)
            .CveCtaContable = Row(CLS_SupplierInfo.FieldName.CveCtaContable).ToString.Trim
            .CveCtaContableExtra = Row(CLS_SupplierInfo.FieldName.CveCtaContableExtra).ToString.Trim
            .CveDeptoContableExtra = Row(CLS_SupplierInfo.FieldName.CveDeptoContableExtra).ToString.Trim
            ' Unlike the other text columns, these two are checked for DBNull first, so a NULL
            ' keeps the property's initial value instead of turning into an empty string.
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.Observaciones)) Then .Observaciones = Row(CLS_SupplierInfo.FieldName.Observaciones).ToString.Trim
            If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.ValInterna)) Then .ValInterna = Row(CLS_SupplierInfo.FieldName.ValInterna).ToString.Trim
        End With
        Return Supplier
    End Function

    ''' <summary>
    ''' There is no ELIMINADO condition, so a deleted supplier is still returned by Id, unlike the
    ''' RFC lookup.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_SupplierInfo
        Return FirstSupplier(CLS_SupplierInfo.FieldName.Id & " = @p0", Id)
    End Function

    Public Function GetEntityObjectByRfc(ByVal Rfc As String) As CLS_SupplierInfo
        ' A Nothing RFC is sent as an empty string rather than as DBNull, and when several
        ' non-deleted rows share the RFC the first one returned wins.
        Return FirstSupplier(CLS_SupplierInfo.FieldName.RFC & " = @p0 AND ISNULL(ELIMINADO, 0) = 0", If(Rfc, String.Empty))
    End Function

    Public Function GetEntityObjects() As List(Of CLS_SupplierInfo)
        ' A fresh CLS_SupplierInfo differs from the defaults in nothing, so only the deletion
        ' filter applies: all non-deleted suppliers, ordered by trade name, or Nothing when there
        ' are none.
        Return FindBy(New CLS_SupplierInfo)
    End Function

    ''' <summary>
    ''' Builds the column, value and type triples for Insert and Update. Id is not included; Update
    ''' passes it separately as the row key.
    ''' </summary>
    Private Function FieldValues(ByVal Supplier As CLS_SupplierInfo) As List(Of CLS_FieldValues)
        Dim Values As New List(Of CLS_FieldValues)
        With Supplier
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Clave, .Clave, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.RFC, .RFC, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.NombreComercial, .NombreComercial, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.RazonSocial, .RazonSocial, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Calle, .Calle, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.NoExterior, .NoExterior, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.NoInterior, .NoInterior, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Referencia, .Referencia, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Colonia, .Colonia, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Localidad, .Localidad, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Municipio, .Municipio, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Estado, .Estado, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Pais, .Pais, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Telefono, .Telefono, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Telefono2, .Telefono2, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Fax, .Fax, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Web, .Web, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Email, .Email, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.CodigoPostal, .CodigoPostal, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.IdEstado, .IdEstado, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.ParentId, .ParentId, ModEnums.FieldType.Numero))
            ' IsActive is stored as 1 or 0, matching the "= 1" test in GetEntityObject, and
            ' RFCType is written as its Integer value.
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.IsActive, IIf(.IsActive, 1, 0), ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.RFCType, CInt(.RFCType), ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.CoreBusinessId, .CoreBusinessId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.ExecutiveId, .ExecutiveId, ModEnums.FieldType.Numero))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.MarketSegmentId, .MarketSegmentId, ModEnums.FieldType.Numero))
            ' The account key columns are typed Clave, not Texto as the other string columns are.
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.CveCtaContable, .CveCtaContable, ModEnums.FieldType.Clave))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.CveCtaContableExtra, .CveCtaContableExtra, ModEnums.FieldType.Clave))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.CveDeptoContableExtra, .CveDeptoContableExtra, ModEnums.FieldType.Clave))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.Observaciones, .Observaciones, ModEnums.FieldType.Texto))
            Values.Add(New CLS_FieldValues(CLS_SupplierInfo.FieldName.ValInterna, .ValInterna, ModEnums.FieldType.Texto))
        End With
        Return Values
    End Function

    Public Function Insert(ByVal Supplier As CLS_SupplierInfo) As Integer
        Try
            If Supplier Is Nothing Then Throw New Exception("La Información proporcionada es inválida.")
            ' Returns whatever Functions.InsertinBook returns. A Nothing supplier throws before
            ' the call and, like any other error, is rethrown with the Spanish insert message.
            Return Functions.InsertinBook(BookName, FieldValues(Supplier), Nothing, ConnectionString)
        Catch ex As Exception
            Dim Msg As String = String.Format("Ocurrio un problema al tratar de Insertar el Proveedor. Error: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    Public Function Update(ByVal Supplier As CLS_SupplierInfo) As Integer
        Try
            If Supplier Is Nothing Then Throw New Exception("La Información proporcionada es inválida.")
            ' Every column in FieldValues is written to row Supplier.Id, so blank properties
            ' overwrite stored values.
            Return Functions.UpdateinBook(BookName, FieldValues(Supplier), Nothing, Supplier.Id, ConnectionString)
        Catch ex As Exception
            Dim Msg As String = String.Format("Ocurrio un problema al tratar de Actualizar el Proveedor. Error: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>Writes only the observations of the supplier; 0 when the update fails.</summary>
    Public Function UpdateObservacion(ByVal id As Integer, ByVal observ As String) As Integer
        ' Only Observaciones is sent, so the row's other columns are left untouched. Errors are
        ' written to the console and not rethrown, unlike Insert and Update.
        Try
            Dim Values As New List(Of CLS_FieldValues) From {New CLS_FieldValues(CLS_SupplierInfo.FieldName.Observaciones, observ, ModEnums.FieldType.Texto)}
            Return Functions.UpdateinBook(BookName, Values, Nothing, id, ConnectionString)
        Catch ex As Exception
            Console.WriteLine(String.Format("Ocurrio un problema al tratar de Actualizar el Proveedor. Error: {0}", ex.Message))
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Suppliers (deleted rows left out) whose columns equal every property that differs from a new
    ''' CLS_SupplierInfo, ordered by trade name.
    ''' </summary>
    Public Function FindBy(ByVal Supplier As CLS_SupplierInfo) As List(Of CLS_SupplierInfo)
        ' Stays Nothing when no row matches, so callers receive Nothing rather than an empty list.
        Dim Result As List(Of CLS_SupplierInfo) = Nothing
        Try
            If Supplier Is Nothing Then Throw New Exception("Debe indicar el Proveedor a buscar.")
            Dim Criteria As New List(Of String)
            Dim Values As New List(Of Object)
            ' Each criterion takes its parameter number from Values.Count before the value is
            ' added, keeping names aligned with Query's positional @pN. For example, Clave and RFC
            ' set gives "Clave = @p0 AND RFC = @p1".
            Dim Add = Sub(Column As String, Value As Object)
                          Criteria.Add(String.Format("{0} = @p{1}", Column, Values.Count))
                          Values.Add(Value)
                      End Sub
            ' A property filters only when it differs from a new CLS_SupplierInfo, and only the
            ' properties listed below can filter. Text is compared trimmed but sent untrimmed,
            ' e.g. Clave " A1 " filters on " A1 ".
            Dim Default_ As New CLS_SupplierInfo
            With Supplier
                If .Id <> Default_.Id Then Add(CLS_SupplierInfo.FieldName.Id, .Id)
                If .Clave.Trim <> Default_.Clave Then Add(CLS_SupplierInfo.FieldName.Clave, .Clave)
                If .RFC.Trim <> Default_.RFC Then Add(CLS_SupplierInfo.FieldName.RFC, .RFC)
                If .NombreComercial.Trim <> Default_.NombreComercial Then Add(CLS_SupplierInfo.FieldName.NombreComercial, .NombreComercial)
                If .RazonSocial.Trim <> Default_.RazonSocial Then Add(CLS_SupplierInfo.FieldName.RazonSocial, .RazonSocial)
                If .Email.Trim <> Default_.Email Then Add(CLS_SupplierInfo.FieldName.Email, .Email)
                If .Estado.Trim <> Default_.Estado Then Add(CLS_SupplierInfo.FieldName.Estado, .Estado)
                If .IdEstado <> Default_.IdEstado Then Add(CLS_SupplierInfo.FieldName.IdEstado, .IdEstado)
                If .ParentId <> Default_.ParentId Then Add(CLS_SupplierInfo.FieldName.ParentId, .ParentId)
                If .RFCType <> Default_.RFCType Then Add(CLS_SupplierInfo.FieldName.RFCType, CInt(.RFCType))
                If .CoreBusinessId <> Default_.CoreBusinessId Then Add(CLS_SupplierInfo.FieldName.CoreBusinessId, .CoreBusinessId)
                If .ExecutiveId <> Default_.ExecutiveId Then Add(CLS_SupplierInfo.FieldName.ExecutiveId, .ExecutiveId)
                If .MarketSegmentId <> Default_.MarketSegmentId Then Add(CLS_SupplierInfo.FieldName.MarketSegmentId, .MarketSegmentId)
                If .CveCtaContable.Trim <> Default_.CveCtaContable Then Add(CLS_SupplierInfo.FieldName.CveCtaContable, .CveCtaContable)
            End With
            ' Always appended, so the WHERE clause is never empty even when no property differs.
            Criteria.Add("ISNULL(ELIMINADO, 0) = 0")
            Dim Sql As String = String.Format("SELECT * FROM {0} WHERE {1} ORDER BY {2}", TableName(), String.Join(" AND ", Criteria), CLS_SupplierInfo.FieldName.NombreComercial)
            Dim dt As DataTable = Query(Sql, Values.ToArray)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Result = New List(Of CLS_SupplierInfo)
                For Each Row As DataRow In dt.Rows
                    ' Rows with a NULL Id are skipped and never mapped.
                    If Not IsDBNull(Row(CLS_SupplierInfo.FieldName.Id)) Then Result.Add(GetEntityObject(Row))
                Next
            End If
        Catch ex As Exception
            ' Any failure, including a Nothing argument or a missing table, is rethrown with this
            ' message.
            Dim Msg As String = String.Format("Ocurrio un problema al tratar de Buscar Proveedores. Error: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return Result
    End Function

End Class
End Namespace
