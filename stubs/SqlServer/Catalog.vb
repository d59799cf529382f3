' SQL Server stand-in: databases, the object registry kept beside each MariaDB database, and the
' SQL Server catalog views (sys.*, INFORMATION_SCHEMA.*, sysobjects) written as MariaDB derived tables.
'
' Names: a SQL Server database is a MariaDB database of the same name (lower case, as
' lower_case_table_names=1 keeps it). Schema dbo maps to the database itself; a table or view of any
' other schema S is the MariaDB table "S$name". Each database holds a table _tds_objects with the
' original spelling of names, the T-SQL text of procedures, functions and views, named default
' constraints and extended properties. Column comments "tsql:<type>" keep each column's declared type.
Imports System.Collections.Concurrent
Imports MySqlConnector

''' <summary>
''' Makes MariaDB look like SQL Server: each SQL Server database is a MariaDB database, and catalog
''' queries are answered with MariaDB SQL text. Initialize must run first, because it creates the
''' system databases and the master._tds_* functions that every derived table built by View calls.
''' The registry table in each database holds original name spellings and T-SQL definitions. RegPut
''' and RegDelete write it, and RegFind and the views read it. EnsureRegistry remembers for the
''' whole process which registries already exist. Columns keeps each table's column types in a
''' shared cache until InvalidateColumns or Forget clears it.
''' </summary>
Public Module Catalog
    Public Const Registry As String = "_tds_objects"
    Private ReadOnly _registryReady As New ConcurrentDictionary(Of String, Boolean)
    Private ReadOnly _columns As New ConcurrentDictionary(Of String, Dictionary(Of String, ColumnInfo))
    Public SqlMode As String = "ANSI_QUOTES,NO_ENGINE_SUBSTITUTION,PIPES_AS_CONCAT,NO_AUTO_VALUE_ON_ZERO"

    Public Class ColumnInfo
        Public Name As String
        Public Type As SqlType
        Public IsIdentity As Boolean
        Public IsComputed As Boolean
    End Class

    Public Function MariaName(name As String) As String
        Return name.ToLowerInvariant()
    End Function

    Public Function Q(name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function

    Public Function Lit(value As String) As String
        If value Is Nothing Then Return "NULL"
        Return "'" & value.Replace("\", "\\").Replace("'", "''") & "'"
    End Function

    ''' <summary>The MariaDB table name of schema.name (dbo and no schema: the name itself).</summary>
    Public Function TableName(schema As String, name As String) As String
        If String.IsNullOrEmpty(schema) OrElse schema.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then Return name
        Return schema & "$" & name
    End Function

    Public Sub PrepareConnection(c As MySqlConnection)
        Using cmd As New MySqlCommand($"SET NAMES utf8mb4 COLLATE utf8mb4_general_ci, SESSION sql_mode='{SqlMode}', SESSION div_precision_increment=6", c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub Exec(c As MySqlConnection, sql As String, ParamArray args As Object())
        Using cmd As New MySqlCommand(sql, c)
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@a" & i, If(args(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Scalar(c As MySqlConnection, sql As String, ParamArray args As Object()) As Object
        Using cmd As New MySqlCommand(sql, c)
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@a" & i, If(args(i), DBNull.Value))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Creates master, tempdb, model and msdb and the helper functions the catalog views use.</summary>
    Public Sub Initialize()
        Using c As New MySqlConnection(Program.MariaDbConnection)
            c.Open()
            PrepareConnection(c)
            For Each d In {"master", "tempdb", "model", "msdb"}
                Exec(c, $"CREATE DATABASE IF NOT EXISTS {Q(d)}")
                EnsureRegistry(c, d)
            Next
            Exec(c, "CREATE TABLE IF NOT EXISTS msdb.`backupset` (backup_set_id INT AUTO_INCREMENT PRIMARY KEY, database_name VARCHAR(128), name VARCHAR(128), type CHAR(1), backup_start_date DATETIME(3), backup_finish_date DATETIME(3), physical_device_name VARCHAR(512))")
            For Each f In HelperFunctions
                Exec(c, f)
            Next
        End Using
    End Sub

    Private ReadOnly HelperFunctions As String() = {
        "CREATE OR REPLACE FUNCTION master._tds_oid(d VARCHAR(200), n VARCHAR(400)) RETURNS INT DETERMINISTIC RETURN CAST((CRC32(LOWER(CONCAT(d, '.', n))) & 2147483647) | 1024 AS SIGNED)",
        "CREATE OR REPLACE FUNCTION master._tds_schema(n VARCHAR(400)) RETURNS VARCHAR(200) DETERMINISTIC RETURN IF(LOCATE('$', n) > 0, SUBSTRING_INDEX(n, '$', 1), 'dbo')",
        "CREATE OR REPLACE FUNCTION master._tds_base(n VARCHAR(400)) RETURNS VARCHAR(400) DETERMINISTIC RETURN IF(LOCATE('$', n) > 0, SUBSTRING(n, LOCATE('$', n) + 1), n)",
        "CREATE OR REPLACE FUNCTION master._tds_type(dt VARCHAR(64), ct TEXT, cm TEXT) RETURNS VARCHAR(64) DETERMINISTIC RETURN " &
            "IF(cm LIKE 'tsql:%', SUBSTRING_INDEX(SUBSTRING(cm, 6), '(', 1), CASE LOWER(dt) " &
            "WHEN 'int' THEN 'int' WHEN 'mediumint' THEN 'int' WHEN 'bigint' THEN 'bigint' WHEN 'smallint' THEN 'smallint' " &
            "WHEN 'tinyint' THEN IF(ct LIKE 'tinyint(1)%', 'bit', 'tinyint') WHEN 'bit' THEN 'bit' WHEN 'decimal' THEN 'decimal' " &
            "WHEN 'double' THEN 'float' WHEN 'float' THEN 'real' WHEN 'datetime' THEN 'datetime' WHEN 'timestamp' THEN 'datetime' " &
            "WHEN 'date' THEN 'date' WHEN 'time' THEN 'time' WHEN 'char' THEN IF(ct = 'char(36)', 'uniqueidentifier', 'nchar') " &
            "WHEN 'varchar' THEN 'nvarchar' WHEN 'binary' THEN 'binary' WHEN 'varbinary' THEN 'varbinary' " &
            "WHEN 'tinytext' THEN 'nvarchar' WHEN 'text' THEN 'nvarchar' WHEN 'mediumtext' THEN 'nvarchar' WHEN 'longtext' THEN 'nvarchar' " &
            "WHEN 'tinyblob' THEN 'varbinary' WHEN 'blob' THEN 'varbinary' WHEN 'mediumblob' THEN 'varbinary' WHEN 'longblob' THEN 'varbinary' " &
            "ELSE 'sql_variant' END)",
        "CREATE OR REPLACE FUNCTION master._tds_arg(cm TEXT, i INT) RETURNS INT DETERMINISTIC RETURN " &
            "IF(cm NOT LIKE 'tsql:%(%' OR (i > 1 AND LOCATE(',', cm) = 0), NULL, IF(SUBSTRING_INDEX(SUBSTRING_INDEX(SUBSTRING_INDEX(SUBSTRING_INDEX(cm, '(', -1), ')', 1), ',', i), ',', -1) = 'max', -1, " &
            "CAST(SUBSTRING_INDEX(SUBSTRING_INDEX(SUBSTRING_INDEX(SUBSTRING_INDEX(cm, '(', -1), ')', 1), ',', i), ',', -1) AS SIGNED)))",
        "CREATE OR REPLACE FUNCTION master._tds_typeid(t VARCHAR(64)) RETURNS INT DETERMINISTIC RETURN CASE t " &
            "WHEN 'image' THEN 34 WHEN 'text' THEN 35 WHEN 'uniqueidentifier' THEN 36 WHEN 'date' THEN 40 WHEN 'time' THEN 41 WHEN 'datetime2' THEN 42 " &
            "WHEN 'datetimeoffset' THEN 43 WHEN 'tinyint' THEN 48 WHEN 'smallint' THEN 52 WHEN 'int' THEN 56 WHEN 'smalldatetime' THEN 58 WHEN 'real' THEN 59 " &
            "WHEN 'money' THEN 60 WHEN 'datetime' THEN 61 WHEN 'float' THEN 62 WHEN 'sql_variant' THEN 98 WHEN 'ntext' THEN 99 WHEN 'bit' THEN 104 " &
            "WHEN 'decimal' THEN 106 WHEN 'numeric' THEN 108 WHEN 'smallmoney' THEN 122 WHEN 'bigint' THEN 127 WHEN 'varbinary' THEN 165 " &
            "WHEN 'varchar' THEN 167 WHEN 'binary' THEN 173 WHEN 'char' THEN 175 WHEN 'timestamp' THEN 189 WHEN 'nvarchar' THEN 231 WHEN 'nchar' THEN 239 " &
            "WHEN 'xml' THEN 241 ELSE 98 END",
        "CREATE OR REPLACE FUNCTION master._tds_int(v BIGINT) RETURNS INT DETERMINISTIC RETURN v",
        "CREATE OR REPLACE FUNCTION master._tds_smallint(v BIGINT) RETURNS SMALLINT DETERMINISTIC RETURN v",
        "CREATE OR REPLACE FUNCTION master._tds_tinyint(v BIGINT) RETURNS TINYINT UNSIGNED DETERMINISTIC RETURN v",
        "CREATE OR REPLACE FUNCTION master._tds_bit(v BIGINT) RETURNS TINYINT(1) DETERMINISTIC RETURN v",
        "CREATE OR REPLACE FUNCTION master._tds_dbid(n VARCHAR(200)) RETURNS INT DETERMINISTIC RETURN CASE LOWER(n) WHEN 'master' THEN 1 WHEN 'tempdb' THEN 2 WHEN 'model' THEN 3 WHEN 'msdb' THEN 4 ELSE CAST(CRC32(LOWER(n)) % 30000 + 5 AS SIGNED) END"
    }

    Public Sub EnsureRegistry(c As MySqlConnection, mariaDb As String)
        If _registryReady.ContainsKey(mariaDb) Then Return
        Exec(c, $"CREATE TABLE IF NOT EXISTS {Q(mariaDb)}.{Q(Registry)} (type VARCHAR(10) NOT NULL, mname VARCHAR(300) NOT NULL, name VARCHAR(300) NOT NULL, " &
                "schema_name VARCHAR(128) NOT NULL DEFAULT 'dbo', parent VARCHAR(300) NOT NULL DEFAULT '', col VARCHAR(300) NOT NULL DEFAULT '', definition LONGTEXT NULL, " &
                "created DATETIME(3) NOT NULL DEFAULT NOW(3), modified DATETIME(3) NOT NULL DEFAULT NOW(3), KEY (type, mname)) DEFAULT CHARSET=utf8mb4 COLLATE utf8mb4_general_ci")
        _registryReady(mariaDb) = True
    End Sub

    Public Sub Forget(mariaDb As String)
        Dim dummy As Boolean
        _registryReady.TryRemove(mariaDb, dummy)
        InvalidateColumns()
    End Sub

    ''' <summary>Original spelling of a database name, or Nothing when it does not exist.</summary>
    Public Function DatabaseName(c As MySqlConnection, name As String) As String
        Dim exists = Scalar(c, "SELECT COUNT(*) FROM information_schema.schemata WHERE schema_name = @a0", MariaName(name))
        If Convert.ToInt32(exists) = 0 Then Return Nothing
        Dim orig = Scalar(c, $"SELECT name FROM master.{Q(Registry)} WHERE type = 'DB' AND mname = @a0 LIMIT 1", MariaName(name))
        If orig Is Nothing OrElse TypeOf orig Is DBNull Then
            Select Case MariaName(name)
                Case "master", "tempdb", "model", "msdb" : Return MariaName(name)
            End Select
            Return name
        End If
        Return CStr(orig)
    End Function

    Public Sub RegisterDatabase(c As MySqlConnection, name As String)
        Exec(c, $"DELETE FROM master.{Q(Registry)} WHERE type = 'DB' AND mname = @a0", MariaName(name))
        Exec(c, $"INSERT INTO master.{Q(Registry)} (type, mname, name) VALUES ('DB', @a0, @a1)", MariaName(name), name)
    End Sub

    Public Sub ForgetDatabase(c As MySqlConnection, name As String)
        Exec(c, $"DELETE FROM master.{Q(Registry)} WHERE type = 'DB' AND mname = @a0", MariaName(name))
        Forget(MariaName(name))
    End Sub

    ''' <summary>Adds or replaces one registry row.</summary>
    Public Sub RegPut(c As MySqlConnection, mariaDb As String, type As String, mname As String, name As String, schema As String, Optional parent As String = "", Optional col As String = "", Optional definition As String = Nothing)
        EnsureRegistry(c, mariaDb)
        Dim created = Scalar(c, $"SELECT MIN(created) FROM {Q(mariaDb)}.{Q(Registry)} WHERE type = @a0 AND mname = @a1 AND col = @a2 AND parent = @a3", type, mname, col, parent)
        Exec(c, $"DELETE FROM {Q(mariaDb)}.{Q(Registry)} WHERE type = @a0 AND mname = @a1 AND col = @a2 AND parent = @a3", type, mname, col, parent)
        Exec(c, $"INSERT INTO {Q(mariaDb)}.{Q(Registry)} (type, mname, name, schema_name, parent, col, definition, created) VALUES (@a0, @a1, @a2, @a3, @a4, @a5, @a6, COALESCE(@a7, NOW(3)))",
             type, mname, name, If(schema, "dbo"), parent, col, definition, created)
    End Sub

    Public Sub RegDelete(c As MySqlConnection, mariaDb As String, types As String, mname As String)
        EnsureRegistry(c, mariaDb)
        Dim inList = String.Join(",", types.Split(","c).Select(Function(t) Lit(t.Trim())))
        Exec(c, $"DELETE FROM {Q(mariaDb)}.{Q(Registry)} WHERE type IN ({inList}) AND (mname = @a0 OR parent = @a0)", mname)
    End Sub

    Public Function RegFind(c As MySqlConnection, mariaDb As String, types As String, mname As String) As (Type As String, Name As String, Schema As String, Definition As String, Parent As String, Col As String)
        EnsureRegistry(c, mariaDb)
        Dim inList = String.Join(",", types.Split(","c).Select(Function(t) Lit(t.Trim())))
        Using cmd As New MySqlCommand($"SELECT type, name, schema_name, definition, parent, col FROM {Q(mariaDb)}.{Q(Registry)} WHERE type IN ({inList}) AND mname = @a0 LIMIT 1", c)
            cmd.Parameters.AddWithValue("@a0", mname)
            Using r = cmd.ExecuteReader()
                If Not r.Read() Then Return Nothing
                Return (r.GetString(0), r.GetString(1), r.GetString(2), If(r.IsDBNull(3), Nothing, r.GetString(3)), r.GetString(4), r.GetString(5))
            End Using
        End Using
    End Function

    Public Function TableExists(c As MySqlConnection, mariaDb As String, table As String) As Boolean
        Return Convert.ToInt32(Scalar(c, "SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = @a0 AND table_name = @a1", mariaDb, table.ToLowerInvariant())) > 0
    End Function

    Public Sub InvalidateColumns()
        _columns.Clear()
    End Sub

    ''' <summary>Columns of a table with their declared T-SQL types (cached until the next DDL).</summary>
    Public Function Columns(c As MySqlConnection, mariaDb As String, table As String) As Dictionary(Of String, ColumnInfo)
        Dim temp = table.StartsWith("#")
        Dim key = mariaDb & "." & table.ToLowerInvariant()
        Dim result As Dictionary(Of String, ColumnInfo) = Nothing
        If Not temp AndAlso _columns.TryGetValue(key, result) Then Return result
        result = New Dictionary(Of String, ColumnInfo)(StringComparer.OrdinalIgnoreCase)
        Using cmd As New MySqlCommand("SHOW FULL COLUMNS FROM " & If(temp, Q(table), Q(mariaDb) & "." & Q(table)), c)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim comment = r.GetString("Comment")
                    Dim t = If(comment.StartsWith("tsql:"), SqlType.Parse(comment.Substring(5)), FromMariaType(r.GetString("Type")))
                    result(r.GetString("Field")) = New ColumnInfo With {.Name = r.GetString("Field"), .Type = t, .IsIdentity = r.GetString("Extra").Contains("auto_increment"),
                        .IsComputed = r.GetString("Extra").Contains("VIRTUAL") OrElse r.GetString("Extra").Contains("STORED")}
                End While
            End Using
        End Using
        If Not temp AndAlso result.Count > 0 Then _columns(key) = result
        Return result
    End Function

    ''' <summary>The T-SQL type of a MariaDB column type such as "varchar(50)" or "tinyint(1)".</summary>
    Public Function FromMariaType(text As String) As SqlType
        Dim t = text.ToLowerInvariant()
        Dim m = RegularExpressions.Regex.Match(t, "^(\w+)(?:\((\d+)(?:,(\d+))?\))?")
        Dim name = m.Groups(1).Value
        Dim n1 = If(m.Groups(2).Success, CInt(m.Groups(2).Value), 0), n2 = If(m.Groups(3).Success, CInt(m.Groups(3).Value), 0)
        Select Case name
            Case "int", "mediumint", "integer" : Return New SqlType("int")
            Case "bigint" : Return New SqlType("bigint")
            Case "smallint" : Return New SqlType("smallint")
            Case "tinyint" : Return New SqlType(If(n1 = 1, "bit", "tinyint"))
            Case "bit" : Return New SqlType("bit")
            Case "decimal", "numeric" : Return New SqlType("decimal", 0, If(n1 = 0, 10, n1), n2)
            Case "double", "real" : Return New SqlType("float")
            Case "float" : Return New SqlType("real")
            Case "datetime", "timestamp" : Return If(n1 > 3, New SqlType("datetime2", 0, 0, n1), New SqlType("datetime"))
            Case "date" : Return New SqlType("date")
            Case "time" : Return New SqlType("time", 0, 0, n1)
            Case "char" : Return If(n1 = 36, New SqlType("uniqueidentifier"), New SqlType("nchar", n1))
            Case "varchar" : Return New SqlType("nvarchar", If(n1 > 4000, -1, n1))
            Case "binary" : Return New SqlType("binary", n1)
            Case "varbinary" : Return New SqlType("varbinary", If(n1 > 8000, -1, n1))
            Case "tinyblob", "blob", "mediumblob", "longblob" : Return New SqlType("varbinary", -1)
            Case Else : Return New SqlType("nvarchar", -1)
        End Select
    End Function

    ' ---------------------------------------------------------------- catalog views

    ''' <summary>Tables and views of one database with their original names.</summary>
    Private Function TablesBase(db As String) As String
        Dim D = Lit(MariaName(db)), R = Q(MariaName(db)) & "." & Q(Registry)
        ' Here object_id is computed from the database and table names rather than assigned by the
        ' server. A table that is dropped and created again therefore keeps the same id, whereas
        ' SQL Server gives a re-created table a new object_id.
        Return "(SELECT t.table_name AS mname, master._tds_oid(t.table_schema, t.table_name) AS object_id, " &
               "COALESCE(r.name, master._tds_base(t.table_name)) AS name, COALESCE(r.schema_name, master._tds_schema(t.table_name)) AS schema_name, " &
               "IF(t.table_type = 'VIEW', 'V', 'U') AS type, COALESCE(r.created, t.create_time, NOW()) AS create_date, " &
               "COALESCE(r.modified, t.update_time, t.create_time, NOW()) AS modify_date, r.definition AS definition " &
               $"FROM information_schema.tables t LEFT JOIN {R} r ON r.type IN ('U','V') AND r.mname = t.table_name " &
               $"WHERE t.table_schema = {D} AND t.table_name <> '{Registry}')"
    End Function

    Private Function SchemaId(expr As String) As String
        Return $"IF(LOWER({expr}) = 'dbo', 1, master._tds_oid('schema', {expr}) % 100000 + 5)"
    End Function

    Private Function ColsBase(db As String) As String
        Dim D = Lit(MariaName(db))
        Return "(SELECT t.object_id, t.name AS table_name, t.schema_name, t.type AS table_type, c.column_name AS name, c.ordinal_position AS column_id, " &
               "master._tds_type(c.data_type, c.column_type, c.column_comment) AS type_name, c.column_default AS dflt, " &
               "IF(c.is_nullable = 'YES', 1, 0) AS is_nullable, IF(c.extra LIKE '%auto_increment%', 1, 0) AS is_identity, " &
               "IF(c.extra LIKE '%VIRTUAL%' OR c.extra LIKE '%STORED%', 1, 0) AS is_computed, c.column_comment AS cm, c.data_type AS dt, " &
               "c.character_maximum_length AS cml, c.numeric_precision AS np, c.numeric_scale AS ns, c.datetime_precision AS dp " &
               $"FROM information_schema.columns c JOIN {TablesBase(db)} t ON t.mname = c.table_name WHERE c.table_schema = {D})"
    End Function

    Private Const CharTypes As String = "('char','varchar','nchar','nvarchar','binary','varbinary','text','ntext','image','xml')"

    Private Function ColsTyped(db As String) As String
        Return "(SELECT b.*, " &
               $"CASE WHEN b.type_name IN {CharTypes} THEN COALESCE(master._tds_arg(b.cm, 1), IF(b.dt LIKE '%text' OR b.dt LIKE '%blob', -1, b.cml)) END AS char_len, " &
               "CASE WHEN b.type_name IN ('decimal','numeric') THEN COALESCE(master._tds_arg(b.cm, 1), b.np) WHEN b.type_name = 'int' THEN 10 WHEN b.type_name = 'bigint' THEN 19 " &
               "WHEN b.type_name = 'smallint' THEN 5 WHEN b.type_name = 'tinyint' THEN 3 WHEN b.type_name = 'bit' THEN 1 WHEN b.type_name = 'float' THEN 53 WHEN b.type_name = 'real' THEN 24 " &
               "WHEN b.type_name = 'money' THEN 19 WHEN b.type_name = 'smallmoney' THEN 10 WHEN b.type_name = 'datetime' THEN 23 ELSE 0 END AS prec, " &
               "CASE WHEN b.type_name IN ('decimal','numeric') THEN COALESCE(master._tds_arg(b.cm, 2), b.ns, 0) WHEN b.type_name IN ('money','smallmoney') THEN 4 " &
               "WHEN b.type_name = 'datetime' THEN 3 WHEN b.type_name IN ('datetime2','time') THEN COALESCE(master._tds_arg(b.cm, 1), b.dp) ELSE 0 END AS scale " &
               $"FROM {ColsBase(db)} b)"
    End Function

    Private Function ConstraintsBase(db As String) As String
        Dim D = Lit(MariaName(db)), R = Q(MariaName(db)) & "." & Q(Registry)
        Return "(SELECT IF(k.constraint_type = 'PRIMARY KEY', COALESCE(p.name, CONCAT('PK_', t.name)), k.constraint_name) AS name, " &
               "master._tds_oid(k.table_schema, CONCAT(k.table_name, '/', k.constraint_name)) AS object_id, t.object_id AS parent_object_id, t.schema_name, t.name AS table_name, k.table_name AS tmname, " &
               "k.constraint_name AS mname, k.constraint_type, CASE k.constraint_type WHEN 'PRIMARY KEY' THEN 'PK' WHEN 'UNIQUE' THEN 'UQ' WHEN 'FOREIGN KEY' THEN 'F' ELSE 'C' END AS type, " &
               "CASE k.constraint_type WHEN 'PRIMARY KEY' THEN 'PRIMARY_KEY_CONSTRAINT' WHEN 'UNIQUE' THEN 'UNIQUE_CONSTRAINT' WHEN 'FOREIGN KEY' THEN 'FOREIGN_KEY_CONSTRAINT' ELSE 'CHECK_CONSTRAINT' END AS type_desc, " &
               "t.create_date " &
               $"FROM information_schema.table_constraints k JOIN {TablesBase(db)} t ON t.mname = k.table_name " &
               $"LEFT JOIN {R} p ON p.type = 'PK' AND p.mname = k.table_name AND k.constraint_type = 'PRIMARY KEY' WHERE k.table_schema = {D})"
    End Function

    Private Function ObjectsBase(db As String) As String
        Dim D = Lit(MariaName(db)), R = Q(MariaName(db)) & "." & Q(Registry)
        Return "(SELECT name, object_id, NULL AS principal_id, " & SchemaId("schema_name") & " AS schema_id, 0 AS parent_object_id, type, " &
               "IF(type = 'U', 'USER_TABLE', 'VIEW') AS type_desc, create_date, modify_date, 0 AS is_ms_shipped, 0 AS is_published, 0 AS is_schema_published, schema_name " &
               $"FROM {TablesBase(db)} tb UNION ALL " &
               "SELECT r.name, master._tds_oid(" & D & ", CONCAT('proc/', r.mname)), NULL, " & SchemaId("r.schema_name") & ", 0, r.type, " &
               "CASE r.type WHEN 'P' THEN 'SQL_STORED_PROCEDURE' WHEN 'FN' THEN 'SQL_SCALAR_FUNCTION' WHEN 'IF' THEN 'SQL_INLINE_TABLE_VALUED_FUNCTION' ELSE 'SQL_TABLE_VALUED_FUNCTION' END, " &
               $"r.created, r.modified, 0, 0, 0, r.schema_name FROM {R} r WHERE r.type IN ('P','FN','IF','TF') UNION ALL " &
               "SELECT k.name, k.object_id, NULL, " & SchemaId("k.schema_name") & ", k.parent_object_id, k.type, k.type_desc, k.create_date, k.create_date, 0, 0, 0, k.schema_name " &
               $"FROM {ConstraintsBase(db)} k UNION ALL " &
               "SELECT r.name, master._tds_oid(" & D & ", CONCAT('df/', r.mname)), NULL, " & SchemaId("r.schema_name") & ", master._tds_oid(" & D & ", r.parent), 'D', 'DEFAULT_CONSTRAINT', r.created, r.modified, 0, 0, 0, r.schema_name " &
               $"FROM {R} r WHERE r.type = 'D')"
    End Function

    Private Function DatabasesTable() As String
        ' Several columns here are fixed for every database, master and tempdb included:
        ' compatibility_level 150, one collation, ONLINE, MULTI_USER and FULL recovery. SQL Server
        ' reports each database's own settings, and tempdb always uses SIMPLE recovery. Only
        ' master, tempdb, model and msdb get the SQL Server ids 1 to 4. Any other database gets
        ' CRC32 of its name modulo 30000 plus 5, where SQL Server numbers databases as they are
        ' created.
        Return "(SELECT COALESCE(r.name, s.schema_name) AS name, master._tds_dbid(s.schema_name) AS database_id, NULL AS source_database_id, NULL AS owner_sid, " &
               "COALESCE(r.created, NOW()) AS create_date, 150 AS compatibility_level, 'SQL_Latin1_General_CP1_CI_AS' AS collation_name, 0 AS user_access, 'MULTI_USER' AS user_access_desc, " &
               "0 AS is_read_only, 0 AS is_auto_close_on, 0 AS is_auto_shrink_on, 0 AS state, 'ONLINE' AS state_desc, 0 AS is_in_standby, 1 AS recovery_model, 'FULL' AS recovery_model_desc " &
               $"FROM information_schema.schemata s LEFT JOIN master.{Q(Registry)} r ON r.type = 'DB' AND r.mname = s.schema_name " &
               "WHERE s.schema_name NOT IN ('mysql', 'information_schema', 'performance_schema', 'sys'))"
    End Function

    Private Function FilesOf(dbExpr As String, dbIdExpr As String, nameExpr As String) As String
        Dim dir = Path.Combine(Program.DataDir, "db").Replace("'", "''")
        ' Each database is given exactly two files, whose paths are built from its name under the
        ' data folder. Size is always 1024, and growth is always 128 for the data file and 10
        ' percent for the log file. SQL Server reports each file's actual size in 8 KB pages and
        ' its configured growth.
        Return $"SELECT {dbIdExpr} AS database_id, 1 AS file_id, 0 AS type, 'ROWS' AS type_desc, 1 AS data_space_id, {nameExpr} AS name, CONCAT('{dir}/', {nameExpr}, '.mdf') AS physical_name, 'ONLINE' AS state_desc, 1024 AS size, -1 AS max_size, 128 AS growth, 0 AS is_percent_growth " &
               $"UNION ALL SELECT {dbIdExpr}, 2, 1, 'LOG', 0, CONCAT({nameExpr}, '_log'), CONCAT('{dir}/', {nameExpr}, '_log.ldf'), 'ONLINE', 1024, -1, 10, 1"
    End Function

    ''' <summary>
    ''' The derived table standing for a catalog view (schema sys / INFORMATION_SCHEMA, or the old
    ''' sysobjects family), or Nothing when the name is not one of them.
    ''' </summary>
    Public Function View(schema As String, name As String, db As String) As String
        Dim s = If(schema, "").ToLowerInvariant(), n = name.ToLowerInvariant()
        Dim DB_ = Lit(db)
        If s = "sys" OrElse ((s = "" OrElse s = "dbo") AndAlso n.StartsWith("sys")) Then
            Select Case n
                Case "tables"
                    Return $"(SELECT o.*, 0 AS lob_data_space_id, 0 AS max_column_id_used, 0 AS is_tracked_by_cdc, 0 AS temporal_type FROM {ObjectsBase(db)} o WHERE o.type = 'U')"
                Case "views" : Return $"(SELECT o.* FROM {ObjectsBase(db)} o WHERE o.type = 'V')"
                Case "procedures" : Return $"(SELECT o.* FROM {ObjectsBase(db)} o WHERE o.type = 'P')"
                Case "objects" : Return ObjectsBase(db)
                Case "columns", "all_columns"
                    ' default_object_id is always 0 here, even for a column that has a named
                    ' default constraint, where SQL Server gives that constraint's object id.
                    ' max_length falls to 17 for any type the cases do not list. So decimal and
                    ' numeric show 17 at every precision, where SQL Server shows 5, 9, 13 or 17 by
                    ' precision, and date, time and datetime2 also show 17.
                    Return "(SELECT object_id, name, column_id, master._tds_typeid(type_name) AS system_type_id, IF(type_name = 'sysname', 256, master._tds_typeid(type_name)) AS user_type_id, " &
                           "CASE WHEN char_len = -1 THEN -1 WHEN type_name IN ('nchar','nvarchar') THEN char_len * 2 WHEN char_len IS NOT NULL THEN char_len WHEN type_name IN ('int','real','smalldatetime','smallmoney') THEN 4 " &
                           "WHEN type_name IN ('bigint','float','datetime','money') THEN 8 WHEN type_name = 'smallint' THEN 2 WHEN type_name IN ('tinyint','bit') THEN 1 WHEN type_name = 'uniqueidentifier' THEN 16 ELSE 17 END AS max_length, " &
                           "prec AS `precision`, scale, IF(type_name IN " & CharTypes & ", 'SQL_Latin1_General_CP1_CI_AS', NULL) AS collation_name, is_nullable, 1 AS is_ansi_padded, 0 AS is_rowguidcol, is_identity, is_computed, " &
                           "0 AS is_filestream, 0 AS is_replicated, 0 AS is_xml_document, 0 AS default_object_id, 0 AS rule_object_id, 0 AS is_sparse, 0 AS is_column_set " &
                           $"FROM {ColsTyped(db)} x)"
                Case "databases" : Return DatabasesTable()
                Case "master_files"
                    Dim dir = Path.Combine(Program.DataDir, "db").Replace("'", "''") & "/"
                    Return "(SELECT d.database_id, f.file_id, NULL AS file_guid, f.type, f.type_desc, f.data_space_id, IF(f.file_id = 1, d.name, CONCAT(d.name, '_log')) AS name, " &
                           $"CONCAT('{dir}', d.name, IF(f.file_id = 1, '.mdf', '_log.ldf')) AS physical_name, 'ONLINE' AS state_desc, 1024 AS size, -1 AS max_size, 128 AS growth, 0 AS is_percent_growth " &
                           $"FROM {DatabasesTable()} d CROSS JOIN (SELECT 1 AS file_id, 0 AS type, 'ROWS' AS type_desc, 1 AS data_space_id UNION ALL SELECT 2, 1, 'LOG', 0) f)"
                Case "database_files"
                    Return $"({FilesOf(DB_, $"master._tds_dbid({DB_})", DB_)})"
                Case "extended_properties"
                    Dim R = Q(MariaName(db)) & "." & Q(Registry)
                    Return $"(SELECT IF(r.parent = '', 0, 1) AS class, IF(r.parent = '', 'DATABASE', 'OBJECT_OR_COLUMN') AS class_desc, IF(r.parent = '', 0, master._tds_oid({Lit(MariaName(db))}, r.parent)) AS major_id, " &
                           $"COALESCE((SELECT c.ordinal_position FROM information_schema.columns c WHERE c.table_schema = {Lit(MariaName(db))} AND c.table_name = r.parent AND c.column_name = r.col), 0) AS minor_id, " &
                           $"r.name, r.definition AS value FROM {R} r WHERE r.type = 'EP')"
                Case "sysobjects"
                    Return $"(SELECT o.name, o.object_id AS id, RPAD(o.type, 2, ' ') AS xtype, 1 AS uid, 0 AS info, 0 AS status, 0 AS base_schema_ver, 0 AS replinfo, o.parent_object_id AS parent_obj, " &
                           $"o.create_date AS crdate, 0 AS ftcatid, 0 AS schema_ver, 0 AS stats_schema_ver, RPAD(o.type, 2, ' ') AS type, 0 AS userstat, 0 AS sysstat, 0 AS indexdel, o.modify_date AS refdate, 0 AS version, 0 AS category FROM {ObjectsBase(db)} o)"
            End Select
        ElseIf s = "information_schema" Then
            Select Case n
                Case "tables"
                    Return $"(SELECT {DB_} AS TABLE_CATALOG, schema_name AS TABLE_SCHEMA, name AS TABLE_NAME, IF(type = 'V', 'VIEW', 'BASE TABLE') AS TABLE_TYPE FROM {TablesBase(db)} tb)"
                Case "views"
                    Return $"(SELECT {DB_} AS TABLE_CATALOG, schema_name AS TABLE_SCHEMA, name AS TABLE_NAME, definition AS VIEW_DEFINITION, 'NONE' AS CHECK_OPTION, 'NO' AS IS_UPDATABLE FROM {TablesBase(db)} tb WHERE type = 'V')"
                Case "columns"
                    ' COLUMN_DEFAULT is MariaDB's column_default text as it stands. SQL Server
                    ' gives the T-SQL default expression, usually wrapped in parentheses, such as
                    ' ((0)).
                    Return $"(SELECT {DB_} AS TABLE_CATALOG, schema_name AS TABLE_SCHEMA, table_name AS TABLE_NAME, name AS COLUMN_NAME, column_id AS ORDINAL_POSITION, dflt AS COLUMN_DEFAULT, " &
                           "IF(is_nullable = 1, 'YES', 'NO') AS IS_NULLABLE, type_name AS DATA_TYPE, IF(char_len = -1 AND type_name IN ('text','image'), 2147483647, IF(char_len = -1 AND type_name = 'ntext', 1073741823, char_len)) AS CHARACTER_MAXIMUM_LENGTH, " &
                           "IF(char_len = -1, -1, IF(type_name IN ('nchar','nvarchar'), char_len * 2, char_len)) AS CHARACTER_OCTET_LENGTH, " &
                           "IF(type_name IN ('tinyint','smallint','int','bigint','decimal','numeric','money','smallmoney','float','real'), prec, NULL) AS NUMERIC_PRECISION, " &
                           "IF(type_name IN ('tinyint','smallint','int','bigint','decimal','numeric','money','smallmoney'), 10, IF(type_name IN ('float','real'), 2, NULL)) AS NUMERIC_PRECISION_RADIX, " &
                           "IF(type_name IN ('tinyint','smallint','int','bigint','decimal','numeric','money','smallmoney'), scale, NULL) AS NUMERIC_SCALE, " &
                           "IF(type_name IN ('datetime','smalldatetime','datetime2','date','time','datetimeoffset'), scale, NULL) AS DATETIME_PRECISION, " &
                           "IF(char_len IS NULL OR type_name IN ('binary','varbinary','image'), NULL, IF(type_name IN ('nchar','nvarchar','ntext'), 'UNICODE', 'iso_1')) AS CHARACTER_SET_NAME, " &
                           "IF(char_len IS NULL OR type_name IN ('binary','varbinary','image'), NULL, 'SQL_Latin1_General_CP1_CI_AS') AS COLLATION_NAME, NULL AS DOMAIN_CATALOG, NULL AS DOMAIN_SCHEMA, NULL AS DOMAIN_NAME " &
                           $"FROM {ColsTyped(db)} x)"
                Case "table_constraints"
                    Return $"(SELECT {DB_} AS CONSTRAINT_CATALOG, schema_name AS CONSTRAINT_SCHEMA, name AS CONSTRAINT_NAME, {DB_} AS TABLE_CATALOG, schema_name AS TABLE_SCHEMA, table_name AS TABLE_NAME, " &
                           $"constraint_type AS CONSTRAINT_TYPE, 'NO' AS IS_DEFERRABLE, 'NO' AS INITIALLY_DEFERRED FROM {ConstraintsBase(db)} k)"
                Case "constraint_column_usage"
                    Return $"(SELECT {DB_} AS CONSTRAINT_CATALOG, k.schema_name AS CONSTRAINT_SCHEMA, k.name AS CONSTRAINT_NAME, {DB_} AS TABLE_CATALOG, k.schema_name AS TABLE_SCHEMA, k.table_name AS TABLE_NAME, " &
                           "u.column_name AS COLUMN_NAME, u.ordinal_position AS ORDINAL_POSITION " &
                           $"FROM {ConstraintsBase(db)} k JOIN information_schema.key_column_usage u ON u.table_schema = {Lit(MariaName(db))} AND u.table_name = k.tmname AND u.constraint_name = k.mname)"
            End Select
        End If
        Return Nothing
    End Function

End Module
