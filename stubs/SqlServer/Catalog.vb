' Part of a stand-in for Microsoft SQL Server: the databases. Each database is one SQLite file in the data
' folder, attached on a session's connection under the database's name. A table's SQL Server column types are
' its SQLite declared types; stored procedures and functions are kept as T-SQL text in the table __routines.
Imports System.IO

Public Class Catalog
    Private Shared ReadOnly FileLock As New Object
    Private ReadOnly Conn As SqliteConnection, Folder As String
    Private ReadOnly Attached As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly LastUse As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
    Private Tick As Long
    ''' <summary>Databases that stay attached whatever else is used (the session's current and login ones).</summary>
    Public Keep As Func(Of IEnumerable(Of String)) = Function() Array.Empty(Of String)()

    Sub New(conn As SqliteConnection, folder As String)
        Me.Conn = conn : Me.Folder = folder
    End Sub

    ''' <summary>Names of all databases (files *.db in the data folder).</summary>
    Public Function Databases() As List(Of String)
        Return Directory.GetFiles(Folder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToList()
    End Function

    Public Function Exists(db As String) As Boolean
        Return Databases().Any(Function(n) String.Equals(n, db, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Attaches a database (creating its file on first use) and returns its name as attached.</summary>
    Public Function Attach(db As String) As String
        If db.Equals("temp", StringComparison.OrdinalIgnoreCase) Then Return "temp"
        Dim name As String = Nothing
        Tick += 1
        If Attached.TryGetValue(db, name) Then LastUse(db) = Tick : Return name
        If Attached.Count >= 8 Then Evict()
        SyncLock FileLock
            name = If(Databases().FirstOrDefault(Function(n) String.Equals(n, db, StringComparison.OrdinalIgnoreCase)), db)
            Dim file = Path.Combine(Folder, name & ".db")
            If Not IO.File.Exists(file) Then
                Using c As New SqliteConnection("Data Source=" & file)
                    c.Open()
                    Run(c, "PRAGMA journal_mode=WAL; CREATE TABLE IF NOT EXISTS __routines(name TEXT PRIMARY KEY COLLATE NOCASE, kind TEXT, body TEXT)")
                End Using
            End If
        End SyncLock
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "ATTACH DATABASE @f AS " & Translator.Q(name)
            cmd.Parameters.AddWithValue("@f", Path.Combine(Folder, name & ".db"))
            cmd.ExecuteNonQuery()
        End Using
        ' SQLite refuses to change the setting inside a transaction (a database first named there keeps its default).
        If SQLitePCL.raw.sqlite3_get_autocommit(Conn.Handle) <> 0 Then Run(Conn, "PRAGMA " & Translator.Q(name) & ".synchronous=NORMAL")
        Attached(db) = name
        LastUse(db) = Tick
        Return name
    End Function

    ''' <summary>
    ''' SQLite attaches at most ten databases to a connection, so the least recently used one (not kept,
    ''' not inside an open transaction) is detached to make room; it is attached again when next named.
    ''' </summary>
    Private Sub Evict()
        Dim kept = Keep().ToList()
        For Each db In LastUse.OrderBy(Function(p) p.Value).Select(Function(p) p.Key).ToList()
            If kept.Any(Function(k) String.Equals(k, db, StringComparison.OrdinalIgnoreCase)) Then Continue For
            Try
                Run(Conn, "DETACH DATABASE " & Translator.Q(Attached(db)))
            Catch ex As SqliteException
                Continue For
            End Try
            Attached.Remove(db) : LastUse.Remove(db)
            Return
        Next
    End Sub

    Public Sub CreateDatabase(db As String)
        If Exists(db) Then Throw New SqlError(1801, $"Database '{db}' already exists. Choose a different database name.")
        Attach(db)
    End Sub

    Public Shared Sub Run(c As SqliteConnection, sql As String)
        Using cmd = c.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Scalar(sql As String, ParamArray args As Object()) As Object
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
            Next
            Dim v = cmd.ExecuteScalar()
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Using
    End Function

    Public Function Qualified(db As String, table As String) As String
        Return Translator.Q(Attach(db)) & "." & Translator.Q(table)
    End Function

    ''' <summary>The columns of a table with their SQL Server types; Nothing if there is no such table.</summary>
    Public Function Columns(db As String, table As String) As List(Of ColInfo)
        Dim list As New List(Of ColInfo)
        Using cmd = Conn.CreateCommand()
            cmd.CommandText = "PRAGMA " & Translator.Q(Attach(db)) & ".table_info(" & Translator.Q(table) & ")"
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim decl = r.GetString(2)
                    Dim identity = decl = "INTEGER" AndAlso r.GetInt64(5) = 1
                    list.Add(New ColInfo(r.GetString(1), If(identity, SqlType.Int, SqlType.Parse(decl)), identity))
                End While
            End Using
        End Using
        Return If(list.Count = 0, Nothing, list)
    End Function

    ' ---- stored procedures and functions ----

    Public Function RoutineText(db As String, name As String) As String
        If db.Equals("temp", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return CStr(Scalar($"SELECT body FROM {Translator.Q(Attach(db))}.__routines WHERE name=@p0", name))
    End Function

    Public Sub SaveRoutine(db As String, name As String, kind As String, body As String, create As Boolean)
        Dim exists = RoutineText(db, name) IsNot Nothing
        If create AndAlso exists Then Throw New SqlError(2714, $"There is already an object named '{name}' in the database.")
        Scalar($"INSERT OR REPLACE INTO {Translator.Q(Attach(db))}.__routines(name, kind, body) VALUES(@p0, @p1, @p2)", name, kind, body)
    End Sub

    Public Sub DropRoutine(db As String, name As String, ifExists As Boolean)
        If RoutineText(db, name) Is Nothing Then
            If ifExists Then Return
            Throw New SqlError(3701, $"Cannot drop the object '{name}', because it does not exist or you do not have permission.")
        End If
        Scalar($"DELETE FROM {Translator.Q(Attach(db))}.__routines WHERE name=@p0", name)
    End Sub

    ''' <summary>OBJECT_ID('[db.][schema.]name'[, type]): the rowid of the table or routine, or Nothing.</summary>
    Public Function ObjectId(db As String, fullName As String, type As String) As Object
        Dim parts = fullName.Split("."c).Select(Function(p) p.Trim("["c, "]"c, " "c)).ToList()
        Dim name = parts.Last()
        If parts.Count >= 3 AndAlso parts(parts.Count - 3) <> "" Then db = parts(parts.Count - 3)
        If name.StartsWith("#") Then db = "temp"
        If name = "" OrElse (db <> "temp" AndAlso Not Exists(db)) Then Return Nothing
        Dim q = Translator.Q(Attach(db))
        type = If(type, "").Trim().ToUpperInvariant()
        If type = "" OrElse type = "U" Then
            Dim id = Scalar($"SELECT rowid FROM {q}.sqlite_master WHERE type='table' AND name=@p0 COLLATE NOCASE", name)
            If id IsNot Nothing OrElse type = "U" OrElse db = "temp" Then Return id
        End If
        Return Scalar($"SELECT rowid + 1000000 FROM {q}.__routines WHERE name=@p0 AND (@p1 = '' OR kind=@p1)", name, type)
    End Function

    ''' <summary>The catalog views sys.tables, sys.objects, sys.databases and INFORMATION_SCHEMA.TABLES as SQLite queries.</summary>
    Public Function SystemView(db As String, name As String) As (Sql As String, Cols As List(Of ColInfo))
        Dim q = Translator.Q(Attach(db))
        Dim nv = New SqlType("nvarchar", 128)
        Dim tables = $"FROM {q}.sqlite_master WHERE type='table' AND name NOT LIKE '\_\_%' ESCAPE '\' AND name NOT LIKE 'sqlite\_%' ESCAPE '\'"
        Dim objCols = New List(Of ColInfo) From {New ColInfo("name", nv), New ColInfo("object_id", SqlType.Int), New ColInfo("schema_id", SqlType.Int), New ColInfo("type", nv), New ColInfo("type_desc", nv)}
        Select Case name.ToLowerInvariant()
            Case "sys.tables"
                Return ($"SELECT name, rowid AS object_id, 1 AS schema_id, 'U' AS type, 'USER_TABLE' AS type_desc {tables}", objCols)
            Case "sys.objects"
                Return ($"SELECT name, rowid AS object_id, 1 AS schema_id, 'U' AS type, 'USER_TABLE' AS type_desc {tables} UNION ALL SELECT name, rowid + 1000000, 1, kind, kind FROM {q}.__routines", objCols)
            Case "sys.databases"
                Return ("SELECT " & String.Join(" UNION ALL SELECT ", Databases().Select(Function(n, i) $"{Translator.Lit(n)} AS name, {i + 1} AS database_id")),
                        New List(Of ColInfo) From {New ColInfo("name", nv), New ColInfo("database_id", SqlType.Int)})
            Case "information_schema.tables"
                Return ($"SELECT {Translator.Lit(Attach(db))} AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE {tables}",
                        New List(Of ColInfo) From {New ColInfo("TABLE_CATALOG", nv), New ColInfo("TABLE_SCHEMA", nv), New ColInfo("TABLE_NAME", nv), New ColInfo("TABLE_TYPE", nv)})
        End Select
        Return (Nothing, Nothing)
    End Function
End Class
