' Part of a stand-in for Microsoft SQL Server: the TDS protocol as SqlClient speaks it over TCP — pre-login
' (no encryption), login, SQL batches, RPC calls (sp_executesql and stored procedures), transaction manager
' requests and attention — and the answer tokens (column metadata, rows, DONE counts, errors).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Public Class TdsConnection
    Implements IAnswer

    Private ReadOnly Net As NetworkStream, Folder As String
    Private PacketSize As Integer = 4096
    Private Ses As Session
    Private Out As New MemoryStream
    Private Shared ReadOnly Collation As Byte() = {&H1F, &H4, &HD0, &H0, &H0}   ' Turkish_CI_AS

    Sub New(client As TcpClient, folder As String)
        Net = client.GetStream() : Me.Folder = folder
        client.NoDelay = True
    End Sub

    Public Sub Serve()
        Try
            While True
                Dim msg = ReadMessage()
                If msg.Data Is Nothing Then Exit While
                Out = New MemoryStream
                If (msg.Status And &H18) <> 0 AndAlso Ses IsNot Nothing Then Ses.Reset()
                Select Case msg.Type
                    Case &H12 : Prelogin()
                    Case &H10 : Login(msg.Data)
                    Case 1 : Request(Sub(r) Ses.RunBatch(Encoding.Unicode.GetString(r.ReadBytes(CInt(r.BaseStream.Length - r.BaseStream.Position)))), msg.Data, False)
                    Case 3 : Request(AddressOf Rpc, msg.Data, True)
                    Case 14 : Request(AddressOf TransactionManager, msg.Data, False)
                    Case 6 : Done(&HFD, &H20, 0, 0)
                    Case Else : Exit While
                End Select
                Send(4)
            End While
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Console.Error.WriteLine("connection closed after an error: " & ex.ToString())
        Finally
            Ses?.Dispose()
            Net.Dispose()
        End Try
    End Sub

    ' ================= packets =================

    Private Function ReadMessage() As (Type As Integer, Status As Integer, Data As Byte())
        Dim body As New MemoryStream
        Dim type = 0, first = -1
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return (0, 0, Nothing)
            type = h(0)
            If first < 0 Then first = h(1)
            body.Write(ReadExact(h(2) * 256 + h(3) - 8))
            If (h(1) And 1) = 1 Then Exit Do
        Loop
        Return (type, first, body.ToArray())
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim k = Net.Read(b, got, n - got)
            If k = 0 Then
                If got = 0 AndAlso n = 8 Then Return Nothing
                Throw New EndOfStreamException()
            End If
            got += k
        End While
        Return b
    End Function

    Private Sub Send(type As Byte)
        Dim data = Out.ToArray()
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            ' Bytes 4 and 5 of each packet header carry the server process id; this stub always
            ' writes zero there, whereas SQL Server puts the session's id. The packet id counts
            ' from 1 within each message and wraps to 0 after 255.
            Dim h As Byte() = {type, If(last, 1, 0), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}
            Net.Write(h, 0, 8)
            Net.Write(data, pos, n)
            pos += n : id += 1
        Loop Until pos >= data.Length
        Net.Flush()
        Out = New MemoryStream
    End Sub

    ' ================= writing tokens =================

    Private Sub B(ParamArray x As Byte())
        Out.Write(x, 0, x.Length)
    End Sub
    Private Sub U16(v As Integer)
        B(CByte(v And 255), CByte((v >> 8) And 255))
    End Sub
    Private Sub I32(v As Integer)
        B(BitConverter.GetBytes(v))
    End Sub
    Private Sub I64(v As Long)
        B(BitConverter.GetBytes(v))
    End Sub
    Private Sub BVarChar(s As String)
        B(CByte(s.Length)) : B(Encoding.Unicode.GetBytes(s))
    End Sub
    Private Sub UsVarChar(s As String)
        U16(s.Length) : B(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Writes a token whose body starts with its USHORT length.</summary>
    Private Sub Sized(token As Byte, body As Action)
        Dim saved = Out
        Out = New MemoryStream
        body()
        Dim data = Out.ToArray()
        Out = saved
        B(token) : U16(data.Length) : B(data)
    End Sub

    Private Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Sized(&HE3, Sub()
                        B(type) : BVarChar(newValue) : BVarChar(oldValue)
                    End Sub)
    End Sub

    Private Sub EnvChangeBytes(type As Byte, newValue As Byte(), oldValue As Byte())
        Sized(&HE3, Sub()
                        B(type, CByte(newValue.Length)) : B(newValue) : B(CByte(oldValue.Length)) : B(oldValue)
                    End Sub)
    End Sub

    Private Sub Done(token As Byte, status As Integer, command As Integer, count As Long)
        B(token) : U16(status) : U16(command) : I64(count)
    End Sub

    Private Sub ErrorToken(e As SqlError)
        Sized(&HAA, Sub()
                        I32(e.Number) : B(1, 16) : UsVarChar(e.Message) : BVarChar("SQLSTANDIN") : BVarChar("") : I32(1)
                    End Sub)
    End Sub

    Public Sub StatementDone(count As Long, command As Integer, inProc As Boolean) Implements IAnswer.StatementDone
        Done(If(inProc, &HFF, &HFD), If(count >= 0, &H11, 1), command, Math.Max(count, 0))
    End Sub

    Public Sub Transaction(kind As Integer, id As Long) Implements IAnswer.Transaction
        Dim d = BitConverter.GetBytes(id)
        If kind = 8 Then EnvChangeBytes(8, d, {}) Else EnvChangeBytes(CByte(kind), {}, d)
    End Sub

    Public Sub Database(newName As String, oldName As String) Implements IAnswer.Database
        EnvChange(1, newName, oldName)
    End Sub

    ' ----- types on the wire -----

    ''' <summary>TYPE_INFO of a result column or output parameter.</summary>
    Private Sub TypeInfo(t As SqlType)
        Select Case t.Name
            Case "tinyint" : B(&H26, 1)
            Case "smallint" : B(&H26, 2)
            Case "int" : B(&H26, 4)
            Case "bigint" : B(&H26, 8)
            Case "bit" : B(&H68, 1)
            ' Money and smallmoney columns go out with the decimal type byte, so clients read
            ' their metadata as decimal; SQL Server sends them with its money types.
            Case "decimal", "money", "smallmoney" : B(&H6A, 17, CByte(Math.Min(38, Math.Max(1, t.Precision))), CByte(t.Scale))
            Case "float" : B(&H6D, 8)
            Case "real" : B(&H6D, 4)
            Case "date" : B(&H28)
            Case "time" : B(&H29, 7)
            Case "uniqueidentifier" : B(&H24, 16)
            Case Else
                If t.IsDate Then
                    B(&H6F, 8)
                ElseIf t.IsBinary Then
                    B(&HA5) : U16(If(IsPlp(t), &HFFFF, t.Length))
                Else
                    B(&HE7) : U16(If(IsPlp(t), &HFFFF, t.Length * 2)) : B(Collation)
                End If
        End Select
    End Sub

    Private Shared Function IsPlp(t As SqlType) As Boolean
        Return t.Length < 0 OrElse t.Length > If(t.IsBinary, 8000, 4000) OrElse t.Name.Contains("text") OrElse t.Name = "xml" OrElse t.Name = "image"
    End Function

    ''' <summary>A value (in stored form, already converted to t) as the TDS bytes of type t.</summary>
    Private Sub Value(v As Object, t As SqlType)
        Dim plp = IsPlp(t)
        If v Is Nothing Then
            If t.IsText OrElse t.IsBinary Then
                If plp Then I64(-1) Else U16(&HFFFF)
            Else
                B(0)
            End If
            Return
        End If
        Select Case t.Name
            Case "tinyint" : B(1, CByte(CLng(v) And 255))
            Case "smallint" : B(2) : B(BitConverter.GetBytes(CShort(CLng(v))))
            Case "int" : B(4) : I32(CInt(CLng(v)))
            Case "bigint" : B(8) : I64(CLng(v))
            Case "bit" : B(1, CByte(If(CLng(v) <> 0, 1, 0)))
            Case "decimal", "money", "smallmoney"
                Dim d = Math.Round(CDec(CDbl(v)), t.Scale, MidpointRounding.AwayFromZero)
                Dim scaled = Math.Abs(d)
                For i = 1 To t.Scale : scaled *= 10D : Next
                Dim bits = Decimal.GetBits(Decimal.Truncate(scaled))
                B(17, CByte(If(d < 0, 0, 1))) : I32(bits(0)) : I32(bits(1)) : I32(bits(2)) : I32(0)
            Case "float" : B(8) : B(BitConverter.GetBytes(CDbl(v)))
            Case "real" : B(4) : B(BitConverter.GetBytes(CSng(CDbl(v))))
            Case "date"
                Dim days = CInt((ToDate(v).Value.Date - Date.MinValue).TotalDays)
                B(3, CByte(days And 255), CByte((days >> 8) And 255), CByte((days >> 16) And 255))
            Case "time"
                Dim ticks = ToDate(v).Value.TimeOfDay.Ticks
                B(5) : B(BitConverter.GetBytes(ticks).Take(5).ToArray())
            Case "uniqueidentifier" : B(16) : B(Guid.Parse(CStr(v)).ToByteArray())
            Case Else
                If t.IsDate Then
                    Dim d = ToDate(v).Value
                    B(8) : I32(CInt((d.Date - BaseDate).TotalDays)) : I32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Return
                End If
                Dim bytes = If(t.IsBinary, CType(v, Byte()), Encoding.Unicode.GetBytes(CStr(v)))
                If plp Then
                    I64(bytes.Length)
                    If bytes.Length > 0 Then I32(bytes.Length) : B(bytes)
                    I32(0)
                Else
                    U16(bytes.Length) : B(bytes)
                End If
        End Select
    End Sub

    Public Sub ResultSet(cols As List(Of ColInfo), rows As List(Of Object())) Implements IAnswer.ResultSet
        Dim wire = cols.Select(Function(c) WireType(c.Type)).ToList()
        Dim converted = rows.Select(Function(r) r.Select(Function(v, i) ToStore(v, wire(i), cols(i).Type)).ToArray()).ToList()
        For i = 0 To wire.Count - 1
            Dim k = i
            If wire(k).IsText AndAlso Not IsPlp(wire(k)) AndAlso converted.Any(Function(r) r(k) IsNot Nothing AndAlso CStr(r(k)).Length > 4000) Then wire(k) = New SqlType("nvarchar", -1)
        Next
        B(&H81) : U16(cols.Count)
        For i = 0 To cols.Count - 1
            ' Each column is sent with user type 0 and flags 1, which marks every column nullable.
            ' SQL Server clears that flag for NOT NULL columns and also sets flags such as
            ' identity.
            I32(0) : U16(1) : TypeInfo(wire(i)) : BVarChar(cols(i).Name)
        Next
        For Each r In converted
            B(&HD1)
            For i = 0 To r.Length - 1 : Value(r(i), wire(i)) : Next
        Next
    End Sub

    ''' <summary>The type a SQL Server type travels as (character data always as nvarchar).</summary>
    Private Shared Function WireType(t As SqlType) As SqlType
        If t.IsText Then Return New SqlType("nvarchar", If(t.Length < 0 OrElse t.Length > 4000 OrElse t.Name.Contains("text") OrElse t.Name = "xml", -1, Math.Max(1, t.Length)))
        If t.Name = "image" Then Return New SqlType("varbinary", -1)
        If t.IsBinary Then Return New SqlType("varbinary", If(t.Length < 0 OrElse t.Length > 8000, -1, Math.Max(1, t.Length)))
        ' Smalldatetime, datetime2 and datetimeoffset results travel as datetime here, so clients
        ' see datetime metadata and times rounded to 1/300-second ticks by Value; SQL Server sends
        ' each with its own type.
        If t.Name = "smalldatetime" OrElse t.Name = "datetime2" OrElse t.Name = "datetimeoffset" Then Return SqlType.DateTime
        Return t
    End Function

    ' ================= reading requests =================

    Private Sub Request(body As Action(Of BinaryReader), data As Byte(), rpc As Boolean)
        Ses.Answer = Me
        Dim r As New BinaryReader(New MemoryStream(data))
        Dim headers = r.ReadInt32()
        ' The ALL_HEADERS block, which holds the transaction descriptor, is skipped unread; SQL
        ' Server uses that descriptor to tie the request to the session's transaction.
        r.BaseStream.Position = headers
        Dim watching = True, cancelled = False, gate As New Object
        ' While the request runs, an attention packet from the client interrupts SQLite.
        Dim watch As New Threading.Timer(Sub()
                                             SyncLock gate
                                                 If Not watching OrElse cancelled OrElse Not Net.DataAvailable Then Return
                                                 If ReadExact(8)(0) = 6 Then cancelled = True : SQLitePCL.raw.sqlite3_interrupt(Ses.Conn.Handle)
                                             End SyncLock
                                         End Sub, Nothing, 100, 100)
        Try
            body(r)
            Done(If(rpc, &HFE, &HFD), 0, 0, 0)
        Catch ex As Exception When Not TypeOf ex Is IOException
            If Not cancelled Then
                ErrorToken(Session.AsSqlError(ex))
                Done(If(rpc, &HFE, &HFD), 2, 0, 0)
            End If
        Finally
            SyncLock gate
                watching = False
            End SyncLock
            watch.Dispose()
        End Try
        If cancelled Then Out = New MemoryStream : Done(&HFD, &H20, 0, 0)
    End Sub

    Private Sub Prelogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, MARS (off), terminator; then their data.
        B(0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF)
        B(16, 0, 3, &HE8, 0, 0, 2, 0, 0)
    End Sub

    Private Sub Login(data As Byte())
        PacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(data, 8)))
        ' Only the database name is taken from the login record. User name and password are never
        ' read, so no credentials are checked, unlike SQL Server, which authenticates the login.
        Dim off = BitConverter.ToUInt16(data, 68), len = BitConverter.ToUInt16(data, 70)
        Dim db = Encoding.Unicode.GetString(data, off, len * 2)
        Ses = New Session(Folder, db)
        EnvChange(1, Ses.Db, "master")
        EnvChangeBytes(7, Collation, {})
        EnvChange(2, "us_english", "")
        Sized(&HAD, Sub()
                        B(1, &H74, 0, 0, 4) : BVarChar("Microsoft SQL Server") : B(16, 0, 3, &HE8)
                    End Sub)
        EnvChange(4, PacketSize.ToString(), "4096")
        Done(&HFD, 0, 0, 0)
    End Sub

    Private Sub TransactionManager(r As BinaryReader)
        Select Case r.ReadUInt16()
            ' The isolation level and transaction name that a begin request carries are not read
            ' here; SQL Server applies both.
            Case 5 : Ses.BeginTran()
            Case 7, 8
                r.BaseStream.Position -= 2
                Dim commit = r.ReadUInt16() = 7
                Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                Dim again = r.BaseStream.Position < r.BaseStream.Length AndAlso (r.ReadByte() And 1) = 1
                If commit Then Ses.Commit() Else Ses.Rollback()
                If again Then Ses.BeginTran()
            Case Else : Throw New SqlError(40000, "The SQL Server stand-in supports only begin, commit and rollback transaction requests.")
        End Select
    End Sub

    ''' <summary>RPC: sp_executesql (id 10 or by name) or a stored procedure by name, with typed parameters.</summary>
    Private Sub Rpc(r As BinaryReader)
        Dim first = True
        While r.BaseStream.Position < r.BaseStream.Length
            If Not first Then
                Dim sep = r.ReadByte()
                If sep <> &HFF AndAlso sep <> &H80 Then Throw New SqlError(8009, "The incoming RPC stream is incorrect.")
            End If
            first = False
            Dim n = r.ReadUInt16()
            Dim name = If(n = &HFFFF, "#" & r.ReadUInt16(), Encoding.Unicode.GetString(r.ReadBytes(n * 2)))
            r.ReadUInt16()
            Dim ps As New List(Of (Name As String, Value As Variable, Output As Boolean))
            Dim varsayilanlar As New List(Of String)
            While r.BaseStream.Position < r.BaseStream.Length AndAlso Not NextIsSeparator(r)
                Dim pname = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                Dim status = r.ReadByte()
                Dim v = ReadValue(r)
                ps.Add((If(pname = "", Nothing, pname), v, (status And 1) = 1))
                ' A parameter sent as "default" (a client parameter whose value is null) has no value.
                If (status And 2) = 2 Then varsayilanlar.Add(pname)
            End While
            Dim outputs As List(Of (Name As String, Value As Variable, Output As Boolean))
            Dim status2 = 0
            If name = "#10" OrElse name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse name.EndsWith(".sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim decl = If(ps.Count > 1, Session.Declared(ToText(ps(1).Value.Value)), New Dictionary(Of String, SqlType))
                Dim vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
                For Each d In decl
                    vars(d.Key) = New Variable With {.Type = d.Value}
                Next
                For Each p In ps.Skip(2)
                    Dim t As SqlType = Nothing
                    If Not decl.TryGetValue(p.Name, t) Then Throw New SqlError(8145, $"{p.Name} is not a parameter for procedure sp_executesql.")
                    If varsayilanlar.Contains(p.Name) Then Throw New SqlError(8178, $"The parameterized query '({ToText(ps(1).Value.Value)})' expects the parameter '{p.Name}', which was not supplied.")
                    vars(p.Name).Value = ToStore(p.Value.Value, t, p.Value.Type)
                Next
                Ses.RunBatch(ToText(ps(0).Value.Value), vars, True)
                outputs = ps.Skip(2).Where(Function(p) p.Output).Select(Function(p) (p.Name, vars(p.Name), True)).ToList()
            Else
                If name.StartsWith("#") Then Throw New SqlError(40000, $"The SQL Server stand-in does not support the RPC procedure id {name.Substring(1)}.")
                Dim parts = name.Split("."c).Select(Function(x) x.Trim("["c, "]"c)).ToList()
                status2 = Ses.CallProc(If(parts.Count >= 3 AndAlso parts(0) <> "", parts(0), Nothing), parts.Last(), ps)
                outputs = ps.Where(Function(p) p.Output).ToList()
            End If
            B(&H79) : I32(status2)
            For i = 0 To outputs.Count - 1
                Dim o = outputs(i), t = WireType(If(o.Value.Type, SqlType.NVarChar))
                B(&HAC) : U16(i) : BVarChar(o.Name) : B(1) : I32(0) : U16(0) : TypeInfo(t) : Value(ToStore(o.Value.Value, t), t)
            Next
            If r.BaseStream.Position < r.BaseStream.Length Then Done(&HFE, 1, 0, 0)
        End While
    End Sub

    Private Shared Function NextIsSeparator(r As BinaryReader) As Boolean
        Dim b = r.BaseStream.ReadByte()
        r.BaseStream.Position -= 1
        Return b = &HFF OrElse b = &H80
    End Function

    ''' <summary>Reads a parameter's TYPE_INFO and value: the value in stored form and its SQL Server type.</summary>
    Private Shared Function ReadValue(r As BinaryReader) As Variable
        Dim type = r.ReadByte()
        Dim v As New Variable
        Select Case type
            Case &H26, &H30, &H34, &H38, &H7F ' int types
                Dim size = If(type = &H26, CInt(r.ReadByte()), If(type = &H30, 1, If(type = &H34, 2, If(type = &H38, 4, 8))))
                v.Type = New SqlType(If(size = 1, "tinyint", If(size = 2, "smallint", If(size = 4, "int", "bigint"))))
                Dim l = If(type = &H26, CInt(r.ReadByte()), size)
                v.Value = If(l = 0, Nothing, CObj(If(l = 1, CLng(r.ReadByte()), If(l = 2, CLng(r.ReadInt16()), If(l = 4, CLng(r.ReadInt32()), r.ReadInt64())))))
            Case &H68, &H32 ' bit
                If type = &H68 Then r.ReadByte()
                v.Type = New SqlType("bit")
                Dim l = If(type = &H68, CInt(r.ReadByte()), 1)
                v.Value = If(l = 0, Nothing, CObj(CLng(r.ReadByte())))
            Case &H6D, &H3B, &H3E ' float
                Dim size = If(type = &H6D, CInt(r.ReadByte()), If(type = &H3B, 4, 8))
                v.Type = If(size = 4, New SqlType("real"), SqlType.Float)
                Dim l = If(type = &H6D, CInt(r.ReadByte()), size)
                v.Value = If(l = 0, Nothing, CObj(If(l = 4, CDbl(r.ReadSingle()), r.ReadDouble())))
            Case &H6E, &H3C, &H7A ' money
                If type = &H6E Then r.ReadByte()
                v.Type = New SqlType("money")
                Dim l = If(type = &H6E, CInt(r.ReadByte()), If(type = &H3C, 8, 4))
                If l = 4 Then v.Value = r.ReadInt32() / 10000.0
                If l = 8 Then
                    Dim hi = CLng(r.ReadInt32()), lo = CLng(r.ReadUInt32())
                    v.Value = ((hi << 32) Or lo) / 10000.0
                End If
            Case &H6F, &H3D, &H3A ' datetime
                If type = &H6F Then r.ReadByte()
                v.Type = SqlType.DateTime
                Dim l = If(type = &H6F, CInt(r.ReadByte()), If(type = &H3D, 8, 4))
                If l = 4 Then v.Value = DateText(BaseDate.AddDays(r.ReadUInt16()).AddMinutes(r.ReadUInt16()))
                If l = 8 Then v.Value = DateText(BaseDate.AddDays(r.ReadInt32()).AddMilliseconds(Math.Round(r.ReadUInt32() / 0.3)))
            Case &H6A, &H6C ' decimal
                r.ReadByte()
                Dim p = r.ReadByte(), s = r.ReadByte()
                v.Type = New SqlType("decimal", 0, p, s)
                Dim l = r.ReadByte()
                If l > 0 Then
                    Dim sign = r.ReadByte()
                    Dim mag = r.ReadBytes(l - 1)
                    Dim d = 0D
                    For i = mag.Length - 1 To 0 Step -1 : d = d * 256D + mag(i) : Next
                    For i = 1 To s : d /= 10D : Next
                    v.Value = CDbl(If(sign = 0, -d, d))
                End If
            Case &H24 ' uniqueidentifier
                r.ReadByte()
                v.Type = New SqlType("uniqueidentifier")
                Dim l = r.ReadByte()
                If l = 16 Then v.Value = New Guid(r.ReadBytes(16)).ToString().ToUpperInvariant()
            Case &H28, &H29, &H2A, &H2B ' date, time, datetime2, datetimeoffset
                Dim scale = If(type = &H28, 0, CInt(r.ReadByte()))
                v.Type = New SqlType(If(type = &H28, "date", If(type = &H29, "time", "datetime2")))
                Dim l = r.ReadByte()
                If l > 0 Then
                    Dim tlen = If(type = &H28, 0, If(scale <= 2, 3, If(scale <= 4, 4, 5)))
                    Dim ticks = 0L
                    Dim tb = r.ReadBytes(tlen)
                    For i = tlen - 1 To 0 Step -1 : ticks = ticks * 256 + tb(i) : Next
                    For i = scale To 6 : ticks *= 10 : Next
                    Dim d = Date.MinValue
                    If type <> &H29 Then
                        Dim db = r.ReadBytes(3)
                        d = d.AddDays(db(0) + db(1) * 256 + db(2) * 65536)
                    Else
                        d = BaseDate
                    End If
                    d = d.AddTicks(ticks)
                    ' The offset of a datetimeoffset parameter is added to its UTC time and then
                    ' dropped, and the value is typed datetime2. SQL Server keeps the offset with
                    ' the value.
                    If type = &H2B Then d = d.AddMinutes(r.ReadInt16())
                    v.Value = DateText(d)
                End If
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' varchar, char, nvarchar, nchar, varbinary, binary
                Dim max = r.ReadUInt16()
                Dim unicode = type = &HE7 OrElse type = &HEF, binary = type = &HA5 OrElse type = &HAD
                Dim enc = If(unicode, Encoding.Unicode, Encoding.UTF8)
                If Not binary Then
                    Dim coll = r.ReadBytes(5)
                    If Not unicode Then enc = CodePage(coll)
                End If
                v.Type = New SqlType(If(binary, "varbinary", If(unicode, "nvarchar", "varchar")), If(max = &HFFFF, -1, If(unicode, max \ 2, CInt(max))))
                Dim bytes As Byte()
                If max = &HFFFF Then
                    bytes = ReadPlp(r)
                Else
                    Dim l = r.ReadUInt16()
                    bytes = If(l = &HFFFF, Nothing, r.ReadBytes(l))
                End If
                If bytes IsNot Nothing Then v.Value = If(binary, CObj(bytes), enc.GetString(bytes))
            Case &H23, &H63, &H22 ' text, ntext, image
                r.ReadInt32()
                Dim enc = If(type = &H63, Encoding.Unicode, Encoding.UTF8)
                If type <> &H22 Then
                    Dim coll = r.ReadBytes(5)
                    If type = &H23 Then enc = CodePage(coll)
                End If
                v.Type = New SqlType(If(type = &H22, "image", If(type = &H63, "ntext", "text")))
                Dim l = r.ReadInt32()
                If l >= 0 Then
                    Dim bytes = r.ReadBytes(l)
                    v.Value = If(type = &H22, CObj(bytes), enc.GetString(bytes))
                End If
            Case Else
                Throw New SqlError(8009, $"The SQL Server stand-in does not support parameters of TDS type 0x{type:X2}.")
        End Select
        Return v
    End Function

    Private Shared Function ReadPlp(r As BinaryReader) As Byte()
        Dim total = r.ReadUInt64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim m As New MemoryStream
        Do
            Dim n = r.ReadInt32()
            If n = 0 Then Exit Do
            m.Write(r.ReadBytes(n))
        Loop
        Return m.ToArray()
    End Function

    ''' <summary>The code page of a collation (for varchar parameters).</summary>
    Private Shared Function CodePage(coll As Byte()) As Encoding
        Dim lcid = coll(0) Or (coll(1) << 8) Or ((coll(2) And &HF) << 16)
        Try
            Return Encoding.GetEncoding(Globalization.CultureInfo.GetCultureInfo(lcid).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return Encoding.GetEncoding(1254)
        End Try
    End Function
End Class
