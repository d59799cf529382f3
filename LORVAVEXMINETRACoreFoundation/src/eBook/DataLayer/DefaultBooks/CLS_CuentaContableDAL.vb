Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TC
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.DefaultBooks
''' <summary>
''' Reads, writes and deletes chart-of-accounts rows for an eBook by building SQL text and passing
''' it to SqlHelper. Most queries first resolve the physical header table through
''' Functions.GetHeaderTableName. That lookup is keyed by BookId when it is positive and by the name
''' eCuentaContable otherwise. CamposCuenta and FillInfo hold the same column list in opposite
''' directions, so Insert, Update and the GetCuentaInfo overloads depend on them agreeing. Some
''' methods run on the instance ConnectionString and others always on CONFIG.SystemConnectionString.
''' Most failures are written to the console and rethrown as a new Exception that carries only a
''' message.
''' </summary>
Public Class CLS_CuentaContableDAL
    ''' <summary>
    ''' Used as the book key whenever BookId is not positive, and always by Update,
    ''' GetCuentasByCtaPadre and GetCuentaByDescripcion. The shared GetBindingCuentas has a
    ''' parameter of the same name that hides this constant.
    ''' </summary>
    Public Const BookName As String = "eCuentaContable"
    ''' <summary>
    ''' Several methods declare a local HeaderTableName that hides this constant.
    ''' DeleteCuentaCatalogo's single-key branch and GetCuentasContablesExt have no such local, so
    ''' they read this fixed name instead of the resolved table.
    ''' </summary>
    Public Const HeaderTableName As String = "eCuentaContable"

#Region "Propiedades"
    Public Sub New()
        ' ConnectionString is filled only when CONFIG exists and has a non-empty system string;
        ' otherwise it stays Nothing until a caller assigns it.
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
            Me.ConnectionString = CONFIG.SystemConnectionString.ToString
        End If
    End Sub

    ''' <summary>
    ''' Es el identificado del libro que se esta utilizando
    ''' </summary>
    Public Property BookId As Integer

    ''' <summary>
    ''' Used by Insert, GetCuentaInfo(String), the help and level queries, the relation-book methods
    ''' and AltaCuentaBySCR. Methods that read CONFIG.SystemConnectionString directly ignore any
    ''' value set here.
    ''' </summary>
    Public Property ConnectionString As String
#End Region

    ''' <summary>
    ''' Shared wrapper that creates a CLS_TAB_EST and returns whatever binding id its GetBindingId
    ''' gives for the book, field and description. No instance state is involved.
    ''' </summary>
    Public Shared Function GetBindingCuentas(BookName As String, FieldName As String, FieldDescription As String) As Integer
        Dim TAB_EST = New CLS_TAB_EST()
        Dim CuentasBindingId = TAB_EST.GetBindingId(BookName, FieldName, FieldDescription)
        Return CuentasBindingId
    End Function

#Region "Insert / Update"
    Public Function Insert(ByVal Cuenta As CLS_CuentaContableInfo) As Integer
        Try
            If Cuenta Is Nothing Then Throw New Exception("No se recibió ningun Objeto de tipo CLS_CuentaContableInfo")

            ' The field list comes from CamposCuenta, so a column added there is inserted without
            ' any change here.
            Dim CamposValores As List(Of CLS_FieldValues) = CamposCuenta(Cuenta)

            ' IIf passes an Object: the integer BookId when it is positive, else the book name.
            ' Functions.DInsert resolves the target book from either form.
            Dim ValueReturned As Integer = Functions.DInsert(IIf(BookId > 0, BookId, BookName), CamposValores, Nothing, Me.ConnectionString)
            ' A zero or negative return is treated as failure. The message then reaches the caller
            ' wrapped inside the catch below, as "Error al tratar de insertar una Cuenta: No se
            ' insertó la cuenta".
            If ValueReturned <= 0 Then Throw New Exception("No se insertó la cuenta")
            Return ValueReturned

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de insertar una Cuenta: {ex.Message}"
            Console.WriteLine(msg)
            ' The original exception is not attached as InnerException, so callers receive only
            ' the combined message text, not the original type or stack.
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Maps each property to its column name and FieldType. CveCtaContable goes first and is marked
    ''' Clave as the key field. The names must match the ones FillInfo reads back, or a round trip
    ''' through Insert and GetCuentaInfo loses that value.
    ''' </summary>
    Private Function CamposCuenta(ByVal Cuenta As CLS_CuentaContableInfo) As List(Of CLS_FieldValues)
        Dim CamposValores As New List(Of CLS_FieldValues)
        With Cuenta
            CamposValores.Add(New CLS_FieldValues("CveCtaContable", .CveCtaContable, FieldType.Clave)) 'primer campo clave
            CamposValores.Add(New CLS_FieldValues("Descripcion", .Descripcion, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TipoCuenta", .TipoCuenta, FieldType.Numero))
            CamposValores.Add(New CLS_FieldValues("NivelSum", .NivelSum, FieldType.Numero))
            CamposValores.Add(New CLS_FieldValues("CategoriaCuenta", .CategoriaCuenta, FieldType.Clave))
            CamposValores.Add(New CLS_FieldValues("CveCtaEquivalencia", .CveCtaEquivalencia, FieldType.Clave))

            CamposValores.Add(New CLS_FieldValues("CodAgrupacionSAT", .CodAgrupacionSAT, FieldType.Clave))
            CamposValores.Add(New CLS_FieldValues("CodigoBancoSAT", .CodigoBancoSAT, FieldType.Clave))

            CamposValores.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, FieldType.Clave))
            CamposValores.Add(New CLS_FieldValues("IdCuentaPadre", .IdCuentaPadre, FieldType.Numero))
            CamposValores.Add(New CLS_FieldValues("Nivel1", .Nivel1, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel2", .Nivel2, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel3", .Nivel3, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel4", .Nivel4, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel5", .Nivel5, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel6", .Nivel6, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel7", .Nivel7, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("Nivel8", .Nivel8, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel1", .TextoNivel1, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel2", .TextoNivel2, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel3", .TextoNivel3, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel4", .TextoNivel4, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel5", .TextoNivel5, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel6", .TextoNivel6, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel7", .TextoNivel7, FieldType.Texto))
            CamposValores.Add(New CLS_FieldValues("TextoNivel8", .TextoNivel8, FieldType.Texto))
            ' The entity property EsDolares is stored in the column EsMonedaExtranjera; FillInfo
            ' reverses this mapping.
            CamposValores.Add(New CLS_FieldValues("EsMonedaExtranjera", .EsDolares, FieldType.SiNo))
            CamposValores.Add(New CLS_FieldValues("CveCtaComplementaria", .CveCtaComplementaria, FieldType.Texto))

        End With
        Return CamposValores
    End Function

    ''' <summary>Writes every column of the account over the row of its Id.</summary>
    Public Function Update(ByVal Cuenta As CLS_CuentaContableInfo) As Integer
        Try
            If Cuenta Is Nothing Then Throw New Exception("No se recibió ningun Objeto de tipo CLS_CuentaContableInfo")
            ' Always addresses the book by BookName, even when BookId is set, and finds the row by
            ' Cuenta.Id. An account with Id 0 is passed through unchanged, and the result is
            ' whatever UpdateinBook returns.
            Return Functions.UpdateinBook(BookName, CamposCuenta(Cuenta), Nothing, Cuenta.Id, Me.ConnectionString)
        Catch ex As Exception
            Dim msg As String = $"Error al tratar de actualizar una Cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Finds an account by its key text. When several rows share the key, only the first row the
    ''' query returns is mapped. Nothing is returned when no row matches.
    ''' </summary>
    Public Function GetCuentaInfo(ByVal CveCtaContable As String) As CLS_CuentaContableInfo
        Dim Sql As String
        Dim DtCompleto As DataTable
        Dim CuentaInfo As CLS_CuentaContableInfo = Nothing

        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), Me.ConnectionString)

            ' The key is escaped with SqlText because it is placed inside quotes in the SQL text.
            ' For example, Caja 'A' becomes Caja ''A''.
            Sql = String.Format("SELECT * FROM [{0}] WHERE [{1}] = '{2}'", HeaderTableName, "CveCtaContable", SqlText(CveCtaContable))

            DtCompleto = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            If DtCompleto IsNot Nothing AndAlso DtCompleto.Rows.Count > 0 Then
                CuentaInfo = FillInfo(DtCompleto.Rows(0))
            End If

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de obtener la cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return CuentaInfo
    End Function

    ''' <summary>
    ''' Finds an account by numeric Id. Unlike the string overload, both the table lookup and the
    ''' query use CONFIG.SystemConnectionString, so setting ConnectionString does not redirect this
    ''' overload.
    ''' </summary>
    Public Function GetCuentaInfo(ByVal Id As Integer) As CLS_CuentaContableInfo
        Dim Sql As String
        Dim DtCompleto As DataTable
        Dim CuentaInfo As CLS_CuentaContableInfo = Nothing

        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), CONFIG.SystemConnectionString)

            ' Id is an Integer and is formatted straight into the text without quotes.
            Sql = String.Format("SELECT * FROM [{0}] WHERE [{1}] = {2}", HeaderTableName, "Id", Id)

            DtCompleto = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
            If DtCompleto IsNot Nothing AndAlso DtCompleto.Rows.Count > 0 Then
                CuentaInfo = FillInfo(DtCompleto.Rows(0))
            End If

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de obtener la cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return CuentaInfo
    End Function

#Region "Auxiliares"
    ''' <summary>
    ''' Turns one row of the header table into a CLS_CuentaContableInfo. Any of the named columns
    ''' missing from the row raises an error, which is wrapped with this method's message.
    ''' </summary>
    Private Function FillInfo(DrCompleto As DataRow) As CLS_CuentaContableInfo
        Try
            If DrCompleto Is Nothing Then Throw New Exception("No se recibió DrCompleto no definido")

            Dim info As New CLS_CuentaContableInfo
            With DrCompleto
                ' Id, TipoCuenta and NivelSum are read only when not DBNull, so a null column
                ' leaves the entity's default value.
                If Not IsDBNull(.Item("Id")) Then info.Id = DrCompleto.Item("Id")
                ' Text columns use ToString, so a DBNull value becomes empty text rather than
                ' failing.
                info.CveCtaContable = DrCompleto.Item("CveCtaContable").ToString
                info.Descripcion = DrCompleto.Item("Descripcion").ToString
                If Not IsDBNull(.Item("TipoCuenta")) Then info.TipoCuenta = DrCompleto.Item("TipoCuenta")
                If Not IsDBNull(.Item("NivelSum")) Then info.NivelSum = DrCompleto.Item("NivelSum")
                info.CategoriaCuenta = DrCompleto.Item("CategoriaCuenta").ToString
                info.CveCtaEquivalencia = DrCompleto.Item("CveCtaEquivalencia").ToString
                info.CodAgrupacionSAT = .Item("CodAgrupacionSAT").ToString
                info.CodigoBancoSAT = .Item("CodigoBancoSAT").ToString
                ' Only CtaBeneficiario is trimmed. Other text columns keep any padding stored in
                ' the table.
                info.CtaBeneficiario = DrCompleto.Item("CtaBeneficiario").ToString.Trim
                info.Nivel1 = DrCompleto.Item("Nivel1").ToString
                info.Nivel2 = DrCompleto.Item("Nivel2").ToString
                info.Nivel3 = DrCompleto.Item("Nivel3").ToString
                info.Nivel4 = DrCompleto.Item("Nivel4").ToString
                info.Nivel5 = DrCompleto.Item("Nivel5").ToString
                info.Nivel6 = DrCompleto.Item("Nivel6").ToString
                info.Nivel7 = DrCompleto.Item("Nivel7").ToString
                info.Nivel8 = DrCompleto.Item("Nivel8").ToString
                info.TextoNivel1 = DrCompleto.Item("TextoNivel1").ToString
                info.TextoNivel2 = DrCompleto.Item("TextoNivel2").ToString
                info.TextoNivel3 = DrCompleto.Item("TextoNivel3").ToString
                info.TextoNivel4 = DrCompleto.Item("TextoNivel4").ToString
                info.TextoNivel5 = DrCompleto.Item("TextoNivel5").ToString
                info.TextoNivel6 = DrCompleto.Item("TextoNivel6").ToString
                info.TextoNivel7 = DrCompleto.Item("TextoNivel7").ToString
                info.TextoNivel8 = DrCompleto.Item("TextoNivel8").ToString
                ' IdCuentaPadre and EsMonedaExtranjera are read through ToString and then
                ' converted implicitly to the entity's property types when they are not DBNull.
                If Not IsDBNull(.Item("IdCuentaPadre")) Then info.IdCuentaPadre = DrCompleto.Item("IdCuentaPadre").ToString
                If Not IsDBNull(.Item("EsMonedaExtranjera")) Then info.EsDolares = DrCompleto.Item("EsMonedaExtranjera").ToString
                If Not IsDBNull(.Item("CveCtaComplementaria")) Then info.CveCtaComplementaria = DrCompleto.Item("CveCtaComplementaria").ToString
            End With

            Return info

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de Obtener info de Cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Doubles every single quote so that a value can sit between quotes in the SQL text. A Nothing
    ''' value yields an empty result through Convert.ToString.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function
#End Region

    ''' <summary>
    ''' Funcion para obtener las cuentas de 
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Try
            ' The table name is resolved on the instance ConnectionString, and the whole header
            ' table is returned unfiltered.
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), ConnectionString)
            Dim sql As String = String.Format("SELECT * FROM [{0}]", HeaderTableName)

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Return dt

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de obtener la tabla de ayuda de cuentas: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns every account whose NivelSum equals the given integer. The value is formatted into
    ''' the SQL text without quotes.
    ''' </summary>
    Public Function GetCuentasNivelX(ByVal Nivel As Integer) As DataTable
        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), ConnectionString)
            Dim sql As String = String.Format("SELECT * FROM [{0}] WHERE NivelSum ={1}", HeaderTableName, Nivel)

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Return dt

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de obtener la tabla de ayuda de cuentas: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' The BookId parameter hides the property, so the caller chooses the book here. Nothing is
    ''' returned when the table name cannot be resolved.
    ''' </summary>
    Public Function GetCuentasNivel8(ByVal BookId As Integer) As DataTable
        Dim HeaderTableName As String = Functions.GetHeaderTableName(BookId, Me.ConnectionString)
        If Not String.IsNullOrEmpty(HeaderTableName) Then
            Dim sql As String = String.Format("SELECT * FROM [{0}] WHERE [{1}] = 8", HeaderTableName, "NivelSum")

            Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Works in two steps: it first finds the Id of the account whose key is CtaPadre, then returns
    ''' the rows whose IdCuentaPadre equals that Id, sorted by key. It returns Nothing when the
    ''' table is unresolved or the parent key does not exist.
    ''' </summary>
    Public Function GetCuentasByCtaPadre(ByVal CtaPadre As String) As DataTable
        Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
        If Not String.IsNullOrEmpty(HeaderTableName) Then
            Dim Sql As String = String.Format("SELECT [Id] FROM [{0}] WHERE [{1}]='{2}'", HeaderTableName, "CveCtaContable", SqlText(CtaPadre))
            Dim TableIdPadre = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            If TableIdPadre IsNot Nothing AndAlso TableIdPadre.Rows.Count > 0 Then
                ' Only the first matching parent row's Id is used, so a duplicated parent key
                ' still yields the children of a single row.
                Sql = String.Format("SELECT * FROM [{0}] WHERE [{1}] = {2} ORDER BY CveCtaContable", HeaderTableName, "IdCuentaPadre", TableIdPadre.Rows(0)("Id"))
                Return SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Exact, quoted match on Descripcion. The result may hold several rows, and it is Nothing when
    ''' the table name is unresolved.
    ''' </summary>
    Public Function GetCuentaByDescripcion(ByVal Descripcion As String) As DataTable
        Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
        If Not String.IsNullOrEmpty(HeaderTableName) Then
            Dim Sql As String = String.Format("SELECT * FROM [{0}] WHERE [{1}]='{2}'", HeaderTableName, "Descripcion", SqlText(Descripcion))
            Return SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes an account by key after checking for references. The check depends on the row's
    ''' ConnBook value: when it is 8, the method looks in eAuxCatalogo; otherwise it looks for lines
    ''' in eFLotesDet that use the account's Id. Every query here runs on
    ''' CONFIG.SystemConnectionString.
    ''' </summary>
    Public Function DeleteCuenta(ByVal CveCtaContable As String) As Integer
        Dim CommandText As String
        Dim ResultDelete As Integer = 0
        Try
            Dim TableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), CONFIG.SystemConnectionString)
            CommandText = String.Format("SELECT [ConnBook] FROM [" & TableName & "] WHERE [CveCtaContable] = '{0}'", SqlText(CveCtaContable))
            Dim ConnBookId As Integer = SqlHelper.ExecuteScalar(CommandText, CONFIG.SystemConnectionString)

            If ConnBookId = 8 Then
                ' Accounts that appear as CveCuentaComplementaria in eAuxCatalogo block the
                ' deletion.
                CommandText = String.Format("SELECT * FROM [eAuxCatalogo] WHERE [CveCuentaComplementaria]='{0}'", SqlText(CveCtaContable))

                Dim dt = SqlHelper.ExecuteDatatable(CommandText, CONFIG.SystemConnectionString)
                If dt Is Nothing Or dt.Rows.Count <= 0 Then
                    CommandText = String.Format("DELETE FROM [" & TableName & "] WHERE [CveCtaContable] = '{0}'", SqlText(CveCtaContable))
                    ResultDelete = SqlHelper.ExecuteNonQuery(CommandText, CONFIG.SystemConnectionString)
                Else
                    ' Each referencing row adds one "Código: …, Nombre: …" line, appended after
                    ' ERROR_MSG_12 in the thrown message.
                    Dim sbCuentas As New Text.StringBuilder
                    For Each DrProductos As DataRow In dt.Rows
                        sbCuentas.AppendLine($"Código: {DrProductos("CveCtaContable")}, Nombre: {DrProductos("Descripcion")}")
                    Next
                    Throw New Exception($"{My.Resources.ERROR_MSG_12}{sbCuentas.ToString}")
                End If

            Else

                ' The Id is looked up first because eFLotesDet refers to accounts by Id, not by
                ' key.
                CommandText = String.Format("SELECT [Id] FROM [" & TableName & "] WHERE [CveCtaContable] = '{0}'", SqlText(CveCtaContable))
                Dim IdCuenta As Integer = SqlHelper.ExecuteScalar(CommandText, CONFIG.SystemConnectionString)

                CommandText = $"SELECT * FROM [eFLotesDet] WHERE [IdCuenta] = {IdCuenta}"
                Dim dtFolioL = SqlHelper.ExecuteDatatable(CommandText, CONFIG.SystemConnectionString)

                If dtFolioL IsNot Nothing AndAlso dtFolioL.Rows.Count > 0 Then
                    ' Any eFLotesDet line that uses the account stops the deletion with
                    ' ERROR_MSG_117.
                    Throw New Exception(My.Resources.ERROR_MSG_117)
                Else
                    CommandText = String.Format("DELETE FROM [" & TableName & "] WHERE [CveCtaContable] = '{0}'", SqlText(CveCtaContable))
                    ResultDelete = SqlHelper.ExecuteNonQuery(CommandText, CONFIG.SystemConnectionString)
                End If


            End If
        Catch ex As Exception
            Dim msg As String = $"Error al tratar de eliminar la cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        ' Returns the value ExecuteNonQuery gave for the DELETE, or 0 when no DELETE ran.
        Return ResultDelete
    End Function
    ''' <summary>
    ''' Funcion para el Borrado de las Cuentas Contables
    ''' </summary>
    ''' <param name="CveCtaContable">Clave de la Cuenta Contable</param>
    ''' <returns>Entero indicando el resultado de la eliminacion del registro (0=ErrorNotDeleted)</returns>
    Public Function DeleteCuentaCatalogo(ByVal CveCtaContable As String, IsAccountingCatalog As Boolean) As Integer
        Dim CommandText As String
        Dim ResultDelete As Integer = 0
        Dim ConnBookId As Integer = 0
        Dim IdCuenta As Integer = 0
        Dim dt As DataTable = Nothing
        Dim dtFolioL, dtFolioL1, dtFolioL2 As DataTable
        Dim SqlFoliosLDescSubQuery As String = String.Empty
        Dim SqlFoliosLAbonoSubQuery As String = String.Empty
        Dim SqlAbonosQuery As String = String.Empty
        Try
            ' All queries in this method use CONFIG.SystemConnectionString, and the table is
            ' resolved from BookId or BookName as elsewhere.
            Dim TableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), CONFIG.SystemConnectionString)

            CommandText = String.Format("SELECT [ConnBook] FROM [{0}] WHERE [CveCtaContable] = '{1}'", TableName, SqlText(CveCtaContable))
            ConnBookId = SqlHelper.ExecuteScalar(CommandText, CONFIG.SystemConnectionString)

            ' The same ConnBook value of 8 as in DeleteCuenta chooses the reference checks. Any
            ' other value falls through to the eFLotesDet check at the end.
            If ConnBookId = 8 Then

                Dim CveCatContPresup As String
                Dim QueryConsultaContpresup As String
                ' Resolves the table of the TypeBook.ContableAnteriorPresupuestos book through a
                ' GetHeaderTableName overload called without a connection string. Each of its rows
                ' names, in CveCatalogoContable, another table to inspect.
                CveCatContPresup = Functions.GetHeaderTableName(TypeBook.ContableAnteriorPresupuestos)
                QueryConsultaContpresup = String.Format("SELECT * FROM {0}", CveCatContPresup)
                dt = New DataTable
                SqlAbonosQuery = String.Empty
                CommandText = String.Empty
                dt = SqlHelper.ExecuteDatatable(QueryConsultaContpresup, CONFIG.SystemConnectionString)

                ' When that table has no rows, CommandText and SqlAbonosQuery stay empty, both
                ' checks below yield Nothing, and the account is deleted.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                    CommandText = String.Empty
                    SqlFoliosLDescSubQuery = String.Empty
                    dtFolioL = New DataTable
                    SqlFoliosLAbonoSubQuery = String.Empty
                    dtFolioL1 = New DataTable

                    ' In catalog mode the code builds a search over every table the loop finds.
                    ' With two listed tables whose first Descripcion values are A and B, the
                    ' result is "SELECT … FROM [A] WHERE … UNION ALL SELECT … FROM [B] WHERE …".
                    If IsAccountingCatalog Then

                        For indexTable As Integer = 0 To dt.Rows.Count - 1
                            ' The table named in CveCatalogoContable is read only to take the
                            ' Descripcion of its first row, which is itself used as the name of
                            ' the table to search.
                            SqlFoliosLDescSubQuery = "SELECT [Descripcion] FROM " & dt.Rows(indexTable)("CveCatalogoContable").ToString()
                            dtFolioL = SqlHelper.ExecuteDatatable(SqlFoliosLDescSubQuery, CONFIG.SystemConnectionString)

                            ' A listed table with no rows adds nothing to the union.
                            If dtFolioL.Rows.Count > 0 Then
                                CommandText += String.Format("SELECT [CveCtaContable], [Descripcion] FROM [{0}] WHERE [CveCtaContable] = '{1}'", dtFolioL.Rows(0)("Descripcion").ToString(), SqlText(CveCtaContable))

                                If indexTable < dt.Rows.Count - 1 Then
                                    CommandText += " UNION ALL "
                                End If
                            End If

                            ' SqlAbonosQuery is assembled from the same source and the same
                            ' first-row Descripcion, so its text is built in the same way as
                            ' CommandText.
                            SqlFoliosLAbonoSubQuery = "SELECT [Descripcion] FROM " & dt.Rows(indexTable)("CveCatalogoContable").ToString()
                            dtFolioL1 = SqlHelper.ExecuteDatatable(SqlFoliosLAbonoSubQuery, CONFIG.SystemConnectionString)
                            If dtFolioL1.Rows.Count > 0 Then
                                SqlAbonosQuery += String.Format("SELECT [Descripcion] FROM [{0}] WHERE [CveCtaContable] = '{1}'", dtFolioL1.Rows(0)("Descripcion").ToString(), SqlText(CveCtaContable))
                                If indexTable < dt.Rows.Count - 1 Then
                                    SqlAbonosQuery += " UNION ALL "
                                End If
                            End If
                        Next
                    Else
                        ' Outside catalog mode, this one key is refused outright with
                        ' ERROR_MSG_116, compared after trimming.
                        If CveCtaContable.Trim() = "123111" Then
                            Throw New Exception(My.Resources.ERROR_MSG_116)
                        End If
                        CommandText = String.Format("SELECT [Descripcion] FROM [" & HeaderTableName & "] WHERE [CveCtaContable] = '{0}'", SqlText(CveCtaContable))
                    End If

                End If

                ' An empty query string is not executed; the matching table is left as Nothing,
                ' which the checks below treat as "no references".
                Dim dtDesc As DataTable = If(String.IsNullOrEmpty(CommandText), Nothing, SqlHelper.ExecuteDatatable(CommandText, CONFIG.SystemConnectionString))
                Dim dtAbono As DataTable = If(String.IsNullOrEmpty(SqlAbonosQuery), Nothing, SqlHelper.ExecuteDatatable(SqlAbonosQuery, CONFIG.SystemConnectionString))

                ' Deletion happens only when neither search returned rows. The method then returns
                ' at once with the DELETE result.
                If dtDesc Is Nothing OrElse Not dtDesc.Rows.Count > 0 Then
                    If dtAbono Is Nothing OrElse Not dtAbono.Rows.Count > 0 Then
                        CommandText = String.Format("DELETE FROM [{0}] WHERE [CveCtaContable] = '{1}'", TableName, SqlText(CveCtaContable))
                        ResultDelete = SqlHelper.ExecuteNonQuery(CommandText, CONFIG.SystemConnectionString)
                        Return ResultDelete
                    Else
                        Throw New Exception(My.Resources.ERROR_MSG_55)
                    End If
                Else
                    ' When the description search found rows, catalog mode lists each row's code
                    ' and name after ERROR_MSG_12; the other mode throws ERROR_MSG_40 without
                    ' details.
                    If IsAccountingCatalog Then
                        Dim sbCuentas As New Text.StringBuilder
                        For Each DrProductos As DataRow In dtDesc.Rows
                            sbCuentas.AppendLine($"Código: {DrProductos("CveCtaContable")}, Nombre: {DrProductos("Descripcion")}")
                        Next
                        Throw New Exception($"{My.Resources.ERROR_MSG_12}{sbCuentas.ToString}")
                    Else
                        Throw New Exception(My.Resources.ERROR_MSG_40)
                    End If

                End If
            Else

                CommandText = String.Format("SELECT [Id] FROM [{0}] WHERE [CveCtaContable] = '{1}'", TableName, SqlText(CveCtaContable))
                IdCuenta = SqlHelper.ExecuteScalar(CommandText, CONFIG.SystemConnectionString)

                ' The format places IdCuenta at index 1, which is the only placeholder in the
                ' text. TableName at index 0 does not appear in the query.
                CommandText = String.Format("SELECT * FROM [eFLotesDet] WHERE [IdCuenta] = {1}", TableName, IdCuenta)
                dtFolioL2 = SqlHelper.ExecuteDatatable(CommandText, CONFIG.SystemConnectionString)

                If dtFolioL2 IsNot Nothing AndAlso dtFolioL2.Rows.Count > 0 Then
                    Throw New Exception(My.Resources.ERROR_MSG_117)
                Else
                    CommandText = String.Format("DELETE FROM [{0}] WHERE [CveCtaContable] = '{1}'", TableName, SqlText(CveCtaContable))
                    ResultDelete = SqlHelper.ExecuteNonQuery(CommandText, CONFIG.SystemConnectionString)
                End If
            End If
        Catch ex As Exception
            Dim msg As String = $"Error al tratar de eliminar la cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return ResultDelete
    End Function

    ''' <summary>
    ''' Returns the trimmed key of the parent of the given account, or an empty string when the
    ''' account or its parent is not found.
    ''' </summary>
    Public Function GetCuentaPadre(ByVal CveCtaContable As String, Nivel As Integer) As String
        Dim Sql As String
        Dim DtCompleto As DataTable = Nothing
        Dim CveCtaPadre As String = String.Empty
        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), CONFIG.SystemConnectionString)

            ' The query is built from three CTEs: Cuentas is the whole table, CuentasMaxId is the
            ' row with the given key, and MaxId is the row whose Id equals that row's
            ' IdCuentaPadre. For example, an account with IdCuentaPadre 12 yields the key of the
            ' row whose Id is 12.
            Sql = "WITH Cuentas AS (SELECT * FROM [" + HeaderTableName
            Sql += String.Format("]), CuentasMaxId AS (SELECT * FROM Cuentas WHERE [CveCtaContable] = '{0}'), ", SqlText(CveCtaContable), Nivel)
            Sql += " "
            Sql += "MaxId AS (SELECT [Id], [IdCuentaPadre], [CveCtaContable], [TextoNivel1], [TextoNivel2], [TextoNivel3], [TextoNivel4], [TextoNivel5], [TextoNivel6], [TextoNivel7], [TextoNivel8] FROM cuentas WHERE [Id] = (SELECT [IdCuentaPadre] FROM CuentasMaxId)) SELECT * FROM MaxId"

            DtCompleto = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
            If DtCompleto IsNot Nothing AndAlso DtCompleto.Rows.Count > 0 Then
                CveCtaPadre = Trim(DtCompleto.Rows(0)("CveCtaContable").ToString)
            End If
            Return CveCtaPadre
        Catch ex As Exception
            Dim msg As String = $"Error al tratar de Obtener la clave de la cuenta padre: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Funcion que se encarga de obtener las Relaciones de la Cuenta con el Departamento estableciendo un Estado y/o el valor de la Inversion
    ''' </summary>
    Public Function GetRelacionCuentaDepto(ByVal BookRelacionCuentaDepto As Integer) As DataTable
        ' A non-positive book number is rejected with an exception before any table names are
        ' resolved.
        If BookRelacionCuentaDepto > 0 Then
            Dim Book = New CLS_MAESTRA()
            Dim HeaderTableName As String = Book.GetHeaderTableName(BookRelacionCuentaDepto)
            Dim DetailTableName As String = Book.GetDetailTableName(BookRelacionCuentaDepto)
            ' Returns the detail rows of the relation book that belong to an existing header row.
            Dim sql As String = $"SELECT * FROM [{DetailTableName}] WHERE [IdHeader] IN (SELECT [Id] FROM [{HeaderTableName}])"
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Return dt
        Else
            Throw New Exception("El Libro [Relacion Cuenta Depto] NO esta definido en la Aplicación.")
        End If
    End Function
    ''' <summary>
    ''' Funcion para la generacion del Query que: 
    ''' </summary>
    ''' <param name="Rows">Conjunto de filas</param>
    ''' <param name="BookRelacionCuentaDepto">Libro de Relacion Cuenta Depto</param>
    Public Function SaveRelacionCuentaDepto(Rows() As DataRow, ByVal BookRelacionCuentaDepto As Integer) As Boolean
        ' Processes the rows one by one and always returns True when no exception occurs. Column 0
        ' of each row is read as the account key, trimmed and escaped.
        Dim sb As Text.StringBuilder
        If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
            Dim Book = New CLS_MAESTRA()
            Dim HeaderTableName As String = Book.GetHeaderTableName(BookRelacionCuentaDepto)
            Dim DetailTableName As String = Book.GetDetailTableName(BookRelacionCuentaDepto)

            For Each row As DataRow In Rows
                sb = New Text.StringBuilder
                ' ExisteRegistro decides the branch. Rows with no Boolean column set to True take
                ' the insert branch.
                If Not ExisteRegistro(row) Then
                    'Si Nunguno de los Datos del Row se repite, es decir, NO esta el registro con todos los datos de la fila.
                    sb.AppendLine($"INSERT INTO [{HeaderTableName}]([CveCtaContable]) VALUES ('{SqlText(row(0).ToString.Trim)}')")
                    ' The detail row is linked by looking up the header Id through the key just
                    ' inserted, so both statements run as one batch in this order.
                    sb.AppendLine($"INSERT INTO [{DetailTableName}] ([IdHeader]) SELECT [Id] FROM [{HeaderTableName}] WHERE [CveCtaContable] = '{SqlText(row(0).ToString.Trim)}'")
                    SqlHelper.ExecuteNonQuery(sb.ToString, ConnectionString)
                Else
                    sb.AppendLine(String.Format("UPDATE [{0}] *SET *WHERE [IdHeader] = (SELECT [Id] FROM [{0}] WHERE [CveCtaContable] = '{1}')", HeaderTableName, SqlText(row(0).ToString.Trim)))
                    sb.AppendLine($"UPDATE [{HeaderTableName}] *SET *WHERE [CveCtaContable] = '{SqlText(row(0).ToString.Trim)}'")
                    sb.AppendLine("IF @CuentaGuardada>0")
                    sb.AppendLine("BEGIN")
                    sb.AppendLine("DECLARE @IdHeader INT")
                    sb.AppendLine($"INSERT INTO [Detalle{BookRelacionCuentaDepto}]([IdHeader]) VALUES (@IdHeader)")
                    sb.AppendLine($"SELECT @IdHeader = [Id] FROM [{HeaderTableName}] WHERE [Id{BookRelacionCuentaDepto}] > 0 AND [CveCtaContable] = '{SqlText(row(0).ToString.Trim)}'")
                    sb.AppendLine(String.Format("SELECT SUM([Id{0}]) FROM [Detalle{0}] WHERE [IdHeader] = @IdHeader", BookRelacionCuentaDepto))
                    sb.AppendLine("SELECT @IdHeader")
                    sb.AppendLine("END")
                    Dim CuentaGuardada As Object = SqlHelper.ExecuteScalar(sb.ToString, ConnectionString)
                    If CuentaGuardada IsNot Nothing AndAlso IsNumeric(CuentaGuardada) AndAlso CInt(CuentaGuardada) > 0 Then
                        sb = New Text.StringBuilder
                        ' When the batch returns a positive number, each Boolean column becomes an
                        ' INSERT pair if it is True or a DELETE if it is False or null, and all of
                        ' them run as one batch.
                        For Each col As DataColumn In row.Table.Columns
                            If GetType(Boolean).Equals(col.DataType) Then
                                If Not IsDBNull(row(col)) AndAlso row(col) = True Then
                                    sb.AppendLine($"INSERT INTO [{DetailTableName}] ([IdHeader], [{col.ColumnName}]) VALUES ({CInt(CuentaGuardada)}, 1)")
                                    sb.AppendLine($"INSERT INTO [{DetailTableName}] ([IdHeader], [Id{BookRelacionCuentaDepto}]) VALUES ({CInt(CuentaGuardada)}, '{col.ColumnName}')")
                                Else
                                    sb.AppendLine($"DELETE FROM [{DetailTableName}] WHERE [IdHeader] = {CInt(CuentaGuardada)} AND [{col.ColumnName}] = 1")
                                End If
                            End If
                        Next
                        SqlHelper.ExecuteNonQuery(sb.ToString, ConnectionString)
                    End If
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True as soon as any Boolean column of the row holds True, skipping DBNull values and
    ''' ignoring non-Boolean columns. For columns Cve (String), D1 = False and D2 = True, the result
    ''' is True.
    ''' </summary>
    Private Function ExisteRegistro(Row As DataRow) As Boolean
        For Each col As DataColumn In Row.Table.Columns
            If GetType(Boolean).Equals(col.DataType) Then
                If Not IsDBNull(Row(col)) AndAlso CBool(Row(col)) Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Funcion para cargar y ejecutar el Query que actualiza los niveles de las cuentas por hijo
    ''' </summary>
    Public Function CreateActualizaNivelesCuenta() As Boolean
        ' The procedure is dropped before the creation script runs, so a procedure that already
        ' exists is replaced rather than making the script fail. The method always returns True
        ' when no exception occurs.
        SqlHelper.DropProcedure(MODPROC.ActualizaNiveles)

        Dim sql As String = SqlManager.ctUpdateNivelesCuentaCatalogoContable()
        SqlHelper.ExecuteNonQuery(sql, CONFIG.SystemConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Both parameters are untyped. CveCtaMayor is quoted and escaped, while NivelCtaMayor is
    ''' concatenated into the SQL text as it is. The method returns the trimmed key of the row with
    ''' the greatest CveCtaMin among matching rows, or an empty string when none match.
    ''' </summary>
    Public Function obtieneSiguienteCtaDeMayor(CveCtaMayor, NivelCtaMayor) As String
        Dim Sql As String
        Dim DtCompleto As DataTable = Nothing
        Dim cveCta As String = String.Empty
        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), CONFIG.SystemConnectionString)

            Sql = "SELECT * FROM [" + HeaderTableName
            Sql += "] WHERE [CveCtaMayor] = '" & SqlText(CveCtaMayor) & "' AND [NivelCtaMAx] = " & NivelCtaMayor
            Sql += " "
            Sql += " ORDER BY [CveCtaMin] DESC"

            DtCompleto = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
            If (DtCompleto IsNot Nothing AndAlso DtCompleto.Rows.Count > 0) Then
                cveCta = Trim(DtCompleto.Rows(0)("CveCtaContable").ToString)
            End If

            Return cveCta

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de Obtener la clave de la cuenta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' BETWEEN is inclusive and compares text, so the range from '1000' to '1999' also includes
    ''' '1500A'. Rows come back ordered by CveCtaContable.
    ''' </summary>
    Public Function ObtenerSubCuentasDeUnaCtaMayor(CveCtaMayor, CuentaFinal) As DataTable
        Dim Sql As String
        Dim DtCompleto As DataTable = Nothing

        Try
            Dim HeaderTableName As String = Functions.GetHeaderTableName(IIf(BookId > 0, BookId, BookName), CONFIG.SystemConnectionString)

            Sql = "SELECT * FROM [" + HeaderTableName
            Sql += "] WHERE [CveCtaMin] BETWEEN '" & SqlText(CveCtaMayor) & "' AND '" & SqlText(CuentaFinal) & "'"
            Sql += " ORDER BY [CveCtaContable]"
            Sql += " "

            DtCompleto = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
            Return DtCompleto

        Catch ex As Exception
            Dim msg As String = $"Error al tratar de Obtener las subcuentas: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function AltaCuentaBySCR(FoliosClientes As String, CuentaMayor As String) As Boolean
        Dim Sql As String
        Try
            ' The script from SqlManager holds the tokens ctCveCtaMayor and ctFoliosClientes. They
            ' are replaced with the arguments exactly as given, without SqlText escaping.
            Sql = SqlManager.ctAltaCuentasProcESR()
            Sql = Sql.Replace("ctCveCtaMayor", CuentaMayor)
            Sql = Sql.Replace("ctFoliosClientes", FoliosClientes)
            ' The third argument, 999, is passed to SqlHelper.ExecuteNonQuery along with the
            ' script. The method returns True once the script runs.
            SqlHelper.ExecuteNonQuery(Sql, ConnectionString, 999)
            Return True
        Catch ex As Exception
            Dim msg As String = $"Error al tratar de Crear la(s) subcuenta(s): {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Only checks INFORMATION_SCHEMA.VIEWS for a view with the given name and returns 1 when one
    ''' exists or 0 when not; nothing is created. The text "1" or "0" read from the result is
    ''' converted implicitly to Integer.
    ''' </summary>
    Public Function GetOrCreateViewRelacCuentaDepto(ViewName As String) As Integer
        Dim sql As String
        Dim dt As DataTable = Nothing
        Dim Result As Integer = 0
        Try
            sql = "IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.VIEWS"
            sql &= String.Format(" WHERE [TABLE_NAME] = '" & SqlText(ViewName) & "'")
            sql &= ") SELECT 1 AS [RETURN_VALUE] ELSE SELECT 0 AS [RETURN_VALUE]"

            dt = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Result = dt.Rows(0)("RETURN_VALUE").ToString.Trim

            Return Result
        Catch ex As Exception
            Dim msg As String = $"Error al tratar de obtener el codigo de la consulta: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Funcion para la obtencion de la Cuenta Contable
    ''' </summary>
    ''' <param name="Fields">Campo a realizar la consulta</param>
    ''' <param name="Filters">Filtro a aplicar para la consulta</param>
    Public Function GetCuentasContablesExt(Fields As String, Optional Filters As String = "") As DataTable
        Try
            ' An empty Fields value becomes *, and a non-empty Filters value gets the WHERE
            ' prefix. Both are then inserted into the query as they are.
            If String.IsNullOrEmpty(Fields.ToString()) Then Fields = "*"
            If Not String.IsNullOrEmpty(Filters.ToString()) Then Filters = $" WHERE {Filters}"

            ' With no local variable of that name, HeaderTableName here is the class constant, so
            ' this query ignores BookId and runs on the instance ConnectionString.
            Dim SqlQuery As String = $"SELECT {Fields.ToString} FROM [{HeaderTableName}]{Filters}"
            Return SqlHelper.ExecuteDatatable(SqlQuery, ConnectionString)
        Catch ex As Exception
            Throw New Exception($"Cuenta Contable - Ext => Error al tratar de realizar la consulta: {ex.Message}")
        End Try
    End Function

End Class
End Namespace
