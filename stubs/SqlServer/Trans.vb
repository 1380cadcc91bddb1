' Stand-in for SQL Server for this project: translates T-SQL expressions and queries (ScriptDom AST)
' into SQLite SQL, inferring the T-SQL type of every expression.
Public Class TExp
   Public Sql As String, T As TType, IsCol As Boolean, Coll As String, Explicit As Boolean, IsNullLit As Boolean, IsStrLit As Boolean
   Public Sub New(s As String, t As TType)
      Sql = s : Me.T = t
   End Sub
End Class

Public Class Src
   Public Alia As String, Table As String, Cols As List(Of ColInfo), Colls As Dictionary(Of String, String), Base As Boolean
End Class

Public Class Scope
   Public Srcs As New List(Of Src), Parent As Scope
   Public Sub New(Optional p As Scope = Nothing)
      Parent = p
   End Sub
End Class

Public Class TQ
   Public Sql As String, Cols As List(Of ColInfo)
End Class

Public Class Tr
   Public S As Session
   Public P As New Dictionary(Of String, Object)
   Dim VarParam As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
   Public VarFuncs As Boolean     ' variables read through _getvar (SELECT @v = ... assignments)
   Public Sub New(s As Session)
      Me.S = s
   End Sub

   Public Shared Function QI(n As String) As String
      Return """" & n.Replace("""", """""") & """"
   End Function
   Public Shared Function Lit(s As String) As String
      Return "'" & s.Replace("'", "''") & "'"
   End Function
   Public Shared Function Eq(a As String, b As String) As Boolean
      Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
   End Function

   Public Function Param(v As Object) As String
      Dim n = "@q" & P.Count
      P(n) = v
      Return n
   End Function

   ' ---------- names
   Public Function ObjName(so As SchemaObjectName) As String
      ' Keeps only the base identifier and drops any schema, database or server part, so "dbo.T"
      ' and "sales.T" name one object here. TableRef below does the same. SQL Server resolves each
      ' schema separately.
      Return so.BaseIdentifier.Value
   End Function

   ' FROM-clause name of a table: returns SQL and the table's columns
   Public Function TableRef(so As SchemaObjectName, ByRef ti As TableInfo) As String
      Return TableRefName(so.BaseIdentifier.Value, ti)
   End Function
   Public Function TableRefName(nm As String, ByRef ti As TableInfo) As String
      Dim tm = S.TrigMap(nm)
      If tm IsNot Nothing Then ti = S.TempInfo(tm) : Return "temp." & QI(tm)
      If nm.StartsWith("#") Then ti = S.TempInfo(nm) : Return "temp." & QI(nm)
      ti = S.Db.Table(nm, S)
      Return QI(If(ti IsNot Nothing, ti.Name, nm))
   End Function

   ' ---------- expressions
   Function Cv(e As TExp) As String
      Return e.Sql
   End Function

   Public Function Ex(e As ScalarExpression, sc As Scope) As TExp
      Dim r = Ex0(e, sc)
      Dim pe = TryCast(e, PrimaryExpression)
      If pe IsNot Nothing AndAlso pe.Collation IsNot Nothing Then
         Dim c = CollOf(pe.Collation.Value)
         r = New TExp("(" & r.Sql & " COLLATE " & c & ")", r.T) With {.Coll = c, .Explicit = True}
      End If
      Return r
   End Function

   Public Shared Function CollOf(n As String) As String
      n = n.ToUpperInvariant()
      If n.Contains("_CS") OrElse n.EndsWith("_BIN") OrElse n.EndsWith("_BIN2") Then Return "TSQLCS"
      If n.Contains("_AI") Then Return "TSQLAI"
      Return "TSQL"
   End Function

   Function Ex0(e As ScalarExpression, sc As Scope) As TExp
      Select Case True
         Case TypeOf e Is ColumnReferenceExpression : Return ColRef(e, sc)
         Case TypeOf e Is StringLiteral
            Dim s = CType(e, StringLiteral)
            Return New TExp(Lit(s.Value), New TType(If(s.IsNational, "nvarchar", "varchar"), Math.Max(1, s.Value.Length))) With {.IsStrLit = True}
         Case TypeOf e Is IntegerLiteral
            Dim v = CType(e, IntegerLiteral).Value, l As Long
            If Long.TryParse(v, l) AndAlso (l > Integer.MaxValue) Then Return New TExp(v, TType.Dec(v.Length, 0))
            Return New TExp(v, TType.Int)
         Case TypeOf e Is NumericLiteral
            Dim v = CType(e, NumericLiteral).Value
            If v.ToUpperInvariant().Contains("E") Then Return New TExp(v, TType.Flt)
            Dim dp = v.IndexOf("."c), sc2 = If(dp < 0, 0, v.Length - dp - 1)
            Return New TExp(If(v.StartsWith("."), "0" & v, v), TType.Dec(Math.Max(v.Replace(".", "").TrimStart("0"c).Length, sc2 + 1), sc2))
         Case TypeOf e Is RealLiteral : Return New TExp(CType(e, RealLiteral).Value, TType.Flt)
         Case TypeOf e Is MoneyLiteral : Return New TExp(CType(e, MoneyLiteral).Value.TrimStart("$"c), TType.Money)
         Case TypeOf e Is NullLiteral : Return New TExp("NULL", Nothing) With {.IsNullLit = True}
         Case TypeOf e Is BinaryLiteral
            Dim v = CType(e, BinaryLiteral).Value.Substring(2)
            If v.Length Mod 2 = 1 Then v = "0" & v
            Return New TExp("X'" & v & "'", New TType("varbinary", Math.Max(1, v.Length \ 2)))
         Case TypeOf e Is VariableReference : Return VarRef(CType(e, VariableReference).Name)
         Case TypeOf e Is GlobalVariableExpression : Return GlobalVar(CType(e, GlobalVariableExpression).Name)
         Case TypeOf e Is ParenthesisExpression
            Dim x = Ex(CType(e, ParenthesisExpression).Expression, sc)
            Return New TExp("(" & x.Sql & ")", x.T) With {.Coll = x.Coll, .Explicit = x.Explicit, .IsNullLit = x.IsNullLit, .IsStrLit = x.IsStrLit}
         Case TypeOf e Is UnaryExpression
            Dim u = CType(e, UnaryExpression), x = Ex(u.Expression, sc)
            Select Case u.UnaryExpressionType
               Case UnaryExpressionType.Negative : Return New TExp("(-" & x.Sql & ")", x.T)
               Case UnaryExpressionType.BitwiseNot : Return New TExp("(~" & x.Sql & ")", x.T)
               Case Else : Return x
            End Select
         Case TypeOf e Is BinaryExpression : Return BinEx(e, sc)
         Case TypeOf e Is FunctionCall : Return Func(e, sc)
         Case TypeOf e Is CastCall
            Dim c = CType(e, CastCall)
            Return ConvertEx(TType.FromRef(c.DataType, True), Ex(c.Parameter, sc), Nothing)
         Case TypeOf e Is ConvertCall
            Dim c = CType(e, ConvertCall)
            Return ConvertEx(TType.FromRef(c.DataType, True), Ex(c.Parameter, sc), If(c.Style Is Nothing, Nothing, Ex(c.Style, sc)))
         Case TypeOf e Is CoalesceExpression
            Dim xs = CType(e, CoalesceExpression).Expressions.Select(Function(x) Ex(x, sc)).ToList()
            Dim t As TType = Nothing
            For Each x In xs : t = TType.Wider(t, x.T) : Next
            Return New TExp("coalesce(" & String.Join(", ", xs.Select(Function(x) ArgFor(x, t))) & ")", t) With {.Coll = xs.Select(Function(x) x.Coll).FirstOrDefault(Function(c) c IsNot Nothing)}
         Case TypeOf e Is NullIfExpression
            Dim n = CType(e, NullIfExpression), a = Ex(n.FirstExpression, sc), b = Ex(n.SecondExpression, sc)
            Return New TExp("(CASE WHEN " & Cmp(a, b, "=") & " THEN NULL ELSE " & a.Sql & " END)", a.T)
         Case TypeOf e Is IIfCall
            Dim c = CType(e, IIfCall), a = Ex(c.ThenExpression, sc), b = Ex(c.ElseExpression, sc)
            Return New TExp("(CASE WHEN " & Bo(c.Predicate, sc) & " THEN " & a.Sql & " ELSE " & b.Sql & " END)", TType.Wider(a.T, b.T))
         Case TypeOf e Is SearchedCaseExpression
            Dim c = CType(e, SearchedCaseExpression)
            Dim sb As New StringBuilder("(CASE"), t As TType = Nothing, co As String = Nothing
            Dim thens As New List(Of TExp)
            For Each w In c.WhenClauses
               Dim th = Ex(w.ThenExpression, sc) : thens.Add(th) : t = TType.Wider(t, th.T) : If co Is Nothing Then co = th.Coll
               sb.Append(" WHEN " & Bo(w.WhenExpression, sc) & " THEN " & th.Sql)
            Next
            If c.ElseExpression IsNot Nothing Then
               Dim el = Ex(c.ElseExpression, sc) : t = TType.Wider(t, el.T) : sb.Append(" ELSE " & el.Sql)
            End If
            Return New TExp(sb.Append(" END)").ToString(), CaseType(t, thens)) With {.Coll = co}
         Case TypeOf e Is SimpleCaseExpression
            Dim c = CType(e, SimpleCaseExpression), inp = Ex(c.InputExpression, sc)
            Dim sb As New StringBuilder("(CASE"), t As TType = Nothing
            Dim thens As New List(Of TExp)
            For Each w In c.WhenClauses
               Dim th = Ex(w.ThenExpression, sc) : thens.Add(th) : t = TType.Wider(t, th.T)
               sb.Append(" WHEN " & Cmp(inp, Ex(w.WhenExpression, sc), "=") & " THEN " & th.Sql)
            Next
            If c.ElseExpression IsNot Nothing Then
               Dim el = Ex(c.ElseExpression, sc) : t = TType.Wider(t, el.T) : sb.Append(" ELSE " & el.Sql)
            End If
            Return New TExp(sb.Append(" END)").ToString(), CaseType(t, thens))
         Case TypeOf e Is ScalarSubquery
            Dim q = Qry(CType(e, ScalarSubquery).QueryExpression, New Scope(sc))
            Dim t = If(q.Cols IsNot Nothing AndAlso q.Cols.Count > 0, q.Cols(0).T, Nothing)
            Return New TExp("(" & q.Sql & ")", t)
         Case TypeOf e Is LeftFunctionCall
            Dim ps = CType(e, LeftFunctionCall).Parameters, a = Ex(ps(0), sc)
            Return New TExp("_left(" & a.Sql & ", " & Ex(ps(1), sc).Sql & ")", StrT(a.T)) With {.Coll = a.Coll}
         Case TypeOf e Is RightFunctionCall
            Dim ps = CType(e, RightFunctionCall).Parameters, a = Ex(ps(0), sc)
            Return New TExp("_right(" & a.Sql & ", " & Ex(ps(1), sc).Sql & ")", StrT(a.T)) With {.Coll = a.Coll}
         Case TypeOf e Is IdentifierLiteral
            Return New TExp(Lit(CType(e, IdentifierLiteral).Value), TType.Str(10))
      End Select
      ' Any expression kind not listed above raises error 102 here, though SQL Server evaluates
      ' many more kinds, such as window functions and AT TIME ZONE.
      Throw New SqlErr(102, "The stand-in does not support the expression " & e.GetType().Name & ".", 15, True)
   End Function

   Shared Function CaseType(t As TType, thens As List(Of TExp)) As TType
      Return t
   End Function

   Shared Function StrT(t As TType) As TType
      If t IsNot Nothing AndAlso t.IsStr Then Return New TType(If(t.IsUni, "nvarchar", "varchar"), If(t.Name = "text" OrElse t.Name = "ntext", -1, t.Len))
      Return TType.Str(30)
   End Function

   ' argument converted to the common type t where dates/strings mix
   Function ArgFor(x As TExp, t As TType) As String
      If t IsNot Nothing AndAlso t.IsDate AndAlso x.T IsNot Nothing AndAlso x.T.IsStr Then Return "_todate(" & x.Sql & ")"
      Return x.Sql
   End Function

   Public Function VarRef(name As String) As TExp
      Dim v = S.FindVar(name)
      If v Is Nothing Then Throw New SqlErr(137, "Must declare the scalar variable """ & name & """.", 15, True)
      If VarFuncs Then Return New TExp("_getvar(" & Lit(name) & ")", v.T) With {.Coll = If(v.T IsNot Nothing AndAlso v.T.IsStr, "TSQL", Nothing)}
      Dim pn As String = Nothing
      If Not VarParam.TryGetValue(name, pn) Then
         pn = "@v" & VarParam.Count
         VarParam(name) = pn
      End If
      P(pn) = v.Value
      Return New TExp(pn, v.T) With {.Coll = If(v.T IsNot Nothing AndAlso v.T.IsStr, "TSQL", Nothing)}
   End Function

   Function GlobalVar(n As String) As TExp
      Select Case n.ToUpperInvariant()
         ' @@IDENTITY and SCOPE_IDENTITY (see Func) both read the same session value here. In SQL
         ' Server, SCOPE_IDENTITY leaves out identity values generated in other scopes such as
         ' triggers, while @@IDENTITY includes them.
         Case "@@IDENTITY" : Return New TExp(Param(S.Identity), TType.Dec(38, 0))
         Case "@@SPID" : Return New TExp(CStr(S.Spid), TType.SmallInt)
         Case "@@ROWCOUNT" : Return New TExp(CStr(S.RowCount), TType.Int)
         Case "@@FETCH_STATUS" : Return New TExp(CStr(S.FetchStatus), TType.Int)
         Case "@@ERROR" : Return New TExp(CStr(S.LastError), TType.Int)
         Case "@@TRANCOUNT" : Return New TExp(CStr(S.TranCount), TType.Int)
         ' This is a fixed literal, unlike SQL Server, where @@VERSION describes the running
         ' server's build and platform.
         Case "@@VERSION" : Return New TExp(Lit("Microsoft SQL Server 2019 (RTM) - 15.0.2000.5 (X64) stand-in"), New TType("nvarchar", 300))
         Case "@@SERVERNAME" : Return New TExp(Lit(S.Srv.Name), New TType("nvarchar", 128))
         ' This is always us_english, unlike SQL Server, where @@LANGUAGE follows SET LANGUAGE and
         ' the login's default language.
         Case "@@LANGUAGE" : Return New TExp(Lit("us_english"), New TType("nvarchar", 128))
         ' This is always 7 here, even after SET DATEFIRST, which changes @@DATEFIRST in SQL
         ' Server.
         Case "@@DATEFIRST" : Return New TExp("7", New TType("tinyint"))
         Case "@@NESTLEVEL" : Return New TExp(CStr(S.Depth), TType.Int)
         Case "@@MAX_PRECISION" : Return New TExp("38", New TType("tinyint"))
      End Select
      Throw New SqlErr(137, "Must declare the scalar variable """ & n & """.", 15, True)
   End Function

   Function ColRef(c As ColumnReferenceExpression, sc As Scope) As TExp
      If c.MultiPartIdentifier Is Nothing Then Return New TExp("*", Nothing)
      Dim ids = c.MultiPartIdentifier.Identifiers
      Dim col = ids(ids.Count - 1).Value
      Dim qual = If(ids.Count >= 2, ids(ids.Count - 2).Value, Nothing)
      Dim s = sc
      Dim fallback As Src = Nothing
      While s IsNot Nothing
         For Each sr In s.Srcs
            If qual IsNot Nothing AndAlso Not Eq(sr.Alia, qual) AndAlso Not (sr.Table IsNot Nothing AndAlso Eq(sr.Table, qual) AndAlso Eq(sr.Alia, sr.Table)) Then Continue For
            If sr.Cols Is Nothing Then
               If fallback Is Nothing Then fallback = sr
               Continue For
            End If
            Dim ci = sr.Cols.FirstOrDefault(Function(x) Eq(x.Name, col))
            If ci IsNot Nothing Then
               Dim coll As String = Nothing
               If ci.T IsNot Nothing AndAlso ci.T.IsStr Then
                  coll = "TSQL"
                  If sr.Colls IsNot Nothing AndAlso sr.Colls.ContainsKey(ci.Name) Then coll = sr.Colls(ci.Name)
               End If
               Return New TExp(QI(sr.Alia) & "." & QI(ci.Name), ci.T) With {.IsCol = sr.Base, .Coll = coll}
            End If
         Next
         If fallback IsNot Nothing Then Return New TExp(QI(fallback.Alia) & "." & QI(col), Nothing) With {.IsCol = True}
         s = s.Parent
      End While
      Return New TExp(If(qual IsNot Nothing, QI(qual) & ".", "") & QI(col), Nothing) With {.IsCol = True}
   End Function

   Function IsStrish(x As TExp) As Boolean
      Return x.T IsNot Nothing AndAlso x.T.IsStr
   End Function

   Function BinEx(b As BinaryExpression, sc As Scope) As TExp
      Dim a = Ex(b.FirstExpression, sc), c = Ex(b.SecondExpression, sc)
      Dim t = TType.Wider(a.T, c.T)
      Select Case b.BinaryExpressionType
         Case BinaryExpressionType.Add
            If (IsStrish(a) OrElse a.IsNullLit) AndAlso (IsStrish(c) OrElse c.IsNullLit) AndAlso Not (a.IsNullLit AndAlso c.IsNullLit) Then
               Dim l = -1
               If a.T IsNot Nothing AndAlso c.T IsNot Nothing AndAlso a.T.Len > 0 AndAlso c.T.Len > 0 Then l = Math.Min(8000, a.T.Len + c.T.Len)
               If a.T Is Nothing Then l = c.T.Len
               If c.T Is Nothing Then l = a.T.Len
               Dim uni = (a.T IsNot Nothing AndAlso a.T.IsUni) OrElse (c.T IsNot Nothing AndAlso c.T.IsUni)
               Return New TExp("(" & a.Sql & " || " & c.Sql & ")", New TType(If(uni, "nvarchar", "varchar"), l)) With {.Coll = If(a.Coll, c.Coll)}
            End If
            If (a.T IsNot Nothing AndAlso a.T.IsDate) OrElse (c.T IsNot Nothing AndAlso c.T.IsDate) Then
               Return New TExp("_dtadd(" & a.Sql & ", " & c.Sql & ", 1)", If(a.T IsNot Nothing AndAlso a.T.IsDate, a.T, c.T))
            End If
            If a.T IsNot Nothing AndAlso c.T IsNot Nothing AndAlso a.T.IsNum AndAlso c.T.IsNum Then Return New TExp("(" & a.Sql & " + " & c.Sql & ")", ArithT(a.T, c.T, "+"))
            Return New TExp("_add(" & a.Sql & ", " & c.Sql & ")", t)
         Case BinaryExpressionType.Subtract
            If a.T IsNot Nothing AndAlso a.T.IsDate Then
               If c.T IsNot Nothing AndAlso c.T.IsDate Then Return New TExp("_dtadd(" & a.Sql & ", " & c.Sql & ", -2)", TType.DateT)
               Return New TExp("_dtadd(" & a.Sql & ", " & c.Sql & ", -1)", a.T)
            End If
            Return New TExp("(" & NumOp(a) & " - " & NumOp(c) & ")", ArithT(a.T, c.T, "-"))
         Case BinaryExpressionType.Multiply : Return New TExp("(" & NumOp(a) & " * " & NumOp(c) & ")", ArithT(a.T, c.T, "*"))
         Case BinaryExpressionType.Divide : Return New TExp("_div(" & a.Sql & ", " & c.Sql & ", " & If(a.T Is Nothing OrElse c.T Is Nothing, "2", If(a.T.IsInt AndAlso c.T.IsInt, "1", "0")) & ")", ArithT(a.T, c.T, "/"))
         Case BinaryExpressionType.Modulo : Return New TExp("(" & NumOp(a) & " % " & NumOp(c) & ")", ArithT(a.T, c.T, "%"))
         Case BinaryExpressionType.BitwiseAnd : Return New TExp("(" & a.Sql & " & " & c.Sql & ")", t)
         Case BinaryExpressionType.BitwiseOr : Return New TExp("(" & a.Sql & " | " & c.Sql & ")", t)
         Case BinaryExpressionType.BitwiseXor : Return New TExp("((" & a.Sql & " | " & c.Sql & ") - (" & a.Sql & " & " & c.Sql & "))", t)
      End Select
      Throw New SqlErr(102, "Unsupported operator.", 15, True)
   End Function

   Function NumOp(x As TExp) As String
      If x.T IsNot Nothing AndAlso x.T.IsStr Then Return "_tonum(" & x.Sql & ")"
      Return x.Sql
   End Function

   Shared Function ArithT(a As TType, b As TType, op As String) As TType
      If a Is Nothing OrElse b Is Nothing Then Return If(a, b)
      If a.IsStr Then a = TType.Dec(38, 10)
      If b.IsStr Then b = TType.Dec(38, 10)
      If a.Name = "float" OrElse b.Name = "float" OrElse a.Name = "real" OrElse b.Name = "real" Then Return TType.Flt
      If a.IsInt AndAlso b.IsInt Then Return If(a.Rank >= b.Rank, If(a.Name = "bit", TType.Int, a), If(b.Name = "bit", TType.Int, b))
      If (a.Name.EndsWith("money") OrElse a.IsInt) AndAlso (b.Name.EndsWith("money") OrElse b.IsInt) Then Return TType.Money
      Dim p1 = TType.PrecOf(a), s1 = a.Scl, p2 = TType.PrecOf(b), s2 = b.Scl
      Select Case op
         Case "*" : Return TType.Dec(Math.Min(38, p1 + p2 + 1), Math.Min(s1 + s2, 20))
         Case "/" : Return TType.Dec(38, Math.Max(6, Math.Min(s1 + p2 + 1, 20)))
         Case Else : Return TType.Dec(Math.Min(38, Math.Max(s1, s2) + Math.Max(p1 - s1, p2 - s2) + 1), Math.Max(s1, s2))
      End Select
   End Function

   Function ConvertEx(t As TType, x As TExp, style As TExp) As TExp
      Dim st = If(style Is Nothing, "-1", style.Sql)
      Return New TExp("_convert(" & Lit(t.ToString()) & ", " & x.Sql & ", " & st & ", " & Lit(If(x.T Is Nothing, "", x.T.ToString())) & ")", t) With {.Coll = If(t.IsStr, If(x.Coll, "TSQL"), Nothing)}
   End Function

   Function Arg(f As FunctionCall, i As Integer, sc As Scope) As TExp
      If i >= f.Parameters.Count Then Return New TExp("NULL", Nothing) With {.IsNullLit = True}
      Return Ex(f.Parameters(i), sc)
   End Function

   Function PartName(f As FunctionCall) As String
      Dim p = f.Parameters(0)
      If TypeOf p Is ColumnReferenceExpression Then Return Lit(CType(p, ColumnReferenceExpression).MultiPartIdentifier.Identifiers(0).Value.ToLowerInvariant())
      If TypeOf p Is IdentifierLiteral Then Return Lit(CType(p, IdentifierLiteral).Value.ToLowerInvariant())
      If TypeOf p Is StringLiteral Then Return Lit(CType(p, StringLiteral).Value.ToLowerInvariant())
      Return Lit("day")
   End Function

   Function Func(f As FunctionCall, sc As Scope) As TExp
      Dim nm = f.FunctionName.Value.ToLowerInvariant()
      Dim schema As String = Nothing
      ' Only the presence of a call target is recorded, so the schema name itself is ignored and
      ' "dbo.f" and "other.f" reach the same function. SQL Server resolves a user-defined function
      ' within the named schema.
      If f.CallTarget IsNot Nothing Then schema = "x"
      Dim n = f.Parameters.Count
      Dim A = Function(i As Integer) Arg(f, i, sc)
      Dim all = Function() String.Join(", ", f.Parameters.Select(Function(x) Ex(x, sc).Sql))
      If schema Is Nothing OrElse Not S.Db.IsUdf(nm) Then
         Select Case nm
            Case "getdate", "current_timestamp", "sysdatetime", "getutcdate" : Return New TExp(If(nm = "getutcdate", "_getutcdate()", "getdate()"), TType.DateT)
            Case "dateadd"
               Dim d = A(2) : Return New TExp("_dateadd(" & PartName(f) & ", " & A(1).Sql & ", " & d.Sql & ")", If(d.T IsNot Nothing AndAlso d.T.IsDate, d.T, TType.DateT))
            Case "datediff" : Return New TExp("_datediff(" & PartName(f) & ", " & A(1).Sql & ", " & A(2).Sql & ")", TType.Int)
            Case "datepart" : Return New TExp("_datepart(" & PartName(f) & ", " & A(1).Sql & ")", TType.Int)
            Case "datename" : Return New TExp("_datename(" & PartName(f) & ", " & A(1).Sql & ")", New TType("nvarchar", 30))
            Case "year", "month", "day" : Return New TExp("_datepart(" & Lit(nm) & ", " & A(0).Sql & ")", TType.Int)
            Case "isdate" : Return New TExp("_isdate(" & A(0).Sql & ")", TType.Int)
            Case "datalength"
               Dim x = A(0) : Return New TExp("_datalength(" & x.Sql & ", " & If(x.T IsNot Nothing AndAlso x.T.IsUni, 2, 1) & ")", TType.Int)
            Case "len" : Return New TExp("_len(" & A(0).Sql & ")", TType.Int)
            Case "substring"
               Dim x = A(0) : Return New TExp("_substring(" & x.Sql & ", " & A(1).Sql & ", " & A(2).Sql & ")", StrT(x.T)) With {.Coll = x.Coll}
            Case "ltrim", "rtrim", "trim"
               Dim x = A(0) : Return New TExp(nm & "(" & x.Sql & ", ' ')", StrT(x.T)) With {.Coll = x.Coll}
            Case "upper", "lower", "reverse"
               Dim x = A(0) : Return New TExp("_" & nm & "(" & x.Sql & ")", StrT(x.T)) With {.Coll = x.Coll}
            Case "replace"
               Dim x = A(0) : Return New TExp("_replace(" & x.Sql & ", " & A(1).Sql & ", " & A(2).Sql & ")", New TType(If(x.T IsNot Nothing AndAlso x.T.IsUni, "nvarchar", "varchar"), 8000)) With {.Coll = x.Coll}
            Case "charindex" : Return New TExp("_charindex(" & all() & ")", TType.Int)
            Case "patindex" : Return New TExp("_patindex(" & all() & ")", TType.Int)
            Case "replicate" : Return New TExp("_replicate(" & all() & ")", TType.Str(8000))
            Case "space" : Return New TExp("_replicate(' ', " & A(0).Sql & ")", TType.Str(8000))
            Case "stuff" : Return New TExp("_stuff(" & all() & ")", StrT(A(0).T))
            Case "str" : Return New TExp("_str(" & all() & ")", TType.Str(10))
            Case "quotename" : Return New TExp("_quotename(" & all() & ")", New TType("nvarchar", 258))
            Case "ascii", "unicode" : Return New TExp("_ascii(" & A(0).Sql & ")", TType.Int)
            Case "char", "nchar" : Return New TExp("char(" & A(0).Sql & ")", TType.Str(1))
            Case "isnumeric" : Return New TExp("_isnumeric(" & A(0).Sql & ")", TType.Int)
            Case "isnull"
               Dim a0 = A(0), a1 = A(1)
               Return New TExp("coalesce(" & a0.Sql & ", " & ArgFor(a1, a0.T) & ")", If(a0.T, a1.T)) With {.Coll = If(a0.Coll, a1.Coll)}
            Case "round"
               Dim x = A(0) : Return New TExp("_round(" & x.Sql & ", " & A(1).Sql & ", " & If(n > 2, A(2).Sql, "0") & ")", If(x.T IsNot Nothing AndAlso x.T.IsStr, TType.Flt, x.T))
            Case "abs", "sign"
               Dim x = A(0) : Return New TExp(nm & "(" & x.Sql & ")", x.T)
            Case "ceiling", "floor"
               Dim x = A(0) : Return New TExp("_" & nm & "(" & x.Sql & ")", If(x.T IsNot Nothing AndAlso x.T.IsExact, TType.Dec(TType.PrecOf(x.T), 0), x.T))
            Case "power", "sqrt", "exp", "log", "log10", "pi", "sin", "cos", "tan", "atan", "asin", "acos"
               Return New TExp(If(nm = "power", "pow", If(nm = "log", "ln", nm)) & "(" & all() & ")", If(nm = "power" AndAlso A(0).T IsNot Nothing, A(0).T, TType.Flt))
            Case "rand" : Return New TExp("_rand(" & If(n > 0, A(0).Sql, "NULL") & ")", TType.Flt)
            Case "newid" : Return New TExp("_newid()", New TType("uniqueidentifier"))
            Case "object_id" : Return New TExp("_object_id(" & all() & ")", TType.Int)
            Case "object_name" : Return New TExp("_object_name(" & all() & ")", New TType("nvarchar", 128))
            Case "col_length" : Return New TExp("_col_length(" & all() & ")", TType.SmallInt)
            Case "ident_current" : Return New TExp("_ident_current(" & all() & ")", TType.Dec(38, 0))
            Case "scope_identity" : Return New TExp(Param(S.Identity), TType.Dec(38, 0))
            ' Any argument is ignored and the current database name is returned. In SQL Server,
            ' DB_NAME(id) returns the name of the database with that id.
            Case "db_name" : Return New TExp(Lit(S.Db.Name), New TType("nvarchar", 128))
            ' This is a fixed id that ignores any argument, unlike SQL Server, where DB_ID returns
            ' the actual id of the current or named database.
            Case "db_id" : Return New TExp("5", TType.SmallInt)
            ' Any argument is ignored here, whereas SQL Server's USER_NAME(id) returns the name of
            ' the user with that id.
            Case "user_name", "current_user", "user" : Return New TExp(Lit(S.UserName), New TType("nvarchar", 128))
            Case "suser_sname", "suser_name", "system_user", "original_login" : Return New TExp(Lit(S.LoginName), New TType("nvarchar", 128))
            Case "host_name" : Return New TExp(Lit(Environment.MachineName), New TType("nvarchar", 128))
            ' This is a fixed literal, unlike SQL Server, where APP_NAME returns the application
            ' name the client supplied in its connection.
            Case "app_name" : Return New TExp(Lit("Core .Net SqlClient Data Provider"), New TType("nvarchar", 128))
            Case "is_member", "is_srvrolemember" : Return New TExp("_is_member(" & all() & ")", TType.Int)
            ' The session's user id is emitted even when a name is passed. SQL Server's
            ' USER_ID('name') returns the id of the named user.
            Case "user_id" : Return New TExp(CStr(S.UserId), TType.SmallInt)
            ' The result is always typed varchar(8000), while SQL Server's CONCAT returns nvarchar
            ' when any argument is nvarchar.
            Case "concat" : Return New TExp("(" & String.Join(" || ", f.Parameters.Select(Function(x) "coalesce(" & Ex(x, sc).Sql & ", '')")) & ")", TType.Str(8000))
            Case "count", "count_big"
               If n = 0 OrElse (TypeOf f.Parameters(0) Is ColumnReferenceExpression AndAlso CType(f.Parameters(0), ColumnReferenceExpression).ColumnType = ColumnType.Wildcard) Then Return New TExp("count(*)", If(nm = "count", TType.Int, TType.BigInt))
               Return New TExp("count(" & Dist(f) & A(0).Sql & ")", If(nm = "count", TType.Int, TType.BigInt))
            Case "sum"
               Dim x = A(0), t = x.T
               If t IsNot Nothing AndAlso t.IsInt Then t = If(t.Name = "bigint", t, TType.Int)
               If t IsNot Nothing AndAlso (t.Name = "decimal" OrElse t.Name = "numeric") Then t = TType.Dec(38, t.Scale)
               If t IsNot Nothing AndAlso t.Name = "smallmoney" Then t = TType.Money
               Return New TExp("sum(" & Dist(f) & NumOp(x) & ")", t)
            Case "avg"
               Dim x = A(0), t = x.T
               If t IsNot Nothing AndAlso t.IsInt Then Return New TExp("CAST(avg(" & Dist(f) & x.Sql & ") AS INTEGER)", TType.Int)
               If t IsNot Nothing AndAlso (t.Name = "decimal" OrElse t.Name = "numeric") Then t = TType.Dec(38, Math.Max(6, t.Scale))
               Return New TExp("avg(" & Dist(f) & NumOp(x) & ")", t)
            Case "min", "max"
               Dim x = A(0) : Return New TExp(nm & "(" & If(x.IsCol OrElse x.Explicit OrElse Not IsStrish(x), x.Sql, x.Sql & " COLLATE " & If(x.Coll, "TSQL")) & ")", x.T) With {.Coll = x.Coll}
         End Select
      End If
      If S.Db.IsUdf(nm) Then
         Dim rt = S.Db.UdfType(nm, S)
         S.EnsureUdf(nm)
         Return New TExp(QI(nm) & "(" & all() & ")", rt)
      End If
      Throw New SqlErr(195, "'" & f.FunctionName.Value & "' is not a recognized built-in function name.", 15, True)
   End Function

   Function Dist(f As FunctionCall) As String
      Return If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
   End Function

   ' ---------- predicates
   Public Function Cmp(a As TExp, b As TExp, op As String) As String
      Dim x = a.Sql, y = b.Sql
      Dim ad = a.T IsNot Nothing AndAlso a.T.IsDate, bd = b.T IsNot Nothing AndAlso b.T.IsDate
      If ad AndAlso Not bd AndAlso (b.T Is Nothing OrElse b.T.IsStr) Then y = "_todate(" & y & ")"
      If bd AndAlso Not ad AndAlso (a.T Is Nothing OrElse a.T.IsStr) Then x = "_todate(" & x & ")"
      If ad AndAlso b.T IsNot Nothing AndAlso b.T.IsNum Then y = "_todate(" & y & ")"
      If bd AndAlso a.T IsNot Nothing AndAlso a.T.IsNum Then x = "_todate(" & x & ")"
      Dim an = a.T IsNot Nothing AndAlso a.T.IsNum, bn = b.T IsNot Nothing AndAlso b.T.IsNum
      If an AndAlso IsStrish(b) Then y = "_tonum(" & y & ")"
      If bn AndAlso IsStrish(a) Then x = "_tonum(" & x & ")"
      Dim strs = (IsStrish(a) OrElse a.T Is Nothing) AndAlso (IsStrish(b) OrElse b.T Is Nothing) AndAlso (IsStrish(a) OrElse IsStrish(b))
      If strs AndAlso Not a.IsCol AndAlso Not b.IsCol AndAlso Not a.Explicit AndAlso Not b.Explicit Then y = y & " COLLATE " & If(a.Coll, If(b.Coll, "TSQL"))
      If op = "!=" Then op = "<>"
      If op = "!<" Then op = ">="
      If op = "!>" Then op = "<="
      Return x & " " & op & " " & y
   End Function

   Public Function Bo(b As BooleanExpression, sc As Scope) As String
      Select Case True
         Case TypeOf b Is BooleanComparisonExpression
            Dim c = CType(b, BooleanComparisonExpression)
            Dim op = ""
            Select Case c.ComparisonType
               Case BooleanComparisonType.Equals : op = "="
               Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : op = "<>"
               Case BooleanComparisonType.GreaterThan : op = ">"
               Case BooleanComparisonType.LessThan : op = "<"
               Case BooleanComparisonType.GreaterThanOrEqualTo : op = ">="
               Case BooleanComparisonType.LessThanOrEqualTo : op = "<="
               Case BooleanComparisonType.NotLessThan : op = ">="
               Case BooleanComparisonType.NotGreaterThan : op = "<="
               Case Else : op = "="
            End Select
            Return "(" & Cmp(Ex(c.FirstExpression, sc), Ex(c.SecondExpression, sc), op) & ")"
         Case TypeOf b Is BooleanBinaryExpression
            Dim c = CType(b, BooleanBinaryExpression)
            Return "(" & Bo(c.FirstExpression, sc) & If(c.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Bo(c.SecondExpression, sc) & ")"
         Case TypeOf b Is BooleanNotExpression : Return "(NOT " & Bo(CType(b, BooleanNotExpression).Expression, sc) & ")"
         Case TypeOf b Is BooleanParenthesisExpression : Return "(" & Bo(CType(b, BooleanParenthesisExpression).Expression, sc) & ")"
         Case TypeOf b Is BooleanIsNullExpression
            Dim c = CType(b, BooleanIsNullExpression)
            Return "(" & Ex(c.Expression, sc).Sql & If(c.IsNot, " IS NOT NULL)", " IS NULL)")
         Case TypeOf b Is LikePredicate
            Dim c = CType(b, LikePredicate), a = Ex(c.FirstExpression, sc)
            Dim esc = If(c.EscapeExpression Is Nothing, "NULL", Ex(c.EscapeExpression, sc).Sql)
            Return "(" & If(c.NotDefined, "NOT ", "") & "_like(" & a.Sql & ", " & Ex(c.SecondExpression, sc).Sql & ", " & esc & ", " & Lit(If(a.Coll, "TSQL")) & "))"
         Case TypeOf b Is InPredicate
            Dim c = CType(b, InPredicate), a = Ex(c.Expression, sc)
            If c.Subquery IsNot Nothing Then
               Dim q = Qry(c.Subquery.QueryExpression, New Scope(sc))
               Dim lhs = a.Sql
               If IsStrish(a) AndAlso Not a.IsCol AndAlso Not a.Explicit Then lhs &= " COLLATE " & If(a.Coll, "TSQL")
               Return "(" & lhs & If(c.NotDefined, " NOT IN (", " IN (") & q.Sql & "))"
            End If
            Dim parts = c.Values.Select(Function(v) "(" & Cmp(a, Ex(v, sc), "=") & ")")
            Return If(c.NotDefined, "(NOT (", "((") & String.Join(" OR ", parts) & "))"
         Case TypeOf b Is ExistsPredicate
            Dim q = Qry(CType(b, ExistsPredicate).Subquery.QueryExpression, New Scope(sc))
            Return "(EXISTS (" & q.Sql & "))"
         Case TypeOf b Is BooleanTernaryExpression
            Dim c = CType(b, BooleanTernaryExpression), a = Ex(c.FirstExpression, sc)
            Dim r = "(" & Cmp(a, Ex(c.SecondExpression, sc), ">=") & " AND " & Cmp(a, Ex(c.ThirdExpression, sc), "<=") & ")"
            Return If(c.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, "(NOT " & r & ")", r)
         Case TypeOf b Is UpdateCall
            Dim c = CType(b, UpdateCall).Identifier.Value
            Return If(S.TrigUpdated IsNot Nothing AndAlso (S.TrigUpdated.Count = 0 OrElse S.TrigUpdated.Contains(c)), "1", "0")
      End Select
      Throw New SqlErr(102, "The stand-in does not support the condition " & b.GetType().Name & ".", 15, True)
   End Function

   ' ---------- queries
   Public Function Qry(q As QueryExpression, sc As Scope, Optional limit As Long = 0) As TQ
      Dim r As TQ
      Select Case True
         Case TypeOf q Is QuerySpecification
            r = Spec(q, sc, limit)
            Return r
         Case TypeOf q Is QueryParenthesisExpression
            r = Qry(CType(q, QueryParenthesisExpression).QueryExpression, sc)
            If q.OrderByClause IsNot Nothing OrElse limit > 0 Then
               Dim inner As New Scope(sc.Parent)
               inner.Srcs.Add(New Src With {.Alia = "_p", .Cols = r.Cols})
               r.Sql = "SELECT * FROM (" & r.Sql & ") AS ""_p""" & OrderBy(q.OrderByClause, inner, r.Cols, True) & If(limit > 0, " LIMIT " & limit, "")
            End If
            Return r
         Case TypeOf q Is BinaryQueryExpression
            Dim bq = CType(q, BinaryQueryExpression)
            Dim a = Qry(bq.FirstQueryExpression, New Scope(sc.Parent)), b = Qry(bq.SecondQueryExpression, New Scope(sc.Parent))
            Dim op = ""
            Select Case bq.BinaryQueryExpressionType
               Case BinaryQueryExpressionType.Union : op = If(bq.All, " UNION ALL ", " UNION ")
               Case BinaryQueryExpressionType.Except : op = " EXCEPT "
               Case BinaryQueryExpressionType.Intersect : op = " INTERSECT "
            End Select
            Dim cols As List(Of ColInfo) = Nothing
            If a.Cols IsNot Nothing AndAlso b.Cols IsNot Nothing AndAlso a.Cols.Count = b.Cols.Count Then
               cols = New List(Of ColInfo)
               For i = 0 To a.Cols.Count - 1 : cols.Add(New ColInfo(a.Cols(i).Name, TType.Wider(a.Cols(i).T, b.Cols(i).T))) : Next
            End If
            r = New TQ With {.Sql = Wrap(a.Sql) & op & Wrap(b.Sql), .Cols = If(cols, a.Cols)}
            If q.OrderByClause IsNot Nothing OrElse limit > 0 Then
               r.Sql = r.Sql & OrderBy(q.OrderByClause, Nothing, r.Cols, True) & If(limit > 0, " LIMIT " & limit, "")
            End If
            Return r
      End Select
      Throw New SqlErr(102, "Unsupported query.", 15, True)
   End Function

   Shared Function Wrap(sql As String) As String
      If sql.Contains(" ORDER BY ") OrElse sql.Contains(" LIMIT ") Then Return "SELECT * FROM (" & sql & ")"
      Return sql
   End Function

   Function OrderBy(ob As OrderByClause, sc As Scope, cols As List(Of ColInfo), compound As Boolean) As String
      If ob Is Nothing Then Return ""
      Dim parts As New List(Of String)
      For Each el In ob.OrderByElements
         Dim s As String = Nothing
         If compound OrElse sc Is Nothing Then
            If TypeOf el.Expression Is ColumnReferenceExpression AndAlso cols IsNot Nothing Then
               Dim nm = CType(el.Expression, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value
               Dim ix = cols.FindIndex(Function(c) Eq(c.Name, nm))
               If ix >= 0 Then s = CStr(ix + 1) & If(cols(ix).T IsNot Nothing AndAlso cols(ix).T.IsStr, " COLLATE TSQL", "")
            End If
            If s Is Nothing AndAlso TypeOf el.Expression Is IntegerLiteral Then s = CType(el.Expression, IntegerLiteral).Value
            If s Is Nothing Then s = Ex(el.Expression, If(sc, New Scope())).Sql
         Else
            If TypeOf el.Expression Is IntegerLiteral Then
               s = CType(el.Expression, IntegerLiteral).Value
            Else
               Dim x As TExp = Nothing
               Try
                  x = Ex(el.Expression, sc)
               Catch ex As SqlErr
                  Throw
               End Try
               s = x.Sql
               If IsStrish(x) AndAlso Not x.IsCol AndAlso Not x.Explicit Then s &= " COLLATE " & If(x.Coll, "TSQL")
               ' an unresolved bare name may be a select-list alias
               If x.T Is Nothing AndAlso TypeOf el.Expression Is ColumnReferenceExpression AndAlso cols IsNot Nothing Then
                  Dim nm = CType(el.Expression, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value
                  Dim ix = cols.FindIndex(Function(c) Eq(c.Name, nm))
                  If ix >= 0 AndAlso CType(el.Expression, ColumnReferenceExpression).MultiPartIdentifier.Count = 1 Then s = QI(nm) & If(cols(ix).T IsNot Nothing AndAlso cols(ix).T.IsStr, " COLLATE TSQL", "")
               End If
            End If
         End If
         parts.Add(s & If(el.SortOrder = SortOrder.Descending, " DESC", ""))
      Next
      Return " ORDER BY " & String.Join(", ", parts)
   End Function

   Function Spec(qs As QuerySpecification, sc As Scope, limit As Long) As TQ
      Dim sb As New StringBuilder("SELECT ")
      If qs.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
      Dim fromSql = ""
      If qs.FromClause IsNot Nothing Then
         Dim items As New List(Of String)
         For Each t In qs.FromClause.TableReferences : items.Add(FromItem(t, sc)) : Next
         fromSql = " FROM " & String.Join(", ", items)
      End If
      Dim cols As New List(Of ColInfo), known = True
      Dim els As New List(Of String)
      For Each el In qs.SelectElements
         Select Case True
            Case TypeOf el Is SelectStarExpression
               Dim st = CType(el, SelectStarExpression)
               Dim qual = If(st.Qualifier Is Nothing, Nothing, st.Qualifier.Identifiers.Last().Value)
               Dim any = False
               For Each sr In sc.Srcs
                  If qual IsNot Nothing AndAlso Not Eq(sr.Alia, qual) Then Continue For
                  any = True
                  If sr.Cols Is Nothing Then
                     known = False : els.Add(QI(sr.Alia) & ".*")
                  Else
                     For Each c In sr.Cols
                        cols.Add(c) : els.Add(QI(sr.Alia) & "." & QI(c.Name) & " AS " & QI(c.Name))
                     Next
                  End If
               Next
               If Not any Then
                  If qual IsNot Nothing Then Throw New SqlErr(107, "The column prefix '" & qual & "' does not match with a table name or alias name used in the query.", 16, True)
                  If sc.Srcs.Count = 0 Then Throw New SqlErr(263, "Must specify table to select from.", 16, True)
               End If
            Case TypeOf el Is SelectScalarExpression
               Dim se = CType(el, SelectScalarExpression)
               Dim x = Ex(se.Expression, sc)
               Dim nm As String = ""
               If se.ColumnName IsNot Nothing Then
                  nm = If(se.ColumnName.Value, se.ColumnName.Identifier?.Value)
               ElseIf TypeOf se.Expression Is ColumnReferenceExpression AndAlso CType(se.Expression, ColumnReferenceExpression).MultiPartIdentifier IsNot Nothing Then
                  nm = CType(se.Expression, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value
               End If
               cols.Add(New ColInfo(nm, x.T))
               Dim xs = x.Sql
               If qs.UniqueRowFilter = UniqueRowFilter.Distinct AndAlso IsStrish(x) AndAlso Not x.IsCol AndAlso Not x.Explicit Then xs &= " COLLATE " & If(x.Coll, "TSQL")
               els.Add(xs & " AS " & QI(If(nm = "", "_c" & cols.Count, nm)))
            Case TypeOf el Is SelectSetVariable
               Dim sv = CType(el, SelectSetVariable)
               Dim x = Ex(sv.Expression, sc)
               Dim v = sv.Variable.Name
               Dim op = AssignOp(sv.AssignmentKind)
               If op <> "" Then
                  Dim cur = VarRef(v)
                  x = New TExp("_add(" & cur.Sql & ", " & x.Sql & ")", cur.T)
                  If op <> "+" Then x.Sql = "_arith(" & Lit(op) & ", " & cur.Sql & ", " & Ex(sv.Expression, sc).Sql & ")"
               End If
               cols.Add(New ColInfo(v, x.T))
               els.Add("_setvar(" & Lit(v) & ", " & x.Sql & ") AS " & QI("_c" & cols.Count))
         End Select
      Next
      sb.Append(String.Join(", ", els))
      sb.Append(fromSql)
      If qs.WhereClause IsNot Nothing AndAlso qs.WhereClause.SearchCondition IsNot Nothing Then sb.Append(" WHERE " & Bo(qs.WhereClause.SearchCondition, sc))
      If qs.GroupByClause IsNot Nothing Then
         Dim gs As New List(Of String)
         For Each g In qs.GroupByClause.GroupingSpecifications
            Dim eg = TryCast(g, ExpressionGroupingSpecification)
            ' ROLLUP, CUBE, GROUPING SETS and GROUP BY () all raise error 102 here, though SQL
            ' Server accepts them.
            If eg Is Nothing Then Throw New SqlErr(102, "Unsupported GROUP BY.", 15, True)
            Dim x = Ex(eg.Expression, sc)
            gs.Add(If(IsStrish(x) AndAlso Not x.IsCol AndAlso Not x.Explicit, x.Sql & " COLLATE " & If(x.Coll, "TSQL"), x.Sql))
         Next
         sb.Append(" GROUP BY " & String.Join(", ", gs))
      End If
      If qs.HavingClause IsNot Nothing Then sb.Append(" HAVING " & Bo(qs.HavingClause.SearchCondition, sc))
      sb.Append(OrderBy(qs.OrderByClause, sc, cols, False))
      Dim top As Long = 0
      If qs.TopRowFilter IsNot Nothing Then
         Dim tv = S.EvalConst(qs.TopRowFilter.Expression, Me, sc)
         top = CLng(ToType(tv, TType.BigInt))
         If qs.TopRowFilter.Percent Then top = -top
      End If
      If limit > 0 AndAlso (top = 0 OrElse (top > 0 AndAlso limit < top)) Then top = limit
      If top > 0 Then sb.Append(" LIMIT " & top)
      If top < 0 Then sb.Append(" LIMIT (SELECT CAST((count(*) * " & (-top) & " + 99) / 100 AS INTEGER) FROM (" & sb.ToString() & "))")
      Return New TQ With {.Sql = sb.ToString(), .Cols = If(known, cols, Nothing)}
   End Function

   Public Shared Function AssignOp(k As AssignmentKind) As String
      Select Case k
         Case AssignmentKind.AddEquals : Return "+"
         Case AssignmentKind.SubtractEquals : Return "-"
         Case AssignmentKind.MultiplyEquals : Return "*"
         Case AssignmentKind.DivideEquals : Return "/"
      End Select
      Return ""
   End Function

   Public Function FromItem(t As TableReference, sc As Scope) As String
      Select Case True
         Case TypeOf t Is NamedTableReference
            Dim nt = CType(t, NamedTableReference)
            Dim ti As TableInfo = Nothing
            Dim sql = TableRef(nt.SchemaObject, ti)
            Dim nm = nt.SchemaObject.BaseIdentifier.Value
            Dim al = If(nt.Alias IsNot Nothing, nt.Alias.Value, nm)
            If ti Is Nothing AndAlso Not nm.StartsWith("#") Then Throw New SqlErr(208, "Invalid object name '" & nm & "'.", 16, True)
            sc.Srcs.Add(New Src With {.Alia = al, .Table = nm, .Cols = If(ti Is Nothing, Nothing, ti.GetCols(S)), .Colls = If(ti Is Nothing, Nothing, ti.Colls), .Base = ti IsNot Nothing AndAlso Not ti.IsView})
            Return sql & " AS " & QI(al)
         Case TypeOf t Is QualifiedJoin
            Dim j = CType(t, QualifiedJoin)
            Dim a = FromItem(j.FirstTableReference, sc), b = FromItem(j.SecondTableReference, sc)
            Dim k = ""
            Select Case j.QualifiedJoinType
               Case QualifiedJoinType.Inner : k = " JOIN "
               Case QualifiedJoinType.LeftOuter : k = " LEFT JOIN "
               Case QualifiedJoinType.RightOuter : k = " RIGHT JOIN "
               Case QualifiedJoinType.FullOuter : k = " FULL JOIN "
            End Select
            Return a & k & b & " ON " & Bo(j.SearchCondition, sc)
         Case TypeOf t Is UnqualifiedJoin
            Dim j = CType(t, UnqualifiedJoin)
            ' CROSS APPLY and OUTER APPLY raise an error here, while SQL Server supports both.
            If j.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Throw New SqlErr(102, "APPLY is not supported by the stand-in.", 15, True)
            Return FromItem(j.FirstTableReference, sc) & " CROSS JOIN " & FromItem(j.SecondTableReference, sc)
         Case TypeOf t Is QueryDerivedTable
            Dim d = CType(t, QueryDerivedTable)
            Dim q = Qry(d.QueryExpression, New Scope(sc.Parent))
            Dim al = d.Alias.Value
            Dim cols = q.Cols
            If d.Columns IsNot Nothing AndAlso d.Columns.Count > 0 AndAlso cols IsNot Nothing Then
               cols = cols.Select(Function(c, i) New ColInfo(If(i < d.Columns.Count, d.Columns(i).Value, c.Name), c.T)).ToList()
               q.Sql = "SELECT * FROM (" & q.Sql & ")"
            End If
            sc.Srcs.Add(New Src With {.Alia = al, .Cols = cols})
            Return "(" & q.Sql & ") AS " & QI(al)
         Case TypeOf t Is JoinParenthesisTableReference
            Return "(" & FromItem(CType(t, JoinParenthesisTableReference).Join, sc) & ")"
      End Select
      ' Other table sources, such as table-valued functions, OPENJSON, PIVOT or VALUES lists,
      ' raise error 102 here, unlike SQL Server.
      Throw New SqlErr(102, "The stand-in does not support the table reference " & t.GetType().Name & ".", 15, True)
   End Function
End Class
