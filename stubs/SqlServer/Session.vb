' Part of a stand-in for Microsoft SQL Server: one client session. Runs T-SQL batches, stored procedures and
' transactions: control flow and variables here, each query translated and handed to the session's SQLite
' connection, results and row counts passed to the TDS layer.
Imports System.Text.RegularExpressions

Public Class Variable
    Public Type As SqlType, Value As Object
End Class

''' <summary>Where a session's answers go (the TDS layer).</summary>
Public Interface IAnswer
    Sub ResultSet(cols As List(Of ColInfo), rows As List(Of Object()))
    Sub StatementDone(count As Long, command As Integer, inProc As Boolean)
    Sub Transaction(kind As Integer, id As Long)
    Sub Database(newName As String, oldName As String)
End Interface

Public Class Session
    Implements IDisposable

    Private Enum Flow
        Normal
        Break
        [Continue]
        [Return]
    End Enum

    Public ReadOnly Conn As SqliteConnection
    Public ReadOnly Catalog As Catalog
    Public Db As String
    Public ReadOnly LoginDb As String
    Public Answer As IAnswer
    Public TranCount As Integer, TranId As Long
    Public RowCount As Long, ScopeIdentity As Object, Identity As Object, LastError As SqlError
    Private NoCount As Boolean, ProcDepth As Integer, ReturnStatus As Integer
    Private Vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
    Private TableVars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private Shared TableVarCount As Long
    Private Shared ReadOnly Parsed As New Concurrent.ConcurrentDictionary(Of String, TSqlStatement)

    Sub New(folder As String, db As String)
        Conn = New SqliteConnection("Data Source=:memory:;Default Timeout=60")
        Conn.Open()
        SqlFunctions.Register(Conn)
        Catalog = New Catalog(Conn, folder)
        Catalog.Keep = Function() {Me.Db, LoginDb}
        LoginDb = Catalog.Attach(If(String.IsNullOrEmpty(db), "master", db))
        Me.Db = LoginDb
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Dispose()
    End Sub

    ''' <summary>Connection reset by a pooled client: back to the login database, no temp tables, no open transaction.</summary>
    Public Sub Reset()
        If TranCount > 0 Then Catalog.Run(Conn, "ROLLBACK") : TranCount = 0
        For Each t In Query("SELECT name FROM temp.sqlite_master WHERE type='table'", Nothing)
            Catalog.Run(Conn, "DROP TABLE temp." & Translator.Q(CStr(t(0))))
        Next
        Db = LoginDb : NoCount = False : Vars.Clear() : TableVars.Clear()
    End Sub

    Public Function FindVar(name As String) As Variable
        Dim v As Variable = Nothing
        Vars.TryGetValue(name, v)
        Return v
    End Function

    Public Function TableVar(name As String) As String
        Dim t As String = Nothing
        If Not TableVars.TryGetValue(name, t) Then Throw New SqlError(1087, $"Must declare the table variable ""{name}"".")
        Return t
    End Function

    ''' <summary>A stored procedure or function, parsed from its stored text (Nothing if there is none).</summary>
    Public Function Routine(db As String, name As String) As TSqlStatement
        Dim text = Catalog.RoutineText(db, name)
        If text Is Nothing Then Return Nothing
        Return Parsed.GetOrAdd(text, Function(t) Parse(t).Batches(0).Statements(0))
    End Function

    Public Shared Function Parse(sql As String) As TSqlScript
        Dim errors As IList(Of ParseError) = Nothing
        Dim script = CType(New TSql160Parser(True).Parse(New IO.StringReader(sql), errors), TSqlScript)
        If errors.Count > 0 Then Throw New SqlError(102, $"Incorrect syntax near line {errors(0).Line}: {errors(0).Message}")
        Return script
    End Function

    ' ================= entry points =================

    ''' <summary>Runs a SQL batch (or the statement of sp_executesql with its parameters).</summary>
    Public Sub RunBatch(sql As String, Optional params As Dictionary(Of String, Variable) = Nothing, Optional inProc As Boolean = False)
        Dim saved = (Vars, TableVars, NoCount)
        Vars = If(params, New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase))
        TableVars = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ScopeIdentity = Nothing
        If inProc Then ProcDepth += 1
        Try
            For Each b In Parse(sql).Batches
                Run(b.Statements)
            Next
        Finally
            If inProc Then ProcDepth -= 1 : NoCount = saved.NoCount
            DropTableVars()
            Vars = saved.Vars : TableVars = saved.TableVars
        End Try
    End Sub

    Private Sub DropTableVars()
        For Each t In TableVars.Values
            Try
                Catalog.Run(Conn, "DROP TABLE IF EXISTS temp." & Translator.Q(t))
            Catch ex As SqliteException
            End Try
        Next
    End Sub

    ''' <summary>Runs a stored procedure; args by name ("@x") or position (Nothing name). Returns its status; output values are written back into args.</summary>
    Public Function CallProc(db As String, name As String, args As List(Of (Name As String, Value As Variable, Output As Boolean))) As Integer
        Dim proc = TryCast(Routine(If(db, Me.Db), name), ProcedureStatementBody)
        If proc Is Nothing Then Throw New SqlError(2812, $"Could not find stored procedure '{name}'.")
        Dim frame As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
        Dim saved = (Vars, TableVars, Me.Db, ReturnStatus, NoCount, ScopeIdentity)
        Vars = frame : TableVars = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Me.Db = Catalog.Attach(If(db, Me.Db)) : ReturnStatus = 0 : ProcDepth += 1 : ScopeIdentity = Nothing
        Try
            For i = 0 To proc.Parameters.Count - 1
                Dim p = proc.Parameters(i), pname = p.VariableName.Value, t = SqlType.FromRef(p.DataType)
                ' A named argument that matches no parameter is ignored here, while SQL Server
                ' rejects a call that names a parameter the procedure does not declare.
                Dim arg = args.FirstOrDefault(Function(a) String.Equals(a.Name, pname, StringComparison.OrdinalIgnoreCase))
                If arg.Value Is Nothing AndAlso i < args.Count AndAlso args(i).Name Is Nothing Then arg = args(i)
                Dim v As New Variable With {.Type = t}
                If arg.Value IsNot Nothing Then
                    v.Value = ToStore(arg.Value.Value, t, arg.Value.Type)
                ElseIf p.Value IsNot Nothing Then
                    v.Value = Eval(p.Value, t)
                Else
                    Throw New SqlError(201, $"Procedure or function '{name}' expects parameter '{pname}', which was not supplied.")
                End If
                frame(pname) = v
            Next
            Run(proc.StatementList.Statements)
            For k = 0 To args.Count - 1
                Dim a = args(k)
                If Not a.Output Then Continue For
                Dim p = If(a.Name Is Nothing AndAlso k < proc.Parameters.Count, proc.Parameters(k), proc.Parameters.FirstOrDefault(Function(x) String.Equals(x.VariableName.Value, a.Name, StringComparison.OrdinalIgnoreCase)))
                ' The value is copied back for any argument the caller marked OUTPUT, even if the
                ' procedure did not declare that parameter OUTPUT, a call SQL Server refuses.
                If p IsNot Nothing Then a.Value.Value = ToStore(frame(p.VariableName.Value).Value, a.Value.Type, frame(p.VariableName.Value).Type)
            Next
            Return ReturnStatus
        Finally
            DropTableVars()
            ProcDepth -= 1
            Vars = saved.Vars : TableVars = saved.TableVars : Me.Db = saved.Db : ReturnStatus = saved.ReturnStatus : NoCount = saved.NoCount : ScopeIdentity = saved.ScopeIdentity
        End Try
    End Function

    ''' <summary>The variables sp_executesql declares in its parameter list ("@a int, @b nvarchar(10) OUTPUT").</summary>
    Public Shared Function Declared(decl As String) As Dictionary(Of String, SqlType)
        Dim d As New Dictionary(Of String, SqlType)(StringComparer.OrdinalIgnoreCase)
        If String.IsNullOrWhiteSpace(decl) Then Return d
        Dim st = CType(Parse("DECLARE " & Regex.Replace(decl, "\s+(OUTPUT|OUT|READONLY)\b", "", RegexOptions.IgnoreCase)).Batches(0).Statements(0), DeclareVariableStatement)
        For Each x In st.Declarations
            d(x.VariableName.Value) = SqlType.FromRef(x.DataType)
        Next
        Return d
    End Function

    ' ================= transactions =================

    Public Sub BeginTran()
        If TranCount = 0 Then
            Catalog.Run(Conn, "BEGIN IMMEDIATE")
            TranId += 1
            Answer.Transaction(8, TranId)
        End If
        TranCount += 1
    End Sub

    Public Sub Commit()
        If TranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount -= 1
        If TranCount = 0 Then Catalog.Run(Conn, "COMMIT") : Answer.Transaction(9, TranId)
    End Sub

    Public Sub Rollback()
        If TranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount = 0
        Catalog.Run(Conn, "ROLLBACK")
        Answer.Transaction(10, TranId)
    End Sub

    ' ================= statements =================

    Private Function Run(list As IList(Of TSqlStatement)) As Flow
        For Each st In list
            Dim f = Exec(st)
            If f <> Flow.Normal Then Return f
        Next
        Return Flow.Normal
    End Function

    Private Function Exec(st As TSqlStatement) As Flow
        Select Case True
            Case TypeOf st Is SelectStatement : DoSelect(CType(st, SelectStatement))
            Case TypeOf st Is InsertStatement
                Dim i = CType(st, InsertStatement)
                Dim tr As New Translator(Me)
                Modify(tr.InsertSql(i.InsertSpecification, i.WithCtesAndXmlNamespaces), tr, &HC3)
            Case TypeOf st Is UpdateStatement
                Dim u = CType(st, UpdateStatement)
                Dim tr As New Translator(Me)
                Modify(tr.UpdateSql(u.UpdateSpecification, u.WithCtesAndXmlNamespaces), tr, &HC5)
            Case TypeOf st Is DeleteStatement
                Dim d = CType(st, DeleteStatement)
                Dim tr As New Translator(Me)
                Modify(tr.DeleteSql(d.DeleteSpecification, d.WithCtesAndXmlNamespaces), tr, &HC4)
            Case TypeOf st Is DeclareVariableStatement
                For Each d In CType(st, DeclareVariableStatement).Declarations
                    Dim t = SqlType.FromRef(d.DataType)
                    Vars(d.VariableName.Value) = New Variable With {.Type = t, .Value = If(d.Value Is Nothing, Nothing, Eval(d.Value, t))}
                Next
            Case TypeOf st Is DeclareTableVariableStatement
                Dim b = CType(st, DeclareTableVariableStatement).Body
                Dim name = b.VariableName.Value & "_" & Threading.Interlocked.Increment(TableVarCount)
                Catalog.Run(Conn, New Translator(Me).CreateTableSql("temp", name, b.Definition))
                TableVars(b.VariableName.Value) = name
            Case TypeOf st Is SetVariableStatement
                Dim s = CType(st, SetVariableStatement)
                Dim v = FindVar(s.Variable.Name)
                If v Is Nothing Then Throw New SqlError(137, $"Must declare the scalar variable ""{s.Variable.Name}"".")
                ' SQL Server also accepts compound assignments such as SET @x += 1, but this code
                ' raises error 40000 for them.
                If s.AssignmentKind <> AssignmentKind.Equals OrElse s.Expression Is Nothing Then Throw New SqlError(40000, "The SQL Server stand-in supports only SET @variable = expression.")
                v.Value = Eval(s.Expression, v.Type)
            Case TypeOf st Is IfStatement
                Dim i = CType(st, IfStatement)
                If Cond(i.Predicate) Then Return Exec(i.ThenStatement)
                If i.ElseStatement IsNot Nothing Then Return Exec(i.ElseStatement)
            Case TypeOf st Is WhileStatement
                Dim w = CType(st, WhileStatement)
                While Cond(w.Predicate)
                    Dim f = Exec(w.Statement)
                    If f = Flow.Break Then Exit While
                    If f = Flow.Return Then Return f
                End While
            Case TypeOf st Is BeginEndBlockStatement : Return Run(CType(st, BeginEndBlockStatement).StatementList.Statements)
            Case TypeOf st Is BreakStatement : Return Flow.Break
            Case TypeOf st Is ContinueStatement : Return Flow.Continue
            Case TypeOf st Is ReturnStatement
                Dim r = CType(st, ReturnStatement)
                If r.Expression IsNot Nothing Then ReturnStatus = CInt(Eval(r.Expression, SqlType.Int))
                Return Flow.Return
            Case TypeOf st Is TryCatchStatement
                Dim tc = CType(st, TryCatchStatement)
                Try
                    Return Run(tc.TryStatements.Statements)
                Catch ex As Exception When TypeOf ex Is SqlError OrElse TypeOf ex Is SqliteException
                    LastError = AsSqlError(ex)
                    Return Run(tc.CatchStatements.Statements)
                End Try
            Case TypeOf st Is BeginTransactionStatement : BeginTran()
            Case TypeOf st Is CommitTransactionStatement : Commit()
            Case TypeOf st Is RollbackTransactionStatement : Rollback()
            Case TypeOf st Is ExecuteStatement : DoExec(CType(st, ExecuteStatement).ExecuteSpecification)
            Case TypeOf st Is PredicateSetStatement
                Dim p = CType(st, PredicateSetStatement)
                If p.Options.HasFlag(SetOptions.NoCount) Then NoCount = p.IsOn
            ' These statements are accepted and do nothing: PRINT sends no message to the client,
            ' and isolation levels and other SET ON/OFF options have no effect, unlike in SQL
            ' Server.
            Case TypeOf st Is PrintStatement, TypeOf st Is SetTransactionIsolationLevelStatement, TypeOf st Is SetOnOffStatement
            Case TypeOf st Is UseStatement
                Dim old = Db
                Db = Catalog.Attach(CType(st, UseStatement).DatabaseName.Value)
                Answer.Database(Db, old)
            Case TypeOf st Is CreateDatabaseStatement : Catalog.CreateDatabase(CType(st, CreateDatabaseStatement).DatabaseName.Value)
            Case TypeOf st Is CreateTableStatement
                Dim c = CType(st, CreateTableStatement)
                Dim n = c.SchemaObjectName
                If Catalog.Columns(If(n.BaseIdentifier.Value.StartsWith("#"), "temp", If(n.DatabaseIdentifier?.Value, Db)), n.BaseIdentifier.Value) IsNot Nothing Then
                    Throw New SqlError(2714, $"There is already an object named '{n.BaseIdentifier.Value}' in the database.")
                End If
                Catalog.Run(Conn, New Translator(Me).CreateTableSql(n.DatabaseIdentifier?.Value, n.BaseIdentifier.Value, c.Definition))
            Case TypeOf st Is DropTableStatement
                Dim d = CType(st, DropTableStatement)
                For Each o In d.Objects
                    Dim tdb = If(o.BaseIdentifier.Value.StartsWith("#"), "temp", If(o.DatabaseIdentifier?.Value, Db))
                    If Catalog.Columns(tdb, o.BaseIdentifier.Value) Is Nothing Then
                        If d.IsIfExists Then Continue For
                        Throw New SqlError(3701, $"Cannot drop the table '{o.BaseIdentifier.Value}', because it does not exist or you do not have permission.")
                    End If
                    Catalog.Run(Conn, "DROP TABLE " & Catalog.Qualified(tdb, o.BaseIdentifier.Value))
                Next
            Case TypeOf st Is AlterTableAddTableElementStatement
                Dim a = CType(st, AlterTableAddTableElementStatement)
                Dim n = a.SchemaObjectName
                Dim tr As New Translator(Me)
                ' Only the column definitions are added, so constraints in the same ALTER TABLE
                ' ... ADD are dropped without notice, while SQL Server would create them.
                For Each c In a.Definition.ColumnDefinitions
                    Catalog.Run(Conn, "ALTER TABLE " & Catalog.Qualified(If(n.DatabaseIdentifier?.Value, Db), n.BaseIdentifier.Value) & " ADD COLUMN " & tr.ColumnDef(c, True))
                Next
            Case TypeOf st Is CreateIndexStatement
                Dim c = CType(st, CreateIndexStatement)
                Dim n = c.OnName
                Dim idb = Catalog.Attach(If(n.BaseIdentifier.Value.StartsWith("#"), "temp", If(n.DatabaseIdentifier?.Value, Db)))
                ' IF NOT EXISTS makes a repeated CREATE INDEX with an existing name succeed
                ' silently, whereas SQL Server raises an error for a duplicate index name.
                Catalog.Run(Conn, "CREATE " & If(c.Unique, "UNIQUE ", "") & "INDEX IF NOT EXISTS " & Translator.Q(idb) & "." & Translator.Q(n.BaseIdentifier.Value & "_" & c.Name.Value) &
                    " ON " & Translator.Q(n.BaseIdentifier.Value) & " (" & String.Join(", ", c.Columns.Select(Function(x) Translator.Q(x.Column.MultiPartIdentifier.Identifiers.Last().Value))) & ")")
            Case TypeOf st Is TruncateTableStatement
                Dim n = CType(st, TruncateTableStatement).TableName
                Dim tdb = If(n.BaseIdentifier.Value.StartsWith("#"), "temp", If(n.DatabaseIdentifier?.Value, Db))
                Catalog.Run(Conn, "DELETE FROM " & Catalog.Qualified(tdb, n.BaseIdentifier.Value))
            Case TypeOf st Is ProcedureStatementBody, TypeOf st Is FunctionStatementBody : SaveRoutine(st)
            Case TypeOf st Is DropProcedureStatement, TypeOf st Is DropFunctionStatement
                Dim d = CType(st, DropObjectsStatement)
                For Each o In d.Objects
                    Catalog.DropRoutine(If(o.DatabaseIdentifier?.Value, Db), o.BaseIdentifier.Value, d.IsIfExists)
                Next
            Case TypeOf st Is RaiseErrorStatement
                Dim r = CType(st, RaiseErrorStatement)
                Dim msg = ToText(Eval(r.FirstParameter, Nothing))
                For Each a In r.OptionalParameters
                    ' Each format specifier is replaced by the argument's plain text, so the
                    ' width, precision and flags that SQL Server's RAISERROR applies are ignored.
                    Dim m = Regex.Match(msg, "%[-+ 0#]*\d*(\.\d+)?[dislouxX]")
                    If Not m.Success Then Exit For
                    msg = msg.Substring(0, m.Index) & ToText(Eval(a, Nothing)) & msg.Substring(m.Index + m.Length)
                Next
                ' For severity 10 or below, SQL Server returns the message as informational
                ' output, but here the formatted message is discarded.
                If CInt(ToNumber(Eval(r.SecondParameter, Nothing))) > 10 Then Throw New SqlError(50000, msg)
            Case TypeOf st Is ThrowStatement
                Dim t = CType(st, ThrowStatement)
                ' LastError is never cleared after a CATCH block ends, so a bare THROW outside
                ' CATCH rethrows the last caught error here, while SQL Server raises error 10704.
                If t.ErrorNumber Is Nothing Then Throw If(LastError, New SqlError(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block."))
                Throw New SqlError(CInt(ToNumber(Eval(t.ErrorNumber, Nothing))), ToText(Eval(t.Message, Nothing)))
            Case Else
                Throw New SqlError(40000, $"The SQL Server stand-in does not support the statement {st.GetType().Name}.")
        End Select
        Return Flow.Normal
    End Function

    Private Sub SaveRoutine(st As TSqlStatement)
        Dim name = If(TryCast(st, ProcedureStatementBody)?.ProcedureReference.Name, CType(st, FunctionStatementBody).Name)
        Dim text = String.Concat(Enumerable.Range(st.FirstTokenIndex, st.LastTokenIndex - st.FirstTokenIndex + 1).Select(Function(i) st.ScriptTokenStream(i).Text))
        Dim kind = If(TypeOf st Is ProcedureStatementBody, "P", If(TypeOf CType(st, FunctionStatementBody).ReturnType Is SelectFunctionReturnType, "IF", "FN"))
        Catalog.SaveRoutine(If(name.DatabaseIdentifier?.Value, Db), name.BaseIdentifier.Value, kind, text,
            TypeOf st Is CreateProcedureStatement OrElse TypeOf st Is CreateFunctionStatement)
    End Sub

    Private Sub DoExec(spec As ExecuteSpecification)
        Dim p = TryCast(spec.ExecutableEntity, ExecutableProcedureReference)
        ' SQL Server can also EXEC a string of dynamic SQL, but here that raises error 40000.
        If p Is Nothing OrElse p.ProcedureReference.ProcedureReference Is Nothing Then Throw New SqlError(40000, "The SQL Server stand-in runs only EXEC of a stored procedure.")
        Dim name = p.ProcedureReference.ProcedureReference.Name
        Dim args As New List(Of (Name As String, Value As Variable, Output As Boolean))
        For Each a In p.Parameters
            Dim v = If(a.IsOutput, FindVar(CType(a.ParameterValue, VariableReference).Name), New Variable)
            If Not a.IsOutput Then v.Value = Eval(a.ParameterValue, Nothing, v.Type)
            args.Add((a.Variable?.Name, v, a.IsOutput))
        Next
        Dim status = CallProc(name.DatabaseIdentifier?.Value, name.BaseIdentifier.Value, args)
        If spec.Variable IsNot Nothing Then FindVar(spec.Variable.Name).Value = CLng(status)
    End Sub

    ' ================= queries =================

    ''' <summary>The value of an expression, converted to type t (when given); et gets the expression's own type.</summary>
    Private Function Eval(e As ScalarExpression, t As SqlType, Optional ByRef et As SqlType = Nothing) As Object
        Dim tr As New Translator(Me)
        Dim sql = tr.ExprSql(e, et)
        Dim rows = Query(sql, tr.Params)
        Return ToStore(rows(0)(0), t, et)
    End Function

    Private Function Cond(b As BooleanExpression) As Boolean
        Dim tr As New Translator(Me)
        Dim sql = tr.CondSql(b)
        Return CLng(Query(sql, tr.Params)(0)(0)) = 1
    End Function

    Private Function Command(sql As String, params As Dictionary(Of String, Object)) As SqliteCommand
        Dim cmd = Conn.CreateCommand()
        cmd.CommandText = sql
        cmd.CommandTimeout = 60
        If params IsNot Nothing Then
            For Each p In params
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
        End If
        Return cmd
    End Function

    Private Function Query(sql As String, params As Dictionary(Of String, Object), Optional names As List(Of String) = Nothing) As List(Of Object())
        Dim rows As New List(Of Object())
        Try
            Using cmd = Command(sql, params), r = cmd.ExecuteReader()
                If names IsNot Nothing Then
                    For i = 0 To r.FieldCount - 1 : names.Add(r.GetName(i)) : Next
                End If
                While r.Read()
                    Dim row(r.FieldCount - 1) As Object
                    For i = 0 To r.FieldCount - 1
                        row(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i))
                    Next
                    rows.Add(row)
                End While
            End Using
        Catch ex As SqliteException
            Throw AsSqlError(ex)
        End Try
        Return rows
    End Function

    Private Sub DoSelect(st As SelectStatement)
        Dim tr As New Translator(Me)
        Dim cols As List(Of ColInfo) = Nothing
        Dim sql = tr.SelectSql(st, cols)
        If st.Into IsNot Nothing Then
            Dim n = st.Into
            Dim tdb = If(n.BaseIdentifier.Value.StartsWith("#"), "temp", If(n.DatabaseIdentifier?.Value, Db))
            Catalog.Run(Conn, "CREATE TABLE " & Catalog.Qualified(tdb, n.BaseIdentifier.Value) & " (" &
                String.Join(", ", cols.Select(Function(c) Translator.Q(c.Name) & " " & If(c.Type, SqlType.NVarChar).Decl() & If(c.Type Is Nothing OrElse c.Type.IsText, " COLLATE SQLS", ""))) & ")")
            Modify("INSERT INTO " & Catalog.Qualified(tdb, n.BaseIdentifier.Value) & " " & sql, tr, &HC3)
            Return
        End If
        Dim names As New List(Of String)
        Dim rows = Query(sql, tr.Params, names)
        RowCount = rows.Count
        Dim q = st.QueryExpression
        While TypeOf q Is QueryParenthesisExpression : q = CType(q, QueryParenthesisExpression).QueryExpression : End While
        Dim spec = TryCast(q, QuerySpecification)
        If spec IsNot Nothing AndAlso spec.SelectElements.Any(Function(e) TypeOf e Is SelectSetVariable) Then
            If rows.Count = 0 Then Return
            For i = 0 To cols.Count - 1
                Dim v = FindVar(cols(i).Name)
                v.Value = ToStore(rows.Last()(i), v.Type, cols(i).Type)
            Next
            Return
        End If
        If cols Is Nothing OrElse cols.Count <> names.Count Then cols = names.Select(Function(n) New ColInfo(n, Nothing)).ToList()
        For i = 0 To cols.Count - 1
            If cols(i).Type Is Nothing Then cols(i) = New ColInfo(cols(i).Name, TypeOfValues(rows, i))
        Next
        Answer.ResultSet(cols, rows)
        Done(rows.Count, &HC1)
    End Sub

    ''' <summary>The SQL Server type of a result column whose type the translator could not infer, read off its values.</summary>
    Private Shared Function TypeOfValues(rows As List(Of Object()), i As Integer) As SqlType
        Dim v = rows.Select(Function(r) r(i)).FirstOrDefault(Function(x) x IsNot Nothing)
        Select Case True
            Case v Is Nothing : Return SqlType.Int
            Case TypeOf v Is Long
                Return If(rows.All(Function(r) r(i) Is Nothing OrElse (TypeOf r(i) Is Long AndAlso Math.Abs(CLng(r(i))) <= Integer.MaxValue)), SqlType.Int, SqlType.BigInt)
            Case TypeOf v Is Double : Return SqlType.Float
            Case TypeOf v Is Byte() : Return New SqlType("varbinary", -1)
        End Select
        Return If(rows.Any(Function(r) TypeOf r(i) Is String AndAlso CStr(r(i)).Length > 4000), New SqlType("nvarchar", -1), SqlType.NVarChar)
    End Function

    Private Sub Modify(sql As String, tr As Translator, kind As Integer)
        Try
            Using cmd = Command(sql, tr.Params)
                RowCount = cmd.ExecuteNonQuery()
            End Using
            If tr.TargetHasIdentity AndAlso RowCount > 0 Then
                ScopeIdentity = Query("SELECT last_insert_rowid()", Nothing)(0)(0)
                Identity = ScopeIdentity
            End If
        Catch ex As SqliteException
            Throw AsSqlError(ex)
        End Try
        Done(RowCount, kind)
    End Sub

    Private Sub Done(count As Long, kind As Integer)
        Answer.StatementDone(If(NoCount, -1, count), kind, ProcDepth > 0)
    End Sub

    ''' <summary>A SQLite error as the SQL Server error it stands for.</summary>
    Public Shared Function AsSqlError(ex As Exception) As SqlError
        If TypeOf ex Is SqlError Then Return CType(ex, SqlError)
        Dim m = ex.Message
        If SqlError.Last IsNot Nothing AndAlso m.Contains(SqlError.Last.Message) Then Return SqlError.Last
        Dim x = Regex.Match(m, "(UNIQUE|PRIMARY KEY) constraint failed: (\w+)\.(\w+)")
        ' SQL Server's message names the constraint and shows the duplicate key value, while this
        ' one always prefixes the table with dbo. and reports the column name instead.
        If x.Success Then Return New SqlError(2627, $"Violation of PRIMARY KEY or UNIQUE constraint. Cannot insert duplicate key in object 'dbo.{x.Groups(2).Value}'. The duplicate key value is in column {x.Groups(3).Value}.")
        x = Regex.Match(m, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If x.Success Then Return New SqlError(515, $"Cannot insert the value NULL into column '{x.Groups(2).Value}', table '{x.Groups(1).Value}'; column does not allow nulls. INSERT fails.")
        x = Regex.Match(m, "no such table: (.+?)'?$")
        If x.Success Then Return New SqlError(208, $"Invalid object name '{x.Groups(1).Value}'.")
        x = Regex.Match(m, "no such column: (.+?)'?$")
        If x.Success Then Return New SqlError(207, $"Invalid column name '{x.Groups(1).Value}'.")
        If TypeOf ex Is SqliteException Then Return New SqlError(50000, m.Replace("SQLite Error 1: ", ""))
        Return New SqlError(50000, $"The SQL Server stand-in failed: {ex.GetType().Name}: {m}")
    End Function
End Class
