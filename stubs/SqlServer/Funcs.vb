' Stand-in for SQL Server for this project: T-SQL built-in functions, conversions, LIKE and the
' case-insensitive, trailing-space-insensitive collations, registered as SQLite functions.
Public Module Fn
   ReadOnly Rnd As New Random()

   ' ---------- collations (SQL_Latin1_General_CP1_CI_AS and friends)
   ReadOnly Latin As String = "AAAAAAACEEEEIIIIDNOOOOOxOUUUUYTsAAAAAAACEEEEIIIIDNOOOOO/OUUUUYTY"
   Function FoldC(c As Char) As Char
      Dim i = AscW(c)
      If i < 128 Then Return If(c >= "a"c AndAlso c <= "z"c, ChrW(i - 32), c)
      If i >= &HC0 AndAlso i <= &HFF Then Return Latin(i - &HC0)
      Return Char.ToUpperInvariant(c)
   End Function
   Public Function Fold(s As String) As String
      Dim cs = s.ToCharArray()
      For i = 0 To cs.Length - 1 : cs(i) = FoldC(cs(i)) : Next
      Return New String(cs)
   End Function
   Public Function CmpStr(a As String, b As String, mode As Integer) As Integer
      Dim la = a.Length, lb = b.Length
      While la > 0 AndAlso a(la - 1) = " "c : la -= 1 : End While
      While lb > 0 AndAlso b(lb - 1) = " "c : lb -= 1 : End While
      Dim n = Math.Min(la, lb)
      ' Mode 2 (TSQLCS) compares raw UTF-16 codes, so 'B' sorts before 'a'. SQL Server's
      ' Latin1_General_CS_AS orders alphabetically and puts 'a' before 'B', so ORDER BY results
      ' differ here for mixed-case data.
      If mode = 2 Then
         For i = 0 To n - 1
            If a(i) <> b(i) Then Return If(a(i) < b(i), -1, 1)
         Next
         Return la.CompareTo(lb)
      End If
      For i = 0 To n - 1
         Dim x = FoldC(a(i)), y = FoldC(b(i))
         If x <> y Then Return If(x < y, -1, 1)
      Next
      If la <> lb Then Return la.CompareTo(lb)
      If mode = 1 Then Return 0
      For i = 0 To n - 1
         Dim x = Char.ToUpperInvariant(a(i)), y = Char.ToUpperInvariant(b(i))
         If x <> y Then Return If(x < y, -1, 1)
      Next
      Return 0
   End Function

   ' ---------- LIKE with T-SQL wildcards
   ReadOnly LikeCache As New Concurrent.ConcurrentDictionary(Of String, Regex)
   Function LikeRx(p As String, esc As String, ai As Boolean) As Regex
      Dim key = p & ChrW(1) & esc & ChrW(1) & ai
      Dim r As Regex = Nothing
      If LikeCache.TryGetValue(key, r) Then Return r
      Dim sb As New StringBuilder("^")
      Dim i = 0
      While i < p.Length
         Dim c = p(i)
         If esc IsNot Nothing AndAlso esc.Length > 0 AndAlso c = esc(0) AndAlso i + 1 < p.Length Then
            sb.Append(Regex.Escape(p(i + 1))) : i += 2 : Continue While
         End If
         Select Case c
            Case "%"c : sb.Append(".*")
            Case "_"c : sb.Append(".")
            Case "["c
               Dim j = p.IndexOf("]"c, i + 1)
               If j < 0 Then
                  sb.Append("\[")
               Else
                  Dim body = p.Substring(i + 1, j - i - 1)
                  Dim neg = body.StartsWith("^")
                  If neg Then body = body.Substring(1)
                  sb.Append("[" & If(neg, "^", "") & body.Replace("\", "\\").Replace("[", "\[") & "]")
                  i = j
               End If
            Case Else : sb.Append(Regex.Escape(c))
         End Select
         i += 1
      End While
      sb.Append("$")
      ' IgnoreCase is set for every pattern, so LIKE ignores case even under the case-sensitive
      ' TSQLCS collation. For example, 'abc' LIKE 'A%' gives 1 here, while SQL Server with
      ' Latin1_General_CS_AS finds no match.
      r = New Regex(If(ai, Fold(sb.ToString()), sb.ToString()), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
      If LikeCache.Count < 5000 Then LikeCache(key) = r
      Return r
   End Function
   Public Function DoLike(v As Object, p As Object, esc As Object, coll As String) As Object
      If IsNull(v) OrElse IsNull(p) Then Return Nothing
      Dim s = ToStr(v), ai = coll = "TSQLAI"
      Dim rx = LikeRx(ToStr(p), If(IsNull(esc), Nothing, ToStr(esc)), ai)
      If ai Then s = Fold(s)
      If rx.IsMatch(s) OrElse rx.IsMatch(s.TrimEnd(" "c)) Then Return 1L
      Return 0L
   End Function

   ' ---------- dates
   Public Function LiteDate(o As Object) As Object
      If IsNull(o) Then Return Nothing
      Return ToType(o, TType.DateT)
   End Function
   Function Part(p As String) As String
      Select Case p.ToLowerInvariant()
         Case "yy", "yyyy", "year" : Return "y"
         Case "qq", "q", "quarter" : Return "q"
         Case "mm", "m", "month" : Return "m"
         Case "dy", "y", "dayofyear" : Return "dy"
         Case "dd", "d", "day" : Return "d"
         Case "wk", "ww", "week" : Return "wk"
         Case "dw", "w", "weekday" : Return "dw"
         Case "hh", "hour" : Return "h"
         Case "mi", "n", "minute" : Return "mi"
         Case "ss", "s", "second" : Return "s"
         Case "ms", "millisecond" : Return "ms"
      End Select
      ' Only the listed names are known. SQL Server also accepts microsecond (mcs), nanosecond
      ' (ns), iso_week (isowk, isoww) and tzoffset (tz), which raise error 155 in this stub.
      Throw New SqlErr(155, "'" & p & "' is not a recognized datepart option.", 15, True)
   End Function
   Function DateAdd(p As String, n As Object, d As Object) As Object
      If IsNull(n) OrElse IsNull(d) Then Return Nothing
      Dim dt = CDate(LiteDate(d)), k = CLng(ToType(n, TType.BigInt))
      Select Case Part(p)
         Case "y" : dt = dt.AddYears(CInt(k))
         Case "q" : dt = dt.AddMonths(CInt(k * 3))
         Case "m" : dt = dt.AddMonths(CInt(k))
         Case "dy", "d", "dw" : dt = dt.AddDays(k)
         Case "wk" : dt = dt.AddDays(k * 7)
         Case "h" : dt = dt.AddHours(k)
         Case "mi" : dt = dt.AddMinutes(k)
         Case "s" : dt = dt.AddSeconds(k)
         Case "ms" : dt = dt.AddMilliseconds(k)
      End Select
      Return ToLite(dt)
   End Function
   Function DatePart(p As String, d As Object) As Object
      If IsNull(d) Then Return Nothing
      Dim dt = CDate(LiteDate(d))
      Select Case Part(p)
         Case "y" : Return CLng(dt.Year)
         Case "q" : Return CLng((dt.Month - 1) \ 3 + 1)
         Case "m" : Return CLng(dt.Month)
         Case "dy" : Return CLng(dt.DayOfYear)
         Case "d" : Return CLng(dt.Day)
         ' Week and weekday numbers always treat Sunday as the first day (dw gives Sunday 1 and
         ' Saturday 7). This matches SQL Server only under its default DATEFIRST of 7; SQL Server
         ' shifts both values after SET DATEFIRST, and this code never does.
         Case "wk" : Return CLng((dt.DayOfYear + CInt(New DateTime(dt.Year, 1, 1).DayOfWeek) - 1) \ 7 + 1)
         Case "dw" : Return CLng(CInt(dt.DayOfWeek) + 1)
         Case "h" : Return CLng(dt.Hour)
         Case "mi" : Return CLng(dt.Minute)
         Case "s" : Return CLng(dt.Second)
         Case "ms" : Return CLng(dt.Millisecond)
      End Select
      Return Nothing
   End Function
   Function DateDiff(p As String, a As Object, b As Object) As Object
      If IsNull(a) OrElse IsNull(b) Then Return Nothing
      Dim x = CDate(LiteDate(a)), y = CDate(LiteDate(b))
      ' Every part comes back as a 64-bit Long here, so DATEDIFF(ms) across 30 days gives
      ' 2592000000. SQL Server's DATEDIFF returns int and raises error 535 once the count passes
      ' 2147483647.
      Select Case Part(p)
         Case "y" : Return CLng(y.Year - x.Year)
         Case "q" : Return CLng((y.Year - x.Year) * 4 + ((y.Month - 1) \ 3) - ((x.Month - 1) \ 3))
         Case "m" : Return CLng((y.Year - x.Year) * 12 + y.Month - x.Month)
         Case "dy", "d", "dw" : Return CLng((y.Date - x.Date).TotalDays)
         Case "wk" : Return CLng(Math.Floor((y.Date.AddDays(-CInt(y.DayOfWeek)) - x.Date.AddDays(-CInt(x.DayOfWeek))).TotalDays / 7))
         Case "h" : Return CLng((New DateTime(y.Year, y.Month, y.Day, y.Hour, 0, 0) - New DateTime(x.Year, x.Month, x.Day, x.Hour, 0, 0)).TotalHours)
         Case "mi" : Return CLng(Math.Round((New DateTime(y.Year, y.Month, y.Day, y.Hour, y.Minute, 0) - New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0)).TotalMinutes))
         Case "s" : Return CLng(Math.Round((y.AddMilliseconds(-y.Millisecond) - x.AddMilliseconds(-x.Millisecond)).TotalSeconds))
         Case "ms" : Return CLng((y - x).TotalMilliseconds)
      End Select
      Return Nothing
   End Function
   Function DateName(p As String, d As Object) As Object
      If IsNull(d) Then Return Nothing
      Dim dt = CDate(LiteDate(d))
      Select Case Part(p)
         Case "m" : Return CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(dt.Month)
         Case "dw" : Return dt.DayOfWeek.ToString()
      End Select
      Return ToStr(DatePart(p, d))
   End Function

   ' ---------- arithmetic with T-SQL's rules
   Function Num(v As Object) As Object
      If TypeOf v Is String Then
         Dim s = CStr(v).Trim(), l As Long, d As Double
         If Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, l) Then Return l
         If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
         Throw New SqlErr(245, "Conversion failed when converting the varchar value '" & CStr(v) & "' to data type int.", 16, True)
      End If
      If TypeOf v Is Byte() Then Throw New SqlErr(8117, "Operand data type varbinary is invalid for this operator.", 16)
      Return v
   End Function
   Public Function Arith(op As String, a As Object, b As Object) As Object
      If IsNull(a) OrElse IsNull(b) Then Return Nothing
      If op = "+" AndAlso TypeOf a Is String AndAlso TypeOf b Is String Then Return CStr(a) & CStr(b)
      a = Num(a) : b = Num(b)
      If TypeOf a Is Long AndAlso TypeOf b Is Long Then
         ' Integer operands, whether int or bigint in SQL Server, are computed as 64-bit Long
         ' here. An int result past 2147483647 comes back whole, while SQL Server raises
         ' arithmetic overflow error 8115 for int operands.
         Dim x = CLng(a), y = CLng(b)
         Select Case op
            Case "+" : Return x + y
            Case "-" : Return x - y
            Case "*" : Return x * y
            Case "/"
               If y = 0 Then Throw New SqlErr(8134, "Divide by zero error encountered.", 16)
               Return x \ y
            Case "%"
               If y = 0 Then Throw New SqlErr(8134, "Divide by zero error encountered.", 16)
               Return x Mod y
         End Select
      End If
      Dim p = ToDbl(a), q = ToDbl(b)
      Select Case op
         Case "+" : Return p + q
         Case "-" : Return p - q
         Case "*" : Return p * q
         Case "/"
            If q = 0 Then Throw New SqlErr(8134, "Divide by zero error encountered.", 16)
            Return p / q
         Case "%" : Return p Mod q
      End Select
      Return Nothing
   End Function

   Function Round(x As Object, n As Object, f As Object) As Object
      If IsNull(x) OrElse IsNull(n) Then Return Nothing
      x = Num(x)
      Dim k = CInt(ToType(n, TType.Int)), trunc = Not IsNull(f) AndAlso ToDbl(f) <> 0
      If TypeOf x Is Long Then
         If k >= 0 Then Return x
         Dim m = CLng(Math.Pow(10, -k)), v = CLng(x)
         Return If(trunc, v \ m * m, CLng(Math.Round(CDec(v) / m, MidpointRounding.AwayFromZero)) * m)
      End If
      Dim d As Decimal
      Try
         d = CDec(CDbl(x))
      Catch
         Return x
      End Try
      If k >= 0 Then
         If trunc Then
            Dim m = CDec(Math.Pow(10, Math.Min(k, 20)))
            Return CDbl(Decimal.Truncate(d * m) / m)
         End If
         Return CDbl(Math.Round(d, Math.Min(k, 28), MidpointRounding.AwayFromZero))
      End If
      Dim mm = CDec(Math.Pow(10, -k))
      Return CDbl(If(trunc, Decimal.Truncate(d / mm), Math.Round(d / mm, MidpointRounding.AwayFromZero)) * mm)
   End Function

   Function SubStr(s As Object, a As Object, l As Object) As Object
      If IsNull(s) OrElse IsNull(a) OrElse IsNull(l) Then Return Nothing
      Dim str = ToStr(s), st = CLng(ToType(a, TType.BigInt)), ln = CLng(ToType(l, TType.BigInt))
      If ln < 0 Then Throw New SqlErr(537, "Invalid length parameter passed to the substring function.", 16)
      Dim e = st + ln
      st = Math.Max(st, 1) : e = Math.Min(e, str.Length + 1)
      If e <= st Then Return ""
      Return str.Substring(CInt(st - 1), CInt(e - st))
   End Function

   Function ReplaceCI(s As Object, a As Object, b As Object) As Object
      If IsNull(s) OrElse IsNull(a) OrElse IsNull(b) Then Return Nothing
      Dim str = ToStr(s), f = ToStr(a), r = ToStr(b)
      If f = "" Then Return str
      Dim sb As New StringBuilder, i = 0
      ' The search is always case-insensitive through Fold, whatever the collation. SQL Server's
      ' REPLACE follows the input collation, so under a case-sensitive one REPLACE('Abc', 'a',
      ' 'x') leaves 'Abc' unchanged, while this code gives 'xbc'.
      Dim fs = Fold(str), ff = Fold(f)
      While True
         Dim j = fs.IndexOf(ff, i, StringComparison.Ordinal)
         If j < 0 Then Exit While
         sb.Append(str, i, j - i).Append(r) : i = j + f.Length
      End While
      sb.Append(str.Substring(i))
      Return sb.ToString()
   End Function

   Function CharIndex(a As Object(), pat As Boolean) As Object
      If IsNull(a(0)) OrElse IsNull(a(1)) Then Return Nothing
      Dim f = ToStr(a(0)), s = ToStr(a(1))
      If pat Then
         Dim body = f
         If body.StartsWith("%") Then body = body.Substring(1)
         If body.EndsWith("%") Then body = body.Substring(0, body.Length - 1)
         For i = 0 To s.Length - 1
            For l = 0 To s.Length - i
               If CLng(DoLike(s.Substring(i, l), body, Nothing, "TSQL")) = 1 AndAlso (f.EndsWith("%") OrElse i + l = s.Length) Then Return CLng(i + 1)
            Next
            If Not f.StartsWith("%") Then Exit For
         Next
         Return 0L
      End If
      Dim st = If(a.Length > 2 AndAlso Not IsNull(a(2)), Math.Max(1, CInt(ToType(a(2), TType.Int))), 1)
      If st > s.Length Then Return 0L
      ' An empty search string is found at the start position, so CHARINDEX('', 'abc') gives 1
      ' here. SQL Server returns 0 for an empty search string.
      Return CLng(Fold(s).IndexOf(Fold(f), st - 1, StringComparison.Ordinal) + 1)
   End Function

   Function StrFn(a As Object()) As Object
      If IsNull(a(0)) Then Return Nothing
      Dim x = ToDbl(Num(a(0))), l = If(a.Length > 1 AndAlso Not IsNull(a(1)), CInt(ToType(a(1), TType.Int)), 10), d = If(a.Length > 2 AndAlso Not IsNull(a(2)), CInt(ToType(a(2), TType.Int)), 0)
      Dim s = Math.Round(CDec(x), Math.Min(d, 16), MidpointRounding.AwayFromZero).ToString("F" & Math.Min(d, 16), Inv)
      If s.Length > l Then Return New String("*"c, l)
      Return s.PadLeft(l)
   End Function

   Function IsNumeric(v As Object) As Object
      If IsNull(v) Then Return 0L
      If Not TypeOf v Is String Then Return 1L
      Dim s = CStr(v).Trim(), d As Double
      If s = "" OrElse s = "." OrElse s = "-" OrElse s = "+" Then Return 0L
      Return If(Double.TryParse(s.Replace(",", ""), NumberStyles.Float Or NumberStyles.AllowCurrencySymbol, Inv, d) OrElse Double.TryParse(s.TrimStart("$"c), NumberStyles.Float, Inv, d), 1L, 0L)
   End Function

   ' ---------- catalog helpers
   Public Function XType(decl As Object) As Object
      Dim t = TType.Parse(ToStr(If(decl, "")))
      If t Is Nothing Then Return Nothing
      Select Case t.Name
         Case "image" : Return 34L
         Case "text" : Return 35L
         Case "uniqueidentifier" : Return 36L
         Case "tinyint" : Return 48L
         Case "smallint" : Return 52L
         Case "int" : Return 56L
         Case "smalldatetime" : Return 58L
         Case "real" : Return 59L
         Case "money" : Return 60L
         ' date and datetime2 share datetime's 61 here. SQL Server gives date 40 and datetime2 42.
         Case "datetime", "date", "datetime2" : Return 61L
         Case "float" : Return 62L
         Case "ntext" : Return 99L
         Case "bit" : Return 104L
         Case "decimal" : Return 106L
         Case "numeric" : Return 108L
         Case "smallmoney" : Return 122L
         Case "bigint" : Return 127L
         Case "varbinary" : Return 165L
         Case "varchar" : Return 167L
         Case "binary" : Return 173L
         Case "char" : Return 175L
         Case "nvarchar" : Return 231L
         Case "nchar" : Return 239L
      End Select
      Return 0L
   End Function
   Public Function ColLen(t As TType) As Long
      If t Is Nothing Then Return 0
      Select Case t.Name
         Case "int", "smallmoney", "smalldatetime", "real" : Return 4
         Case "smallint" : Return 2
         Case "tinyint", "bit" : Return 1
         Case "bigint", "money", "datetime", "float", "datetime2" : Return 8
         Case "date" : Return 3
         Case "decimal", "numeric" : Return TokenBuf.DecLen(t.Prec)
         Case "text", "ntext", "image", "uniqueidentifier" : Return 16
      End Select
      If t.Len < 0 Then Return -1
      Return If(t.IsUni, t.Len * 2, t.Len)
   End Function
   Function CollName(c As String) As String
      Select Case c
         Case "TSQLAI" : Return "Latin1_General_CI_AI"
         Case "TSQLCS" : Return "Latin1_General_CS_AS"
      End Select
      Return "SQL_Latin1_General_CP1_CI_AS"
   End Function

   ' ---------- registration
   Delegate Function F0() As Object
   Delegate Function UdfF(a As Object()) As Object

   Sub Reg(l As Lite, name As String, n As Integer, f As UdfF, Optional det As Boolean = True)
      Dim w As UdfF = Function(a As Object())
                       Try
                          For i = 0 To a.Length - 1
                             If TypeOf a(i) Is DBNull Then a(i) = Nothing
                          Next
                          Return ToLite(f(a))
                       Catch ex As Exception
                          l.PendingErr = ex
                          Throw
                       End Try
                    End Function
      Dim c = l.Conn
      Select Case n
         Case 0 : c.CreateFunction(Of Object)(name, New Func(Of Object)(Function() w(New Object() {})), det)
         Case 1 : c.CreateFunction(Of Object, Object)(name, New Func(Of Object, Object)(Function(x) w({x})), det)
         Case 2 : c.CreateFunction(Of Object, Object, Object)(name, New Func(Of Object, Object, Object)(Function(x, y) w({x, y})), det)
         Case 3 : c.CreateFunction(Of Object, Object, Object, Object)(name, New Func(Of Object, Object, Object, Object)(Function(x, y, z) w({x, y, z})), det)
         Case 4 : c.CreateFunction(Of Object, Object, Object, Object, Object)(name, New Func(Of Object, Object, Object, Object, Object)(Function(x, y, z, q) w({x, y, z, q})), det)
         Case Else : c.CreateFunction(Of Object)(name, New Func(Of Object(), Object)(Function(a) w(a)), det)
      End Select
   End Sub

   Public Sub RegisterUdf(s As Session, name As String)
      Reg(s.Lite, name, -1, Function(a) s.RunUdf(name, a), False)
   End Sub

   Public Sub Register(l As Lite, s As Session)
      Dim c = l.Conn
      c.CreateCollation("TSQL", Function(a As String, b As String) CmpStr(a, b, 0))
      c.CreateCollation("TSQLAI", Function(a As String, b As String) CmpStr(a, b, 1))
      c.CreateCollation("TSQLCS", Function(a As String, b As String) CmpStr(a, b, 2))
      Reg(l, "getdate", 0, Function(a) DateTime.Now, False)
      Reg(l, "_getutcdate", 0, Function(a) DateTime.UtcNow, False)
      Reg(l, "_cv", 2, Function(a) ToType(a(0), TType.Parse(CStr(a(1))), -1, True))
      Reg(l, "_convert", 4, Function(a)
                               Dim t = TType.Parse(CStr(a(0))), src = TType.Parse(CStr(If(a(3), "")))
                               Dim st = If(IsNull(a(2)), -1, CInt(ToType(a(2), TType.Int)))
                               Dim v = a(1)
                               If IsNull(v) Then Return Nothing
                               If src IsNot Nothing AndAlso src.Rank > 0 AndAlso Not src.IsStr Then v = FromLite(v, src)
                               If t.IsStr AndAlso TypeOf v Is Decimal AndAlso src IsNot Nothing Then
                                  Dim d = CDec(v)
                                  If src.Name.EndsWith("money") Then
                                     v = If(st = 1, d.ToString("#,##0.00", Inv), If(st = 2, d.ToString("0.0000", Inv), Math.Round(d, 2, MidpointRounding.AwayFromZero).ToString("0.00", Inv)))
                                  Else
                                     v = d.ToString("F" & src.Scale, Inv)
                                  End If
                               End If
                               If t.IsStr AndAlso TypeOf v Is Double AndAlso CDbl(v) = Math.Floor(CDbl(v)) AndAlso Math.Abs(CDbl(v)) < 1000000.0 Then v = CLng(CDbl(v))
                               Return ToType(v, t, st)
                            End Function)
      Reg(l, "_todate", 1, Function(a) LiteDate(a(0)))
      Reg(l, "_tonum", 1, Function(a) If(IsNull(a(0)), Nothing, Num(a(0))))
      Reg(l, "_add", 2, Function(a) Arith("+", a(0), a(1)))
      Reg(l, "_arith", 3, Function(a) Arith(CStr(a(0)), a(1), a(2)))
      Reg(l, "_div", 3, Function(a)
                           If IsNull(a(0)) OrElse IsNull(a(1)) Then Return Nothing
                           If CLng(a(2)) = 1 OrElse (CLng(a(2)) = 2 AndAlso TypeOf Num(a(0)) Is Long AndAlso TypeOf Num(a(1)) Is Long) Then Return Arith("/", a(0), a(1))
                           Return Arith("/", ToDbl(Num(a(0))), ToDbl(Num(a(1))))
                        End Function)
      Reg(l, "_dtadd", 3, Function(a)
                             If IsNull(a(0)) OrElse IsNull(a(1)) Then Return Nothing
                             Dim m = CLng(a(2))
                             If m = -2 Then Return Epoch.AddDays((CDate(LiteDate(a(0))) - CDate(LiteDate(a(1)))).TotalDays)
                             Dim d As Object = a(0), n As Object = a(1)
                             If m = 1 AndAlso Not (TypeOf d Is String AndAlso CStr(d).Contains("-")) Then d = a(1) : n = a(0)
                             Return CDate(LiteDate(d)).AddDays(m * ToDbl(Num(n)))
                          End Function)
      Reg(l, "_dateadd", 3, Function(a) DateAdd(CStr(a(0)), a(1), a(2)))
      Reg(l, "_datediff", 3, Function(a) DateDiff(CStr(a(0)), a(1), a(2)))
      Reg(l, "_datepart", 2, Function(a) DatePart(CStr(a(0)), a(1)))
      Reg(l, "_datename", 2, Function(a) DateName(CStr(a(0)), a(1)))
      Reg(l, "_isdate", 1, Function(a)
                              Try
                                 Return If(IsNull(a(0)) OrElse LiteDate(a(0)) Is Nothing, 0L, 1L)
                              Catch
                                 Return 0L
                              End Try
                           End Function)
      Reg(l, "_datalength", 2, Function(a)
                                  If IsNull(a(0)) Then Return Nothing
                                  If TypeOf a(0) Is Byte() Then Return CLng(CType(a(0), Byte()).Length)
                                  If TypeOf a(0) Is Long Then Return 4L
                                  If TypeOf a(0) Is Double Then Return 8L
                                  Return CLng(ToStr(a(0)).Length * CLng(a(1)))
                               End Function)
      Reg(l, "_len", 1, Function(a) If(IsNull(a(0)), Nothing, CObj(CLng(ToStr(a(0)).TrimEnd(" "c).Length))))
      Reg(l, "_substring", 3, Function(a) SubStr(a(0), a(1), a(2)))
      Reg(l, "_left", 2, Function(a)
                            If IsNull(a(0)) OrElse IsNull(a(1)) Then Return Nothing
                            If CLng(ToType(a(1), TType.BigInt)) < 0 Then Throw New SqlErr(536, "Invalid length parameter passed to the left function.", 16)
                            Return SubStr(a(0), 1L, CLng(ToType(a(1), TType.BigInt)))
                         End Function)
      Reg(l, "_right", 2, Function(a)
                             If IsNull(a(0)) OrElse IsNull(a(1)) Then Return Nothing
                             If CLng(ToType(a(1), TType.BigInt)) < 0 Then Throw New SqlErr(536, "Invalid length parameter passed to the right function.", 16)
                             Dim str = ToStr(a(0)), n = CInt(Math.Min(str.Length, CLng(ToType(a(1), TType.BigInt))))
                             Return str.Substring(str.Length - n)
                          End Function)
      Reg(l, "_upper", 1, Function(a) If(IsNull(a(0)), Nothing, ToStr(a(0)).ToUpperInvariant()))
      Reg(l, "_lower", 1, Function(a) If(IsNull(a(0)), Nothing, ToStr(a(0)).ToLowerInvariant()))
      Reg(l, "_reverse", 1, Function(a) If(IsNull(a(0)), Nothing, New String(ToStr(a(0)).Reverse().ToArray())))
      Reg(l, "_replace", 3, Function(a) ReplaceCI(a(0), a(1), a(2)))
      Reg(l, "_charindex", -1, Function(a) CharIndex(a, False))
      Reg(l, "_patindex", 2, Function(a) CharIndex(a, True))
      ' The repeat count is capped at 8000 and a negative count gives an empty string. SQL Server
      ' instead truncates a non-max result at 8000 bytes, so REPLICATE('ab', 5000) gives 10000
      ' characters here but 8000 there. SQL Server also returns NULL for a negative count.
      Reg(l, "_replicate", 2, Function(a) If(IsNull(a(0)) OrElse IsNull(a(1)), Nothing, String.Concat(Enumerable.Repeat(ToStr(a(0)), Math.Max(0, Math.Min(8000, CInt(ToType(a(1), TType.Int))))))))
      Reg(l, "_stuff", 4, Function(a)
                             If IsNull(a(0)) OrElse IsNull(a(1)) OrElse IsNull(a(2)) Then Return Nothing
                             Dim str = ToStr(a(0)), st = CInt(ToType(a(1), TType.Int)), ln = CInt(ToType(a(2), TType.Int))
                             If st < 1 OrElse st > str.Length OrElse ln < 0 Then Return Nothing
                             Return str.Substring(0, st - 1) & If(IsNull(a(3)), "", ToStr(a(3))) & str.Substring(Math.Min(str.Length, st - 1 + ln))
                          End Function)
      Reg(l, "_str", -1, AddressOf StrFn)
      Reg(l, "_quotename", -1, Function(a)
                                  If IsNull(a(0)) Then Return Nothing
                                  Dim q = If(a.Length > 1 AndAlso Not IsNull(a(1)), ToStr(a(1)), "[")
                                  ' Any quote character is accepted, and '{' is used on both
                                  ' sides. SQL Server's QUOTENAME returns NULL for a quote
                                  ' character outside its accepted set and for input over 128
                                  ' characters, and it closes '{' with '}'.
                                  Dim cl = If(q = "[" OrElse q = "]", "]", If(q = "(", ")", If(q = "<", ">", q)))
                                  Return If(q = "]", "[", q) & ToStr(a(0)).Replace(cl, cl & cl) & cl
                               End Function)
      ' Returns the first character's UTF-16 code, such as 8364 for the euro sign. SQL Server's
      ' ASCII gives a value from 0 to 255 in the collation's code page; its UNICODE function is
      ' the one that returns the UTF-16 code.
      Reg(l, "_ascii", 1, Function(a) If(IsNull(a(0)) OrElse ToStr(a(0)) = "", Nothing, CObj(CLng(AscW(ToStr(a(0))(0))))))
      Reg(l, "_isnumeric", 1, Function(a) IsNumeric(a(0)))
      Reg(l, "_round", 3, Function(a) Round(a(0), a(1), a(2)))
      Reg(l, "_ceiling", 1, Function(a) If(IsNull(a(0)), Nothing, If(TypeOf Num(a(0)) Is Long, a(0), CObj(Math.Ceiling(ToDbl(Num(a(0))))))))
      Reg(l, "_floor", 1, Function(a) If(IsNull(a(0)), Nothing, If(TypeOf Num(a(0)) Is Long, a(0), CObj(Math.Floor(ToDbl(Num(a(0))))))))
      Reg(l, "_rand", 1, Function(a)
                            If IsNull(a(0)) Then Return Rnd.NextDouble()
                            Return New Random(CInt(ToType(a(0), TType.Int))).NextDouble()
                         End Function, False)
      Reg(l, "_newid", 0, Function(a) Guid.NewGuid().ToString().ToUpperInvariant(), False)
      Reg(l, "_like", 4, Function(a) DoLike(a(0), a(1), a(2), CStr(a(3))))
      Reg(l, "_xtype", 1, Function(a) XType(a(0)))
      Reg(l, "_collen", 1, Function(a) If(IsNull(a(0)), Nothing, CObj(ColLen(TType.Parse(CStr(a(0)))))))
      Reg(l, "_colprec", 1, Function(a)
                               Dim t = TType.Parse(ToStr(If(a(0), "")))
                               If t Is Nothing Then Return Nothing
                               If t.IsStr OrElse t.IsBin Then Return CLng(t.Len)
                               Select Case t.Name
                                  Case "float" : Return 53L
                                  Case "real" : Return 24L
                                  Case "datetime" : Return 23L
                                  Case "smalldatetime" : Return 16L
                               End Select
                               Return CLng(TType.PrecOf(t))
                            End Function)
      Reg(l, "_colscale", 1, Function(a)
                                Dim t = TType.Parse(ToStr(If(a(0), "")))
                                If t Is Nothing OrElse Not (t.IsExact OrElse t.IsInt) Then Return Nothing
                                Return CLng(t.Scl)
                             End Function)
      Reg(l, "_colcoll", 3, Function(a)
                               Dim t = TType.Parse(ToStr(If(a(2), "")))
                               If t Is Nothing OrElse Not t.IsStr Then Return Nothing
                               Dim ti = If(s Is Nothing, Nothing, s.Db.Table(CStr(a(0)), s))
                               Dim cn As String = Nothing
                               If ti IsNot Nothing Then ti.Colls.TryGetValue(CStr(a(1)), cn)
                               Return CollName(cn)
                            End Function)
      Reg(l, "_ixname", 2, Function(a)
                              Dim n = CStr(a(1)), t = CStr(a(0))
                              If n.StartsWith(t & "$", StringComparison.OrdinalIgnoreCase) Then Return n.Substring(t.Length + 1)
                              If s IsNot Nothing AndAlso n.StartsWith("sqlite_autoindex_") Then
                                 Dim o = s.Db.Obj(t)
                                 If o IsNot Nothing Then
                                    Dim pk = s.Db.Objs.Values.FirstOrDefault(Function(x) x.ParentId = o.Id AndAlso x.XType = "PK")
                                    If pk IsNot Nothing Then Return pk.Name
                                 End If
                              End If
                              Return n
                           End Function)
      If s Is Nothing Then Return
      Reg(l, "_getvar", 1, Function(a)
                              Dim v = s.FindVar(CStr(a(0)))
                              Return If(v Is Nothing, Nothing, v.Value)
                           End Function, False)
      Reg(l, "_setvar", 2, Function(a)
                              Dim v = s.FindVar(CStr(a(0)))
                              Dim val = FromLite(a(1), v.T)
                              v.Value = ToType(val, v.T)
                              Return Nothing
                           End Function, False)
      Reg(l, "_nextid", 1, Function(a) s.Db.NextId(s, CStr(a(0))), False)
      Reg(l, "_object_id", -1, Function(a)
                                  If IsNull(a(0)) Then Return Nothing
                                  Dim n = ToStr(a(0)).Trim()
                                  If n.StartsWith("tempdb..", StringComparison.OrdinalIgnoreCase) OrElse n.StartsWith("tempdb.dbo.", StringComparison.OrdinalIgnoreCase) OrElse n.StartsWith("#") Then
                                     n = n.Substring(n.LastIndexOf("."c) + 1)
                                     Dim r = s.Lite.Scalar("SELECT rowid FROM temp.sqlite_master WHERE type = 'table' AND name = " & Tr.Lit(n) & " COLLATE NOCASE")
                                     Return If(r Is Nothing, Nothing, CObj(-CLng(r)))
                                  End If
                                  n = n.Substring(n.LastIndexOf("."c) + 1).Trim("["c, "]"c)
                                  Dim o = s.Db.Obj(n)
                                  Return If(o Is Nothing, Nothing, CObj(o.Id))
                               End Function, False)
      Reg(l, "_object_name", -1, Function(a)
                                    If IsNull(a(0)) Then Return Nothing
                                    Dim id = CLng(ToType(a(0), TType.BigInt))
                                    Dim o = s.Db.Objs.Values.FirstOrDefault(Function(x) x.Id = id)
                                    Return If(o Is Nothing, Nothing, o.Name)
                                 End Function, False)
      Reg(l, "_col_length", 2, Function(a)
                                  If IsNull(a(0)) OrElse IsNull(a(1)) Then Return Nothing
                                  Dim n = ToStr(a(0)).Trim()
                                  n = n.Substring(n.LastIndexOf("."c) + 1).Trim("["c, "]"c)
                                  Dim ti = If(n.StartsWith("#"), s.TempInfo(n), s.Db.Table(n, s))
                                  If ti Is Nothing Then Return Nothing
                                  Dim ci = ti.Col(ToStr(a(1)))
                                  Return If(ci Is Nothing, Nothing, CObj(ColLen(ci.T)))
                               End Function, False)
      Reg(l, "_ident_current", 1, Function(a)
                                     Dim n = ToStr(If(a(0), "")).Trim()
                                     Dim ar As Long() = Nothing
                                     If s.Db.Idents.TryGetValue(n, ar) Then Return If(ar(3) = 0, CObj(CDec(ar(0))), CObj(CDec(ar(2))))
                                     Return Nothing
                                  End Function, False)
      Reg(l, "_is_member", 1, Function(a)
                                 If s.IsSa Then Return 1L
                                 Dim r = s.Lite.Scalar("SELECT count(*) FROM _members m JOIN _users r ON r.uid = m.roleuid WHERE m.uid = " & s.UserId & " AND r.name = " & Tr.Lit(ToStr(If(a(0), ""))))
                                 Return If(CLng(r) > 0 OrElse Tr.Eq(ToStr(If(a(0), "")), "public"), 1L, 0L)
                              End Function, False)
   End Sub
End Module
