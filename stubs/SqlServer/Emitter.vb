' SQL Server stand-in: writes MariaDB SQL for a T-SQL syntax tree (ScriptDom). Nodes that need no
' change are copied token by token; the nodes below are rewritten (names, functions, TOP, string +,
' CONVERT styles, catalog views, variables as parameters).
Imports System.Reflection
Imports System.Collections.Concurrent
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports MySqlConnector

Public Class Emitter
    Private ReadOnly E As Engine
    Public ReadOnly Params As New List(Of MySqlParameter)
    ''' <summary>Tables visible in the query being written (innermost last), for column types.</summary>
    Private ReadOnly _scopes As New List(Of List(Of TableRef))
    ''' <summary>Variables replaced by SQL text (parameters of inline functions) or by routine names.</summary>
    Public ReadOnly VarText As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private _unnamed As Integer

    Public Class TableRef
        Public [Alias] As String
        Public Db As String       ' MariaDB database
        Public Table As String    ' MariaDB table
    End Class

    Public Sub New(engine As Engine)
        E = engine
    End Sub

    Private ReadOnly Property S As Session
        Get
            Return E.S
        End Get
    End Property

    Public Function Param(value As Object) As String
        Dim name = "@p" & Params.Count
        Params.Add(New MySqlParameter(name, If(value, DBNull.Value)))
        Return name
    End Function

    ' ------------------------------------------------------------------ generic copy

    Private Shared ReadOnly _children As New ConcurrentDictionary(Of Type, PropertyInfo())

    Private Shared Function ChildProps(t As Type) As PropertyInfo()
        Return _children.GetOrAdd(t, Function(tt) tt.GetProperties(BindingFlags.Public Or BindingFlags.Instance).
            Where(Function(p) p.GetIndexParameters().Length = 0 AndAlso p.Name <> "ScriptTokenStream" AndAlso
                  (GetType(TSqlFragment).IsAssignableFrom(p.PropertyType) OrElse
                   (p.PropertyType.IsGenericType AndAlso GetType(TSqlFragment).IsAssignableFrom(p.PropertyType.GetGenericArguments()(0))))).ToArray())
    End Function

    Private Shared Function Children(f As TSqlFragment) As List(Of TSqlFragment)
        Dim list As New List(Of TSqlFragment)
        For Each p In ChildProps(f.GetType())
            Dim v = p.GetValue(f)
            If v Is Nothing Then Continue For
            If TypeOf v Is TSqlFragment Then
                list.Add(DirectCast(v, TSqlFragment))
            Else
                For Each item In DirectCast(v, IEnumerable)
                    If item IsNot Nothing Then list.Add(DirectCast(item, TSqlFragment))
                Next
            End If
        Next
        Return list.Where(Function(c) c.FirstTokenIndex >= 0).OrderBy(Function(c) c.FirstTokenIndex).ToList()
    End Function

    Public Function Tokens(frag As TSqlFragment, first As Integer, last As Integer) As String
        Dim sb As New StringBuilder()
        Dim toks = frag.ScriptTokenStream
        For i = first To last
            Dim s = Tok(toks(i))
            ' SQL Server reads "7AND" as a number and a keyword; MariaDB would read one identifier.
            If i > 0 AndAlso s.Length > 0 AndAlso (Char.IsLetter(s(0)) OrElse s(0) = "_"c) AndAlso IsNumber(toks(i - 1)) Then sb.Append(" "c)
            sb.Append(s)
        Next
        Return sb.ToString()
    End Function

    Private Function IsNumber(t As TSqlParserToken) As Boolean
        Return t.TokenType = TSqlTokenType.Integer OrElse t.TokenType = TSqlTokenType.Numeric OrElse t.TokenType = TSqlTokenType.Real OrElse t.TokenType = TSqlTokenType.Money
    End Function

    Private Function Tok(t As TSqlParserToken) As String
        Select Case t.TokenType
            Case TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment : Return " "
            Case TSqlTokenType.QuotedIdentifier
                Dim x = t.Text
                If x.StartsWith("[") Then Return Catalog.Q(x.Substring(1, x.Length - 2).Replace("]]", "]"))
                Return Catalog.Q(x.Substring(1, x.Length - 2).Replace("""""", """"))
            Case TSqlTokenType.UnicodeStringLiteral, TSqlTokenType.AsciiStringLiteral
                Dim x = If(t.TokenType = TSqlTokenType.UnicodeStringLiteral, t.Text.Substring(1), t.Text)
                Return Catalog.Lit(x.Substring(1, x.Length - 2).Replace("''", "'"))
            Case TSqlTokenType.Variable : Return VarRef(t.Text)
            Case TSqlTokenType.Semicolon : Return ""
            Case Else : Return t.Text
        End Select
    End Function

    ''' <summary>Copies the fragment's tokens, writing each child through F.</summary>
    Public Function Generic(frag As TSqlFragment) As String
        If frag.FirstTokenIndex < 0 Then Return ""
        Dim sb As New StringBuilder()
        Dim pos = frag.FirstTokenIndex
        For Each c In Children(frag)
            If c.FirstTokenIndex < pos OrElse c.LastTokenIndex > frag.LastTokenIndex Then Continue For
            sb.Append(Tokens(frag, pos, c.FirstTokenIndex - 1))
            sb.Append(F(c))
            pos = c.LastTokenIndex + 1
        Next
        sb.Append(Tokens(frag, pos, frag.LastTokenIndex))
        Return sb.ToString()
    End Function

    Public Function F(x As TSqlFragment) As String
        If x Is Nothing Then Return ""
        Select Case True
            Case TypeOf x Is Identifier : Return Catalog.Q(DirectCast(x, Identifier).Value)
            Case TypeOf x Is StringLiteral : Return Catalog.Lit(DirectCast(x, StringLiteral).Value)
            Case TypeOf x Is MoneyLiteral : Return DirectCast(x, MoneyLiteral).Value.TrimStart("$"c)
            Case TypeOf x Is BinaryLiteral
                Dim v = DirectCast(x, BinaryLiteral).Value
                Return If(v.Length <= 2, "X''", v)
            Case TypeOf x Is NullLiteral : Return "NULL"
            Case TypeOf x Is VariableReference : Return VarRef(DirectCast(x, VariableReference).Name)
            Case TypeOf x Is GlobalVariableExpression : Return GlobalVar(DirectCast(x, GlobalVariableExpression).Name)
            Case TypeOf x Is ColumnReferenceExpression : Return Column(DirectCast(x, ColumnReferenceExpression))
            Case TypeOf x Is FunctionCall : Return Func(DirectCast(x, FunctionCall))
            Case TypeOf x Is CastCall
                Dim c = DirectCast(x, CastCall)
                Return Cast(c.Parameter, SqlType.FromRef(c.DataType), Nothing)
            Case TypeOf x Is ConvertCall
                Dim c = DirectCast(x, ConvertCall)
                Return Cast(c.Parameter, SqlType.FromRef(c.DataType), c.Style)
            Case TypeOf x Is TryCastCall
                Dim c = DirectCast(x, TryCastCall)
                ' TRY_CAST is written exactly like CAST here. In SQL Server, TRY_CAST returns NULL
                ' when the value cannot be converted.
                Return Cast(c.Parameter, SqlType.FromRef(c.DataType), Nothing)
            Case TypeOf x Is ParameterlessCall
                Select Case DirectCast(x, ParameterlessCall).ParameterlessCallType
                    ' CURRENT_TIMESTAMP keeps whole milliseconds in this stub. SQL Server treats
                    ' it like GETDATE, a datetime counted in 1/300 s, which the GETDATE branch in
                    ' Func rounds to but this branch does not.
                    Case ParameterlessCallType.CurrentTimestamp : Return "NOW(3)"
                    Case ParameterlessCallType.CurrentDate : Return "CURDATE()"
                    ' USER and CURRENT_USER always give the fixed text dbo in this stub. SQL
                    ' Server gives the caller's database user name, which is dbo only for the
                    ' database owner.
                    Case ParameterlessCallType.User, ParameterlessCallType.CurrentUser : Return Param("dbo")
                    Case Else : Return Param(S.LoginName)
                End Select
            Case TypeOf x Is BinaryExpression : Return Binary(DirectCast(x, BinaryExpression))
            Case TypeOf x Is BooleanComparisonExpression : Return Comparison(DirectCast(x, BooleanComparisonExpression))
            Case TypeOf x Is NamedTableReference : Return NamedTable(DirectCast(x, NamedTableReference))
            Case TypeOf x Is SchemaObjectFunctionTableReference : Return TableFunction(DirectCast(x, SchemaObjectFunctionTableReference))
            Case TypeOf x Is VariableTableReference
                Dim v = DirectCast(x, VariableTableReference)
                Return Catalog.Q(E.TableVariable(v.Variable.Name)) & If(v.Alias IsNot Nothing, " AS " & F(v.Alias), "")
            Case TypeOf x Is QuerySpecification : Return Query(DirectCast(x, QuerySpecification))
            Case TypeOf x Is QueryParenthesisExpression
                Dim q = DirectCast(x, QueryParenthesisExpression)
                Return "(" & F(q.QueryExpression) & ")" & If(q.OrderByClause IsNot Nothing, " " & F(q.OrderByClause), "") & Offset(q.OffsetClause)
            Case TypeOf x Is BinaryQueryExpression
                Dim q = DirectCast(x, BinaryQueryExpression)
                Dim op = If(q.BinaryQueryExpressionType = BinaryQueryExpressionType.Union, "UNION", If(q.BinaryQueryExpressionType = BinaryQueryExpressionType.Except, "EXCEPT", "INTERSECT"))
                Return F(q.FirstQueryExpression) & " " & op & If(q.All, " ALL ", " ") & F(q.SecondQueryExpression) &
                    If(q.OrderByClause IsNot Nothing, " " & F(q.OrderByClause), "") & Offset(q.OffsetClause)
            Case TypeOf x Is SelectScalarExpression
                Dim sse = DirectCast(x, SelectScalarExpression)
                Dim expr = F(sse.Expression)
                If sse.ColumnName IsNot Nothing Then Return expr & " AS " & Catalog.Q(sse.ColumnName.Value)
                If TypeOf sse.Expression Is ColumnReferenceExpression Then Return expr
                _unnamed += 1
                Return expr & " AS " & Catalog.Q(Engine.Unnamed & _unnamed)
            Case TypeOf x Is SelectSetVariable
                Return F(DirectCast(x, SelectSetVariable).Expression)
            Case TypeOf x Is SelectStarExpression
                Dim sst = DirectCast(x, SelectStarExpression)
                If sst.Qualifier Is Nothing Then Return "*"
                Return Catalog.Q(sst.Qualifier.Identifiers.Last().Value) & ".*"
            Case TypeOf x Is QueryDerivedTable
                Dim d = DirectCast(x, QueryDerivedTable)
                Return "(" & F(d.QueryExpression) & ")" & If(d.Alias IsNot Nothing, " AS " & F(d.Alias), " AS `_dt`")
            ' Table hints such as NOLOCK and query-level OPTION hints are dropped without a trace.
            ' SQL Server applies them to locking and planning.
            Case TypeOf x Is TableHint, TypeOf x Is OptimizerHint : Return ""
            Case TypeOf x Is LikePredicate : Return Like_(DirectCast(x, LikePredicate))
            Case TypeOf x Is BooleanTernaryExpression
                Dim b = DirectCast(x, BooleanTernaryExpression)
                Dim dateLike = TypeClass(b.FirstExpression) = "d"c
                Return F(b.FirstExpression) & If(b.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") &
                       DateOperand(b.SecondExpression, dateLike) & " AND " & DateOperand(b.ThirdExpression, dateLike)
            Case TypeOf x Is SqlDataTypeReference, TypeOf x Is UserDataTypeReference
                Return SqlType.FromRef(DirectCast(x, DataTypeReference)).CastTarget()
            Case Else
                Return Generic(x)
        End Select
    End Function

    ''' <summary>
    ''' A condition written on its own (IF, WHILE, IIF, CHECK). The EXISTS keyword of an EXISTS
    ''' predicate lies outside the predicate's tokens, so it is put back here.
    ''' </summary>
    Public Function Pred(b As BooleanExpression) As String
        Dim sql = F(b)
        Dim i = b.FirstTokenIndex - 1
        Dim toks = b.ScriptTokenStream
        While i >= 0 AndAlso (toks(i).TokenType = TSqlTokenType.WhiteSpace OrElse toks(i).TokenType = TSqlTokenType.SingleLineComment OrElse toks(i).TokenType = TSqlTokenType.MultilineComment)
            i -= 1
        End While
        If i >= 0 AndAlso toks(i).TokenType = TSqlTokenType.Exists Then sql = "EXISTS " & sql
        Return sql
    End Function

    ' ------------------------------------------------------------------ names

    Public Function VarRef(name As String) As String
        Dim t As String = Nothing
        If VarText.TryGetValue(name, t) Then Return t
        Return Param(E.GetVar(name))
    End Function

    ''' <summary>A table or view name in MariaDB form, or a derived table for a catalog view.</summary>
    Public Function ObjectName(n As SchemaObjectName, ByRef catalogSql As String) As String
        catalogSql = Nothing
        Dim baseName = n.BaseIdentifier.Value
        Dim schema = n.SchemaIdentifier?.Value
        Dim db = n.DatabaseIdentifier?.Value
        If baseName.StartsWith("#") Then Return Catalog.Q(baseName)
        Dim viewDb = If(db, S.Database)
        Dim cv = Catalog.View(schema, baseName, viewDb)
        If cv IsNot Nothing Then catalogSql = cv : Return cv
        Dim t = Catalog.TableName(schema, baseName)
        If db IsNot Nothing Then Return Catalog.Q(Catalog.MariaName(db)) & "." & Catalog.Q(t)
        Return Catalog.Q(t)
    End Function

    Public Function ObjectName(n As SchemaObjectName) As String
        Dim cv As String = Nothing
        Return ObjectName(n, cv)
    End Function

    Public Function RefOf(n As SchemaObjectName, aliasName As String) As TableRef
        Return New TableRef With {.Alias = If(aliasName, n.BaseIdentifier.Value),
            .Db = If(n.DatabaseIdentifier IsNot Nothing, Catalog.MariaName(n.DatabaseIdentifier.Value), Catalog.MariaName(S.Database)),
            .Table = If(n.BaseIdentifier.Value.StartsWith("#"), n.BaseIdentifier.Value, Catalog.TableName(n.SchemaIdentifier?.Value, n.BaseIdentifier.Value))}
    End Function

    Private Function NamedTable(t As NamedTableReference) As String
        Dim cv As String = Nothing
        Dim name = ObjectName(t.SchemaObject, cv)
        Dim aliasName = t.Alias?.Value
        If aliasName Is Nothing AndAlso (cv IsNot Nothing OrElse (t.SchemaObject.SchemaIdentifier IsNot Nothing AndAlso
                Not t.SchemaObject.SchemaIdentifier.Value.Equals("dbo", StringComparison.OrdinalIgnoreCase))) Then
            aliasName = t.SchemaObject.BaseIdentifier.Value
        End If
        Return name & If(aliasName IsNot Nothing, " AS " & Catalog.Q(aliasName), "")
    End Function

    Private Function Column(c As ColumnReferenceExpression) As String
        If c.ColumnType = ColumnType.Wildcard Then
            If c.MultiPartIdentifier Is Nothing Then Return "*"
            Return Catalog.Q(c.MultiPartIdentifier.Identifiers.Last().Value) & ".*"
        End If
        If c.MultiPartIdentifier Is Nothing Then Return Generic(c)
        Dim ids = c.MultiPartIdentifier.Identifiers
        Dim col = Catalog.Q(ids(ids.Count - 1).Value)
        If ids.Count = 1 Then Return col
        Return Catalog.Q(ids(ids.Count - 2).Value) & "." & col
    End Function

    Private Function GlobalVar(name As String) As String
        Select Case name.ToUpperInvariant()
            Case "@@IDENTITY" : Return $"CAST({Param(S.Identity)} AS DECIMAL(38,0))"
            Case "@@ROWCOUNT" : Return Param(S.RowCount)
            Case "@@TRANCOUNT" : Return Param(S.TranCount)
            Case "@@ERROR" : Return Param(S.LastError)
            Case "@@FETCH_STATUS" : Return Param(E.Sc.FetchStatus)
            ' Only these five @@ functions are known. Any other, such as @@VERSION or @@SPID,
            ' raises error 137 as if it were an undeclared variable, whereas SQL Server returns a
            ' value for them.
            Case Else : Throw New TSqlError(137, $"Must declare the scalar variable ""{name}"".")
        End Select
    End Function

    ' ------------------------------------------------------------------ queries

    Private Sub PushScope(from As FromClause)
        Dim list As New List(Of TableRef)
        If from IsNot Nothing Then
            For Each r In from.TableReferences
                CollectTables(r, list)
            Next
        End If
        _scopes.Add(list)
    End Sub

    Public Sub PushTable(t As TableRef)
        _scopes.Add(New List(Of TableRef) From {t})
    End Sub

    Public Sub PopScope()
        _scopes.RemoveAt(_scopes.Count - 1)
    End Sub

    Private Sub CollectTables(r As TableReference, list As List(Of TableRef))
        Select Case True
            Case TypeOf r Is NamedTableReference
                Dim n = DirectCast(r, NamedTableReference)
                list.Add(RefOf(n.SchemaObject, n.Alias?.Value))
            Case TypeOf r Is JoinTableReference
                Dim j = DirectCast(r, JoinTableReference)
                CollectTables(j.FirstTableReference, list)
                CollectTables(j.SecondTableReference, list)
            Case TypeOf r Is JoinParenthesisTableReference
                CollectTables(DirectCast(r, JoinParenthesisTableReference).Join, list)
            Case TypeOf r Is VariableTableReference
                Dim v = DirectCast(r, VariableTableReference)
                list.Add(New TableRef With {.Alias = If(v.Alias?.Value, v.Variable.Name), .Db = Catalog.MariaName(S.Database), .Table = E.TableVariable(v.Variable.Name)})
        End Select
    End Sub

    Public Function Query(q As QuerySpecification) As String
        PushScope(q.FromClause)
        Try
            Dim sb As New StringBuilder("SELECT ")
            If q.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
            sb.Append(String.Join(", ", q.SelectElements.Select(Function(el) F(el))))
            If q.FromClause IsNot Nothing Then sb.Append(" " & F(q.FromClause))
            If q.WhereClause IsNot Nothing Then sb.Append(" " & F(q.WhereClause))
            If q.GroupByClause IsNot Nothing Then sb.Append(" " & F(q.GroupByClause))
            If q.HavingClause IsNot Nothing Then sb.Append(" " & F(q.HavingClause))
            If q.OrderByClause IsNot Nothing Then sb.Append(" " & F(q.OrderByClause))
            ' SQL Server supports FOR XML and FOR JSON. This stub rejects any query that has a FOR
            ' clause.
            If q.ForClause IsNot Nothing Then Throw New TSqlError(102, "FOR XML/JSON is not supported by the stand-in.")
            If q.TopRowFilter IsNot Nothing Then
                sb.Append(Top(q.TopRowFilter))
            Else
                sb.Append(Offset(q.OffsetClause))
            End If
            Return sb.ToString()
        Finally
            PopScope()
        End Try
    End Function

    Public Function Top(t As TopRowFilter) As String
        If t Is Nothing Then Return ""
        Dim n = Convert.ToDouble(E.Eval(t.Expression))
        ' TOP n PERCENT is only accepted when n is 100 or more, which returns every row. SQL
        ' Server also serves smaller percentages.
        If t.Percent Then
            If n >= 100 Then Return ""
            Throw New TSqlError(102, "TOP ... PERCENT is not supported by the stand-in.")
        End If
        ' WITH TIES is never read, so rows that tie with the last one are cut off. SQL Server
        ' would include them.
        Return " LIMIT " & CLng(Math.Floor(n)).ToString()
    End Function

    Private Function Offset(o As OffsetClause) As String
        If o Is Nothing Then Return ""
        Dim off = CLng(Convert.ToDouble(E.Eval(o.OffsetExpression)))
        If o.FetchExpression Is Nothing Then Return $" LIMIT 18446744073709551615 OFFSET {off}"
        Return $" LIMIT {CLng(Convert.ToDouble(E.Eval(o.FetchExpression)))} OFFSET {off}"
    End Function

    ' ------------------------------------------------------------------ types of expressions

    Public Function ColumnType_(c As ColumnReferenceExpression) As SqlType
        If c.MultiPartIdentifier Is Nothing Then Return Nothing
        Dim ids = c.MultiPartIdentifier.Identifiers
        Dim col = ids(ids.Count - 1).Value
        Dim qual = If(ids.Count >= 2, ids(ids.Count - 2).Value, Nothing)
        For i = _scopes.Count - 1 To 0 Step -1
            For Each t In _scopes(i)
                If qual IsNot Nothing AndAlso Not String.Equals(qual, t.Alias, StringComparison.OrdinalIgnoreCase) Then Continue For
                Try
                    Dim cols = Catalog.Columns(S.Db, t.Db, t.Table)
                    Dim info As Catalog.ColumnInfo = Nothing
                    If cols.TryGetValue(col, info) Then Return info.Type
                Catch ex As MySqlException
                End Try
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>s text, i integer, n number, d date, g guid, b binary, u unknown.</summary>
    Public Function TypeClass(x As ScalarExpression) As Char
        Select Case True
            Case x Is Nothing : Return "u"c
            Case TypeOf x Is StringLiteral : Return "s"c
            Case TypeOf x Is IntegerLiteral : Return "i"c
            Case TypeOf x Is NumericLiteral, TypeOf x Is RealLiteral, TypeOf x Is MoneyLiteral : Return "n"c
            Case TypeOf x Is BinaryLiteral : Return "b"c
            Case TypeOf x Is VariableReference
                Dim v = E.FindVar(DirectCast(x, VariableReference).Name)
                If v Is Nothing Then
                    Dim t As String = Nothing
                    If VarText.TryGetValue(DirectCast(x, VariableReference).Name, t) Then Return "u"c
                    Return "u"c
                End If
                Return v.Type.Cls
            Case TypeOf x Is GlobalVariableExpression
                Select Case DirectCast(x, GlobalVariableExpression).Name.ToUpperInvariant()
                    Case "@@IDENTITY" : Return "n"c
                    Case Else : Return "i"c
                End Select
            Case TypeOf x Is ColumnReferenceExpression
                Dim t = ColumnType_(DirectCast(x, ColumnReferenceExpression))
                Return If(t Is Nothing, "u"c, t.Cls)
            Case TypeOf x Is CastCall : Return SqlType.FromRef(DirectCast(x, CastCall).DataType).Cls
            Case TypeOf x Is ConvertCall : Return SqlType.FromRef(DirectCast(x, ConvertCall).DataType).Cls
            Case TypeOf x Is TryCastCall : Return SqlType.FromRef(DirectCast(x, TryCastCall).DataType).Cls
            Case TypeOf x Is ParenthesisExpression : Return TypeClass(DirectCast(x, ParenthesisExpression).Expression)
            Case TypeOf x Is UnaryExpression : Return TypeClass(DirectCast(x, UnaryExpression).Expression)
            Case TypeOf x Is LeftFunctionCall, TypeOf x Is RightFunctionCall : Return "s"c
            Case TypeOf x Is ParameterlessCall
                Return If(DirectCast(x, ParameterlessCall).ParameterlessCallType = ParameterlessCallType.CurrentTimestamp, "d"c, "s"c)
            Case TypeOf x Is BinaryExpression
                Dim b = DirectCast(x, BinaryExpression)
                Dim l = TypeClass(b.FirstExpression), r = TypeClass(b.SecondExpression)
                If b.BinaryExpressionType = BinaryExpressionType.Add AndAlso (l = "s"c OrElse r = "s"c) Then Return "s"c
                If l = "d"c Then Return "d"c
                If l = "i"c AndAlso r = "i"c Then Return "i"c
                If l = "u"c OrElse r = "u"c Then Return "u"c
                Return "n"c
            Case TypeOf x Is SearchedCaseExpression
                Dim c = DirectCast(x, SearchedCaseExpression)
                For Each w In c.WhenClauses
                    Dim t = TypeClass(w.ThenExpression)
                    If t <> "u"c Then Return t
                Next
                Return TypeClass(c.ElseExpression)
            Case TypeOf x Is SimpleCaseExpression
                Dim c = DirectCast(x, SimpleCaseExpression)
                For Each w In c.WhenClauses
                    Dim t = TypeClass(w.ThenExpression)
                    If t <> "u"c Then Return t
                Next
                Return TypeClass(c.ElseExpression)
            Case TypeOf x Is CoalesceExpression
                For Each a In DirectCast(x, CoalesceExpression).Expressions
                    Dim t = TypeClass(a)
                    If t <> "u"c Then Return t
                Next
                Return "u"c
            Case TypeOf x Is NullIfExpression : Return TypeClass(DirectCast(x, NullIfExpression).FirstExpression)
            Case TypeOf x Is ScalarSubquery
                Dim q = TryCast(DirectCast(x, ScalarSubquery).QueryExpression, QuerySpecification)
                If q Is Nothing OrElse q.SelectElements.Count = 0 Then Return "u"c
                Dim el = TryCast(q.SelectElements(0), SelectScalarExpression)
                If el Is Nothing Then Return "u"c
                PushScope(q.FromClause)
                Try
                    Return TypeClass(el.Expression)
                Finally
                    PopScope()
                End Try
            Case TypeOf x Is FunctionCall
                Dim fc = DirectCast(x, FunctionCall)
                Select Case fc.FunctionName.Value.ToUpperInvariant()
                    Case "LTRIM", "RTRIM", "TRIM", "UPPER", "LOWER", "SUBSTRING", "REPLACE", "CHAR", "NCHAR", "QUOTENAME",
                         "OBJECT_NAME", "OBJECT_SCHEMA_NAME", "SERVERPROPERTY", "LEFT", "OBJECT_DEFINITION"
                        Return "s"c
                    Case "LEN", "CHARINDEX", "DATEDIFF", "YEAR", "MONTH", "COUNT", "OBJECT_ID", "DB_ID"
                        Return "i"c
                    Case "SUM", "ABS", "SCOPE_IDENTITY"
                        If fc.FunctionName.Value.ToUpperInvariant() = "SUM" AndAlso fc.Parameters.Count > 0 AndAlso TypeClass(fc.Parameters(0)) = "i"c Then Return "i"c
                        Return "n"c
                    Case "GETDATE", "GETUTCDATE", "SYSDATETIME", "DATEADD"
                        Return "d"c
                    Case "ISNULL", "MAX", "MIN", "COALESCE"
                        For Each a In fc.Parameters
                            Dim t = TypeClass(a)
                            If t <> "u"c Then Return t
                        Next
                        Return "u"c
                    Case Else : Return "u"c
                End Select
            Case Else : Return "u"c
        End Select
    End Function

    ' ------------------------------------------------------------------ expressions

    Private Function Binary(b As BinaryExpression) As String
        Dim l = F(b.FirstExpression), r = F(b.SecondExpression)
        Select Case b.BinaryExpressionType
            Case BinaryExpressionType.Add
                Dim lt = TypeClass(b.FirstExpression), rt = TypeClass(b.SecondExpression)
                If lt = "s"c OrElse rt = "s"c OrElse lt = "g"c OrElse rt = "g"c Then Return $"CONCAT({l}, {r})"
                If lt = "d"c AndAlso (rt = "i"c OrElse rt = "n"c) Then Return $"({l} + INTERVAL ({r}) * 86400000000 MICROSECOND)"
                If rt = "d"c AndAlso (lt = "i"c OrElse lt = "n"c) Then Return $"({r} + INTERVAL ({l}) * 86400000000 MICROSECOND)"
                If lt = "u"c OrElse rt = "u"c Then
                    Return $"IF(CHARSET({l}) = 'binary' AND CHARSET({r}) = 'binary', {l} + {r}, CONCAT({l}, {r}))"
                End If
                Return $"{l} + {r}"
            Case BinaryExpressionType.Subtract
                Dim lt = TypeClass(b.FirstExpression), rt = TypeClass(b.SecondExpression)
                If lt = "d"c AndAlso (rt = "i"c OrElse rt = "n"c) Then Return $"({l} - INTERVAL ({r}) * 86400000000 MICROSECOND)"
                Return $"{l} - {r}"
            Case BinaryExpressionType.Divide
                If TypeClass(b.FirstExpression) = "i"c AndAlso TypeClass(b.SecondExpression) = "i"c Then Return $"{l} DIV {r}"
                Return $"{l} / {r}"
            Case BinaryExpressionType.Multiply : Return $"{l} * {r}"
            Case BinaryExpressionType.Modulo : Return $"{l} % {r}"
            Case BinaryExpressionType.BitwiseAnd : Return $"{l} & {r}"
            Case BinaryExpressionType.BitwiseOr : Return $"{l} | {r}"
            Case BinaryExpressionType.BitwiseXor : Return $"{l} ^ {r}"
            Case Else : Return Generic(b)
        End Select
    End Function

    ''' <summary>A date written as text ('12/31/2020', '20201231') compared with a date becomes ISO text.</summary>
    Public Function DateOperand(x As ScalarExpression, dateLike As Boolean) As String
        If dateLike AndAlso TypeOf x Is StringLiteral Then
            Dim d = E.ParseDate(DirectCast(x, StringLiteral).Value)
            If d.HasValue Then Return Catalog.Lit(d.Value.ToString("yyyy-MM-dd HH:mm:ss.fff"))
        End If
        Return F(x)
    End Function

    Private Function Comparison(b As BooleanComparisonExpression) As String
        Dim lt = TypeClass(b.FirstExpression), rt = TypeClass(b.SecondExpression)
        Dim op As String
        Select Case b.ComparisonType
            Case BooleanComparisonType.Equals : op = "="
            Case BooleanComparisonType.GreaterThan : op = ">"
            Case BooleanComparisonType.LessThan : op = "<"
            Case BooleanComparisonType.GreaterThanOrEqualTo : op = ">="
            Case BooleanComparisonType.LessThanOrEqualTo : op = "<="
            Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : op = "<>"
            Case BooleanComparisonType.NotLessThan : op = ">="
            Case BooleanComparisonType.NotGreaterThan : op = "<="
            Case Else : Return Generic(b)
        End Select
        Return DateOperand(b.FirstExpression, rt = "d"c) & " " & op & " " & DateOperand(b.SecondExpression, lt = "d"c)
    End Function

    Private Function Like_(p As LikePredicate) As String
        Dim pattern = F(p.SecondExpression)
        Dim sql = F(p.FirstExpression) & If(p.NotDefined, " NOT LIKE ", " LIKE ") & pattern
        If p.EscapeExpression IsNot Nothing Then sql &= " ESCAPE " & F(p.EscapeExpression)
        Return sql
    End Function

    Private Shared Function DatePart(x As ScalarExpression) As String
        Dim name = ""
        If TypeOf x Is ColumnReferenceExpression Then
            name = DirectCast(x, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value
        ElseIf TypeOf x Is Literal Then
            name = DirectCast(x, Literal).Value
        End If
        Select Case name.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "YEAR"
            Case "quarter", "qq", "q" : Return "QUARTER"
            Case "month", "mm", "m" : Return "MONTH"
            Case "dayofyear", "dy", "y" : Return "DAYOFYEAR"
            Case "day", "dd", "d" : Return "DAY"
            Case "week", "wk", "ww" : Return "WEEK"
            Case "weekday", "dw", "w" : Return "WEEKDAY"
            Case "hour", "hh" : Return "HOUR"
            Case "minute", "mi", "n" : Return "MINUTE"
            Case "second", "ss", "s" : Return "SECOND"
            Case "millisecond", "ms" : Return "MILLISECOND"
            Case "microsecond", "mcs" : Return "MICROSECOND"
            ' NANOSECOND (ns) and other dateparts outside this list raise error 155 here. SQL
            ' Server accepts nanosecond in DATEADD and DATEDIFF.
            Case Else : Throw New TSqlError(155, $"'{name}' is not a recognized datepart option.")
        End Select
    End Function

    Private Function Func(fc As FunctionCall) As String
        Dim name = fc.FunctionName.Value.ToUpperInvariant()
        Dim a = fc.Parameters
        Dim arg = Function(i As Integer) F(a(i))
        Dim args = Function() String.Join(", ", a.Select(Function(p) F(p)))
        If fc.CallTarget IsNot Nothing Then
            Dim ct = TryCast(fc.CallTarget, MultiPartIdentifierCallTarget)
            If ct IsNot Nothing Then Return E.UserFunctionCall(Me, ct.MultiPartIdentifier, fc)
            Return Generic(fc)
        End If
        Dim over = If(fc.OverClause IsNot Nothing, " " & F(fc.OverClause), "")
        Select Case name
            Case "ISNULL" : Return $"IFNULL({arg(0)}, {arg(1)})"
            ' A datetime counts 1/300 s: the millisecond kept is the one a client sends back for it (Tds.ReadDateTime).
            Case "GETDATE" : Return "CAST(NOW(3) + INTERVAL (ROUND(ROUND(MICROSECOND(NOW(3)) * 0.0003) / 0.3) * 1000 - MICROSECOND(NOW(3))) MICROSECOND AS DATETIME(3))"
            Case "GETUTCDATE" : Return "UTC_TIMESTAMP(3)"
            Case "SYSDATETIME" : Return "NOW(6)"
            Case "LEN" : Return $"master._tds_int(CHAR_LENGTH(RTRIM({arg(0)})))"
            Case "CHARINDEX" : Return If(a.Count > 2, $"master._tds_int(LOCATE({arg(0)}, {arg(1)}, {arg(2)}))", $"master._tds_int(LOCATE({arg(0)}, {arg(1)}))")
            Case "CHAR", "NCHAR" : Return $"CHAR({arg(0)} USING utf8mb4)"
            Case "QUOTENAME"
                Dim q = If(a.Count > 1, CStr(E.Eval(a(1))), "[")
                ' Any quote character other than the bracket forms is placed unchanged on both
                ' sides, and the input length is not checked. SQL Server returns NULL for a quote
                ' character it does not support and for input longer than 128 characters.
                Dim open = If(q = "]" OrElse q = "[" OrElse q = "", "[", q)
                Dim close = If(open = "[", "]", If(open = "(", ")", If(open = "<", ">", If(open = "{", "}", open))))
                Return $"CONCAT({Catalog.Lit(open)}, REPLACE({arg(0)}, {Catalog.Lit(close)}, {Catalog.Lit(close & close)}), {Catalog.Lit(close)})"
            Case "DATEADD"
                Dim part = DatePart(a(0))
                If part = "MILLISECOND" Then Return $"TIMESTAMPADD(MICROSECOND, ({arg(1)}) * 1000, {arg(2)})"
                If part = "DAYOFYEAR" OrElse part = "WEEKDAY" Then part = "DAY"
                Return $"TIMESTAMPADD({part}, {arg(1)}, {DateOperand(a(2), True)})"
            Case "DATEDIFF"
                Return "master._tds_int(" & DateDiff(a) & ")"
            Case "COUNT"
                Dim d = If(fc.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
                Return $"master._tds_int(COUNT({d}{args()}){over})"
        End Select
        Return OtherFunc(fc, name, a, arg, args, over)
    End Function

    Private Function DateDiff(a As IList(Of ScalarExpression)) As String
                Dim part = DatePart(a(0))
                Dim x = DateOperand(a(1), True), y = DateOperand(a(2), True)
                Select Case part
                    Case "DAY", "DAYOFYEAR", "WEEKDAY" : Return $"DATEDIFF({y}, {x})"
                    Case "YEAR" : Return $"(YEAR({y}) - YEAR({x}))"
                    Case "QUARTER" : Return $"((YEAR({y}) * 4 + QUARTER({y})) - (YEAR({x}) * 4 + QUARTER({x})))"
                    Case "MONTH" : Return $"((YEAR({y}) * 12 + MONTH({y})) - (YEAR({x}) * 12 + MONTH({x})))"
                    Case "WEEK" : Return $"FLOOR((DATEDIFF({y}, {x}) + DAYOFWEEK({x}) - 1) / 7)"
                    Case "HOUR" : Return $"TIMESTAMPDIFF(HOUR, DATE_FORMAT({x}, '%Y-%m-%d %H:00:00'), DATE_FORMAT({y}, '%Y-%m-%d %H:00:00'))"
                    Case "MINUTE" : Return $"TIMESTAMPDIFF(MINUTE, DATE_FORMAT({x}, '%Y-%m-%d %H:%i:00'), DATE_FORMAT({y}, '%Y-%m-%d %H:%i:00'))"
                    Case "SECOND" : Return $"TIMESTAMPDIFF(SECOND, DATE_FORMAT({x}, '%Y-%m-%d %H:%i:%s'), DATE_FORMAT({y}, '%Y-%m-%d %H:%i:%s'))"
                    Case "MILLISECOND" : Return $"FLOOR(TIMESTAMPDIFF(MICROSECOND, {x}, {y}) / 1000)"
                    Case Else : Return $"TIMESTAMPDIFF({part}, {x}, {y})"
                End Select
    End Function

    Private Function OtherFunc(fc As FunctionCall, name As String, a As IList(Of ScalarExpression), arg As Func(Of Integer, String), args As Func(Of String), over As String) As String
        Select Case name
            Case "YEAR", "MONTH" : Return $"master._tds_int({name}({DateOperand(a(0), True)}))"
            Case "SCOPE_IDENTITY" : Return $"CAST({Param(E.Sc.ScopeIdentity)} AS DECIMAL(38,0))"
            Case "OBJECT_ID"
                If E.IsConstant(a(0)) Then
                    Return Param(E.ObjectId(Convert.ToString(E.Eval(a(0))), If(a.Count > 1, Convert.ToString(E.Eval(a(1))), Nothing)))
                End If
                ' When the name is not a constant, only its last dot-separated part is matched,
                ' ignoring schema, database and the object-type argument. SQL Server resolves the
                ' full name and filters by type.
                Return $"(SELECT o.object_id FROM {Catalog.View("sys", "objects", S.Database)} o WHERE o.name = SUBSTRING_INDEX(REPLACE(REPLACE({arg(0)}, '[', ''), ']', ''), '.', -1) LIMIT 1)"
            Case "OBJECT_NAME", "OBJECT_SCHEMA_NAME"
                Dim db = If(a.Count > 1 AndAlso E.IsConstant(a(1)), E.DatabaseById(Convert.ToInt32(E.Eval(a(1)))), S.Database)
                Return $"(SELECT o.{If(name = "OBJECT_NAME", "name", "schema_name")} FROM {Catalog.View("sys", "objects", db)} o WHERE o.object_id = {arg(0)} LIMIT 1)"
            Case "OBJECT_DEFINITION"
                Return $"(SELECT r.definition FROM {Catalog.Q(Catalog.MariaName(S.Database))}.{Catalog.Q(Catalog.Registry)} r WHERE master._tds_oid({Catalog.Lit(Catalog.MariaName(S.Database))}, CONCAT('proc/', r.mname)) = {arg(0)} OR master._tds_oid({Catalog.Lit(Catalog.MariaName(S.Database))}, r.mname) = {arg(0)} LIMIT 1)"
            Case "DB_ID" : Return If(a.Count = 0, $"master._tds_dbid({Param(S.Database)})", $"(SELECT d.database_id FROM {Catalog.View("sys", "databases", S.Database)} d WHERE d.name = {arg(0)})")
            Case "SERVERPROPERTY" : Return Param(E.ServerProperty(CStr(E.Eval(a(0)))))
        End Select
        If E.IsUserFunction(Nothing, fc.FunctionName.Value) Then Return E.UserFunctionCall(Me, Nothing, fc)
        Dim distinct = If(fc.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
        Return $"{name}({distinct}{args()}){over}"
    End Function

    Private Function Cast(x As ScalarExpression, t As SqlType, styleExpr As ScalarExpression) As String
        Dim src = TypeClass(x)
        ' Any CONVERT that passes a style is rejected. SQL Server applies the style to the
        ' conversion, for example to pick a date text format.
        If styleExpr IsNot Nothing Then Throw New TSqlError(50000, "CONVERT with a style is not supported by the stand-in.")
        Dim v = F(x)
        Select Case t.Cls
            Case "s"c
                If src = "d"c Then
                    Dim text = $"CONCAT(DATE_FORMAT({v}, '%b '), LPAD(DAY({v}), 2, ' '), DATE_FORMAT({v}, ' %Y '), LPAD(DATE_FORMAT({v}, '%l:%i'), 5, ' '), DATE_FORMAT({v}, '%p'))"
                    Return If(t.Length > 0, $"LEFT({text}, {t.Length})", text)
                End If
                If src = "n"c AndAlso (x.GetType() Is GetType(NumericLiteral) OrElse TypeOf x Is ColumnReferenceExpression) Then
                    Return $"CAST({v} AS {t.CastTarget()})"
                End If
                Return $"CAST({v} AS {t.CastTarget()})"
            Case "d"c
                If TypeOf x Is StringLiteral Then Return $"CAST({DateOperand(x, True)} AS {t.CastTarget()})"
                Return $"CAST({v} AS {t.CastTarget()})"
            Case "i"c
                If t.Name = "bit" Then Return $"master._tds_bit(IF({v} IS NULL, NULL, IF({v} = 'true' OR ({v} REGEXP '^ *[-+]?[0-9.]+ *$' AND {v} <> 0), 1, 0)))"
                Dim inner = If(src = "i"c, v, $"TRUNCATE({v}, 0)")
                If t.Name = "bigint" Then Return $"CAST({inner} AS SIGNED)"
                Return $"master._tds_{t.Name}({inner})"
            Case "g"c
                Return $"UPPER(CAST({v} AS CHAR(36)))"
            Case Else
                Return $"CAST({v} AS {t.CastTarget()})"
        End Select
    End Function

    Private Function TableFunction(t As SchemaObjectFunctionTableReference) As String
        Return E.TableFunctionSql(Me, t)
    End Function
End Class
