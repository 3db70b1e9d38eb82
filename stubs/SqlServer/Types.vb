' Part of a stand-in for Microsoft SQL Server: SQL Server data types, value conversions as SQL Server
' does them, the case-insensitive collation and the built-in T-SQL functions that SQLite lacks.
Imports System.Globalization
Imports System.Text

''' <summary>An error that reaches the client as a SQL Server error (number, severity 16, message).</summary>
Public Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    ''' <summary>The last error raised on this thread (errors raised inside SQLite functions come back as SQLite errors).</summary>
    <ThreadStatic> Public Shared Last As SqlError
    Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
        Last = Me
    End Sub
End Class

''' <summary>A SQL Server data type: base name (lower case), length (-1 = max), precision and scale.</summary>
Public Class SqlType
    Public Name As String, Length As Integer, Precision As Integer, Scale As Integer

    ' Data type precedence, highest first (as SQL Server orders it).
    Private Shared ReadOnly Order As String() = {"xml", "datetimeoffset", "datetime2", "datetime", "smalldatetime", "date", "time",
        "float", "real", "decimal", "numeric", "money", "smallmoney", "bigint", "int", "smallint", "tinyint", "bit", "ntext", "text",
        "image", "uniqueidentifier", "nvarchar", "nchar", "varchar", "char", "varbinary", "binary"}

    Sub New(name As String, Optional length As Integer = 0, Optional precision As Integer = 0, Optional scale As Integer = 0)
        Me.Name = name.ToLowerInvariant() : Me.Length = length : Me.Precision = precision : Me.Scale = scale
        Select Case Me.Name
            Case "numeric" : Me.Name = "decimal"
            Case "integer" : Me.Name = "int"
            Case "sysname" : Me.Name = "nvarchar" : Me.Length = 128
            Case "rowversion", "timestamp" : Me.Name = "binary" : Me.Length = 8
        End Select
        If Me.Name = "decimal" AndAlso Me.Precision = 0 Then Me.Precision = 18
        If Me.Name = "money" OrElse Me.Name = "smallmoney" Then Me.Precision = 19 : Me.Scale = 4
        ' Without a length, char, varchar, nchar and nvarchar get 30 here and text, ntext and xml
        ' get max; SQL Server uses 30 only in CAST and CONVERT and 1 in declarations and column
        ' definitions.
        If IsText AndAlso Me.Length = 0 Then Me.Length = If(Me.Name.Contains("text"), -1, 30)
        ' Binary and varbinary likewise always default to 30 here, where SQL Server uses 1 outside
        ' CAST and CONVERT.
        If (Me.Name = "varbinary" OrElse Me.Name = "binary") AndAlso Me.Length = 0 Then Me.Length = 30
    End Sub

    Public Shared ReadOnly Int As New SqlType("int"), BigInt As New SqlType("bigint"), Float As New SqlType("float"),
        DateTime As New SqlType("datetime"), NVarChar As New SqlType("nvarchar", 4000), Xml As New SqlType("xml")

    ''' <summary>Parses "decimal(28,9)", "nvarchar(max)" and the declared types of the SQLite tables ("REAL_decimal(28,9)").</summary>
    Public Shared Function Parse(s As String) As SqlType
        If String.IsNullOrWhiteSpace(s) Then Return Nothing
        s = s.Trim()
        For Each p In {"REAL_", "TEXT_", "BLOB_"}
            If s.StartsWith(p, StringComparison.OrdinalIgnoreCase) Then s = s.Substring(p.Length)
        Next
        Dim i = s.IndexOf("("c)
        If i < 0 Then Return New SqlType(s.Trim("["c, "]"c, " "c))
        Dim args = s.Substring(i + 1).TrimEnd(")"c, " "c).Split(","c)
        Dim t As New SqlType(s.Substring(0, i).Trim("["c, "]"c, " "c))
        Dim a0 = If(args(0).Trim().ToLowerInvariant() = "max", -1, CInt(args(0).Trim()))
        If t.Name = "decimal" Then
            t.Precision = a0 : t.Scale = If(args.Length > 1, CInt(args(1).Trim()), 0)
        ElseIf t.IsText OrElse t.IsBinary Then
            t.Length = a0
        End If
        Return t
    End Function

    ''' <summary>The type of a ScriptDom data type reference.</summary>
    Public Shared Function FromRef(d As DataTypeReference) As SqlType
        If TypeOf d Is XmlDataTypeReference Then Return Xml
        Dim p = If(TryCast(d, ParameterizedDataTypeReference)?.Parameters, New List(Of Literal))
        Dim s = d.Name.BaseIdentifier.Value
        If p.Count > 0 Then s &= "(" & String.Join(",", p.Select(Function(l) If(TypeOf l Is MaxLiteral, "max", l.Value))) & ")"
        Return Parse(s)
    End Function

    Public ReadOnly Property IsText As Boolean
        Get
            Return Name = "char" OrElse Name = "varchar" OrElse Name = "nchar" OrElse Name = "nvarchar" OrElse Name = "text" OrElse Name = "ntext" OrElse Name = "xml"
        End Get
    End Property
    Public ReadOnly Property IsBinary As Boolean
        Get
            Return Name = "varbinary" OrElse Name = "binary" OrElse Name = "image"
        End Get
    End Property
    Public ReadOnly Property IsDate As Boolean
        Get
            Return Name.Contains("date") OrElse Name = "time"
        End Get
    End Property
    Public ReadOnly Property IsInteger As Boolean
        Get
            Return Name = "int" OrElse Name = "bigint" OrElse Name = "smallint" OrElse Name = "tinyint" OrElse Name = "bit"
        End Get
    End Property
    Public ReadOnly Property IsNumber As Boolean
        Get
            Return IsInteger OrElse Name = "decimal" OrElse Name = "money" OrElse Name = "smallmoney" OrElse Name = "float" OrElse Name = "real"
        End Get
    End Property

    Public Function Rank() As Integer
        Dim i = Array.IndexOf(Order, Name)
        Return If(i < 0, 99, i)
    End Function

    ''' <summary>The type of an expression combining a and b (higher precedence wins).</summary>
    Public Shared Function Higher(a As SqlType, b As SqlType) As SqlType
        If a Is Nothing Then Return b
        If b Is Nothing Then Return a
        ' Two decimals always combine to precision 38 with the larger scale here, while SQL Server
        ' derives the result's precision and scale from the operation and both operands.
        If a.Name = "decimal" AndAlso b.Name = "decimal" Then Return New SqlType("decimal", 0, 38, Math.Max(a.Scale, b.Scale))
        If a.IsText AndAlso b.IsText Then
            Dim n = If(a.Name.StartsWith("n") OrElse b.Name.StartsWith("n"), "nvarchar", "varchar")
            Return New SqlType(n, If(a.Length < 0 OrElse b.Length < 0, -1, Math.Max(a.Length, b.Length)))
        End If
        Return If(a.Rank() <= b.Rank(), a, b)
    End Function

    ''' <summary>The declared type of a SQLite column that holds this type (the prefix gives SQLite the right affinity).</summary>
    Public Function Decl() As String
        Dim s = ToString().Replace("(max)", "(-1)")
        If Name = "decimal" OrElse Name = "money" OrElse Name = "smallmoney" Then Return "REAL_" & s
        If IsDate OrElse Name = "uniqueidentifier" OrElse Name = "xml" Then Return "TEXT_" & s
        If IsBinary Then Return "BLOB_" & s
        Return s
    End Function

    Public Overrides Function ToString() As String
        If Name = "decimal" Then Return $"decimal({Precision},{Scale})"
        If (IsText AndAlso Not Name.Contains("text") AndAlso Name <> "xml") OrElse Name = "varbinary" OrElse Name = "binary" Then
            Return $"{Name}({If(Length < 0, "max", Length.ToString())})"
        End If
        Return Name
    End Function
End Class

''' <summary>Conversions between client values, stored SQLite values (Long, Double, String, Byte()) and SQL Server types.</summary>
Public Module Conv
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public ReadOnly Turkish As CultureInfo = New CultureInfo("tr-TR")
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Public ReadOnly BaseDate As New Date(1900, 1, 1)
    Private ReadOnly DateFormats As String() = {"yyyyMMdd", "yyyyMMdd HH:mm", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFFFFFF",
        "yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss",
        "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "d.M.yyyy", "d.M.yyyy HH:mm", "d.M.yyyy H:mm:ss", "d.M.yyyy HH:mm:ss", "yyyy/M/d",
        "yyyy/M/d HH:mm:ss", "M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "HH:mm", "HH:mm:ss", "HH:mm:ss.FFFFFFF"}

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Public Function DateText(d As Date) As String
        Return d.ToString(DateFormat, Inv)
    End Function

    ''' <summary>Reads a date as SQL Server reads text, numbers (days since 1900-01-01) and dates; Nothing if it is no date.</summary>
    Public Function ToDate(v As Object) As Date?
        If TypeOf v Is Date Then Return CDate(v)
        If TypeOf v Is DateTimeOffset Then Return CType(v, DateTimeOffset).DateTime
        If TypeOf v Is TimeSpan Then Return BaseDate.Add(CType(v, TimeSpan))
        If TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal Then Return BaseDate.AddDays(CDbl(v))
        Dim s = CStr(v).Trim()
        If s = "" Then Return BaseDate
        Dim d As Date
        If s.Length = 23 AndAlso s(4) = "-"c AndAlso s(10) = " "c AndAlso Date.TryParseExact(s, DateFormat, Inv, DateTimeStyles.None, d) Then Return d
        If Date.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then
            Return If(s.Length <= 12 AndAlso s.Contains(":"c), BaseDate.Add(d.TimeOfDay), d)
        End If
        If Date.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
        Return Nothing
    End Function

    ''' <summary>Reads a number (Long or Double) from a stored value; Nothing if the text is no number.</summary>
    Public Function ToNumber(v As Object) As Object
        Select Case True
            Case TypeOf v Is Long, TypeOf v Is Double : Return v
            Case TypeOf v Is Integer, TypeOf v Is Short, TypeOf v Is Byte : Return CLng(v)
            Case TypeOf v Is Boolean : Return If(CBool(v), 1L, 0L)
            Case TypeOf v Is Decimal, TypeOf v Is Single : Return CDbl(v)
        End Select
        Dim s = CStr(v).Trim()
        If s = "" Then Return 0L
        Dim l As Long, d As Double
        If Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, l) Then Return l
        If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
        Return Nothing
    End Function

    ''' <summary>Text of a stored value as SQL Server converts it to varchar (src: the value's SQL type when known).</summary>
    Public Function ToText(v As Object, Optional src As SqlType = Nothing) As String
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is Double Then
            If src IsNot Nothing AndAlso src.Name = "decimal" Then Return CDbl(v).ToString("F" & src.Scale, Inv)
            If src IsNot Nothing AndAlso src.Name.Contains("money") Then Return CDbl(v).ToString("F2", Inv)
            ' Floats become round-trip text here, while SQL Server's default float-to-varchar
            ' conversion keeps at most 6 significant digits and switches to scientific notation.
            Return CDbl(v).ToString("R", Inv)
        End If
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        If TypeOf v Is Date Then Return DateText(CDate(v))
        If TypeOf v Is Decimal Then Return CDec(v).ToString(Inv)
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        Return Convert.ToString(v, Inv)
    End Function

    Private Function Fail(v As Object, t As SqlType) As SqlError
        If t.IsDate Then Return New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        Return New SqlError(245, $"Conversion failed when converting the varchar value '{ToText(v)}' to data type {t.Name}.")
    End Function

    ''' <summary>Converts any value to the stored form of SQL type t, as SQL Server converts on assignment.</summary>
    Public Function ToStore(v As Object, t As SqlType, Optional src As SqlType = Nothing) As Object
        If IsNull(v) OrElse t Is Nothing Then Return If(IsNull(v), Nothing, Normal(v))
        If t.IsText Then
            Dim s = ToText(v, src)
            ' Text that is too long is always cut silently here, while SQL Server cuts silently
            ' only in CAST, CONVERT and variable assignment and raises a truncation error when
            ' inserting or updating a column.
            Return If(t.Length > 0 AndAlso s.Length > t.Length, s.Substring(0, t.Length), s)
        End If
        If t.IsDate Then
            Dim d = ToDate(v)
            If d Is Nothing Then Throw Fail(v, t)
            Dim x = d.Value
            If t.Name = "date" Then x = x.Date
            If t.Name = "time" Then x = BaseDate.Add(x.TimeOfDay)
            If t.Name = "smalldatetime" Then x = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0).AddMinutes(If(x.Second >= 30, 1, 0))
            ' Every date type is stored to the millisecond here, while SQL Server's datetime
            ' rounds to .000, .003 or .007 seconds and datetime2 keeps up to 100 nanoseconds.
            Return DateText(x)
        End If
        If t.IsBinary Then Return If(TypeOf v Is Byte(), v, Encoding.UTF8.GetBytes(ToText(v)))
        If t.Name = "uniqueidentifier" Then
            Dim g As Guid
            If Not Guid.TryParse(ToText(v), g) Then Throw New SqlError(8169, "Conversion failed when converting from a character string to uniqueidentifier.")
            Return g.ToString().ToUpperInvariant()
        End If
        If t.Name = "bit" AndAlso TypeOf v Is String Then
            Dim s = CStr(v).Trim().ToLowerInvariant()
            If s = "true" Then Return 1L
            If s = "false" Then Return 0L
        End If
        If TypeOf v Is String AndAlso t.IsNumber AndAlso CStr(v).Length = 23 AndAlso CStr(v)(4) = "-"c AndAlso ToDate(v) IsNot Nothing Then v = (ToDate(v).Value - BaseDate).TotalDays
        Dim n = ToNumber(v)
        If n Is Nothing Then Throw Fail(v, t)
        If t.Name = "bit" Then Return If(CDbl(n) <> 0, 1L, 0L)
        ' Text such as '1.5' is truncated to 1 here, and the range of int, smallint and tinyint is
        ' not checked, while SQL Server fails to convert '1.5' to int and raises an overflow error
        ' for out-of-range values.
        If t.IsInteger Then Return If(TypeOf n Is Long, n, CLng(Math.Truncate(CDbl(n))))
        ' Real stays a full Double here, while SQL Server stores real in 4 bytes with about 7
        ' significant digits.
        If t.Name = "float" OrElse t.Name = "real" Then Return CDbl(n)
        ' Decimal and money round a Double to at most 15 places here, so digits beyond a Double's
        ' precision are lost and precision is never checked, unlike SQL Server's exact decimals of
        ' up to 38 digits.
        Return Math.Round(CDbl(n), Math.Min(t.Scale, 15), MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>A client value in stored form (no SQL type known).</summary>
    Public Function Normal(v As Object) As Object
        Select Case True
            Case IsNull(v) : Return Nothing
            Case TypeOf v Is Long, TypeOf v Is Double, TypeOf v Is String, TypeOf v Is Byte() : Return v
            Case TypeOf v Is Date, TypeOf v Is DateTimeOffset : Return DateText(ToDate(v).Value)
            Case TypeOf v Is Guid : Return v.ToString().ToUpperInvariant()
            Case TypeOf v Is TimeSpan : Return DateText(BaseDate.Add(CType(v, TimeSpan)))
        End Select
        Return ToNumber(v)
    End Function

    ' ---- Comparison like SQL Server's case-insensitive collations (Turkish letters included) ----

    ''' <summary>Folds a string for case-insensitive comparison: upper case, with i/ı/İ/I treated alike.</summary>
    Public Function Fold(s As String) As String
        Dim b As New StringBuilder(s.Length)
        For Each c In s
            Select Case c
                Case "i"c, "ı"c, "İ"c : b.Append("I"c)
                Case Else : b.Append(Char.ToUpperInvariant(c))
            End Select
        Next
        Return b.ToString()
    End Function

    Public Function CompareCI(a As String, b As String) As Integer
        Return Turkish.CompareInfo.Compare(Fold(a.TrimEnd(" "c)), Fold(b.TrimEnd(" "c)), CompareOptions.IgnoreKanaType Or CompareOptions.IgnoreWidth)
    End Function

    Public Function CompareBin(a As String, b As String) As Integer
        Return String.CompareOrdinal(a.TrimEnd(" "c), b.TrimEnd(" "c))
    End Function

    ''' <summary>LIKE as SQL Server matches it: %, _, [set], [^set], case-insensitive.</summary>
    Public Function SqlLike(value As String, pattern As String, Optional esc As Char = ChrW(0)) As Boolean
        Return LikeAt(Fold(value), 0, Fold(pattern), 0, esc)
    End Function

    Private Function LikeAt(v As String, i As Integer, p As String, j As Integer, esc As Char) As Boolean
        While j < p.Length
            Dim c = p(j)
            If c = "%"c Then
                While j < p.Length AndAlso p(j) = "%"c : j += 1 : End While
                If j = p.Length Then Return True
                For k = i To v.Length
                    If LikeAt(v, k, p, j, esc) Then Return True
                Next
                Return False
            End If
            If i >= v.Length Then Return p.Substring(j).Trim("%"c) = ""
            If c = esc AndAlso esc <> ChrW(0) AndAlso j + 1 < p.Length Then
                If v(i) <> p(j + 1) Then Return False
                j += 2
            ElseIf c = "_"c Then
                j += 1
            ElseIf c = "["c AndAlso p.IndexOf("]"c, j + 1) > j + 1 Then
                Dim e = p.IndexOf("]"c, j + 1), s = p.Substring(j + 1, e - j - 1), neg = s.StartsWith("^")
                If neg Then s = s.Substring(1)
                Dim hit = False
                For k = 0 To s.Length - 1
                    If k + 2 < s.Length AndAlso s(k + 1) = "-"c Then
                        hit = hit OrElse (v(i) >= s(k) AndAlso v(i) <= s(k + 2)) : k += 2
                    Else
                        hit = hit OrElse v(i) = s(k)
                    End If
                Next
                If hit = neg Then Return False
                j = e + 1
            Else
                If v(i) <> c Then Return False
                j += 1
            End If
            i += 1
        End While
        Return i = v.Length
    End Function
End Module
