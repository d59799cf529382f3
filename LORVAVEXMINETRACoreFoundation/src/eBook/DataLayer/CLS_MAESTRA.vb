Imports System.Runtime.CompilerServices

Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Holds the DDL column lists for document header and detail tables and the methods that build
    ''' those tables from the catalogos.dbo.dic_datos column dictionary, register them in
    ''' dbo.eBOOK_AREAS, and look up, rename, re-key or restore them by book id or book name. Every
    ''' public method catches any exception, writes a Spanish message with the inner text to the
    ''' console and throws a new plain Exception carrying it, so callers see only the message and
    ''' never the first exception's type.
    ''' </summary>
    Public Class CLS_MAESTRA

#Region " ENCABEZADO DE LOS DOCUMENTOS "

        ''' <summary>
        ''' Fixed column list for every header table, spliced verbatim into CREATE TABLE. CVE_ENC is
        ''' the identity key, and IdReg, DeletedAt and ConsecNumber are computed aliases of CVE_ENC,
        ''' FHA_BAJA and NUM_DOC. CLS_deleted is 0 only when Deleted = 0 and FHA_BAJA is NULL: a row
        ''' with Deleted = 0 but a FHA_BAJA date still reads as 1. The string ends without a comma,
        ''' so callers must add one before appending dictionary-driven columns.
        ''' </summary>
        Public Const sqlEncCreateFields As String = _
        "CVE_ENC numeric(9) IDENTITY PRIMARY KEY, " _
        & "CVE_BLOQ numeric(9), " _
        & "NUM_DOC numeric(9), " _
        & "FHA_ALTA datetime DEFAULT (getdate()), " _
        & "FHA_CAMBIO datetime, " _
        & "USUARIO nvarchar(50), " _
        & "ULTIMOUSR nvarchar(50), " _
        & "ACTUALIZADO bit, " _
        & "NUMDOCPADRE numeric(9) DEFAULT (0), " _
        & "BLQPADRE numeric(9) DEFAULT (0), " _
        & "CONT_ENC int DEFAULT (1), " _
        & "ELIMINADO bit DEFAULT (0), " _
        & "FHA_BAJA datetime, " _
        & "USR_BAJA nvarchar(50), " _
        & "IdReg AS (CVE_ENC), " _
        & "Deleted bit DEFAULT (0), " _
        & "DeletedAt AS (FHA_BAJA), " _
        & "CLS_deleted AS (CASE WHEN Deleted = 0 AND FHA_BAJA IS NULL THEN 0 ELSE 1 END), " _
        & "ConsecNumber AS (NUM_DOC) "
#End Region


#Region " DETALLES DE LOS DOCUMENTOS "

        ''' <summary>
        ''' Fixed column list for every detail table, with idDet as identity key and CVE_ENC,
        ''' NUM_DOC and CONT_ENC to tie a detail row to its header. Unlike the header list it has no
        ''' computed columns and ends at FHA_BAJA with no trailing comma or space.
        ''' </summary>
        Public Const sqlDetCreateFields As String = _
        "idDet numeric(9) IDENTITY PRIMARY KEY, " _
        & "CVE_BLOQ numeric(9), " _
        & "CVE_ENC numeric(9), " _
        & "NUM_DOC numeric(9), " _
        & "FHA_ALTA datetime DEFAULT (getdate()), " _
        & "FHA_CAMBIO datetime, " _
        & "ACTUALIZADO bit, " _
        & "USUARIO char(20), " _
        & "CONT_DET int DEFAULT (1), " _
        & "CONT_ENC int DEFAULT (1), " _
        & "FHA_BAJA datetime"
#End Region

        ''' <summary>
        ''' Copies the system connection string only when the global configuration exists and its
        ''' string is non-empty; otherwise ConnectionString stays Nothing until the caller sets it.
        ''' </summary>
        Public Sub New()
            If Not [GLOBAL].CONFIG Is Nothing AndAlso _
                Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Connection used by every query below; only GetHeaderTableName(String) falls back to the
        ''' global system connection string when this is empty.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Doubles each single quote so the value can sit inside a '...' SQL literal, e.g. O'Neil
        ''' becomes O''Neil; Nothing is passed through as Nothing.
        ''' </summary>
        Private Shared Function SqlText(ByVal Value As String) As String
            If Value Is Nothing Then Return Nothing
            Return Value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Splits a possibly schema-qualified name on dots, trims each part, doubles any closing
        ''' bracket and wraps the part in brackets. For example, "dbo.my]tab" becomes
        ''' "[dbo].[my]]tab]". A dot inside a name is always treated as a separator.
        ''' </summary>
        Private Shared Function SqlName(ByVal Value As String) As String
            If Value Is Nothing Then Return Nothing
            Dim Parts As String() = Value.Split("."c)
            For i As Integer = 0 To Parts.Length - 1
                Parts(i) = "[" & Parts(i).Trim().Replace("]", "]]") & "]"
            Next
            Return String.Join(".", Parts)
        End Function

        ''' <summary>
        ''' Builds a header table whose columns are the fixed sqlEncCreateFields plus columns
        ''' described in dic_datos for cve_doc, then records TableName in dbo.eBOOK_AREAS. When
        ''' cve_doc has no dictionary rows, the rows with id_ref 200 and nom_tabla 'Dic_datos' are
        ''' used instead. When it has rows, any column whose name also appears in that id_ref 200
        ''' set is left out.
        ''' </summary>
        Public Function CreateTabEnc(ByVal TableName As String, cve_doc As Integer) As Integer
            Try

                ' A missing name is rejected before any database call; the throw is caught below
                ' and rewrapped with the header-creation message.
                If String.IsNullOrEmpty(TableName) Then
                    Throw New Exception("El Nombre de la Tabla es Requerido")
                End If

                ' Only positive cve_doc values get a table; zero or negative reaches the Else
                ' throw and nothing is created or registered.
                If cve_doc > 0 Then
                    ' cve_doc is concatenated both as the numeric id_ref and as the text of
                    ' nom_tabla, so a dictionary entry is found only when its nom_tabla holds the
                    ' same number as text, e.g. id_ref 57 with nom_tabla '57'.
                    Dim Sql As String = "if not exists(select top 1 tipo_col from catalogos.dbo.dic_datos where id_ref = " & cve_doc & " and nom_tabla = '" & cve_doc & "') " _
                                    & "begin " _
                                        & "select " _
                                            & "nom_col, " _
                                            & "tipo_col, " _
                                            & "tamano, " _
                                            & "id_ref, " _
                                            & "nom_tabla " _
                                        & "from catalogos.dbo.dic_datos " _
                                        & "where id_ref = 200 and nom_tabla = 'Dic_datos' " _
                                    & "end " _
                                    & "else " _
                                        & "select " _
                                            & "nom_col, " _
                                            & "tipo_col, " _
                                            & "tamano, " _
                                            & "id_ref, " _
                                            & "nom_tabla " _
                                        & "from catalogos.dbo.dic_datos i1 " _
                                        & "where " _
                                        & "(id_ref = " & cve_doc & " and nom_tabla =  '" & cve_doc & "') " _
                                        & "and not exists(select 1 from catalogos.dbo.dic_datos i2 where " _
                                            & "i2.nom_col = i1.nom_col and " _
                                            & "i2.id_ref = 200 and i2.nom_tabla = 'Dic_Datos')"


                    Dim oDatatable As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
                    Dim oRow As DataRow

                    Dim sqlFields As String = String.Empty
                    ' A Nothing or empty result leaves sqlFields empty, and the table then gets
                    ' only the fixed header columns.
                    If (Not oDatatable Is Nothing AndAlso oDatatable.Rows.Count > 0) Then
                        For Each oRow In oDatatable.Rows
                            ' Type codes are trimmed and upper-cased before matching, so " n" and
                            ' "N" both map to numeric.
                            Select Case oRow("tipo_col").ToString.Trim.ToUpper
                                Case "N"
                                    ' IIf evaluates both formatted branches, but only the first
                                    ' column is written without a leading comma. For example, rows
                                    ' A (N) then B (I) build "A numeric,B int".
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} numeric", oRow("nom_col").ToString.Trim), _
                                                     String.Format(",{0} numeric", oRow("nom_col").ToString.Trim))

                                Case "C", "V"
                                    ' C and V both become fixed char, with tamano capped at 4000:
                                    ' a size of 6000 yields char(4000) and 30 yields char(30). The
                                    ' comparison on the raw field object relies on late binding.
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} char({1})", oRow("nom_col").ToString.Trim, If(oRow("tamano") > 4000, "4000", oRow("tamano").ToString.Trim)), _
                                                     String.Format(",{0} char({1})", oRow("nom_col").ToString.Trim, If(oRow("tamano") > 4000, "4000", oRow("tamano").ToString.Trim)))

                                Case "I"
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} int", oRow("nom_col").ToString.Trim), _
                                                     String.Format(",{0} int", oRow("nom_col").ToString.Trim))

                                Case "D"
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} datetime", oRow("nom_col").ToString.Trim), _
                                                     String.Format(",{0} datetime", oRow("nom_col").ToString.Trim))

                                Case "R"
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} float", oRow("nom_col").ToString.Trim), _
                                                     String.Format(",{0} float", oRow("nom_col").ToString.Trim))
                                ' Any other type code adds no column, so that dictionary entry is
                                ' silently dropped from the table.
                                Case Else

                            End Select
                        Next
                    End If

                    ' A comma is placed before the dictionary columns only when there are some.
                    ' The result looks like "CREATE TABLE [X] (CVE_ENC … ConsecNumber AS (NUM_DOC)
                    ' ,A numeric)".
                    Sql = String.Format("CREATE TABLE {0} ({1} {2})", SqlName(TableName), sqlEncCreateFields, IIf(sqlFields.Trim <> String.Empty, "," & sqlFields, String.Empty))
                    ' Whatever scalar SqlHelper returns for the CREATE TABLE batch is what this
                    ' method hands back to the caller.
                    Dim Entidad_id As Int32 = SqlHelper.ExecuteScalar(Sql, ConnectionString)

                    ' Registration runs only after CREATE TABLE succeeds, so a failed create
                    ' leaves no entry. The insert is positional with one value, and
                    ' GetBookIdbyTableName later finds the id by matching the area column against
                    ' a table name.
                    Sql = String.Format("insert into dbo.eBOOK_AREAS values ('{0}')", SqlText(TableName))
                    SqlHelper.ExecuteNonQuery(Sql, Me.ConnectionString)

                    Return Entidad_id
                Else
                    Throw New Exception("Solo se CREAN TABLAS en la base de Documentos Capturados")
                End If

            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Encabezados del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Crea la tabla de Libros, solo los campos FIJOS.
        ''' </summary>
        ''' <param name="BookId">Id del Libro</param>
        Public Function CreateBookTablesOnlyFixedFields(ByVal BookId As Integer) As Boolean
            ' Recreates both tables of a book with only their fixed columns, detail first and then
            ' header. If the detail step throws, the header table is left untouched.
            Try
                Dim Sql As String

                ' Convert.ToString turns a missing or DBNull name into an empty string, which is
                ' then bracketed as the table name.
                Sql = String.Format("select nombre from ebook_documentos_capturados_details where id = {0}", BookId)
                Dim EntidadDetailId As String = Convert.ToString(Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(Sql, Me.ConnectionString))

                ' DROP and CREATE run as one batch, so every existing row and every
                ' dictionary-driven column of the detail table is discarded.
                Sql = String.Format("drop table {0}; CREATE TABLE {0} ({1})", SqlName(EntidadDetailId), sqlDetCreateFields)
                Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(Sql, Me.ConnectionString)


                Sql = String.Format("select nombre from ebook_documentos_capturados_enc where id = {0}", BookId)
                Dim EntidadEncId As String = Convert.ToString(Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(Sql, Me.ConnectionString))

                ' Same drop-and-recreate for the header table, using the name stored in
                ' ebook_documentos_capturados_enc for the same id.
                Sql = String.Format("drop table {0}; CREATE TABLE {0} ({1})", SqlName(EntidadEncId), sqlEncCreateFields)
                Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(Sql, Me.ConnectionString)

                ' Success is always reported as True; any failure surfaces as an exception, never
                ' as False.
                Return True

            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  {0} del Libro, Proceso de Borrar Tablas. => {1}", BookId, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Detail-table counterpart of CreateTabEnc. It uses the fixed sqlDetCreateFields and falls
        ''' back to the dic_datos rows with id_ref 201, excluding those columns when cve_doc has its
        ''' own entries. Sql and sqlFields are declared outside the Try, and the CREATE TABLE runs
        ''' after the If block, which a non-positive cve_doc never reaches because the Else throws.
        ''' </summary>
        Public Function CreateTabDet(ByVal TableName As String, cve_doc As Integer) As Integer
            Dim Sql As String = String.Empty
            Dim sqlFields As String = String.Empty
            Try

                If String.IsNullOrEmpty(TableName) Then
                    Throw New Exception("El Nombre de la Tabla es Requerido")
                End If
                If cve_doc > 0 Then
                    Sql = "if not exists(select top 1 tipo_col from catalogos.dbo.dic_datos where id_ref = " & cve_doc & " and nom_tabla = '" & cve_doc & "') " _
                                    & "begin " _
                                        & "select " _
                                            & "nom_col, " _
                                            & "tipo_col, " _
                                            & "tamano, " _
                                            & "id_ref, " _
                                            & "nom_tabla " _
                                        & "from catalogos.dbo.dic_datos " _
                                        & "where id_ref = 201 and nom_tabla = 'Dic_datos' " _
                                    & "end " _
                                    & "else " _
                                        & "select " _
                                            & "nom_col, " _
                                            & "tipo_col, " _
                                            & "tamano, " _
                                            & "id_ref, " _
                                            & "nom_tabla " _
                                        & "from catalogos.dbo.dic_datos i1 " _
                                        & "where " _
                                        & "(id_ref = " & cve_doc & " and nom_tabla =  '" & cve_doc & "') " _
                                        & "and not exists(select 1 from catalogos.dbo.dic_datos i2 where " _
                                            & "i2.nom_col = i1.nom_col and " _
                                            & "i2.id_ref = 201 and i2.nom_tabla = 'Dic_Datos')"


                    Dim oDatatable As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
                    Dim oRow As DataRow
                    If (Not oDatatable Is Nothing AndAlso oDatatable.Rows.Count > 0) Then
                        For Each oRow In oDatatable.Rows
                            Select Case oRow("tipo_col").ToString.Trim.ToUpper
                                Case "N"
                                    ' The later columns are joined with plain concatenation rather
                                    ' than String.Format, but the text produced is the same as in
                                    ' CreateTabEnc.
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} numeric", oRow("nom_col").ToString.Trim), _
                                                     "," & oRow("nom_col").ToString.Trim & " numeric")

                                Case "C", "V"
                                    ' The same 4000 cap applies here: a tamano of 8000 gives
                                    ' char(4000).
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} char({1})", oRow("nom_col").ToString.Trim, If(oRow("tamano") > 4000, "4000", oRow("tamano").ToString.Trim)), _
                                                     "," & oRow("nom_col").ToString.Trim & " char(" & If(oRow("tamano") > 4000, "4000", oRow("tamano").ToString.Trim) & ")")

                                Case "I"
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} int", oRow("nom_col").ToString.Trim), _
                                                     "," & oRow("nom_col").ToString.Trim & " int")

                                Case "D"
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} datetime", oRow("nom_col").ToString.Trim), _
                                                     "," & oRow("nom_col").ToString.Trim & " datetime")

                                Case "R"
                                    sqlFields &= IIf(sqlFields.Trim = String.Empty, _
                                                     String.Format("{0} float", oRow("nom_col").ToString.Trim), _
                                                     "," & oRow("nom_col").ToString.Trim & " float")
                                ' Unknown type codes are skipped here too.
                                Case Else

                            End Select
                        Next
                    End If
                Else
                    Throw New Exception("Solo se CREAN TABLAS en la base de Documentos Capturados")
                End If

                ' Same splice as the header case: a comma is added only when dictionary columns
                ' exist.
                Sql = String.Format("CREATE TABLE {0} ({1} {2})", SqlName(TableName), sqlDetCreateFields, IIf(sqlFields.Trim <> String.Empty, "," & sqlFields, String.Empty))
                Dim tableId As Int32 = SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)

                ' The detail table is registered under its own name in dbo.eBOOK_AREAS, just like
                ' header tables.
                Sql = String.Format("insert into dbo.eBOOK_AREAS values ('{0}')", SqlText(TableName))
                SqlHelper.ExecuteNonQuery(Sql, Me.ConnectionString)

                Return tableId

            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Detalles del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns the id_nombres stored for the area equal to TableName, assigning the scalar to
        ''' an Integer through late binding. An empty name throws before any query runs.
        ''' </summary>
        Public Function GetBookIdbyTableName(TableName As String) As Integer
            Try
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim sql As String = String.Format("select id_nombres from dbo.ebook_areas where area = '{0}'", SqlText(TableName))
                    Dim entidadid As Integer = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
                    Return entidadid
                Else
                    Throw New Exception("El Nombre de la Tabla no tiene datos.")
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible recuperar el Id del libro o documento capturado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Function

        ''' <summary>
        ''' Resolves a book name, matched against nom_tabla, to the physical header table name
        ''' stored in nombre. This is the only lookup that switches to the global system connection
        ''' when ConnectionString is empty.
        ''' </summary>
        Public Function GetHeaderTableName(ByVal BookName As String) As String
            Dim TableResul As String = String.Empty

            Try
                If Not String.IsNullOrEmpty(BookName) Then
                    Dim sql As String = String.Format("select i1.nombre from dbo.ebook_documentos_capturados_enc i1 where i1.nom_tabla = '{0}'", SqlText(BookName))

                    If Not String.IsNullOrEmpty(Me.ConnectionString) Then
                        TableResul = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
                    Else
                        TableResul = SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString)
                    End If
                Else
                    Throw New Exception("El Nombre del Libro es Requerido")
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Encabezados del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            Return TableResul
        End Function


        ''' <summary>
        ''' Same lookup as the single-argument overload, but the query runs through the supplied
        ''' transaction object, so it shares that transaction's connection. There is no
        ''' connection-string fallback, and a Nothing transaction ends in the wrapped exception.
        ''' </summary>
        Public Function GetHeaderTableName(ByVal BookName As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As String
            Dim TableResul As String = String.Empty

            Try
                If Not String.IsNullOrEmpty(BookName) Then
                    Dim sql As String = String.Format("select nombre from dbo.ebook_documentos_capturados_enc where nom_tabla = '{0}'", SqlText(BookName))

                    TableResul = Transaction.ExecuteScalar(sql)
                Else
                    Throw New Exception("El Nombre del Libro es Requerido")
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Encabezados del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            Return TableResul
        End Function


        ''' <summary>
        ''' Looks up the header table name by catalog id; BookId is not range-checked, so an id with
        ''' no row gets whatever scalar SqlHelper returns for an empty result.
        ''' </summary>
        Public Function GetHeaderTableName(ByVal BookId As Int32) As String

            Try
                Dim Sql As String = String.Format("select nombre from ebook_documentos_capturados_enc where id = {0}", BookId)
                Dim BookName As String = SqlHelper.ExecuteScalar(Sql, ConnectionString)

                Return BookName
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Encabezados del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Function

        ''' <summary>
        ''' Detail counterpart of GetHeaderTableName(String), matching nom_tabla in
        ''' ebook_documentos_capturados_details and always using ConnectionString.
        ''' </summary>
        Public Function GetDetailTableName(ByVal BookName As String) As String
            Dim TableResul As String

            Try
                If Not String.IsNullOrEmpty(BookName) Then
                    Dim sql As String = String.Format("select i1.nombre from dbo.ebook_documentos_capturados_details i1 where i1.nom_tabla = '{0}'", SqlText(BookName))

                    TableResul = SqlHelper.ExecuteScalar(sql, ConnectionString)
                Else
                    Throw New Exception("El Nombre del Libro es Requerido")
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Encabezados del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            Return TableResul
        End Function


        ''' <summary>
        ''' Detail counterpart of GetHeaderTableName(Int32), keyed on the details catalog id.
        ''' </summary>
        Public Function GetDetailTableName(ByVal BookId As Int32) As String

            Try
                Dim Sql As String = String.Format("select nombre from ebook_documentos_capturados_details where id = {0}", BookId)
                Dim BookName As String = SqlHelper.ExecuteScalar(Sql, ConnectionString)

                Return BookName
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible crear la tabla  de Encabezados del Libro, Proceso de autocreado. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Function

        ''' <summary>
        ''' Resolves the current header table by id and renames it with SQL Server's sp_rename. A
        ''' blank or missing current name returns False without touching the database. Only the
        ''' table itself is renamed by this call, and NewBookName is not checked before use.
        ''' </summary>
        Public Function ChangeBookHeaderTableName(ByVal BookId As Integer, ByVal NewBookName As String) As Boolean
            Try

                Dim oCurrentHeaderName As String = GetHeaderTableName(BookId)

                If Not String.IsNullOrWhiteSpace(oCurrentHeaderName) Then
                    Dim sql As String = String.Empty
                    Dim sqlExec As String

                    ' Both names are quote-escaped and passed as string literals, so sp_rename
                    ' receives them as given, without brackets.
                    sqlExec = String.Format("exec sp_rename '{0}', '{1}'", SqlText(oCurrentHeaderName), SqlText(NewBookName))
                    sql += sqlExec

                    SqlHelper.ExecuteNonQuery(sql, ConnectionString)

                    Return True
                Else
                    Return False

                End If
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible cambiar el nombre de la tabla  del Libro (System Name). => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Same rename, but the current header table is found by book name through
        ''' GetHeaderTableName(String), which can fall back to the system connection while the
        ''' rename itself uses ConnectionString.
        ''' </summary>
        Public Function ChangeBookHeaderTableName(ByVal BookName As String, ByVal NewBookName As String) As Boolean
            Try

                Dim oCurrentHeaderName As String = GetHeaderTableName(BookName)

                If Not String.IsNullOrWhiteSpace(oCurrentHeaderName) Then
                    Dim sql As String = String.Empty
                    Dim sqlExec As String

                    sqlExec = String.Format("exec sp_rename '{0}', '{1}'", SqlText(oCurrentHeaderName), SqlText(NewBookName))
                    sql += sqlExec

                    SqlHelper.ExecuteNonQuery(sql, ConnectionString)

                    Return True
                Else
                    Return False

                End If
            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible cambiar el nombre de la tabla  del Libro (Name). => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Requires a non-blank book name and a positive new id. It collects every user table whose
        ''' name contains "enc" and passes that list, in three forms, with the book name and new id
        ''' to dbo.usp_Change_BookId. The procedure's scalar result is converted to the Boolean
        ''' returned.
        ''' </summary>
        Public Function ChangeBookId(BookName As String, NewBookId As Integer) As Boolean
            Dim RESULT As Boolean = False
            Dim TABLEENC As String

            Try

                ' Se valida si el Nombre de libro es NULO
                If BookName Is Nothing OrElse String.IsNullOrEmpty(BookName.ToString.Trim) Then
                    Throw New Exception("Es Necesario el Nombre del Libro o Documento a cambiar de Id")
                End If

                If NewBookId <= 0 Then
                    Throw New Exception("Es Necesario el Nuevo Id del Libro o Documento.")
                End If

                TABLEENC = String.Empty
                Dim campos As String = String.Empty

                Dim Row As DataRow
                Dim SQL As String
                ' sysobjects with type 'U' lists user tables, and the LIKE pattern picks every
                ' such name containing "enc", not just header tables of this book.
                SQL = "select name from sysobjects where type = 'U' and xtype = 'U' and name like '%enc%'"
                Dim Table As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                For Each Row In Table.Rows
                    ' Rows equal to the literal "DBO.EBOOK_CAMPOS" are skipped, and every other
                    ' name goes into both lists.
                    If Row(0) <> "DBO.EBOOK_CAMPOS" Then
                        If Not String.IsNullOrEmpty(TABLEENC) Then TABLEENC &= ","
                        TABLEENC &= Row(0).ToString
                        If Not String.IsNullOrEmpty(campos) Then campos &= ","
                        ' For tables A_enc and B_enc, TABLEENC becomes "A_enc,B_enc" and campos
                        ' becomes "'A_enc','B_enc'".
                        campos &= String.Format("'{0}'", Row(0).ToString)
                    End If
                Next

                SQL = String.Empty

                ' The second argument doubles the quotes inside campos, so the procedure receives
                ' 'A_enc','B_enc' with its quotes intact. The third argument strips them, giving
                ' A_enc,B_enc, and only the book name passes through SqlText.
                SQL = String.Format("exec dbo.usp_Change_BookId '{0}', '{1}', '{2}', '{3}', '{4}'", TABLEENC, campos.Replace("'", "''"), campos.Replace("'", ""), SqlText(BookName.ToString), NewBookId.ToString)

                ' The scalar is converted to Boolean through late binding. If the call throws, the
                ' Catch rethrows, so the initial False is returned only when no exception occurs.
                RESULT = SqlHelper.ExecuteScalar(SQL, ConnectionString)

            Catch ex As Exception
                Dim Message As String = String.Format("No fue posible cambiar el Id y el baketid. Proceso de Cambio de Id. => {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            Return RESULT
        End Function


        ''' <summary>
        ''' Looks up both the header and detail table names for the book, then asks
        ''' dbo.usp_Restore_table_Name to rename them for NewNameId. It returns False without
        ''' calling the procedure when the header name is empty, NewNameId is not positive, or the
        ''' header is already named with that id. Unlike the other methods, its Catch does not write
        ''' to the console.
        ''' </summary>
        Public Function RestoreBookHeaderTableName(ByVal BookName As String, ByVal NewNameId As Int32) As Boolean
            Dim Result As Boolean = False
            Try

                Dim oCurrentHeaderName As String = Me.GetHeaderTableName(BookName)
                ' The detail name is fetched but never checked for emptiness, so a missing detail
                ' entry is still passed on to the procedure.
                Dim oCurrentDetailName As String = Me.GetDetailTableName(BookName)

                If oCurrentHeaderName Is Nothing OrElse String.IsNullOrEmpty(oCurrentHeaderName) Then
                    Result = False

                ElseIf NewNameId <= 0 Then
                    Result = False

                ElseIf oCurrentHeaderName = String.Format("{0}", NewNameId) Then
                    Result = False

                Else
                    ' Both names are quote-escaped, and the id is formatted as a quoted string
                    ' argument.
                    Dim sql As String = String.Format("exec dbo.usp_Restore_table_Name '{0}', '{1}', '{2}'", SqlText(oCurrentHeaderName), SqlText(oCurrentDetailName), NewNameId)

                    Result = SqlHelper.ExecuteScalar(sql, ConnectionString)

                End If
            Catch ex As Exception
                Throw New Exception(String.Format("No fue posible restablecer el Id del Libro => {0}", ex.Message))
            End Try

            Return Result
        End Function

    End Class

End Namespace
