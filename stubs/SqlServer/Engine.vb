' SQL Server stand-in: runs T-SQL. Control flow, variables, procedures and transactions are
' interpreted here; each data statement is written as MariaDB SQL (Emitter) and run on MariaDB, and
' its rows go back to the client as TDS tokens.
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports MySqlConnector
Imports System.Data.Common

Public Class Variable
    Public Name As String
    Public Type As SqlType
    Public Value As Object = DBNull.Value
End Class

''' <summary>One batch or one procedure call: its variables and identity.</summary>
Public Class Scope
    Public Vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
    Public ScopeIdentity As Object = DBNull.Value
    Public InProc As Boolean
    Public ProcName As String = ""
    Public Depth As Integer
    Public TempTables As New List(Of String)
    Public TableVars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Cursors As New Dictionary(Of String, CursorState)(StringComparer.OrdinalIgnoreCase)
    Public FetchStatus As Integer = -1
    Public ErrorInfo As TSqlError
    Public Silent As Boolean
End Class

Public Class CursorState
    Public Query As SelectStatement
    Public Rows As List(Of Object())
    Public Position As Integer = -1
End Class

Public Class ReturnSignal
    Inherits Exception
    Public ReadOnly Value As Integer
    Public Sub New(v As Integer)
        Value = v
    End Sub
End Class

Partial Public Class Engine
    Public Const Unnamed As String = "__unnamed_"
    Public ReadOnly S As Session
    Public Sc As Scope
    Private Shared _tableVarSeq As Integer

    Public Sub New(session As Session, scope As Scope)
        S = session : Sc = scope
    End Sub

    Private ReadOnly Property W As TdsWriter
        Get
            Return S.W
        End Get
    End Property

    ' ------------------------------------------------------------------ entry points

    Private Shared ReadOnly SetPrefix As New RegularExpressions.Regex("^\s*SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*;?", RegularExpressions.RegexOptions.IgnoreCase)

    Public Sub RunBatchText(text As String)
        ' SqlClient prefixes schema/key-info commands with these options (NO_BROWSETABLE is not T-SQL ScriptDom knows).
        Do
            Dim m = SetPrefix.Match(text)
            If Not m.Success Then Exit Do
            Dim isOn = m.Groups(2).Value.Equals("ON", StringComparison.OrdinalIgnoreCase)
            If m.Groups(1).Value.Equals("FMTONLY", StringComparison.OrdinalIgnoreCase) Then S.FmtOnly = isOn Else S.Browse = isOn
            text = text.Substring(m.Length)
        Loop
        If text.Trim().Length = 0 Then Return
        Dim script = Parse(text)
        For Each batch In script.Batches
            Sc.Vars.Clear()
            Try
                ExecList(batch.Statements)
            Catch r As ReturnSignal
            End Try
        Next
    End Sub

    Public Shared Function Parse(text As String) As TSqlScript
        Dim parser As New TSql160Parser(True)
        Dim errors As IList(Of ParseError) = Nothing
        Dim frag = parser.Parse(New StringReader(text), errors)
        If errors IsNot Nothing AndAlso errors.Count > 0 Then
            Dim e = errors(0)
            ' Every syntax error comes out here as number 102, and only the first parse error is
            ' reported. SQL Server also uses other numbers, such as 156 for incorrect syntax near
            ' a keyword.
            Throw New TSqlError(102, $"{e.Message} (line {e.Line}, column {e.Column})", 15)
        End If
        Return DirectCast(frag, TSqlScript)
    End Function

    Public Sub RunRpc(procName As String, params As List(Of RpcParam))
        Dim outputs As New List(Of (Name As String, Type As TdsType, Value As Object))
        Dim status = 0
        If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            If params.Count = 0 Then Throw New TSqlError(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
            Dim stmt = CStr(params(0).Value)
            Dim decl = If(params.Count > 1 AndAlso Not TypeOf params(1).Value Is DBNull, CStr(params(1).Value), "")
            Dim declared = ParseParamDecl(decl)
            Dim values As New Dictionary(Of String, RpcParam)(StringComparer.OrdinalIgnoreCase)
            For i = 2 To params.Count - 1
                Dim p = params(i)
                Dim name = If(String.IsNullOrEmpty(p.Name), If(i - 2 < declared.Count, declared(i - 2).Name, "@_" & i), p.Name)
                values(name) = p
            Next
            Dim inner As New Scope With {.InProc = True, .Depth = Sc.Depth + 1}
            For Each d In declared
                Dim p As RpcParam = Nothing
                Dim v As Object = DBNull.Value
                If values.TryGetValue(d.Name, p) Then v = p.Value
                inner.Vars(d.Name) = New Variable With {.Name = d.Name, .Type = d.Type, .Value = d.Type.Coerce(v)}
            Next
            Dim eng As New Engine(S, inner)
            Dim saved = S.SaveOptions()
            Try
                eng.RunInScope(stmt)
            Finally
                S.RestoreOptions(saved)
            End Try
            For Each p In params.Skip(2).Where(Function(x) x.IsOutput)
                Dim v = inner.Vars(p.Name)
                outputs.Add((p.Name, p.Type, v.Value))
            Next
        Else
            Dim args = params.Select(Function(p) New ProcArg With {.Name = p.Name, .Value = p.Value, .IsOutput = p.IsOutput}).ToList()
            status = CallProcedure(procName, args, True)
            For Each a In args.Where(Function(x) x.IsOutput)
                Dim p = params.First(Function(x) x.Name = a.Name)
                outputs.Add((a.Name, p.Type, a.Value))
            Next
        End If
        W.B(&H79) : W.I32(status)
        Dim ordinal = 0
        For Each o In outputs
            Dim t = o.Type
            If t.Kind = "nvarchar" AndAlso t.Length > 0 AndAlso TypeOf o.Value Is String AndAlso CStr(o.Value).Length > t.Length Then t = New TdsType("nvarchar", -1)
            W.B(&HAC) : W.U16(ordinal) : W.BVarChar(o.Name) : W.B(1) : W.I32(0) : W.U16(0)
            t.WriteTypeInfo(W)
            t.WriteValue(W, ConvertForTds(o.Value, t))
            ordinal += 1
        Next
    End Sub

    ''' <summary>Runs statement text with the variables of the current scope (sp_executesql, EXEC('...')).</summary>
    Public Sub RunInScope(text As String)
        Dim script = Parse(text)
        For Each batch In script.Batches
            Try
                ExecList(batch.Statements)
            Catch r As ReturnSignal
            End Try
        Next
    End Sub

    Private Shared Function ParseParamDecl(decl As String) As List(Of Variable)
        Dim list As New List(Of Variable)
        If String.IsNullOrWhiteSpace(decl) Then Return list
        Dim script = Parse("DECLARE " & RegularExpressions.Regex.Replace(decl, "(?<!@)\b(OUTPUT|OUT|READONLY)\b", "", RegularExpressions.RegexOptions.IgnoreCase))
        For Each d In DirectCast(script.Batches(0).Statements(0), DeclareVariableStatement).Declarations
            list.Add(New Variable With {.Name = d.VariableName.Value, .Type = SqlType.FromRef(d.DataType)})
        Next
        Return list
    End Function

    ' ------------------------------------------------------------------ statements

    Public Sub ExecList(stmts As IEnumerable(Of TSqlStatement))
        For Each st In stmts
            If S.TryDepth > 0 Then
                ExecStmt(st)
                Continue For
            End If
            Try
                ExecStmt(st)
            Catch ex As Exception When IsStatementError(ex)
                ' As on SQL Server, a statement-level error is reported and the batch goes on.
                S.WriteError(ex, Sc.ProcName)
                S.BatchFailed = True
            End Try
        Next
    End Sub

    Private Shared ReadOnly StatementErrors As New HashSet(Of Integer) From {2627, 2601, 547, 515, 544, 545, 8101, 8152, 3701, 245, 8134, 1754, 4924, 3728, 2714, 1801, 50000}

    Private Shared Function IsStatementError(ex As Exception) As Boolean
        If TypeOf ex Is ReturnSignal Then Return False
        If Not (TypeOf ex Is TSqlError OrElse TypeOf ex Is MySqlException) Then Return False
        Dim e = ToTSqlError(ex)
        Return e.Severity <= 16 AndAlso StatementErrors.Contains(e.Number)
    End Function

    Public Sub ExecStmt(st As TSqlStatement)
        If S.FmtOnly AndAlso Not (TypeOf st Is SelectStatement OrElse TypeOf st Is SetCommandStatement OrElse TypeOf st Is PredicateSetStatement OrElse
                                 TypeOf st Is DeclareVariableStatement OrElse TypeOf st Is SetVariableStatement OrElse TypeOf st Is IfStatement OrElse
                                 TypeOf st Is BeginEndBlockStatement) Then Return
        Select Case True
            Case TypeOf st Is SelectStatement : ExecSelect(DirectCast(st, SelectStatement))
            Case TypeOf st Is InsertStatement, TypeOf st Is UpdateStatement, TypeOf st Is DeleteStatement : ExecDml(DirectCast(st, DataModificationStatement))
            Case TypeOf st Is DeclareVariableStatement
                For Each d In DirectCast(st, DeclareVariableStatement).Declarations
                    Dim t = SqlType.FromRef(d.DataType)
                    Dim v As New Variable With {.Name = d.VariableName.Value, .Type = t}
                    If d.Value IsNot Nothing Then v.Value = t.Coerce(Eval(d.Value))
                    Sc.Vars(v.Name) = v
                Next
            Case TypeOf st Is DeclareTableVariableStatement : DeclareTableVariable(DirectCast(st, DeclareTableVariableStatement))
            Case TypeOf st Is SetVariableStatement
                Dim sv = DirectCast(st, SetVariableStatement)
                Assign(sv.Variable.Name, sv.AssignmentKind, Eval(sv.Expression))
            Case TypeOf st Is IfStatement
                Dim i = DirectCast(st, IfStatement)
                If Test(i.Predicate) Then
                    ExecStmt(i.ThenStatement)
                ElseIf i.ElseStatement IsNot Nothing Then
                    ExecStmt(i.ElseStatement)
                End If
            Case TypeOf st Is WhileStatement
                Dim w = DirectCast(st, WhileStatement)
                While Test(w.Predicate)
                    ExecStmt(w.Statement)
                End While
            Case TypeOf st Is BeginEndBlockStatement : ExecList(DirectCast(st, BeginEndBlockStatement).StatementList.Statements)
            Case TypeOf st Is ReturnStatement
                Dim r = DirectCast(st, ReturnStatement)
                Throw New ReturnSignal(If(r.Expression Is Nothing, 0, Convert.ToInt32(Eval(r.Expression))))
            Case TypeOf st Is TryCatchStatement
                Dim tc = DirectCast(st, TryCatchStatement)
                Try
                    S.TryDepth += 1
                    Try
                        ExecList(tc.TryStatements.Statements)
                    Finally
                        S.TryDepth -= 1
                    End Try
                Catch ex As Exception When Not TypeOf ex Is ReturnSignal
                    ' The CATCH block here takes any exception except a RETURN, whatever its
                    ' severity. SQL Server's TRY...CATCH does not catch messages of severity 10 or
                    ' lower, and it does not catch errors of severity 20 or higher that end the
                    ' connection.
                    Sc.ErrorInfo = ToTSqlError(ex)
                    S.LastError = Sc.ErrorInfo.Number
                    ExecList(tc.CatchStatements.Statements)
                End Try
            Case TypeOf st Is PrintStatement
                W.Message(False, 0, 1, 0, TdsType.ToText(Eval(DirectCast(st, PrintStatement).Expression)), Sc.ProcName, 1)
            Case TypeOf st Is ThrowStatement
                Dim t = DirectCast(st, ThrowStatement)
                If t.ErrorNumber Is Nothing Then
                    If Sc.ErrorInfo IsNot Nothing Then Throw Sc.ErrorInfo
                    Throw New TSqlError(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block.")
                End If
                ' The error number is not range-checked here, and the severity is always 16. SQL
                ' Server also fixes the severity at 16, but it rejects THROW error numbers below
                ' 50000 with an error of its own.
                Throw New TSqlError(Convert.ToInt32(Eval(t.ErrorNumber)), TdsType.ToText(Eval(t.Message)), 16, Convert.ToInt32(Eval(t.State)))
            Case TypeOf st Is PredicateSetStatement
                Dim p = DirectCast(st, PredicateSetStatement)
                If (p.Options And SetOptions.NoCount) <> 0 Then S.NoCount = p.IsOn
                If (p.Options And SetOptions.FmtOnly) <> 0 Then S.FmtOnly = p.IsOn
                If (p.Options And SetOptions.NoBrowsetable) <> 0 Then S.Browse = p.IsOn
            Case TypeOf st Is SetCommandStatement
                For Each c In DirectCast(st, SetCommandStatement).Commands
                    Dim g = TryCast(c, GeneralSetCommand)
                    If g IsNot Nothing AndAlso g.CommandType = GeneralSetCommandType.DateFormat Then
                        S.DateFormat = Convert.ToString(If(TypeOf g.Parameter Is ColumnReferenceExpression, DirectCast(g.Parameter, ColumnReferenceExpression).MultiPartIdentifier.Identifiers(0).Value, Eval(g.Parameter))).ToLowerInvariant()
                    End If
                Next
            Case TypeOf st Is UseStatement : S.UseDatabase(DirectCast(st, UseStatement).DatabaseName.Value)
            Case TypeOf st Is BeginTransactionStatement : S.BeginTran()
            Case TypeOf st Is CommitTransactionStatement : S.CommitTran()
            Case TypeOf st Is RollbackTransactionStatement
                S.RollbackTran()
            Case TypeOf st Is ExecuteStatement : ExecExecute(DirectCast(st, ExecuteStatement))
            Case TypeOf st Is DeclareCursorStatement
                Dim dc = DirectCast(st, DeclareCursorStatement)
                Sc.Cursors(dc.Name.Value) = New CursorState With {.Query = dc.CursorDefinition.Select}
            Case TypeOf st Is OpenCursorStatement : OpenCursor(DirectCast(st, OpenCursorStatement).Cursor.Name.Value)
            Case TypeOf st Is FetchCursorStatement : FetchCursor(DirectCast(st, FetchCursorStatement))
            Case TypeOf st Is CloseCursorStatement, TypeOf st Is DeallocateCursorStatement
                Dim name = DirectCast(st, CursorStatement).Cursor.Name.Value
                ' An unknown or unopened cursor is ignored silently here. SQL Server raises an
                ' error when CLOSE names a cursor that is not open, or when DEALLOCATE names one
                ' that does not exist.
                If TypeOf st Is DeallocateCursorStatement Then Sc.Cursors.Remove(name) Else If Sc.Cursors.ContainsKey(name) Then Sc.Cursors(name).Rows = Nothing
            ' SQL Server would carry these statements out, for example DBCC returning its output
            ' or ALTER DATABASE changing settings. Here they are accepted and have no effect.
            Case TypeOf st Is DbccStatement, TypeOf st Is CheckpointStatement, TypeOf st Is BackupTransactionLogStatement, TypeOf st Is AlterDatabaseStatement,
                 TypeOf st Is AlterTableTriggerModificationStatement
                ' nothing to do on MariaDB
            Case Else
                ExecDdl(st)
        End Select
    End Sub

    ' ------------------------------------------------------------------ variables

    Public Function FindVar(name As String) As Variable
        Dim v As Variable = Nothing
        If Sc.Vars.TryGetValue(name, v) Then Return v
        Return Nothing
    End Function

    Public Function GetVar(name As String) As Object
        Dim v = FindVar(name)
        If v Is Nothing Then Throw New TSqlError(137, $"Must declare the scalar variable ""{name}"".", 15)
        Return v.Value
    End Function

    Public Sub Assign(name As String, kind As AssignmentKind, value As Object)
        Dim v = FindVar(name)
        If v Is Nothing Then Throw New TSqlError(137, $"Must declare the scalar variable ""{name}"".", 15)
        If kind <> AssignmentKind.Equals Then
            Dim cur = v.Value
            If TypeOf cur Is DBNull OrElse TypeOf value Is DBNull Then
                value = DBNull.Value
            ElseIf v.Type.Cls = "s"c Then
                value = TdsType.ToText(cur) & TdsType.ToText(value)
            Else
                Dim a = Convert.ToDecimal(cur), b = Convert.ToDecimal(value)
                Select Case kind
                    Case AssignmentKind.AddEquals, AssignmentKind.ConcatEquals : value = a + b
                    Case AssignmentKind.SubtractEquals : value = a - b
                    Case AssignmentKind.MultiplyEquals : value = a * b
                    Case AssignmentKind.DivideEquals : value = a / b
                    Case AssignmentKind.ModEquals : value = a Mod b
                End Select
            End If
        End If
        v.Value = v.Type.Coerce(value)
    End Sub

    Public Function TableVariable(name As String) As String
        Dim t As String = Nothing
        If Sc.TableVars.TryGetValue(name, t) Then Return t
        Throw New TSqlError(1087, $"Must declare the table variable ""{name}"".", 15)
    End Function

    Private Sub DeclareTableVariable(d As DeclareTableVariableStatement)
        DeclareTableVariableBody(d.Body)
    End Sub

    Public Sub DeclareTableVariableBody(body As DeclareTableVariableBody)
        Dim tname = "#tv_" & body.VariableName.Value.TrimStart("@"c) & "_" & Threading.Interlocked.Increment(_tableVarSeq)
        Sc.TableVars(body.VariableName.Value) = tname
        Dim em As New Emitter(Me)
        Dim sql = "CREATE TEMPORARY TABLE " & Catalog.Q(tname) & " (" & TableBody(em, body.Definition, tname, Nothing) & ")"
        RunNonQuery(em, sql)
        Sc.TempTables.Add(tname)
    End Sub

    ' ------------------------------------------------------------------ evaluation

    ''' <summary>True when the expression reads no table (so it can be computed before the statement runs).</summary>
    Public Function IsConstant(x As TSqlFragment) As Boolean
        Dim v As New ConstantVisitor()
        x.Accept(v)
        Return v.Constant
    End Function

    Private Class ConstantVisitor
        Inherits TSqlFragmentVisitor
        Public Constant As Boolean = True
        Public Overrides Sub Visit(node As ColumnReferenceExpression)
            Constant = False
        End Sub
        Public Overrides Sub Visit(node As ScalarSubquery)
            Constant = False
        End Sub
    End Class

    Public Function Eval(x As ScalarExpression) As Object
        If x Is Nothing Then Return DBNull.Value
        Select Case True
            Case TypeOf x Is StringLiteral : Return DirectCast(x, StringLiteral).Value
            Case TypeOf x Is IntegerLiteral
                Dim l As Long
                If Long.TryParse(DirectCast(x, IntegerLiteral).Value, l) Then Return l
            Case TypeOf x Is NullLiteral : Return DBNull.Value
            Case TypeOf x Is IdentifierLiteral : Return DirectCast(x, IdentifierLiteral).Value
            Case TypeOf x Is VariableReference : Return GetVar(DirectCast(x, VariableReference).Name)
            Case TypeOf x Is UnaryExpression AndAlso TypeOf DirectCast(x, UnaryExpression).Expression Is IntegerLiteral AndAlso
                 DirectCast(x, UnaryExpression).UnaryExpressionType = UnaryExpressionType.Negative
                Return -CLng(DirectCast(DirectCast(x, UnaryExpression).Expression, IntegerLiteral).Value)
            Case TypeOf x Is ColumnReferenceExpression
                ' A bare word such as in SET DATEFORMAT dmy or a procedure argument without quotes.
                Dim c = DirectCast(x, ColumnReferenceExpression)
                If c.MultiPartIdentifier IsNot Nothing AndAlso c.MultiPartIdentifier.Count = 1 Then Return c.MultiPartIdentifier.Identifiers(0).Value
        End Select
        Dim em As New Emitter(Me)
        Dim sql = "SELECT " & em.F(x)
        Using cmd = Command(em, sql)
            Dim r = cmd.ExecuteScalar()
            Return If(r, DBNull.Value)
        End Using
    End Function

    Public Function Test(p As BooleanExpression) As Boolean
        Dim em As New Emitter(Me)
        Using cmd = Command(em, "SELECT CASE WHEN " & em.Pred(p) & " THEN 1 ELSE 0 END")
            Return Convert.ToInt32(cmd.ExecuteScalar()) = 1
        End Using
    End Function

    Public Function Command(em As Emitter, sql As String) As MySqlCommand
        If Program.Verbose Then Console.WriteLine($"[{S.Spid}]   -> {sql}")
        Dim cmd As New MySqlCommand(sql, S.Db)
        cmd.Parameters.AddRange(em.Params.ToArray())
        Return cmd
    End Function

    Public Function ParseDate(text As String) As DateTime?
        Dim t = text.Trim()
        Dim formats As New List(Of String) From {"yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
            "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyy/M/d", "yyyy/M/d H:mm:ss", "yyyy-MM-dd HH:mm", "yyyy/MM/dd HH:mm:ss.FFF"}
        If S.DateFormat = "dmy" Then
            formats.AddRange({"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yyyy HH:mm:ss", "d/M/yyyy H:mm:ss", "dd-MM-yyyy", "dd.MM.yyyy", "dd/MM/yyyy HH:mm"})
        Else
            formats.AddRange({"MM/dd/yyyy", "M/d/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "MM-dd-yyyy", "MM/dd/yyyy HH:mm"})
        End If
        Dim d As DateTime
        If DateTime.TryParseExact(t, formats.ToArray(), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        If t.Length >= 8 AndAlso Char.IsDigit(t(0)) AndAlso DateTime.TryParse(t, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function

    ' ------------------------------------------------------------------ results

    Private Sub StatementDone(curCmd As Integer, count As Long, counted As Boolean)
        If Sc.Silent Then Return
        Dim status = 1 Or If(counted AndAlso Not S.NoCount, &H10, 0) Or If(S.TranCount > 0, 4, 0)
        W.Done(If(Sc.InProc, &HFF, &HFD), status, curCmd, If(counted, count, 0))
    End Sub

    Private Class OutColumn
        Public Name As String
        Public Type As TdsType
        Public Nullable As Boolean
        Public Identity As Boolean
        Public Key As Boolean
        Public Table As String
        Public BaseColumn As String
    End Class

    Private Function Describe(r As MySqlDataReader) As List(Of OutColumn)
        Dim list As New List(Of OutColumn)
        Dim schema = r.GetColumnSchema()
        For i = 0 To schema.Count - 1
            Dim c = schema(i)
            Dim oc As New OutColumn With {.Name = r.GetName(i), .Nullable = If(c.AllowDBNull, True), .Identity = If(c.IsAutoIncrement, False), .Key = If(c.IsKey, False)}
            If oc.Name.StartsWith(Unnamed) Then oc.Name = ""
            Dim declared As SqlType = Nothing
            If Not String.IsNullOrEmpty(c.BaseTableName) AndAlso Not String.IsNullOrEmpty(c.BaseColumnName) Then
                oc.Table = If(String.IsNullOrEmpty(c.BaseSchemaName), Catalog.MariaName(S.Database), c.BaseSchemaName) & "." & c.BaseTableName
                oc.BaseColumn = c.BaseColumnName
                Try
                    Dim cols = Catalog.Columns(S.Meta, If(String.IsNullOrEmpty(c.BaseSchemaName), Catalog.MariaName(S.Database), c.BaseSchemaName), c.BaseTableName)
                    Dim info As Catalog.ColumnInfo = Nothing
                    If cols.TryGetValue(c.BaseColumnName, info) Then declared = info.Type
                Catch ex As MySqlException
                End Try
            End If
            oc.Type = If(declared IsNot Nothing, declared.ToTds(), TdsTypeOf(c))
            oc.Type.NotNull = Not oc.Nullable AndAlso oc.Table IsNot Nothing
            If Not oc.Type.NotNull Then oc.Nullable = True
            list.Add(oc)
        Next
        Return list
    End Function

    Private Shared Function TdsTypeOf(c As DbColumn) As TdsType
        Dim t = c.DataType
        Dim size = If(c.ColumnSize, 0)
        Select Case True
            Case t Is GetType(Boolean) : Return New TdsType("bit")
            Case t Is GetType(Byte), t Is GetType(SByte) : Return New TdsType("tinyint")
            Case t Is GetType(Short) : Return New TdsType("smallint")
            Case t Is GetType(Integer), t Is GetType(UShort) : Return New TdsType("int")
            Case t Is GetType(Long), t Is GetType(UInteger) : Return New TdsType("bigint")
            Case t Is GetType(ULong) : Return New TdsType("decimal", 0, 20, 0)
            Case t Is GetType(Decimal)
                Dim p = Math.Min(38, Math.Max(If(c.NumericPrecision, 18), 1))
                Dim s = Math.Min(If(c.NumericScale, 0), p)
                Return New TdsType("decimal", 0, p, s)
            Case t Is GetType(Double) : Return New TdsType("float")
            Case t Is GetType(Single) : Return New TdsType("real")
            Case t Is GetType(DateTime), t Is GetType(DateOnly)
                If c.DataTypeName IsNot Nothing AndAlso c.DataTypeName.Equals("DATE", StringComparison.OrdinalIgnoreCase) Then Return New TdsType("date")
                Return New TdsType("datetime")
            Case t Is GetType(TimeSpan), t Is GetType(TimeOnly) : Return New TdsType("time", 0, 0, 7)
            Case t Is GetType(Guid) : Return New TdsType("guid")
            Case t Is GetType(Byte()) : Return New TdsType("varbinary", If(size <= 0 OrElse size > 8000, -1, size))
            Case Else : Return New TdsType("nvarchar", If(size <= 0 OrElse size > 4000, -1, size))
        End Select
    End Function

    Private Shared Function ConvertForTds(v As Object, t As TdsType) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If TypeOf v Is DateOnly Then Return CType(v, DateOnly).ToDateTime(TimeOnly.MinValue)
        If TypeOf v Is TimeOnly Then Return CType(v, TimeOnly).ToTimeSpan()
        Return v
    End Function

    Private Sub WriteColMetadata(cols As List(Of OutColumn))
        W.B(&H81) : W.U16(cols.Count)
        For Each c In cols
            W.I32(0)
            Dim flags = If(c.Nullable, 1, 0) Or 8 Or If(c.Identity, &H10, 0)
            W.U16(flags)
            c.Type.WriteTypeInfo(W)
            W.BVarChar(c.Name)
        Next
        If S.Browse Then
            ' TABNAME + COLINFO: the base table and key flag of each column (SqlCommandBuilder, FillSchema).
            Dim tables = cols.Where(Function(c) c.Table IsNot Nothing).Select(Function(c) c.Table).Distinct().ToList()
            W.Token(&HA4, Sub(w)
                              For Each t In tables
                                  Dim tname = t.Substring(t.IndexOf("."c) + 1)
                                  Dim schema = "dbo", baseName = tname
                                  If tname.Contains("$") Then schema = tname.Substring(0, tname.IndexOf("$"c)) : baseName = tname.Substring(tname.IndexOf("$"c) + 1)
                                  w.B(2) : w.UsVarChar(schema) : w.UsVarChar(baseName)
                              Next
                          End Sub)
            W.Token(&HA5, Sub(w)
                              For i = 0 To cols.Count - 1
                                  Dim c = cols(i)
                                  Dim tnum = If(c.Table Is Nothing, 0, tables.IndexOf(c.Table) + 1)
                                  Dim different = c.BaseColumn IsNot Nothing AndAlso Not c.BaseColumn.Equals(c.Name, StringComparison.Ordinal)
                                  Dim status = If(c.Table Is Nothing, 4, 0) Or If(c.Key, 8, 0) Or If(different, &H20, 0)
                                  w.B(i + 1) : w.B(tnum) : w.B(status)
                                  If different Then w.BVarChar(c.BaseColumn)
                              Next
                          End Sub)
        End If
    End Sub

    ''' <summary>Runs a query and sends its rows; returns the row count.</summary>
    Public Function RunQuery(em As Emitter, sql As String) As Long
        Using cmd = Command(em, sql)
            Using r = cmd.ExecuteReader()
                Dim total As Long = 0
                Do
                    If r.FieldCount > 0 Then
                        Dim cols = Describe(r)
                        WriteColMetadata(cols)
                        Dim rows As Long = 0
                        If Not S.FmtOnly Then
                            While r.Read()
                                W.B(&HD1)
                                For i = 0 To cols.Count - 1
                                    cols(i).Type.WriteValue(W, ConvertForTds(r.GetValue(i), cols(i).Type))
                                Next
                                rows += 1
                                If rows Mod 64 = 0 Then S.Channel.FlushFull()
                            End While
                        End If
                        StatementDone(&HC1, rows, True)
                        total += rows
                    End If
                Loop While r.NextResult()
                S.RowCount = total
                Return total
            End Using
        End Using
    End Function

    Public Function RunNonQuery(em As Emitter, sql As String, Optional curCmd As Integer = 0, Optional counted As Boolean = False) As Long
        Using cmd = Command(em, sql)
            Dim n As Long = cmd.ExecuteNonQuery()
            If curCmd = &HC3 Then
                Dim id = cmd.LastInsertedId
                If id > 0 AndAlso n > 0 Then
                    Dim last As Object = id + n - 1
                    S.Identity = last : Sc.ScopeIdentity = last
                End If
            End If
            S.RowCount = Math.Max(n, 0)
            If curCmd <> 0 OrElse counted Then StatementDone(curCmd, Math.Max(n, 0), counted) Else StatementDone(0, 0, False)
            Return n
        End Using
    End Function

    Public Function ReadRows(em As Emitter, sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using cmd = Command(em, sql)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim vals(r.FieldCount - 1) As Object
                    r.GetValues(vals)
                    rows.Add(vals)
                End While
            End Using
        End Using
        Return rows
    End Function

    ' ------------------------------------------------------------------ SELECT / DML

    Private Function SelectText(em As Emitter, sel As SelectStatement) As String
        Dim prefix = ""
        If sel.WithCtesAndXmlNamespaces IsNot Nothing Then prefix = em.F(sel.WithCtesAndXmlNamespaces) & " "
        Return prefix & em.F(sel.QueryExpression)
    End Function

    Private Sub ExecSelect(sel As SelectStatement)
        Dim em As New Emitter(Me)
        Dim q = TryCast(sel.QueryExpression, QuerySpecification)
        If q IsNot Nothing AndAlso q.SelectElements.Any(Function(e) TypeOf e Is SelectSetVariable) Then
            Dim rows = ReadRows(em, SelectText(em, sel))
            Dim sets = q.SelectElements.OfType(Of SelectSetVariable)().ToList()
            For Each row In rows
                For i = 0 To sets.Count - 1
                    Assign(sets(i).Variable.Name, sets(i).AssignmentKind, row(i))
                Next
            Next
            S.RowCount = rows.Count
            Return
        End If
        If sel.Into IsNot Nothing Then
            SelectInto(em, sel)
            Return
        End If
        RunQuery(em, SelectText(em, sel))
    End Sub

    Private Sub SelectInto(em As Emitter, sel As SelectStatement)
        Dim target = sel.Into
        Dim temp = target.BaseIdentifier.Value.StartsWith("#")
        Dim sql = "CREATE " & If(temp, "TEMPORARY ", "") & "TABLE " & em.ObjectName(target) & " AS " & SelectText(em, sel)
        RunNonQuery(em, sql, 0, True)
        Catalog.InvalidateColumns()
        If temp Then Sc.TempTables.Add(target.BaseIdentifier.Value) : S.HasTempTables = True
        If Not temp Then RegisterTable(target)
        ' Keep declared types and IDENTITY of columns copied straight from one table.
        Dim q = TryCast(sel.QueryExpression, QuerySpecification)
        If q Is Nothing OrElse q.FromClause Is Nothing OrElse q.FromClause.TableReferences.Count <> 1 Then Return
        Dim src = TryCast(q.FromClause.TableReferences(0), NamedTableReference)
        If src Is Nothing Then Return
        Dim sref = em.RefOf(src.SchemaObject, Nothing)
        Dim tref = em.RefOf(target, Nothing)
        Dim srcCols = ShowColumns(sref.Db, sref.Table)
        Dim dstCols = ShowColumns(tref.Db, tref.Table)
        Dim changes As New List(Of String)
        For Each dc In dstCols
            Dim sc = srcCols.FirstOrDefault(Function(x) x.Field.Equals(dc.Field, StringComparison.OrdinalIgnoreCase))
            If sc.Field Is Nothing Then Continue For
            If sc.Extra.Contains("auto_increment") Then
                changes.Add($"MODIFY COLUMN {Catalog.Q(dc.Field)} {sc.Type} NOT NULL AUTO_INCREMENT COMMENT {Catalog.Lit(sc.Comment)}, ADD KEY ({Catalog.Q(dc.Field)})")
            ElseIf sc.Comment <> "" AndAlso sc.Type = dc.Type Then
                changes.Add($"MODIFY COLUMN {Catalog.Q(dc.Field)} {dc.Type}{If(dc.Null = "NO", " NOT NULL", " NULL")} COMMENT {Catalog.Lit(sc.Comment)}")
            End If
        Next
        If changes.Count > 0 Then S.Exec($"ALTER TABLE {em.ObjectName(target)} {String.Join(", ", changes)}")
        Catalog.InvalidateColumns()
    End Sub

    Public Function ShowColumns(mariaDb As String, table As String) As List(Of (Field As String, Type As String, Null As String, Extra As String, Comment As String))
        Dim list As New List(Of (String, String, String, String, String))
        Dim name = If(table.StartsWith("#"), Catalog.Q(table), Catalog.Q(mariaDb) & "." & Catalog.Q(table))
        Using cmd As New MySqlCommand("SHOW FULL COLUMNS FROM " & name, S.Db)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    list.Add((r.GetString("Field"), r.GetString("Type"), r.GetString("Null"), r.GetString("Extra"), r.GetString("Comment")))
                End While
            End Using
        End Using
        Return list
    End Function

    Private Sub ExecDml(st As DataModificationStatement)
        Dim em As New Emitter(Me)
        Dim prefix = If(st.WithCtesAndXmlNamespaces IsNot Nothing, em.F(st.WithCtesAndXmlNamespaces) & " ", "")
        Select Case True
            Case TypeOf st Is InsertStatement
                Dim spec = DirectCast(st, InsertStatement).InsertSpecification
                Dim exec = TryCast(spec.InsertSource, ExecuteInsertSource)
                If exec IsNot Nothing Then
                    InsertExec(em, spec, exec)
                    Return
                End If
                If spec.OutputClause IsNot Nothing OrElse spec.OutputIntoClause IsNot Nothing Then
                    InsertOutput(em, prefix, spec)
                    Return
                End If
                RunNonQuery(em, prefix & InsertText(em, spec), &HC3, True)
            Case TypeOf st Is UpdateStatement
                RunNonQuery(em, prefix & UpdateText(em, DirectCast(st, UpdateStatement).UpdateSpecification), &HC5, True)
            Case TypeOf st Is DeleteStatement
                RunNonQuery(em, prefix & DeleteText(em, DirectCast(st, DeleteStatement).DeleteSpecification), &HC4, True)
        End Select
    End Sub

    Private Function TargetRef(em As Emitter, t As TableReference) As Emitter.TableRef
        If TypeOf t Is NamedTableReference Then
            Dim n = DirectCast(t, NamedTableReference)
            Return em.RefOf(n.SchemaObject, n.Alias?.Value)
        End If
        If TypeOf t Is VariableTableReference Then
            Dim v = DirectCast(t, VariableTableReference)
            Return New Emitter.TableRef With {.Alias = v.Variable.Name, .Db = Catalog.MariaName(S.Database), .Table = TableVariable(v.Variable.Name)}
        End If
        Return Nothing
    End Function

    Private Function InsertText(em As Emitter, spec As InsertSpecification) As String
        Dim target = TargetRef(em, spec.Target)
        Dim tname As String
        If TypeOf spec.Target Is NamedTableReference Then
            tname = em.ObjectName(DirectCast(spec.Target, NamedTableReference).SchemaObject)
        Else
            tname = em.F(spec.Target)
        End If
        Dim sb As New StringBuilder("INSERT INTO " & tname)
        Dim colNames = spec.Columns.Select(Function(c) c.MultiPartIdentifier.Identifiers.Last().Value).ToList()
        Dim values = TryCast(spec.InsertSource, ValuesInsertSource)
        If values IsNot Nothing AndAlso values.IsDefaultValues Then Return sb.ToString() & " () VALUES ()"
        Dim cols As Dictionary(Of String, Catalog.ColumnInfo) = Nothing
        If target IsNot Nothing Then
            Try
                cols = Catalog.Columns(S.Db, target.Db, target.Table)
            Catch ex As MySqlException
            End Try
        End If
        If cols IsNot Nothing Then
            Dim shown = If(TypeOf spec.Target Is NamedTableReference, DirectCast(spec.Target, NamedTableReference).SchemaObject.BaseIdentifier.Value, target.Alias)
            Dim idCol = cols.Values.FirstOrDefault(Function(c) c.IsIdentity)
            If colNames.Count = 0 Then
                ' Without a column list the values go to the columns other than the IDENTITY and computed ones, in order.
                If cols.Values.Any(Function(c) c.IsIdentity OrElse c.IsComputed) Then colNames = cols.Values.Where(Function(c) Not c.IsIdentity AndAlso Not c.IsComputed).Select(Function(c) c.Name).ToList()
            ElseIf idCol IsNot Nothing AndAlso colNames.Contains(idCol.Name, StringComparer.OrdinalIgnoreCase) Then
                Throw New TSqlError(544, $"Cannot insert explicit value for identity column in table '{shown}' when IDENTITY_INSERT is set to OFF.")
            End If
        End If
        If colNames.Count > 0 Then sb.Append(" (" & String.Join(", ", colNames.Select(Function(c) Catalog.Q(c))) & ")")
        If values IsNot Nothing Then
            Dim types As List(Of SqlType) = Nothing
            If cols IsNot Nothing Then
                Dim names = If(colNames.Count > 0, colNames, cols.Keys.ToList())
                types = names.Select(Function(n) If(cols.ContainsKey(n), cols(n).Type, Nothing)).ToList()
            End If
            Dim rows As New List(Of String)
            For Each rv In values.RowValues
                Dim vals As New List(Of String)
                For i = 0 To rv.ColumnValues.Count - 1
                    Dim isDate = types IsNot Nothing AndAlso i < types.Count AndAlso types(i) IsNot Nothing AndAlso types(i).Cls = "d"c
                    vals.Add(em.DateOperand(rv.ColumnValues(i), isDate))
                Next
                rows.Add("(" & String.Join(", ", vals) & ")")
            Next
            sb.Append(" VALUES " & String.Join(", ", rows))
        Else
            sb.Append(" " & em.F(DirectCast(spec.InsertSource, SelectInsertSource).Select))
        End If
        Return sb.ToString()
    End Function

    ''' <summary>INSERT ... OUTPUT INSERTED.x: the new rows are read back by their IDENTITY values.</summary>
    Private Sub InsertOutput(em As Emitter, prefix As String, spec As InsertSpecification)
        ' OUTPUT ... INTO always fails here with error 50000, whereas SQL Server writes the output
        ' rows into the named table or table variable.
        If spec.OutputIntoClause IsNot Nothing Then Throw New TSqlError(50000, "OUTPUT ... INTO is not supported by the stand-in.")
        Dim target = TargetRef(em, spec.Target)
        Dim n As Long, first As Long
        Using cmd = Command(em, prefix & InsertText(em, spec))
            n = cmd.ExecuteNonQuery()
            first = cmd.LastInsertedId
        End Using
        If first > 0 AndAlso n > 0 Then
            S.Identity = first + n - 1 : Sc.ScopeIdentity = first + n - 1
        End If
        S.RowCount = n
        Dim sel As New Emitter(Me)
        Dim idCol = Catalog.Columns(S.Db, target.Db, target.Table).Values.FirstOrDefault(Function(c) c.IsIdentity)
        ' The inserted rows are found again only through an IDENTITY range, so OUTPUT fails here
        ' on a table without an IDENTITY column. SQL Server returns the inserted rows for any
        ' table.
        If idCol Is Nothing OrElse first <= 0 Then Throw New TSqlError(50000, "OUTPUT INSERTED needs an IDENTITY column on the stand-in.")
        Dim tname = If(target.Table.StartsWith("#"), Catalog.Q(target.Table), Catalog.Q(target.Db) & "." & Catalog.Q(target.Table))
        Dim cols = String.Join(", ", spec.OutputClause.SelectColumns.Select(Function(c) sel.F(c)))
        RunQuery(sel, $"SELECT {cols} FROM {tname} AS `INSERTED` WHERE {Catalog.Q(idCol.Name)} BETWEEN {first} AND {first + n - 1} ORDER BY {Catalog.Q(idCol.Name)}")
    End Sub

    ''' <summary>
    ''' This always throws error 50000, whatever the comment above says. SQL Server inserts the
    ''' result rows of the executed procedure or batch.
    ''' </summary>
    Private Sub InsertExec(em As Emitter, spec As InsertSpecification, exec As ExecuteInsertSource)
        ' INSERT ... EXEC: the procedure's rows are collected into a temporary table first.
        Throw New TSqlError(50000, "INSERT ... EXEC is not supported by the stand-in.")
    End Sub

    Private Function UpdateText(em As Emitter, spec As UpdateSpecification) As String
        Dim target = TargetRef(em, spec.Target)
        Dim sb As New StringBuilder("UPDATE ")
        Dim qualifier As String = Nothing
        If spec.FromClause IsNot Nothing Then
            sb.Append(String.Join(", ", spec.FromClause.TableReferences.Select(Function(r) em.F(r))))
            qualifier = DirectCast(spec.Target, NamedTableReference).SchemaObject.BaseIdentifier.Value
        Else
            sb.Append(em.F(spec.Target))
        End If
        If target IsNot Nothing Then em.PushTable(target)
        Try
            Dim sets As New List(Of String)
            For Each c In spec.SetClauses
                Dim a = TryCast(c, AssignmentSetClause)
                ' Only plain column assignments are accepted here. SQL Server also allows forms
                ' such as SET @v = col = expr, and method calls on columns.
                If a Is Nothing OrElse a.Column Is Nothing Then Throw New TSqlError(50000, "This form of UPDATE ... SET is not supported by the stand-in.")
                Dim colName = a.Column.MultiPartIdentifier.Identifiers.Last().Value
                Dim col = If(a.Column.MultiPartIdentifier.Count > 1, em.F(a.Column), If(qualifier IsNot Nothing, Catalog.Q(qualifier) & "." & Catalog.Q(colName), Catalog.Q(colName)))
                Dim isDate = em.TypeClass(a.Column) = "d"c
                Dim v = em.DateOperand(a.NewValue, isDate)
                Select Case a.AssignmentKind
                    Case AssignmentKind.AddEquals : v = If(em.TypeClass(a.Column) = "s"c, $"CONCAT({col}, {v})", $"{col} + {v}")
                    Case AssignmentKind.SubtractEquals : v = $"{col} - {v}"
                    Case AssignmentKind.MultiplyEquals : v = $"{col} * {v}"
                    Case AssignmentKind.DivideEquals : v = $"{col} / {v}"
                End Select
                sets.Add(col & " = " & v)
            Next
            sb.Append(" SET " & String.Join(", ", sets))
            If spec.WhereClause IsNot Nothing Then sb.Append(" " & em.F(spec.WhereClause))
            If spec.TopRowFilter IsNot Nothing Then sb.Append(em.Top(spec.TopRowFilter))
        Finally
            If target IsNot Nothing Then em.PopScope()
        End Try
        Return sb.ToString()
    End Function

    Private Function DeleteText(em As Emitter, spec As DeleteSpecification) As String
        Dim target = TargetRef(em, spec.Target)
        If target IsNot Nothing Then em.PushTable(target)
        Try
            If spec.FromClause IsNot Nothing Then
                Dim qualifier = If(TypeOf spec.Target Is NamedTableReference, Catalog.Q(DirectCast(spec.Target, NamedTableReference).SchemaObject.BaseIdentifier.Value), em.F(spec.Target))
                Return "DELETE " & qualifier & " " & em.F(spec.FromClause) & If(spec.WhereClause IsNot Nothing, " " & em.F(spec.WhereClause), "")
            End If
            Dim tname = If(TypeOf spec.Target Is NamedTableReference, em.ObjectName(DirectCast(spec.Target, NamedTableReference).SchemaObject), em.F(spec.Target))
            Return "DELETE FROM " & tname & If(spec.WhereClause IsNot Nothing, " " & em.F(spec.WhereClause), "") & If(spec.TopRowFilter IsNot Nothing, em.Top(spec.TopRowFilter), "")
        Finally
            If target IsNot Nothing Then em.PopScope()
        End Try
    End Function

    ' ------------------------------------------------------------------ cursors (BDCurrentVersion.sql's MINETRA_CORE_CFG_DOCS_DIC_DATOS)

    Private Sub OpenCursor(name As String)
        Dim c As CursorState = Nothing
        If Not Sc.Cursors.TryGetValue(name, c) Then Throw New TSqlError(16916, $"A cursor with the name '{name}' does not exist.")
        Dim em As New Emitter(Me)
        ' The rows are copied once when the cursor is opened, so later changes to the tables are
        ' never seen, and opening an already open cursor just reloads it. SQL Server's default
        ' cursor can see later changes, and it raises an error when OPEN names a cursor that is
        ' already open.
        c.Rows = ReadRows(em, SelectText(em, c.Query))
        c.Position = -1
    End Sub

    Private Sub FetchCursor(f As FetchCursorStatement)
        Dim c As CursorState = Nothing
        ' The fetch orientation (PRIOR, FIRST, LAST, ABSOLUTE, RELATIVE) is ignored here, so every
        ' FETCH moves one row forward. A FETCH without INTO sends no rows here, while SQL Server
        ' returns the fetched row as a one-row result set.
        If Not Sc.Cursors.TryGetValue(f.Cursor.Name.Value, c) OrElse c.Rows Is Nothing Then Throw New TSqlError(16917, $"Cursor is not open.")
        c.Position += 1
        If c.Position >= c.Rows.Count Then
            Sc.FetchStatus = -1
            Return
        End If
        Sc.FetchStatus = 0
        Dim row = c.Rows(c.Position)
        For i = 0 To f.IntoVariables.Count - 1
            Assign(f.IntoVariables(i).Name, AssignmentKind.Equals, row(i))
        Next
    End Sub

    ' ------------------------------------------------------------------ errors

    Public Shared Function ToTSqlError(ex As Exception) As TSqlError
        If TypeOf ex Is TSqlError Then Return DirectCast(ex, TSqlError)
        Dim m = TryCast(ex, MySqlException)
        If m Is Nothing Then Return New TSqlError(50000, ex.Message)
        Dim msg = m.Message
        Dim quoted = RegularExpressions.Regex.Match(msg, "'([^']*)'")
        Dim quotedText = If(quoted.Success, quoted.Groups(1).Value, "")
        Select Case m.Number
            Case 1146
                Dim n = quotedText.Substring(quotedText.LastIndexOf("."c) + 1)
                Return New TSqlError(208, $"Invalid object name '{n.Replace("$", ".")}'.")
            Case 1054 : Return New TSqlError(207, $"Invalid column name '{quotedText.Substring(quotedText.LastIndexOf("."c) + 1)}'.")
            Case 1050 : Return New TSqlError(2714, $"There is already an object named '{quotedText.Replace("$", ".")}' in the database.")
            Case 1062 : Return New TSqlError(2627, $"Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key. The duplicate key value is ({quotedText}). ({msg})", 14)
            Case 1451, 1452 : Return New TSqlError(547, $"The statement conflicted with the REFERENCE constraint. ({msg})")
            Case 1048 : Return New TSqlError(515, $"Cannot insert the value NULL into column '{quotedText}'; column does not allow nulls. ({msg})")
            Case 1136 : Return New TSqlError(213, "Column name or number of supplied values does not match table definition.")
            Case 1364 : Return New TSqlError(515, $"Cannot insert the value NULL into column '{quotedText}'; column does not allow nulls. INSERT fails.")
            Case 1406 : Return New TSqlError(8152, $"String or binary data would be truncated. ({msg})")
            Case 1064 : Return New TSqlError(102, $"Incorrect syntax ({msg})", 15)
            Case 1049 : Return New TSqlError(911, $"Database '{quotedText}' does not exist. Make sure that the name is entered correctly.")
            Case 1007 : Return New TSqlError(1801, $"Database '{quotedText}' already exists. Choose a different database name.")
            Case 1008 : Return New TSqlError(3701, $"Cannot drop the database '{quotedText}', because it does not exist or you do not have permission.")
            Case 1091 : Return New TSqlError(4924, $"ALTER TABLE DROP failed because '{quotedText}' does not exist. ({msg})")
            Case 1213 : Return New TSqlError(1205, "Transaction was deadlocked on lock resources with another process and has been chosen as the deadlock victim. Rerun the transaction.", 13)
            Case 1205 : Return New TSqlError(1222, "Lock request time out period exceeded.")
            Case 1365 : Return New TSqlError(8134, "Divide by zero error encountered.")
            Case Else : Return New TSqlError(50000, msg)
        End Select
    End Function
End Class
