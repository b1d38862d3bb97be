' Stand-in for Microsoft SQL Server: the T-SQL built-in functions that SQLite lacks, with T-SQL's meaning.
' A datetime is kept as text "yyyy-MM-dd HH:mm:ss.fff", so it sorts and compares as SQL Server's does.
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Public Module Funcs
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public ReadOnly Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "len", "datalength", "left", "right", "substring", "charindex", "patindex", "dateadd", "datediff", "datepart", "datename",
        "year", "month", "day", "getdate", "getutcdate", "sysdatetime", "convert", "cast", "str", "space", "replicate",
        "isnumeric", "isdate", "floor", "ceiling", "power", "square", "sqrt", "sign", "round", "reverse", "stuff",
        "ascii", "unicode", "nchar", "newid", "db_name", "serverproperty", "user_name", "suser_sname", "host_name",
        "eomonth", "concat", "ltrim", "rtrim", "upper", "lower", "log", "log10", "exp", "pi", "rand", "datefromparts", "quotename"}

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse TypeOf v Is DBNull
    End Function

    Public Function Canon(d As Date) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    Public Function IsNumber(v As Object) As Boolean
        Return TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Single OrElse TypeOf v Is Boolean
    End Function

    Public Function ToDouble(v As Object) As Double
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
            If Column.IsCanonicalDate(s) Then Return (ToDate(s) - New Date(1900, 1, 1)).TotalDays
            If s = "" Then Return 0
            Throw New SqlError(8114, "Error converting data type varchar to numeric: '" & s & "'.")
        End If
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is Date Then Return (CDate(v) - New Date(1900, 1, 1)).TotalDays
        Return Convert.ToDouble(v, Inv)
    End Function

    Public Function ToDecimal(v As Object) As Decimal
        If TypeOf v Is Double Then Return CDec(Math.Round(CDbl(v), 10))
        If TypeOf v Is String Then
            Dim d As Decimal
            If Decimal.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, d) Then Return d
        End If
        Return CDec(ToDouble(v))
    End Function

    ''' A value as the integer T-SQL makes of it (a whole-number string, a truncated float).
    Public Function ToLong(v As Object) As Long
        If TypeOf v Is Long Then Return CLng(v)
        If TypeOf v Is String Then
            Dim l As Long
            If Long.TryParse(CStr(v).Trim(), NumberStyles.Integer, Inv, l) Then Return l
            Dim s = CStr(v).Trim()
            If Not Column.IsCanonicalDate(s) Then
                Dim d As Double
                If Not Double.TryParse(s, NumberStyles.Float, Inv, d) Then Throw New SqlError(245, "Conversion failed when converting the varchar value '" & s & "' to data type int.")
            End If
        End If
        Return CLng(Math.Truncate(ToDouble(v)))
    End Function

    Public Function ToDate(v As Object) As Date
        Return ToDate(v, 0)
    End Function

    ''' A value as a datetime: text read in the order its style gives (by default the session's DATEFORMAT, or ISO year first), a number as days from 1900-01-01.
    Public Function ToDate(v As Object, style As Integer) As Date
        If TypeOf v Is Date Then Return CDate(v)
        If IsNumber(v) Then Return New Date(1900, 1, 1).AddDays(ToDouble(v))
        Dim s = Convert.ToString(v, Inv).Trim()
        Dim r As Date
        If TryParseDate(s, style, r) Then Return r
        Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
    End Function

    Private ReadOnly MonthNames As String() = {"jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec"}

    Public Function TryParseDate(s As String, style As Integer, ByRef result As Date) As Boolean
        If s = "" Then result = New Date(1900, 1, 1) : Return True
        If Column.IsCanonicalDate(s) AndAlso Date.TryParseExact(s, "yyyy-MM-dd HH:mm:ss.fff", Inv, DateTimeStyles.None, result) Then Return True
        ' Split the date from the time.
        Dim datePart = s, timePart = ""
        Dim t = s.IndexOfAny({" "c, "T"c})
        If s.Length = 8 AndAlso s.All(AddressOf Char.IsDigit) Then
            datePart = s.Substring(0, 4) & "-" & s.Substring(4, 2) & "-" & s.Substring(6, 2) : style = 102
        ElseIf t > 0 AndAlso s.IndexOf(":"c) > t Then
            datePart = s.Substring(0, t).Trim() : timePart = s.Substring(t + 1).Trim()
        ElseIf s.IndexOf(":"c) > 0 AndAlso s.IndexOfAny({"-"c, "/"c, "."c}) < 0 Then
            datePart = "1900-01-01" : timePart = s
        End If
        If datePart.Length = 8 AndAlso datePart.All(AddressOf Char.IsDigit) Then datePart = datePart.Substring(0, 4) & "-" & datePart.Substring(4, 2) & "-" & datePart.Substring(6, 2)
        Dim parts = datePart.Split({"-"c, "/"c, "."c, " "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length <> 3 Then Return False
        Dim y, m, d As Integer
        Dim mi = Array.IndexOf(MonthNames, parts(0).ToLowerInvariant().Substring(0, Math.Min(3, parts(0).Length)))
        If mi >= 0 Then
            m = mi + 1 : d = CInt(Val(parts(1))) : y = CInt(Val(parts(2)))
        ElseIf parts(0).Length = 4 Then
            y = CInt(Val(parts(0))) : m = CInt(Val(parts(1))) : d = CInt(Val(parts(2)))
        Else
            ' The default style reads the parts in the session's DATEFORMAT order (dmy, as an Italian login's).
            Dim order = If(style = 0, If(Session.Current IsNot Nothing, Session.Current.DateFormat, "dmy"), If({103, 104, 105, 3, 4, 5}.Contains(style), "dmy", "mdy"))
            d = CInt(Val(parts(order.IndexOf("d"c)))) : m = CInt(Val(parts(order.IndexOf("m"c)))) : y = CInt(Val(parts(order.IndexOf("y"c))))
            If parts(order.IndexOf("y"c)).Length <= 2 Then y += If(y < 50, 2000, 1900)
        End If
        If y < 1 OrElse y > 9999 OrElse m < 1 OrElse m > 12 OrElse d < 1 OrElse d > Date.DaysInMonth(y, m) Then Return False
        result = New Date(y, m, d)
        If timePart <> "" Then
            Dim pm = timePart.EndsWith("PM", StringComparison.OrdinalIgnoreCase)
            Dim am = timePart.EndsWith("AM", StringComparison.OrdinalIgnoreCase)
            If pm OrElse am Then timePart = timePart.Substring(0, timePart.Length - 2).Trim()
            Dim tp = timePart.Split(":"c)
            Dim h = CInt(Val(tp(0)))
            If pm AndAlso h < 12 Then h += 12
            If am AndAlso h = 12 Then h = 0
            Dim mm = If(tp.Length > 1, CInt(Val(tp(1))), 0)
            Dim sec = If(tp.Length > 2, Double.Parse(tp(2).Replace(",", "."), Inv), 0)
            result = result.AddHours(h).AddMinutes(mm).AddSeconds(Math.Round(sec, 3))
        End If
        Return True
    End Function

    ''' CONVERT(type, value, style) and CAST(value AS type).
    Public Function ConvertTo(typeName As String, v As Object, style As Integer) As Object
        If IsNull(v) Then Return DBNull.Value
        Dim col = Column.FromDecl("", typeName)
        If col Is Nothing Then Throw New SqlError(243, "Type " & typeName & " is not a defined system type.")
        Dim isDate = TypeOf v Is String AndAlso Column.IsCanonicalDate(CStr(v))
        Select Case col.Kind
            Case ColKind.Int
                If isDate Then Return CLng(Math.Floor(ToDouble(v)))
                Return ToLong(v)
            Case ColKind.Bit
                If TypeOf v Is String AndAlso (CStr(v).Equals("true", StringComparison.OrdinalIgnoreCase)) Then Return 1L
                If TypeOf v Is String AndAlso (CStr(v).Equals("false", StringComparison.OrdinalIgnoreCase)) Then Return 0L
                Return If(ToDouble(v) <> 0, 1L, 0L)
            Case ColKind.Float
                Return ToDouble(v)
            Case ColKind.Money
                Return CDbl(Math.Round(ToDecimal(v), 4, MidpointRounding.AwayFromZero))
            Case ColKind.Dec
                Return CDbl(Math.Round(ToDecimal(v), col.Scale, MidpointRounding.AwayFromZero))
            Case ColKind.DateTime
                Dim d = ToDate(v, style)
                If typeName.ToLowerInvariant().Trim("["c, "]"c, " "c) = "date" Then d = d.Date
                Return Canon(d)
            Case ColKind.Text
                Dim s As String
                If isDate Then
                    s = FormatDate(ToDate(v), style)
                ElseIf TypeOf v Is Double Then
                    s = FormatFloat(CDbl(v))
                Else
                    s = ResultSet.AsText(v)
                End If
                Dim n = col.Size
                If n = 1 AndAlso Not typeName.Contains("(") Then n = 30
                If n > 0 AndAlso s.Length > n Then s = s.Substring(0, n)
                If n > 0 AndAlso typeName.ToLowerInvariant().TrimStart("["c, "n"c).StartsWith("char") Then s = s.PadRight(n)
                Return s
            Case ColKind.Binary
                If TypeOf v Is Byte() Then Return v
                Return Encoding.Default.GetBytes(ResultSet.AsText(v))
            Case Else
                Return ResultSet.AsText(v)
        End Select
    End Function

    ''' A float as T-SQL writes it in a string (up to six significant digits).
    Private Function FormatFloat(d As Double) As String
        If d = Math.Floor(d) AndAlso Math.Abs(d) < 1000000.0 Then Return d.ToString("0", Inv)
        Return d.ToString("G6", Inv)
    End Function

    Public Function FormatDate(d As Date, style As Integer) As String
        Select Case style
            Case 1 : Return d.ToString("MM/dd/yy", Inv)
            Case 101 : Return d.ToString("MM/dd/yyyy", Inv)
            Case 2 : Return d.ToString("yy.MM.dd", Inv)
            Case 102 : Return d.ToString("yyyy.MM.dd", Inv)
            Case 3 : Return d.ToString("dd/MM/yy", Inv)
            Case 103 : Return d.ToString("dd/MM/yyyy", Inv)
            Case 4 : Return d.ToString("dd.MM.yy", Inv)
            Case 104 : Return d.ToString("dd.MM.yyyy", Inv)
            Case 5 : Return d.ToString("dd-MM-yy", Inv)
            Case 105 : Return d.ToString("dd-MM-yyyy", Inv)
            Case 106 : Return d.ToString("dd MMM yyyy", Inv)
            Case 108, 8 : Return d.ToString("HH:mm:ss", Inv)
            Case 110 : Return d.ToString("MM-dd-yyyy", Inv)
            Case 111 : Return d.ToString("yyyy/MM/dd", Inv)
            Case 112 : Return d.ToString("yyyyMMdd", Inv)
            Case 12 : Return d.ToString("yyMMdd", Inv)
            Case 120, 20 : Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Case 121, 21, 23 : Return If(style = 23, d.ToString("yyyy-MM-dd", Inv), Canon(d))
            Case 126 : Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
            ' Every style not listed above falls back to the style 0 form 'mon dd yyyy hh:miAM'.
            ' This includes styles SQL Server formats differently, such as 107 or 113, and numbers
            ' it rejects as invalid styles.
            Case Else
                Return d.ToString("MMM ", Inv) & d.Day.ToString().PadLeft(2) & d.ToString(" yyyy ", Inv) & d.ToString("h:mmtt", Inv).PadLeft(7)
        End Select
    End Function

    Private Function DatePartName(p As Object) As String
        Select Case CStr(p).ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
        End Select
        Throw New SqlError(155, "'" & CStr(p) & "' is not a recognized datepart option.")
    End Function

    Private Function DatePart(p As String, d As Date) As Long
        Select Case p
            Case "year" : Return d.Year
            Case "quarter" : Return (d.Month + 2) \ 3
            Case "month" : Return d.Month
            Case "dayofyear" : Return d.DayOfYear
            Case "day" : Return d.Day
            Case "week" : Return (d.DayOfYear + CInt(New Date(d.Year, 1, 1).DayOfWeek) - 1) \ 7 + 1
            ' Weekday is always counted with Sunday as 1, unlike SQL Server, where
            ' DATEPART(weekday) follows the session's SET DATEFIRST (and so the login language).
            Case "weekday" : Return CInt(d.DayOfWeek) + 1
            Case "hour" : Return d.Hour
            Case "minute" : Return d.Minute
            Case "second" : Return d.Second
            Case Else : Return d.Millisecond
        End Select
    End Function

    Private Function DateAdd(p As String, n As Double, d As Date) As Date
        Select Case p
            Case "year" : Return d.AddYears(CInt(Math.Truncate(n)))
            Case "quarter" : Return d.AddMonths(3 * CInt(Math.Truncate(n)))
            Case "month" : Return d.AddMonths(CInt(Math.Truncate(n)))
            Case "day", "dayofyear", "weekday" : Return d.AddDays(Math.Truncate(n))
            Case "week" : Return d.AddDays(7 * Math.Truncate(n))
            Case "hour" : Return d.AddHours(Math.Truncate(n))
            Case "minute" : Return d.AddMinutes(Math.Truncate(n))
            Case "second" : Return d.AddSeconds(Math.Truncate(n))
            Case Else : Return d.AddMilliseconds(Math.Truncate(n))
        End Select
    End Function

    ''' DATEDIFF counts the boundaries of the part crossed between the two dates.
    Private Function DateDiff(p As String, a As Date, b As Date) As Long
        Select Case p
            Case "year" : Return b.Year - a.Year
            Case "quarter" : Return (b.Year * 4 + (b.Month - 1) \ 3) - (a.Year * 4 + (a.Month - 1) \ 3)
            Case "month" : Return (b.Year * 12 + b.Month) - (a.Year * 12 + a.Month)
            Case "day", "dayofyear", "weekday" : Return CLng((b.Date - a.Date).TotalDays)
            Case "week" : Return CLng((b.Date.AddDays(-CInt(b.DayOfWeek)) - a.Date.AddDays(-CInt(a.DayOfWeek))).TotalDays) \ 7
            Case "hour" : Return CLng(Math.Floor((b - a.Date).TotalHours) - Math.Floor((a - a.Date).TotalHours))
            Case "minute" : Return CLng(Math.Floor((b - a.Date).TotalMinutes) - Math.Floor((a - a.Date).TotalMinutes))
            Case "second" : Return CLng(Math.Floor((b - a.Date).TotalSeconds) - Math.Floor((a - a.Date).TotalSeconds))
            Case Else : Return CLng((b - a).TotalMilliseconds)
        End Select
    End Function

    Private Function S(v As Object) As String
        Return If(TypeOf v Is Double, FormatFloat(CDbl(v)), ResultSet.AsText(v))
    End Function

    ''' The T-SQL function name(args) on SQLite values.
    Public Function Invoke(name As String, a As Object()) As Object
        Dim n = name.ToLowerInvariant()
        Select Case n
            Case "getdate", "sysdatetime" : Return Canon(Date.Now)
            Case "getutcdate" : Return Canon(Date.UtcNow)
            Case "newid" : Return Guid.NewGuid().ToString().ToUpperInvariant()
            ' DB_NAME ignores any database id argument and always gives the session's current
            ' database, unlike SQL Server, which returns the name of the database whose id is
            ' passed.
            Case "db_name" : Return Session.Current.Database
            ' SERVERPROPERTY here answers only 'ProductVersion', with a fixed string, and gives
            ' NULL for every other property, unlike SQL Server, which reports many properties with
            ' the server's real values.
            Case "serverproperty" : Return If(CStr(a(0)).ToLowerInvariant() = "productversion", "15.0.2000.5", DBNull.Value)
            ' Both functions return the fixed name 'dbo' in this stub, unlike SQL Server, which
            ' returns the current database user and login names.
            Case "user_name", "suser_sname" : Return "dbo"
            Case "host_name" : Return Environment.MachineName
            Case "pi" : Return Math.PI
            ' RAND ignores a seed argument, so RAND(seed) does not repeat its value as it does in
            ' SQL Server, where the same seed gives the same number.
            Case "rand" : Return New Random().NextDouble()
            Case "concat"
                Dim sb As New StringBuilder
                For Each x In a
                    If Not IsNull(x) Then sb.Append(S(x))
                Next
                Return sb.ToString()
            Case "convert"
                Return ConvertTo(CStr(a(0)), a(1), If(a.Length > 2 AndAlso Not IsNull(a(2)), CInt(ToLong(a(2))), 0))
            Case "cast"
                Return ConvertTo(CStr(a(1)), a(0), 0)
            Case "isnumeric"
                If IsNull(a(0)) Then Return 0L
                Dim d As Double
                ' Only text that Double.TryParse accepts counts as numeric here, unlike SQL
                ' Server, where ISNUMERIC also returns 1 for currency symbols and lone signs or
                ' points, such as '$' or '.'.
                Return If(IsNumber(a(0)) OrElse Double.TryParse(S(a(0)).Trim(), NumberStyles.Float, Inv, d), 1L, 0L)
            Case "isdate"
                Dim d As Date
                ' An empty string parses here as 1900-01-01, so ISDATE('') gives 1, unlike SQL
                ' Server, where ISDATE('') returns 0.
                Return If(Not IsNull(a(0)) AndAlso TryParseDate(S(a(0)).Trim(), 0, d), 1L, 0L)
            Case "datediff"
                If IsNull(a(1)) OrElse IsNull(a(2)) Then Return DBNull.Value
                Return DateDiff(DatePartName(a(0)), ToDate(a(1)), ToDate(a(2)))
            Case "dateadd"
                If IsNull(a(1)) OrElse IsNull(a(2)) Then Return DBNull.Value
                Return Canon(DateAdd(DatePartName(a(0)), ToDouble(a(1)), ToDate(a(2))))
            Case "datefromparts"
                Return Canon(New Date(CInt(ToLong(a(0))), CInt(ToLong(a(1))), CInt(ToLong(a(2)))))
        End Select
        If a.Length > 0 AndAlso IsNull(a(0)) AndAlso n <> "replicate" Then Return DBNull.Value
        Select Case n
            Case "len" : Return CLng(S(a(0)).TrimEnd(" "c).Length)
            ' A string's length is counted in characters, unlike SQL Server, which gives bytes
            ' (twice the character count for nvarchar).
            Case "datalength" : Return CLng(If(TypeOf a(0) Is Byte(), DirectCast(a(0), Byte()).Length, S(a(0)).Length))
            Case "left"
                Dim s0 = S(a(0)) : Dim k = CInt(ToLong(a(1)))
                If k < 0 Then Throw New SqlError(536, "Invalid length parameter passed to the left function.")
                Return s0.Substring(0, Math.Min(k, s0.Length))
            Case "right"
                Dim s0 = S(a(0)) : Dim k = CInt(ToLong(a(1)))
                If k < 0 Then Throw New SqlError(536, "Invalid length parameter passed to the right function.")
                Return s0.Substring(s0.Length - Math.Min(k, s0.Length))
            Case "substring"
                Dim s0 = S(a(0)) : Dim st = CInt(ToLong(a(1))) : Dim k = CInt(ToLong(a(2)))
                If k < 0 Then Throw New SqlError(537, "Invalid length parameter passed to the substring function.")
                Dim e = Math.Min(s0.Length, st + k - 1)
                st = Math.Max(st, 1)
                Return If(e >= st, s0.Substring(st - 1, e - st + 1), "")
            Case "charindex"
                If IsNull(a(1)) Then Return DBNull.Value
                Dim st = If(a.Length > 2, Math.Max(1, CInt(ToLong(a(2)))), 1)
                Dim s1 = S(a(1))
                If st > s1.Length Then Return 0L
                Return CLng(s1.IndexOf(S(a(0)), st - 1, StringComparison.OrdinalIgnoreCase) + 1)
            Case "patindex"
                Dim pat = S(a(0))
                Dim rx = "^" & Text.RegularExpressions.Regex.Escape(pat).Replace("%", ".*").Replace("_", ".").Replace("\[", "[") & "$"
                Dim s1 = S(a(1))
                For i = 0 To s1.Length - 1
                    If Text.RegularExpressions.Regex.IsMatch(s1.Substring(i), rx.Replace("^.*", "^"), Text.RegularExpressions.RegexOptions.IgnoreCase) AndAlso Text.RegularExpressions.Regex.IsMatch(s1, rx, Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return CLng(i + 1)
                Next
                Return 0L
            Case "datepart" : Return DatePart(DatePartName(a(0)), ToDate(a(1)))
            Case "datename"
                Dim p = DatePartName(a(0)) : Dim d = ToDate(a(1))
                ' Month and weekday names are always in English here, unlike SQL Server, where
                ' DATENAME uses the session's language.
                If p = "month" Then Return d.ToString("MMMM", Inv)
                If p = "weekday" Then Return d.ToString("dddd", Inv)
                Return DatePart(p, d).ToString()
            Case "year" : Return CLng(ToDate(a(0)).Year)
            Case "month" : Return CLng(ToDate(a(0)).Month)
            Case "day" : Return CLng(ToDate(a(0)).Day)
            Case "eomonth"
                Dim d = ToDate(a(0))
                If a.Length > 1 Then d = d.AddMonths(CInt(ToLong(a(1))))
                Return Canon(New Date(d.Year, d.Month, Date.DaysInMonth(d.Year, d.Month)))
            Case "str"
                Dim width = If(a.Length > 1, CInt(ToLong(a(1))), 10)
                Dim dec = If(a.Length > 2, CInt(ToLong(a(2))), 0)
                Dim r = Math.Round(ToDouble(a(0)), dec, MidpointRounding.AwayFromZero).ToString("F" & dec, Inv)
                Return If(r.Length > width, New String("*"c, width), r.PadLeft(width))
            Case "space" : Return New String(" "c, Math.Max(0, CInt(ToLong(a(0)))))
            Case "replicate"
                If IsNull(a(0)) OrElse IsNull(a(1)) Then Return DBNull.Value
                Return New StringBuilder().Insert(0, S(a(0)), Math.Max(0, CInt(ToLong(a(1))))).ToString()
            Case "reverse" : Return New String(S(a(0)).Reverse().ToArray())
            Case "stuff"
                Dim s0 = S(a(0)) : Dim st = CInt(ToLong(a(1))) - 1 : Dim k = CInt(ToLong(a(2)))
                ' A start one past the end is accepted here, so STUFF('abc', 4, 0, 'x') gives
                ' 'abcx', unlike SQL Server, which returns NULL when the start is larger than the
                ' string's length.
                If st < 0 OrElse st > s0.Length Then Return DBNull.Value
                Return s0.Remove(st, Math.Min(k, s0.Length - st)).Insert(st, If(IsNull(a(3)), "", S(a(3))))
            Case "ltrim" : Return S(a(0)).TrimStart(" "c)
            Case "rtrim" : Return S(a(0)).TrimEnd(" "c)
            Case "upper" : Return S(a(0)).ToUpperInvariant()
            Case "lower" : Return S(a(0)).ToLowerInvariant()
            Case "quotename" : Return "[" & S(a(0)).Replace("]", "]]") & "]"
            Case "ascii", "unicode" : Dim s0 = S(a(0)) : Return If(s0 = "", CObj(DBNull.Value), CLng(AscW(s0(0))))
            Case "nchar" : Return ChrW(CInt(ToLong(a(0)))).ToString()
            Case "floor" : Return Typed(a(0), Math.Floor(ToDouble(a(0))))
            Case "ceiling" : Return Typed(a(0), Math.Ceiling(ToDouble(a(0))))
            Case "sign" : Return Typed(a(0), Math.Sign(ToDouble(a(0))))
            Case "power" : Return Typed(a(0), Math.Pow(ToDouble(a(0)), ToDouble(a(1))))
            Case "square" : Return ToDouble(a(0)) ^ 2
            ' A negative argument gives NaN here, unlike SQL Server, which raises an invalid
            ' floating point operation error.
            Case "sqrt" : Return Math.Sqrt(ToDouble(a(0)))
            ' LOG ignores a second base argument and always takes the natural log, unlike SQL
            ' Server's LOG(x, base). Zero or a negative value gives an infinity or NaN rather than
            ' SQL Server's invalid floating point operation error.
            Case "log" : Return Math.Log(ToDouble(a(0)))
            Case "log10" : Return Math.Log10(ToDouble(a(0)))
            Case "exp" : Return Math.Exp(ToDouble(a(0)))
            Case "round"
                Dim digits = If(a.Length > 1, CInt(ToLong(a(1))), 0)
                Dim truncate = a.Length > 2 AndAlso Not IsNull(a(2)) AndAlso ToDouble(a(2)) <> 0
                Dim m = ToDecimal(a(0))
                Dim f = CDec(10 ^ Math.Abs(digits))
                Dim r As Decimal
                If digits >= 0 Then
                    r = If(truncate, Decimal.Truncate(m * f) / f, Math.Round(m, Math.Min(digits, 28), MidpointRounding.AwayFromZero))
                Else
                    r = If(truncate, Decimal.Truncate(m / f) * f, Math.Round(m / f, MidpointRounding.AwayFromZero) * f)
                End If
                Return Typed(a(0), CDbl(r))
        End Select
        Throw New SqlError(195, "'" & name & "' is not a recognized built-in function name.")
    End Function

    ''' A result that keeps an integer argument's type.
    Private Function Typed(arg As Object, d As Double) As Object
        If TypeOf arg Is Long Then Return CLng(d)
        Return d
    End Function

    ''' a + b with T-SQL's meaning: two strings join, a datetime plus a number moves by days, else numbers add.
    Public Function Add(a As Object, b As Object, minus As Boolean) As Object
        If IsNull(a) OrElse IsNull(b) Then Return DBNull.Value
        Dim sa = TypeOf a Is String, sb = TypeOf b Is String
        If sa AndAlso sb AndAlso Not minus Then Return CStr(a) & CStr(b)
        If sa AndAlso Column.IsCanonicalDate(CStr(a)) AndAlso Not sb Then Return Canon(ToDate(a).AddDays(If(minus, -1, 1) * ToDouble(b)))
        If sb AndAlso Column.IsCanonicalDate(CStr(b)) AndAlso Not sa AndAlso Not minus Then Return Canon(ToDate(b).AddDays(ToDouble(a)))
        If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return If(minus, CLng(a) - CLng(b), CLng(a) + CLng(b))
        If sa AndAlso TypeOf b Is Long Then Return If(minus, ToLong(a) - CLng(b), ToLong(a) + CLng(b))
        If sb AndAlso TypeOf a Is Long Then Return If(minus, CLng(a) - ToLong(b), CLng(a) + ToLong(b))
        Return Exact(If(minus, ToDouble(a) - ToDouble(b), ToDouble(a) + ToDouble(b)))
    End Function

    ''' Money and decimal columns are kept as floating point: sums and differences are rounded to
    ''' 10 decimals so that they come out exact, as SQL Server's decimal arithmetic does.
    Public Function Exact(d As Double) As Double
        If Double.IsNaN(d) OrElse Double.IsInfinity(d) OrElse Math.Abs(d) >= 10000000000.0 Then Return d
        Return Math.Round(d, 10)
    End Function
End Module

<SqliteFunction(Name:="tsql", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class TsqlFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Dim a(args.Length - 2) As Object
        Array.Copy(args, 1, a, 0, a.Length)
        Return Guard(Function() Funcs.Invoke(CStr(args(0)), a))
    End Function

    ''' An error must not cross SQLite's native frames: it is kept and raised after the statement.
    Public Shared Function Guard(f As Func(Of Object)) As Object
        Try
            Return f()
        Catch ex As Exception
            If Session.PendingError Is Nothing Then Session.PendingError = ex
            Return DBNull.Value
        End Try
    End Function
End Class

<SqliteFunction(Name:="tsql_add", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class TsqlAdd
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TsqlFunction.Guard(Function() Funcs.Add(args(0), args(1), False))
    End Function
End Class

<SqliteFunction(Name:="tsql_sub", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class TsqlSub
    Inherits SqliteFunction
    Public Overrides Function Invoke(args() As Object) As Object
        Return TsqlFunction.Guard(Function() Funcs.Add(args(0), args(1), True))
    End Function
End Class

''' SUM with T-SQL's exact decimal arithmetic (see Funcs.Exact).
<SqliteFunction(Name:="sum", Arguments:=1, FuncType:=FunctionType.Aggregate)>
Public Class TsqlSum
    Inherits SqliteFunction
    Private Class Total
        Public Ints As Long
        Public Dec As Decimal
        Public AnyFloat, Any As Boolean
    End Class
    Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
        If contextData Is Nothing Then contextData = New Total
        Dim t = DirectCast(contextData, Total)
        Dim v = args(0)
        If Funcs.IsNull(v) Then Return
        t.Any = True
        Try
            If TypeOf v Is Long Then
                t.Ints += CLng(v)
            Else
                t.AnyFloat = True
                t.Dec += Funcs.ToDecimal(v)
            End If
        Catch ex As Exception
            If Session.PendingError Is Nothing Then Session.PendingError = ex
        End Try
    End Sub
    Public Overrides Function Final(contextData As Object) As Object
        Dim t = TryCast(contextData, Total)
        If t Is Nothing OrElse Not t.Any Then Return DBNull.Value
        If Not t.AnyFloat Then Return t.Ints
        Return CDbl(t.Dec + t.Ints)
    End Function
End Class
