' Stand-in for SQL Server for this project: T-SQL data types and the conversions between them,
' SQLite storage values and .NET values.
Public Class SqlErr
   Inherits Exception
   Public Number As Integer, Cls As Integer, State As Integer = 1, AbortBatch As Boolean
   Public Sub New(num As Integer, msg As String, Optional cls As Integer = 16, Optional abort As Boolean = False)
      MyBase.New(msg) : Number = num : Me.Cls = cls : AbortBatch = abort
   End Sub
End Class

Public Class TType
   Public Name As String, Len As Integer, Prec As Integer, Scale As Integer
   Public Sub New(n As String, Optional l As Integer = 0, Optional p As Integer = 0, Optional s As Integer = 0)
      Name = n : Len = l : Prec = p : Scale = s
   End Sub
   Public Shared ReadOnly Int As New TType("int"), BigInt As New TType("bigint"), Bit As New TType("bit"), Flt As New TType("float"),
      Money As New TType("money"), DateT As New TType("datetime"), VarMax As New TType("varchar", -1), SmallInt As New TType("smallint")
   Public Shared Function Str(n As Integer) As TType
      Return New TType("varchar", Math.Max(1, n))
   End Function
   Public Shared Function Dec(p As Integer, s As Integer) As TType
      Return New TType("decimal", 0, Math.Min(38, Math.Max(1, p)), Math.Min(s, 38))
   End Function
   Public ReadOnly Property IsStr As Boolean
      Get
         Return Name = "char" OrElse Name = "varchar" OrElse Name = "nchar" OrElse Name = "nvarchar" OrElse Name = "text" OrElse Name = "ntext" OrElse Name = "sysname"
      End Get
   End Property
   Public ReadOnly Property IsUni As Boolean
      Get
         Return Name = "nchar" OrElse Name = "nvarchar" OrElse Name = "ntext"
      End Get
   End Property
   Public ReadOnly Property IsInt As Boolean
      Get
         Return Name = "int" OrElse Name = "bigint" OrElse Name = "smallint" OrElse Name = "tinyint" OrElse Name = "bit"
      End Get
   End Property
   Public ReadOnly Property IsExact As Boolean
      Get
         Return Name = "decimal" OrElse Name = "numeric" OrElse Name = "money" OrElse Name = "smallmoney"
      End Get
   End Property
   Public ReadOnly Property IsNum As Boolean
      Get
         Return IsInt OrElse IsExact OrElse Name = "float" OrElse Name = "real"
      End Get
   End Property
   Public ReadOnly Property IsDate As Boolean
      Get
         Return Name = "datetime" OrElse Name = "smalldatetime" OrElse Name = "date" OrElse Name = "datetime2"
      End Get
   End Property
   Public ReadOnly Property IsBin As Boolean
      Get
         Return Name = "binary" OrElse Name = "varbinary" OrElse Name = "image"
      End Get
   End Property
   Public ReadOnly Property Scl As Integer
      Get
         If Name = "money" OrElse Name = "smallmoney" Then Return 4
         If IsExact Then Return Scale
         Return 0
      End Get
   End Property
   ' precedence rank (higher wins), as in SQL Server's data type precedence
   Public ReadOnly Property Rank As Integer
      Get
         ' Any type without a case here, such as time, datetimeoffset, xml or sql_variant, gets 0,
         ' the lowest rank, whereas SQL Server ranks all four above float, so Wider lets even
         ' binary win over them.
         Select Case Name
            Case "datetime2" : Return 30
            Case "datetime" : Return 29
            Case "smalldatetime" : Return 28
            Case "date" : Return 27
            Case "float" : Return 26
            Case "real" : Return 25
            Case "decimal", "numeric" : Return 24
            Case "money" : Return 23
            Case "smallmoney" : Return 22
            Case "bigint" : Return 21
            Case "int" : Return 20
            Case "smallint" : Return 19
            Case "tinyint" : Return 18
            Case "bit" : Return 17
            Case "ntext" : Return 16
            Case "text" : Return 15
            Case "image" : Return 14
            Case "uniqueidentifier" : Return 12
            Case "nvarchar", "sysname" : Return 11
            Case "nchar" : Return 10
            Case "varchar" : Return 9
            Case "char" : Return 8
            Case "varbinary" : Return 7
            Case "binary" : Return 6
         End Select
         Return 0
      End Get
   End Property
   Public Overrides Function ToString() As String
      If Name = "decimal" OrElse Name = "numeric" Then Return Name & "(" & Prec & "," & Scale & ")"
      If IsStr AndAlso Name <> "text" AndAlso Name <> "ntext" OrElse Name = "binary" OrElse Name = "varbinary" Then Return Name & "(" & If(Len < 0, "max", CStr(Len)) & ")"
      Return Name
   End Function
   ' declared type in the SQLite schema: the T-SQL type, with a TEXT affinity for dates and guids
   Public Function Decl() As String
      If IsDate OrElse Name = "uniqueidentifier" OrElse Name = "time" Then Return ToString() & " text"
      If IsBin Then Return ToString() & " blob"
      Return ToString()
   End Function
   Shared ReadOnly Cache As New Concurrent.ConcurrentDictionary(Of String, TType)(StringComparer.OrdinalIgnoreCase)
   Public Shared Function Parse(s As String) As TType
      If String.IsNullOrEmpty(s) Then Return Nothing
      Dim r As TType = Nothing
      If Cache.TryGetValue(s, r) Then Return r
      Dim t = s.Trim().ToLowerInvariant()
      Dim nm = t, a1 = "", a2 = ""
      Dim i = t.IndexOf("("c)
      If i >= 0 Then
         nm = t.Substring(0, i).Trim()
         Dim inside = t.Substring(i + 1, t.IndexOf(")"c, i) - i - 1).Split(","c)
         a1 = inside(0).Trim() : If inside.Length > 1 Then a2 = inside(1).Trim()
      Else
         Dim sp = t.IndexOf(" "c) : If sp > 0 Then nm = t.Substring(0, sp)
      End If
      r = Make(nm, a1, a2)
      Cache(s) = r
      Return r
   End Function
   Public Shared Function Make(nm As String, a1 As String, a2 As String) As TType
      nm = nm.ToLowerInvariant().Trim("["c, "]"c)
      Select Case nm
         Case "integer" : nm = "int"
         Case "dec" : nm = "decimal"
         Case "character" : nm = "char"
         Case "double" : nm = "float"
         Case "sysname" : Return New TType("nvarchar", 128)
         Case "timestamp", "rowversion" : Return New TType("binary", 8)
      End Select
      Dim l = 0, p = 0, sc = 0
      If a1 = "max" Then l = -1 Else Integer.TryParse(a1, l)
      Select Case nm
         Case "decimal", "numeric"
            p = If(a1 = "", 18, l) : Integer.TryParse(a2, sc) : l = 0
         Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
            If a1 = "" Then l = 1
         Case "float"
            If a1 <> "" AndAlso l <= 24 Then nm = "real"
            l = 0
         Case "text", "ntext", "image"
            l = -1
      End Select
      Return New TType(nm, l, p, sc)
   End Function
   Public Shared Function FromRef(d As DataTypeReference, Optional convDefault As Boolean = False) As TType
      Dim nm = d.Name.BaseIdentifier.Value
      Dim a1 = "", a2 = ""
      Dim pd = TryCast(d, ParameterizedDataTypeReference)
      If pd IsNot Nothing Then
         If pd.Parameters.Count > 0 Then a1 = If(TypeOf pd.Parameters(0) Is MaxLiteral, "max", pd.Parameters(0).Value)
         If pd.Parameters.Count > 1 Then a2 = pd.Parameters(1).Value
      End If
      If a1 = "" AndAlso convDefault Then
         Dim l = nm.ToLowerInvariant()
         If l = "char" OrElse l = "varchar" OrElse l = "nchar" OrElse l = "nvarchar" OrElse l = "character" Then a1 = "30"
      End If
      Return Make(nm, a1, a2)
   End Function
   ' the wider of two types for CASE/COALESCE/UNION and arithmetic
   Public Shared Function Wider(a As TType, b As TType) As TType
      If a Is Nothing Then Return b
      If b Is Nothing Then Return a
      If a.IsStr AndAlso b.IsStr Then
         Dim l = If(a.Len < 0 OrElse b.Len < 0, -1, Math.Max(a.Len, b.Len))
         Return New TType(If(a.Rank >= b.Rank, a.Name, b.Name), l)
      End If
      If a.IsExact AndAlso b.IsExact AndAlso (a.Name = "decimal" OrElse a.Name = "numeric" OrElse b.Name = "decimal" OrElse b.Name = "numeric") Then
         Dim s = Math.Max(a.Scl, b.Scl), ip = Math.Max(PrecOf(a) - a.Scl, PrecOf(b) - b.Scl)
         Return Dec(ip + s, s)
      End If
      Return If(a.Rank >= b.Rank, a, b)
   End Function
   Public Shared Function PrecOf(t As TType) As Integer
      Select Case t.Name
         Case "decimal", "numeric" : Return t.Prec
         Case "money" : Return 19
         Case "smallmoney" : Return 10
         Case "bigint" : Return 19
         Case "int" : Return 10
         Case "smallint" : Return 5
         Case "tinyint" : Return 3
         Case "bit" : Return 1
      End Select
      Return 18
   End Function
   Public Shared Function OfValue(v As Object) As TType
      If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
      If TypeOf v Is Long OrElse TypeOf v Is Integer Then
         Dim l = CLng(v) : Return If(l > Integer.MaxValue OrElse l < Integer.MinValue, BigInt, Int)
      End If
      If TypeOf v Is Boolean Then Return Bit
      If TypeOf v Is Double OrElse TypeOf v Is Single Then Return Flt
      If TypeOf v Is Decimal Then
         Dim d = CDec(v), s = CInt((Decimal.GetBits(d)(3) >> 16) And &HFF)
         Return Dec(Math.Max(s + 1, d.ToString(CultureInfo.InvariantCulture).Replace("-", "").Replace(".", "").Length), s)
      End If
      If TypeOf v Is DateTime Then Return DateT
      If TypeOf v Is Byte() Then Return New TType("varbinary", Math.Max(1, CType(v, Byte()).Length))
      If TypeOf v Is Guid Then Return New TType("uniqueidentifier")
      Return Str(CStr(v).Length)
   End Function
End Class

Public Module Conv
   Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
   Public Enc1252 As Encoding
   Public ReadOnly Epoch As New DateTime(1900, 1, 1)
   Public Const DateFmt As String = "yyyy-MM-dd HH:mm:ss.fff"
   Public ReadOnly MonNames() As String = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

   Public Function IsNull(v As Object) As Boolean
      Return v Is Nothing OrElse TypeOf v Is DBNull
   End Function

   ' value as stored in/bound to SQLite
   Public Function ToLite(v As Object) As Object
      If IsNull(v) Then Return Nothing
      If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFmt, Inv)
      If TypeOf v Is Decimal Then Return CDbl(v)
      If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
      If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
      If TypeOf v Is Single Then Return CDbl(v)
      If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
      Return v
   End Function

   Function ErrConv(v As Object, t As TType) As SqlErr
      Dim src = If(TypeOf v Is String, "varchar", TType.OfValue(v).Name)
      If t.IsDate AndAlso TypeOf v Is String Then Return New SqlErr(241, "Conversion failed when converting date and/or time from character string.", 16, True)
      If t.IsExact OrElse t.Name = "float" OrElse t.Name = "real" Then Return New SqlErr(8114, "Error converting data type " & src & " to " & t.Name & ".", 16, True)
      Return New SqlErr(245, "Conversion failed when converting the " & src & " value '" & CStr(If(TypeOf v Is DateTime, CDate(v).ToString(DateFmt), v.ToString())) & "' to data type " & t.Name & ".", 16, True)
   End Function

   Public Function ParseNum(s As String, ByRef d As Decimal) As Boolean
      s = s.Trim()
      If s = "" Then Return False
      Return Decimal.TryParse(s, NumberStyles.Float, Inv, d)
   End Function

   ' T-SQL CONVERT/implicit conversion of a value to type t. strict: column assignment (truncation is an error).
   Public Function ToType(v As Object, t As TType, Optional style As Integer = -1, Optional strict As Boolean = False) As Object
      If IsNull(v) Then Return Nothing
      If t Is Nothing Then Return v
      If TypeOf v Is Boolean Then v = If(CBool(v), 1L, 0L)
      If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then v = CLng(v)
      If TypeOf v Is Single Then v = CDbl(v)
      Select Case t.Name
         Case "int", "bigint", "smallint", "tinyint"
            Dim r As Long
            If TypeOf v Is Long Then
               r = CLng(v)
            ElseIf TypeOf v Is Double Then
               r = CLng(Math.Truncate(CDbl(v)))
            ElseIf TypeOf v Is Decimal Then
               r = CLng(Decimal.Truncate(CDec(v)))
            ElseIf TypeOf v Is String Then
               Dim s = CStr(v).Trim()
               If s = "" Then
                  r = 0
               ElseIf Not Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, r) Then
                  Throw ErrConv(v, t)
               End If
            ElseIf TypeOf v Is DateTime Then
               r = CLng(Math.Floor((CDate(v) - Epoch).TotalDays + 0.5))
            Else
               Throw ErrConv(v, t)
            End If
            Dim lim = If(t.Name = "int", 2147483647L, If(t.Name = "smallint", 32767L, If(t.Name = "tinyint", 255L, Long.MaxValue)))
            If r > lim OrElse r < If(t.Name = "tinyint", 0, -lim - 1) Then Throw New SqlErr(8115, "Arithmetic overflow error converting expression to data type " & t.Name & ".", 16)
            Return r
         Case "bit"
            If TypeOf v Is String Then
               Dim s = CStr(v).Trim().ToUpperInvariant()
               If s = "TRUE" Then Return 1L
               If s = "FALSE" Then Return 0L
               Dim d As Decimal
               If Not ParseNum(s, d) Then Throw ErrConv(v, t)
               Return If(d <> 0, 1L, 0L)
            End If
            Return If(ToDbl(v) <> 0, 1L, 0L)
         Case "decimal", "numeric", "money", "smallmoney"
            Dim d As Decimal
            If TypeOf v Is String Then
               Dim s = CStr(v).Trim()
               If t.Name.EndsWith("money") Then s = s.Replace(",", "").TrimStart("$"c)
               If s = "" AndAlso t.Name.EndsWith("money") Then
                  d = 0
               ElseIf Not ParseNum(s, d) Then
                  Throw ErrConv(v, t)
               End If
            ElseIf TypeOf v Is Double Then
               Dim x = CDbl(v)
               If Double.IsNaN(x) OrElse Math.Abs(x) > 7.9E+28 Then Throw New SqlErr(8115, "Arithmetic overflow error converting float to data type numeric.", 16)
               d = CDec(x)
            ElseIf TypeOf v Is DateTime Then
               d = CDec((CDate(v) - Epoch).TotalDays)
            ElseIf TypeOf v Is Long OrElse TypeOf v Is Decimal Then
               d = CDec(v)
            Else
               Throw ErrConv(v, t)
            End If
            d = Math.Round(d, t.Scl, MidpointRounding.AwayFromZero)
            If t.Name = "decimal" OrElse t.Name = "numeric" Then
               ' The range ends at what .NET Decimal can hold (about 7.9e28, with a scale of at
               ' most 28), and there is no overflow check once precision minus scale exceeds 28,
               ' whereas SQL Server's decimal(38,s) holds up to 38 digits and raises 8115 at its
               ' own limit.
               If Math.Abs(d) >= CDec(Math.Pow(10, Math.Min(28, t.Prec - t.Scale))) AndAlso t.Prec - t.Scale < 29 Then Throw New SqlErr(8115, "Arithmetic overflow error converting " & If(TypeOf v Is String, "varchar", "numeric") & " to data type numeric.", 16)
            End If
            Return d
         Case "float", "real"
            If TypeOf v Is String Then
               Dim s = CStr(v).Trim(), x As Double
               If s = "" Then Return 0.0
               If Not Double.TryParse(s, NumberStyles.Float, Inv, x) Then Throw ErrConv(v, t)
               Return x
            End If
            If TypeOf v Is DateTime Then Return (CDate(v) - Epoch).TotalDays
            If TypeOf v Is Byte() Then Throw ErrConv(v, t)
            Return ToDbl(v)
         Case "datetime", "smalldatetime", "date", "datetime2"
            Dim r As DateTime
            ' A datetime value keeps full DateTime precision here, while SQL Server rounds
            ' datetime to steps of .000, .003 and .007 seconds; for smalldatetime this stub rounds
            ' up only from 30 whole seconds, where SQL Server already rounds up at 29.999.
            If TypeOf v Is DateTime Then
               r = CDate(v)
            ElseIf TypeOf v Is String Then
               r = ParseDate(CStr(v), style)
            ElseIf TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then
               ' This accepts numbers for date and datetime2 as well, whereas SQL Server allows
               ' the number-to-day conversion only for datetime and smalldatetime and raises an
               ' explicit-conversion error for date and datetime2.
               r = Epoch.AddDays(ToDbl(v))
            Else
               Throw ErrConv(v, t)
            End If
            If t.Name = "smalldatetime" Then r = New DateTime(r.Year, r.Month, r.Day, r.Hour, r.Minute, 0).AddMinutes(If(r.Second >= 30, 1, 0))
            If t.Name = "date" Then r = r.Date
            Return r
         Case "char", "varchar", "nchar", "nvarchar", "text", "ntext"
            Dim s = ToStr(v, style)
            Dim l = t.Len
            If l > 0 AndAlso s.Length > l Then
               If strict AndAlso s.Substring(l).Trim(" "c) <> "" Then Throw New SqlErr(8152, "String or binary data would be truncated.", 16)
               ' Every value that is neither a string nor a date gives '*' when it is too long.
               ' SQL Server gives '*' only for integer types going to char or varchar, and raises
               ' an arithmetic overflow error for nchar and nvarchar targets and for decimal,
               ' money and float sources.
               If Not strict AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is DateTime Then Return "*"
               s = s.Substring(0, l)
            End If
            If (t.Name = "char" OrElse t.Name = "nchar") AndAlso l > 0 AndAlso s.Length < l Then s = s.PadRight(l)
            Return s
         Case "binary", "varbinary", "image"
            Dim b As Byte()
            If TypeOf v Is Byte() Then
               b = v
            ElseIf TypeOf v Is String Then
               b = Enc1252.GetBytes(CStr(v))
            ElseIf TypeOf v Is Long Then
               ' Every integer becomes 4 big-endian bytes. SQL Server gives 1 byte for tinyint, 2
               ' for smallint and 8 for bigint, and here a value outside the int range does not
               ' fit CInt at all.
               b = BitConverter.GetBytes(CInt(v)) : Array.Reverse(b)
            Else
               Throw ErrConv(v, t)
            End If
            ' A value shorter than a fixed binary(n) is returned at its own length here, while SQL
            ' Server pads it with zero bytes up to n.
            If t.Len > 0 AndAlso b.Length > t.Len Then
               If strict Then Throw New SqlErr(8152, "String or binary data would be truncated.", 16)
               ReDim Preserve b(t.Len - 1)
            End If
            Return b
         Case "uniqueidentifier"
            If TypeOf v Is Guid Then Return v
            Dim g As Guid
            If TypeOf v Is Byte() AndAlso CType(v, Byte()).Length = 16 Then Return New Guid(CType(v, Byte()))
            If Guid.TryParse(CStr(v), g) Then Return g
            Throw New SqlErr(8169, "Conversion failed when converting from a character string to uniqueidentifier.", 16, True)
      End Select
      Return v
   End Function

   Public Function ToDbl(v As Object) As Double
      If TypeOf v Is String Then
         Dim d As Double
         If Double.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, d) Then Return d
         Throw ErrConv(v, TType.Flt)
      End If
      If TypeOf v Is DateTime Then Return (CDate(v) - Epoch).TotalDays
      Return Convert.ToDouble(v, Inv)
   End Function

   Public Function FmtFloat(d As Double) As String
      If d = Math.Floor(d) AndAlso Math.Abs(d) < 1000000.0 Then Return d.ToString("0", Inv)
      Dim s = d.ToString("G6", Inv)
      If s.Contains("E") Then
         Dim m = s.Substring(0, s.IndexOf("E"c)), ex = CInt(s.Substring(s.IndexOf("E"c) + 1))
         Return m & "e" & If(ex < 0, "-", "+") & Math.Abs(ex).ToString("000")
      End If
      Return s
   End Function

   Public Function ToStr(v As Object, Optional style As Integer = -1) As String
      If TypeOf v Is String Then Return CStr(v)
      If TypeOf v Is DateTime Then Return FmtDate(CDate(v), style)
      If TypeOf v Is Double Then Return FmtFloat(CDbl(v))
      If TypeOf v Is Decimal Then Return CDec(v).ToString(Inv)
      If TypeOf v Is Byte() Then Return Enc1252.GetString(CType(v, Byte()))
      If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
      Return Convert.ToString(v, Inv)
   End Function

   Public Function FmtDate(d As DateTime, style As Integer) As String
      Dim h12 = Function() As String
                   Dim h = d.Hour Mod 12 : If h = 0 Then h = 12
                   Return h.ToString().PadLeft(2) & ":" & d.ToString("mm") & If(d.Hour < 12, "AM", "PM")
                End Function
      Select Case style
         Case -1, 0, 100 : Return MonNames(d.Month - 1) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " & h12()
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
         Case 6 : Return d.ToString("dd ", Inv) & MonNames(d.Month - 1) & d.ToString(" yy", Inv)
         Case 106 : Return d.ToString("dd ", Inv) & MonNames(d.Month - 1) & d.ToString(" yyyy", Inv)
         Case 8, 108 : Return d.ToString("HH:mm:ss", Inv)
         Case 10 : Return d.ToString("MM-dd-yy", Inv)
         Case 110 : Return d.ToString("MM-dd-yyyy", Inv)
         Case 11 : Return d.ToString("yy/MM/dd", Inv)
         Case 111 : Return d.ToString("yyyy/MM/dd", Inv)
         Case 12 : Return d.ToString("yyMMdd", Inv)
         Case 112 : Return d.ToString("yyyyMMdd", Inv)
         Case 14, 114 : Return d.ToString("HH:mm:ss:fff", Inv)
         Case 20, 120 : Return d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
         Case 21, 121, 25 : Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
         Case 23 : Return d.ToString("yyyy-MM-dd", Inv)
         ' Milliseconds are always written here, whereas SQL Server leaves out the fraction for
         ' styles 126 and 127 when it is zero.
         Case 126, 127 : Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv)
         Case 9, 109 : Return MonNames(d.Month - 1) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " & (If(d.Hour Mod 12 = 0, 12, d.Hour Mod 12)).ToString().PadLeft(2) & d.ToString(":mm:ss:fff", Inv) & If(d.Hour < 12, "AM", "PM")
      End Select
      ' Valid SQL Server styles that have no case above, such as 7 and 107, end up here, as do
      ' style numbers SQL Server rejects with an error.
      Return d.ToString(DateFmt, Inv)
   End Function

   ReadOnly DateForms() As String = {"yyyyMMdd", "yyyyMMdd HH:mm", "yyyyMMdd H:mm", "yyyyMMdd HH:mm:ss", "yyyyMMdd H:mm:ss", "yyyyMMdd HH:mm:ss.fff", "yyyyMMdd HH:mm:ss.ff", "yyyyMMdd HH:mm:ss.f", "yyyyMMdd HH:mm.ss", "yyyyMMdd H:mm.ss",
      "yyyy-MM-dd", "yyyy-MM-dd HH:mm", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss.ff", "yyyy-MM-dd HH:mm:ss.f", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss.fffffff", "yyyy-MM-ddTHH:mm:ss.fffffff",
      "yyyy-M-d", "yyyy-M-d H:mm:ss", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "yyyy.MM.dd", "HH:mm", "HH:mm:ss", "H:mm", "H:mm:ss", "yyyyMMddHHmmss"}

   Public Function ParseDate(s0 As String, Optional style As Integer = -1) As DateTime
      Dim s = s0.Trim()
      If s = "" Then Return Epoch
      Dim r As DateTime
      If style = 103 OrElse style = 3 OrElse style = 104 OrElse style = 4 OrElse style = 105 OrElse style = 5 Then
         If DateTime.TryParseExact(s, {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yy", "d/M/yy", "dd.MM.yyyy", "dd-MM-yyyy", "dd/MM/yyyy HH:mm:ss", "dd/MM/yyyy HH:mm", "d/M/yyyy H:mm:ss", "dd.MM.yy", "dd-MM-yy"}, Inv, DateTimeStyles.None, r) Then Return FixTime(r, s)
      End If
      If DateTime.TryParseExact(s, DateForms, Inv, DateTimeStyles.None, r) Then Return FixTime(r, s)
      ' 12-hour forms such as 'yyyyMMdd hh:mm' with AM/PM and the default mdy language forms
      If DateTime.TryParseExact(s, {"yyyyMMdd hh:mmtt", "yyyyMMdd h:mmtt", "yyyyMMdd hh:mm tt", "MM/dd/yyyy", "M/d/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "MM/dd/yy", "MM-dd-yyyy", "MMM d yyyy h:mmtt", "MMM d yyyy  h:mmtt", "MMM  d yyyy  h:mmtt", "MMM  d yyyy h:mmtt", "MMM d yyyy", "d MMM yyyy", "MMMM d, yyyy"}, Inv, DateTimeStyles.AllowWhiteSpaces, r) Then Return r
      If DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, r) Then Return r
      Throw New SqlErr(241, "Conversion failed when converting date and/or time from character string.", 16, True)
   End Function

   Function FixTime(r As DateTime, s As String) As DateTime
      If r.Year = 1 OrElse (Not s.Contains("-") AndAlso Not s.Contains("/") AndAlso s.Length <= 8 AndAlso s.Contains(":")) Then Return Epoch.Add(r.TimeOfDay)
      Return r
   End Function

   ' value from SQLite (or anywhere) to the .NET value of a column of type t, without errors for odd data
   Public Function FromLite(o As Object, t As TType) As Object
      If IsNull(o) Then Return Nothing
      If t Is Nothing Then Return o
      Try
         If t.IsStr AndAlso TypeOf o Is Double Then Return FmtFloat(CDbl(o))
         If (t.Name = "varchar" OrElse t.Name = "nvarchar" OrElse t.Name = "text" OrElse t.Name = "ntext") AndAlso TypeOf o Is String Then Return o
         Return ToType(o, t)
      Catch ex As SqlErr
         If t.IsStr Then Return ToStr(o)
         If t.IsNum Then Return If(t.IsExact, CObj(0D), If(t.IsInt, CObj(0L), CObj(0.0)))
         Return Nothing
      End Try
   End Function
End Module
