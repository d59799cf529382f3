' SQL Server stand-in: data definition (tables, views, procedures, functions, indexes, databases),
' procedure calls, the system procedures the code uses, BACKUP/RESTORE and server/object functions.
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports MySqlConnector
Imports System.Diagnostics

Public Class ProcArg
    Public Name As String
    Public Value As Object = DBNull.Value
    Public IsOutput As Boolean
    Public IsDefault As Boolean
    Public OutVar As String
    Public BoundName As String
End Class

Partial Public Class Engine

    ''' <summary>The statement's own text, with ALTER / CREATE OR ALTER written as CREATE.</summary>
    Private Shared Function OriginalText(st As TSqlFragment) As String
        Dim sb As New StringBuilder()
        For i = st.FirstTokenIndex To st.LastTokenIndex
            sb.Append(st.ScriptTokenStream(i).Text)
        Next
        Return RegularExpressions.Regex.Replace(sb.ToString(), "^\s*(ALTER|CREATE\s+OR\s+ALTER)\b", "CREATE", RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Function DbOf(n As SchemaObjectName) As String
        Return Catalog.MariaName(If(n.DatabaseIdentifier?.Value, S.Database))
    End Function

    Private Function MName(n As SchemaObjectName) As String
        Return Catalog.TableName(n.SchemaIdentifier?.Value, n.BaseIdentifier.Value).ToLowerInvariant()
    End Function

    Private Sub RegisterTable(n As SchemaObjectName, Optional type As String = "U", Optional definition As String = Nothing)
        Catalog.RegPut(S.Db, DbOf(n), type, MName(n), n.BaseIdentifier.Value, If(n.SchemaIdentifier?.Value, "dbo"), definition:=definition)
    End Sub

    Private Sub Done()
        If Sc.Silent Then Return
        Dim status = 1 Or If(S.TranCount > 0, 4, 0)
        W.Done(If(Sc.InProc, &HFF, &HFD), status, 0, 0)
    End Sub

    Public Sub ExecDdl(st As TSqlStatement)
        Dim em As New Emitter(Me)
        Select Case True
            Case TypeOf st Is CreateTableStatement : CreateTable(em, DirectCast(st, CreateTableStatement))
            Case TypeOf st Is AlterTableAddTableElementStatement : AlterAdd(em, DirectCast(st, AlterTableAddTableElementStatement))
            Case TypeOf st Is AlterTableAlterColumnStatement : AlterColumn(em, DirectCast(st, AlterTableAlterColumnStatement))
            Case TypeOf st Is AlterTableDropTableElementStatement : AlterDrop(em, DirectCast(st, AlterTableDropTableElementStatement))
            Case TypeOf st Is TruncateTableStatement
                RunNonQuery(em, "TRUNCATE TABLE " & em.ObjectName(DirectCast(st, TruncateTableStatement).TableName))
            Case TypeOf st Is DropTableStatement, TypeOf st Is DropViewStatement
                Dim d = DirectCast(st, DropObjectsStatement)
                Dim isView = TypeOf st Is DropViewStatement
                For Each o In d.Objects
                    Dim temp = o.BaseIdentifier.Value.StartsWith("#")
                    RunNonQuery(em, "DROP " & If(temp, "TEMPORARY ", "") & If(isView, "VIEW ", "TABLE ") & If(d.IsIfExists, "IF EXISTS ", "") & em.ObjectName(o))
                    If Not temp Then Catalog.RegDelete(S.Db, DbOf(o), "U,V,D,PK,EP", MName(o))
                Next
                Catalog.InvalidateColumns()
            Case TypeOf st Is ViewStatementBody : CreateView(em, DirectCast(st, ViewStatementBody))
            Case TypeOf st Is ProcedureStatementBody
                Dim p = DirectCast(st, ProcedureStatementBody)
                StoreModule(p.ProcedureReference.Name, "P", st, TypeOf st Is CreateProcedureStatement, TypeOf st Is AlterProcedureStatement)
            Case TypeOf st Is FunctionStatementBody : CreateFunction(DirectCast(st, FunctionStatementBody))
            Case TypeOf st Is TriggerStatementBody
                ' ALTER TRIGGER passes no alter check, so altering a trigger that was never
                ' created just stores it here, while SQL Server reports that the trigger does not
                ' exist.
                StoreModule(DirectCast(st, TriggerStatementBody).Name, "TR", st, TypeOf st Is CreateTriggerStatement, False)
            Case TypeOf st Is DropProcedureStatement, TypeOf st Is DropFunctionStatement
                Dim d = DirectCast(st, DropObjectsStatement)
                Dim type = If(TypeOf st Is DropProcedureStatement, "P", "FN,IF,TF")
                For Each o In d.Objects
                    Dim found = Catalog.RegFind(S.Db, DbOf(o), type, MName(o))
                    If found.Type Is Nothing AndAlso Not d.IsIfExists Then
                        Throw New TSqlError(3701, $"Cannot drop the {If(type = "P", "procedure", "function")} '{o.BaseIdentifier.Value}', because it does not exist or you do not have permission.", 11)
                    End If
                    Catalog.RegDelete(S.Db, DbOf(o), type, MName(o))
                    If type <> "P" Then S.Exec($"DROP FUNCTION IF EXISTS {Catalog.Q(DbOf(o))}.{Catalog.Q(MName(o))}")
                Next
                Done()
            Case TypeOf st Is CreateIndexStatement : CreateIndex(em, DirectCast(st, CreateIndexStatement))
            Case TypeOf st Is CreateSchemaStatement
                Dim n = DirectCast(st, CreateSchemaStatement).Name.Value
                ' No check for an existing schema is made before storing it. SQL Server raises an
                ' error for a schema that already exists. The AUTHORIZATION owner and any
                ' statements nested in CREATE SCHEMA are ignored here.
                Catalog.RegPut(S.Db, Catalog.MariaName(S.Database), "SCHEMA", n.ToLowerInvariant(), n, n)
                Done()
            Case TypeOf st Is CreateDatabaseStatement
                Dim n = DirectCast(st, CreateDatabaseStatement).DatabaseName.Value
                If Catalog.DatabaseName(S.Db, n) IsNot Nothing Then Throw New TSqlError(1801, $"Database '{n}' already exists. Choose a different database name.")
                ' File, size and COLLATE options of CREATE DATABASE are ignored; every database
                ' gets utf8mb4_general_ci, whereas SQL Server applies the options given.
                S.Exec("CREATE DATABASE " & Catalog.Q(Catalog.MariaName(n)) & " CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci")
                Catalog.EnsureRegistry(S.Db, Catalog.MariaName(n))
                Catalog.RegisterDatabase(S.Db, n)
                Done()
            Case TypeOf st Is DropDatabaseStatement
                Dim d = DirectCast(st, DropDatabaseStatement)
                For Each n In d.Databases
                    Dim real = Catalog.DatabaseName(S.Db, n.Value)
                    If real Is Nothing Then
                        If d.IsIfExists Then Continue For
                        Throw New TSqlError(3701, $"Cannot drop the database '{n.Value}', because it does not exist or you do not have permission.", 11)
                    End If
                    If real.Equals(S.Database, StringComparison.OrdinalIgnoreCase) Then Throw New TSqlError(3702, $"Cannot drop database ""{real}"" because it is currently in use.")
                    S.Exec("DROP DATABASE " & Catalog.Q(Catalog.MariaName(real)))
                    Catalog.ForgetDatabase(S.Db, real)
                Next
                Done()
            Case TypeOf st Is BackupDatabaseStatement : BackupDatabase(DirectCast(st, BackupDatabaseStatement))
            Case TypeOf st Is RestoreStatement : RestoreDatabase(DirectCast(st, RestoreStatement))
            Case TypeOf st Is MergeStatement
                ' MERGE always raises error 50000 here, whereas SQL Server runs MERGE as an
                ' insert, update or delete against the target in one statement.
                Throw New TSqlError(50000, "MERGE is not supported by the stand-in.")
            Case TypeOf st Is DropSchemaStatement, TypeOf st Is KillStatement
                ' MariaDB would run these as written with another meaning (DROP SCHEMA drops a database, KILL its own threads).
                Throw New TSqlError(50000, $"{st.GetType().Name.Replace("Statement", "")} is not supported by the stand-in.")
            Case Else
                ' Anything else is tried as it is written.
                RunNonQuery(em, em.F(st))
        End Select
    End Sub

    ' ------------------------------------------------------------------ tables

    Private Function ColumnDef(em As Emitter, cd As ColumnDefinition, mtable As String, defaults As List(Of (Name As String, Col As String)), extra As List(Of String), ByRef hasKey As Boolean) As String
        Dim name = Catalog.Q(cd.ColumnIdentifier.Value)
        If cd.ComputedColumnExpression IsNot Nothing Then
            Dim cls = em.TypeClass(cd.ComputedColumnExpression)
            Dim ddl = If(cls = "s"c, "TEXT", If(cls = "i"c, "BIGINT", If(cls = "d"c, "DATETIME(3)", "DECIMAL(38,10)")))
            Return $"{name} {ddl} AS ({em.F(cd.ComputedColumnExpression)}) VIRTUAL"
        End If
        Dim t = SqlType.FromRef(cd.DataType)
        Dim sb As New StringBuilder(name & " " & t.ColumnDdl())
        Dim notNull As Boolean? = Nothing
        For Each c In cd.Constraints
            If TypeOf c Is NullableConstraintDefinition Then notNull = Not DirectCast(c, NullableConstraintDefinition).Nullable
        Next
        If cd.IdentityOptions IsNot Nothing Then
            sb.Append(" NOT NULL AUTO_INCREMENT")
        ElseIf notNull.HasValue Then
            sb.Append(If(notNull.Value, " NOT NULL", " NULL"))
        Else
            sb.Append(" NULL")
        End If
        If cd.DefaultConstraint IsNot Nothing Then
            sb.Append(" DEFAULT (" & em.F(cd.DefaultConstraint.Expression) & ")")
            If cd.DefaultConstraint.ConstraintIdentifier IsNot Nothing Then defaults.Add((cd.DefaultConstraint.ConstraintIdentifier.Value, cd.ColumnIdentifier.Value))
        End If
        For Each c In cd.Constraints
            Select Case True
                Case TypeOf c Is UniqueConstraintDefinition
                    Dim u = DirectCast(c, UniqueConstraintDefinition)
                    sb.Append(If(u.IsPrimaryKey, " PRIMARY KEY", " UNIQUE"))
                    hasKey = True
                    If u.IsPrimaryKey AndAlso u.ConstraintIdentifier IsNot Nothing Then _pkName = u.ConstraintIdentifier.Value
                Case TypeOf c Is CheckConstraintDefinition
                    sb.Append(" CHECK (" & em.Pred(DirectCast(c, CheckConstraintDefinition).CheckCondition) & ")")
                Case TypeOf c Is ForeignKeyConstraintDefinition
                    Dim fk = DirectCast(c, ForeignKeyConstraintDefinition)
                    extra.Add(ForeignKey(em, fk, {cd.ColumnIdentifier.Value}))
            End Select
        Next
        sb.Append(" COMMENT " & Catalog.Lit("tsql:" & t.ToString()))
        Return sb.ToString()
    End Function

    Private _pkName As String

    Private Function ForeignKey(em As Emitter, fk As ForeignKeyConstraintDefinition, cols As IEnumerable(Of String)) As String
        Dim refCols = fk.ReferencedTableColumns.Select(Function(c) Catalog.Q(c.Value)).ToList()
        If refCols.Count = 0 Then
            Dim pk = ReadRows(New Emitter(Me), $"SELECT column_name FROM information_schema.key_column_usage WHERE table_schema = {Catalog.Lit(DbOf(fk.ReferenceTableName))} AND table_name = {Catalog.Lit(MName(fk.ReferenceTableName))} AND constraint_name = 'PRIMARY' ORDER BY ordinal_position")
            refCols = pk.Select(Function(r) Catalog.Q(CStr(r(0)))).ToList()
        End If
        Dim sql = If(fk.ConstraintIdentifier IsNot Nothing, "CONSTRAINT " & Catalog.Q(fk.ConstraintIdentifier.Value) & " ", "") &
            "FOREIGN KEY (" & String.Join(", ", cols.Select(Function(c) Catalog.Q(c))) & ") REFERENCES " & em.ObjectName(fk.ReferenceTableName) & " (" & String.Join(", ", refCols) & ")"
        If fk.DeleteAction <> DeleteUpdateAction.NotSpecified Then sql &= " ON DELETE " & ActionText(fk.DeleteAction)
        If fk.UpdateAction <> DeleteUpdateAction.NotSpecified Then sql &= " ON UPDATE " & ActionText(fk.UpdateAction)
        Return sql
    End Function

    Private Shared Function ActionText(a As DeleteUpdateAction) As String
        Select Case a
            Case DeleteUpdateAction.Cascade : Return "CASCADE"
            Case DeleteUpdateAction.SetNull : Return "SET NULL"
            Case DeleteUpdateAction.SetDefault : Return "SET DEFAULT"
            Case Else : Return "NO ACTION"
        End Select
    End Function

    Private Function KeyColumns(cols As IEnumerable(Of ColumnWithSortOrder), Optional mdb As String = Nothing, Optional mtable As String = Nothing) As String
        Dim textCols As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If mtable IsNot Nothing Then
            Try
                For Each c In ShowColumns(mdb, mtable)
                    If c.Type.Contains("text") OrElse c.Type.Contains("blob") Then textCols.Add(c.Field)
                Next
            Catch ex As MySqlException
            End Try
        End If
        Return String.Join(", ", cols.Select(Function(c)
                                                  Dim n = c.Column.MultiPartIdentifier.Identifiers.Last().Value
                                                  ' Text and blob columns are keyed on their first 255
                                                  ' characters only, so uniqueness is judged on that
                                                  ' prefix. SQL Server instead refuses a max-length
                                                  ' column as an index key.
                                                  Return Catalog.Q(n) & If(textCols.Contains(n), "(255)", "") & If(c.SortOrder = SortOrder.Descending, " DESC", "")
                                              End Function))
    End Function

    Private Function ConstraintDef(em As Emitter, c As ConstraintDefinition, ByRef hasKey As Boolean, Optional mdb As String = Nothing, Optional mtable As String = Nothing) As String
        Dim named = Function(id As Identifier) If(id IsNot Nothing, "CONSTRAINT " & Catalog.Q(id.Value) & " ", "")
        Select Case True
            Case TypeOf c Is UniqueConstraintDefinition
                Dim u = DirectCast(c, UniqueConstraintDefinition)
                hasKey = True
                If u.IsPrimaryKey Then
                    If u.ConstraintIdentifier IsNot Nothing Then _pkName = u.ConstraintIdentifier.Value
                    Return "PRIMARY KEY (" & KeyColumns(u.Columns, mdb, mtable) & ")"
                End If
                Return named(u.ConstraintIdentifier) & "UNIQUE (" & KeyColumns(u.Columns, mdb, mtable) & ")"
            Case TypeOf c Is ForeignKeyConstraintDefinition
                Dim fk = DirectCast(c, ForeignKeyConstraintDefinition)
                Return ForeignKey(em, fk, fk.Columns.Select(Function(x) x.Value))
            Case TypeOf c Is CheckConstraintDefinition
                Dim ck = DirectCast(c, CheckConstraintDefinition)
                Return named(ck.ConstraintIdentifier) & "CHECK (" & em.Pred(ck.CheckCondition) & ")"
            Case Else
                Throw New TSqlError(50000, "This constraint is not supported by the stand-in: " & c.GetType().Name)
        End Select
    End Function

    ''' <summary>Column and constraint list of CREATE TABLE (also used for table variables).</summary>
    Private Function TableBody(em As Emitter, def As TableDefinition, mtable As String, defaults As List(Of (Name As String, Col As String))) As String
        If defaults Is Nothing Then defaults = New List(Of (String, String))
        Dim items As New List(Of String), extra As New List(Of String)
        Dim identityCol As String = Nothing
        Dim keyed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each cd In def.ColumnDefinitions
            Dim hasKey = False
            items.Add(ColumnDef(em, cd, mtable, defaults, extra, hasKey))
            If cd.IdentityOptions IsNot Nothing Then identityCol = cd.ColumnIdentifier.Value
            If hasKey Then keyed.Add(cd.ColumnIdentifier.Value)
        Next
        For Each c In def.TableConstraints
            Dim hasKey = False
            If TypeOf c Is DefaultConstraintDefinition Then Continue For
            items.Add(ConstraintDef(em, c, hasKey))
            If hasKey Then
                For Each col In DirectCast(c, UniqueConstraintDefinition).Columns
                    keyed.Add(col.Column.MultiPartIdentifier.Identifiers.Last().Value)
                Next
            End If
        Next
        For Each ix In def.Indexes
            items.Add(If(ix.Unique, "UNIQUE ", "") & "KEY " & Catalog.Q(ix.Name.Value) & " (" & KeyColumns(ix.Columns) & ")")
        Next
        If identityCol IsNot Nothing AndAlso Not keyed.Contains(identityCol) Then items.Add("KEY (" & Catalog.Q(identityCol) & ")")
        items.AddRange(extra)
        Return String.Join(", ", items)
    End Function

    Private Sub CreateTable(em As Emitter, ct As CreateTableStatement)
        Dim n = ct.SchemaObjectName
        Dim temp = n.BaseIdentifier.Value.StartsWith("#")
        If ct.SelectStatement IsNot Nothing Then Throw New TSqlError(50000, "CREATE TABLE AS SELECT is not supported by the stand-in.")
        Dim defaults As New List(Of (Name As String, Col As String))
        _pkName = Nothing
        Dim body = TableBody(em, ct.Definition, MName(n), defaults)
        ' Only the identity seed is used; the increment is ignored and each new value goes up by
        ' one. A seed of 1 or less adds no AUTO_INCREMENT start, so numbering starts at 1. SQL
        ' Server honours both seed and increment, including zero or negative seeds.
        Dim seed = ct.Definition.ColumnDefinitions.Where(Function(c) c.IdentityOptions IsNot Nothing AndAlso c.IdentityOptions.IdentitySeed IsNot Nothing).
            Select(Function(c) Convert.ToInt64(Eval(c.IdentityOptions.IdentitySeed))).FirstOrDefault()
        Dim sql = "CREATE " & If(temp, "TEMPORARY ", "") & "TABLE " & em.ObjectName(n) & " (" & body & ") DEFAULT CHARSET=utf8mb4" & If(seed > 1, " AUTO_INCREMENT=" & seed, "")
        RunNonQuery(em, sql)
        Catalog.InvalidateColumns()
        If temp Then
            Sc.TempTables.Add(n.BaseIdentifier.Value)
            S.HasTempTables = True
            Return
        End If
        RegisterTable(n)
        If _pkName IsNot Nothing Then Catalog.RegPut(S.Db, DbOf(n), "PK", MName(n), _pkName, If(n.SchemaIdentifier?.Value, "dbo"))
        For Each d In defaults
            Catalog.RegPut(S.Db, DbOf(n), "D", d.Name.ToLowerInvariant(), d.Name, If(n.SchemaIdentifier?.Value, "dbo"), MName(n), d.Col)
        Next
    End Sub

    Private Sub AlterAdd(em As Emitter, st As AlterTableAddTableElementStatement)
        Dim n = st.SchemaObjectName
        Dim parts As New List(Of String), extra As New List(Of String)
        Dim defaults As New List(Of (Name As String, Col As String))
        _pkName = Nothing
        For Each cd In st.Definition.ColumnDefinitions
            Dim hasKey = False
            parts.Add("ADD COLUMN " & ColumnDef(em, cd, MName(n), defaults, extra, hasKey))
            If cd.IdentityOptions IsNot Nothing AndAlso Not hasKey Then parts.Add("ADD KEY (" & Catalog.Q(cd.ColumnIdentifier.Value) & ")")
        Next
        For Each c In st.Definition.TableConstraints
            If TypeOf c Is DefaultConstraintDefinition Then
                Dim d = DirectCast(c, DefaultConstraintDefinition)
                Dim ident = ReadRows(New Emitter(Me), $"SELECT COUNT(*) FROM information_schema.columns WHERE table_schema = {Catalog.Lit(DbOf(n))} AND table_name = {Catalog.Lit(MName(n))} AND column_name = {Catalog.Lit(d.Column.Value)} AND extra LIKE '%auto_increment%'")
                If Convert.ToInt32(ident(0)(0)) > 0 Then
                    Throw New TSqlError(1754, $"Defaults cannot be created on columns with an IDENTITY attribute. Table '{n.BaseIdentifier.Value}', column '{d.Column.Value}'.")
                End If
                parts.Add($"ALTER COLUMN {Catalog.Q(d.Column.Value)} SET DEFAULT ({em.F(d.Expression)})")
                If d.ConstraintIdentifier IsNot Nothing Then defaults.Add((d.ConstraintIdentifier.Value, d.Column.Value))
            Else
                Dim hasKey = False
                parts.Add("ADD " & ConstraintDef(em, c, hasKey, DbOf(n), MName(n)))
            End If
        Next
        parts.AddRange(extra.Select(Function(x) "ADD " & x))
        RunNonQuery(em, "ALTER TABLE " & em.ObjectName(n) & " " & String.Join(", ", parts))
        Catalog.InvalidateColumns()
        If _pkName IsNot Nothing Then Catalog.RegPut(S.Db, DbOf(n), "PK", MName(n), _pkName, If(n.SchemaIdentifier?.Value, "dbo"))
        For Each d In defaults
            Catalog.RegPut(S.Db, DbOf(n), "D", d.Name.ToLowerInvariant(), d.Name, If(n.SchemaIdentifier?.Value, "dbo"), MName(n), d.Col)
        Next
    End Sub

    Private Sub AlterColumn(em As Emitter, st As AlterTableAlterColumnStatement)
        Dim n = st.SchemaObjectName
        ' ALTER COLUMN forms without a data type, such as ADD or DROP ROWGUIDCOL or PERSISTED,
        ' change nothing here but still report completion; SQL Server applies them.
        If st.DataType Is Nothing Then
            Done()
            Return
        End If
        Dim t = SqlType.FromRef(st.DataType)
        Dim col = st.ColumnIdentifier.Value
        Dim info = ReadRows(New Emitter(Me), $"SELECT extra, column_default FROM information_schema.columns WHERE table_schema = {Catalog.Lit(DbOf(n))} AND table_name = {Catalog.Lit(MName(n))} AND column_name = {Catalog.Lit(col)}")
        Dim sql = $"ALTER TABLE {em.ObjectName(n)} MODIFY COLUMN {Catalog.Q(col)} {t.ColumnDdl()}"
        sql &= If(st.AlterTableAlterColumnOption = AlterTableAlterColumnOption.NotNull, " NOT NULL", " NULL")
        If info.Count > 0 Then
            If CStr(info(0)(0)).Contains("auto_increment") Then sql = sql.Replace(" NULL", "") & " NOT NULL AUTO_INCREMENT"
            Dim dflt = info(0)(1)
            If Not TypeOf dflt Is DBNull AndAlso CStr(dflt) <> "NULL" Then sql &= " DEFAULT " & If(CStr(dflt).StartsWith("'"), CStr(dflt), "(" & CStr(dflt) & ")")
        End If
        sql &= " COMMENT " & Catalog.Lit("tsql:" & t.ToString())
        RunNonQuery(em, sql)
        Catalog.InvalidateColumns()
    End Sub

    Private Sub AlterDrop(em As Emitter, st As AlterTableDropTableElementStatement)
        Dim n = st.SchemaObjectName
        Dim parts As New List(Of String)
        For Each el In st.AlterTableDropTableElements
            Dim name = el.Name.Value
            Select Case el.TableElementType
                Case TableElementType.Column
                    parts.Add("DROP COLUMN " & If(el.IsIfExists, "IF EXISTS ", "") & Catalog.Q(name))
                Case TableElementType.Index
                    parts.Add("DROP INDEX " & Catalog.Q(name))
                Case Else
                    Dim d = Catalog.RegFind(S.Db, DbOf(n), "D", name.ToLowerInvariant())
                    If d.Type IsNot Nothing Then
                        parts.Add($"ALTER COLUMN {Catalog.Q(d.Col)} DROP DEFAULT")
                        Catalog.RegDelete(S.Db, DbOf(n), "D", name.ToLowerInvariant())
                        Continue For
                    End If
                    Dim pk = Catalog.RegFind(S.Db, DbOf(n), "PK", MName(n))
                    If (pk.Type IsNot Nothing AndAlso pk.Name.Equals(name, StringComparison.OrdinalIgnoreCase)) OrElse name.Equals("PK_" & n.BaseIdentifier.Value, StringComparison.OrdinalIgnoreCase) Then
                        parts.Add("DROP PRIMARY KEY")
                        Catalog.RegDelete(S.Db, DbOf(n), "PK", MName(n))
                        Continue For
                    End If
                    Dim k = ReadRows(New Emitter(Me), $"SELECT constraint_type FROM information_schema.table_constraints WHERE table_schema = {Catalog.Lit(DbOf(n))} AND table_name = {Catalog.Lit(MName(n))} AND constraint_name = {Catalog.Lit(name)}")
                    If k.Count = 0 Then
                        If el.IsIfExists Then Continue For
                        Throw New TSqlError(3728, $"'{name}' is not a constraint.")
                    End If
                    Select Case CStr(k(0)(0))
                        Case "FOREIGN KEY" : parts.Add("DROP FOREIGN KEY " & Catalog.Q(name))
                        Case "UNIQUE" : parts.Add("DROP INDEX " & Catalog.Q(name))
                        Case "PRIMARY KEY" : parts.Add("DROP PRIMARY KEY")
                        Case Else : parts.Add("DROP CONSTRAINT " & Catalog.Q(name))
                    End Select
            End Select
        Next
        If parts.Count = 0 Then
            Done()
            Return
        End If
        RunNonQuery(em, "ALTER TABLE " & em.ObjectName(n) & " " & String.Join(", ", parts))
        Catalog.InvalidateColumns()
    End Sub

    Private Sub CreateIndex(em As Emitter, ci As CreateIndexStatement)
        Dim n = ci.OnName
        ' CLUSTERED/NONCLUSTERED, INCLUDE columns, a WHERE filter and WITH options are all dropped
        ' here, so the index covers every row on its key columns only. SQL Server builds a
        ' filtered or covering index as written.
        RunNonQuery(em, "CREATE " & If(ci.Unique, "UNIQUE ", "") & "INDEX " & Catalog.Q(ci.Name.Value) & " ON " & em.ObjectName(n) & " (" & KeyColumns(ci.Columns, DbOf(n), MName(n)) & ")")
    End Sub

    Private Sub CreateView(em As Emitter, v As ViewStatementBody)
        Dim n = v.SchemaObjectName
        Dim exists = Catalog.TableExists(S.Db, DbOf(n), MName(n))
        If TypeOf v Is CreateViewStatement AndAlso exists Then Throw New TSqlError(2714, $"There is already an object named '{n.BaseIdentifier.Value}' in the database.")
        If TypeOf v Is AlterViewStatement AndAlso Not exists Then Throw New TSqlError(208, $"Invalid object name '{n.BaseIdentifier.Value}'.")
        Dim cols = If(v.Columns.Count > 0, " (" & String.Join(", ", v.Columns.Select(Function(c) Catalog.Q(c.Value))) & ")", "")
        RunNonQuery(em, "CREATE OR REPLACE VIEW " & em.ObjectName(n) & cols & " AS " & SelectText(em, v.SelectStatement))
        RegisterTable(n, "V", OriginalText(v))
        Catalog.InvalidateColumns()
    End Sub

    ' ------------------------------------------------------------------ procedures and functions

    Private Sub StoreModule(n As SchemaObjectName, type As String, st As TSqlStatement, isCreate As Boolean, isAlter As Boolean)
        Dim found = Catalog.RegFind(S.Db, DbOf(n), type, MName(n))
        If isCreate AndAlso found.Type IsNot Nothing Then Throw New TSqlError(2714, $"There is already an object named '{n.BaseIdentifier.Value}' in the database.")
        If isAlter AndAlso found.Type Is Nothing Then Throw New TSqlError(208, $"Invalid object name '{n.BaseIdentifier.Value}'.")
        Catalog.RegPut(S.Db, DbOf(n), type, MName(n), n.BaseIdentifier.Value, If(n.SchemaIdentifier?.Value, "dbo"), definition:=OriginalText(st))
        Done()
    End Sub

    Private Sub CreateFunction(f As FunctionStatementBody)
        Dim type = If(TypeOf f.ReturnType Is ScalarFunctionReturnType, "FN", If(TypeOf f.ReturnType Is SelectFunctionReturnType, "IF", "TF"))
        Dim existing = Catalog.RegFind(S.Db, DbOf(f.Name), "FN,IF,TF", MName(f.Name))
        If TypeOf f Is CreateFunctionStatement AndAlso existing.Type IsNot Nothing Then Throw New TSqlError(2714, $"There is already an object named '{f.Name.BaseIdentifier.Value}' in the database.")
        If TypeOf f Is AlterFunctionStatement AndAlso existing.Type Is Nothing Then Throw New TSqlError(208, $"Invalid object name '{f.Name.BaseIdentifier.Value}'.")
        Catalog.RegDelete(S.Db, DbOf(f.Name), "FN,IF,TF", MName(f.Name))
        Catalog.RegPut(S.Db, DbOf(f.Name), type, MName(f.Name), f.Name.BaseIdentifier.Value, If(f.Name.SchemaIdentifier?.Value, "dbo"), definition:=OriginalText(f))
        If type = "FN" Then CreateMariaFunction(f)
        Done()
    End Sub

    ''' <summary>Writes a scalar T-SQL function as a MariaDB stored function so that queries can call it.</summary>
    Private Sub CreateMariaFunction(f As FunctionStatementBody)
        Dim inner As New Scope()
        Dim eng As New Engine(S, inner)
        Dim em As New Emitter(eng)
        Dim ps As New List(Of String)
        For Each p In f.Parameters
            Dim t = SqlType.FromRef(p.DataType)
            Dim local = "p_" & p.VariableName.Value.TrimStart("@"c)
            em.VarText(p.VariableName.Value) = Catalog.Q(local)
            inner.Vars(p.VariableName.Value) = New Variable With {.Name = p.VariableName.Value, .Type = t}
            ps.Add(Catalog.Q(local) & " " & t.ColumnDdl())
        Next
        Dim decls As New List(Of String)
        Dim body = eng.RoutineBody(em, f.StatementList.Statements, decls)
        Dim rt = SqlType.FromRef(DirectCast(f.ReturnType, ScalarFunctionReturnType).DataType)
        Dim target = Catalog.Q(DbOf(f.Name)) & "." & Catalog.Q(MName(f.Name))
        S.Exec("DROP FUNCTION IF EXISTS " & target)
        Dim sql = $"CREATE FUNCTION {target}({String.Join(", ", ps)}) RETURNS {rt.ColumnDdl()} NOT DETERMINISTIC READS SQL DATA BEGIN {String.Join(" ", decls)} {body} END"
        Using cmd = Command(em, sql)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' A function body may only hold declarations, SET, variable-assigning SELECT, IF, WHILE,
    ''' BEGIN...END, RETURN and SET options; anything else raises 50000. SQL Server also accepts
    ''' things such as table variables and cursors inside functions.
    ''' </summary>
    Private Function RoutineBody(em As Emitter, stmts As IEnumerable(Of TSqlStatement), decls As List(Of String)) As String
        Dim sb As New StringBuilder()
        For Each st In stmts
            Select Case True
                Case TypeOf st Is DeclareVariableStatement
                    For Each d In DirectCast(st, DeclareVariableStatement).Declarations
                        Dim t = SqlType.FromRef(d.DataType)
                        Dim local = "v_" & d.VariableName.Value.TrimStart("@"c)
                        em.VarText(d.VariableName.Value) = Catalog.Q(local)
                        Sc.Vars(d.VariableName.Value) = New Variable With {.Name = d.VariableName.Value, .Type = t}
                        decls.Add($"DECLARE {Catalog.Q(local)} {t.ColumnDdl()};")
                        If d.Value IsNot Nothing Then sb.Append($"SET {Catalog.Q(local)} = {em.F(d.Value)}; ")
                    Next
                Case TypeOf st Is SetVariableStatement
                    Dim sv = DirectCast(st, SetVariableStatement)
                    sb.Append($"SET {em.VarRef(sv.Variable.Name)} = {em.F(sv.Expression)}; ")
                Case TypeOf st Is SelectStatement
                    Dim q = TryCast(DirectCast(st, SelectStatement).QueryExpression, QuerySpecification)
                    If q Is Nothing OrElse Not q.SelectElements.All(Function(e) TypeOf e Is SelectSetVariable) Then Throw New TSqlError(50000, "Functions may only assign variables with SELECT.")
                    Dim sql = em.Query(q)
                    Dim targets = String.Join(", ", q.SelectElements.Cast(Of SelectSetVariable)().Select(Function(v) em.VarRef(v.Variable.Name)))
                    Dim fromAt = sql.IndexOf(" FROM ", StringComparison.Ordinal)
                    sql = If(fromAt > 0, sql.Substring(0, fromAt) & " INTO " & targets & sql.Substring(fromAt), sql & " INTO " & targets)
                    ' LIMIT 1 makes the assignment take the first row. SQL Server assigns from
                    ' each row in turn, so a multi-row result leaves the last row's values.
                    sb.Append(sql & " LIMIT 1; ")
                Case TypeOf st Is IfStatement
                    Dim i = DirectCast(st, IfStatement)
                    sb.Append($"IF {em.Pred(i.Predicate)} THEN {RoutineBody(em, {i.ThenStatement}, decls)}")
                    If i.ElseStatement IsNot Nothing Then sb.Append($" ELSE {RoutineBody(em, {i.ElseStatement}, decls)}")
                    sb.Append(" END IF; ")
                Case TypeOf st Is WhileStatement
                    Dim w = DirectCast(st, WhileStatement)
                    sb.Append($"WHILE {em.Pred(w.Predicate)} DO {RoutineBody(em, {w.Statement}, decls)} END WHILE; ")
                Case TypeOf st Is BeginEndBlockStatement
                    sb.Append(RoutineBody(em, DirectCast(st, BeginEndBlockStatement).StatementList.Statements, decls))
                Case TypeOf st Is ReturnStatement
                    sb.Append($"RETURN {em.F(DirectCast(st, ReturnStatement).Expression)}; ")
                ' SET options inside a function are silently skipped here, while SQL Server
                ' rejects them as a side-effecting operator within a function.
                Case TypeOf st Is PredicateSetStatement
                Case Else
                    Throw New TSqlError(50000, "This statement is not supported inside functions by the stand-in: " & st.GetType().Name)
            End Select
        Next
        Return sb.ToString()
    End Function

    Public Function IsUserFunction(schema As String, name As String) As Boolean
        Return Catalog.RegFind(S.Db, Catalog.MariaName(S.Database), "FN", Catalog.TableName(schema, name).ToLowerInvariant()).Type IsNot Nothing
    End Function

    Public Function UserFunctionCall(em As Emitter, target As MultiPartIdentifier, fc As FunctionCall) As String
        Dim ids = If(target Is Nothing, New List(Of String), target.Identifiers.Select(Function(i) i.Value).ToList())
        Dim schema = If(ids.Count > 0, ids.Last(), Nothing)
        Dim db = If(ids.Count > 1, ids(ids.Count - 2), S.Database)
        Dim mname = Catalog.TableName(schema, fc.FunctionName.Value).ToLowerInvariant()
        Dim found = Catalog.RegFind(S.Db, Catalog.MariaName(db), "FN", mname)
        If found.Type Is Nothing Then
            Throw New TSqlError(4121, $"Cannot find either column ""{schema}"" or the user-defined function or aggregate ""{String.Join(".", ids)}.{fc.FunctionName.Value}"", or the name is ambiguous.")
        End If
        Return $"{Catalog.Q(Catalog.MariaName(db))}.{Catalog.Q(mname)}({String.Join(", ", fc.Parameters.Select(Function(p) em.F(p)))})"
    End Function

    Public Function TableFunctionSql(em As Emitter, t As SchemaObjectFunctionTableReference) As String
        Dim n = t.SchemaObject
        Dim found = Catalog.RegFind(S.Db, DbOf(n), "IF,TF", MName(n))
        If found.Type Is Nothing Then Throw New TSqlError(208, $"Invalid object name '{n.BaseIdentifier.Value}'.")
        Dim f = DirectCast(Parse(found.Definition).Batches(0).Statements(0), FunctionStatementBody)
        Dim aliasName = Catalog.Q(If(t.Alias?.Value, n.BaseIdentifier.Value))
        If found.Type = "IF" Then
            Dim saved As New Dictionary(Of String, String)(em.VarText, StringComparer.OrdinalIgnoreCase)
            For i = 0 To f.Parameters.Count - 1
                Dim p = f.Parameters(i)
                Dim argSql = If(i < t.Parameters.Count AndAlso Not TypeOf t.Parameters(i) Is DefaultLiteral, em.F(t.Parameters(i)), em.F(p.Value))
                em.VarText(p.VariableName.Value) = "(" & argSql & ")"
            Next
            Try
                Return "(" & SelectText(em, DirectCast(f.ReturnType, SelectFunctionReturnType).SelectStatement) & ") AS " & aliasName
            Finally
                em.VarText.Clear()
                For Each kv In saved
                    em.VarText(kv.Key) = kv.Value
                Next
            End Try
        End If
        ' Multi-statement function: run its body now and read the table it filled.
        Dim inner As New Scope With {.InProc = True, .Silent = True, .Depth = Sc.Depth + 1, .ProcName = found.Name}
        For i = 0 To f.Parameters.Count - 1
            Dim p = f.Parameters(i)
            Dim pt = SqlType.FromRef(p.DataType)
            Dim v = If(i < t.Parameters.Count AndAlso Not TypeOf t.Parameters(i) Is DefaultLiteral, Eval(t.Parameters(i)), Eval(p.Value))
            inner.Vars(p.VariableName.Value) = New Variable With {.Name = p.VariableName.Value, .Type = pt, .Value = pt.Coerce(v)}
        Next
        Dim eng As New Engine(S, inner)
        Dim rt = DirectCast(f.ReturnType, TableValuedFunctionReturnType).DeclareTableVariableBody
        eng.DeclareTableVariableBody(rt)
        Try
            eng.ExecList(f.StatementList.Statements)
        Catch r As ReturnSignal
        End Try
        Return Catalog.Q(inner.TableVars(rt.VariableName.Value)) & " AS " & aliasName
    End Function

    Public Function CallProcedure(name As String, args As List(Of ProcArg), fromRpc As Boolean) As Integer
        Dim parts = SplitName(name)
        Dim baseName = parts.Last()
        ' A ";number" suffix is cut off, so name;2 runs the procedure stored under the plain name.
        ' SQL Server keeps numbered procedures in a group as separate procedures.
        If baseName.Contains(";"c) Then baseName = baseName.Substring(0, baseName.IndexOf(";"c))
        Dim schema = If(parts.Count >= 2, parts(parts.Count - 2), Nothing)
        Dim db = If(parts.Count >= 3 AndAlso parts(parts.Count - 3) <> "", parts(parts.Count - 3), S.Database)
        Dim mdb = Catalog.MariaName(db)
        Dim reg = Catalog.RegFind(S.Db, mdb, "P", Catalog.TableName(schema, baseName).ToLowerInvariant())
        If reg.Type Is Nothing Then
            If baseName.StartsWith("sp_", StringComparison.OrdinalIgnoreCase) OrElse baseName.StartsWith("xp_", StringComparison.OrdinalIgnoreCase) Then
                Return SystemProcedure(baseName.ToLowerInvariant(), args)
            End If
            Throw New TSqlError(2812, $"Could not find stored procedure '{name}'.")
        End If
        Dim body = DirectCast(Parse(reg.Definition).Batches(0).Statements(0), ProcedureStatementBody)
        Dim inner As New Scope With {.InProc = True, .ProcName = reg.Name, .Depth = Sc.Depth + 1}
        Dim eng As New Engine(S, inner)
        ' Named and unnamed arguments may be mixed in any order here. SQL Server rejects an
        ' unnamed argument that follows a named one.
        Dim positional = args.Where(Function(a) String.IsNullOrEmpty(a.Name)).ToList()
        Dim named = args.Where(Function(a) Not String.IsNullOrEmpty(a.Name)).ToList()
        For Each a In named
            If Not body.Parameters.Any(Function(p) p.VariableName.Value.Equals(a.Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New TSqlError(8145, $"{a.Name} is not a parameter for procedure {reg.Name}.", 11)
            End If
        Next
        If positional.Count > body.Parameters.Count Then Throw New TSqlError(8144, $"Procedure or function {reg.Name} has too many arguments specified.")
        For i = 0 To body.Parameters.Count - 1
            Dim p = body.Parameters(i)
            Dim pname = p.VariableName.Value
            Dim t = SqlType.FromRef(p.DataType)
            Dim a = named.FirstOrDefault(Function(x) x.Name.Equals(pname, StringComparison.OrdinalIgnoreCase))
            If a Is Nothing AndAlso i < positional.Count Then a = positional(i)
            Dim v As Object
            If a Is Nothing OrElse a.IsDefault Then
                If p.Value IsNot Nothing Then
                    v = eng.Eval(p.Value)
                ElseIf p.Modifier = ParameterModifier.Output AndAlso a IsNot Nothing Then
                    v = DBNull.Value
                Else
                    Throw New TSqlError(201, $"Procedure or function '{reg.Name}' expects parameter '{pname}', which was not supplied.")
                End If
            Else
                v = a.Value
            End If
            If a IsNot Nothing Then a.BoundName = pname
            inner.Vars(pname) = New Variable With {.Name = pname, .Type = t, .Value = t.Coerce(v)}
        Next
        Dim status = 0
        Dim saved = S.SaveOptions()
        Try
            eng.ExecList(body.StatementList.Statements)
        Catch r As ReturnSignal
            status = r.Value
        Finally
            S.RestoreOptions(saved)
            For Each tt In inner.TempTables
                Try
                    S.Exec("DROP TEMPORARY TABLE IF EXISTS " & Catalog.Q(tt))
                Catch
                End Try
            Next
        End Try
        ' Values are copied back to every argument marked OUTPUT, even when the parameter was not
        ' declared OUTPUT. SQL Server raises an error for that mismatch.
        For Each a In args.Where(Function(x) x.IsOutput AndAlso x.BoundName IsNot Nothing)
            a.Value = inner.Vars(a.BoundName).Value
        Next
        Return status
    End Function

    Public Shared Function SplitName(text As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim sb As New StringBuilder()
        Dim i = 0
        While i < text.Length
            Dim c = text(i)
            If c = "["c Then
                Dim j = i + 1
                While j < text.Length
                    If text(j) = "]"c Then
                        If j + 1 < text.Length AndAlso text(j + 1) = "]"c Then sb.Append("]"c) : j += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(text(j)) : j += 1
                End While
                i = j + 1
            ElseIf c = """"c Then
                Dim j = text.IndexOf(""""c, i + 1)
                If j < 0 Then j = text.Length
                sb.Append(text.Substring(i + 1, j - i - 1)) : i = j + 1
            ElseIf c = "."c Then
                parts.Add(sb.ToString()) : sb.Clear() : i += 1
            Else
                sb.Append(c) : i += 1
            End If
        End While
        parts.Add(sb.ToString().Trim())
        Return parts
    End Function

    Private Sub ExecExecute(st As ExecuteStatement)
        Dim spec = st.ExecuteSpecification
        If TypeOf spec.ExecutableEntity Is ExecutableStringList Then
            Dim text = String.Concat(DirectCast(spec.ExecutableEntity, ExecutableStringList).Strings.Select(Function(s) TdsType.ToText(Eval(s))))
            Dim eng As New Engine(S, New Scope With {.InProc = Sc.InProc, .Depth = Sc.Depth + 1, .ProcName = Sc.ProcName})
            Dim saved = S.SaveOptions()
            Try
                eng.RunInScope(text)
            Finally
                S.RestoreOptions(saved)
            End Try
            Return
        End If
        Dim pr = DirectCast(spec.ExecutableEntity, ExecutableProcedureReference)
        Dim name As String
        If pr.ProcedureReference.ProcedureVariable IsNot Nothing Then
            name = CStr(GetVar(pr.ProcedureReference.ProcedureVariable.Name))
        Else
            name = String.Join(".", pr.ProcedureReference.ProcedureReference.Name.Identifiers.Select(Function(i) "[" & i.Value.Replace("]", "]]") & "]"))
        End If
        Dim args As New List(Of ProcArg)
        For Each p In pr.Parameters
            Dim a As New ProcArg With {.Name = p.Variable?.Name, .IsOutput = p.IsOutput}
            If TypeOf p.ParameterValue Is DefaultLiteral Then
                a.IsDefault = True
            Else
                a.Value = Eval(p.ParameterValue)
            End If
            If p.IsOutput AndAlso TypeOf p.ParameterValue Is VariableReference Then a.OutVar = DirectCast(p.ParameterValue, VariableReference).Name
            args.Add(a)
        Next
        Dim status = CallProcedure(name, args, False)
        For Each a In args.Where(Function(x) x.OutVar IsNot Nothing)
            Assign(a.OutVar, AssignmentKind.Equals, a.Value)
        Next
        If spec.Variable IsNot Nothing Then Assign(spec.Variable.Name, AssignmentKind.Equals, status)
    End Sub

    ' ------------------------------------------------------------------ system procedures

    Private Function ArgMap(args As List(Of ProcArg), names As String()) As Dictionary(Of String, Object)
        Dim map As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim pos = 0
        For Each a In args
            If String.IsNullOrEmpty(a.Name) Then
                If pos < names.Length Then map(names(pos)) = a.Value
                pos += 1
            Else
                map(a.Name) = a.Value
            End If
        Next
        Return map
    End Function

    Private Shared Function Str(map As Dictionary(Of String, Object), key As String) As String
        Dim v As Object = Nothing
        If Not map.TryGetValue(key, v) OrElse v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        Return TdsType.ToText(v)
    End Function

    Private Function SystemProcedure(name As String, args As List(Of ProcArg)) As Integer
        Select Case name
            Case "sp_executesql"
                Dim map = ArgMap(args, {"@stmt", "@params"})
                Dim declared = ParseParamDecl(If(Str(map, "@params"), ""))
                Dim inner As New Scope With {.InProc = True, .Depth = Sc.Depth + 1}
                Dim rest = args.Skip(2).ToList()
                For i = 0 To declared.Count - 1
                    Dim d = declared(i)
                    Dim a = rest.FirstOrDefault(Function(x) d.Name.Equals(x.Name, StringComparison.OrdinalIgnoreCase))
                    If a Is Nothing AndAlso i < rest.Count AndAlso String.IsNullOrEmpty(rest(i).Name) Then a = rest(i)
                    If a IsNot Nothing Then a.BoundName = d.Name
                    ' A declared parameter with no matching argument silently becomes NULL here.
                    ' SQL Server's sp_executesql raises an error that the parameter was not
                    ' supplied, unless it has no declaration.
                    inner.Vars(d.Name) = New Variable With {.Name = d.Name, .Type = d.Type, .Value = d.Type.Coerce(If(a Is Nothing, DBNull.Value, a.Value))}
                Next
                Dim eng As New Engine(S, inner)
                Dim saved = S.SaveOptions()
                Try
                    eng.RunInScope(Str(map, "@stmt"))
                Finally
                    S.RestoreOptions(saved)
                End Try
                For Each a In rest.Where(Function(x) x.IsOutput AndAlso x.BoundName IsNot Nothing)
                    a.Value = inner.Vars(a.BoundName).Value
                Next
                Return 0
            Case "sp_rename"
                Dim map = ArgMap(args, {"@objname", "@newname", "@objtype"})
                Rename(Str(map, "@objname"), Str(map, "@newname"), If(Str(map, "@objtype"), "").ToUpperInvariant())
                W.Message(False, 15477, 1, 10, "Caution: Changing any part of an object name could break scripts and stored procedures.", "sp_rename", 1)
                Return 0
            Case "sp_addextendedproperty"
                ' The eBook script marks the CRM master tables (sys.extended_properties, CLS_CRM_LISTCATALOG).
                Dim map = ArgMap(args, {"@name", "@value", "@level0type", "@level0name", "@level1type", "@level1name", "@level2type", "@level2name"})
                Dim parent = If(Str(map, "@level1name") Is Nothing, "", Catalog.TableName(Str(map, "@level0name"), Str(map, "@level1name")).ToLowerInvariant())
                Catalog.RegPut(S.Db, Catalog.MariaName(S.Database), "EP", Str(map, "@name").ToLowerInvariant(), Str(map, "@name"), If(Str(map, "@level0name"), "dbo"), parent, If(Str(map, "@level2name"), ""), Str(map, "@value"))
                Return 0
            ' Only sp_executesql, sp_rename and sp_addextendedproperty exist here; any other sp_
            ' or xp_ name raises 2812 "Could not find stored procedure", although SQL Server
            ' provides many more system procedures.
            Case Else
                Throw New TSqlError(2812, $"Could not find stored procedure '{name}'.")
        End Select
    End Function

    Private Sub Rename(objName As String, newName As String, objType As String)
        If objName Is Nothing OrElse newName Is Nothing Then Throw New TSqlError(15248, "Either the parameter @objname is ambiguous or the claimed @objtype is wrong.", 11)
        Dim parts = SplitName(objName)
        Dim mdb = Catalog.MariaName(S.Database)
        Select Case objType
            Case ""
                Dim schema = If(parts.Count > 1, parts(parts.Count - 2), Nothing)
                Dim oldM = Catalog.TableName(schema, parts.Last()).ToLowerInvariant()
                Dim newM = Catalog.TableName(schema, SplitName(newName).Last()).ToLowerInvariant()
                If Not Catalog.TableExists(S.Db, mdb, oldM) Then
                    Throw New TSqlError(15248, "Either the parameter @objname is ambiguous or the claimed @objtype is wrong.", 11)
                End If
                S.Exec($"RENAME TABLE {Catalog.Q(oldM)} TO {Catalog.Q(newM)}")
                S.Exec($"UPDATE {Catalog.Q(mdb)}.{Catalog.Q(Catalog.Registry)} SET mname = {Catalog.Lit(newM)}, name = {Catalog.Lit(SplitName(newName).Last())} WHERE type IN ('U','V') AND mname = {Catalog.Lit(oldM)}")
                S.Exec($"UPDATE {Catalog.Q(mdb)}.{Catalog.Q(Catalog.Registry)} SET parent = {Catalog.Lit(newM)} WHERE parent = {Catalog.Lit(oldM)}")
                S.Exec($"UPDATE {Catalog.Q(mdb)}.{Catalog.Q(Catalog.Registry)} SET mname = {Catalog.Lit(newM)} WHERE type = 'PK' AND mname = {Catalog.Lit(oldM)}")
            ' Only tables and views with no @objtype can be renamed, always in the current
            ' database. A COLUMN, INDEX or other @objtype raises 50000, whereas SQL Server renames
            ' columns, indexes and other objects.
            Case Else
                Throw New TSqlError(50000, $"sp_rename of a {objType} is not supported by the stand-in.")
        End Select
        Catalog.InvalidateColumns()
    End Sub

    ' ------------------------------------------------------------------ object and server functions

    Public Function ObjectId(name As String, type As String) As Object
        If String.IsNullOrEmpty(name) Then Return DBNull.Value
        Dim parts = SplitName(name)
        Dim baseName = parts.Last()
        ' A temp table gets a made-up negative id from the name's string hash, which .NET
        ' randomises per process, so the id is stable only within one run. The type argument is
        ' not checked for temp tables, unlike SQL Server's OBJECT_ID.
        If baseName.StartsWith("#") Then
            Try
                S.Exec("SELECT 1 FROM " & Catalog.Q(baseName) & " LIMIT 0")
                Return -(Math.Abs(baseName.ToLowerInvariant().GetHashCode()) Mod 1000000000) - 1
            Catch ex As MySqlException
                Return DBNull.Value
            End Try
        End If
        Dim schema = If(parts.Count > 1 AndAlso parts(parts.Count - 2) <> "", parts(parts.Count - 2), "dbo")
        Dim db = If(parts.Count > 2 AndAlso parts(parts.Count - 3) <> "", parts(parts.Count - 3), S.Database)
        If Catalog.DatabaseName(S.Db, db) Is Nothing Then Return DBNull.Value
        Dim em As New Emitter(Me)
        Dim sql = $"SELECT o.object_id, o.type FROM {Catalog.View("sys", "objects", db)} o WHERE o.name = {em.Param(baseName)} AND o.schema_name = {em.Param(schema)}"
        For Each row In ReadRows(em, sql)
            If type Is Nothing OrElse CStr(row(1)).Trim().Equals(type.Trim(), StringComparison.OrdinalIgnoreCase) Then Return row(0)
        Next
        Return DBNull.Value
    End Function

    Public Function DatabaseById(id As Integer) As String
        Dim rows = ReadRows(New Emitter(Me), $"SELECT name FROM {Catalog.View("sys", "databases", S.Database)} d WHERE database_id = {id}")
        ' An unknown id returns the current database name here, whereas SQL Server's DB_NAME
        ' returns NULL for an id that does not exist.
        Return If(rows.Count > 0, CStr(rows(0)(0)), S.Database)
    End Function

    Public Function ServerProperty(p As String) As Object
        Select Case If(p, "").ToLowerInvariant()
            Case "servername" : Return Program.ServerName
            ' Only ServerName is known; every other property gives NULL here, while SQL Server
            ' returns values for properties such as ProductVersion or Edition.
            Case Else : Return DBNull.Value
        End Select
    End Function

    ' ------------------------------------------------------------------ BACKUP / RESTORE

    Private Shared Function DevicePath(devices As IList(Of DeviceInfo), eng As Engine) As String
        ' Only the first device is used, so a backup striped over several files writes just one,
        ' and a logical backup device is refused. SQL Server writes to every listed device.
        If devices.Count = 0 OrElse devices(0).PhysicalDevice Is Nothing Then Throw New TSqlError(3201, "Only DISK backup devices are supported by the stand-in.")
        Dim p = TdsType.ToText(eng.Eval(devices(0).PhysicalDevice)).Replace("\"c, "/"c)
        Dim drive = RegularExpressions.Regex.Match(p, "^([A-Za-z]):/")
        If drive.Success Then p = Path.Combine(Program.DataDir, "drive_" & drive.Groups(1).Value.ToLowerInvariant(), p.Substring(3))
        ' A bare file name is in the server's own folder, as SQL Server's backup folder, not in the stand-in's working folder.
        If Not Path.IsPathRooted(p) Then p = Path.Combine(Program.DataDir, p)
        Return p
    End Function

    Private Function ToolArgs() As String
        Dim b As New MySqlConnectionStringBuilder(Program.MariaDbConnection)
        Dim a = "--no-defaults "
        If b.Server.StartsWith("/") Then a &= $"--socket=""{b.Server}"" " Else a &= $"--host=""{b.Server}"" --port={b.Port} "
        a &= $"--user=""{b.UserID}"" "
        If Not String.IsNullOrEmpty(b.Password) Then a &= $"--password=""{b.Password}"" "
        Return a
    End Function

    Private Sub BackupDatabase(st As BackupDatabaseStatement)
        Dim dbName = If(st.DatabaseName.Identifier IsNot Nothing, st.DatabaseName.Identifier.Value, TdsType.ToText(Eval(DirectCast(st.DatabaseName.ValueExpression, ScalarExpression))))
        Dim real = Catalog.DatabaseName(S.Db, dbName)
        If real Is Nothing Then Throw New TSqlError(911, $"Database '{dbName}' does not exist. Make sure that the name is entered correctly.")
        If S.TranCount > 0 Then Throw New TSqlError(3021, "Cannot perform a backup or restore operation within a transaction.")
        Dim file = DevicePath(st.Devices, Me)
        Dim dir = Path.GetDirectoryName(file)
        If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then
            Throw New TSqlError(3201, $"Cannot open backup device '{file}'. Operating system error 3(The system cannot find the path specified.).")
        End If
        Dim started = DateTime.Now
        Dim psi As New ProcessStartInfo(Program.FindTool("mariadb-dump"), ToolArgs() & "--single-transaction --routines --skip-comments " & Catalog.Q(Catalog.MariaName(real)).Replace("`", "")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            ' File.Create replaces any existing file, so each backup overwrites the previous one.
            ' SQL Server appends a new backup set by default and overwrites only WITH INIT or
            ' FORMAT. Options such as DIFFERENTIAL, COPY_ONLY or COMPRESSION are ignored.
            Using fs = System.IO.File.Create(file)
                Dim header = Encoding.UTF8.GetBytes($"-- SQL Server stand-in backup; database: {real}; date: {started:yyyy-MM-dd HH:mm:ss}" & vbLf)
                fs.Write(header, 0, header.Length)
                ' The definers are left out of the dump (mariadbd runs without grant tables, so each is the empty user,
                ' which a restore refuses for a view or function); read as Latin-1 so every byte goes through unchanged.
                Using r As New StreamReader(p.StandardOutput.BaseStream, Encoding.Latin1), w As New StreamWriter(fs, Encoding.Latin1) With {.NewLine = vbLf}
                    Dim line = r.ReadLine()
                    While line IsNot Nothing
                        w.WriteLine(If(line.StartsWith("INSERT INTO "), line, RegularExpressions.Regex.Replace(line, "DEFINER=([`""])[^`""]*\1(@([`""])[^`""]*\3)?\s*", "")))
                        line = r.ReadLine()
                    End While
                End Using
            End Using
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New TSqlError(3013, "BACKUP DATABASE is terminating abnormally. " & err.Result)
        End Using
        S.Exec($"INSERT INTO msdb.`backupset` (database_name, name, type, backup_start_date, backup_finish_date, physical_device_name) VALUES ({Catalog.Lit(real)}, {Catalog.Lit(real)}, 'D', '{started:yyyy-MM-dd HH:mm:ss.fff}', NOW(3), {Catalog.Lit(file)})")
        W.Message(False, 3014, 1, 0, $"BACKUP DATABASE successfully processed database '{real}' to '{file}'.", "", 1)
        Done()
    End Sub

    Private Shared Function BackupHeader(file As String) As (Database As String, [Date] As DateTime)
        Using r As New StreamReader(file)
            Dim line = r.ReadLine()
            Dim m = RegularExpressions.Regex.Match(If(line, ""), "^-- SQL Server stand-in backup; database: (.*); date: (.*)$")
            If Not m.Success Then Throw New TSqlError(3241, $"The media family on device '{file}' is incorrectly formed. SQL Server cannot process this media family.")
            Return (m.Groups(1).Value, DateTime.ParseExact(m.Groups(2).Value, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
        End Using
    End Function

    Private Sub RestoreDatabase(st As RestoreStatement)
        Dim file = DevicePath(st.Devices, Me)
        If Not System.IO.File.Exists(file) Then Throw New TSqlError(3201, $"Cannot open backup device '{file}'. Operating system error 2(The system cannot find the file specified.).")
        Dim header = BackupHeader(file)
        Dim em As New Emitter(Me)
        Select Case st.Kind
            Case RestoreStatementKind.HeaderOnly
                ' Only a subset of SQL Server's HEADERONLY columns is returned. Version, type,
                ' position and collation are fixed values here, whatever the backup holds; only
                ' the names, dates and size come from the file.
                RunQuery(em, $"SELECT {em.Param(header.Database)} AS BackupName, NULL AS BackupDescription, 1 AS BackupType, NULL AS ExpirationDate, 0 AS Compressed, 1 AS Position, 2 AS DeviceType, " &
                             $"{em.Param(S.LoginName)} AS UserName, {em.Param(Program.ServerName)} AS ServerName, {em.Param(header.Database)} AS DatabaseName, 904 AS DatabaseVersion, " &
                             $"{em.Param(header.Date)} AS DatabaseCreationDate, {em.Param(New FileInfo(file).Length)} AS BackupSize, {em.Param(header.Date)} AS BackupStartDate, {em.Param(header.Date)} AS BackupFinishDate, " &
                             "'SQL_Latin1_General_CP1_CI_AS' AS Collation, 'FULL' AS RecoveryModel")
                Return
            Case RestoreStatementKind.FileListOnly
                Dim dir = Path.Combine(Program.DataDir, "db") & "/"
                RunQuery(em, $"SELECT {em.Param(header.Database)} AS LogicalName, {em.Param(dir & header.Database & ".mdf")} AS PhysicalName, 'D' AS Type, 'PRIMARY' AS FileGroupName, 8388608 AS Size, 35184372080640 AS MaxSize, 1 AS FileId " &
                             $"UNION ALL SELECT {em.Param(header.Database & "_log")}, {em.Param(dir & header.Database & "_log.ldf")}, 'L', NULL, 8388608, 2199023255552, 2")
                Return
            Case RestoreStatementKind.Database
            Case Else
                Throw New TSqlError(50000, $"RESTORE {st.Kind} is not supported by the stand-in.")
        End Select
        Dim target = If(st.DatabaseName.Identifier IsNot Nothing, st.DatabaseName.Identifier.Value, TdsType.ToText(Eval(DirectCast(st.DatabaseName.ValueExpression, ScalarExpression))))
        Dim replace = st.Options.Any(Function(o) o.OptionKind = RestoreOptionKind.Replace)
        Dim existing = Catalog.DatabaseName(S.Db, target)
        If existing IsNot Nothing Then
            If Not replace AndAlso Not existing.Equals(header.Database, StringComparison.OrdinalIgnoreCase) Then
                Throw New TSqlError(3154, $"The backup set holds a backup of a database other than the existing '{existing}' database.")
            End If
            ' Only the calling session's own database is refused. SQL Server also refuses a
            ' restore while any other session is using the database, since the restore needs
            ' exclusive access. MOVE and other WITH options besides REPLACE are ignored.
            If existing.Equals(S.Database, StringComparison.OrdinalIgnoreCase) Then Throw New TSqlError(3102, $"RESTORE cannot process database '{existing}' because it is in use by this session.")
            S.Exec("DROP DATABASE " & Catalog.Q(Catalog.MariaName(existing)))
        End If
        Dim mdb = Catalog.MariaName(target)
        S.Exec("CREATE DATABASE " & Catalog.Q(mdb) & " CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci")
        Catalog.Forget(mdb)
        Dim psi As New ProcessStartInfo(Program.FindTool("mariadb"), ToolArgs() & mdb) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardError = True}
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Using fs = System.IO.File.OpenRead(file)
                fs.CopyTo(p.StandardInput.BaseStream)
            End Using
            p.StandardInput.Close()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New TSqlError(3013, "RESTORE DATABASE is terminating abnormally. " & err.Result)
        End Using
        Catalog.EnsureRegistry(S.Db, mdb)
        Catalog.RegisterDatabase(S.Db, target)
        W.Message(False, 3014, 1, 0, $"RESTORE DATABASE successfully processed database '{target}'.", "", 1)
        Done()
    End Sub
End Class
