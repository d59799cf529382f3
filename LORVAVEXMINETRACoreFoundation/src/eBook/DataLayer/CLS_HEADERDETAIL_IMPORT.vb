Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Namespace eBOOK.DataLayer
Partial Public Class CLS_HEADERDETAIL_IMPORT
    Inherits IMINETRA_DATA

    Public Const BookName As String = "HdrDetImport_Sist"

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Construction loads the stored configuration at once through GetConfig, so GLOBAL.CONFIG and
    ''' the HdrDetImport_Cfg row must exist first, and any failure there propagates out of New. If
    ''' no non-deleted header matches the Id, no exception is raised: Id stays 0, the book
    ''' properties keep their defaults and FieldConfig stays Nothing.
    ''' </summary>
    Public Sub New(Id As Integer)
        GetConfig(Id)
    End Sub
#End Region

#Region "PROPIEDADES"
    ''' <summary>
    ''' Only GetConfig assigns Id, from the header row. Update and DeleteLogic match rows on its
    ''' absolute value, while Update also stores the raw signed value in IdModificacion.
    ''' </summary>
    Public Property Id As Integer
    ''' <summary>
    ''' HeaderBook, DetailBook and ImportBook are persisted as IdHeaderBook, IdDetailBook and
    ''' IdImportBook. UpdateBook resolves them to table names through Functions.
    ''' </summary>
    Public Property HeaderBook As Integer
    Public Property DetailBook As Integer
    Public Property ImportBook As Integer
    ''' <summary>
    ''' Each entry is one detail row of this configuration. ConfigType decides how UpdateBook uses
    ''' the SourceField/TargetField pair, and Insert, Update and UpdateBook skip Nothing entries.
    ''' </summary>
    Public Property FieldConfig As List(Of CLS_HeaderDetailImportFieldConfiguration)

#End Region

#Region "METODOS"
    Public Function Insert() As Integer
        Dim sql As String
        Dim dtBookConfig As DataTable
        Dim ExisteConfiguracion As Boolean
        Dim TieneUsuario As Boolean
        Dim Iniciales As String = String.Empty
        Dim CampoCfg As CLS_HeaderDetailImportFieldConfiguration

        Try
            ' The system connection string is checked before any query. Without it the method
            ' throws the system-configuration message, which the Catch below logs and rethrows.
            ExisteConfiguracion = Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim <> String.Empty
            If ExisteConfiguracion Then

                'Obtener configuracion de los libros
                sql = "SELECT Usuario, Trabajador FROM HdrDetImport_Cfg"
                ' Only the first row of HdrDetImport_Cfg is read. Its Usuario column names the
                ' header table and its Trabajador column names the detail table used in the SQL
                ' built below.
                dtBookConfig = SqlHelper.ExecuteDatatable(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                ExisteConfiguracion = Not dtBookConfig Is Nothing AndAlso dtBookConfig.Rows.Count > 0
                If ExisteConfiguracion Then
                    Dim TableHeaderUsuario As String = dtBookConfig.Rows(0).Item("Usuario").ToString().Trim()
                    Dim TableHeaderTrabajador As String = dtBookConfig.Rows(0).Item("Trabajador").ToString().Trim()
                    ' Initials are written only when a user with a non-blank Login is set;
                    ' otherwise an empty string goes into the Iniciales columns.
                    TieneUsuario = Not [GLOBAL].gUsuario Is Nothing AndAlso [GLOBAL].gUsuario.Login.Trim <> String.Empty
                    If TieneUsuario Then
                        ' Quotes are doubled because the initials are embedded inside a SQL string
                        ' literal, so O'B becomes O''B.
                        Iniciales = Replace([GLOBAL].gUsuario.Iniciales, "'", "''")
                    End If


                    'Si la configuracion del Libro Origen es suficiente
                    If TableHeaderUsuario.Trim <> String.Empty AndAlso TableHeaderTrabajador.Trim <> String.Empty Then

                        'Se ingresa la Configuracion
                        sql = "DECLARE @Header Integer "

                        'HEADER
                        sql &= "INSERT INTO " & TableHeaderUsuario & " (FechaRegistro, Iniciales, IdHeaderBook, IdDetailBook, IdImportBook) VALUES (GETDATE(), '" & Iniciales & "', " & HeaderBook & ", " & DetailBook & ", " & ImportBook & " )" & vbCrLf & "SET @Header=SCOPE_IDENTITY() "

                        'DETAIL
                        If Not FieldConfig Is Nothing AndAlso FieldConfig.Count > 0 Then
                            ' Every detail row takes @Header as its Id, which links it to the
                            ' header inserted earlier in the same batch. The three field values
                            ' pass through Funciones.sqlEscape before being embedded.
                            For Each CampoCfg In FieldConfig
                                If Not CampoCfg Is Nothing Then
                                    sql &= "INSERT INTO " & TableHeaderTrabajador & " (Id, Iniciales, ConfigType, SourceField, TargetField) VALUES (@Header, '" & Iniciales & "', '" & Funciones.sqlEscape(CampoCfg.ConfigType) & "', '" & Funciones.sqlEscape(CampoCfg.SourceField) & "', '" & Funciones.sqlEscape(CampoCfg.TargetField) & "') "
                                    ' Clearing the loop variable has no effect on the FieldConfig
                                    ' list itself.
                                    CampoCfg = Nothing
                                End If
                            Next
                        End If

                        sql &= vbCrLf
                        ' ISNULL turns a missing identity into 0, so the caller receives 0 instead
                        ' of a null scalar.
                        sql &= "SET @Header=ISNULL(@Header, 0)"

                        ' NOCOUNT suppresses row-count messages, so the final SELECT @Header is
                        ' the value ExecuteScalar reads. For example, with two field entries the
                        ' batch is DECLARE, header INSERT, SET @Header, two detail INSERTs, SET
                        ' ISNULL and SELECT.
                        sql = "SET NOCOUNT ON; " & sql & "; SELECT @Header; "
                        Return SqlHelper.ExecuteScalar(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                    Else
                        Console.WriteLine("Sin configuracion de tablas")
                        ' This branch runs when the configuration row exists but either table name
                        ' is blank. The next branch covers a missing row.
                        Throw New Exception("No se cuenta con la configuracion necesaria para guardar los datos.")
                    End If
                Else
                    Console.WriteLine("Sin configuracion de tablas")
                    Throw New Exception("No se cuenta con la configuracion necesaria para guardar los datos.")
                End If
            Else
                Console.WriteLine("Sin configuracion de sistema")
                Throw New Exception("No se cuenta con la configuracion de sistema necesaria para guardar los datos.")
            End If
        Catch ex As Exception
            ' Every failure, including the configuration exceptions thrown above, is written to
            ' the console and rethrown to the caller.
            Console.WriteLine("Insert, " & ex.Message)
            Throw ex
        End Try
    End Function

    Public Function Update() As Integer
        Dim sql As String
        Dim dtBookConfig As DataTable
        Dim ExisteConfiguracion As Boolean
        Dim TieneUsuario As Boolean
        Dim Iniciales As String = String.Empty
        Dim CampoCfg As CLS_HeaderDetailImportFieldConfiguration


        Try
            ' The configuration checks below mirror Insert and differ only in their messages.
            ExisteConfiguracion = Not [GLOBAL].CONFIG Is Nothing AndAlso [GLOBAL].CONFIG.SystemConnectionString.Trim <> String.Empty
            If ExisteConfiguracion Then

                'Obtener configuracion de los libros
                sql = "SELECT Usuario, Trabajador FROM HdrDetImport_Cfg"
                dtBookConfig = SqlHelper.ExecuteDatatable(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                ExisteConfiguracion = Not dtBookConfig Is Nothing AndAlso dtBookConfig.Rows.Count > 0
                If ExisteConfiguracion Then
                    Dim TableHeaderUsuario As String = dtBookConfig.Rows(0).Item("Usuario").ToString().Trim()
                    Dim TableHeaderTrabajador As String = dtBookConfig.Rows(0).Item("Trabajador").ToString().Trim()
                    TieneUsuario = Not [GLOBAL].gUsuario Is Nothing AndAlso [GLOBAL].gUsuario.Login.Trim <> String.Empty
                    If TieneUsuario Then
                        Iniciales = Replace([GLOBAL].gUsuario.Iniciales, "'", "''")
                    End If


                    'Si la configuracion del Libro Origen es suficiente
                    If TableHeaderUsuario.Trim <> String.Empty AndAlso TableHeaderTrabajador.Trim <> String.Empty Then
                        'Se ingresa la Configuracion
                        sql = "DECLARE @Header Integer " & vbCrLf & "SELECT @Header=Id FROM " & TableHeaderUsuario & " WHERE Id=" & Math.Abs(Me.Id) & "; "

                        'HEADER
                        sql &= "UPDATE " & TableHeaderUsuario & " SET FechaModificacion=GETDATE(), Iniciales='" & Iniciales & "', IdModificacion=" & Me.Id & ", IdHeaderBook=" & Me.HeaderBook & ", IdDetailBook=" & Me.DetailBook & ", IdImportBook=" & Me.ImportBook & " WHERE Id=" & Math.Abs(Me.Id) & vbCrLf

                        'DETAIL
                        sql &= vbCrLf & "DELETE FROM " & TableHeaderTrabajador & " WHERE Id=" & Math.Abs(Me.Id) & "; "

                        ' Detail rows are replaced rather than merged. Because the DELETE above
                        ' removes every row with this Id, an empty or Nothing FieldConfig leaves
                        ' the header with no detail rows.
                        If Not FieldConfig Is Nothing AndAlso FieldConfig.Count > 0 Then
                            For Each CampoCfg In FieldConfig
                                If Not CampoCfg Is Nothing Then
                                    sql &= "INSERT INTO " & TableHeaderTrabajador & " (Id, Iniciales, ConfigType, SourceField, TargetField) VALUES (@Header, '" & Iniciales & "', '" & Funciones.sqlEscape(CampoCfg.ConfigType) & "', '" & Funciones.sqlEscape(CampoCfg.SourceField) & "', '" & Funciones.sqlEscape(CampoCfg.TargetField) & "') "
                                    CampoCfg = Nothing
                                End If
                            Next
                        End If

                        ' A header that was not found leaves @Header NULL, so this line makes the
                        ' scalar 0.
                        sql &= vbCrLf & "SET @Header=ISNULL(@Header, 0) "

                        sql = "SET NOCOUNT ON; " & sql & "; SELECT @Header; "
                        Return SqlHelper.ExecuteScalar(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                    Else
                        Console.WriteLine("Sin configuracion de tablas")
                        Throw New Exception("No se cuenta con la configuracion necesaria para actualizar los datos.")
                    End If
                Else
                    Console.WriteLine("Sin configuracion de tablas")
                    Throw New Exception("No se cuenta con la configuracion necesaria para actualizar los datos.")
                End If
            Else
                Console.WriteLine("Sin configuracion de sistema")
                Throw New Exception("No se cuenta con la configuracion de sistema necesaria para actualizar los datos.")
            End If
        Catch ex As Exception
            ' The log line adds the name of the method that raised the exception before the
            ' message.
            Console.WriteLine("Update, " & ex.TargetSite.Name & ", " & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Performs a soft delete by setting Deleted to ABS(Id) on header and detail rows that are
    ''' still 0. A nonzero Deleted value therefore marks removal, and GetConfig and
    ''' GetSimpleReportTable filter on Deleted=0. Repeating the call matches no rows. Unlike Insert
    ''' and Update, the tables come from Functions lookups by BookName rather than from
    ''' HdrDetImport_Cfg.
    ''' </summary>
    Public Function DeleteLogic() As Integer
        Dim sql As String
        Dim TableNameHeader As String
        Dim TableNameDetail As String
        Dim ExisteConfiguracion As Boolean

        Try
            'Obtener Tablas Relacionada a la configuracion
            TableNameHeader = Functions.GetHeaderTableName(BookName)
            TableNameDetail = Functions.GetDetailTableName(BookName)

            ExisteConfiguracion = Not TableNameHeader Is Nothing AndAlso TableNameHeader.Trim <> String.Empty AndAlso Not TableNameDetail Is Nothing AndAlso TableNameDetail.Trim <> String.Empty
            If ExisteConfiguracion Then

                sql = "UPDATE " & TableNameHeader & " SET Deleted=ABS(Id) WHERE Deleted=0 AND Id=" & Math.Abs(Id) & vbCrLf & "UPDATE " & TableNameDetail & " SET Deleted=ABS(Id) WHERE Deleted=0 AND Id=" & Math.Abs(Id) & " "
                ' The return value is whatever SqlHelper.ExecuteNonQuery reports for the
                ' two-statement batch.
                Return SqlHelper.ExecuteNonQuery(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                Throw New Exception("No se encuentra la configuracion de tablas a utilizar!")
            End If
        Catch ex As Exception
            Console.WriteLine("delete logic, " & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works in two steps. It reads the table names from HdrDetImport_Cfg, then LEFT JOINs the
    ''' header to its detail rows for the given Id, excluding deleted headers. Header columns repeat
    ''' on every joined row, so they are read from row 0. Each row with a non-null ConfigType
    ''' becomes one FieldConfig entry; for example, a header with three detail rows yields three
    ''' entries.
    ''' </summary>
    Public Sub GetConfig(Id As Integer)
        Dim sql As String
        Dim dt As DataTable
        Dim ExisteConfiguracion As Boolean
        Dim row As DataRow
        Dim TrabajadorCfg As CLS_HeaderDetailImportFieldConfiguration


        Try
            'Sql para obtener configuracion
            sql = "SELECT Usuario, Trabajador FROM HdrDetImport_Cfg"
            dt = SqlHelper.ExecuteDatatable(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            ExisteConfiguracion = Not dt Is Nothing AndAlso dt.Rows.Count > 0

            If ExisteConfiguracion Then
                'Se consultan las configuraciones del sistema
                Dim TableHeaderUsuario As String = dt.Rows(0).Item("Usuario").ToString().Trim()
                Dim TableHeaderTrabajador As String = dt.Rows(0).Item("Trabajador").ToString().Trim()
                Dim TieneTablasCfg As Boolean = TableHeaderUsuario.Trim <> String.Empty AndAlso TableHeaderTrabajador.Trim <> String.Empty
                If TieneTablasCfg Then

                    sql = "SELECT H.Id, H.IdHeaderBook, H.IdDetailBook, H.IdImportBook, D.ConfigType, D.SourceField, D.TargetField FROM " & TableHeaderUsuario & " AS H" & vbCrLf & _
                          "LEFT JOIN " & TableHeaderTrabajador & " AS D ON D.Id=H.Id" & vbCrLf & _
                          "WHERE H.Id=" & Id & " AND H.Deleted=0"
                    dt = SqlHelper.ExecuteDatatable(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                    ' When the Id is unknown or deleted, nothing is assigned and no exception is
                    ' raised, so the caller sees default values.
                    ExisteConfiguracion = Not dt Is Nothing AndAlso dt.Rows.Count > 0

                    If ExisteConfiguracion Then
                        If Not IsDBNull(dt.Rows(0).Item("IdHeaderBook")) Then
                            Me.HeaderBook = dt.Rows(0).Item("IdHeaderBook")
                        End If
                        If Not IsDBNull(dt.Rows(0).Item("IdDetailBook")) Then
                            Me.DetailBook = dt.Rows(0).Item("IdDetailBook")
                        End If
                        If Not IsDBNull(dt.Rows(0).Item("IdImportBook")) Then
                            Me.ImportBook = dt.Rows(0).Item("IdImportBook")
                        End If
                        If Not IsDBNull(dt.Rows(0).Item("Id")) Then
                            Me.Id = dt.Rows(0).Item("Id")
                        End If
                        ' A new list replaces any earlier one. Thanks to the LEFT JOIN, a header
                        ' without detail rows still returns one row with a null ConfigType, which
                        ' leaves FieldConfig empty rather than Nothing.
                        Me.FieldConfig = New List(Of CLS_HeaderDetailImportFieldConfiguration)

                        For Each row In dt.Rows
                            If Not IsDBNull(row.Item("ConfigType")) Then
                                TrabajadorCfg = New CLS_HeaderDetailImportFieldConfiguration()
                                With TrabajadorCfg
                                    .ConfigType = row.Item("ConfigType").ToString().Trim()
                                    .SourceField = row.Item("SourceField").ToString().Trim()
                                    .TargetField = row.Item("TargetField").ToString().Trim()
                                End With
                                Me.FieldConfig.Add(TrabajadorCfg)
                            End If
                        Next
                    End If

                Else
                    Throw New Exception("Sin configuracion de tablas en el sistema")
                End If
            Else
                Throw New Exception("Sin configuracion de tablas en el sistema")
            End If
        Catch ex As Exception
            Console.WriteLine("GetConfig, " & ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds one transactional batch that copies rows from the source books into the import book
    ''' tables, steered by FieldConfig. HDRFLDSFROMBOOK pairs give the source header columns and
    ''' their target columns. HDRINSERTVALUES pairs give the detail columns to copy. HDRUPDATEVALUES
    ''' pairs build the join between source detail and import header, plus extra #Origen columns
    ''' named F0, F1 and so on. Field names are embedded as {name:string} exactly as written.
    ''' </summary>
    Public Function UpdateBook(TruncateTables As Boolean) As Integer
        Dim sql As String
        Dim TieneDatos As Boolean
        Dim TableHeaderFrom As String
        Dim TableDetailFrom As String
        Dim TableHeaderSend As String
        Dim TableDetailSend As String
        Dim Campo As CLS_HeaderDetailImportFieldConfiguration
        Dim LastNumber As String = String.Empty
        Dim QueryHdrFrom As String = String.Empty
        Dim QueryHdrSendFields As String = String.Empty
        Dim QueryHdrInsert As String = String.Empty
        Dim QueryHdrInsertFields As String = String.Empty
        Dim QueryHdrUpdate As String = String.Empty
        Dim Index As Integer = 0

        Try
            ' Without any FieldConfig entries the method throws before resolving any table.
            TieneDatos = Not FieldConfig Is Nothing AndAlso FieldConfig.Count > 0

            If TieneDatos Then
                'Se obtienen las tablas a utilizar
                TableHeaderFrom = Functions.GetHeaderTableName(HeaderBook)
                TableDetailFrom = Functions.GetHeaderTableName(DetailBook)
                TableHeaderSend = Functions.GetHeaderTableName(ImportBook)
                TableDetailSend = Functions.GetDetailTableName(ImportBook)

                For Each Campo In FieldConfig
                    If Not Campo Is Nothing Then
                        ' ConfigType is compared after trimming and upper-casing, so case does not
                        ' matter, and entries with any other type are ignored.
                        If Campo.ConfigType.Trim.ToUpper = "HDRFLDSFROMBOOK" Then
                            ' Lists are comma-joined, with no comma before the first item. For
                            ' example, source fields A and B give "{A:string}, {B:string}".
                            QueryHdrFrom &= If(QueryHdrFrom.Trim = String.Empty, ("{" & Campo.SourceField & ":string}"), (", {" & Campo.SourceField & ":string}"))
                            QueryHdrSendFields &= If(QueryHdrSendFields.Trim = String.Empty, ("{" & Campo.TargetField & ":string}"), (", {" & Campo.TargetField & ":string}"))
                        End If

                        If Campo.ConfigType.Trim.ToUpper = "HDRINSERTVALUES" Then
                            QueryHdrInsert &= If(QueryHdrInsert.Trim = String.Empty, ("{" & Campo.SourceField & ":string}"), (", {" & Campo.SourceField & ":string}"))
                            QueryHdrInsertFields &= If(QueryHdrInsertFields.Trim = String.Empty, ("{" & Campo.TargetField & ":string}"), (", {" & Campo.TargetField & ":string}"))
                        End If

                        If Campo.ConfigType.Trim.ToUpper = "HDRUPDATEVALUES" Then
                            ' Join conditions are joined with AND. For example, TargetField X with
                            ' SourceField Y gives "<source detail>.X=<import header>.{Y:string}".
                            QueryHdrUpdate &= If(QueryHdrUpdate.Trim = String.Empty, (TableDetailFrom & "." & Campo.TargetField & "=" & TableHeaderSend & ".{" & Campo.SourceField & ":string}"), (" AND " & TableDetailFrom & "." & Campo.TargetField & "=" & TableHeaderSend & ".{" & Campo.SourceField & ":string}"))
                            ' The aliases are numbered in the order the HDRUPDATEVALUES entries
                            ' appear. Index advances only for that type, so two such entries
                            ' produce F0 and F1.
                            LastNumber &= If(LastNumber.Trim = String.Empty, ("{" & Campo.SourceField & ":string} AS F" & Index & " "), (", {" & Campo.SourceField & ":string} AS F" & Index & " "))
                            Index += 1
                        End If
                    End If
                Next

                ' The source detail Deleted=0 test is always appended. With no HDRUPDATEVALUES
                ' entries the join condition is just "(<source detail>.Deleted=0)".
                QueryHdrUpdate = "(" & If(QueryHdrUpdate.Trim = String.Empty, String.Empty, QueryHdrUpdate & " AND ") & TableDetailFrom & ".Deleted=0)"

                ' Only the source header table name is checked before the SQL is built.
                ' gUsuario.Login is read directly below, so a logged-in user is required.
                If Not TableHeaderFrom Is Nothing AndAlso TableHeaderFrom.Trim <> String.Empty Then

                    sql = "SELECT ISNULL(MAX(Id), 0) FROM HdrDetImport WHERE IdImportBook=" & ImportBook & ";"
                    Dim Existentes As Integer = SqlHelper.ExecuteScalar(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                    'Se actualizan los datos del libro completo
                    sql = IIf(TruncateTables, "TRUNCATE TABLE " & TableHeaderSend & ";" & vbCrLf & "TRUNCATE TABLE " & TableDetailSend & ";", String.Empty) & vbCrLf & _
                          "SELECT S.*" & If(LastNumber.Trim = String.Empty, String.Empty, ", " & LastNumber) & " INTO #Origen FROM (SELECT " & QueryHdrFrom & " FROM " & TableHeaderFrom & ") AS S" & vbCrLf & _
                          "-- ENCABEZADO" & vbCrLf & _
                          "INSERT INTO " & TableHeaderSend & " (IdImportBook, Usuario, " & QueryHdrSendFields & ")" & vbCrLf & _
                          "SELECT " & ImportBook & ", '" & Replace([GLOBAL].gUsuario.Login, "'", "''") & "', " & QueryHdrFrom & " FROM #Origen" & vbCrLf & _
                          "SELECT @@ROWCOUNT AS Registros, " & ImportBook & ";" & vbCrLf

                    ' The detail insert is added only when HDRINSERTVALUES entries exist. It joins
                    ' source detail rows to import headers through QueryHdrUpdate and keeps only
                    ' non-deleted headers with Usuario set. Each copied row takes the header's Id,
                    ' IdImportBook and FechaRegistro. Earlier in the batch, TruncateTables empties
                    ' both import tables, the source header columns are staged into #Origen, and
                    ' the header insert adds ImportBook and the current login.
                    sql &= IIf(QueryHdrInsert.Trim <> String.Empty, "INSERT INTO " & TableDetailSend & " (IdHeader, IdImportBook, FechaRegistro, Usuario, " & QueryHdrInsertFields & ")" & vbCrLf & "SELECT " & TableHeaderSend & ".Id, " & TableHeaderSend & ".IdImportBook, " & TableHeaderSend & ".FechaRegistro, '" & Replace([GLOBAL].gUsuario.Login, "'", "''") & "', " & QueryHdrInsert & " FROM " & TableDetailFrom & " INNER JOIN " & TableHeaderSend & " ON " & QueryHdrUpdate & " WHERE " & TableHeaderSend & ".Deleted=0 AND " & TableHeaderSend & ".Usuario IS NOT NULL;", String.Empty) & vbCrLf & "DROP TABLE #Origen"

                    ' Wrapping the batch in BEGIN/COMMIT makes the truncates and inserts a single
                    ' transaction.
                    sql = "BEGIN TRANSACTION; " & sql & ";" & vbCrLf & "COMMIT TRANSACTION;"

                    ' The full SQL text is logged through push_bitacora_ with code 99 before it
                    ' runs.
                    Funciones.push_bitacora_([GLOBAL].gUsuario, sql, 99)

                    Dim Affected As Integer = SqlHelper.ExecuteNonQuery(sql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                    Return Affected
                Else
                    Throw New Exception("No se encuentra la configuracion de tablas a utilizar!")
                End If
            Else
                Throw New Exception("No se cuenta con la configuracion necesaria para actualizar el libro completo.")
            End If
        Catch ex As Exception
            Console.WriteLine("DeleteBook, " & ex.Message)
            Throw ex
        End Try
    End Function
#End Region

#Region "METODOS EXTRA"

    ''' <summary>
    ''' Works as query-by-example. Each of DetailBook, HeaderBook, Id and ImportBook is compared
    ''' against a freshly constructed instance, and only values that differ become
    ''' ISNULL(column,0)=value conditions joined by AND. For example, criteria with only
    ''' ImportBook=7 give " WHERE  ISNULL(IdImportBook,0)=7 ". Each matching Id is then loaded
    ''' through the Id constructor, one query per result. When nothing matches, the method returns
    ''' Nothing rather than an empty list.
    ''' </summary>
    Public Shared Function FindBy(ImportCfg As CLS_HEADERDETAIL_IMPORT) As List(Of CLS_HEADERDETAIL_IMPORT)
        Dim sqlWhere As String = String.Empty
        Dim QueryWhere As String
        Dim dt As DataTable
        Dim TableHeaderName As String

        Dim Coleccion As List(Of CLS_HEADERDETAIL_IMPORT) = Nothing
        Dim Columns As List(Of CLS_HEADERDETAIL_IMPORT)
        Dim row As DataRow

        Try
            If Not ImportCfg Is Nothing Then
                Dim Columna As New CLS_HEADERDETAIL_IMPORT
                With Columna
                    ' Inside the nested With, dot-prefixed members refer to ImportCfg, while the
                    ' baseline is referenced by its name Columna.
                    With ImportCfg
                        If .DetailBook <> Columna.DetailBook Then
                            If sqlWhere.Trim = String.Empty Then
                                sqlWhere &= " ISNULL(IdDetailBook,0)=" & .DetailBook
                            Else
                                sqlWhere &= " AND ISNULL(IdDetailBook,0)=" & .DetailBook
                            End If
                        End If

                        If .HeaderBook <> Columna.HeaderBook Then
                            If sqlWhere.Trim = String.Empty Then
                                sqlWhere &= " ISNULL(IdHeaderBook,0)=" & .HeaderBook
                            Else
                                sqlWhere &= " AND ISNULL(IdHeaderBook,0)=" & .HeaderBook
                            End If
                        End If

                        If .Id <> Columna.Id Then
                            If sqlWhere.Trim = String.Empty Then
                                sqlWhere &= " ISNULL(Id,0)=" & .Id
                            Else
                                sqlWhere &= " AND ISNULL(Id,0)=" & .Id
                            End If
                        End If

                        If .ImportBook <> Columna.ImportBook Then
                            If sqlWhere.Trim = String.Empty Then
                                sqlWhere &= " ISNULL(IdImportBook,0)=" & .ImportBook
                            Else
                                sqlWhere &= " AND ISNULL(IdImportBook,0)=" & .ImportBook
                            End If
                        End If
                    End With
                End With

                ' With no differing criteria there is no WHERE clause and every header row is
                ' selected. This query has no Deleted filter, but GetConfig skips deleted headers,
                ' so those instances load with default values.
                sqlWhere = IIf(sqlWhere.Trim = String.Empty, "", " WHERE " & sqlWhere & " ")


                TableHeaderName = Functions.GetHeaderTableName(BookName)
                If Not TableHeaderName Is Nothing AndAlso TableHeaderName.Trim <> String.Empty Then
                    QueryWhere = "SELECT Id FROM " & TableHeaderName & sqlWhere
                    dt = SqlHelper.ExecuteDatatable(QueryWhere, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        Columns = New List(Of CLS_HEADERDETAIL_IMPORT)

                        For Each row In dt.Rows
                            If Not IsDBNull(row.Item("Id")) Then
                                ' The DataRow value is passed as the constructor's Integer Id.
                                Columns.Add(New CLS_HEADERDETAIL_IMPORT(row.Item("Id")))
                            End If
                        Next

                        Coleccion = Columns
                    End If
                Else
                    Throw New Exception("No se tiene una sintaxis definida para recuperar los datos.")
                End If

            Else
                ' Passing Nothing as criteria is rejected before any query runs.
                Throw New Exception("Para poder filtrar necesita proporcionar un criterio.")
            End If

        Catch ex As Exception
            Console.WriteLine("FindBy, " & ex.Message)
            Throw ex
        End Try

        Return Coleccion
    End Function

    ''' <summary>
    ''' Returns every column of the non-deleted rows in the header table resolved from BookName.
    ''' When that table is not configured, it shows a Windows Forms message box and returns Nothing
    ''' without throwing.
    ''' </summary>
    Public Shared Function GetSimpleReportTable() As DataTable
        Dim Tienebase As Boolean
        Dim Base As String
        Dim TableName As String
        Dim Tabla As DataTable = Nothing

        Try
            Base = Functions.GetHeaderTableName(BookName)

            Tienebase = Not Base Is Nothing AndAlso Base.Trim <> String.Empty
            If Tienebase Then
                TableName = "SELECT * FROM " & Base & " WHERE Deleted=0"
                Tabla = SqlHelper.ExecuteDatatable(TableName, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                MessageBox.Show("No se ha configurado el libro para este elemento del sistema!")
            End If
        Catch ex As Exception
            ' Only query failures reach this handler; they are logged and rethrown.
            Console.WriteLine("msgSimpleReport, " & ex.Message)
            Throw ex
        End Try

        Return Tabla
    End Function
#End Region
End Class
End Namespace
