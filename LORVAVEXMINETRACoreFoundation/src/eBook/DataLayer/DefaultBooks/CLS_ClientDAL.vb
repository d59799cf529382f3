' Reads and writes client records of the book named by BookName, whose physical table is looked up
' at run time through CLS_MAESTRA or Functions rather than fixed in the code. Lookups by Id, by
' RFC and the list and search methods all hand their DataTable rows to GetClient(DataRow), the one
' place rows become CLS_ClientInfo objects. Insert and Update go the other way, flattening an
' object into CLS_FieldValues triples for Functions.InsertinBook and UpdateinBook. Report and
' search methods assemble SQL text from format constants, resolved table names and sqlEscape-d
' values, then run it through SqlHelper, SQLDisconectedSchema or a caller's transaction.
' ConnectionString, set from the global configuration in the constructor, is the only shared state
' and must be valid before most calls. Most methods log failures to the console and rethrow a new
' Exception embedding the original message, while GetClients and UpdateObservacion log and swallow
' instead.
Imports System.Text
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModFunciones
Imports LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Front.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.DefaultBooks
''' <summary>
''' Instances hold no state besides ConnectionString, so one instance can serve repeated calls, and
''' no query result is cached between them.
''' </summary>
Public Class CLS_ClientDAL

    ''' <summary>
    ''' Logical book key passed to the table-name lookups; changing it changes which table every
    ''' client query in this class targets.
    ''' </summary>
    Public Const BookName As String = "eClient"

    ''' <summary>
    ''' Stays Nothing when the constructor finds no usable global configuration; callers may assign
    ''' it afterwards, since the instance methods read it at call time, not at construction.
    ''' </summary>
    Public Property ConnectionString As String

    Public Sub New()

        Dim BooConexion As Boolean

        ' Both checks are needed: CONFIG itself may be absent, and AndAlso short-circuits so
        ' SystemConnectionString is only read when CONFIG exists.
        BooConexion = (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
        ' When the check fails, ConnectionString is left unset rather than raising, so the problem
        ' only surfaces later, when a query or table lookup runs without a connection string.
        If BooConexion Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If

    End Sub


    ''' <summary>
    ''' Loads one client by numeric Id: the table name is resolved, the Id is formatted into
    ''' QRY_GET_CLIENT, and the first returned row is mapped by GetClient(DataRow). An Integer
    ''' argument also binds to this overload through widening to Long.
    ''' </summary>
    Public Function GetClient(ByVal Id As Long) As CLS_ClientInfo
        Dim dtbResultado As DataTable
        Dim Client As CLS_ClientInfo = Nothing
        Dim strConsulta As String
        Dim strMensaje As String

        Try

            Dim Config As New CLS_MAESTRA

            ' Config receives the same connection string the query below uses, and it is set
            ' before GetHeaderTableName is called on the next line.
            Config.ConnectionString = Me.ConnectionString

            Dim TableName = Config.GetHeaderTableName(BookName)
            ' A Nothing or empty table name means the book has no table configured; that case
            ' takes the Else branch below.
            Dim TieneTabla = Not String.IsNullOrEmpty(TableName)

            If TieneTabla Then
                ' QRY_GET_CLIENT receives the table name as argument {0} and the Id as {1}; Id is
                ' a Long, so it is written as plain digits, e.g. 42 becomes 42 in the statement
                ' text.
                strConsulta = String.Format(QRY_GET_CLIENT, TableName, Id)
                dtbResultado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strConsulta, Me.ConnectionString)

                ' Only the first row is used; further matching rows are ignored. No rows throws
                ' here, and the Catch below rewraps it, so the caller sees ERR_GET_CLIENT around
                ' "No existe el registro".
                If dtbResultado IsNot Nothing AndAlso dtbResultado.Rows.Count > 0 Then
                    Client = GetClient(dtbResultado.Rows(0))

                Else
                    Throw New Exception("No existe el registro")
                End If

            Else
                ' The unconfigured case shows a message box and raises nothing, so execution falls
                ' through to return Nothing; callers must handle a Nothing result as well as an
                ' exception.
                MessageBox.Show(String.Format(StrErrorBookNotConfigured, BookName))
            End If


        Catch ex As Exception
            ' Every failure, including the not-found exception above and any mapping error from
            ' GetClient(DataRow), is logged and rethrown as a plain Exception carrying only the
            ' formatted message; the original exception type and stack trace are not attached.
            strMensaje = String.Format(ERR_GET_CLIENT, ex.Message)

            Console.WriteLine(strMensaje)

            Throw New Exception(strMensaje)
        End Try

        ' Reached with a mapped client on success, or with Nothing after the message-box branch.
        Return Client

    End Function

    ''' <summary>
    ''' Returns every row of the client table mapped through GetClient(DataRow). Unlike the
    ''' single-record lookups it catches its own exceptions, and the list it returns is created up
    ''' front, so the caller gets a list, possibly empty, and not Nothing.
    ''' </summary>
    Public Function GetClients() As List(Of CLS_ClientInfo)
        Dim result As New List(Of CLS_ClientInfo)
        Dim strConsulta As String
        Dim dtbResultado As DataTable
        Try

            Dim Config As New CLS_MAESTRA

            Config.ConnectionString = Me.ConnectionString

            Dim TableName = Config.GetHeaderTableName(BookName)
            Dim TieneTabla = Not String.IsNullOrEmpty(TableName)

            If TieneTabla Then
                ' QRY_GET_CLIENTS receives only the table name, so every row the statement returns
                ' is mapped.
                strConsulta = String.Format(QRY_GET_CLIENTS, TableName)
                dtbResultado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strConsulta, Me.ConnectionString)

                If dtbResultado IsNot Nothing AndAlso dtbResultado.Rows.Count > 0 Then
                    ' A row that fails to map throws out of the loop, so later rows are skipped
                    ' while the ones already added stay in the list that is returned.
                    For Each it As DataRow In dtbResultado.Rows
                        result.Add(GetClient(it))
                    Next
                End If

            Else
                ' As in the other lookups, an unconfigured book only shows a message; here the
                ' method then returns the empty list.
                MessageBox.Show(String.Format(StrErrorBookNotConfigured, BookName))
            End If


        Catch ex As Exception
            ' The error is logged and swallowed; the Return below hands back the partly filled or
            ' empty list, so a caller cannot tell a failure from an empty table by the result
            ' alone.
            Dim strMensaje = String.Format(ERR_GET_CLIENTS, ex.Message)

            Console.WriteLine(strMensaje)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Loads the first client whose RFC column matches the given text. A Nothing RFC is turned into
    ''' an empty string before escaping, so sqlEscape always receives a string.
    ''' </summary>
    Public Function GetClient(ByVal RFC As String) As CLS_ClientInfo
        Dim dtbResultado As DataTable
        Dim Client As CLS_ClientInfo = Nothing
        Dim strConsulta As String
        Dim strMensaje As String

        Try

            Dim Config As New CLS_MAESTRA

            Config.ConnectionString = Me.ConnectionString

            Dim TableName = Config.GetHeaderTableName(BookName)
            Dim TieneTabla = Not String.IsNullOrEmpty(TableName)

            If TieneTabla Then
                ' QRY_GET_CLIENT_RFC receives the table as {0}, the RFC column name as {1} and the
                ' escaped value as {2}; the column is passed in rather than fixed inside the
                ' constant.
                strConsulta = String.Format(QRY_GET_CLIENT_RFC, TableName, COL_RFC, sqlEscape(If(RFC, String.Empty)))
                dtbResultado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strConsulta, Me.ConnectionString)

                If dtbResultado IsNot Nothing AndAlso dtbResultado.Rows.Count > 0 Then
                    ' Same not-found handling as the Id overload: no matching row throws and is
                    ' rewrapped by the Catch below under ERR_GET_CLIENT.
                    Client = GetClient(dtbResultado.Rows(0))

                Else
                    Throw New Exception("No existe el registro")
                End If

            Else
                ' An unconfigured book shows a message and the method returns Nothing rather than
                ' throwing.
                MessageBox.Show(String.Format(StrErrorBookNotConfigured, BookName))
            End If


        Catch ex As Exception
            strMensaje = String.Format(ERR_GET_CLIENT, ex.Message)

            Console.WriteLine(strMensaje)

            Throw New Exception(strMensaje)
        End Try

        Return Client

    End Function
    ''' <summary>
    ''' Maps one client row to a new CLS_ClientInfo. Every method in this class that returns client
    ''' objects goes through here, so a column added to the table needs mapping here and in Insert
    ''' and Update for a record to round-trip.
    ''' </summary>
    Public Function GetClient(ByVal Row As DataRow) As CLS_ClientInfo
        Dim Client As CLS_ClientInfo = Nothing
        Dim strMensaje As String

        Try

            ' A Nothing row is rejected with ERR_ROW_IS_NULL, which the Catch then rewraps under
            ' ERR_GET_CLIENT_ROW.
            If Row IsNot Nothing Then

                Dim _Client As New CLS_ClientInfo()
                With _Client
                    ' Text columns use ToString().Trim() with no null check: DBNull.ToString()
                    ' yields an empty string, so a null text column becomes an empty property
                    ' instead of throwing. Every column read here must exist in the row; a missing
                    ' column makes the indexer throw and aborts the whole mapping.
                    .Calle = Row(COL_CALLE).ToString().Trim()
                    .Clave = Row(COL_CLAVE).ToString().Trim()
                    ' Non-text columns are assigned only when not DBNull, so a null column leaves
                    ' the property at whatever the new CLS_ClientInfo already holds; the stored
                    ' value is converted to the property's type on assignment, and a value that
                    ' will not convert throws.
                    If Not IsDBNull(Row(COL_CODIGOPOSTAL)) Then .CodigoPostal = Row(COL_CODIGOPOSTAL)
                    .Colonia = Row(COL_COLONIA).ToString().Trim()
                    If Not IsDBNull(Row(COL_CORBIZ)) Then .CoreBusinessId = Row(COL_CORBIZ)
                    .Email = Row(COL_EMAIL).ToString().Trim()
                    .Estado = Row(COL_ESTADO).ToString().Trim()
                    If Not IsDBNull(Row(COL_EXECUTIVE)) Then .ExecutiveId = Row(COL_EXECUTIVE)
                    If Not IsDBNull(Row(COL_PADRE)) Then .EmpresaPadre = Row(COL_PADRE)
                    If Not IsDBNull(Row(COL_ID)) Then .Id = Row(COL_ID)
                    If Not IsDBNull(Row(COL_IDESTADO)) Then .IdEstado = Row(COL_IDESTADO)
                    ' IsActive is set only when the column equals 1; 0, any other number or null
                    ' leave it at its initial value, e.g. a stored 2 does not mark the client
                    ' active. Insert and Update write it back as 1 or 0.
                    If (Not IsDBNull(Row(COL_ISACTIVE)) AndAlso Row(COL_ISACTIVE) = 1) Then .IsActive = True
                    .Localidad = Row(COL_LOCALIDAD).ToString().Trim()
                    If Not IsDBNull(Row(COL_MARKETSEG)) Then .MarketSegmentId = Row(COL_MARKETSEG)
                    .Municipio = Row(COL_MUNICIPIO).ToString().Trim()
                    .NoExterior = Row(COL_NOEXTERIOR).ToString().Trim()
                    .NoInterior = Row(COL_NOINTERIOR).ToString().Trim()
                    .NombreComercial = Row(COL_NOMBRECOMERCIAL).ToString().Trim()
                    .Pais = Row(COL_PAIS).ToString().Trim()
                    .RazonSocial = Row(COL_RASONSOCIAL).ToString().Trim()
                    .Referencia = Row(COL_REFERENCIA).ToString().Trim()
                    .RFC = Row(COL_RFC).ToString().Trim()
                    If Not IsDBNull(Row(COL_RFCTYPE)) Then .RFCType = Row(COL_RFCTYPE)
                    If Not IsDBNull(Row(COL_STATUS)) Then .StatusId = Row(COL_STATUS)
                    .Web = Row(COL_WEB).ToString().Trim()
                    ' Observaciones, unlike the plain text columns above, is null-checked first,
                    ' so a null column leaves the property untouched instead of setting it to an
                    ' empty string.
                    If Not IsDBNull(Row(COL_OBSERV)) Then .Observaciones = Row(COL_OBSERV).ToString().Trim()
                    ' DiasCredito is skipped both for null and for a value that is blank after
                    ' trimming, so a column holding only spaces leaves the property unchanged.
                    If Not IsDBNull(Row(COL_DIASCREDITO)) AndAlso Not String.IsNullOrEmpty(Row(COL_DIASCREDITO).ToString().Trim()) Then .DiasCredito = Row(COL_DIASCREDITO)
                    ' The telephone column name comes from STR_TELEFONO rather than a COL_
                    ' constant; Insert, Update and GetSimpleSearchTable use the same constant for
                    ' that column.
                    If Not IsDBNull(Row(STR_TELEFONO)) Then .Telefono = Row(STR_TELEFONO)
                    If Not IsDBNull(Row(COL_FAX)) Then .Fax = Row(COL_FAX)
                    If Not IsDBNull(Row(COL_IDPAIS)) Then .IdPais = Row(COL_IDPAIS)
                    If Not IsDBNull(Row(COL_TELEFONO2)) Then .Telefono2 = Row(COL_TELEFONO2)
                    If Not IsDBNull(Row(COL_CONTROLINTERNO)) Then .ControlInterno = Row(COL_CONTROLINTERNO)
                    If Not IsDBNull(Row(COL_DESCDEP)) Then .DescDepartamento = Row(COL_DESCDEP)
                    If Not IsDBNull(Row(COL_DEPARTAMENTO)) Then .Departamento = Row(COL_DEPARTAMENTO)
                    If Not IsDBNull(Row(COL_DESCCUENTACONTABLE)) Then .DescCtaContable = Row(COL_DESCCUENTACONTABLE)
                    If Not IsDBNull(Row(COL_CLAVECLIENTE)) Then .ClaveCliente = Row(COL_CLAVECLIENTE)
                    If Not IsDBNull(Row(COL_CLAVEPROVEEDOR)) Then .ClaveProveedor = Row(COL_CLAVEPROVEEDOR)
                    If Not IsDBNull(Row(COL_CVECTACONTABLE)) Then .CveCtaContable = Row(COL_CVECTACONTABLE)
                    If Not IsDBNull(Row(COL_CXPFORMAPAGO)) Then .cxpFormaPago = Row(COL_CXPFORMAPAGO)
                    If Not IsDBNull(Row(COL_CTADESTSAT)) Then .CtaDestSAT = Row(COL_CTADESTSAT)
                    If Not IsDBNull(Row(COL_BANCODESTNALSAT)) Then .BancoDestNalSAT = Row(COL_BANCODESTNALSAT)
                    If Not IsDBNull(Row(COL_BANCODESTEXTSAT)) Then .BancoDestExtranjeroSAT = Row(COL_BANCODESTEXTSAT)
                    ' NumCtaPago is read like the plain text columns, so a null becomes an empty
                    ' string here.
                    .NumCtaPago = Row(COL_NUMCTAPAGO).ToString().Trim()
                    If Not IsDBNull(Row(COL_VALIDACUENTA)) Then .ValidaCtaContable = Row(COL_VALIDACUENTA)
                    If Not IsDBNull(Row(COL_GRUPO)) Then .Grupo = Row(COL_GRUPO)
                    If Not IsDBNull(Row(COL_CVEFLUJOPAGOSCLIENTES)) Then .CveFlujoPagosClientes = Row(COL_CVEFLUJOPAGOSCLIENTES)
                    If Not IsDBNull(Row(COL_CVEFLUJOPAGOSPROV)) Then .CveFlujoPagosProv = Row(COL_CVEFLUJOPAGOSPROV)
                    If Not IsDBNull(Row(COL_VALINTERNA)) Then .ValInterna = Row(COL_VALINTERNA)


                End With
                ' The Return sits inside the Try, so the only way past End Try is the rethrow in
                ' the Catch.
                Client = _Client
                Return Client
            Else
                ' Thrown inside the Try on purpose, so the null-row case gets the same logging and
                ' wrapping as mapping errors.
                Throw New Exception(ERR_ROW_IS_NULL)
            End If
        Catch ex As Exception
            ' Both the null-row case and any column or conversion error are logged and rethrown
            ' with ERR_GET_CLIENT_ROW; callers such as GetClient(Long) then wrap this message
            ' again in their own format, giving a two-level message.
            strMensaje = String.Format(ERR_GET_CLIENT_ROW, ex.Message)

            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try

    End Function

    ''' <summary>
    ''' Writes a new client through Functions.InsertinBook and returns the Integer that call yields.
    ''' Client.Id is not in the field list, so any value already set on it is not sent.
    ''' </summary>
    Public Function Insert(ByVal Client As CLS_ClientInfo) As Integer

        Try

            If Client IsNot Nothing Then
                ' Each CLS_FieldValues pairs a column constant with the property value and a
                ' FieldType tag (Texto, Numero, Clave or SiNo) that travels with it to the book
                ' layer. The list covers the same columns GetClient(DataRow) reads except Id, so
                ' the three lists need to change together.
                Dim ListFieldValues As New List(Of CLS_FieldValues)
                With Client


                    ListFieldValues.Add(New CLS_FieldValues(COL_CALLE, .Calle, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CLAVE, .Clave, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CODIGOPOSTAL, .CodigoPostal, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_COLONIA, .Colonia, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CORBIZ, .CoreBusinessId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_EMAIL, .Email, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_ESTADO, .Estado, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_EXECUTIVE, .ExecutiveId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_PADRE, .EmpresaPadre, FieldType.Numero))
                    ' IsActive is stored as 1 or 0 tagged Numero, matching the equals-1 test in
                    ' GetClient(DataRow): a True property writes 1, a False one writes 0.
                    ListFieldValues.Add(New CLS_FieldValues(COL_ISACTIVE, IIf(.IsActive, 1, 0), FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_LOCALIDAD, .Localidad, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_MARKETSEG, .MarketSegmentId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_MUNICIPIO, .Municipio, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NOEXTERIOR, .NoExterior, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NOINTERIOR, .NoInterior, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NOMBRECOMERCIAL, .NombreComercial, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_PAIS, .Pais, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_RASONSOCIAL, .RazonSocial, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_REFERENCIA, .Referencia, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_RFC, .RFC, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_RFCTYPE, .RFCType, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_STATUS, .StatusId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_WEB, .Web, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_OBSERV, .Observaciones, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_IDESTADO, .IdEstado, FieldType.Numero))
                    ' DiasCredito is sent as Numero with whatever the property holds, including
                    ' the value it kept when GetClient(DataRow) skipped a blank column.
                    ListFieldValues.Add(New CLS_FieldValues(COL_DIASCREDITO, .DiasCredito, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(STR_TELEFONO, .Telefono, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_FAX, .Fax, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_IDPAIS, .IdPais, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_TELEFONO2, .Telefono2, FieldType.Texto))
                    ' ControlInterno, CveCtaContable, cxpFormaPago and NumCtaPago are tagged Clave
                    ' rather than Texto; the tag goes to InsertinBook with the value, so changing
                    ' it changes what the book layer receives.
                    ListFieldValues.Add(New CLS_FieldValues(COL_CONTROLINTERNO, .ControlInterno, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DESCDEP, .DescDepartamento, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DEPARTAMENTO, .Departamento, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DESCCUENTACONTABLE, .DescCtaContable, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CLAVECLIENTE, .ClaveCliente, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CLAVEPROVEEDOR, .ClaveProveedor, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CVECTACONTABLE, .CveCtaContable, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CXPFORMAPAGO, .cxpFormaPago, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CTADESTSAT, .CtaDestSAT, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_BANCODESTNALSAT, .BancoDestNalSAT, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_BANCODESTEXTSAT, .BancoDestExtranjeroSAT, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NUMCTAPAGO, .NumCtaPago, FieldType.Clave))
                    ' The three SiNo-tagged fields, ValidaCtaContable and the two payment-flow
                    ' keys, are passed as the raw property values, with no 1/0 conversion like the
                    ' one applied to IsActive.
                    ListFieldValues.Add(New CLS_FieldValues(COL_VALIDACUENTA, .ValidaCtaContable, FieldType.SiNo))
                    ListFieldValues.Add(New CLS_FieldValues(COL_GRUPO, .Grupo, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CVEFLUJOPAGOSCLIENTES, .CveFlujoPagosClientes, FieldType.SiNo))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CVEFLUJOPAGOSPROV, .CveFlujoPagosProv, FieldType.SiNo))
                    ListFieldValues.Add(New CLS_FieldValues(COL_VALINTERNA, .ValInterna, FieldType.Texto))


                End With
                ' The third argument is Nothing in both Insert and Update; the Integer returned by
                ' InsertinBook is passed straight back to the caller.
                Return Functions.InsertinBook(BookName,
                                               ListFieldValues,
                                               Nothing,
                                               ConnectionString)

            Else
                ' A Nothing client throws ERR_CLIENT_IS_NULL inside the Try, so it reaches the
                ' caller rewrapped as ERR_INSERT_ROW.
                Throw New Exception(ERR_CLIENT_IS_NULL)
            End If

        Catch ex As Exception
            ' Any failure from building the list or from InsertinBook is logged and rethrown with
            ' only the formatted message.
            Dim strMessage = String.Format(ERR_INSERT_ROW, ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Function
    ''' <summary>
    ''' Rewrites the record identified by Client.Id with every mapped field. Client.Id must identify
    ''' an existing record: it is sent both as the first field and as the separate key argument to
    ''' UpdateinBook.
    ''' </summary>
    Public Function Update(ByVal Client As CLS_ClientInfo) As Integer

        Try

            If Client IsNot Nothing Then
                Dim ListFieldValues As New List(Of CLS_FieldValues)
                With Client

                    ' Unlike Insert, the list starts with COL_ID; after that it holds the same
                    ' columns in the same order, so an edit to one list belongs in the other.
                    ListFieldValues.Add(New CLS_FieldValues(COL_ID, .Id, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CALLE, .Calle, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CLAVE, .Clave, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CODIGOPOSTAL, .CodigoPostal, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_COLONIA, .Colonia, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CORBIZ, .CoreBusinessId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_EMAIL, .Email, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_ESTADO, .Estado, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_EXECUTIVE, .ExecutiveId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_PADRE, .EmpresaPadre, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_ISACTIVE, IIf(.IsActive, 1, 0), FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_LOCALIDAD, .Localidad, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_MARKETSEG, .MarketSegmentId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_MUNICIPIO, .Municipio, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NOEXTERIOR, .NoExterior, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NOINTERIOR, .NoInterior, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NOMBRECOMERCIAL, .NombreComercial, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_PAIS, .Pais, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_RASONSOCIAL, .RazonSocial, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_REFERENCIA, .Referencia, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_RFC, .RFC, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_RFCTYPE, .RFCType, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_STATUS, .StatusId, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_WEB, .Web, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_OBSERV, .Observaciones, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_IDESTADO, .IdEstado, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DIASCREDITO, .DiasCredito, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(STR_TELEFONO, .Telefono, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_FAX, .Fax, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_IDPAIS, .IdPais, FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(COL_TELEFONO2, .Telefono2, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CONTROLINTERNO, .ControlInterno, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DESCDEP, .DescDepartamento, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DEPARTAMENTO, .Departamento, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_DESCCUENTACONTABLE, .DescCtaContable, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CLAVECLIENTE, .ClaveCliente, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CLAVEPROVEEDOR, .ClaveProveedor, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CVECTACONTABLE, .CveCtaContable, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CXPFORMAPAGO, .cxpFormaPago, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CTADESTSAT, .CtaDestSAT, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_BANCODESTNALSAT, .BancoDestNalSAT, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_BANCODESTEXTSAT, .BancoDestExtranjeroSAT, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_NUMCTAPAGO, .NumCtaPago, FieldType.Clave))
                    ListFieldValues.Add(New CLS_FieldValues(COL_VALIDACUENTA, .ValidaCtaContable, FieldType.SiNo))
                    ListFieldValues.Add(New CLS_FieldValues(COL_GRUPO, .Grupo, FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CVEFLUJOPAGOSCLIENTES, .CveFlujoPagosClientes, FieldType.SiNo))
                    ListFieldValues.Add(New CLS_FieldValues(COL_CVEFLUJOPAGOSPROV, .CveFlujoPagosProv, FieldType.SiNo))
                    ListFieldValues.Add(New CLS_FieldValues(COL_VALINTERNA, .ValInterna, FieldType.Texto))

                End With
                ' Client.Id follows the Nothing argument as the record key; the returned Integer
                ' goes straight back to the caller.
                Return Functions.UpdateinBook(BookName,
                                           ListFieldValues,
                                           Nothing,
                                           Client.Id,
                                           ConnectionString)
            Else
                Throw New Exception(ERR_CLIENT_IS_NULL)
            End If

        Catch ex As Exception
            ' Errors, including the null-client case above, are logged and rethrown under
            ' ERR_UPDATE_ROW.
            Dim strMessage = String.Format(ERR_UPDATE_ROW, ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Function

    ''' <summary>
    ''' Sends UpdateinBook a one-element list holding just the observations text under the given id,
    ''' so notes can be changed without building a full CLS_ClientInfo.
    ''' </summary>
    Public Function UpdateObservacion(ByVal id As Integer, ByVal observ As String) As Integer


        ' result keeps Integer's default of 0 unless UpdateinBook returns, so a failed call
        ' returns 0 instead of raising.
        Dim result As Integer

        Dim valores As New List(Of CLS_FieldValues)

        Try

            valores.Add(New CLS_FieldValues(COL_OBSERV, observ, FieldType.Texto))

            ' Same call shape as Update: book name, field list, Nothing, the record id and this
            ' instance's connection string.
            Dim FID As Integer = Functions.UpdateinBook(BookName, valores, Nothing, id, ConnectionString)

            result = FID

        Catch ex As System.Exception

            ' The exception is only logged; the caller gets 0 back and no exception.
            Console.WriteLine(String.Format(ERR_UPDATE_ROW, ex.Message))

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Query-by-example search: each property of Client that differs from the same property of a
    ''' newly constructed CLS_ClientInfo adds a WHERE clause built from a format constant, clauses
    ''' are joined with STR_AND, and AND_ALL_DELETED is always added last. Returns Nothing, not an
    ''' empty list, when no row matches.
    ''' </summary>
    Public Function FindBy(ByVal Client As CLS_ClientInfo) As List(Of CLS_ClientInfo)
        Dim StrQuery As String
        Dim strWhere As StringBuilder
        Dim DtbResultados As DataTable
        Dim Resultado As List(Of CLS_ClientInfo) = Nothing
        Dim strError As String

        Try

            ' A Nothing client throws ERR_FIND_CLIENT_IS_NULL; a client with no changed properties
            ' is still accepted and yields a query restricted only by AND_ALL_DELETED.
            If Client IsNot Nothing Then


                Dim Config As New CLS_MAESTRA

                Config.ConnectionString = Me.ConnectionString

                Dim TableName = Config.GetHeaderTableName(BookName)
                Dim TieneTabla = Not String.IsNullOrEmpty(TableName)

                ' Unlike the single-record lookups, an unconfigured book throws here instead of
                ' showing a message box.
                If TieneTabla Then
                    strWhere = New StringBuilder

                    ' Default_ is the baseline: a property becomes a filter only when it differs
                    ' from Default_'s value, so a search cannot target a column's default value
                    ' itself. Text properties are compared trimmed and uppercased, so a value that
                    ' differs from the default only in case or outer spaces adds no filter.
                    Dim Default_ As New CLS_ClientInfo
                    With Client

                        ' Trim on a Nothing text property throws here and ends the search with
                        ' ERR_FIND_CLIENT_BY; every text property compared below needs a
                        ' non-Nothing value on both Client and Default_.
                        If .Calle.Trim().ToUpper() <> Default_.Calle.Trim().ToUpper() Then
                            ' STR_AND is appended only when the builder already holds a clause, so
                            ' conjunctions fall between clauses and never lead; e.g. with Clave
                            ' and RFC set the text becomes Clave clause, STR_AND, RFC clause.
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            ' The value placed in the clause is the original, untrimmed property
                            ' passed through sqlEscape, not the trimmed and uppercased form used
                            ' for the comparison.
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CALLE, sqlEscape(.Calle))
                        End If

                        If .Clave.Trim().ToUpper() <> Default_.Clave.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CLAVE, sqlEscape(.Clave))
                        End If

                        If .CodigoPostal <> Default_.CodigoPostal Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            ' CodigoPostal is placed without sqlEscape; only the text properties
                            ' pass through it.
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CODIGOPOSTAL, .CodigoPostal)
                        End If

                        If .Colonia.Trim().ToUpper() <> Default_.Colonia.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_COLONIA, sqlEscape(.Colonia))
                        End If

                        If .EmpresaPadre <> Default_.EmpresaPadre Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_NUMERICO, COL_PADRE, .EmpresaPadre)
                        End If

                        If .Estado.Trim().ToUpper() <> Default_.Estado.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_ESTADO, sqlEscape(.Estado))
                        End If

                        If .Id <> Default_.Id Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            ' FORMAT_VALOR_ID takes only the value, so the Id column name is part
                            ' of that constant rather than passed in like the other columns.
                            strWhere.AppendFormat(FORMAT_VALOR_ID, .Id)
                        End If

                        If .IdEstado <> Default_.IdEstado Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_IDESTADO, .IdEstado)
                        End If

                        If .Localidad.Trim().ToUpper() <> Default_.Localidad.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_LOCALIDAD, sqlEscape(.Localidad))
                        End If

                        If .Municipio.Trim().ToUpper() <> Default_.Municipio.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_MUNICIPIO, sqlEscape(.Municipio))
                        End If

                        If .NoExterior.Trim().ToUpper() <> Default_.NoExterior.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_NOEXTERIOR, sqlEscape(.NoExterior))
                        End If

                        If .NoInterior.Trim().ToUpper() <> Default_.NoInterior.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_NOINTERIOR, sqlEscape(.NoInterior))
                        End If

                        If .NombreComercial.Trim().ToUpper() <> Default_.NombreComercial.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_NOMBRECOMERCIAL, sqlEscape(.NombreComercial))
                        End If

                        If .Pais.Trim().ToUpper() <> Default_.Pais.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_PAIS, sqlEscape(.Pais))
                        End If

                        If .RazonSocial.Trim().ToUpper() <> Default_.RazonSocial.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_RASONSOCIAL, sqlEscape(.RazonSocial))
                        End If

                        If .Referencia.Trim().ToUpper() <> Default_.Referencia.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_REFERENCIA, sqlEscape(.Referencia))
                        End If

                        If .RFC.Trim().ToUpper() <> Default_.RFC.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_RFC, sqlEscape(.RFC))
                        End If

                        If .RFCType <> Default_.RFCType Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_NUMERICO, COL_RFCTYPE, .RFCType)
                        End If

                        If .StatusId <> Default_.StatusId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_NUMERICO, COL_STATUS, .StatusId)
                        End If

                        If .Web.Trim().ToUpper() <> Default_.Web.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_WEB, sqlEscape(.Web))
                        End If

                        If .CoreBusinessId <> Default_.CoreBusinessId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CORBIZ, .CoreBusinessId)
                        End If

                        If .ExecutiveId <> Default_.ExecutiveId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_EXECUTIVE, .ExecutiveId)
                        End If

                        If .MarketSegmentId <> Default_.MarketSegmentId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_MARKETSEG, .MarketSegmentId)
                        End If

                        If .Email.Trim().ToUpper() <> Default_.Email.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_EMAIL, sqlEscape(.Email))
                        End If

                        If .CveCtaContable.Trim().ToUpper() <> Default_.CveCtaContable.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CVECTACONTABLE, sqlEscape(.CveCtaContable))
                        End If
                    End With

                    ' AND_ALL_DELETED is always appended, after STR_AND when other clauses exist,
                    ' so the WHERE text is never empty; e.g. a client with only RFC set yields RFC
                    ' clause, STR_AND, AND_ALL_DELETED.
                    If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                    strWhere.Append(AND_ALL_DELETED)

                    ' QRY_FIND_BY receives the table name and the finished clause text; this
                    ' overload runs it through SqlHelper with ConnectionString.
                    StrQuery = String.Format(QRY_FIND_BY, TableName, strWhere.ToString())

                    DtbResultados = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StrQuery, Me.ConnectionString)

                    If DtbResultados IsNot Nothing AndAlso DtbResultados.Rows.Count > 0 Then

                        ' The list is created only when rows come back, which is why the method
                        ' returns Nothing when nothing matches.
                        Resultado = New List(Of CLS_ClientInfo)

                        For Each dr As DataRow In DtbResultados.Rows

                            ' Rows whose id column is null are skipped instead of mapped; any
                            ' other mapping error aborts the whole search through the Catch.
                            If Not IsDBNull(dr(COL_ID)) Then
                                Resultado.Add(GetClient(dr))
                            End If

                        Next
                    End If


                Else
                    Throw New Exception(String.Format(StrErrorBookNotConfigured, BookName))
                End If

            Else
                Throw New Exception(ERR_FIND_CLIENT_IS_NULL)
            End If

        Catch ex As Exception
            ' All errors, including the null-client and unconfigured-book exceptions thrown above,
            ' are logged and rethrown under ERR_FIND_CLIENT_BY.
            strError = String.Format(ERR_FIND_CLIENT_BY, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Same query-by-example filters as the other FindBy, but both the table-name lookup and the
    ''' query go through the supplied transaction object rather than ConnectionString, which this
    ''' overload never reads.
    ''' </summary>
    Public Function FindBy(ByVal Client As CLS_ClientInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As List(Of CLS_ClientInfo)
        Dim StrQuery As String
        Dim strWhere As StringBuilder
        Dim DtbResultados As DataTable
        Dim Resultado As List(Of CLS_ClientInfo) = Nothing
        Dim strError As String

        Try

            If Client IsNot Nothing Then


                Dim Config As New CLS_MAESTRA


                ' Config gets no connection string here; the Transaction argument is handed to
                ' GetHeaderTableName instead.
                Dim TableName = Config.GetHeaderTableName(BookName, Transaction)
                Dim TieneTabla = Not String.IsNullOrEmpty(TableName)

                If TieneTabla Then
                    strWhere = New StringBuilder

                    ' The filter block from here to End With duplicates the other FindBy clause
                    ' for clause; a filter added to one needs adding to the other to keep both
                    ' searches equivalent.
                    Dim Default_ As New CLS_ClientInfo
                    With Client

                        If .Calle.Trim().ToUpper() <> Default_.Calle.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CALLE, sqlEscape(.Calle))
                        End If

                        If .Clave.Trim().ToUpper() <> Default_.Clave.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CLAVE, sqlEscape(.Clave))
                        End If

                        If .CodigoPostal <> Default_.CodigoPostal Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CODIGOPOSTAL, .CodigoPostal)
                        End If

                        If .Colonia.Trim().ToUpper() <> Default_.Colonia.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_COLONIA, sqlEscape(.Colonia))
                        End If

                        If .EmpresaPadre <> Default_.EmpresaPadre Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_NUMERICO, COL_PADRE, .EmpresaPadre)
                        End If

                        If .Estado.Trim().ToUpper() <> Default_.Estado.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_ESTADO, sqlEscape(.Estado))
                        End If

                        If .Id <> Default_.Id Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_ID, .Id)
                        End If

                        If .IdEstado <> Default_.IdEstado Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_IDESTADO, .IdEstado)
                        End If

                        If .Localidad.Trim().ToUpper() <> Default_.Localidad.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_LOCALIDAD, sqlEscape(.Localidad))
                        End If

                        If .Municipio.Trim().ToUpper() <> Default_.Municipio.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_MUNICIPIO, sqlEscape(.Municipio))
                        End If

                        If .NoExterior.Trim().ToUpper() <> Default_.NoExterior.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_NOEXTERIOR, sqlEscape(.NoExterior))
                        End If

                        If .NoInterior.Trim().ToUpper() <> Default_.NoInterior.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_NOINTERIOR, sqlEscape(.NoInterior))
                        End If

                        If .NombreComercial.Trim().ToUpper() <> Default_.NombreComercial.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_NOMBRECOMERCIAL, sqlEscape(.NombreComercial))
                        End If

                        If .Pais.Trim().ToUpper() <> Default_.Pais.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_PAIS, sqlEscape(.Pais))
                        End If

                        If .RazonSocial.Trim().ToUpper() <> Default_.RazonSocial.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_RASONSOCIAL, sqlEscape(.RazonSocial))
                        End If

                        If .Referencia.Trim().ToUpper() <> Default_.Referencia.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_REFERENCIA, sqlEscape(.Referencia))
                        End If

                        If .RFC.Trim().ToUpper() <> Default_.RFC.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_RFC, sqlEscape(.RFC))
                        End If

                        If .RFCType <> Default_.RFCType Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_NUMERICO, COL_RFCTYPE, .RFCType)
                        End If

                        If .StatusId <> Default_.StatusId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR_NUMERICO, COL_STATUS, .StatusId)
                        End If

                        If .Web.Trim().ToUpper() <> Default_.Web.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_WEB, sqlEscape(.Web))
                        End If

                        If .CoreBusinessId <> Default_.CoreBusinessId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CORBIZ, .CoreBusinessId)
                        End If

                        If .ExecutiveId <> Default_.ExecutiveId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_EXECUTIVE, .ExecutiveId)
                        End If

                        If .MarketSegmentId <> Default_.MarketSegmentId Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_MARKETSEG, .MarketSegmentId)
                        End If

                        If .Email.Trim().ToUpper() <> Default_.Email.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_EMAIL, sqlEscape(.Email))
                        End If

                        If .CveCtaContable.Trim().ToUpper() <> Default_.CveCtaContable.Trim().ToUpper() Then
                            If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                            strWhere.AppendFormat(FORMAT_VALOR, COL_CVECTACONTABLE, sqlEscape(.CveCtaContable))
                        End If
                    End With

                    If (Not String.IsNullOrEmpty(strWhere.ToString().Trim())) Then strWhere.Append(STR_AND)
                    strWhere.Append(AND_ALL_DELETED)

                    ' QRY_FIND_BY_ORDERED_WITHTRX takes a third argument, COL_NOMBRECOMERCIAL,
                    ' besides the table and the clause text.
                    StrQuery = String.Format(QRY_FIND_BY_ORDERED_WITHTRX, TableName, strWhere.ToString(), COL_NOMBRECOMERCIAL)

                    ' The same transaction object that resolved the table name runs the finished
                    ' statement; a Nothing transaction fails at the latest here and is wrapped
                    ' like any other error.
                    DtbResultados = Transaction.ExecuteDatable(StrQuery)

                    If DtbResultados IsNot Nothing AndAlso DtbResultados.Rows.Count > 0 Then

                        Resultado = New List(Of CLS_ClientInfo)

                        For Each dr As DataRow In DtbResultados.Rows

                            If Not IsDBNull(dr(COL_ID)) Then
                                Resultado.Add(GetClient(dr))
                            End If

                        Next
                    End If


                Else
                    ' An unconfigured book throws, and the Catch rewraps it under
                    ' ERR_FIND_CLIENT_BY.
                    Throw New Exception(String.Format(StrErrorBookNotConfigured, BookName))
                End If

            Else
                Throw New Exception(ERR_FIND_CLIENT_IS_NULL)
            End If

        Catch ex As Exception
            strError = String.Format(ERR_FIND_CLIENT_BY, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Builds a table from three format fragments joined into one statement: the first receives the
    ''' id and RFC columns, the second the trade-name column and the table, the third the id and
    ''' active-flag columns. It runs through SQLDisconectedSchema rather than SqlHelper.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim DtbResult As DataTable = Nothing
        Dim Build As StringBuilder
        Dim StrError As String

        Try

            Dim Config As New CLS_MAESTRA

            Config.ConnectionString = Me.ConnectionString

            Dim TableName = Config.GetHeaderTableName(BookName)
            Dim TieneTabla = Not String.IsNullOrEmpty(TableName)

            If TieneTabla Then
                Build = New StringBuilder

                ' The fragments are concatenated in this order into a single statement, and the
                ' table name only enters through the second one.
                Build.Append(String.Format(STR_SLT_COREBIZID_RFC, COL_ID, COL_RFC))
                Build.Append(String.Format(STR_SLT_CORBIZ_LIKE, COL_NOMBRECOMERCIAL, TableName))
                Build.Append(String.Format(STR_SLT_COREBIZID_STATUS_INACTIVE, COL_ID, COL_ISACTIVE))

                ' ConnectionString is passed here too, so this query reads the same database as
                ' the table-name lookup above.
                DtbResult = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(Build.ToString(), Me.ConnectionString)
            Else
                ' A missing table throws here, so this method returns Nothing only if
                ' ExecuteDatatable itself returns Nothing.
                Throw New Exception(String.Format(StrErrorBookNotConfigured, BookName))
            End If

        Catch ex As Exception
            StrError = String.Format(ERR_CLIENT_GET_CLIENT_HELP_TABLE, ex.Message)

            Console.WriteLine(StrError)

            Throw New Exception(StrError)
        End Try


        Return DtbResult

    End Function

    ''' <summary>
    ''' Looks up rows by clave with a statement made only of constants and the value:
    ''' STR_SELECT_CHEQUES, STR_WHERE_CLIENTE_BY_CLAVE, the escaped clave and STR_AND_NOT_DELETED.
    ''' Unlike the other queries, no table name is looked up.
    ''' </summary>
    Public Function GetClientsByClave(ByVal clave As String) As DataTable
        Dim dtbResult As DataTable = Nothing
        Dim strQuery As String = STR_SELECT_CHEQUES
        Try

            ' The escaped clave is concatenated between two constants, so any quoting around the
            ' value has to come from those constants; a Nothing clave becomes an empty string
            ' first.
            strQuery &= STR_WHERE_CLIENTE_BY_CLAVE & sqlEscape(If(clave, String.Empty)) & STR_AND_NOT_DELETED

            dtbResult = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, Me.ConnectionString)
        Catch ex As Exception

            ' Errors are logged and rethrown under StrErrorClientGetByClave with the original
            ' message embedded.
            Dim strError = String.Format(StrErrorClientGetByClave, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return dtbResult

    End Function
    ''' <summary>
    ''' There is no Try block, so errors from the table-name lookup or from Scalar reach the caller
    ''' unwrapped and unlogged.
    ''' </summary>
    Public Function ClientExists(ByVal RFC As String) As Boolean
        ' Counts the clients with this RFC (the RFC used to be left out of the statement).
        Dim Resultado As Object = InternalBooks.ModBookQuery.Scalar(String.Format(QRY_CLIENT_EXISTS, Functions.GetHeaderTableName(BookName, Me.ConnectionString), COL_RFC), Me.ConnectionString, If(RFC, String.Empty))

        ' True only when the scalar is numeric and exactly 1; zero matches and duplicates both
        ' give False, e.g. a count of 2 returns False. Nothing or DBNull also gives False, and the
        ' RFC reaches Scalar as its own argument, with Nothing turned into an empty string.
        If (Resultado IsNot Nothing AndAlso Not IsDBNull(Resultado) AndAlso IsNumeric(Resultado) AndAlso CInt(Resultado) = 1) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Re-parents clients in one batch: for each row it appends FormatUpdateClientTree filled with
    ''' the client table, the parent column and the row's COL_IDPADRE value, closed by
    ''' FormatCloseUpdateClientTree with the row's COL_CLIENTEID, then runs everything in one
    ''' ExecuteNonQuery.
    ''' </summary>
    Public Function UpdateClientTree(Rows As DataRow()) As Boolean
        Dim Builder As StringBuilder
        Dim StrError As String
        Try
            ' Nothing throws ERR_BAD_PARAMETERS; an empty array is accepted and returns True
            ' without touching the database.
            If (Rows IsNot Nothing) Then
                If Rows.Length > 0 Then
                    Builder = New StringBuilder

                    Dim PadreColumn As String = COL_PADRE
                    Dim Row As DataRow
                    Dim i As Integer = 0
                    ' Each row contributes exactly two fragments in this order; the table name is
                    ' looked up again on every pass through Functions.GetHeaderTableName, called
                    ' without a connection string.
                    While i < Rows.Length
                        Row = Rows(i)
                        ' Row values go through String.Format, so they reach the SQL as their
                        ' ToString text; each row needs both COL_IDPADRE and COL_CLIENTEID, or the
                        ' indexer throws before anything is executed.
                        Builder.Append(String.Format(FormatUpdateClientTree, Functions.GetHeaderTableName(BookName), PadreColumn, Row(COL_IDPADRE)))
                        Builder.Append(String.Format(FormatCloseUpdateClientTree, Row(COL_CLIENTEID)))
                        i += 1
                    End While
                    ' All statements go to the database in one ExecuteNonQuery; no transaction is
                    ' opened in this method.
                    SqlHelper.ExecuteNonQuery(Builder.ToString(), Me.ConnectionString)

                End If

                ' True is returned for both the empty and the non-empty case; failure is signalled
                ' only by the rethrow below.
                Return True
            Else
                Throw New Exception(ERR_BAD_PARAMETERS)
            End If
        Catch ex As Exception
            ' Errors, including the null-array case, are logged and rethrown under
            ' ERR_UPDATE_CLIENTE_TREE.
            StrError = String.Format(ERR_UPDATE_CLIENTE_TREE, ex.Message)
            Console.WriteLine(StrError)
            Throw New Exception(StrError)
        End Try
    End Function

    ''' <summary>
    ''' Builds a client search table: it resolves the client table and eight related tables, turns
    ''' each supplied criterion into a WHERE fragment, then prefixes the select-and-join text from
    ''' the FORMAT_BUILD_STATE_NAME constants. Text criteria apply when non-empty and Integer
    ''' criteria only when greater than zero, so 0 means no restriction on that field.
    ''' </summary>
    Public Function GetSimpleSearchTable(ByVal ComercialName As String, ByVal RFC As String, ByVal Code As String, _
                                    ByVal CoreBusinessId As Integer, ByVal ExecutiveId As Integer, _
                                    ByVal MarketSegmentId As Integer, ByVal StatusId As Integer, ByVal ContactName As String, ByVal CountryId As Integer, ByVal StateId As Integer, ByVal Phone As String, ByVal CampainId As Integer) As DataTable
        Dim Config As CLS_MAESTRA
        Dim ClientTableName As String
        Dim CorebizTableName As String
        Dim ExecutiveTableName As String
        Dim MarketSegmentTableName As String
        Dim StatusTableName As String
        Dim ClientsTableName As String
        Dim CountryTableName As String
        Dim StateTableName As String
        Dim CampanasClientesTableName As String

        Dim Build As StringBuilder
        Dim Where As StringBuilder

        Dim StrError As String

        Try
            Config = New CLS_MAESTRA

            ' All nine lookups below reuse this one Config instance with this connection string.
            Config.ConnectionString = Me.ConnectionString

            ClientTableName = Config.GetHeaderTableName(BookName)
            ClientsTableName = Config.GetHeaderTableName(STR_CONTACTS_NAME)
            CorebizTableName = Config.GetHeaderTableName(STR_CORE_BUSINESS_NAME)
            ExecutiveTableName = Config.GetHeaderTableName(STR_EXECUTIVES_BOOK_NAME)
            MarketSegmentTableName = Config.GetHeaderTableName(STR_MARKET_SEGMENT_BOOK_NAME)
            StatusTableName = Config.GetHeaderTableName(STR_CLIENT_STATUS_BOOK_NAME)
            CountryTableName = Config.GetHeaderTableName(STR_COUNTRIES_BOOK_NAME)
            StateTableName = Config.GetHeaderTableName(STR_STATES_BOOK_NAME)
            CampanasClientesTableName = Config.GetHeaderTableName(STR_CAMPANAS_CLIENTES)

            ' Only five of the nine names are checked: client, contacts, core business, executive
            ' and state. The market segment, status, country and campaign names are used as
            ' resolved.
            If Not String.IsNullOrEmpty(ClientTableName) AndAlso _
               Not String.IsNullOrEmpty(ClientsTableName) AndAlso _
               Not String.IsNullOrEmpty(CorebizTableName) AndAlso _
               Not String.IsNullOrEmpty(ExecutiveTableName) AndAlso _
               Not String.IsNullOrEmpty(StateTableName) Then

                Where = New StringBuilder


                ' STR_AND is placed between fragments the same way as in FindBy, so whichever
                ' criterion comes first leads without a conjunction.
                If Not String.IsNullOrEmpty(ComercialName) Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_GENERICO, COL_NOMBRECOMERCIAL, sqlEscape(ComercialName))

                End If

                If Not String.IsNullOrEmpty(RFC) Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_GENERICO, COL_RFC, sqlEscape(RFC))
                End If

                If Not String.IsNullOrEmpty(Code) Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_CLAVE, sqlEscape(Code))
                End If

                ' Integer criteria are inserted as numbers without escaping; values of 0 or below
                ' add nothing, e.g. CoreBusinessId 0 leaves core business unrestricted while 3
                ' adds a COL_CORBIZ clause with 3.
                If CoreBusinessId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_CORBIZ, CoreBusinessId)
                End If

                If ExecutiveId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_EXECUTIVE, ExecutiveId)
                End If

                If MarketSegmentId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)

                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_MARKETSEG, MarketSegmentId)
                End If

                If StatusId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_STATUS, StatusId)

                End If

                ' A contact-name criterion is built from three fragments appended back to back:
                ' the client id column, then the contacts table with its COL_EMPRESAID column,
                ' then the escaped name against COL_NOMBRE together with COL_ID again; none of
                ' them stands alone.
                If Not String.IsNullOrEmpty(ContactName) Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.Append(String.Format(FORMAT_BUILD_CLIENT_COUNTRY_NAME_FIRST, COL_ID))
                    Where.Append(String.Format(FORMAT_BUILD_CLIENT_COUNTRY_NAME_SECOND, COL_EMPRESAID, ClientsTableName))
                    Where.Append(String.Format(FORMAT_BUILD_CLIENT_COUNTRY_NAME_THIRD, COL_NOMBRE, sqlEscape(ContactName), COL_ID))
                End If

                If CountryId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_IDPAIS, CountryId)
                End If

                If StateId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_NUMERICO, COL_IDESTADO, StateId)
                End If

                If (Not String.IsNullOrEmpty(Phone)) Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.AppendFormat(FORMAT_BUILD_GENERICO, STR_TELEFONO, LORVAVEX.EVRERA.Funciones.sqlEscape(Phone))
                End If

                ' A campaign criterion likewise spans two fragments, pairing COL_ID with
                ' COL_IDEMPRESA in the campaign-clients table and then COL_IDCAMPANA with
                ' CampainId.
                If CampainId > 0 Then
                    If (Not String.IsNullOrEmpty(Where.ToString().Trim())) Then Where.Append(STR_AND)
                    Where.Append(String.Format(FORMAT_BUILD_BY_CAMPAIN_ID_PARIALLY, COL_ID, COL_IDEMPRESA, CampanasClientesTableName))
                    Where.Append(String.Format(FORMAT_BUILD_BY_CAMPAIN_ID_PARIALLY_SECOND, COL_IDCAMPANA, CampainId, COL_ID))
                End If

                ' The ORDER fragment, filled with COL_ID and COL_NOMBRECOMERCIAL, is always
                ' appended, after STR_AND when any criterion exists, so Where is never empty even
                ' with no criteria.
                If Not String.IsNullOrEmpty(Where.ToString().Trim()) Then Where.Append(STR_AND)
                Where.Append(String.Format(ORDER, COL_ID, COL_NOMBRECOMERCIAL))

                ' The statement is assembled in fixed order: select-list fragments first, with
                ' State.NameField and Country.NameField supplying two of the names, then the
                ' client table, then the core business, executive, market segment, status, country
                ' and state tables, and finally the WHERE text.
                Build = New StringBuilder

                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_FIRST, COL_ID, COL_CLAVE))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_SECOND, COL_NOMBRECOMERCIAL))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_THIRD, COL_RFC, COL_CIUDAD))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_FOURTH, State.NameField))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_FIFTH, Country.NameField))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_SIXTH, COL_NOMBRE))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_SEVENTH, COL_NOMBRE))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_EIGHT, ClientTableName))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_NINETH, CorebizTableName, COL_CORBIZ))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_TENTH, ExecutiveTableName, COL_EXECUTIVE))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_ELEVENTH, MarketSegmentTableName, COL_MARKETSEG, COL_ID))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_TWELVETH, StatusTableName, COL_STATUS, COL_ID))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_FOURTEENTH, CountryTableName, COL_IDPAIS))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_FIFTEENTH, StateTableName, COL_IDESTADO))
                Build.Append(String.Format(FORMAT_BUILD_STATE_NAME_EIGHTEENTH, Where.ToString()))

                ' The table is returned directly; the only Nothing result would be one coming from
                ' ExecuteDatatable itself.
                Return SqlHelper.ExecuteDatatable(Build.ToString(), Me.ConnectionString)
            Else
                ' Raised when any of the five checked table names is empty, and rewrapped below
                ' under ERR_CLIENT_GET_CLIENT_ROW.
                Throw New Exception(ERR_CLIENT_GET_CLIENT_TABLE_IS_NULL)
            End If

        Catch ex As Exception
            StrError = String.Format(ERR_CLIENT_GET_CLIENT_ROW, ex.Message)

            Console.WriteLine(StrError)

            Throw New Exception(StrError)

        End Try

    End Function

    ''' <summary>
    ''' Builds a statement combining the client table, the reservation table named by the general
    ''' configuration and the executive table, restricted to one hotel, or to all when HotelId is 0
    ''' or less, and to an inclusive date range. The same hotel-and-date filter text is inserted
    ''' into two separate parts of the statement.
    ''' </summary>
    Public Function GetClientTreeProduction(ByVal HotelId As Integer, ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable

        Dim sqlHotel As StringBuilder
        Dim StrError As String

        Dim Config As CLS_MAESTRA

        Dim strEmpresaTableName As String
        Dim strReservaTableName As String
        Dim strExecutiveTableName As String

        Try
            sqlHotel = New StringBuilder

            ' FR240010BookId from this configuration object names the reservation book looked up
            ' below.
            Dim GCI As CLS_GeneralConfigInfo = CLS_GeneralConfigDAL.GetEntityObject()

            Dim SQLFiltroHotel = New StringBuilder

            ' The hotel clause is added only for positive ids, e.g. HotelId 7 adds " And
            ' RESERV.IdHotelRecibe=7" while 0 adds nothing; it refers to the RESERV alias, which
            ' the query fragments have to define.
            If HotelId > 0 Then
                SQLFiltroHotel.Append(String.Format(" And RESERV.IdHotelRecibe={0}", HotelId))
            End If

            ' The date clause is always added. Both dates are formatted as four-digit year, month
            ' and day with hyphens, so their time parts are dropped, and BETWEEN on the
            ' date-converted RSFEC includes both ends, so a reservation dated on FinalDate is
            ' included.
            SQLFiltroHotel.Append(String.Format(" And convert(Date,RSFEC) BETWEEN '{0}' AND  '{1}'", Format(InitialDate, "yyyy-MM-dd"), Format(FinalDate, "yyyy-MM-dd")))

            Config = New CLS_MAESTRA()
            Config.ConnectionString = Me.ConnectionString


            ' None of these three table names is checked for emptiness before use.
            strEmpresaTableName = Config.GetHeaderTableName(BookName)
            strReservaTableName = Config.GetHeaderTableName(GCI.FR240010BookId)
            strExecutiveTableName = Config.GetHeaderTableName(STR_EXECUTIVES_BOOK_NAME)

            ' The QRY_TREE_PRODUCTION parts are appended in statement order; part 03 is emitted
            ' twice, and the hotel-and-date filter text enters once through part 07 and once
            ' through part 15.
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_01)
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_02)
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_03)
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_04, COL_ID, COL_PADRE, COL_CLAVE))
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_05, COL_NOMBRECOMERCIAL))
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_06, strEmpresaTableName))
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_07, strReservaTableName, COL_CLAVE, SQLFiltroHotel.ToString()))
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_08, strExecutiveTableName, COL_TREE_PRODUCTION))
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_09)
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_10, COL_PADRE, COL_CLAVE, COL_NOMBRECOMERCIAL))
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_11)
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_03)
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_12)
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_13, strReservaTableName))
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_14, strEmpresaTableName, COL_CLAVE))
            sqlHotel.AppendLine(String.Format(QRY_TREE_PRODUCTION_15, SQLFiltroHotel.ToString()))
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_16)
            sqlHotel.AppendLine(QRY_TREE_PRODUCTION_17)

            ' AppendLine puts each fragment on its own line, so adjacent fragments stay separated
            ' without trailing spaces.
            Return SqlHelper.ExecuteDatatable(sqlHotel.ToString(), Me.ConnectionString)

        Catch ex As Exception
            StrError = String.Format(ERR_CLIENT_GET_TREE_PRODUCTION, ex.Message)

            Console.WriteLine(StrError)

            ' Errors are logged and rethrown under ERR_CLIENT_GET_TREE_PRODUCTION.
            Throw New Exception(StrError)
        End Try

    End Function

    ''' <summary>
    ''' Assembles a report statement from the STR_DESCARGA_ARBOL select fragments, the client table
    ''' and three further table fragments, ending with STR_GROUP_CLIENTES. Only the executive book
    ''' is checked; if it has no table the method returns Nothing without querying or throwing.
    ''' </summary>
    Public Function GetSimpleTreeReport() As DataTable

        Dim DtbResult As DataTable = Nothing
        Dim Build As StringBuilder
        Dim StrError As String

        Try

            Dim Config As New CLS_MAESTRA

            Config.ConnectionString = Me.ConnectionString

            ' The executive table is looked up through Config with ConnectionString, while the
            ' client, core business and state tables below go through Functions.GetHeaderTableName
            ' without it.
            Dim StrEjecutivos As String = Config.GetHeaderTableName(STR_EXECUTIVES_BOOK_NAME)

            Dim TieneTablas As Boolean = (Not String.IsNullOrEmpty(StrEjecutivos))

            If TieneTablas Then

                Build = New StringBuilder

                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_LOS_CODIGOS, COL_ID))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_LAS_RAZONES, COL_PADRE))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_NOMBRES_COMERCIALES, COL_CLAVE))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_CLIENTES_PADRES_FORMAT, COL_NOMBRECOMERCIAL))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_SEGMENT_MARKET, COL_DESCRIPCION))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_CLIENTES_RFC, COL_RFC))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_CIUDADES, COL_CIUDAD))
                Build.AppendLine(String.Format(STR_DESCARGA_ARBOL_ESTADO, State.NameField))
                ' FORMAT_BUILD_STATE_NAME_EIGHT is shared with GetSimpleSearchTable and receives
                ' the client table name here as well.
                Build.AppendLine(String.Format(FORMAT_BUILD_STATE_NAME_EIGHT, Functions.GetHeaderTableName(BookName)))
                ' This fragment also receives COL_DELETED alongside the executive table and
                ' column.
                Build.AppendLine(String.Format(STROP_CONJUNCIONES_DOS_FORMAT, StrEjecutivos, COL_EXECUTIVE, COL_DELETED))
                Build.AppendLine(String.Format(STROP_CONJUNCIONES, Functions.GetHeaderTableName(STR_CORE_BUSINESS_NAME), COL_CORBIZ, COL_ID))
                Build.AppendLine(String.Format(STROP_CONJUNCIONES_ESTADO, Functions.GetHeaderTableName(STR_STATES_BOOK_NAME), COL_IDESTADO, COL_ID))
                Build.AppendLine(String.Format(STR_GROUP_CLIENTES, COL_ID, COL_ISACTIVE, COL_NOMBRECOMERCIAL))

                DtbResult = SqlHelper.ExecuteDatatable(Build.ToString(), Me.ConnectionString)
            End If
        Catch ex As Exception
            ' Errors are rethrown, so Nothing is only returned for the missing executive book.
            StrError = String.Format(STRERR_REVISANDO_QUERYGETSIMPLETREEREPORT1, ex.Message)

            Console.WriteLine(StrError)

            Throw New Exception(StrError)
        End Try


        Return DtbResult

    End Function

    ''' <summary>
    ''' Builds a statistics report for one hotel at a close date. StatCode1 is required and is
    ''' resolved to a numeric id for that hotel through STR_ID_TYPE_STATISTIC; that id, wrapped into
    ''' strJoinCode, selects the reservations used by the report. A chain of checks, each with its
    ''' own error constant, runs before any report SQL is built.
    ''' </summary>
    Public Function GetStatisticReport(ByVal CloseDate As Date, ByVal HotelId As Integer, ByVal StatCode1 As String, ByVal StatCode2 As String) As DataTable

        Dim strSQL As String

        Dim strEstadisticaTableName As String
        Dim strReservasTableName As String
        Dim strTypeValueISTableName As String
        Dim strPersonsTableName As String
        Dim strStatisticTableName As String
        Dim strExecutiveTableName As String

        Dim dr_estad_estadisticaisi As Object
        Dim dr_estad_estadisticaisi2 As Object

        Dim strCode As String
        Dim strCode2 As String
        Dim strJoinCode As String
        Dim strJoinCode2 As String

        Dim Cadena As StringBuilder

        Dim GConfig As CLS_GeneralConfigInfo

        Dim strError As String

        Try

            ' Check order: StatCode1 non-empty (STR_ERR_ESTADISTICA_13), configuration Id positive
            ' (15), statistic and reservation tables present (16), first statistic id positive
            ' (14); each of these is rewrapped under STR_ERR_ESTADISTICA_12.
            If (Not String.IsNullOrEmpty(StatCode1)) Then

                ' The general configuration supplies three book ids used below: TabConfBookId,
                ' FR240010BookId and Tab_EstBookId.
                GConfig = CLS_GeneralConfigDAL.GetEntityObject()

                If GConfig.Id > 0 Then


                    Dim Config As New CLS_MAESTRA

                    Config.ConnectionString = Me.ConnectionString

                    strEstadisticaTableName = Config.GetHeaderTableName(GConfig.TabConfBookId)
                    strReservasTableName = Config.GetHeaderTableName(GConfig.FR240010BookId)
                    strTypeValueISTableName = Config.GetHeaderTableName(GConfig.Tab_EstBookId)
                    strPersonsTableName = Config.GetHeaderTableName(STR_PERSONS)
                    strStatisticTableName = Config.GetHeaderTableName(BookName)
                    strExecutiveTableName = Config.GetHeaderTableName(STR_EXECUTIVES_BOOK_NAME)

                    ' Only the statistic and reservation table names are checked; the others
                    ' resolved above are used as returned.
                    If (Not String.IsNullOrEmpty(strEstadisticaTableName)) AndAlso _
                      (Not String.IsNullOrEmpty(strReservasTableName)) Then

                        dr_estad_estadisticaisi2 = 0

                        ' STR_ID_TYPE_STATISTIC receives the table, the escaped code and HotelId,
                        ' and ExecuteScalar returns the single value taken as the statistic id.
                        strSQL = String.Format(STR_ID_TYPE_STATISTIC, strEstadisticaTableName, sqlEscape(StatCode1), HotelId)
                        dr_estad_estadisticaisi = SqlHelper.ExecuteScalar(strSQL, Me.ConnectionString)

                        If (Not String.IsNullOrEmpty(StatCode2)) Then

                            strSQL = String.Format(STR_ID_TYPE_STATISTIC, strEstadisticaTableName, sqlEscape(StatCode2), HotelId)
                            dr_estad_estadisticaisi2 = SqlHelper.ExecuteScalar(strSQL, Me.ConnectionString)

                        End If

                        ' The id is accepted only when it is non-Nothing, numeric and above zero;
                        ' otherwise STR_ERR_ESTADISTICA_14 is thrown, e.g. a scalar of 0 fails
                        ' this test.
                        If dr_estad_estadisticaisi IsNot Nothing AndAlso _
                         IsNumeric(dr_estad_estadisticaisi) AndAlso _
                         CInt(dr_estad_estadisticaisi) > 0 Then

                            ' The accepted id is formatted into
                            ' STR_SELECT_TYP_ISI_FROM_ESTADISTICA, and that text is then wrapped
                            ' with the reservations table by STR_STAT_FORMAT_01 below to form
                            ' strJoinCode.
                            strCode = String.Format(STR_SELECT_TYP_ISI_FROM_ESTADISTICA, dr_estad_estadisticaisi)
                            strCode2 = String.Empty

                            If dr_estad_estadisticaisi2 IsNot Nothing AndAlso _
                             IsNumeric(dr_estad_estadisticaisi2) AndAlso _
                             CInt(dr_estad_estadisticaisi2) > 0 Then
                                strCode2 = String.Format(STR_SELECT_TYP_ISI_FROM_ESTADISTICA, dr_estad_estadisticaisi2)
                            End If

                            strJoinCode = String.Format(STR_STAT_FORMAT_01, strReservasTableName, strCode)
                            strJoinCode2 = String.Empty

                            Dim Where1 As New StringBuilder(String.Format(STR_STAT_FORMAT_02, strJoinCode))
                            Dim Where2 As New StringBuilder(String.Format(STR_STAT_FORMAT_01, strReservasTableName, strCode))

                            If Not String.IsNullOrEmpty(strCode2) Then
                                strJoinCode2 = String.Format(STR_STAT_FORMAT_01, strReservasTableName, strCode2)
                                Where1.Append(String.Format(STR_STAT_FORMAT_03, strJoinCode2))
                                Where2.Append(String.Format(STR_STAT_FORMAT_04, strReservasTableName, strCode2))
                            End If

                            ' CloseDate is formatted with hyphens as four-digit year, month and
                            ' day in every fragment that takes it, and HotelId enters parts 15 and
                            ' 23 directly; part 14 is reused for three different tables.
                            Cadena = New StringBuilder

                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_01, strTypeValueISTableName, strPersonsTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_02, strExecutiveTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_03, strReservasTableName, Format(CloseDate, "yyyy-MM-dd")))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_04, strReservasTableName, Format(CloseDate, "yyyy-MM-dd")))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_05, strReservasTableName, Format(CloseDate, "yyyy-MM-dd")))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_06, strReservasTableName, Format(CloseDate, "yyyy-MM-dd")))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_07, strReservasTableName, Format(CloseDate, "yyyy-MM-dd")))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_08, strReservasTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_09, strReservasTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_10, strReservasTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_11, strReservasTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_12, strReservasTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_13, strReservasTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_14, strTypeValueISTableName))
                            ' strJoinCode enters the statement only here, together with HotelId.
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_15, strTypeValueISTableName, strJoinCode, HotelId))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_14, strPersonsTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_16, strReservasTableName, strPersonsTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_17, strStatisticTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_18, strTypeValueISTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_14, strExecutiveTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_19, strExecutiveTableName))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_20, strStatisticTableName))
                            Cadena.AppendLine(QRY_STAT_REPORT_21)
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_22, strReservasTableName, Format(CloseDate, "yyyy-MM-dd")))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_23, strReservasTableName, HotelId))
                            Cadena.AppendLine(String.Format(QRY_STAT_REPORT_24, strTypeValueISTableName, strExecutiveTableName, strPersonsTableName))

                            ' The statement runs with ConnectionString; only this successful path
                            ' returns, and every other path throws.
                            Return SqlHelper.ExecuteDatatable(Cadena.ToString(), Me.ConnectionString)

                        Else

                            Throw New Exception(STR_ERR_ESTADISTICA_14)

                        End If

                    Else

                        Throw New Exception(STR_ERR_ESTADISTICA_16)

                    End If

                Else

                    Throw New Exception(STR_ERR_ESTADISTICA_15)

                End If

            Else

                Throw New Exception(STR_ERR_ESTADISTICA_13)

            End If

        Catch ex As Exception

            ' Every check failure and any SQL error ends here and is rethrown under
            ' STR_ERR_ESTADISTICA_12 with the original message embedded.
            strError = String.Format(STR_ERR_ESTADISTICA_12, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)

        End Try

    End Function


    ''' <summary>
    ''' Shared, so it ignores any instance ConnectionString and reads the global configuration's
    ''' SystemConnectionString for both the table lookup and the query; if that configuration is
    ''' absent the call fails and is rewrapped.
    ''' </summary>
    Public Shared Function cxc_ObtenClientesSinCuenta() As DataTable
        Dim CLSMaestra As CLS_MAESTRA

        Dim ClienteLibro As String
        Dim build As String
        Dim strerr As String

        Dim resultado As DataTable = Nothing

        Try
            CLSMaestra = New CLS_MAESTRA

            CLSMaestra.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString

            ' The table name is not checked for emptiness before it is concatenated.
            ClienteLibro = CLSMaestra.GetHeaderTableName(BookName)

            ' The select names its columns literally and adds two constant columns, codbanco and
            ' banco, with the same values on every row; QRY_CLIENTES_SIN_CUENTA_FILTER follows the
            ' table name directly, so it needs leading whitespace to stay separate from the name.
            build = "SELECT id, clave, nombrecomercial, rfc, 1 codbanco, 'BBVA' banco " & _
                    "FROM " & ClienteLibro & QRY_CLIENTES_SIN_CUENTA_FILTER
            resultado = SqlHelper.ExecuteDatatable(build, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

        Catch ex As Exception
            ' Failures are logged and rethrown with this literal message format and the original
            ' message in brackets.
            strerr = String.Format("ERROR AL OBTENER CATALOGO DE PROVEEDORES SIN CUENTA, [{0}]", ex.Message)

            Console.WriteLine(strerr)

            Throw New Exception(strerr)
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Like the RFC overload but also restricted by ID: QRY_GET_CLIENT_RFC_ID receives the table,
    ''' the RFC column, the escaped RFC and the ID as arguments {0} to {3}.
    ''' </summary>
    Public Function GetClient(ByVal RFC As String, ByVal ID As Integer) As CLS_ClientInfo
        Dim dtbResultado As DataTable
        Dim Client As CLS_ClientInfo = Nothing
        Dim strConsulta As String
        Dim strMensaje As String

        Try

            Dim Config As New CLS_MAESTRA

            Config.ConnectionString = Me.ConnectionString

            Dim TableName = Config.GetHeaderTableName(BookName)
            Dim TieneTabla = Not String.IsNullOrEmpty(TableName)


            If TieneTabla Then
                ' A Nothing RFC becomes an empty string before escaping; ID is an Integer and is
                ' formatted in without escaping.
                strConsulta = String.Format(QRY_GET_CLIENT_RFC_ID, TableName, COL_RFC, sqlEscape(If(RFC, String.Empty)), ID)
                dtbResultado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strConsulta, Me.ConnectionString)

                If dtbResultado IsNot Nothing AndAlso dtbResultado.Rows.Count > 0 Then
                    Client = GetClient(dtbResultado.Rows(0))

                Else
                    ' No match throws, rewrapped below under ERR_GET_CLIENT_RFC_ID rather than the
                    ' ERR_GET_CLIENT used by the other lookups.
                    Throw New Exception("No existe el registro")
                End If

            Else
                ' As in the other lookups, an unconfigured book only shows a message, and the
                ' method returns Nothing.
                MessageBox.Show(String.Format(StrErrorBookNotConfigured, BookName))
            End If


        Catch ex As Exception
            strMensaje = String.Format(ERR_GET_CLIENT_RFC_ID, ex.Message)

            Console.WriteLine(strMensaje)

            Throw New Exception(strMensaje)
        End Try

        Return Client

    End Function
End Class
End Namespace
