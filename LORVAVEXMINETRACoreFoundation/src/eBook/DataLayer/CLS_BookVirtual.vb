Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports Oracle.ManagedDataAccess.Client
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.DLL.Data

Namespace eBOOK.DataLayer
''' <summary>
''' Clase para la generación del SP de carga de datos para un libro virtual
''' </summary>
''' <remarks></remarks>
Public Class CLS_BookVirtual

#Region "variables"
    ''' <summary>
    ''' Loaded by LoadBook through CLS_Conf_Bloq.GetBook. GenerateStoredProcedure reads its Id and
    ''' HeaderTableName. CreateVirtualBook sets TemplateId and IsVirtualBook on it before scripting
    ''' its insert, so those two values stay changed on this object even when that transaction is
    ''' rolled back.
    ''' </summary>
    Public Property Book As CLS_BookInfo
    ''' <summary>
    ''' Key column settings that LoadBook finds for the book; loading fails when none are found.
    ''' GenerateStoredProcedure takes the source connection details from the first element only and
    ''' maps every element's UKeyCol. CreateVirtualBook gives each element the new block id before
    ''' scripting its insert.
    ''' </summary>
    Public Property KeyCols As CLS_Conf_TransfVirtual()
    ''' <summary>
    ''' Built by LoadBook from the book's Id, TemplateId and trimmed Name, and only after key
    ''' columns were found, so it stays Nothing whenever loading throws.
    ''' </summary>
    Public Property ColConf As CLS_FILE_VIRTUAL_CNF_DATA
    ''' <summary>
    ''' Not assigned anywhere in this class. CreateVirtualBook reads its Count and each item, so the
    ''' caller must set it before that call. Its order decides the tab indexes and layout positions
    ''' written there.
    ''' </summary>
    Public Property FieldConfigurations As List(Of CLS_FileVirtualConf)
#End Region

    ''' <summary>
    ''' Everything is loaded eagerly. Any exception from LoadBook propagates out of New, so the
    ''' caller gets either an instance with Book, KeyCols and ColConf set or no instance at all.
    ''' </summary>
    Public Sub New(BookId As Integer)
        LoadBook(BookId)
    End Sub
    ''' <summary>
    ''' Cargar los datos del libro, configuración de las columnas de encabezado y las columnas clave
    ''' </summary>
    ''' <param name="BookId"></param>
    ''' <remarks></remarks>
    Private Sub LoadBook(BookId As Integer)
        Dim keyConf As CLS_Conf_TransfVirtual
        ' Ids of zero or less are rejected with 'Libro inválido' before any database call.
        If BookId > 0 Then
            Dim bookConf As New CLS_Conf_Bloq
            ' Book.Id is read straight after the lookup. An Id of zero or less is treated as a
            ' book with no data.
            Book = bookConf.GetBook(BookId)
            If Book.Id > 0 Then
                'buscar las claves para la archivo
                keyConf = New CLS_Conf_TransfVirtual
                ' Only the block id is set on the search object, so findBy receives it as the
                ' filter for this book's key columns. The array it returns becomes KeyCols.
                keyConf.UCve_bloq = BookId
                KeyCols = CLS_Conf_TransfVirtual.findBy(keyConf)
                'verificar que exista configuración de columnas clave
                If KeyCols Is Nothing OrElse Not KeyCols.Length > 0 Then
                    Throw New Exception("Se debe configurar las columnas clave para la carga del libro virtual")
                End If
                ' The name is trimmed before it is passed on, so spaces around the stored book
                ' name don't reach the column configuration.
                ColConf = New CLS_FILE_VIRTUAL_CNF_DATA(Book.Id, Book.TemplateId, Book.Name.Trim)
            Else
                Throw New Exception("No se tienen los datos para el libro")
            End If
        Else
            Throw New Exception("Libro inválido")
        End If
    End Sub
    ''' <summary>
    ''' Genera el sp que permite la carga de datos del libro virtual dado su id y la configuración de columnas que se cargarán
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GenerateStoredProcedure() As Integer
        Dim Script As String
        Dim ConnKeyCols As CLS_Conf_TransfVirtual
        Dim COLNAME, COLNAME_INS, COLNAME_UPDATE As String
        Dim COLVALS As String
        Dim visDatos As String
        Dim htmlHeader As String
        Dim htmlHeaderInsert As String
        Dim xmlHeader As String
        Dim PkFieldName As String
        Dim Conn_Type As String
        Dim Tables As DataTable
        Dim htmlHeaderUpdate As String = String.Empty
        htmlHeaderInsert = String.Empty
        COLNAME = String.Empty
        COLNAME_INS = String.Empty
        htmlHeader = String.Empty
        COLNAME_UPDATE = String.Empty
        COLVALS = String.Empty
        visDatos = String.Empty
        xmlHeader = String.Empty

        Dim Invalid_cols As Integer
        Dim Insert_Cols As Integer
        Dim cols_excels As String = String.Empty
        ' Starts as an unopened connection, so the variable is never Nothing. Only the Oracle
        ' branch replaces it with a real connection, which it opens and closes.
        Dim SqlConn As New OracleConnection
        Conn_Type = String.Empty

        Try
            ' Book and KeyCols are normally set by the constructor, but both are public and
            ' writable, so they are checked again here. If either is missing, the method returns
            ' -1.
            If Not Book Is Nothing AndAlso Book.Id > 0 Then
                If Not KeyCols Is Nothing AndAlso KeyCols.Length > 0 Then
                    PkFieldName = "Select * from " & Book.HeaderTableName & "'"
                    ' Tables holds the book's header table rows from the system database. Later
                    ' steps filter it on UCOLENC and read VTIPO_DATO and VFIdxMT, so those columns
                    ' must be present in it.
                    Tables = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(PkFieldName, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If Not Tables Is Nothing Then
                        If Not KeyCols(0) Is Nothing Then
                            ' Only the first key column supplies the connection settings: server,
                            ' user, password, database, table and the Oracle fields.
                            ConnKeyCols = KeyCols(0)
                            'Verificar Conexion Base de datos Origen (Interface) 
                            If Not ConnKeyCols.UServidor.Trim = String.Empty AndAlso Not ConnKeyCols.UUsuario.Trim = String.Empty AndAlso Not ConnKeyCols.UPassword.Trim = String.Empty AndAlso Not ConnKeyCols.UDatabase.Trim = String.Empty Then
                                ' Reached only when server, user, password and database are all
                                ' non-blank after trimming; otherwise the function logs and
                                ' returns -1.
                                Dim dtTemp As DataTable
                                Dim ConnectionString_Data As String

                                ' The connection type is chosen from the Oracle fields. With no
                                ' protocol, no service name and port 0, a SQL Server style
                                ' connection string is built; otherwise an Oracle descriptor is
                                ' built. For example, Protocolo 'TCP' with Puerto 1521 takes the
                                ' Oracle path, while all three left empty takes the SQL path.
                                If String.IsNullOrEmpty(ConnKeyCols.Protocolo) AndAlso String.IsNullOrEmpty(ConnKeyCols.Service_Name) AndAlso ConnKeyCols.Puerto = 0 Then
                                    'conexion typo 1
                                    ConnectionString_Data = "Data Source=" & ConnKeyCols.UServidor & ";User Id=" & ConnKeyCols.UUsuario & ";Password=" & ConnKeyCols.UPassword & ";Persist Security Info=True;Initial Catalog=" & ConnKeyCols.UDatabase
                                    PkFieldName = "Select * from " & ConnKeyCols.UTable & "'"
                                    ' dtTemp is afterwards only used as the table that isValidCol
                                    ' checks column names against.
                                    dtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(PkFieldName, ConnectionString_Data)
                                    ' Conn_Type picks which fragments are appended later. 'SQL'
                                    ' adds the source server, database, schema and table names to
                                    ' the script; 'Oracle' adds the OPENQUERY and temporary table
                                    ' steps.
                                    Conn_Type = "SQL"
                                Else
                                    'conexion typo 2 oracle
                                    ConnectionString_Data = String.Format("Data Source=(DESCRIPTION = (ADDRESS = (PROTOCOL = {0}) (HOST = {1}) (PORT = {2})) (CONNECT_DATA = (SERVICE_NAME = {3}))); User Id={4};Password={5};Persist Security Info=True", ConnKeyCols.Protocolo, ConnKeyCols.UServidor, ConnKeyCols.Puerto, ConnKeyCols.Service_Name, ConnKeyCols.UUsuario, ConnKeyCols.UPassword)
                                    ' The Oracle source is read through a DataSet. The table name
                                    ' is qualified with the configured user name as its schema.
                                    SqlConn = New OracleConnection(ConnectionString_Data)
                                    SqlConn.Open()
                                    Dim oOracleDataAdapter As New OracleDataAdapter(String.Format("Select * from {0}.{1}", ConnKeyCols.UUsuario, ConnKeyCols.UTable), SqlConn)
                                    Dim oDataSet As New DataSet
                                    oOracleDataAdapter.Fill(oDataSet, "Oracle")
                                    ' A fill with a single select yields one table, which is taken
                                    ' here by position.
                                    dtTemp = oDataSet.Tables(0)
                                    Conn_Type = "Oracle"
                                    SqlConn.Close()
                                End If

                                ' Without a source table nothing is generated. From here on,
                                ' several accumulator strings are built in parallel, each piece
                                ' ending in a separator that Mid cuts off afterwards.
                                If Not dtTemp Is Nothing Then
                                    PkFieldName = "Select * from " & Book.HeaderTableName
                                    'crear las validaciones y el mapeo de los campos
                                    For Each col As CLS_Conf_TransfVirtual In KeyCols
                                        Dim UeColVpDato As String = col.UKeyCol
                                        If UeColVpDato.Trim <> String.Empty Then
                                            'buscar la columna en parametros para encontrar el tipo de dato
                                            Dim filtered() As DataRow = Tables.Select("UCOLENC = '" & UeColVpDato.Trim.Replace("'", "''") & "'", String.Empty, DataViewRowState.CurrentRows)
                                            ' The lookup doubles single quotes, so a key name
                                            ' containing one still forms a valid Select
                                            ' expression. A match count of zero means the key is
                                            ' not in the header table.
                                            If filtered.Length > 0 Then
                                                ' The type is upper-cased, so 'char' and 'CHAR' both
                                                ' count. CHAR, LOG and MEMO keys get a COALESCE
                                                ' fragment; any other type gets a plain '@name =
                                                ' @name' fragment.
                                                Dim TipoDato As String = UCase(filtered(0)("VTIPO_DATO").ToString.Trim)
                                                PkFieldName &= " and " & UeColVpDato.Trim
                                                htmlHeaderUpdate &= "@" & UeColVpDato.Trim & "=@"
                                                If TipoDato = "CHAR" Or TipoDato = "LOG" Or TipoDato = "MEMO" Then
                                                    htmlHeaderInsert &= "and " & UeColVpDato & " = COALESCE(@" & UeColVpDato & ",SYSDATETIME())"
                                                Else
                                                    htmlHeaderInsert &= "@" & UeColVpDato & " = @" & UeColVpDato & ""
                                                End If
                                            Else
                                                Console.WriteLine("El campo clave no se encuentra en el encabezado")
                                                Return -1
                                            End If
                                        End If
                                    Next
                                    'quitar el and final
                                    htmlHeaderInsert = Mid(htmlHeaderInsert, 1, htmlHeaderInsert.Length - 4)
                                    ' Mid from position 1 keeps all but the last two characters.
                                    ' With a single key ID, the update fragment '@ID=@' becomes
                                    ' '@ID'. If every UKeyCol was blank, both fragments are empty,
                                    ' a negative length reaches Mid and the exception ends in the
                                    ' catch below.
                                    htmlHeaderUpdate = Mid(htmlHeaderUpdate, 1, htmlHeaderUpdate.Length - 2)

                                    If Tables.Rows.Count > 0 Then
                                        'recorrer la colección de parametros vFPIdTab, UeFColNam, vFIdxMT asociados a cada UeColVp
                                        Dim DataTableResult As String = String.Empty
                                        ' The first header row's column name is kept and written
                                        ' into the script at several points below.
                                        Dim firstColName As String = Tables.Rows(0)("UCOLENC").ToString.Trim
                                        Dim Tip_Col As String
                                        Dim Nom_Col As String
                                        Dim value As String

                                        ' Each header row describes one column: UCOLENC is its
                                        ' name, VTIPO_DATO its type, and VFIdxMT selects the
                                        ' branch taken below.
                                        For Each row As DataRow In Tables.Rows
                                            Tip_Col = row("VTIPO_DATO").ToString.Trim
                                            Nom_Col = row("UCOLENC").ToString.Trim
                                            'crear el script de validación de existencia de la columna en la tabla link 
                                            If (UCase(Tip_Col) = "CHAR" OrElse Tip_Col.Trim.ToUpper = "VARCHAR" OrElse UCase(Tip_Col) = "LOG") Or UCase(Tip_Col) = "MEMO" Or UCase(Tip_Col) = "NUMBER" _
                                                Or UCase(Tip_Col) = "BIGINT" Or UCase(Tip_Col) = "BIT" Or UCase(Tip_Col) = "DATETIME" Or UCase(Tip_Col) = "MONEY" Or UCase(Tip_Col) = "INT" Or UCase(Tip_Col) = "NVARCHAR" Or UCase(Tip_Col) = "DECIMAL" _
                                                Or UCase(Tip_Col) = "" Or UCase(Tip_Col) = "" OrElse UCase(Tip_Col) = "" OrElse UCase(Tip_Col) = "" OrElse UCase(Tip_Col) = "INT" OrElse UCase(Tip_Col) = "" Then
                                                ' A column is scripted only if its type is in the
                                                ' accepted list (an empty type also matches), its
                                                ' name is not reserved, and a column of the same
                                                ' name exists in the source table.
                                                If Not Functions.isReservedName(Nom_Col) AndAlso isValidCol(Nom_Col, dtTemp) Then

                                                    ' Text-like types (CHAR, MEMO, LOG, VARCHAR) with a
                                                    ' non-null VFIdxMT take the first branch; every
                                                    ' other accepted column takes the second. Inside the
                                                    ' first branch, only a numeric VFIdxMT of -1 or more
                                                    ' is scripted. A value of 3 declares the variable
                                                    ' with '3', -1 declares it with '1', and -5 or a
                                                    ' non-numeric value adds nothing for that column.
                                                    If Not IsDBNull(row("VFIdxMT")) AndAlso (UCase(Tip_Col) = "CHAR" Or UCase(Tip_Col) = "MEMO" Or UCase(Tip_Col) = "LOG" Or Tip_Col.Trim.ToUpper = "VARCHAR") Then
                                                        'si es numerico y mayor a -1 significa un index de campo herramientas
                                                        If IsNumeric(row("VFIdxMT")) AndAlso Not CType(row("VFIdxMT"), Integer) < -1 Then
                                                            ' Every accumulator grows by one entry per scripted
                                                            ' column, so all of them keep the same column order.
                                                            ' Each entry carries a trailing separator that is
                                                            ' removed after the loop.
                                                            COLNAME &= "[" & row("UCOLENC").ToString.Trim & ","
                                                            COLNAME_INS &= "@" & row("UCOLENC").ToString.Trim & ","
                                                            'cargar la variable valor de tipo numerico
                                                            value = CType(row("VFIdxMT"), String)
                                                            ' The type name is followed by '(MAX)'. The stored
                                                            ' value is compared as a Double to decide whether
                                                            ' '1' replaces it.
                                                            DataTableResult &= "DECLARE @" & row("UCOLENC").ToString.Trim & " " & Tip_Col & "(MAX)= '" & If(CType(value, Double) = -1, "1", value) & "'" & vbCrLf
                                                            htmlHeader &= "and " & row("UCOLENC").ToString.Trim & ","
                                                            COLNAME_UPDATE &= "@" & row("UCOLENC").ToString.Trim & "=@" & row("UCOLENC").ToString.Trim & ","
                                                            COLVALS &= "@" & row("UCOLENC").ToString.Trim & ","
                                                            visDatos &= "" & row("UCOLENC").ToString.Trim & ","
                                                            xmlHeader &= "" & row("UCOLENC").ToString.Trim & "=@" & row("UCOLENC").ToString.Trim & " and "

                                                        End If
                                                    Else
                                                        'no es char  o es numerico < -1
                                                        COLNAME &= "[" & row("UCOLENC").ToString.Trim & ","
                                                        COLNAME_INS &= "@" & row("UCOLENC").ToString.Trim & ","
                                                        'cargar la variable valor de tipo numerico
                                                        value = CType(0, String)
                                                        ' Columns in this branch are declared with their
                                                        ' bare type and no initial value.
                                                        DataTableResult &= "DECLARE @" & row("UCOLENC").ToString.Trim & " " & Tip_Col & vbCrLf
                                                        htmlHeader &= "@" & row("UCOLENC").ToString.Trim & ","
                                                        COLNAME_UPDATE &= "@" & row("UCOLENC").ToString.Trim & " = @" & row("UCOLENC").ToString.Trim & ","
                                                        COLVALS &= "[" & row("UCOLENC").ToString.Trim & ","
                                                        visDatos &= "and " & row("UCOLENC").ToString.Trim & ","
                                                        xmlHeader &= "and " & row("UCOLENC").ToString.Trim & "='+@" & row("UCOLENC").ToString.Trim & "+'"
                                                    End If
                                                End If
                                            End If
                                        Next
                                        'encabezado
                                        COLNAME = Mid(COLNAME, 1, COLNAME.Length - 1)
                                        ' Like COLNAME just before it, htmlHeader loses its last
                                        ' character, the trailing comma. If no column passed the
                                        ' filters above, COLNAME is empty, Mid gets a length of -1
                                        ' and the catch below shows the error.
                                        htmlHeader = Mid(htmlHeader, 1, htmlHeader.Length - 1)

                                        'insert en encabezado
                                        COLVALS &= Book.Id & ",'" & PROCNASA.GLOBAL.gUsuario.Iniciales & "',SYSDATETIME())"

                                        'update en encabezado
                                        COLNAME_UPDATE &= "FECHA=SYSDATETIME()"

                                        ' visDatos drops its trailing comma and xmlHeader drops
                                        ' its last four characters. Both are non-empty here
                                        ' because every scripted column also added an entry to
                                        ' them.
                                        visDatos = Mid(visDatos, 1, visDatos.Length - 1)
                                        xmlHeader = Mid(xmlHeader, 1, xmlHeader.Length - 4)

                                        ' Counts header rows whose NREG is 0 to choose the opening
                                        ' statement of the load section.
                                        Script = "Select count(*) from " & Book.HeaderTableName & ""
                                        Script &= " where NREG=0"
                                        Dim registroBase As Integer = CType(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(Script, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Integer)
                                        ' Exactly one such row selects 'update'; zero rows, or
                                        ' several such as 2, select 'insert into'.
                                        If (registroBase = 1) Then
                                            cols_excels = "update " & Book.HeaderTableName & " set "
                                        Else
                                            cols_excels = "insert into " & Book.HeaderTableName & " set "
                                        End If

                                        'script de creaccion de sp
                                        Script = "CREATE PROCEDURE [dbo].["
                                        Script &= vbCrLf
                                        Script &= "@NombreArchivo varchar(100), @TipoCarga"
                                        Script &= vbCrLf
                                        Script = "DECLARE    @NewLine nvarchar(1); SET @NewLine   = CHAR(13) + CHAR(10)"
                                        ' Now is written into a script comment, so the generated
                                        ' text differs on every run.
                                        Script &= " -- Plantilla: " & Now & vbCrLf
                                        Script &= "-- variable para el nombre del archivo" & vbCrLf
                                        Script &= ""
                                        Script &= "-- carga de values " & vbCrLf
                                        Script &= cols_excels
                                        Script &= " FECHA = sysdatetime(),CARGA = @TipoCarga WHERE UCVE_BLOQ = "
                                        Script &= "exec('" & vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        'variables
                                        Script &= DataTableResult
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= "" & firstColName & "" & Book.HeaderTableName & ""
                                        Script &= ""

                                        If Conn_Type = "Oracle" Then

                                            ' COLNAME_INS ends with a comma, which is removed
                                            ' here. For '@A,@B,' the reduced list is '@A,@B'. For
                                            ' the remote select, the '@' signs and runs of three
                                            ' spaces are also stripped, giving 'A,B'.
                                            Dim script_Reduced As String = Mid(COLNAME_INS, 1, COLNAME_INS.Length - 1)

                                            ' The Oracle rows are read through the SQLORACLE
                                            ' linked server, from the external_tables schema under
                                            ' the header table's name, into #ORACLE_TEMP.
                                            Script &= String.Format("     select * INTO #ORACLE_TEMP from OPENQUERY(SQLORACLE,'SELECT {0} from external_tables.{1}')", script_Reduced, Book.HeaderTableName) & vbCrLf
                                            Script &= "drop table #ORACLE_TEMP')" & vbCrLf
                                            ' OPENROWSET connects to the configured server and
                                            ' database with Trusted_Connection=yes, not with the
                                            ' stored user and password.
                                            Script &= " INSERT INTO [OPENROWSET]('SQLNCLI', 'Server=" & ConnKeyCols.UServidor & ";Database=" & ConnKeyCols.UDatabase & ";Trusted_Connection=yes;', '" & script_Reduced.Replace("@", String.Empty).Replace("   ", String.Empty) & " FROM " & ConnKeyCols.UUsuario & "." & ConnKeyCols.UTable & "')" & vbCrLf
                                        End If

                                        Script &= vbCrLf
                                        Script &= ")" & vbCrLf
                                        Script &= ""

                                        ' Both paths write the current user's login. Only the SQL
                                        ' Server path also embeds the source server, database,
                                        ' schema and table names.
                                        If Conn_Type = "SQL" Then
                                            'conexion typo 1 SQL SERVER
                                            Script &= "insert into " & Book.HeaderTableName & "(" & COLNAME_INS & ")" & vbCrLf
                                            Script &= "" & COLNAME_INS & " " & String.Format("", Book.Id) & ",'" & PROCNASA.GLOBAL.gUsuario.Login & "" & ConnKeyCols.UServidor & "" & ConnKeyCols.UDatabase & "" & ConnKeyCols.UTableSchema & "" & ConnKeyCols.UTable & ""
                                        Else
                                            Script &= "insert into " & Book.HeaderTableName & "(" & COLNAME_INS & ")" & vbCrLf
                                            Script &= "" & COLNAME_INS & " " & String.Format("", Book.Id) & ",'" & PROCNASA.GLOBAL.gUsuario.Login & ""
                                        End If
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= "" & Book.HeaderTableName & ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        ' Same split as above: only the SQL Server path names the
                                        ' source server, database, schema and table.
                                        If Conn_Type = "SQL" Then
                                            Script &= "" & visDatos & "" & ConnKeyCols.UServidor & "" & ConnKeyCols.UDatabase & "" & ConnKeyCols.UTableSchema & "" & ConnKeyCols.UTable & "" & Book.HeaderTableName & "" & xmlHeader & "" & firstColName & ""
                                        Else
                                            Script &= "" & visDatos & "" & Book.HeaderTableName & "" & xmlHeader & "" & firstColName & ""
                                        End If
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= "" & COLNAME & vbCrLf
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        ' COLNAME_UPDATE ends with 'FECHA=SYSDATETIME()', and the
                                        ' key fragment from htmlHeaderInsert follows it.
                                        Script &= "" & Book.HeaderTableName & "" & COLNAME_UPDATE & "" & htmlHeaderInsert & vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        ' COLVALS ends with the book id, the current user's
                                        ' initials and SYSDATETIME(), all appended after the
                                        ' column loop.
                                        Script &= "" & Book.HeaderTableName & "(" & COLNAME_INS & "" & COLVALS & "'" & vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= ""
                                        Script &= "" & COLNAME & vbCrLf
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= ""
                                        Script &= vbCrLf
                                        If Conn_Type = "SQL" Then
                                            Script &= "" & Book.HeaderTableName & "" & Book.HeaderTableName & "" & ConnKeyCols.UServidor & "" & ConnKeyCols.UDatabase & "" & ConnKeyCols.UTableSchema & "" & ConnKeyCols.UTable & "" & xmlHeader & "" & firstColName & ""
                                        Else
                                            Script &= "" & Book.HeaderTableName & "" & Book.HeaderTableName & "" & xmlHeader & "" & firstColName & ""
                                        End If
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        Script &= vbCrLf
                                        Script &= ""
                                        ' The Oracle path ends by dropping its temporary data
                                        ' table.
                                        If Conn_Type = "Oracle" Then
                                            Script &= "drop table #ORACLE_TEMP_DATA')" & vbCrLf
                                        End If
                                        Script &= "print 'listo'"

                                        'ejecutar el script para crear el sp
                                        Invalid_cols = CType(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(Script, PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Integer)
                                        If Invalid_cols >= 0 Then
                                            DataTableResult = "delete from " & Book.HeaderTableName & " where UCVE_BLOQ = " & Book.Id
                                            Insert_Cols = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(DataTableResult, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                                            Return Insert_Cols
                                        Else
                                            ' A negative scalar from the batch is the only way to
                                            ' reach this -1.
                                            Console.WriteLine("Se produjo errores de compilación del sp de carga")
                                            Return -1
                                        End If
                                    End If
                                Else
                                    Console.WriteLine("Se produjo errores de compilación del sp de carga")
                                    Return -1
                                End If
                            Else
                                Console.WriteLine("No se produjo errores de compilación del sp de carga")
                                Return -1
                            End If
                            ConnKeyCols = Nothing
                        Else
                            ' A Nothing first key column means there are no connection settings,
                            ' so generation stops with -1.
                            Console.WriteLine("No se encuentra conexión para el libro virtual asociado al libro {0}")
                            Return -1
                        End If
                    Else
                        ' This branch logs and has no Return, so it yields the Integer default 0,
                        ' while the sibling branch below returns -1.
                        Console.WriteLine("No se encuentran columnas configuradas para el libro {0}")
                    End If
                Else
                    Console.WriteLine("No se encuentran columnas configuradas para el libro {0}")
                    Return -1
                End If
            Else
                Console.WriteLine("No se tiene la confguración del libro para generar el sp")
                Return -1
            End If
        Catch ex As Exception
            ' The catch shows a message box and has no Return, so any exception yields 0. That is
            ' the same value the success path returns when the delete removes no rows.
            MessageBox.Show("Error en " & ex.TargetSite.Name.Trim & "<br>" & ex.Message, Constantes.SYSTEM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the given table has a row whose UCOLENC equals the trimmed name, as
    ''' matched by DataTable.Select.
    ''' </summary>
    Private Function isValidCol(ColName As String, tables As DataTable) As Boolean
        Try
            'validar que exista en el excel
            Dim filterRow() As DataRow = tables.Select("UCOLENC = '" & ColName.Trim.Replace("'", "''") & "'", String.Empty, DataViewRowState.CurrentRows)
            Dim existsInExcel As Boolean = filterRow.Length > 0

            If Not existsInExcel Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Any exception, such as the table lacking a UCOLENC column, shows a message box and
            ' ends without a Return. The result is False, so the column is skipped.
            MessageBox.Show("Error en " & ex.TargetSite.Name.Trim & "<br>" & ex.Message, Constantes.SYSTEM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Funcion que inserta el libro virtual y su configuración
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateVirtualBook() As Integer
        ' Status only records whether the document insert produced an id above 0.
        Dim Status As Boolean = False
        ' UpdateObjs stays -1 unless the last update command runs. The Finally block commits only
        ' when it is 0 or more, so stopping at any earlier step rolls everything back.
        Dim UpdateObjs As Integer = -1
        Dim lastTemplateId As Integer
        ' TopY is the starting horizontal position of the layout, and each layout column starts at
        ' 5 vertically.
        Const TopY As Integer = 5

        Try

            ' All inserts share one connection and one ReadCommitted transaction. Every SqlCommand
            ' is created with that transaction, which ADO.NET requires while a local transaction
            ' is pending on the connection.
            Using cn As New SqlConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                cn.Open()
                Dim tran As SqlTransaction = cn.BeginTransaction(IsolationLevel.ReadCommitted)

                'primero crear el documento
                Dim conf_doc As New CLS_CONF_DOC
                conf_doc.Desc_Doc = Book.Name
                conf_doc.Estatus = "A"c
                ' SCOPE_IDENTITY in the same batch returns the identity generated by this insert,
                ' which becomes the new template id.
                Dim script As String = conf_doc.GetInsertScript & "; SELECT CAST(SCOPE_IDENTITY() AS INT)" & vbCrLf
                conf_doc = Nothing
                Try
                    'crear libro
                    Using cmd As New SqlCommand(script, cn, tran)
                        'ejecuta la creacion del folio y el documento
                        lastTemplateId = CType(cmd.ExecuteScalar(), Integer)
                        ' An id of 0 or less skips every later step, so UpdateObjs stays -1 and
                        ' the transaction is rolled back.
                        Status = lastTemplateId > 0
                        If Status Then
                            'actualizar el libro 
                            Me.Book.TemplateId = lastTemplateId
                            ' The book object itself is changed before the block insert is
                            ' scripted. These values are not restored if the transaction rolls
                            ' back.
                            Me.Book.IsVirtualBook = True
                            'crear el bloque 
                            Dim objBook As New CLS_Conf_Bloq
                            ' The first value returned by this block insert script is taken as the
                            ' new block id, LastBloq, for every row scripted below.
                            script = objBook.GetInsertScript(Me.Book) & vbCrLf
                            Using cmdBloq As New SqlCommand(script, cn, tran)
                                'ejecuta la creacion del bloque
                                Dim LastBloq As Integer = CType(cmdBloq.ExecuteScalar(), Integer)
                                'crear las columnas clave asociadas al libro
                                Dim scriptBuilder As New System.Text.StringBuilder
                                Dim basktransf As CLS_Conf_TransfVirtual
                                ' Key column inserts and field configuration inserts are collected
                                ' into one StringBuilder and sent as a single batch. Each key
                                ' column is first given the new block id.
                                For Each keyCol As CLS_Conf_TransfVirtual In KeyCols
                                    basktransf = keyCol
                                    basktransf.UCve_bloq = LastBloq
                                    scriptBuilder.AppendLine(basktransf.GetInsertScript)
                                    basktransf = Nothing
                                Next
                                'insertar la configuración de columnas capturada                            
                                Dim xx As Integer = TopY
                                Dim yy As Integer = 5
                                Dim tmpColType As String
                                Dim InsertItem As CLS_FileVirtualConf
                                ' Every configuration gets an insert with the new block and
                                ' template ids, whether or not it is included. Only items whose
                                ' Inc_Col is 'SI' also get a layout record and advance the
                                ' position.
                                For f = 0 To FieldConfigurations.Count - 1
                                    InsertItem = FieldConfigurations(f)
                                    InsertItem.Cve_Bloq = LastBloq
                                    InsertItem.Id_Doc = lastTemplateId
                                    scriptBuilder.AppendLine(InsertItem.GetInsertScript)
                                    If InsertItem.Inc_Col = "SI" Then
                                        tmpColType = InsertItem.Tip_Col.Trim.ToUpper
                                        ' BOOLEAN and FECHA both become CLS_DOC_GRL01 records and
                                        ' are told apart by F_Obs: '0' for BOOLEAN and '1' for
                                        ' FECHA.
                                        If tmpColType = "BOOLEAN" OrElse tmpColType = "FECHA" Then
                                            Dim oGrl As New CLS_DOC_GRL01
                                            oGrl.Coord_X = xx
                                            oGrl.Coord_Y = yy
                                            oGrl.Cve_Doc = lastTemplateId
                                            oGrl.Dato_Gen = InsertItem.Nom_Col
                                            If InsertItem.Tip_Col.Trim.ToUpper = "BOOLEAN" Then
                                                oGrl.F_Obs = "0"c
                                            Else
                                                oGrl.F_Obs = "1"c
                                            End If

                                            ' Tab indexes use the position in FieldConfigurations,
                                            ' not the count of included fields, so they step by 4
                                            ' and can leave gaps. The item at index 3 gets 12 even
                                            ' if earlier items were excluded.
                                            oGrl.Idx_Tab = (f * 4)
                                            oGrl.Longitud = 1000
                                            oGrl.Nom_Col = InsertItem.Org_Col
                                            oGrl.Nombre = InsertItem.Org_Col
                                            oGrl.Plantilla = lastTemplateId
                                            oGrl.Tipo_Sec = "E"c

                                            scriptBuilder.AppendLine(oGrl.GetInsertScript)
                                        Else
                                            ' CARACTER fields are scripted through CLS_DOC_CVE02
                                            ' from a CLS_TemplateFieldInfo carrying the same
                                            ' position, template id and tab index.
                                            If (tmpColType = "CARACTER") Then
                                                Dim numeric As New CLS_DOC_CVE02
                                                Dim fie As New CLS_TemplateFieldInfo
                                                With fie
                                                    .Description = FieldConfigurations(f).Nom_Col
                                                    .Coord_X = xx
                                                    .Coord_Y = yy
                                                    .TemplateId = lastTemplateId
                                                    .TabIndex = (f * 4)
                                                    .FieldName = FieldConfigurations(f).Org_Col
                                                    .SectionType = "E"c
                                                End With
                                                scriptBuilder.AppendLine(numeric.GetInsertScript(fie))
                                            Else
                                                ' NUMERO fields get a letter from
                                                ' CLS_Doc_Num03.GetLetter for their position. An
                                                ' included field of any other type gets no layout
                                                ' record but still advances the position.
                                                If (tmpColType = "NUMERO") Then
                                                    Dim numGen As New CLS_Doc_Num03

                                                    numGen.Coord_X = xx
                                                    numGen.Coord_Y = yy
                                                    numGen.Cve_Doc = lastTemplateId
                                                    numGen.Dato_Num = InsertItem.Nom_Col
                                                    numGen.Idx_Tab = (f * 4)
                                                    numGen.Letra = CLS_Doc_Num03.GetLetter(f)
                                                    numGen.Nom_Col = InsertItem.Org_Col
                                                    numGen.Nombre = InsertItem.Org_Col
                                                    numGen.Plantilla = lastTemplateId
                                                    numGen.Tipo_Sec = "E"c

                                                    scriptBuilder.AppendLine(numGen.GetInsertScript)

                                                End If
                                            End If
                                        End If
                                        'offset x
                                        yy = (yy + 20)
                                        ' Rows are 20 apart. Once yy reaches 300, a new layout
                                        ' column starts 300 further right. Starting from yy 5, the
                                        ' 15th included field sits at 285, yy then becomes 305,
                                        ' and the 16th lands at xx 305, yy 5.
                                        If yy >= 300 Then
                                            xx += 300
                                            yy = 5
                                        End If
                                    End If
                                    InsertItem = Nothing
                                Next
                                'crear las columnas seleccionadas
                                Using cmdTransf As New SqlCommand(scriptBuilder.ToString, cn, tran)
                                    ' The combined batch must report more than zero affected rows
                                    ' before the header update runs.
                                    Dim invalidCols As Integer = cmdTransf.ExecuteNonQuery
                                    If invalidCols > 0 Then
                                        scriptBuilder = New System.Text.StringBuilder
                                        ' The resource script is a template. @idBook, @idtemplate
                                        ' and @parentid are replaced as plain text, at every
                                        ' occurrence, by the block id, the template id and the
                                        ' literal null.
                                        scriptBuilder.Append(My.Resources.sqlUpdateBookHeader)
                                        scriptBuilder.Replace("@idBook", CType(LastBloq, String))
                                        scriptBuilder.Replace("@idtemplate", CType(lastTemplateId, String))
                                        scriptBuilder.Replace("@parentid", "null")
                                        Using sqlCmdHeaders As New SqlCommand(scriptBuilder.ToString, cn, tran)
                                            Dim invalidColsUpdate As Integer = sqlCmdHeaders.ExecuteNonQuery

                                            ' The file data update runs only when the header
                                            ' update touched at least one row. Its count, even 0,
                                            ' is what allows the commit.
                                            If invalidColsUpdate > 0 Then
                                                scriptBuilder = New System.Text.StringBuilder
                                                scriptBuilder.Append(My.Resources.sqlUpdateFileData)
                                                scriptBuilder.Replace("@idBook", CType(LastBloq, String))
                                                scriptBuilder.Replace("@idtemplate", CType(lastTemplateId, String))
                                                scriptBuilder.Replace("@parentid", "null")
                                                Using sqlCmd As New SqlCommand(scriptBuilder.ToString, cn, tran)
                                                    UpdateObjs = sqlCmd.ExecuteNonQuery
                                                End Using
                                            End If
                                        End Using
                                    End If
                                End Using
                            End Using
                        End If
                    End Using
                Finally
                    'confirmar o deshacer los cambios
                    If UpdateObjs >= 0 Then
                        ' Any count of 0 or more commits; the rollback path also sets
                        ' lastTemplateId to -1. When an exception was thrown inside, this block
                        ' still rolls back before the exception reaches the outer catch.
                        tran.Commit()
                    Else
                        tran.Rollback()
                        lastTemplateId = -1
                    End If
                    If cn IsNot Nothing Then
                        ' Closing here is followed by disposal at the end of the Using block.
                        cn.Close()
                    End If
                End Try
            End Using
            ' Returns the new template id after a commit and -1 after a rollback.
            Return lastTemplateId
        Catch ex As Exception
            Dim defaultMsg As String = "No se pudo crear el libro devido al error:" & ex.Message
            Console.WriteLine(defaultMsg)
            ' Every failure, including an exception that was rolled back, is rethrown as a new
            ' Exception whose message puts a fixed prefix before the original text.
            Throw New Exception(defaultMsg)
        End Try
    End Function
#Region "FUNCIONES AUXILIARES"

    Public Function GetSimpleHelpTable() As DataTable
        Try
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            ' Any failure is logged to the console and rethrown with the original message inside
            ' the book message.
            Dim defaultMsg As String = String.Format("No se pudieron obtener los datos para el libro {0}", ex.Message)
            Console.WriteLine(defaultMsg)
            Throw New Exception(defaultMsg)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Ejecuta el sp de carga del libro virtual para el folio indicado
    ''' </summary>
    ''' <param name="BookId"></param>
    ''' <param name="Folio"></param>
    ''' <param name="storedProcedureName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateBookVirtual(BookId As Integer, Folio As Integer, storedProcedureName As String) As Integer
        ' Each call opens its own connection and runs the named stored procedure with BookId and
        ' Folio as its two parameters, in that order.
        Dim sqlConn As SqlConnection = Nothing
        Dim sqlCmd As SqlCommand = Nothing
        Try
            sqlConn = New SqlConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString & "")
            sqlConn.Open()
            sqlCmd = New SqlCommand
            sqlCmd.Connection = sqlConn
            Dim connectionTimeout As Integer = sqlCmd.Connection.ConnectionTimeout
            ' CommandTimeout is in seconds, so the procedure may run for about 2.8 hours before
            ' the client stops waiting.
            sqlCmd.CommandTimeout = 9999
            sqlCmd.CommandText = storedProcedureName
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.Parameters.AddWithValue("", BookId)
            sqlCmd.Parameters.AddWithValue("", Folio)
            sqlCmd.ExecuteNonQuery()
            ' 0 means the procedure ran; -1 means an exception occurred, which is also shown in a
            ' message box.
            Return 0
        Catch ex As Exception
            MessageBox.Show("" & ex.Message)
            Return -1
        Finally
            ' Cleanup closes the connection, then disposes the command and then the connection.
            ' The Nothing checks cover a failure before either object was created.
            If sqlConn IsNot Nothing Then
                sqlConn.Close()
            End If
            If sqlCmd IsNot Nothing Then
                sqlCmd.Dispose()
            End If
            If sqlConn IsNot Nothing Then
                sqlConn.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Actualización de datos de encabezados con el sp de sync 1.0
    ''' </summary>
    ''' <param name="BookId"></param>
    ''' <param name="Folio"></param>
    ''' <param name="keyCols"></param>
    ''' <param name="ColConf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateFileVirtualBook(BookId As Integer, Folio As Integer, keyCols As CLS_Conf_TransfVirtual(), ColConf As CLS_FILE_VIRTUAL_CNF_DATA) As Integer
        'recuperar la muestra de datos del archivo de encabezados
        Dim fileName As String
        ' Reads the source file named in the first key column and matches each of its rows to
        ' existing header rows by key values. It builds one SQL batch of updates and inserts and
        ' runs it at the end. Returns 0 once the batch has run, and -1 when the file checks fail,
        ' the sheet is missing or any exception occurs.
        Dim Sqltable As DataTable
        Dim sheet As String
        Dim noDataF, invalidF As Boolean
        Dim filesize As Long = 0
        Dim command As String = String.Empty
        Dim idx_toInsert As Integer = 0
        Dim bookConf As CLS_BookVirtual
        Dim linkTable As DataTable
        Dim totalCols, idxCols, dx As Integer
        Dim arrKeyName() As String
        Dim arrKeyCode() As String
        Dim arrKeyValue() As String
        Dim keyFilterHeader As String = String.Empty
        Dim whereConditionHeader As String = String.Empty
        Dim xmlHeader As String
        Dim dsHeader As String
        Dim dsHeaderValues As String
        Dim rowsToUpdate As Integer = 0
        Dim ispresent As Boolean = False

        Dim dx_files As DataSet
        Dim totalRows As Integer
        Dim ky As Integer
        Dim isPresent_SQL As Boolean
        ' idsincrones starts with one element at index 0. The lookup over it begins at index 1, so
        ' that initial 0 is never matched.
        Dim idsincrones(0) As Integer

        Try
            'validar archivo
            fileName = keyCols(0).FileName
            sheet = keyCols(0).WorkSheet
            ' A False result from ValidaArchivoExista ends the call with -1 before the book is
            ' loaded.
            noDataF = Not CLS_EXCEL_SUPPORT_DATA.ValidaArchivoExista(fileName, filesize)

            If noDataF Then
                'validar que el archivo no este vacio y que exista
                Return -1
            End If
            ' The file must be accepted by either isValidExcelOrDbfFile or IsValidMSAccessFile; if
            ' both reject it, the call returns -1.
            invalidF = (Not CLS_EXCEL_SUPPORT_DATA.isValidExcelOrDbfFile(fileName) AndAlso Not LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.MSAccess.IsValidMSAccessFile(fileName))
            If invalidF Then
                'validar que el archivo sea un excel o dbf o un archivo de access
                Return -1
            End If

            ' Loading the book can throw, and the catch below turns that into -1.
            bookConf = New CLS_BookVirtual(BookId)
            Dim extension As String = UCase(System.IO.Path.GetExtension(fileName))
            ' The reader is chosen by the upper-cased extension. .XLSX goes through
            ' SpreadsheetGear. .DBF goes through the MSAccess helpers, using the first key
            ' column's password trimmed and upper-cased. Any other extension goes through QueryDBF
            ' with the file's base name and folder.
            If extension = ".XLSX" Then
                Dim workBook As SpreadsheetGear.IWorkbook
                Dim m_oWorksheets As SpreadsheetGear.ISheets
                workBook = SpreadsheetGear.Factory.GetWorkbook(fileName)
                m_oWorksheets = workBook.Sheets
                dx_files = workBook.GetDataSet(CType(7, SpreadsheetGear.Data.GetDataFlags))
                'active sheet
                totalRows = m_oWorksheets.Count
                ' Sheet names are trimmed before being compared with the configured sheet, which
                ' is not trimmed, and Exit For leaves ky on the match. With sheets 'Hoja1' and
                ' 'Datos' and sheet 'Datos', ky is 2 and the dataset's second table is used.
                For ky = 1 To totalRows
                    Dim sheetName As String = m_oWorksheets(ky - 1).Name.Trim
                    If sheet = sheetName Then
                        ispresent = True
                        Exit For
                    End If
                Next
                ' If no sheet matches, the call returns -1 without touching the database.
                If ispresent Then
                    Sqltable = dx_files.Tables(ky - 1)
                Else
                    'no se encontro la hoja
                    Return -1
                End If
            ElseIf extension = ".DBF" Then
                command = "Select * from " & sheet
                Dim accessConnection As String = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.MSAccess.AccessConnectionString(fileName, keyCols(0).UPassword.Trim.ToUpper)
                Sqltable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.MSAccess.ExecuteDataTable(accessConnection, command, 0, 0)
            Else
                Sqltable = CLS_EXCEL_SUPPORT_DATA.QueryDBF(System.IO.Path.GetFileNameWithoutExtension(fileName), System.IO.Path.GetDirectoryName(fileName))
            End If
            'cuantas columnas se les ha configurado un mapeo para encontrarse
            command = "Select * from " & bookConf.Book.HeaderTableName & " order by NREG"
            ' linkTable holds the book's existing header rows ordered by NREG. It serves both as
            ' the lookup for matching file rows and as the list of rows the file left untouched.
            linkTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(command, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            'crear el arreglo de la columna clave y codigo para hacer el mapeo
            ReDim arrKeyName(keyCols.Length - 1)
            ' Both arrays are sized to the key count and filled by position, so arrKeyName(i) and
            ' arrKeyCode(i) describe the same key.
            ReDim arrKeyCode(keyCols.Length - 1)

            For totalCols = 1 To keyCols.Length
                idxCols = 0
                'encontrar la clave en las columnas de configuracion para el codigo
                Dim mergeKey As String = keyCols(totalCols - 1).UKeyCol
                arrKeyName(totalCols - 1) = mergeKey

                ' Column names are compared exactly and case-sensitively. When several match, the
                ' last one's code wins; when none matches, the code stays Nothing.
                For dx = 1 To ColConf.ColumnName.Length
                    If mergeKey = ColConf.ColumnName(dx - 1) Then
                        arrKeyCode(totalCols - 1) = CStr(ColConf.ColumnCode(dx - 1))
                    End If
                Next
            Next

            ' crear el sp de carga para cada una de las columnas configuradas y validar el tipo de columna
            For i = 1 To ColConf.ColumnName.Length
                ' Only columns flagged 'SI' add a fragment to keyFilterHeader, in configuration
                ' order.
                Dim includeCol As String = ColConf.IncludeColumn(i - 1)
                If includeCol = "SI" Then
                    Dim colType As String = ColConf.ColumnType(i - 1)
                    Select Case colType
                        Case "CARACTER"
                        Case "BOOLEAN"
                        Case "FECHA"
                        Case "NUMERO"
                    End Select
                    keyFilterHeader &= ", isnull([" & ColConf.ColumnName(i - 1) & "   "
                End If
            Next

            'crear el builder para hacer el update, insert del encabezado
            dsHeader = "insert into " & bookConf.Book.HeaderTableName & " (NREG,NOM_LIBRO,Carga,FECHA,Usuario" & keyFilterHeader & ") values(" & CStr(bookConf.Book.Id) & ",'',1,sysdatetime(),'" & PROCNASA.GLOBAL.gUsuario.Iniciales & "'"

            ' dsHeaderValues is the update text reused for every matched row. command starts as a
            ' temporary table insert, and each row's fragment is appended to it.
            dsHeaderValues = "update " & bookConf.Book.HeaderTableName & " set carga=0, usuario='" & PROCNASA.GLOBAL.gUsuario.Iniciales & "' where carga=1"
            command = "insert into #sqlTempTable"

            'comienza la iteracion en el archivo de encabezados    
            'itera las filas
            For index = 1 To Sqltable.Rows.Count
                ' For each file row, the key values are read from the column positions in
                ' arrKeyCode and trimmed, giving an array parallel to arrKeyName.
                idxCols = 0
                ReDim arrKeyValue(arrKeyCode.Length - 1)
                'saca las claves
                For c = 1 To arrKeyCode.Length
                    arrKeyValue(c - 1) = Sqltable.Rows(index - 1).Item(CInt(arrKeyCode(c - 1))).ToString.Trim 'array con el valor de la fila codigo col
                Next
                'busca la ultima columna en la tabla temporal con sql
                isPresent_SQL = SqlValueIsPresent(arrKeyName, arrKeyValue, linkTable, idx_toInsert)
                'si existe el folio asociado en la tabla de libreria lo actualiza
                If isPresent_SQL Then
                    ' A matched row appends an update built from the row's included columns for
                    ' the NREG found. That NREG is recorded so the pass over untouched rows below
                    ' skips it.
                    whereConditionHeader = ObtainHeaderInsertString(Sqltable.Rows(index - 1), ColConf)
                    command = command & dsHeaderValues & whereConditionHeader & " where NREG =" & CStr(idx_toInsert) & ""
                    'guardar el folio para actualizar en sql
                    AddArrayElement(idx_toInsert, idsincrones)
                Else
                    'si no existe lo inserta
                    xmlHeader = ObtainHeaderRowString(Sqltable.Rows(index - 1), ColConf)
                    ' An unmatched row appends the insert prefix followed by its included values,
                    ' and rowsToUpdate counts these inserts.
                    command = command & dsHeader & xmlHeader & ""
                    rowsToUpdate += 1
                End If

            Next

            'recorre todos los encabezados que no se han tratado
            For n As Integer = 1 To linkTable.Rows.Count
                ' Every existing header row whose NREG no file row matched also gets an update
                ' appended.
                isPresent_SQL = SqlValueIsPresent(CInt(linkTable.Rows(n - 1).Item("NREG")), idsincrones)
                If Not isPresent_SQL Then
                    command &= "update " & bookConf.Book.HeaderTableName & " where NREG =" & linkTable.Rows(n - 1).Item("NREG") & "" & vbCrLf
                End If
            Next
            'actualizar el encabezado
            command = command & "update " & bookConf.Book.HeaderTableName & ""
            command = command & "" & CStr(rowsToUpdate) & "" & CStr(bookConf.Book.Id) & ""
            command &= ""
            ' The whole batch runs as one ExecuteNonQuery. Its result is not checked, so reaching
            ' this line returns 0.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(command, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return 0
        Catch ex As Exception
            ' Any exception, from reading the file through running the batch, is dropped and
            ' reported only as -1.
            Return -1
        Finally
        End Try


    End Function
    ''' <summary>
    ''' Grows the caller's array by one slot, keeping its contents through ReDim Preserve, and
    ''' writes val into the new slot. Because the array is ByRef, the caller sees the new array: {0}
    ''' becomes {0, val}.
    ''' </summary>
    Private Shared Sub AddArrayElement(ByVal val As Integer, ByRef SourceArray() As Integer)
        Try
            ReDim Preserve SourceArray(SourceArray.Length)
            SourceArray(SourceArray.Length - 1) = val
        Catch ex As Exception
            Dim errTo As String = "Error for idx "
            Dim errValue As String = ""
            Console.WriteLine(errTo, errValue)
        End Try

    End Sub
    ''' <summary>
    ''' Linear search that starts at index 1, so slot 0 is never compared. For {0, 7, 9}, a value of
    ''' 9 gives True and 0 gives False.
    ''' </summary>
    Private Shared Function SqlValueIsPresent(ByVal value As Integer, ByVal ArrayValues() As Integer) As Boolean
        Dim Limit_Idx As Integer
        Dim idx As Integer
        Dim ispresent As Boolean
        Try
            Limit_Idx = ArrayValues.Length - 1

            For idx = 1 To Limit_Idx
                ispresent = value = ArrayValues(idx)
                If ispresent Then
                    Return True
                End If
            Next

            Return False
        Catch ex As Exception
            Console.WriteLine("Error for idx " & idx & " with array len: " & ArrayValues.Length)
        End Try
    End Function
    ''' <summary>
    ''' Función que retorna el folio del libro y me es true si la clave del registro actual está presente en la libreria (tabla del sql server)
    ''' </summary>
    ''' <param name="arrKeyName"></param>
    ''' <param name="arrKeyValue"></param>
    ''' <param name="sqlTable"></param>
    ''' <param name="idx_toinsert"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SqlValueIsPresent(ByVal arrKeyName() As String, ByVal arrKeyValue() As String, ByVal sqlTable As DataTable, ByRef idx_toinsert As Integer) As Boolean
        ' Builds one filter from all key name and value pairs and runs it over the header rows. On
        ' a match, the first row's NREG goes into idx_toinsert.
        Dim fieldFilter As String = String.Empty
        Dim searchresult() As DataRow
        Try
            ' idx_toinsert is reset first, so it is 0 whenever False is returned, including after
            ' an exception.
            idx_toinsert = 0
            fieldFilter = "NREG = "

            'comparar todos los valores keys que generó
            For z = 1 To arrKeyName.Length
                ' Key values are trimmed and their single quotes doubled before they enter the
                ' filter.
                fieldFilter &= "and " & arrKeyName(z - 1).Trim & "='" & arrKeyValue(z - 1).Trim.Replace("'", "''") & "'"
            Next

            'buscar linea
            searchresult = sqlTable.Select(fieldFilter)
            If searchresult.Length = 0 Then
                Return False
            Else
                ' Only the first matching row is used when several rows share the same key values.
                idx_toinsert = CType(searchresult(0).Item("NREG"), Integer)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' crea la porcion de valores a insertar en la cargasql con las columnas configuradas, utiliza el sp sync build. 1.0
    ''' </summary>
    ''' <param name="element"></param>
    ''' <param name="MetaInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ObtainHeaderRowString(ByVal element As DataRow, ByVal MetaInfo As CLS_FILE_VIRTUAL_CNF_DATA) As String
        ' Builds the values list for an insert. Each included column of MetaInfo maps to the
        ' DataRow column at the same position, and each value is appended with a leading comma.
        Dim htmlXmlBuilder As String = String.Empty
        Dim vl As String
        Dim CurrentColDataType As String
        Const IncludeItem As String = "SI"
        Dim validFecha As Boolean
        Dim DateTimeValue As DateTime
        Dim comaPos As Integer
        Dim ComaPos2 As Integer
        Dim year, day, month As String

        Try
            For ColFieldIdx = 1 To MetaInfo.ColumnName.Length
                'revisar si es que está habilitada la columna o no
                Dim IncludeCol As String = MetaInfo.IncludeColumn(ColFieldIdx - 1)
                ' Columns not flagged 'SI' add nothing, so the output has exactly one entry per
                ' included column.
                If IncludeCol = IncludeItem Then
                    'asignar el datatype de la columna dado el tipo origen
                    CurrentColDataType = MetaInfo.ColumnType(ColFieldIdx - 1)

                    'formatear los datos de la fila de acuerdo al tipo de columna seleccionado
                    If CurrentColDataType = "CARACTER" Then
                        ' CARACTER values, and BOOLEAN values below, pass through sqlEscape;
                        ' DBNull gives ',null'.
                        If Not IsDBNull(element(ColFieldIdx - 1)) Then
                            htmlXmlBuilder = htmlXmlBuilder & "," & CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1))) & "'"
                        Else
                            htmlXmlBuilder = htmlXmlBuilder & ",null"
                        End If

                    End If

                    If CurrentColDataType = "BOOLEAN" Then
                        If Not IsDBNull(element(ColFieldIdx - 1)) Then
                            htmlXmlBuilder = htmlXmlBuilder & "," & CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1))) & "'"
                        Else
                            htmlXmlBuilder = htmlXmlBuilder & ",null"
                        End If
                    End If

                    If CurrentColDataType = "FECHA" Then
                        validFecha = False
                        If Not IsDBNull(element(ColFieldIdx - 1)) Then
                            ' Values that IsDate accepts are first formatted as yyyy-MM-dd;
                            ' anything else is escaped and then parsed by hand below.
                            If IsDate(element(ColFieldIdx - 1)) Then
                                vl = Format(element(ColFieldIdx - 1), "yyyy-MM-dd")
                            Else
                                vl = CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1)))
                            End If
                        Else
                            vl = String.Empty
                        End If

                        If vl.Length > 0 Then
                            'dividir el valor en tres contenedores y validar que estos sean matematicamente calculables
                            comaPos = InStr(vl, "-")
                            ' InStr is 1-based and returns 0 when there is no '-', so a value
                            ' without one becomes null. Otherwise the text before the first '-' is
                            ' taken as month, the text between the two dashes as day, and the rest
                            ' as year.
                            If comaPos = 0 Then
                                'el formato del string no es el indicado
                                validFecha = True
                            Else
                                'primer valor
                                month = vl.Substring(0, comaPos - 1)
                                ComaPos2 = InStr(comaPos + 1, vl, "-")
                                If ComaPos2 = 0 Then
                                    'el formato del string no es el indicado
                                    validFecha = True
                                Else
                                    'segundo valor
                                    day = vl.Substring(comaPos, ComaPos2 - comaPos - 1)
                                    'tercer valor
                                    year = vl.Substring(ComaPos2)
                                    ' validFecha set to True marks the value as unusable, and any
                                    ' non-numeric part sets it.
                                    If (Not IsNumeric(year)) Then
                                        validFecha = True
                                    End If
                                    If Not IsNumeric(month) Then
                                        validFecha = True
                                    End If
                                    If Not IsNumeric(day) Then
                                        validFecha = True
                                    End If

                                    'validar que tengan una conversion inmediata a algun tipo de dato fecha
                                    Try
                                        ' New DateTime rejects parts out of range, such as a month
                                        ' of 13, and the catch then marks the value as unusable
                                        ' too.
                                        DateTimeValue = New DateTime(CType(year, Integer), CType(month, Integer), CType(day, Integer))
                                    Catch ex As Exception
                                        validFecha = True
                                    End Try
                                    If IsNothing(DateTimeValue) Then
                                        validFecha = True
                                    End If
                                End If
                            End If

                            ' Only a value that passed every check is written, re-formatted as
                            ' yyyy-MM-dd; every other case writes null.
                            If Not validFecha Then
                                'actualizar el valor y continuar con la escritura de la cadena
                                htmlXmlBuilder = htmlXmlBuilder & "," & Format(DateTimeValue, "yyyy-MM-dd") & "'"

                            Else
                                htmlXmlBuilder = htmlXmlBuilder & ",null"

                            End If
                        Else
                            htmlXmlBuilder = htmlXmlBuilder & ",null"
                        End If
                    End If

                    If CurrentColDataType = "NUMERO" Then
                        Dim dblValue As Double
                        If Not IsDBNull(element(ColFieldIdx - 1)) Then
                            vl = CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1)))
                        Else
                            vl = String.Empty
                        End If
                        ' Empty or non-numeric text writes null. A numeric value is converted to
                        ' Double and written back in its Double form.
                        If IsNumeric(vl) Then
                            'formateando el valor
                            dblValue = CType(vl, Double)
                            htmlXmlBuilder &= "," & dblValue
                        Else
                            htmlXmlBuilder &= ",null"
                        End If
                    End If
                End If
            Next
            Return htmlXmlBuilder
        Catch ex As Exception
            Console.WriteLine("El error en la iteracíon col-dato capturada es " & ex.Message & ex.StackTrace)
            ' Any exception is logged with its stack trace and yields an empty string, so that
            ' row's insert gets no values.
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Builds the 'name=value' list for the update of a matched row, using the same positional
    ''' mapping and per-type checks as the insert list. It has no Try, so an exception reaches
    ''' UpdateFileVirtualBook's catch and ends that call with -1.
    ''' </summary>
    Private Shared Function ObtainHeaderInsertString(ByVal element As DataRow, ByVal MetaInfo As CLS_FILE_VIRTUAL_CNF_DATA) As String
        Dim htmlXmlBuilder As String = String.Empty
        Dim vl As String
        Dim CurrentColDataType As String
        Const IncludeItem As String = "SI"
        Dim validFecha As Boolean
        Dim DateTimeValue As DateTime
        Dim year, day, month As String
        Dim commaPos As Integer
        Dim ComaPos2 As Integer
        Dim isFirstParam As Boolean = True
        For ColFieldIdx = 1 To MetaInfo.ColumnName.Length
            'revisar si es que está habilitada la columna o no
            Dim IncludeCol As String = MetaInfo.IncludeColumn(ColFieldIdx - 1)
            If IncludeCol = IncludeItem Then
                ' isFirstParam puts commas only between pairs. With included columns A (CARACTER)
                ' and B (NUMERO) both holding DBNull, the result is A=null,B=null.
                If isFirstParam Then
                    isFirstParam = False
                Else
                    htmlXmlBuilder &= ","
                End If
                htmlXmlBuilder &= MetaInfo.ColumnName(ColFieldIdx - 1) & "="
                'asignar el datatype de la columna dado el tipo origen
                CurrentColDataType = MetaInfo.ColumnType(ColFieldIdx - 1)
                'formatear los datos de la fila de acuerdo al tipo de columna seleccionado
                If CurrentColDataType = "CARACTER" Then
                    If Not IsDBNull(element(ColFieldIdx - 1)) Then
                        htmlXmlBuilder = htmlXmlBuilder & "'" & CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1))) & "'"

                    Else
                        htmlXmlBuilder &= "null"
                    End If
                End If

                If CurrentColDataType = "BOOLEAN" Then
                    If Not IsDBNull(element(ColFieldIdx - 1)) Then
                        htmlXmlBuilder = htmlXmlBuilder & "'" & CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1))) & "'"
                    Else
                        htmlXmlBuilder &= "null"
                    End If

                End If

                If CurrentColDataType = "FECHA" Then
                    validFecha = False
                    If Not IsDBNull(element(ColFieldIdx - 1)) Then
                        If IsDate(element(ColFieldIdx - 1)) Then
                            ' Date handling follows the insert list: IsDate values are formatted
                            ' first, then split on '-' and checked.
                            vl = Format(element(ColFieldIdx - 1), "yyyy-MM-dd")
                        Else
                            vl = CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1)))
                        End If
                    Else
                        vl = String.Empty
                    End If

                    If vl.Length > 0 Then
                        'dividir el valor en tres contenedores y validar que estos sean matematicamente calculables
                        commaPos = InStr(vl, "-")
                        If commaPos = 0 Then
                            'el formato del string no es el indicado
                            validFecha = True
                        Else
                            'primer valor
                            month = vl.Substring(0, commaPos - 1)
                            ComaPos2 = InStr(commaPos + 1, vl, "-")
                            If ComaPos2 = 0 Then
                                'el formato del string no es el indicado
                                validFecha = True
                            Else
                                'segundo valor
                                day = vl.Substring(commaPos, ComaPos2 - commaPos - 1)
                                'tercer valor
                                year = vl.Substring(ComaPos2)
                                If (Not IsNumeric(year)) Then
                                    validFecha = True
                                End If
                                If Not IsNumeric(month) Then
                                    validFecha = True
                                End If
                                If Not IsNumeric(day) Then
                                    validFecha = True
                                End If

                                'validar que tengan una conversion inmediata a algun tipo de dato fecha
                                Try
                                    DateTimeValue = New DateTime(CType(year, Integer), CType(month, Integer), CType(day, Integer))
                                Catch ex As Exception
                                    validFecha = True
                                End Try
                                If IsNothing(DateTimeValue) Then
                                    validFecha = True
                                End If
                            End If
                        End If

                        ' A valid date is written after the column name as yyyy-MM-dd between
                        ' single quotes.
                        If Not validFecha Then
                            'actualizar el valor y continuar con la escritura de la cadena
                            htmlXmlBuilder = htmlXmlBuilder & "'" & Format(DateTimeValue, "yyyy-MM-dd") & "'"

                        Else
                            htmlXmlBuilder &= "null"

                        End If
                    Else
                        htmlXmlBuilder &= "null"
                    End If
                End If

                'obtener el valor y el tipo de dato de la columna
                If CurrentColDataType = "NUMERO" Then
                    Dim dblValue As Double
                    If Not IsDBNull(element(ColFieldIdx - 1)) Then
                        vl = CLS_EXCEL_SUPPORT_DATA.sqlEscape(CStr(element(ColFieldIdx - 1)))
                    Else
                        vl = String.Empty
                    End If
                    If IsNumeric(vl) Then
                        'formateando el valor
                        dblValue = CType(vl, Double)
                        htmlXmlBuilder = htmlXmlBuilder & dblValue
                    Else
                        htmlXmlBuilder &= "null"
                    End If
                End If
            End If
        Next

        ' A row with no included columns returns an empty string.
        Return htmlXmlBuilder
    End Function
End Class
End Namespace
