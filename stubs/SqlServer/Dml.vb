' Stand-in for SQL Server for this project: INSERT, UPDATE and DELETE (with T-SQL's FROM joins,
' positioned DELETE (WHERE CURRENT OF), IDENTITY columns, conversions to the column types and AFTER triggers with Inserted/Deleted).
Public Module Dml
   Dim Level As Integer

   Function Conv(x As TExp, t As TType) As String
      If x.IsNullLit OrElse t Is Nothing Then Return x.Sql
      Return "_cv(" & x.Sql & ", " & Tr.Lit(t.ToString()) & ")"
   End Function

   Function Target(s As Session, tr As Tr, t As TableReference, ByRef ti As TableInfo, ByRef nm As String) As String
      Dim nt = TryCast(t, NamedTableReference)
      ' A target given as a table variable (INSERT INTO @t) is not a named table and raises error
      ' 102 here, whereas SQL Server accepts table variables as INSERT targets.
      If nt Is Nothing Then Throw New SqlErr(102, "The stand-in supports only named tables as DML targets.", 15, True)
      nm = nt.SchemaObject.BaseIdentifier.Value
      Dim sql = tr.TableRef(nt.SchemaObject, ti)
      Return sql
   End Function

   Function ColOf(ti As TableInfo, n As String) As ColInfo
      Dim c = ti.Col(n)
      If c Is Nothing Then Throw New SqlErr(207, "Invalid column name '" & n & "'.", 16, True)
      Return c
   End Function

   Public Sub Insert(s As Session, spec As InsertSpecification)
      Dim tr As New Tr(s)
      Dim ti As TableInfo = Nothing, nm As String = Nothing
      Dim tsql = Target(s, tr, spec.Target, ti, nm)
      If ti Is Nothing Then Throw New SqlErr(208, "Invalid object name '" & nm & "'.", 16, True)
      Dim cols As List(Of ColInfo)
      If spec.Columns IsNot Nothing AndAlso spec.Columns.Count > 0 Then
         cols = spec.Columns.Select(Function(c) ColOf(ti, c.MultiPartIdentifier.Identifiers.Last().Value)).ToList()
      Else
         cols = ti.Cols.Where(Function(c) Not Tr.Eq(c.Name, ti.Ident)).ToList()
      End If
      ' An explicit value for the IDENTITY column is inserted with no check here. SQL Server
      ' rejects it with error 544 unless SET IDENTITY_INSERT is ON for the table.
      Dim identMissing = ti.Ident IsNot Nothing AndAlso Not cols.Any(Function(c) Tr.Eq(c.Name, ti.Ident))
      Dim names = cols.Select(Function(c) Tr.QI(c.Name)).ToList()
      If identMissing Then names.Add(Tr.QI(ti.Ident))
      Dim idExpr = "_nextid(" & Tr.Lit(ti.Name) & ")"
      Dim sql As String
      Dim src = spec.InsertSource
      Select Case True
         Case TypeOf src Is ValuesInsertSource
            Dim vs = CType(src, ValuesInsertSource)
            If vs.IsDefaultValues Then
               sql = If(identMissing, "INSERT INTO " & tsql & " (" & Tr.QI(ti.Ident) & ") VALUES (" & idExpr & ")", "INSERT INTO " & tsql & " DEFAULT VALUES")
            Else
               Dim rows As New List(Of String)
               For Each rv In vs.RowValues
                  If rv.ColumnValues.Count <> cols.Count Then
                     If rv.ColumnValues.Count > cols.Count Then Throw New SqlErr(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15, True)
                     Throw New SqlErr(109, "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15, True)
                  End If
                  ' DEFAULT in a VALUES row becomes NULL in this stub. SQL Server stores the
                  ' column's default instead, and gives NULL only when the column has no default.
                  Dim vals = rv.ColumnValues.Select(Function(v, i) If(TypeOf v Is DefaultLiteral, "NULL", Conv(tr.Ex(v, New Scope()), cols(i).T))).ToList()
                  If identMissing Then vals.Add(idExpr)
                  rows.Add("(" & String.Join(", ", vals) & ")")
               Next
               sql = "INSERT INTO " & tsql & " (" & String.Join(", ", names) & ") VALUES " & String.Join(", ", rows)
            End If
         Case TypeOf src Is SelectInsertSource
            Dim q = tr.Qry(CType(src, SelectInsertSource).Select, New Scope(), s.RowCountLimit)
            Dim n = If(q.Cols IsNot Nothing, q.Cols.Count, s.Lite.Query(q.Sql, tr.P, 1).Names.Count)
            ' Both mismatches report error 120 here. SQL Server uses 120 only when the select list
            ' has fewer items and 121 when it has more.
            If n <> cols.Count Then Throw New SqlErr(120, "The select list for the INSERT statement contains " & If(n < cols.Count, "fewer", "more") & " items than the insert list. The number of SELECT values must match the number of INSERT columns.", 15, True)
            Dim inames = Enumerable.Range(1, n).Select(Function(i) Tr.QI("_i" & i)).ToList()
            Dim vals = cols.Select(Function(c, i) "_cv(" & inames(i) & ", " & Tr.Lit(c.T.ToString()) & ")").ToList()
            If identMissing Then vals.Add(idExpr)
            sql = "INSERT INTO " & tsql & " (" & String.Join(", ", names) & ") WITH ""_src""(" & String.Join(", ", inames) & ") AS (" & q.Sql & ") SELECT " & String.Join(", ", vals) & " FROM ""_src"""
         Case TypeOf src Is ExecuteInsertSource
            Dim cap As New List(Of ResultSet)
            Dim save = s.Capture : s.Capture = cap
            Try
               s.ExecProc(CType(src, ExecuteInsertSource).Execute, "")
            Finally
               s.Capture = save
            End Try
            Dim total = 0
            For Each rs In cap
               For Each r In rs.Rows
                  Dim ps As New Dictionary(Of String, Object)
                  Dim vals = cols.Select(Function(c, i) "_cv(@p" & i & ", " & Tr.Lit(c.T.ToString()) & ")").ToList()
                  ' A result row with fewer columns than the insert list is padded with NULL here,
                  ' and extra columns are dropped. SQL Server fails the INSERT ... EXEC when the
                  ' column count does not match.
                  For i = 0 To cols.Count - 1 : ps("@p" & i) = If(i < r.Length, r(i), Nothing) : Next
                  If identMissing Then vals.Add(idExpr)
                  ' Each captured row is inserted by its own DoDml call, so AFTER INSERT triggers
                  ' fire once per row here. SQL Server fires them once for the whole INSERT ...
                  ' EXEC statement.
                  total += DoDml(s, ti, "I", "INSERT INTO " & tsql & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", vals) & ")", ps, Nothing)
               Next
            Next
            s.RowCount = total : s.DoneCount(&HC3, total)
            Return
         Case Else
            Throw New SqlErr(102, "Unsupported INSERT source.", 15, True)
      End Select
      Dim cnt = DoDml(s, ti, "I", sql, tr.P, Nothing)
      If ti.Ident IsNot Nothing AndAlso Not identMissing Then s.Db.BumpIdent(s, ti)
      s.RowCount = cnt
      s.DoneCount(&HC3, cnt)
   End Sub

   Public Sub Update(s As Session, spec As UpdateSpecification)
      Dim tr As New Tr(s)
      Dim ti As TableInfo = Nothing, nm As String = Nothing
      ' A target that is not a named table, such as a table variable, fails this cast. Session.Run
      ' then reports it as internal error 50000. SQL Server allows UPDATE and DELETE on table
      ' variables.
      Dim nt = CType(spec.Target, NamedTableReference)
      nm = nt.SchemaObject.BaseIdentifier.Value
      Dim updated As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
      Dim sets As New List(Of Tuple(Of ColInfo, ScalarExpression, AssignmentKind))
      Dim sql As String
      Dim sc As New Scope()
      Dim fromSql = "", whereSql = "", found As Src = Nothing
      If spec.FromClause IsNot Nothing Then
         fromSql = String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) tr.FromItem(t, sc)))
         found = sc.Srcs.FirstOrDefault(Function(x) Tr.Eq(x.Alia, nm))
         If found Is Nothing Then found = sc.Srcs.FirstOrDefault(Function(x) x.Table IsNot Nothing AndAlso Tr.Eq(x.Table, nm))
      End If
      Dim tname = If(found IsNot Nothing AndAlso found.Table IsNot Nothing, found.Table, nm)
      Dim tsql = tr.TableRefName(tname, ti)
      If ti Is Nothing Then Throw New SqlErr(208, "Invalid object name '" & tname & "'.", 16, True)
      If spec.FromClause Is Nothing Then
         Dim al = If(nt.Alias IsNot Nothing, nt.Alias.Value, nm)
         sc.Srcs.Add(New Src With {.Alia = al, .Table = ti.Name, .Cols = ti.Cols, .Colls = ti.Colls, .Base = True})
         Dim parts As New List(Of String)
         For Each c In spec.SetClauses
            parts.Add(SetPart(s, tr, ti, c, sc, updated, Nothing))
         Next
         If spec.WhereClause IsNot Nothing Then whereSql = " WHERE " & tr.Bo(spec.WhereClause.SearchCondition, sc)
         sql = "UPDATE " & tsql & " AS " & Tr.QI(al) & " SET " & String.Join(", ", parts) & whereSql
      ElseIf found IsNot Nothing Then
         If spec.WhereClause IsNot Nothing Then whereSql = tr.Bo(spec.WhereClause.SearchCondition, sc)
         Dim corr = " WHERE " & If(whereSql = "", "", whereSql & " AND ") & Tr.QI(found.Alia) & ".rowid = ""_u"".rowid"
         Dim parts As New List(Of String)
         For Each c In spec.SetClauses
            parts.Add(SetPart(s, tr, ti, c, sc, updated, " FROM " & fromSql & corr))
         Next
         sql = "UPDATE " & tsql & " AS ""_u"" SET " & String.Join(", ", parts) & " WHERE ""_u"".rowid IN (SELECT " & Tr.QI(found.Alia) & ".rowid FROM " & fromSql & If(whereSql = "", "", " WHERE " & whereSql) & ")"
      Else
         Dim outer As New Scope()
         outer.Srcs.Add(New Src With {.Alia = nm, .Table = ti.Name, .Cols = ti.Cols, .Colls = ti.Colls, .Base = True})
         Dim inner As New Scope(outer)
         Dim tr2 As New Tr(s)
         fromSql = String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) tr2.FromItem(t, inner)))
         If spec.WhereClause IsNot Nothing Then whereSql = " WHERE " & tr2.Bo(spec.WhereClause.SearchCondition, inner)
         Dim parts As New List(Of String)
         For Each c In spec.SetClauses
            parts.Add(SetPart(s, tr2, ti, c, inner, updated, " FROM " & fromSql & whereSql & " LIMIT 1"))
         Next
         sql = "UPDATE " & tsql & " AS " & Tr.QI(nm) & " SET " & String.Join(", ", parts) & " WHERE EXISTS (SELECT 1 FROM " & fromSql & whereSql & ")"
         tr = tr2
      End If
      Dim cnt = DoDml(s, ti, "U", sql, tr.P, updated)
      s.RowCount = cnt
      s.DoneCount(&HC5, cnt)
   End Sub

   Function SetPart(s As Session, tr As Tr, ti As TableInfo, c As SetClause, sc As Scope, updated As HashSet(Of String), subFrom As String) As String
      Dim a = TryCast(c, AssignmentSetClause)
      If a Is Nothing OrElse a.Column Is Nothing Then Throw New SqlErr(102, "The stand-in does not support this SET clause.", 15, True)
      Dim col = ColOf(ti, a.Column.MultiPartIdentifier.Identifiers.Last().Value)
      updated.Add(col.Name)
      Dim x = tr.Ex(a.NewValue, sc)
      Dim op = Tr.AssignOp(a.AssignmentKind)
      If op <> "" Then x = New TExp("_arith(" & Tr.Lit(op) & ", " & tr.Ex(a.Column, sc).Sql & ", " & x.Sql & ")", col.T)
      Dim v = Conv(x, col.T)
      If subFrom IsNot Nothing Then v = "(SELECT " & v & subFrom & ")"
      Return Tr.QI(col.Name) & " = " & v
   End Function

   Public Sub Delete(s As Session, spec As DeleteSpecification)
      Dim tr As New Tr(s)
      Dim ti As TableInfo = Nothing
      Dim nt = CType(spec.Target, NamedTableReference)
      Dim nm = nt.SchemaObject.BaseIdentifier.Value
      Dim sc As New Scope()
      Dim fromSql = "", whereSql = "", found As Src = Nothing
      If spec.FromClause IsNot Nothing Then
         fromSql = String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) tr.FromItem(t, sc)))
         found = sc.Srcs.FirstOrDefault(Function(x) Tr.Eq(x.Alia, nm))
         If found Is Nothing Then found = sc.Srcs.FirstOrDefault(Function(x) x.Table IsNot Nothing AndAlso Tr.Eq(x.Table, nm))
      End If
      Dim tname = If(found IsNot Nothing AndAlso found.Table IsNot Nothing, found.Table, nm)
      Dim tsql = tr.TableRefName(tname, ti)
      If ti Is Nothing Then Throw New SqlErr(208, "Invalid object name '" & tname & "'.", 16, True)
      Dim sql As String
      If spec.FromClause Is Nothing Then
         Dim al = If(nt.Alias IsNot Nothing, nt.Alias.Value, nm)
         sc.Srcs.Add(New Src With {.Alia = al, .Table = ti.Name, .Cols = ti.Cols, .Colls = ti.Colls, .Base = True})
         If spec.WhereClause IsNot Nothing Then whereSql = " WHERE " & If(spec.WhereClause.Cursor Is Nothing, tr.Bo(spec.WhereClause.SearchCondition, sc), "rowid = " & tr.Param(s.CurRowId(spec.WhereClause.Cursor, ti.Name)))
         sql = "DELETE FROM " & tsql & " AS " & Tr.QI(al) & whereSql
      ElseIf found IsNot Nothing Then
         If spec.WhereClause IsNot Nothing Then whereSql = " WHERE " & tr.Bo(spec.WhereClause.SearchCondition, sc)
         sql = "DELETE FROM " & tsql & " WHERE rowid IN (SELECT " & Tr.QI(found.Alia) & ".rowid FROM " & fromSql & whereSql & ")"
      Else
         Dim outer As New Scope()
         outer.Srcs.Add(New Src With {.Alia = nm, .Table = ti.Name, .Cols = ti.Cols, .Colls = ti.Colls, .Base = True})
         Dim inner As New Scope(outer)
         tr = New Tr(s)
         fromSql = String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) tr.FromItem(t, inner)))
         If spec.WhereClause IsNot Nothing Then whereSql = " WHERE " & tr.Bo(spec.WhereClause.SearchCondition, inner)
         sql = "DELETE FROM " & tsql & " AS " & Tr.QI(nm) & " WHERE EXISTS (SELECT 1 FROM " & fromSql & whereSql & ")"
      End If
      Dim cnt = DoDml(s, ti, "D", sql, tr.P, Nothing)
      s.RowCount = cnt
      s.DoneCount(&HC4, cnt)
   End Sub

   ' runs the SQLite statement; when the table has triggers for this action, captures the rows into
   ' temporary Inserted/Deleted tables through temporary SQLite triggers and then runs the T-SQL triggers
   Public Function DoDml(s As Session, ti As TableInfo, kind As String, sql As String, ps As Dictionary(Of String, Object), updated As HashSet(Of String)) As Integer
      If ti.IsTemp OrElse Not s.Db.HasTriggers(ti.Name, kind, s) Then Return s.Lite.Exec(sql, ps)
      Level += 1
      Dim lv = s.Spid & "_" & Level
      Dim ins = "_ti" & lv, del = "_td" & lv
      Dim defs = String.Join(", ", ti.Cols.Select(Function(c) Tr.QI(c.Name) & " " & If(c.T Is Nothing, "", c.T.Decl()) & If(c.T IsNot Nothing AndAlso c.T.IsStr, " COLLATE " & If(ti.Colls.ContainsKey(c.Name), ti.Colls(c.Name), "TSQL"), "")))
      Dim newv = String.Join(", ", ti.Cols.Select(Function(c) "NEW." & Tr.QI(c.Name)))
      Dim oldv = String.Join(", ", ti.Cols.Select(Function(c) "OLD." & Tr.QI(c.Name)))
      Dim l = s.Lite
      Try
         l.Exec("CREATE TEMP TABLE " & Tr.QI(ins) & " (" & defs & ")")
         l.Exec("CREATE TEMP TABLE " & Tr.QI(del) & " (" & defs & ")")
         Dim ev = If(kind = "I", "INSERT", If(kind = "U", "UPDATE", "DELETE"))
         Dim body = If(kind <> "D", "INSERT INTO " & Tr.QI(ins) & " VALUES (" & newv & "); ", "") & If(kind <> "I", "INSERT INTO " & Tr.QI(del) & " VALUES (" & oldv & "); ", "")
         l.Exec("CREATE TEMP TRIGGER " & Tr.QI("_tt" & lv) & " AFTER " & ev & " ON main." & Tr.QI(ti.Name) & " BEGIN " & body & "END")
         Dim n As Integer
         Try
            n = l.Exec(sql, ps)
         Finally
            l.Exec("DROP TRIGGER IF EXISTS temp." & Tr.QI("_tt" & lv))
         End Try
         s.RowCount = n
         s.FireTriggers(ti.Name, kind, ins, del, If(kind = "I", New HashSet(Of String)(StringComparer.OrdinalIgnoreCase), updated))
         If s.TrigRollback Then
            s.TrigRollback = False
            Throw New SqlErr(3609, "The transaction ended in the trigger. The batch has been aborted.", 16, True)
         End If
         Return n
      Finally
         Level -= 1
         Try
            l.Exec("DROP TABLE IF EXISTS temp." & Tr.QI(ins))
            l.Exec("DROP TABLE IF EXISTS temp." & Tr.QI(del))
         Catch
         End Try
      End Try
   End Function
End Module
