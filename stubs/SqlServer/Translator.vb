' Part of a stand-in for Microsoft SQL Server: translates T-SQL syntax trees (from ScriptDom) into SQLite SQL,
' resolving names against the catalog and inferring the SQL Server type of every expression.
Imports System.Text

Public Class ColInfo
    Public Name As String, Type As SqlType, Identity As Boolean
    Sub New(name As String, type As SqlType, Optional identity As Boolean = False)
        Me.Name = name : Me.Type = type : Me.Identity = identity
    End Sub
End Class

''' <summary>A table source in a FROM clause: its alias and columns. Inline sources (CROSS APPLY (SELECT e AS c))
''' map each column to an expression; Xml sources are the rows of an xml .nodes() call.</summary>
Public Class Source
    Public [Alias] As String, Table As String, Cols As List(Of ColInfo)
    Public Inline As Dictionary(Of String, String), Xml As Boolean
End Class

Public Class Scope
    Public Parent As Scope
    Public Sources As New List(Of Source)
    Public Ctes As New Dictionary(Of String, List(Of ColInfo))(StringComparer.OrdinalIgnoreCase)
End Class

Public Class Translator
    Private ReadOnly S As Session
    ''' <summary>SQLite parameters the translated statement needs, by name.</summary>
    Public ReadOnly Params As New Dictionary(Of String, Object)
    Private ReadOnly VarNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Types As New Dictionary(Of TSqlFragment, SqlType)
    Private Cur As New Scope
    Private Db As String
    Private Args As Dictionary(Of String, (Sql As String, Type As SqlType))
    Private OrderAliases As New Dictionary(Of String, SqlType)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>After Insert: the target table has an identity column.</summary>
    Public TargetHasIdentity As Boolean

    Sub New(session As Session)
        S = session : Db = session.Db
    End Sub

    Public Shared Function Q(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Public Shared Function Lit(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    Private Function Ty(f As TSqlFragment) As SqlType
        Dim x As SqlType = Nothing
        If f IsNot Nothing Then Types.TryGetValue(f, x)
        Return x
    End Function

    Private Function Typed(f As TSqlFragment, t As SqlType, sql As String) As String
        If t IsNot Nothing Then Types(f) = t
        Return sql
    End Function

    Private Shared Function NotSupported(f As TSqlFragment) As SqlError
        Dim txt = String.Concat(Enumerable.Range(f.FirstTokenIndex, Math.Min(12, f.LastTokenIndex - f.FirstTokenIndex + 1)).Select(Function(i) f.ScriptTokenStream(i).Text))
        Return New SqlError(40000, $"The SQL Server stand-in does not support {f.GetType().Name}: {txt}")
    End Function

    ''' <summary>A value converted to SQL type t (skipped where the value already has that type).</summary>
    Private Shared Function Cast(sql As String, from As SqlType, t As SqlType) As String
        If t Is Nothing OrElse (from IsNot Nothing AndAlso from.ToString() = t.ToString()) Then Return sql
        Return $"sqls_cast({sql}, '{t}'{If(from IsNot Nothing, $", '{from}'", "")})"
    End Function

    ''' <summary>Type used when storing into a column: text is not cut to the column's length.</summary>
    Private Shared Function StoreType(t As SqlType) As SqlType
        ' This stub stores such a value whole. SQL Server, with its default ANSI_WARNINGS setting,
        ' instead rejects a value longer than a character column with a truncation error.
        Return If(t.IsText, New SqlType(t.Name, -1), t)
    End Function

    ' ================= statements =================

    Public Function SelectSql(st As SelectStatement, ByRef cols As List(Of ColInfo)) As String
        Return With_(WithSql(st.WithCtesAndXmlNamespaces)) & QueryText(st.QueryExpression, cols)
    End Function

    Public Function ExprSql(e As ScalarExpression, ByRef type As SqlType) As String
        Dim sql = "SELECT " & R(e)
        type = Ty(e)
        Return sql
    End Function

    Public Function CondSql(b As BooleanExpression) As String
        Return "SELECT CASE WHEN " & R(b) & " THEN 1 ELSE 0 END"
    End Function

    Public Function InsertSql(ins As InsertSpecification, w As WithCtesAndXmlNamespaces) As String
        Dim ctes = WithSql(w)
        Dim tgt = Target(ins.Target, False)
        TargetHasIdentity = tgt.Cols.Any(Function(c) c.Identity)
        Dim targetCols = If(ins.Columns.Count > 0,
            ins.Columns.Select(Function(c) Col(tgt, c.MultiPartIdentifier.Identifiers.Last().Value)).ToList(),
            tgt.Cols.Where(Function(c) Not c.Identity).ToList())
        Dim head = "INSERT INTO " & tgt.Table & " (" & String.Join(", ", targetCols.Select(Function(c) Q(c.Name))) & ") "
        Dim v = TryCast(ins.InsertSource, ValuesInsertSource)
        If v IsNot Nothing Then
            If v.IsDefaultValues Then Return With_(ctes) & "INSERT INTO " & tgt.Table & " DEFAULT VALUES"
            Dim rows = v.RowValues.Select(Function(rv) "(" & String.Join(", ", rv.ColumnValues.Select(
                Function(e, i) Cast(R(e), Ty(e), StoreType(targetCols(Math.Min(i, targetCols.Count - 1)).Type)))) & ")")
            Return With_(ctes) & head & "VALUES " & String.Join(", ", rows)
        End If
        Dim sel = TryCast(ins.InsertSource, SelectInsertSource)
        If sel Is Nothing Then Throw NotSupported(ins.InsertSource)
        Dim qc As List(Of ColInfo) = Nothing
        Dim qs = QueryText(sel.Select, qc)
        Dim names = targetCols.Select(Function(c, i) "c" & i).ToList()
        ctes.Add("__src(" & String.Join(", ", names) & ") AS (" & qs & ")")
        Return With_(ctes) & head & "SELECT " & String.Join(", ", targetCols.Select(
            Function(c, i) Cast(names(i), If(qc IsNot Nothing AndAlso i < qc.Count, qc(i).Type, Nothing), StoreType(c.Type)))) & " FROM __src"
    End Function

    Public Function UpdateSql(u As UpdateSpecification, w As WithCtesAndXmlNamespaces) As String
        Dim ctes = WithSql(w)
        Dim sets As New List(Of (Col As ColInfo, Value As String))
        If u.FromClause Is Nothing Then
            Dim tgt = Target(u.Target)
            For Each sc In u.SetClauses
                Dim a = SetClause(sc, tgt)
                sets.Add((a.Col, Cast(R(a.Value), Ty(a.Value), StoreType(a.Col.Type))))
            Next
            Return With_(ctes) & "UPDATE " & tgt.Table & " AS " & Q(tgt.Alias) & " SET " &
                String.Join(", ", sets.Select(Function(x) Q(x.Col.Name) & " = " & x.Value)) & Filter(tgt, u.WhereClause, u.TopRowFilter)
        End If
        Dim from = FromSql(u.FromClause)
        Dim src = FindTarget(u.Target)
        For Each sc In u.SetClauses
            Dim a = SetClause(sc, src)
            sets.Add((a.Col, Cast(R(a.Value), Ty(a.Value), StoreType(a.Col.Type))))
        Next
        Dim inner = "SELECT " & Q(src.Alias) & ".rowid AS __rid" & String.Concat(sets.Select(Function(x, i) $", {x.Value} AS __v{i}")) &
            from & Where(u.WhereClause) & TopSql(u.TopRowFilter)
        Return With_(ctes) & "UPDATE " & src.Table & " AS __t SET " & String.Join(", ", sets.Select(Function(x, i) $"{Q(x.Col.Name)} = __x.__v{i}")) &
            " FROM (" & inner & ") AS __x WHERE __t.rowid = __x.__rid"
    End Function

    Public Function DeleteSql(d As DeleteSpecification, w As WithCtesAndXmlNamespaces) As String
        Dim ctes = WithSql(w)
        If d.FromClause Is Nothing Then
            Dim tgt = Target(d.Target)
            Return With_(ctes) & "DELETE FROM " & tgt.Table & " AS " & Q(tgt.Alias) & Filter(tgt, d.WhereClause, d.TopRowFilter)
        End If
        Dim from = FromSql(d.FromClause)
        Dim src = FindTarget(d.Target)
        Return With_(ctes) & "DELETE FROM " & src.Table & " WHERE rowid IN (SELECT " & Q(src.Alias) & ".rowid" & from & Where(d.WhereClause) & TopSql(d.TopRowFilter) & ")"
    End Function

    Private Shared Function With_(ctes As List(Of String)) As String
        Return If(ctes.Count > 0, "WITH RECURSIVE " & String.Join(", ", ctes) & " ", "")
    End Function

    Private Function SetClause(sc As SetClause, tgt As Source) As (Col As ColInfo, Value As ScalarExpression)
        Dim a = TryCast(sc, AssignmentSetClause)
        If a Is Nothing OrElse a.Column Is Nothing OrElse a.AssignmentKind <> AssignmentKind.Equals Then Throw NotSupported(sc)
        Return (Col(tgt, a.Column.MultiPartIdentifier.Identifiers.Last().Value), a.NewValue)
    End Function

    Private Function Filter(tgt As Source, w As WhereClause, top As TopRowFilter) As String
        If top Is Nothing Then Return Where(w)
        Return " WHERE rowid IN (SELECT rowid FROM " & tgt.Table & " AS " & Q(tgt.Alias) & Where(w) & TopSql(top) & ")"
    End Function

    Private Function Where(w As WhereClause) As String
        Return If(w Is Nothing, "", " WHERE " & R(w.SearchCondition))
    End Function

    Private Function TopSql(t As TopRowFilter) As String
        If t Is Nothing Then Return ""
        ' TOP ... PERCENT is rejected as not supported, though SQL Server accepts it.
        If t.Percent Then Throw NotSupported(t)
        ' WITH TIES is not looked at, so at most n rows come back. SQL Server also returns the
        ' rows that tie with the last one.
        Return " LIMIT " & R(t.Expression)
    End Function

    ''' <summary>The target table of INSERT/UPDATE/DELETE without FROM, registered as a source of the current scope.</summary>
    Private Function Target(t As TableReference, Optional register As Boolean = True) As Source
        Dim src As Source
        If TypeOf t Is VariableTableReference Then
            src = Table("temp", CType(t, VariableTableReference).Variable.Name, Nothing)
        Else
            Dim n = TryCast(t, NamedTableReference)
            If n Is Nothing Then Throw NotSupported(t)
            If n.SchemaObject.SchemaIdentifier Is Nothing AndAlso FindCte(n.SchemaObject.BaseIdentifier.Value) IsNot Nothing Then Throw NotSupported(t)
            src = Table(n.SchemaObject.DatabaseIdentifier?.Value, n.SchemaObject.BaseIdentifier.Value, n.Alias?.Value)
        End If
        If register Then Cur.Sources.Add(src)
        Return src
    End Function

    ''' <summary>The FROM-clause source that UPDATE/DELETE ... FROM names as its target (by alias or table name).</summary>
    Private Function FindTarget(t As TableReference) As Source
        Dim name = If(TryCast(t, NamedTableReference)?.SchemaObject.BaseIdentifier.Value, TryCast(t, VariableTableReference)?.Variable.Name)
        Dim src = Cur.Sources.FirstOrDefault(Function(x) x.Table IsNot Nothing AndAlso String.Equals(x.Alias, name, StringComparison.OrdinalIgnoreCase))
        If src Is Nothing Then src = Cur.Sources.FirstOrDefault(Function(x) x.Table IsNot Nothing AndAlso x.Table.EndsWith("." & Q(name), StringComparison.OrdinalIgnoreCase))
        If src Is Nothing Then Throw New SqlError(208, $"Invalid object name '{name}'.")
        Return src
    End Function

    Private Function Col(src As Source, name As String) As ColInfo
        Dim c = src.Cols.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        If c Is Nothing Then Throw New SqlError(207, $"Invalid column name '{name}'.")
        Return c
    End Function

    ''' <summary>A table of the catalog as a source (db Nothing: the current database; temp: # tables and table variables).</summary>
    Private Function Table(dbName As String, name As String, [alias] As String) As Source
        Dim d = If(name.StartsWith("#") OrElse name.StartsWith("@"), "temp", If(String.IsNullOrEmpty(dbName), Db, dbName))
        If name.StartsWith("@") Then [alias] = If([alias], name) : name = S.TableVar(name)
        Dim cols = S.Catalog.Columns(d, name)
        If cols Is Nothing Then Throw New SqlError(If(name.StartsWith("@"), 1087, 208), If(name.StartsWith("@"), $"Must declare the table variable ""{name}"".", $"Invalid object name '{If(String.IsNullOrEmpty(dbName), "", dbName & "..")}{name}'."))
        Return New Source With {.Alias = If([alias], name), .Table = S.Catalog.Qualified(d, name), .Cols = cols}
    End Function

    ''' <summary>CREATE TABLE (or a table variable's definition) in SQLite form.</summary>
    Public Function CreateTableSql(dbName As String, name As String, def As TableDefinition) As String
        Dim d = If(name.StartsWith("#") OrElse name.StartsWith("@"), "temp", If(String.IsNullOrEmpty(dbName), Db, dbName))
        Dim identity = def.ColumnDefinitions.Any(Function(c) c.IdentityOptions IsNot Nothing)
        Dim parts = def.ColumnDefinitions.Select(Function(c) ColumnDef(c, identity)).ToList()
        For Each u In def.TableConstraints.OfType(Of UniqueConstraintDefinition)()
            Dim cols = String.Join(", ", u.Columns.Select(Function(c) Q(c.Column.MultiPartIdentifier.Identifiers.Last().Value)))
            ' When the table has an identity column, that column becomes the SQLite primary key,
            ' so a declared PRIMARY KEY is created as UNIQUE instead. In SQL Server the declared
            ' key stays the primary key.
            parts.Add(If(u.IsPrimaryKey AndAlso Not identity, "PRIMARY KEY", "UNIQUE") & " (" & cols & ")")
        Next
        Return "CREATE TABLE " & S.Catalog.Qualified(d, name) & " (" & String.Join(", ", parts) & ")"
    End Function

    Public Function ColumnDef(c As ColumnDefinition, identity As Boolean) As String
        If c.DataType Is Nothing Then Throw NotSupported(c)
        Dim name = Q(c.ColumnIdentifier.Value)
        ' The seed and increment of IDENTITY(seed, increment) are not used; values come from
        ' SQLite's AUTOINCREMENT numbering from 1 upward, while SQL Server starts at the seed and
        ' steps by the increment.
        If c.IdentityOptions IsNot Nothing Then Return name & " INTEGER PRIMARY KEY AUTOINCREMENT"
        Dim t = SqlType.FromRef(c.DataType)
        Dim sb As New StringBuilder(name & " " & t.Decl() & If(t.IsText, " COLLATE SQLS", ""))
        For Each k In c.Constraints
            If TypeOf k Is NullableConstraintDefinition AndAlso Not CType(k, NullableConstraintDefinition).Nullable Then sb.Append(" NOT NULL")
            If TypeOf k Is UniqueConstraintDefinition Then sb.Append(If(CType(k, UniqueConstraintDefinition).IsPrimaryKey AndAlso Not identity, " PRIMARY KEY", " UNIQUE"))
        Next
        If c.DefaultConstraint IsNot Nothing Then
            Dim e = c.DefaultConstraint.Expression
            sb.Append(" DEFAULT (" & Cast(R(e), Ty(e), t) & ")")
        End If
        Return sb.ToString()
    End Function

    ' ================= queries =================

    Private Function WithSql(w As WithCtesAndXmlNamespaces) As List(Of String)
        Dim list As New List(Of String)
        If w Is Nothing Then Return list
        For Each cte In w.CommonTableExpressions
            Dim name = cte.ExpressionName.Value
            Dim renamed = cte.Columns.Select(Function(c) c.Value).ToList()
            Dim cols As List(Of ColInfo) = Nothing
            Dim anchor = cte.QueryExpression
            While TypeOf anchor Is BinaryQueryExpression : anchor = CType(anchor, BinaryQueryExpression).FirstQueryExpression : End While
            QueryText(anchor, cols)
            Cur.Ctes(name) = Rename(cols, renamed)
            Dim sql = QueryText(cte.QueryExpression, cols)
            Cur.Ctes(name) = Rename(cols, renamed)
            list.Add(Q(name) & If(renamed.Count > 0, "(" & String.Join(", ", renamed.Select(AddressOf Q)) & ")", "") & " AS (" & sql & ")")
        Next
        Return list
    End Function

    Private Shared Function Rename(cols As List(Of ColInfo), names As List(Of String)) As List(Of ColInfo)
        If cols Is Nothing OrElse names.Count = 0 Then Return cols
        Return names.Select(Function(n, i) New ColInfo(n, If(i < cols.Count, cols(i).Type, Nothing))).ToList()
    End Function

    Private Function FindCte(name As String) As List(Of ColInfo)
        Dim sc = Cur
        While sc IsNot Nothing
            If sc.Ctes.ContainsKey(name) Then Return sc.Ctes(name)
            sc = sc.Parent
        End While
        Return Nothing
    End Function

    ''' <summary>A query expression in a scope of its own; cols gets its result columns (Nothing where unknown).</summary>
    Public Function QueryText(qe As QueryExpression, ByRef cols As List(Of ColInfo)) As String
        Dim outer = Cur
        Cur = New Scope With {.Parent = outer}
        Try
            Select Case True
                Case TypeOf qe Is QuerySpecification : Return SpecSql(CType(qe, QuerySpecification), cols)
                Case TypeOf qe Is QueryParenthesisExpression : Return QueryText(CType(qe, QueryParenthesisExpression).QueryExpression, cols)
                Case TypeOf qe Is BinaryQueryExpression : Return Compound(CType(qe, BinaryQueryExpression), cols)
            End Select
            Throw NotSupported(qe)
        Finally
            Cur = outer
        End Try
    End Function

    Private Function Compound(b As BinaryQueryExpression, ByRef cols As List(Of ColInfo)) As String
        Dim c1 As List(Of ColInfo) = Nothing, c2 As List(Of ColInfo) = Nothing
        Dim a = Member(b.FirstQueryExpression, c1), z = Member(b.SecondQueryExpression, c2)
        Dim op = SetOp(b.BinaryQueryExpressionType, b.All)
        If c1 IsNot Nothing AndAlso c2 IsNot Nothing AndAlso c1.Count = c2.Count Then
            cols = c1.Select(Function(c, i) New ColInfo(c.Name, SqlType.Higher(c.Type, c2(i).Type))).ToList()
        Else
            cols = c1
        End If
        Dim sql = a & " " & op & " " & z
        Dim rc = cols
        If b.OrderByClause IsNot Nothing Then sql &= " ORDER BY " & String.Join(", ", b.OrderByClause.OrderByElements.Select(Function(o) CompoundOrder(o, b, rc)))
        Return sql
    End Function

    Private Shared Function SetOp(t As BinaryQueryExpressionType, all As Boolean) As String
        Return If(t = BinaryQueryExpressionType.Union, If(all, "UNION ALL", "UNION"), If(t = BinaryQueryExpressionType.Except, "EXCEPT", "INTERSECT"))
    End Function

    ''' <summary>ORDER BY of a UNION: by result column position where the expression is one of the first SELECT's.</summary>
    Private Function CompoundOrder(o As ExpressionWithSortOrder, b As BinaryQueryExpression, cols As List(Of ColInfo)) As String
        Dim first As QueryExpression = b
        While TypeOf first Is BinaryQueryExpression : first = CType(first, BinaryQueryExpression).FirstQueryExpression : End While
        Dim dir = If(o.SortOrder = SortOrder.Descending, " DESC", "")
        Dim spec = TryCast(first, QuerySpecification)
        Dim key = Norm(o.Expression)
        If spec IsNot Nothing Then
            For i = 0 To spec.SelectElements.Count - 1
                Dim se = TryCast(spec.SelectElements(i), SelectScalarExpression)
                If se Is Nothing Then Exit For
                Dim name = If(se.ColumnName?.Value, TryCast(se.Expression, ColumnReferenceExpression)?.MultiPartIdentifier.Identifiers.Last().Value)
                If Norm(se.Expression) = key OrElse (name IsNot Nothing AndAlso String.Equals(name, key, StringComparison.OrdinalIgnoreCase)) Then
                    Return (i + 1).ToString() & If(cols IsNot Nothing AndAlso i < cols.Count AndAlso cols(i).Type IsNot Nothing AndAlso cols(i).Type.IsNumber, "", " COLLATE SQLS") & dir
                End If
            Next
        End If
        Return Q(key) & " COLLATE SQLS" & dir
    End Function

    ''' <summary>The script text of a fragment without blanks, brackets and schema qualifiers, upper case.</summary>
    Private Shared Function Norm(f As TSqlFragment) As String
        Dim sb As New StringBuilder
        For i = f.FirstTokenIndex To f.LastTokenIndex
            Dim tk = f.ScriptTokenStream(i)
            If tk.TokenType = TSqlTokenType.WhiteSpace OrElse tk.TokenType = TSqlTokenType.SingleLineComment OrElse tk.TokenType = TSqlTokenType.MultilineComment Then Continue For
            sb.Append(tk.Text.Trim("["c, "]"c, """"c).ToUpperInvariant())
        Next
        Dim s = sb.ToString()
        Dim dot = s.LastIndexOf("."c)
        Return If(TypeOf f Is ColumnReferenceExpression AndAlso dot >= 0, s.Substring(dot + 1), s)
    End Function

    ''' <summary>A member of a UNION: SQLite takes no parentheses, ORDER BY or LIMIT there, so such members become subqueries.</summary>
    Private Function Member(qe As QueryExpression, ByRef cols As List(Of ColInfo)) As String
        Dim inner = qe
        While TypeOf inner Is QueryParenthesisExpression : inner = CType(inner, QueryParenthesisExpression).QueryExpression : End While
        Dim spec = TryCast(inner, QuerySpecification)
        Dim sql = QueryText(inner, cols)
        If TypeOf inner Is BinaryQueryExpression AndAlso inner IsNot qe OrElse (spec IsNot Nothing AndAlso (spec.OrderByClause IsNot Nothing OrElse spec.TopRowFilter IsNot Nothing)) Then
            Return "SELECT * FROM (" & sql & ")"
        End If
        Return sql
    End Function

    Private Function SpecSql(qs As QuerySpecification, ByRef cols As List(Of ColInfo)) As String
        Dim from = If(qs.FromClause Is Nothing, "", FromSql(qs.FromClause))
        cols = New List(Of ColInfo)
        Dim items As New List(Of String)
        Dim aliases As New Dictionary(Of String, SqlType)(StringComparer.OrdinalIgnoreCase)
        For Each el In qs.SelectElements
            Select Case True
                Case TypeOf el Is SelectStarExpression
                    Dim qual = CType(el, SelectStarExpression).Qualifier
                    Dim srcs = Cur.Sources.Where(Function(x) qual Is Nothing OrElse String.Equals(x.Alias, qual.Identifiers.Last().Value, StringComparison.OrdinalIgnoreCase)).ToList()
                    If srcs.Count = 0 Then Throw New SqlError(107, $"The column prefix '{If(qual?.Identifiers.Last().Value, "*")}' does not match with a table name or alias name used in the query.")
                    For Each src In srcs
                        For Each c In src.Cols
                            items.Add(ColumnSql(src, c)) : cols.Add(New ColInfo(c.Name, c.Type))
                        Next
                    Next
                Case TypeOf el Is SelectScalarExpression
                    Dim se = CType(el, SelectScalarExpression)
                    Dim sql = R(se.Expression)
                    Dim name = If(se.ColumnName?.Value, TryCast(se.Expression, ColumnReferenceExpression)?.MultiPartIdentifier?.Identifiers.Last().Value)
                    items.Add(If(name IsNot Nothing, sql & " AS " & Q(name), sql))
                    cols.Add(New ColInfo(If(name, ""), Ty(se.Expression)))
                    If se.ColumnName IsNot Nothing Then aliases(name) = Ty(se.Expression)
                Case TypeOf el Is SelectSetVariable
                    Dim sv = CType(el, SelectSetVariable)
                    If sv.AssignmentKind <> AssignmentKind.Equals Then Throw NotSupported(sv)
                    items.Add(R(sv.Expression)) : cols.Add(New ColInfo(sv.Variable.Name, Ty(sv.Expression)))
                Case Else
                    Throw NotSupported(el)
            End Select
        Next
        Dim sb As New StringBuilder("SELECT ")
        If qs.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
        sb.Append(String.Join(", ", items)).Append(from).Append(Where(qs.WhereClause))
        If qs.GroupByClause IsNot Nothing Then
            ' Only plain expressions can be grouped on. ROLLUP, CUBE and GROUPING SETS, which SQL
            ' Server supports, end in the not-supported error.
            sb.Append(" GROUP BY " & String.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(
                Function(g) If(TypeOf g Is ExpressionGroupingSpecification, R(CType(g, ExpressionGroupingSpecification).Expression), Throw_(g)))))
        End If
        If qs.HavingClause IsNot Nothing Then sb.Append(" HAVING " & R(qs.HavingClause.SearchCondition))
        If qs.OrderByClause IsNot Nothing Then
            Dim saved = OrderAliases
            OrderAliases = aliases
            sb.Append(" " & R(qs.OrderByClause))
            OrderAliases = saved
        End If
        Return sb.Append(TopSql(qs.TopRowFilter)).ToString()
    End Function

    Private Function Throw_(f As TSqlFragment) As String
        Throw NotSupported(f)
    End Function

    Private Function ColumnSql(src As Source, c As ColInfo) As String
        If src.Inline IsNot Nothing Then Return src.Inline(c.Name) & " AS " & Q(c.Name)
        If src.Xml Then Return Q(src.Alias) & ".""value"" AS " & Q(c.Name)
        Return Q(src.Alias) & "." & Q(c.Name)
    End Function

    ' ================= FROM =================

    Private Function FromSql(f As FromClause) As String
        Return " FROM " & String.Join(", ", f.TableReferences.Select(Function(t) TableRef(t)))
    End Function

    Private Function AddSource(src As Source) As Source
        Cur.Sources.Add(src)
        Return src
    End Function

    Private Function TableRef(t As TableReference) As String
        Select Case True
            Case TypeOf t Is NamedTableReference : Return Named(CType(t, NamedTableReference))
            Case TypeOf t Is VariableTableReference
                Dim v = CType(t, VariableTableReference)
                Dim src = AddSource(Table("temp", v.Variable.Name, v.Alias?.Value))
                Return src.Table & " AS " & Q(src.Alias)
            Case TypeOf t Is QueryDerivedTable
                Dim d = CType(t, QueryDerivedTable)
                Dim cols As List(Of ColInfo) = Nothing
                Dim sql = QueryText(d.QueryExpression, cols)
                Dim names = d.Columns.Select(Function(c) c.Value).ToList()
                If names.Count > 0 Then sql = "WITH __d(" & String.Join(", ", names.Select(AddressOf Q)) & ") AS (" & sql & ") SELECT * FROM __d"
                AddSource(New Source With {.Alias = d.Alias.Value, .Cols = Rename(cols, names)})
                Return "(" & sql & ") AS " & Q(d.Alias.Value)
            Case TypeOf t Is QualifiedJoin
                Dim j = CType(t, QualifiedJoin)
                Dim a = TableRef(j.FirstTableReference), b = TableRef(j.SecondTableReference)
                Dim kw = JoinKeyword(j.QualifiedJoinType)
                Return a & " " & kw & " " & b & " ON " & R(j.SearchCondition)
            Case TypeOf t Is UnqualifiedJoin : Return Apply(CType(t, UnqualifiedJoin))
            Case TypeOf t Is JoinParenthesisTableReference : Return "(" & TableRef(CType(t, JoinParenthesisTableReference).Join) & ")"
            Case TypeOf t Is SchemaObjectFunctionTableReference : Return FunctionTable(CType(t, SchemaObjectFunctionTableReference))
            Case TypeOf t Is GlobalFunctionTableReference
                Dim g = CType(t, GlobalFunctionTableReference)
                If Not g.Name.Value.Equals("STRING_SPLIT", StringComparison.OrdinalIgnoreCase) Then Throw NotSupported(t)
                Dim al = If(g.Alias?.Value, "STRING_SPLIT")
                AddSource(New Source With {.Alias = al, .Cols = New List(Of ColInfo) From {New ColInfo("value", SqlType.NVarChar)}})
                Return $"(SELECT ""value"" AS ""value"" FROM json_each(sqls_split({R(g.Parameters(0))}, {R(g.Parameters(1))}))) AS {Q(al)}"
        End Select
        Throw NotSupported(t)
    End Function

    Private Shared Function JoinKeyword(t As QualifiedJoinType) As String
        Select Case t
            Case QualifiedJoinType.LeftOuter : Return "LEFT JOIN"
            Case QualifiedJoinType.RightOuter : Return "RIGHT JOIN"
            Case QualifiedJoinType.FullOuter : Return "FULL JOIN"
        End Select
        Return "JOIN"
    End Function

    Private Function Named(n As NamedTableReference) As String
        Dim so = n.SchemaObject, name = so.BaseIdentifier.Value
        Dim al = If(n.Alias?.Value, name)
        Dim schema = so.SchemaIdentifier?.Value
        If String.IsNullOrEmpty(so.DatabaseIdentifier?.Value) AndAlso String.IsNullOrEmpty(schema) Then
            Dim cte = FindCte(name)
            If cte IsNot Nothing Then
                AddSource(New Source With {.Alias = al, .Cols = cte})
                Return Q(name) & " AS " & Q(al)
            End If
        End If
        If String.Equals(schema, "sys", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(schema, "INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) Then
            Dim v = S.Catalog.SystemView(If(so.DatabaseIdentifier?.Value, Db), schema & "." & name)
            If v.Sql Is Nothing Then Throw New SqlError(208, $"Invalid object name '{schema}.{name}'.")
            AddSource(New Source With {.Alias = al, .Cols = v.Cols})
            Return "(" & v.Sql & ") AS " & Q(al)
        End If
        Dim src = AddSource(Table(so.DatabaseIdentifier?.Value, name, al))
        Return src.Table & " AS " & Q(al)
    End Function

    ''' <summary>CROSS JOIN, and CROSS/OUTER APPLY of an xml .nodes() call or of a SELECT without FROM.</summary>
    Private Function Apply(j As UnqualifiedJoin) As String
        Dim left = TableRef(j.FirstTableReference)
        If j.UnqualifiedJoinType = UnqualifiedJoinType.CrossJoin Then Return left & " CROSS JOIN " & TableRef(j.SecondTableReference)
        Dim outer = j.UnqualifiedJoinType = UnqualifiedJoinType.OuterApply
        Dim fn = TryCast(j.SecondTableReference, SchemaObjectFunctionTableReference)
        If fn IsNot Nothing AndAlso fn.SchemaObject.BaseIdentifier.Value.Equals("nodes", StringComparison.OrdinalIgnoreCase) AndAlso fn.SchemaObject.SchemaIdentifier IsNot Nothing Then
            Dim ids = fn.SchemaObject.Identifiers.Take(fn.SchemaObject.Identifiers.Count - 1).Select(Function(i) i.Value).ToList()
            Dim xmlCol = ColumnByName(ids, Nothing)
            Dim al = fn.Alias.Value
            AddSource(New Source With {.Alias = al, .Xml = True, .Cols = New List(Of ColInfo) From {New ColInfo(fn.Columns(0).Value, SqlType.Xml)}})
            Return left & If(outer, " LEFT JOIN ", " JOIN ") & $"json_each(sqls_xmlnodes({xmlCol}, {R(fn.Parameters(0))})) AS {Q(al)}" & If(outer, " ON 1", "")
        End If
        Dim d = TryCast(j.SecondTableReference, QueryDerivedTable)
        Dim spec = TryCast(d?.QueryExpression, QuerySpecification)
        If spec IsNot Nothing AndAlso spec.FromClause Is Nothing AndAlso spec.WhereClause Is Nothing Then
            Dim src As New Source With {.Alias = d.Alias.Value, .Inline = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase), .Cols = New List(Of ColInfo)}
            For Each se In spec.SelectElements.OfType(Of SelectScalarExpression)()
                Dim name = If(se.ColumnName?.Value, TryCast(se.Expression, ColumnReferenceExpression)?.MultiPartIdentifier.Identifiers.Last().Value)
                src.Inline(name) = "(" & R(se.Expression) & ")"
                src.Cols.Add(New ColInfo(name, Ty(se.Expression)))
            Next
            AddSource(src)
            Return left
        End If
        Throw NotSupported(j)
    End Function

    ''' <summary>An inline table-valued function: its SELECT, with the arguments in place of its parameters.</summary>
    Private Function FunctionTable(f As SchemaObjectFunctionTableReference) As String
        Dim so = f.SchemaObject
        Dim fdb = If(String.IsNullOrEmpty(so.DatabaseIdentifier?.Value), Db, so.DatabaseIdentifier.Value)
        Dim def = S.Routine(fdb, so.BaseIdentifier.Value)
        Dim body = TryCast(TryCast(def, FunctionStatementBody)?.ReturnType, SelectFunctionReturnType)
        If body Is Nothing Then Throw New SqlError(208, $"Invalid object name '{so.BaseIdentifier.Value}'.")
        Dim ps = CType(def, FunctionStatementBody).Parameters
        Dim map As New Dictionary(Of String, (Sql As String, Type As SqlType))(StringComparer.OrdinalIgnoreCase)
        For i = 0 To ps.Count - 1
            Dim pt = SqlType.FromRef(ps(i).DataType)
            If i < f.Parameters.Count Then
                map(ps(i).VariableName.Value) = (Cast(R(f.Parameters(i)), Ty(f.Parameters(i)), pt), pt)
            ElseIf ps(i).Value IsNot Nothing Then
                map(ps(i).VariableName.Value) = (Cast(R(ps(i).Value), Ty(ps(i).Value), pt), pt)
            Else
                Throw New SqlError(313, $"An insufficient number of arguments were supplied for the procedure or function {so.BaseIdentifier.Value}.")
            End If
        Next
        Dim savedArgs = Args, savedDb = Db, savedScope = Cur
        Args = map : Db = fdb : Cur = New Scope
        Dim cols As List(Of ColInfo) = Nothing
        Dim sql As String
        Try
            sql = SelectSql(body.SelectStatement, cols)
        Finally
            Args = savedArgs : Db = savedDb : Cur = savedScope
        End Try
        Dim al = If(f.Alias?.Value, so.BaseIdentifier.Value)
        AddSource(New Source With {.Alias = al, .Cols = cols})
        Return "(" & sql & ") AS " & Q(al)
    End Function

    ' ================= expressions =================

    Private Function R(f As TSqlFragment) As String
        Select Case True
            Case f Is Nothing : Return "NULL"
            Case TypeOf f Is ColumnReferenceExpression : Return Column(CType(f, ColumnReferenceExpression))
            Case TypeOf f Is VariableReference : Return Var(CType(f, VariableReference))
            Case TypeOf f Is GlobalVariableExpression : Return GlobalVar(CType(f, GlobalVariableExpression))
            Case TypeOf f Is Literal : Return Literal_(CType(f, Literal))
            Case TypeOf f Is BinaryExpression : Return Binary(CType(f, BinaryExpression))
            Case TypeOf f Is UnaryExpression
                Dim u = CType(f, UnaryExpression)
                Dim x = R(u.Expression)
                Return Typed(f, Ty(u.Expression), "(" & If(u.UnaryExpressionType = UnaryExpressionType.Negative, "-", If(u.UnaryExpressionType = UnaryExpressionType.BitwiseNot, "~", "+")) & x & ")")
            Case TypeOf f Is ParenthesisExpression
                Dim p = CType(f, ParenthesisExpression)
                Dim x = R(p.Expression)
                Return Typed(f, Ty(p.Expression), "(" & x & ")")
            Case TypeOf f Is FunctionCall : Return Func(CType(f, FunctionCall))
            Case TypeOf f Is CastCall
                Dim c = CType(f, CastCall)
                Return CastTo(f, c.Parameter, SqlType.FromRef(c.DataType))
            Case TypeOf f Is TryCastCall
                Dim c = CType(f, TryCastCall)
                Return CastTo(f, c.Parameter, SqlType.FromRef(c.DataType))
            Case TypeOf f Is ConvertCall
                Dim c = CType(f, ConvertCall)
                If c.Style Is Nothing Then Return CastTo(f, c.Parameter, SqlType.FromRef(c.DataType))
                Dim t = SqlType.FromRef(c.DataType)
                Return Typed(f, t, $"sqls_convert({R(c.Parameter)}, '{t}', {R(c.Style)})")
            Case TypeOf f Is LeftFunctionCall, TypeOf f Is RightFunctionCall
                Dim ps = If(TryCast(f, LeftFunctionCall)?.Parameters, CType(f, RightFunctionCall).Parameters)
                Dim x = R(ps(0)), n = R(ps(1))
                Return Typed(f, TextOf(Ty(ps(0))), $"sqls_{If(TypeOf f Is LeftFunctionCall, "left", "right")}({x}, {n})")
            Case TypeOf f Is CoalesceExpression
                Dim c = CType(f, CoalesceExpression)
                Dim parts = c.Expressions.Select(Function(e) R(e)).ToList()
                Return Typed(f, c.Expressions.Select(Function(e) Ty(e)).Aggregate(CType(Nothing, SqlType), AddressOf SqlType.Higher), "coalesce(" & String.Join(", ", parts) & ")")
            Case TypeOf f Is NullIfExpression
                Dim c = CType(f, NullIfExpression)
                Dim x = R(c.FirstExpression), y = R(c.SecondExpression)
                Return Typed(f, Ty(c.FirstExpression), $"nullif({x}, {y})")
            Case TypeOf f Is IIfCall
                Dim c = CType(f, IIfCall)
                Dim a = R(c.ThenExpression), b = R(c.ElseExpression)
                Return Typed(f, SqlType.Higher(Ty(c.ThenExpression), Ty(c.ElseExpression)), $"(CASE WHEN {R(c.Predicate)} THEN {a} ELSE {b} END)")
            Case TypeOf f Is SearchedCaseExpression
                Dim c = CType(f, SearchedCaseExpression)
                Dim sb As New StringBuilder("(CASE")
                Dim t As SqlType = Nothing
                For Each w In c.WhenClauses
                    sb.Append(" WHEN " & R(w.WhenExpression) & " THEN " & R(w.ThenExpression)) : t = SqlType.Higher(t, Ty(w.ThenExpression))
                Next
                If c.ElseExpression IsNot Nothing Then sb.Append(" ELSE " & R(c.ElseExpression)) : t = SqlType.Higher(t, Ty(c.ElseExpression))
                Return Typed(f, t, sb.Append(" END)").ToString())
            Case TypeOf f Is SimpleCaseExpression
                Dim c = CType(f, SimpleCaseExpression)
                Dim sb As New StringBuilder("(CASE " & R(c.InputExpression))
                Dim t As SqlType = Nothing
                For Each w In c.WhenClauses
                    sb.Append(" WHEN " & R(w.WhenExpression) & " COLLATE SQLS THEN " & R(w.ThenExpression)) : t = SqlType.Higher(t, Ty(w.ThenExpression))
                Next
                If c.ElseExpression IsNot Nothing Then sb.Append(" ELSE " & R(c.ElseExpression)) : t = SqlType.Higher(t, Ty(c.ElseExpression))
                Return Typed(f, t, sb.Append(" END)").ToString())
            Case TypeOf f Is ScalarSubquery
                Dim cols As List(Of ColInfo) = Nothing
                Dim sql = QueryText(CType(f, ScalarSubquery).QueryExpression, cols)
                Return Typed(f, If(cols IsNot Nothing AndAlso cols.Count > 0, cols(0).Type, Nothing), "(" & sql & ")")
            Case TypeOf f Is ParameterlessCall
                Dim p = CType(f, ParameterlessCall)
                If p.ParameterlessCallType = ParameterlessCallType.CurrentTimestamp Then Return Typed(f, SqlType.DateTime, "sqls_getdate()")
                ' Every parameterless call other than CURRENT_TIMESTAMP, such as CURRENT_USER,
                ' SESSION_USER, SYSTEM_USER or USER, yields 'dbo' here. SQL Server returns the
                ' current user or login name.
                Return Typed(f, SqlType.NVarChar, Lit("dbo"))
            Case TypeOf f Is BooleanComparisonExpression : Return Compare(CType(f, BooleanComparisonExpression))
            Case TypeOf f Is BooleanBinaryExpression
                Dim b = CType(f, BooleanBinaryExpression)
                Return R(b.FirstExpression) & If(b.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & R(b.SecondExpression)
            Case TypeOf f Is BooleanNotExpression : Return "NOT " & R(CType(f, BooleanNotExpression).Expression)
            Case TypeOf f Is BooleanParenthesisExpression : Return "(" & R(CType(f, BooleanParenthesisExpression).Expression) & ")"
            Case TypeOf f Is BooleanIsNullExpression
                Dim b = CType(f, BooleanIsNullExpression)
                Return R(b.Expression) & If(b.IsNot, " IS NOT NULL", " IS NULL")
            Case TypeOf f Is BooleanTernaryExpression
                Dim b = CType(f, BooleanTernaryExpression)
                Dim x = R(b.FirstExpression), lo = R(b.SecondExpression), hi = R(b.ThirdExpression)
                Dim tx = Ty(b.FirstExpression)
                lo = Coerce(lo, Ty(b.SecondExpression), tx, b.SecondExpression) : hi = Coerce(hi, Ty(b.ThirdExpression), tx, b.ThirdExpression)
                Return x & If(b.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") & "(" & lo & ") COLLATE SQLS AND (" & hi & ") COLLATE SQLS"
            Case TypeOf f Is InPredicate
                Dim p = CType(f, InPredicate)
                Dim x = R(p.Expression), tx = Ty(p.Expression)
                Dim list = If(p.Subquery IsNot Nothing, R(p.Subquery), "(" & String.Join(", ", p.Values.Select(Function(v) Coerce(R(v), Ty(v), tx, v))) & ")")
                Return "(" & x & ") COLLATE SQLS" & If(p.NotDefined, " NOT IN ", " IN ") & list
            Case TypeOf f Is LikePredicate
                Dim p = CType(f, LikePredicate)
                Return R(p.FirstExpression) & If(p.NotDefined, " NOT LIKE ", " LIKE ") & R(p.SecondExpression) & If(p.EscapeExpression IsNot Nothing, " ESCAPE " & R(p.EscapeExpression), "")
            Case TypeOf f Is ExistsPredicate : Return "EXISTS " & R(CType(f, ExistsPredicate).Subquery)
            Case TypeOf f Is OrderByClause : Return "ORDER BY " & String.Join(", ", CType(f, OrderByClause).OrderByElements.Select(Function(o) R(o)))
            Case TypeOf f Is ExpressionWithSortOrder
                Dim o = CType(f, ExpressionWithSortOrder)
                Dim x = R(o.Expression)
                Dim num = Ty(o.Expression) IsNot Nothing AndAlso Not Ty(o.Expression).IsText
                Return x & If(num, "", " COLLATE SQLS") & If(o.SortOrder = SortOrder.Descending, " DESC", "")
        End Select
        Throw NotSupported(f)
    End Function

    Private Shared Function TextOf(t As SqlType) As SqlType
        Return If(t IsNot Nothing AndAlso t.IsText, t, SqlType.NVarChar)
    End Function

    Private Function CastTo(f As TSqlFragment, e As ScalarExpression, t As SqlType) As String
        Dim x = R(e)
        If t.Name = "xml" Then Return Typed(f, t, x)
        Return Typed(f, t, Cast(x, Ty(e), t))
    End Function

    ''' <summary>Converts a compared value to the other side's type where SQLite would compare otherwise than SQL Server:
    ''' text against dates, and text (not a column) against numbers.</summary>
    Private Function Coerce(sql As String, from As SqlType, target As SqlType, e As TSqlFragment) As String
        If target Is Nothing Then Return sql
        If target.IsDate AndAlso (from Is Nothing OrElse Not from.IsDate) Then Return $"sqls_cast({sql}, 'datetime')"
        If target.IsNumber AndAlso from IsNot Nothing AndAlso from.IsText AndAlso Not TypeOf e Is ColumnReferenceExpression Then Return $"sqls_cast({sql}, '{If(target.IsInteger, SqlType.Float, target)}')"
        Return sql
    End Function

    Private Function Compare(c As BooleanComparisonExpression) As String
        Dim a = R(c.FirstExpression), b = R(c.SecondExpression)
        Dim ta = Ty(c.FirstExpression), tb = Ty(c.SecondExpression)
        a = Coerce(a, ta, tb, c.FirstExpression) : b = Coerce(b, tb, ta, c.SecondExpression)
        Dim op As String
        Select Case c.ComparisonType
            Case BooleanComparisonType.Equals : op = "="
            Case BooleanComparisonType.GreaterThan : op = ">"
            Case BooleanComparisonType.LessThan : op = "<"
            Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : op = ">="
            Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : op = "<="
            Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : op = "<>"
            Case Else : Throw NotSupported(c)
        End Select
        Dim ci = If(TryCast(c.SecondExpression, PrimaryExpression)?.Collation, TryCast(c.FirstExpression, PrimaryExpression)?.Collation)
        Dim coll = If(ci Is Nothing, "SQLS", CollationOf(ci))
        Return a & " " & op & " (" & b & ") COLLATE " & coll
    End Function

    Private Shared Function CollationOf(i As Identifier) As String
        Return If(i.Value.ToUpperInvariant().Contains("_BIN") OrElse i.Value.ToUpperInvariant().Contains("_CS"), "SQLSBIN", "SQLS")
    End Function

    Private Function Literal_(l As Literal) As String
        Select Case l.LiteralType
            Case LiteralType.Integer
                Dim v = CDec(l.Value)
                ' An integer literal beyond the int range is typed bigint here, while SQL Server
                ' types such a constant as decimal.
                Return Typed(l, If(Math.Abs(v) > Integer.MaxValue, SqlType.BigInt, SqlType.Int), l.Value)
            Case LiteralType.Numeric
                Dim dot = l.Value.IndexOf("."c)
                Dim sc = If(dot < 0, 0, l.Value.Length - dot - 1)
                Return Typed(l, New SqlType("decimal", 0, Math.Max(l.Value.Replace(".", "").TrimStart("-"c).Length, sc + 1), sc), l.Value)
            Case LiteralType.Real : Return Typed(l, SqlType.Float, l.Value)
            Case LiteralType.Money : Return Typed(l, New SqlType("money"), l.Value.TrimStart("$"c))
            Case LiteralType.String
                Dim s = CType(l, StringLiteral)
                Return Typed(l, New SqlType(If(s.IsNational, "nvarchar", "varchar"), Math.Max(1, s.Value.Length)), Lit(s.Value))
            Case LiteralType.Null : Return "NULL"
            Case LiteralType.Binary : Return Typed(l, New SqlType("varbinary", -1), "X'" & l.Value.Substring(2) & "'")
            ' DEFAULT becomes NULL, so INSERT ... VALUES (DEFAULT) stores NULL here. SQL Server
            ' stores the column's default instead.
            Case LiteralType.Default : Return "NULL"
        End Select
        Throw NotSupported(l)
    End Function

    Private Function Var(v As VariableReference) As String
        If Args IsNot Nothing AndAlso Args.ContainsKey(v.Name) Then Return Typed(v, Args(v.Name).Type, "(" & Args(v.Name).Sql & ")")
        Dim x = S.FindVar(v.Name)
        If x Is Nothing Then Throw New SqlError(137, $"Must declare the scalar variable ""{v.Name}"".")
        Dim p As String = Nothing
        If Not VarNames.TryGetValue(v.Name, p) Then
            p = "@v" & VarNames.Count
            VarNames(v.Name) = p
            Params(p) = x.Value
        End If
        Return Typed(v, x.Type, p)
    End Function

    Private Function GlobalVar(g As GlobalVariableExpression) As String
        Select Case g.Name.ToUpperInvariant()
            Case "@@ROWCOUNT" : Return Typed(g, SqlType.Int, S.RowCount.ToString())
            Case "@@IDENTITY" : Return Typed(g, New SqlType("decimal", 0, 38, 0), If(S.Identity Is Nothing, "NULL", S.Identity.ToString()))
            Case "@@TRANCOUNT" : Return Typed(g, SqlType.Int, S.TranCount.ToString())
            Case "@@ERROR" : Return Typed(g, SqlType.Int, If(S.LastError Is Nothing, "0", S.LastError.Number.ToString()))
            ' @@SPID is always 51 here, whereas SQL Server gives each session its own id.
            Case "@@SPID" : Return Typed(g, SqlType.Int, "51")
            Case "@@VERSION" : Return Typed(g, SqlType.NVarChar, Lit("Microsoft SQL Server stand-in on SQLite"))
            Case "@@SERVERNAME" : Return Typed(g, SqlType.NVarChar, Lit(Environment.MachineName))
        End Select
        Throw NotSupported(g)
    End Function

    Private Function Binary(b As BinaryExpression) As String
        Dim x = R(b.FirstExpression), y = R(b.SecondExpression)
        Dim tx = Ty(b.FirstExpression), tz = Ty(b.SecondExpression)
        Dim t = SqlType.Higher(tx, tz)
        Select Case b.BinaryExpressionType
            Case BinaryExpressionType.Add
                If tx IsNot Nothing AndAlso tz IsNot Nothing AndAlso tx.IsText AndAlso tz.IsText Then Return Typed(b, New SqlType(t.Name, If(tx.Length < 0 OrElse tz.Length < 0, -1, tx.Length + tz.Length)), $"({x} || {y})")
                If tx IsNot Nothing AndAlso tz IsNot Nothing AndAlso tx.IsNumber AndAlso tz.IsNumber Then Return Typed(b, Arith(tx, tz, 0), $"({x} + {y})")
                Return Typed(b, If(tx IsNot Nothing AndAlso tz IsNot Nothing AndAlso (tx.IsText Xor tz.IsText) AndAlso Not t.IsText, Arith(tx, tz, 0), t), $"sqls_add({x}, {y})")
            Case BinaryExpressionType.Subtract
                If tx IsNot Nothing AndAlso tx.IsDate AndAlso tz IsNot Nothing AndAlso tz.IsNumber Then Return Typed(b, tx, $"sqls_dateadd('day', -({y}), {x})")
                Return Typed(b, Arith(tx, tz, 0), $"({x} - {y})")
            Case BinaryExpressionType.Multiply : Return Typed(b, Arith(tx, tz, 1), $"({x} * {y})")
            Case BinaryExpressionType.Divide : Return Typed(b, Arith(tx, tz, 2), $"({x} / {y})")
            Case BinaryExpressionType.Modulo : Return Typed(b, Arith(tx, tz, 0), $"({x} % {y})")
            Case BinaryExpressionType.BitwiseAnd : Return Typed(b, t, $"({x} & {y})")
            Case BinaryExpressionType.BitwiseOr : Return Typed(b, t, $"({x} | {y})")
            Case BinaryExpressionType.BitwiseXor : Return Typed(b, t, $"(({x} | {y}) - ({x} & {y}))")
        End Select
        Throw NotSupported(b)
    End Function

    ''' <summary>Result type of arithmetic (op 0: + -, 1: *, 2: /) as SQL Server widens decimals.</summary>
    Private Shared Function Arith(a As SqlType, b As SqlType, op As Integer) As SqlType
        If a IsNot Nothing AndAlso a.IsText Then a = Nothing
        If b IsNot Nothing AndAlso b.IsText Then b = Nothing
        Dim t = SqlType.Higher(a, b)
        If t Is Nothing OrElse t.Name <> "decimal" Then Return t
        Dim sa = If(a?.Name = "decimal", a.Scale, 0), sb = If(b?.Name = "decimal", b.Scale, 0)
        ' Precision is always 38 and the scale is capped at 12. For example, decimal(10,2) *
        ' decimal(10,4) gives decimal(38,6), and decimal(10,2) / decimal(5,1) gives decimal(38,8).
        ' SQL Server derives both precision and scale from the operands, giving decimal(21,6) and
        ' decimal(17,8).
        Dim sc = If(op = 1, Math.Min(sa + sb, 12), If(op = 2, Math.Max(6, Math.Min(sa + 6, 12)), Math.Max(sa, sb)))
        Return New SqlType("decimal", 0, 38, sc)
    End Function

    ''' <summary>A column reference: ORDER BY aliases, inline (APPLY) columns, xml node values, and table columns.</summary>
    Private Function Column(c As ColumnReferenceExpression) As String
        If c.ColumnType = ColumnType.Wildcard Then Return "*"
        Dim ids = c.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value).ToList()
        If ids.Count = 1 AndAlso OrderAliases.ContainsKey(ids(0)) Then Return Typed(c, OrderAliases(ids(0)), Q(ids(0)))
        Dim t As SqlType = Nothing
        Dim sql = ColumnByName(ids, t)
        Return Typed(c, t, sql)
    End Function

    Private Function ColumnByName(ids As List(Of String), ByRef t As SqlType) As String
        Dim name = ids.Last(), qual = If(ids.Count >= 2, ids(ids.Count - 2), Nothing)
        Dim sc = Cur
        While sc IsNot Nothing
            For Each src In sc.Sources
                If qual IsNot Nothing AndAlso Not String.Equals(src.Alias, qual, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim col = src.Cols?.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If col Is Nothing Then Continue For
                t = col.Type
                If src.Inline IsNot Nothing Then Return src.Inline(col.Name)
                If src.Xml Then Return Q(src.Alias) & ".""value"""
                Return Q(src.Alias) & "." & Q(col.Name)
            Next
            sc = sc.Parent
        End While
        If qual IsNot Nothing AndAlso Not Cur.Sources.Any(Function(x) String.Equals(x.Alias, qual, StringComparison.OrdinalIgnoreCase)) AndAlso FindQual(qual) Is Nothing Then
            Throw New SqlError(4104, $"The multi-part identifier ""{String.Join(".", ids)}"" could not be bound.")
        End If
        If qual Is Nothing AndAlso Cur.Sources.Count > 0 AndAlso Cur.Sources.All(Function(x) x.Cols IsNot Nothing) AndAlso FindQual(Nothing) Is Nothing Then
            Throw New SqlError(207, $"Invalid column name '{name}'.")
        End If
        Return If(qual Is Nothing, "", Q(qual) & ".") & Q(name)
    End Function

    Private Function FindQual(qual As String) As Source
        Dim sc = Cur.Parent
        While sc IsNot Nothing
            For Each src In sc.Sources
                If qual Is Nothing OrElse String.Equals(src.Alias, qual, StringComparison.OrdinalIgnoreCase) Then Return src
            Next
            sc = sc.Parent
        End While
        Return Nothing
    End Function

    Private Function Func(f As FunctionCall) As String
        Dim n = f.FunctionName.Value.ToUpperInvariant()
        Dim ps = f.Parameters
        If f.CallTarget IsNot Nothing Then
            Dim mt = TryCast(f.CallTarget, MultiPartIdentifierCallTarget)
            If mt IsNot Nothing AndAlso n = "VALUE" AndAlso ps.Count = 2 Then
                Dim xt As SqlType = Nothing
                Dim x = ColumnByName(mt.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value).ToList(), xt)
                Dim t = SqlType.Parse(CType(ps(1), StringLiteral).Value)
                Return Typed(f, t, $"sqls_cast({x}, '{t}')")
            End If
            Throw NotSupported(f)
        End If
        Dim datePart = n = "DATEPART" OrElse n = "DATEADD" OrElse n = "DATEDIFF"
        Dim args = ps.Select(Function(p, i) If(datePart AndAlso i = 0, DatePartName(p), R(p))).ToList()
        Dim a = Function(i As Integer) args(i)
        Dim over = If(f.OverClause Is Nothing, "", " OVER (" & OverSql(f.OverClause) & ")")
        Select Case n
            Case "ISNULL"
                Dim x = a(0), y = a(1), tx = Ty(ps(0)), tz = Ty(ps(1))
                If tx IsNot Nothing AndAlso tz IsNot Nothing AndAlso (tx.IsDate <> tz.IsDate OrElse tx.IsNumber <> tz.IsNumber) Then y = Cast(y, tz, tx)
                Return Typed(f, If(tx, tz), $"ifnull({x}, {y})")
            Case "COUNT", "COUNT_BIG"
                Dim arg = If(ps.Count = 0, "*", a(0))
                Return Typed(f, If(n = "COUNT", SqlType.Int, SqlType.BigInt), "count(" & If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & arg & ")" & over)
            Case "SUM", "AVG"
                Dim x = a(0), tx = Ty(ps(0))
                Dim t = If(tx Is Nothing, Nothing, If(tx.Name = "decimal", New SqlType("decimal", 0, 38, If(n = "AVG", Math.Max(6, tx.Scale), tx.Scale)),
                    If(tx.Name = "tinyint" OrElse tx.Name = "smallint" OrElse tx.Name = "bit", SqlType.Int, tx)))
                Return Typed(f, t, n.ToLowerInvariant() & "(" & If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & x & ")" & over)
            Case "MIN", "MAX"
                Dim x = a(0)
                Return Typed(f, Ty(ps(0)), n.ToLowerInvariant() & "(" & x & ")" & over)
            Case "ROW_NUMBER", "RANK", "DENSE_RANK", "NTILE"
                Return Typed(f, SqlType.BigInt, n.ToLowerInvariant() & "(" & String.Join(", ", args) & ")" & over)
            Case "LAG", "LEAD", "FIRST_VALUE", "LAST_VALUE"
                Return Typed(f, Ty(ps(0)), n.ToLowerInvariant() & "(" & String.Join(", ", args) & ")" & over)
            Case "LEN" : Return Typed(f, SqlType.Int, $"sqls_len({a(0)})")
            Case "SUBSTRING" : Return Typed(f, TextOf(Ty(ps(0))), $"substr({a(0)}, {a(1)}, {a(2)})")
            Case "LTRIM", "RTRIM", "TRIM" : Return Typed(f, TextOf(Ty(ps(0))), $"{n.ToLowerInvariant()}({a(0)})")
            Case "UPPER", "LOWER" : Return Typed(f, TextOf(Ty(ps(0))), $"sqls_{n.ToLowerInvariant()}({a(0)})")
            Case "REPLACE" : Return Typed(f, TextOf(Ty(ps(0))), $"sqls_replace({a(0)}, {a(1)}, {a(2)})")
            Case "REPLICATE" : Return Typed(f, New SqlType(TextOf(Ty(ps(0))).Name, -1), $"sqls_replicate({a(0)}, {a(1)})")
            Case "CHARINDEX" : Return Typed(f, SqlType.Int, $"sqls_charindex({a(0)}, {a(1)}, {If(ps.Count > 2, a(2), "NULL")})")
            Case "YEAR", "MONTH", "DAY" : Return Typed(f, SqlType.Int, $"sqls_datepart('{n}', {a(0)})")
            Case "DATEPART" : Return Typed(f, SqlType.Int, $"sqls_datepart({a(0)}, {a(1)})")
            Case "DATEADD" : Return Typed(f, If(Ty(ps(2)) IsNot Nothing AndAlso Ty(ps(2)).IsDate, Ty(ps(2)), SqlType.DateTime), $"sqls_dateadd({a(0)}, {a(1)}, {a(2)})")
            Case "DATEDIFF" : Return Typed(f, SqlType.Int, $"sqls_datediff({a(0)}, {a(1)}, {a(2)})")
            ' GETUTCDATE maps to the same function as GETDATE, and SYSDATETIME is typed datetime.
            ' In SQL Server, GETUTCDATE gives UTC time and SYSDATETIME returns datetime2.
            Case "GETDATE", "SYSDATETIME", "GETUTCDATE" : Return Typed(f, SqlType.DateTime, "sqls_getdate()")
            Case "NEWID" : Return Typed(f, New SqlType("uniqueidentifier"), "sqls_newid()")
            ' Any third argument is ignored here; in SQL Server a nonzero third argument makes
            ' ROUND truncate instead of round.
            Case "ROUND" : Return Typed(f, Ty(ps(0)), $"round({a(0)}, {a(1)})")
            Case "ABS" : Return Typed(f, Ty(ps(0)), $"abs({a(0)})")
            Case "FLOOR", "CEILING" : Return Typed(f, Ty(ps(0)), $"sqls_{n.ToLowerInvariant()}({a(0)})")
            Case "SCOPE_IDENTITY" : Return Typed(f, New SqlType("decimal", 0, 38, 0), If(S.ScopeIdentity Is Nothing, "NULL", S.ScopeIdentity.ToString()))
            Case "OBJECT_ID"
                ' The name and type must be string literals here, while SQL Server takes any
                ' character expression.
                Dim id = S.Catalog.ObjectId(Db, CType(ps(0), StringLiteral).Value, If(ps.Count > 1, CType(ps(1), StringLiteral).Value, Nothing))
                Return Typed(f, SqlType.Int, If(id Is Nothing, "NULL", id.ToString()))
            ' Any database id argument is ignored, so DB_NAME always gives the current database.
            ' SQL Server returns the name of the database with that id.
            Case "DB_NAME" : Return Typed(f, SqlType.NVarChar, Lit(Db))
            Case "ERROR_MESSAGE" : Return Typed(f, SqlType.NVarChar, If(S.LastError Is Nothing, "NULL", Lit(S.LastError.Message)))
            Case "ERROR_NUMBER" : Return Typed(f, SqlType.Int, If(S.LastError Is Nothing, "NULL", S.LastError.Number.ToString()))
            ' ERROR_SEVERITY and ERROR_STATE report 16 and 1 for every error. SQL Server reports
            ' the caught error's own severity and state.
            Case "ERROR_SEVERITY" : Return Typed(f, SqlType.Int, If(S.LastError Is Nothing, "NULL", "16"))
            Case "ERROR_STATE" : Return Typed(f, SqlType.Int, If(S.LastError Is Nothing, "NULL", "1"))
        End Select
        Throw New SqlError(195, $"'{f.FunctionName.Value}' is not a recognized built-in function name.")
    End Function

    Private Shared Function DatePartName(p As ScalarExpression) As String
        Dim c = TryCast(p, ColumnReferenceExpression)
        If c IsNot Nothing Then Return Lit(c.MultiPartIdentifier.Identifiers.Last().Value)
        Return Lit(CType(p, Literal).Value)
    End Function

    Private Function OverSql(o As OverClause) As String
        Dim parts As New List(Of String)
        If o.Partitions.Count > 0 Then parts.Add("PARTITION BY " & String.Join(", ", o.Partitions.Select(Function(p) R(p) & If(Ty(p) IsNot Nothing AndAlso Not Ty(p).IsText, "", " COLLATE SQLS"))))
        If o.OrderByClause IsNot Nothing Then parts.Add(R(o.OrderByClause))
        If o.WindowFrameClause IsNot Nothing Then parts.Add(String.Concat(Enumerable.Range(o.WindowFrameClause.FirstTokenIndex, o.WindowFrameClause.LastTokenIndex - o.WindowFrameClause.FirstTokenIndex + 1).Select(Function(i) o.ScriptTokenStream(i).Text)))
        Return String.Join(" ", parts)
    End Function
End Class
