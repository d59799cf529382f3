Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>
    ''' Columns, statement fragments and messages of the "eClient" book's data access. The columns are
    ''' those of CLS_ClientInfo.FieldName.
    ''' </summary>
    Partial Public Class CLS_ClientDAL

#Region "Columns"
        ''' <summary>
        ''' Each column name is a Const copied from CLS_ClientInfo.FieldName, so those members must
        ''' be constants too, and renaming a field there renames the column in every statement built
        ''' from these names.
        ''' </summary>
        Private Const COL_ID As String = CLS_ClientInfo.FieldName.Id
        Private Const COL_CLAVE As String = CLS_ClientInfo.FieldName.Clave
        Private Const COL_RFC As String = CLS_ClientInfo.FieldName.RFC
        ''' <summary>
        ''' The trade-name column is also the sort key of QRY_GET_CLIENTS.
        ''' </summary>
        Private Const COL_NOMBRECOMERCIAL As String = CLS_ClientInfo.FieldName.NombreComercial
        Private Const COL_RASONSOCIAL As String = CLS_ClientInfo.FieldName.RazonSocial
        Private Const COL_CALLE As String = CLS_ClientInfo.FieldName.Calle
        Private Const COL_NOEXTERIOR As String = CLS_ClientInfo.FieldName.NoExterior
        Private Const COL_NOINTERIOR As String = CLS_ClientInfo.FieldName.NoInterior
        Private Const COL_REFERENCIA As String = CLS_ClientInfo.FieldName.Referencia
        Private Const COL_COLONIA As String = CLS_ClientInfo.FieldName.Colonia
        Private Const COL_LOCALIDAD As String = CLS_ClientInfo.FieldName.Localidad
        Private Const COL_MUNICIPIO As String = CLS_ClientInfo.FieldName.Municipio
        Private Const COL_ESTADO As String = CLS_ClientInfo.FieldName.Estado
        Private Const COL_PAIS As String = CLS_ClientInfo.FieldName.Pais
        ''' <summary>
        ''' Despite its STR_ prefix, this holds the phone column's name, taken from FieldName like
        ''' the COL_ constants around it.
        ''' </summary>
        Private Const STR_TELEFONO As String = CLS_ClientInfo.FieldName.Telefono
        Private Const COL_TELEFONO2 As String = CLS_ClientInfo.FieldName.Telefono2
        Private Const COL_FAX As String = CLS_ClientInfo.FieldName.Fax
        Private Const COL_WEB As String = CLS_ClientInfo.FieldName.Web
        Private Const COL_OBSERV As String = CLS_ClientInfo.FieldName.Observaciones
        Private Const COL_IDPAIS As String = CLS_ClientInfo.FieldName.IdPais
        Private Const COL_IDESTADO As String = CLS_ClientInfo.FieldName.IdEstado
        Private Const COL_CODIGOPOSTAL As String = CLS_ClientInfo.FieldName.CodigoPostal
        Private Const COL_PADRE As String = CLS_ClientInfo.FieldName.ParentId
        Private Const COL_ISACTIVE As String = CLS_ClientInfo.FieldName.IsActive
        Private Const COL_RFCTYPE As String = CLS_ClientInfo.FieldName.RFCType
        Private Const COL_CORBIZ As String = CLS_ClientInfo.FieldName.CoreBusinessId
        Private Const COL_EXECUTIVE As String = CLS_ClientInfo.FieldName.ExecutiveId
        Private Const COL_MARKETSEG As String = CLS_ClientInfo.FieldName.MarketSegmentId
        Private Const COL_EMAIL As String = CLS_ClientInfo.FieldName.Email
        Private Const COL_STATUS As String = CLS_ClientInfo.FieldName.StatusId
        Private Const COL_CONTROLINTERNO As String = CLS_ClientInfo.FieldName.ControlInterno
        Private Const COL_DIASCREDITO As String = CLS_ClientInfo.FieldName.DiasCredito
        Private Const COL_DESCDEP As String = CLS_ClientInfo.FieldName.DescDepartamento
        Private Const COL_DEPARTAMENTO As String = CLS_ClientInfo.FieldName.Departamento
        Private Const COL_DESCCUENTACONTABLE As String = CLS_ClientInfo.FieldName.DescCtaContable
        Private Const COL_CLAVECLIENTE As String = CLS_ClientInfo.FieldName.ClaveCliente
        Private Const COL_CLAVEPROVEEDOR As String = CLS_ClientInfo.FieldName.ClaveProveedor
        Private Const COL_CVECTACONTABLE As String = CLS_ClientInfo.FieldName.CveCtaContable
        Private Const COL_CXPFORMAPAGO As String = CLS_ClientInfo.FieldName.cxpFormaPago
        Private Const COL_CTADESTSAT As String = CLS_ClientInfo.FieldName.CtaDestSAT
        Private Const COL_BANCODESTNALSAT As String = CLS_ClientInfo.FieldName.BancoDestNalSAT
        Private Const COL_BANCODESTEXTSAT As String = CLS_ClientInfo.FieldName.BancoDestExtranjeroSAT
        ''' <summary>
        ''' QRY_CLIENTES_SIN_CUENTA_FILTER tests this column with ISNULL(..., ''), so both NULL and
        ''' an empty string count as having no payment account.
        ''' </summary>
        Private Const COL_NUMCTAPAGO As String = CLS_ClientInfo.FieldName.NumCtaPago
        Private Const COL_VALIDACUENTA As String = CLS_ClientInfo.FieldName.ValidaCtaContable
        Private Const COL_GRUPO As String = CLS_ClientInfo.FieldName.Grupo
        Private Const COL_CVEFLUJOPAGOSCLIENTES As String = CLS_ClientInfo.FieldName.CveFlujoPagosClientes
        Private Const COL_CVEFLUJOPAGOSPROV As String = CLS_ClientInfo.FieldName.CveFlujoPagosProv
        Private Const COL_VALINTERNA As String = CLS_ClientInfo.FieldName.ValInterna
        ''' <summary>City shown by the search and tree reports.</summary>
        Private Const COL_CIUDAD As String = CLS_ClientInfo.FieldName.Municipio
        ''' <summary>Delete mark of every book table.</summary>
        Private Const COL_DELETED As String = "ELIMINADO"
        ''' <summary>Columns of the rows UpdateClientTree receives: the tree report's ClienteId and IdPadre.</summary>
        Private Const COL_CLIENTEID As String = "ClienteId"
        ''' <summary>
        ''' This name and COL_CLIENTEID equal the aliases "ClienteId" and "IdPadre" given by the
        ''' tree report's select fragments, so renaming either side breaks the rows UpdateClientTree
        ''' reads.
        ''' </summary>
        Private Const COL_IDPADRE As String = "IdPadre"
        ''' <summary>Contact's client (the contacts book, eEndUser).</summary>
        Private Const COL_EMPRESAID As String = "ClaveCliente"
        ''' <summary>Name of the market segment and status rows.</summary>
        Private Const COL_NOMBRE As String = "Name"
        ''' <summary>Columns of the campaign detail book (CLS_CampainDetailInfo.FieldName).</summary>
        Private Const COL_IDEMPRESA As String = "CompanyId"
        ''' <summary>
        ''' These two are literal strings, not FieldName members, so they do not follow renames in
        ''' the campaign detail class.
        ''' </summary>
        Private Const COL_IDCAMPANA As String = "CampainId"
        ''' <summary>Core business name (CLS_CoreBusiness_Info.Field_CoreBusiness).</summary>
        Private Const COL_DESCRIPCION As String = "CoreBusiness"
        ''' <summary>
        ''' This is the same column name as COL_EXECUTIVE (ExecutiveId), not a separate column.
        ''' </summary>
        Private Const COL_TREE_PRODUCTION As String = COL_EXECUTIVE
#End Region

#Region "Books"
        ''' <summary>
        ''' These book names are table names placed straight into the {0} of the FROM and JOIN
        ''' fragments below; the countries and states names come from Country.BookName and
        ''' State.BookName.
        ''' </summary>
        Private Const STR_CONTACTS_NAME As String = "eEndUser"
        Private Const STR_CORE_BUSINESS_NAME As String = "CRM_CoreBusiness"
        Private Const STR_EXECUTIVES_BOOK_NAME As String = "CRM_SalesOfficeExecutive"
        Private Const STR_MARKET_SEGMENT_BOOK_NAME As String = "CRM_MarketSegment"
        Private Const STR_CLIENT_STATUS_BOOK_NAME As String = "CRM_Status"
        Private Const STR_COUNTRIES_BOOK_NAME As String = Country.BookName
        Private Const STR_STATES_BOOK_NAME As String = State.BookName
        Private Const STR_CAMPANAS_CLIENTES As String = "CRM_CampainDetail"
        ''' <summary>The statistic report's persons book is not named in the code.</summary>
        Private Const STR_PERSONS As String = ""
#End Region

#Region "Statements"
        ''' <summary>
        ''' The spaces on both sides let condition fragments be joined without extra padding.
        ''' </summary>
        Private Const STR_AND As String = " AND "
        ''' <summary>
        ''' Despite its name, this fragment has no leading AND; callers add one themselves, as
        ''' QRY_GET_CLIENT_RFC and QRY_CLIENT_EXISTS do. ISNULL maps a NULL delete mark to 0, so a
        ''' row with ELIMINADO NULL or 0 counts as live, and a row with 1 is left out.
        ''' </summary>
        Private Const AND_ALL_DELETED As String = "ISNULL(" & COL_DELETED & ", 0) = 0"
        ''' <summary>
        ''' {0} is the table and {1} the id, written without quotes as a number. No delete filter is
        ''' applied, so a client marked deleted is still found by its id.
        ''' </summary>
        Private Const QRY_GET_CLIENT As String = "SELECT * FROM {0} WHERE " & COL_ID & " = {1}"
        ''' <summary>
        ''' AND_ALL_DELETED follows WHERE directly, which works only because that fragment has no
        ''' leading AND. The result reads "SELECT * FROM t WHERE ISNULL(ELIMINADO, 0) = 0 ORDER BY"
        ''' followed by the trade-name column.
        ''' </summary>
        Private Const QRY_GET_CLIENTS As String = "SELECT * FROM {0} WHERE " & AND_ALL_DELETED & " ORDER BY " & COL_NOMBRECOMERCIAL
        ''' <summary>
        ''' {1} is a column name and {2} its value, wrapped in single quotes. Only rows that are not
        ''' deleted match.
        ''' </summary>
        Private Const QRY_GET_CLIENT_RFC As String = "SELECT * FROM {0} WHERE {1} = '{2}' AND " & AND_ALL_DELETED
        ''' <summary>
        ''' This matches a quoted column value together with the numeric id. It has no delete
        ''' filter, unlike QRY_GET_CLIENT_RFC.
        ''' </summary>
        Private Const QRY_GET_CLIENT_RFC_ID As String = "SELECT * FROM {0} WHERE {1} = '{2}' AND " & COL_ID & " = {3}"
        Private Const QRY_CLIENT_EXISTS As String = "SELECT COUNT(*) FROM {0} WHERE {1} = @p0 AND " & AND_ALL_DELETED
        ''' <summary>
        ''' FORMAT_VALOR quotes the value, while FORMAT_VALOR_NUMERICO does not. For example, ("X",
        ''' "7") gives X = '7' and X = 7 respectively.
        ''' </summary>
        Private Const FORMAT_VALOR As String = "{0} = '{1}'"
        Private Const FORMAT_VALOR_NUMERICO As String = "{0} = {1}"
        Private Const FORMAT_VALOR_ID As String = COL_ID & " = {0}"
        ''' <summary>
        ''' {1} is the whole condition. The ordered variant adds ORDER BY {2}. Neither adds a delete
        ''' filter, so the condition text must carry one when needed.
        ''' </summary>
        Private Const QRY_FIND_BY As String = "SELECT * FROM {0} WHERE {1}"
        Private Const QRY_FIND_BY_ORDERED_WITHTRX As String = "SELECT * FROM {0} WHERE {1} ORDER BY {2}"

        ' Help table: select list, FROM with the trade-name filter, active-state condition.
        Private Const STR_SLT_COREBIZID_RFC As String = "SELECT {0} AS Id, {1} AS RFC, "
        ''' <summary>
        ''' Each of these three fragments numbers its placeholders from 0 with different meanings
        ''' (here {1} is a table), so each must be formatted on its own before joining. LIKE '%'
        ''' matches any non-NULL value, so rows whose trade name is NULL are dropped. The trailing
        ''' space separates this fragment from the AND that starts the next one.
        ''' </summary>
        Private Const STR_SLT_CORBIZ_LIKE As String = "{0} AS NombreComercial FROM {1} WHERE {0} LIKE '%' "
        ''' <summary>
        ''' This keeps rows where {0} &gt; 0 and {1} is 1; a NULL in {1} becomes 0 and is excluded.
        ''' ORDER BY uses the alias NombreComercial, which is defined only by the previous fragment.
        ''' </summary>
        Private Const STR_SLT_COREBIZID_STATUS_INACTIVE As String = "AND {0} > 0 AND ISNULL({1}, 0) = 1 AND " & AND_ALL_DELETED & " ORDER BY NombreComercial"

        ' Clients by code, on the book's own table.
        Private Const STR_SELECT_CHEQUES As String = "SELECT " & COL_ID & ", " & COL_CLAVE & ", " & COL_RASONSOCIAL & ", " & COL_RFC & ", " & COL_CVECTACONTABLE & " FROM " & BookName & " "
        ''' <summary>
        ''' This fragment opens the quote around the code, and STR_AND_NOT_DELETED starts by closing
        ''' it. For example, the select, then this fragment, then C01, then the next fragment gives
        ''' "... WHERE &lt;code col&gt; = 'C01' AND ISNULL(ELIMINADO, 0) = 0".
        ''' </summary>
        Private Const STR_WHERE_CLIENTE_BY_CLAVE As String = "WHERE " & COL_CLAVE & " = '"
        Private Const STR_AND_NOT_DELETED As String = "' AND " & AND_ALL_DELETED

        ' Tree update: one statement per row.
        Private Const FormatUpdateClientTree As String = "UPDATE {0} SET {1} = {2} "
        Private Const FormatCloseUpdateClientTree As String = "WHERE " & COL_ID & " = {0}; "

        ' Search table.
        Private Const FORMAT_BUILD_GENERICO As String = "C.{0} LIKE '%{1}%'"
        Private Const FORMAT_BUILD_NUMERICO As String = "C.{0} = '{1}'"
        ''' <summary>
        ''' Together, the three parts build "C.col IN (SELECT x FROM t WHERE Contacto_Nombre LIKE
        ''' '%v%')". The third part uses only {1}, so its String.Format call needs two arguments,
        ''' and the first is ignored. With a single argument, String.Format throws FormatException.
        ''' </summary>
        Private Const FORMAT_BUILD_CLIENT_COUNTRY_NAME_FIRST As String = "C.{0} IN ("
        Private Const FORMAT_BUILD_CLIENT_COUNTRY_NAME_SECOND As String = "SELECT {0} FROM {1} "
        Private Const FORMAT_BUILD_CLIENT_COUNTRY_NAME_THIRD As String = "WHERE Contacto_Nombre LIKE '%{1}%')"
        ''' <summary>
        ''' Together, these two build "C.col IN (SELECT c FROM t WHERE k = v)", with v unquoted.
        ''' </summary>
        Private Const FORMAT_BUILD_BY_CAMPAIN_ID_PARIALLY As String = "C.{0} IN (SELECT {1} FROM {2} "
        Private Const FORMAT_BUILD_BY_CAMPAIN_ID_PARIALLY_SECOND As String = "WHERE {0} = {1})"
        ''' <summary>
        ''' This closes the search condition: it requires C.{0} &gt; 0, drops deleted clients and
        ''' orders by C.{1}. It starts with a bare condition, so the text before it must end in a
        ''' connector or be the WHERE itself.
        ''' </summary>
        Private Const ORDER As String = "C.{0} > 0 AND ISNULL(C." & COL_DELETED & ", 0) = 0 ORDER BY C.{1}"
        ''' <summary>
        ''' These pieces join into one SELECT DISTINCT over the client table C and its lookups. The
        ''' aliases C, CB, Ex, MS, Stt, Co and St used in the select list must match those given in
        ''' the JOIN fragments.
        ''' </summary>
        Private Const FORMAT_BUILD_STATE_NAME_FIRST As String = "SELECT DISTINCT C.{0} AS Id, C.{1} AS Clave, "
        Private Const FORMAT_BUILD_STATE_NAME_SECOND As String = "C.{0} AS NombreComercial, "
        Private Const FORMAT_BUILD_STATE_NAME_THIRD As String = "C.{0} AS RFC, C.{1} AS Ciudad, "
        ''' <summary>
        ''' The square brackets let the state and country column names contain spaces or reserved
        ''' words.
        ''' </summary>
        Private Const FORMAT_BUILD_STATE_NAME_FOURTH As String = "St.[{0}] AS Estado, "
        Private Const FORMAT_BUILD_STATE_NAME_FIFTH As String = "Co.[{0}] AS Pais, "
        Private Const FORMAT_BUILD_STATE_NAME_SIXTH As String = "MS.{0} AS Segmento, "
        Private Const FORMAT_BUILD_STATE_NAME_SEVENTH As String = "Stt.{0} AS Estatus "
        Private Const FORMAT_BUILD_STATE_NAME_EIGHT As String = "FROM {0} C "
        ''' <summary>
        ''' CB is joined on its own COL_ID column. Ex joins on the same column name on both sides,
        ''' since {1} is used twice.
        ''' </summary>
        Private Const FORMAT_BUILD_STATE_NAME_NINETH As String = "LEFT JOIN {0} CB ON CB." & COL_ID & " = C.{1} "
        Private Const FORMAT_BUILD_STATE_NAME_TENTH As String = "LEFT JOIN {0} Ex ON Ex.{1} = C.{1} "
        ''' <summary>
        ''' These two take three arguments: {0} is the lookup table, {2} the lookup key and {1} the
        ''' client column.
        ''' </summary>
        Private Const FORMAT_BUILD_STATE_NAME_ELEVENTH As String = "LEFT JOIN {0} MS ON MS.{2} = C.{1} "
        Private Const FORMAT_BUILD_STATE_NAME_TWELVETH As String = "LEFT JOIN {0} Stt ON Stt.{2} = C.{1} "
        ''' <summary>
        ''' Countries are matched on rec_id and states on CF00ID, fixed key names of those books.
        ''' Being LEFT JOINs, clients without a match stay in the result with NULL names.
        ''' </summary>
        Private Const FORMAT_BUILD_STATE_NAME_FOURTEENTH As String = "LEFT JOIN {0} Co ON Co.rec_id = C.{1} "
        Private Const FORMAT_BUILD_STATE_NAME_FIFTEENTH As String = "LEFT JOIN {0} St ON St.CF00ID = C.{1} "
        Private Const FORMAT_BUILD_STATE_NAME_EIGHTEENTH As String = "WHERE {0}"

        ' Tree report (its ClienteId and IdPadre columns are what UpdateClientTree takes back).
        Private Const STR_DESCARGA_ARBOL_LOS_CODIGOS As String = "SELECT DISTINCT C.{0} AS ClienteId,"
        Private Const STR_DESCARGA_ARBOL_LAS_RAZONES As String = "C.{0} AS IdPadre,"
        Private Const STR_DESCARGA_ARBOL_NOMBRES_COMERCIALES As String = "C.{0} AS Clave,"
        Private Const STR_DESCARGA_ARBOL_CLIENTES_PADRES_FORMAT As String = "C.{0} AS NombreComercial,"
        ''' <summary>
        ''' Giro is read from CB, which exists only once STROP_CONJUNCIONES is joined in.
        ''' </summary>
        Private Const STR_DESCARGA_ARBOL_SEGMENT_MARKET As String = "CB.{0} AS Giro,"
        Private Const STR_DESCARGA_ARBOL_CLIENTES_RFC As String = "C.{0} AS RFC,"
        Private Const STR_DESCARGA_ARBOL_CIUDADES As String = "C.{0} AS Ciudad,"
        Private Const STR_DESCARGA_ARBOL_ESTADO As String = "St.[{0}] AS Estado"
        ''' <summary>
        ''' The ISNULL(Ex.{2}, 0) = 0 test sits in the ON clause of a LEFT JOIN, so clients whose
        ''' executive row fails it are kept with NULL executive columns rather than dropped.
        ''' </summary>
        Private Const STROP_CONJUNCIONES_DOS_FORMAT As String = "LEFT JOIN {0} Ex ON Ex.{1} = C.{1} AND ISNULL(Ex.{2}, 0) = 0"
        Private Const STROP_CONJUNCIONES As String = "LEFT JOIN {0} CB ON CB.{2} = C.{1}"
        Private Const STROP_CONJUNCIONES_ESTADO As String = "LEFT JOIN {0} St ON St.CF00ID = C.{1}"
        ''' <summary>
        ''' This keeps clients with C.{0} &gt; 0 and C.{1} equal to 1, where NULL counts as 0, and
        ''' that are not deleted, ordered by C.{2}.
        ''' </summary>
        Private Const STR_GROUP_CLIENTES As String = "WHERE C.{0} > 0 AND ISNULL(C.{1}, 0) = 1 AND ISNULL(C." & COL_DELETED & ", 0) = 0 ORDER BY C.{2}"

        ' Statistic report: the statistic's column comes from the configuration book (as in
        ' Front.DataLayer.CLS_StatisticReportsDAL).
        Private Const STR_ID_TYPE_STATISTIC As String = "SELECT TOP 1 Venta FROM {0} WHERE StatCode = '{1}' AND Estab = {2} ORDER BY IdReg ASC"
        Private Const STR_SELECT_TYP_ISI_FROM_ESTADISTICA As String = "[{0}]"
        ''' <summary>
        ''' The value is cast to numeric(30,2) and keeps its own name as the alias. For example,
        ''' ("S", "Total") gives "CAST(S.Total AS numeric(30,2)) AS Total". The first item follows
        ''' STR_STAT_FORMAT_02's SELECT, and each later one uses the comma-led forms 03 or 04.
        ''' </summary>
        Private Const STR_STAT_FORMAT_01 As String = "CAST({0}.{1} AS numeric(30,2)) AS {1}"
        Private Const STR_STAT_FORMAT_02 As String = "SELECT {0}"
        Private Const STR_STAT_FORMAT_03 As String = ", {0}"
        Private Const STR_STAT_FORMAT_04 As String = ", CAST({0}.{1} AS numeric(30,2)) AS {1}"

        ' The body of the hotel production tree and of the statistic report is not in the code (the
        ' Front clone of the statistic report has the same fragments empty).
        Private Const QRY_TREE_PRODUCTION_01 As String = "", QRY_TREE_PRODUCTION_02 As String = "", QRY_TREE_PRODUCTION_03 As String = "",
            QRY_TREE_PRODUCTION_04 As String = "", QRY_TREE_PRODUCTION_05 As String = "", QRY_TREE_PRODUCTION_06 As String = "",
            QRY_TREE_PRODUCTION_07 As String = "", QRY_TREE_PRODUCTION_08 As String = "", QRY_TREE_PRODUCTION_09 As String = "",
            QRY_TREE_PRODUCTION_10 As String = "", QRY_TREE_PRODUCTION_11 As String = "", QRY_TREE_PRODUCTION_12 As String = "",
            QRY_TREE_PRODUCTION_13 As String = "", QRY_TREE_PRODUCTION_14 As String = "", QRY_TREE_PRODUCTION_15 As String = "",
            QRY_TREE_PRODUCTION_16 As String = "", QRY_TREE_PRODUCTION_17 As String = ""
        Private Const QRY_STAT_REPORT_01 As String = "", QRY_STAT_REPORT_02 As String = "", QRY_STAT_REPORT_03 As String = "",
            QRY_STAT_REPORT_04 As String = "", QRY_STAT_REPORT_05 As String = "", QRY_STAT_REPORT_06 As String = "",
            QRY_STAT_REPORT_07 As String = "", QRY_STAT_REPORT_08 As String = "", QRY_STAT_REPORT_09 As String = "",
            QRY_STAT_REPORT_10 As String = "", QRY_STAT_REPORT_11 As String = "", QRY_STAT_REPORT_12 As String = "",
            QRY_STAT_REPORT_13 As String = "", QRY_STAT_REPORT_14 As String = "", QRY_STAT_REPORT_15 As String = "",
            QRY_STAT_REPORT_16 As String = "", QRY_STAT_REPORT_17 As String = "", QRY_STAT_REPORT_18 As String = "",
            QRY_STAT_REPORT_19 As String = "", QRY_STAT_REPORT_20 As String = "", QRY_STAT_REPORT_21 As String = "",
            QRY_STAT_REPORT_22 As String = "", QRY_STAT_REPORT_23 As String = "", QRY_STAT_REPORT_24 As String = ""

        ' Clients with no payment account.
        Private Const QRY_CLIENTES_SIN_CUENTA_FILTER As String = " WHERE ISNULL(" & COL_NUMCTAPAGO & ", '') = '' AND " & AND_ALL_DELETED
#End Region

#Region "Messages"
        ''' <summary>
        ''' {0} is the book's name.
        ''' </summary>
        Private Const StrErrorBookNotConfigured As String = "El Libro '{0}', No se encuentra Instalado."
        ''' <summary>
        ''' Messages with {0} take the caught exception's message.
        ''' </summary>
        Private Const ERR_GET_CLIENT As String = "Ocurrio un problema al tratar de Obtener la Información del Cliente. Error: {0}"
        Private Const ERR_GET_CLIENTS As String = "Ocurrio un problema al tratar de Obtener la lista de Clientes. Error: {0}"
        Private Const ERR_GET_CLIENT_RFC_ID As String = "Ocurrio un problema al tratar de Obtener el Cliente por RFC e Id. Error: {0}"
        ''' <summary>
        ''' This message and ERR_CLIENT_IS_NULL, ERR_FIND_CLIENT_IS_NULL, ERR_BAD_PARAMETERS and
        ''' ERR_CLIENT_GET_CLIENT_TABLE_IS_NULL have no placeholder and are used as they stand.
        ''' </summary>
        Private Const ERR_ROW_IS_NULL As String = "La fila de Datos no puede estar vacío."
        Private Const ERR_GET_CLIENT_ROW As String = "Ocurrio un problema al tratar de leer la fila del Cliente. Error: {0}"
        Private Const ERR_CLIENT_IS_NULL As String = "La Información proporcionada es inválida."
        Private Const ERR_INSERT_ROW As String = "Ocurrio un problema al tratar de Insertar el Cliente. Error: {0}"
        Private Const ERR_UPDATE_ROW As String = "Ocurrio un problema al tratar de Actualizar el Cliente. Error: {0}"
        Private Const ERR_FIND_CLIENT_IS_NULL As String = "Debe indicar el Cliente a buscar."
        Private Const ERR_FIND_CLIENT_BY As String = "Ocurrio un problema al tratar de Buscar Clientes. Error: {0}"
        Private Const ERR_CLIENT_GET_CLIENT_HELP_TABLE As String = "Ocurrio un problema al tratar de Obtener la ayuda de Clientes. Error: {0}"
        Private Const StrErrorClientGetByClave As String = "Ocurrio un problema al tratar de Obtener el Cliente por Clave. Error: {0}"
        Private Const ERR_BAD_PARAMETERS As String = "Los parámetros proporcionados son inválidos."
        Private Const ERR_UPDATE_CLIENTE_TREE As String = "Ocurrio un problema al tratar de Actualizar el árbol de Clientes. Error: {0}"
        Private Const ERR_CLIENT_GET_CLIENT_TABLE_IS_NULL As String = "No se encontraron las tablas de los libros de Clientes."
        Private Const ERR_CLIENT_GET_CLIENT_ROW As String = "Ocurrio un problema al tratar de Buscar Clientes. Error: {0}"
        Private Const ERR_CLIENT_GET_TREE_PRODUCTION As String = "Ocurrio un problema al tratar de Obtener la producción del árbol de Clientes. Error: {0}"
        Private Const STRERR_REVISANDO_QUERYGETSIMPLETREEREPORT1 As String = "Ocurrio un problema al tratar de Obtener el árbol de Clientes. Error: {0}"
        ''' <summary>
        ''' The statistic report's messages are in English. Numbers 13 to 15 have no placeholder.
        ''' </summary>
        Private Const STR_ERR_ESTADISTICA_12 As String = "ERROR on GetStatisticReport. Detail: {0}"
        Private Const STR_ERR_ESTADISTICA_13 As String = "Account Start cannont be empty"
        Private Const STR_ERR_ESTADISTICA_14 As String = "GuestShows cannont be empty or equals Zero"
        Private Const STR_ERR_ESTADISTICA_15 As String = "General Configuration not found"
        ''' <summary>
        ''' This message takes the two ids of the book that was not found.
        ''' </summary>
        Private Const STR_ERR_ESTADISTICA_16 As String = "Book with Ids [{0}, {1}] not found"
#End Region

    End Class
End Namespace
