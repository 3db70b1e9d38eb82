' Part of a stand-in for Microsoft SQL Server: the T-SQL built-in functions and collations, registered on
' each SQLite connection under names the translator emits (sqls_...).
Imports System.Text.Json
Imports System.Xml.Linq

Public Module SqlFunctions
    Public Sub Register(c As SqliteConnection)
        c.CreateCollation("SQLS", Function(a As String, b As String) CompareCI(a, b))
        c.CreateCollation("SQLSBIN", Function(a As String, b As String) CompareBin(a, b))
        c.CreateFunction(Of Object, Object, Object)("like", Function(p, v) If(IsNull(p) OrElse IsNull(v), Nothing, CObj(If(SqlLike(ToText(v), ToText(p)), 1L, 0L))), True)
        c.CreateFunction(Of Object, Object, Object, Object)("like", Function(p, v, e) If(IsNull(p) OrElse IsNull(v), Nothing, CObj(If(SqlLike(ToText(v), ToText(p), ToText(e)(0)), 1L, 0L))), True)
        c.CreateFunction(Of Object, Object, Object)("sqls_add", AddressOf Add, True)
        c.CreateFunction(Of Object, Object, Object)("sqls_cast", Function(v, t) ToStore(v, SqlType.Parse(CStr(t))), True)
        c.CreateFunction(Of Object, Object, Object, Object)("sqls_cast", Function(v, t, s) ToStore(v, SqlType.Parse(CStr(t)), SqlType.Parse(CStr(s))), True)
        c.CreateFunction(Of Object, Object, Object, Object)("sqls_convert", AddressOf ConvertStyle, True)
        c.CreateFunction(Of Object, Object)("sqls_len", Function(v) If(IsNull(v), Nothing, CObj(CLng(ToText(v).TrimEnd(" "c).Length))), True)
        c.CreateFunction(Of Object, Object, Object)("sqls_left", Function(v, n) If(IsNull(v) OrElse IsNull(n), Nothing, Left(ToText(v), CInt(ToNumber(n)))), True)
        c.CreateFunction(Of Object, Object, Object)("sqls_right", Function(v, n) If(IsNull(v) OrElse IsNull(n), Nothing, Right(ToText(v), CInt(ToNumber(n)))), True)
        c.CreateFunction(Of Object, Object)("sqls_upper", Function(v) If(IsNull(v), Nothing, ToText(v).ToUpper(Turkish)), True)
        c.CreateFunction(Of Object, Object)("sqls_lower", Function(v) If(IsNull(v), Nothing, ToText(v).ToLower(Turkish)), True)
        c.CreateFunction(Of Object, Object, Object, Object)("sqls_replace", AddressOf Replace, True)
        c.CreateFunction(Of Object, Object, Object)("sqls_replicate", Function(v, n) If(IsNull(v) OrElse IsNull(n) OrElse CDbl(ToNumber(n)) < 0, Nothing, String.Concat(Enumerable.Repeat(ToText(v), CInt(ToNumber(n))))), True)
        c.CreateFunction(Of Object, Object, Object, Object)("sqls_charindex", AddressOf CharIndex, True)
        c.CreateFunction(Of Object, Object, Object)("sqls_datepart", AddressOf DatePart, True)
        c.CreateFunction(Of Object, Object, Object, Object)("sqls_dateadd", AddressOf DateAdd, True)
        c.CreateFunction(Of Object, Object, Object, Object)("sqls_datediff", AddressOf DateDiff, True)
        c.CreateFunction(Of Object)("sqls_getdate", Function() DateText(Date.Now))
        c.CreateFunction(Of Object)("sqls_newid", Function() Guid.NewGuid().ToString().ToUpperInvariant())
        c.CreateFunction(Of Object, Object)("sqls_floor", Function(v) If(IsNull(v), Nothing, Rounded(v, AddressOf Math.Floor)), True)
        c.CreateFunction(Of Object, Object)("sqls_ceiling", Function(v) If(IsNull(v), Nothing, Rounded(v, AddressOf Math.Ceiling)), True)
        c.CreateFunction(Of Object, Object, Object)("sqls_xmlnodes", AddressOf XmlNodes, True)
        ' This stub accepts a separator of any length, whereas STRING_SPLIT in SQL Server requires
        ' a single character.
        c.CreateFunction(Of Object, Object, Object)("sqls_split", Function(v, sep) If(IsNull(v), "[]", JsonSerializer.Serialize(ToText(v).Split(ToText(sep)))), True)
    End Sub

    Private Function Rounded(v As Object, f As Func(Of Double, Double)) As Object
        Dim n = ToNumber(v)
        Return If(TypeOf n Is Long, n, f(CDbl(n)))
    End Function

    ''' <summary>The + operator: two strings concatenate, a date plus a number adds days, otherwise numbers add.</summary>
    Private Function Add(a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        If TypeOf a Is String AndAlso TypeOf b Is String Then Return CStr(a) & CStr(b)
        If IsStoredDate(a) AndAlso Not TypeOf b Is String Then Return DateText(ToDate(a).Value.AddDays(CDbl(ToNumber(b))))
        If IsStoredDate(b) AndAlso Not TypeOf a Is String Then Return DateText(ToDate(b).Value.AddDays(CDbl(ToNumber(a))))
        Dim x = ToNumber(a), y = ToNumber(b)
        If x Is Nothing OrElse y Is Nothing Then Throw New SqlError(245, $"Conversion failed when converting the varchar value '{ToText(If(x Is Nothing, a, b))}' to data type int.")
        If TypeOf x Is Long AndAlso TypeOf y Is Long Then Return CLng(x) + CLng(y)
        Return CDbl(x) + CDbl(y)
    End Function

    Private Function IsStoredDate(v As Object) As Boolean
        Dim s = TryCast(v, String)
        Return s IsNot Nothing AndAlso s.Length = 23 AndAlso s(4) = "-"c AndAlso s(13) = ":"c AndAlso ToDate(s) IsNot Nothing
    End Function

    Private Function Left(s As String, n As Integer) As String
        If n < 0 Then Throw New SqlError(536, "Invalid length parameter passed to the left function.")
        Return If(n >= s.Length, s, s.Substring(0, n))
    End Function

    Private Function Right(s As String, n As Integer) As String
        If n < 0 Then Throw New SqlError(536, "Invalid length parameter passed to the right function.")
        Return If(n >= s.Length, s, s.Substring(s.Length - n))
    End Function

    ''' <summary>REPLACE, matching case-insensitively as SQL Server's default collation does.</summary>
    Private Function Replace(v As Object, a As Object, b As Object) As Object
        If IsNull(v) OrElse IsNull(a) OrElse IsNull(b) Then Return Nothing
        Dim s = ToText(v), f = ToText(a), r = ToText(b)
        If f = "" Then Return s
        Dim fs = Fold(s), ff = Fold(f), sb As New Text.StringBuilder, i = 0
        While True
            Dim k = fs.IndexOf(ff, i, StringComparison.Ordinal)
            If k < 0 Then Exit While
            sb.Append(s, i, k - i).Append(r) : i = k + f.Length
        End While
        Return sb.Append(s.Substring(i)).ToString()
    End Function

    Private Function CharIndex(f As Object, v As Object, start As Object) As Object
        If IsNull(f) OrElse IsNull(v) Then Return Nothing
        Dim st = If(IsNull(start), 1, Math.Max(1, CInt(ToNumber(start))))
        Dim s = Fold(ToText(v))
        If st > s.Length Then Return 0L
        Return CLng(s.IndexOf(Fold(ToText(f)), st - 1, StringComparison.Ordinal) + 1)
    End Function

    Private Function Part(p As Object) As String
        Select Case ToText(p).ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw", "w" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
        End Select
        ' This stub refuses microsecond, nanosecond, iso_week and tzoffset with error 155, though
        ' SQL Server accepts them.
        Throw New SqlError(155, $"'{p}' is not a recognized datepart option.")
    End Function

    Private Function DateOf(v As Object) As Date
        Dim d = ToDate(v)
        If d Is Nothing Then Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        Return d.Value
    End Function

    Private Function DatePart(p As Object, v As Object) As Object
        If IsNull(v) Then Return Nothing
        Dim d = DateOf(v)
        Select Case Part(p)
            Case "year" : Return CLng(d.Year)
            Case "quarter" : Return CLng((d.Month + 2) \ 3)
            Case "month" : Return CLng(d.Month)
            Case "dayofyear" : Return CLng(d.DayOfYear)
            Case "day" : Return CLng(d.Day)
            ' This stub always counts week and weekday with Sunday as the first day, whatever SET
            ' DATEFIRST says, which matches SQL Server only under DATEFIRST 7; in a year starting
            ' on a Sunday, 8 January gives (8 + 0 - 1) \ 7 + 1 = 2.
            Case "week" : Return CLng((d.DayOfYear + CInt(New Date(d.Year, 1, 1).DayOfWeek) - 1) \ 7 + 1)
            Case "weekday" : Return CLng(d.DayOfWeek) + 1
            Case "hour" : Return CLng(d.Hour)
            Case "minute" : Return CLng(d.Minute)
            Case "second" : Return CLng(d.Second)
            Case Else : Return CLng(d.Millisecond)
        End Select
    End Function

    Private Function DateAdd(p As Object, n As Object, v As Object) As Object
        If IsNull(v) OrElse IsNull(n) Then Return Nothing
        Dim d = DateOf(v), k = CDbl(ToNumber(n)), i = CInt(Math.Truncate(k))
        Select Case Part(p)
            Case "year" : d = d.AddYears(i)
            Case "quarter" : d = d.AddMonths(3 * i)
            Case "month" : d = d.AddMonths(i)
            Case "dayofyear", "day", "weekday" : d = d.AddDays(i)
            Case "week" : d = d.AddDays(7 * i)
            Case "hour" : d = d.AddHours(i)
            Case "minute" : d = d.AddMinutes(i)
            Case "second" : d = d.AddSeconds(i)
            Case Else : d = d.AddMilliseconds(i)
        End Select
        Return DateText(d)
    End Function

    Private Function DateDiff(p As Object, a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        Dim x = DateOf(a), y = DateOf(b)
        Select Case Part(p)
            Case "year" : Return CLng(y.Year - x.Year)
            Case "quarter" : Return CLng((y.Year - x.Year) * 4 + (y.Month - 1) \ 3 - (x.Month - 1) \ 3)
            Case "month" : Return CLng((y.Year - x.Year) * 12 + y.Month - x.Month)
            Case "dayofyear", "day", "weekday" : Return CLng((y.Date - x.Date).TotalDays)
            Case "week" : Return CLng((y.Date.AddDays(-CInt(y.DayOfWeek)) - x.Date.AddDays(-CInt(x.DayOfWeek))).TotalDays / 7)
            Case "hour" : Return CLng((Trunc(y, TimeSpan.TicksPerHour) - Trunc(x, TimeSpan.TicksPerHour)) / TimeSpan.TicksPerHour)
            Case "minute" : Return CLng((Trunc(y, TimeSpan.TicksPerMinute) - Trunc(x, TimeSpan.TicksPerMinute)) / TimeSpan.TicksPerMinute)
            Case "second" : Return CLng((Trunc(y, TimeSpan.TicksPerSecond) - Trunc(x, TimeSpan.TicksPerSecond)) / TimeSpan.TicksPerSecond)
            Case Else : Return CLng((y - x).TotalMilliseconds)
        End Select
    End Function

    Private Function Trunc(d As Date, unit As Long) As Long
        Return d.Ticks - d.Ticks Mod unit
    End Function

    ''' <summary>CONVERT(type, value, style) with the date styles in common use.</summary>
    Private Function ConvertStyle(v As Object, t As Object, style As Object) As Object
        Dim tt = SqlType.Parse(CStr(t))
        If IsNull(v) OrElse IsNull(style) OrElse Not tt.IsText Then Return ToStore(v, tt)
        Dim d = ToDate(v)
        If d Is Nothing OrElse Not (TypeOf v Is String AndAlso CStr(v).Length = 23) Then Return ToStore(v, tt)
        Dim f As String
        Select Case CInt(ToNumber(style))
            Case 101 : f = "MM/dd/yyyy"
            Case 103 : f = "dd/MM/yyyy"
            Case 104 : f = "dd.MM.yyyy"
            Case 108 : f = "HH:mm:ss"
            Case 112 : f = "yyyyMMdd"
            Case 23 : f = "yyyy-MM-dd"
            Case 120, 20 : f = "yyyy-MM-dd HH:mm:ss"
            ' This stub gives any other style number, 0 and 100 included, the DateFormat layout,
            ' whereas SQL Server has its own layout for each valid style and raises an error for
            ' an unknown one.
            Case Else : f = DateFormat
        End Select
        Return ToStore(d.Value.ToString(f, Inv), tt)
    End Function

    ''' <summary>The texts of the nodes an xml .nodes('/x') call yields, as a JSON array for json_each.</summary>
    Private Function XmlNodes(x As Object, path As Object) As Object
        If IsNull(x) Then Return "[]"
        Dim name = ToText(path).TrimStart("/"c)
        ' This stub matches only top-level elements of the given name in the fragment and keeps
        ' only their text, whereas SQL Server's nodes() evaluates a full XQuery path and yields
        ' XML nodes.
        Dim root = XElement.Parse("<r>" & ToText(x) & "</r>", LoadOptions.PreserveWhitespace)
        Return JsonSerializer.Serialize(root.Elements(name).Select(Function(e) e.Value).ToArray())
    End Function
End Module
