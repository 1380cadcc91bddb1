' Stand-in for SQL Server for this project: DDL (tables, ALTER TABLE, indexes, views, procedures,
' functions, triggers), SELECT INTO and BACKUP DATABASE, kept in SQLite plus the _objects catalog.
Public Module Ddl
   Public Sub Exec(s As Session, st As TSqlStatement, text As String)
      Select Case True
         Case TypeOf st Is CreateTableStatement : s.Atomic(Sub() CreateTable(s, st))
         Case TypeOf st Is AlterTableAlterColumnStatement : s.Atomic(Sub() AlterColumn(s, st))
         Case TypeOf st Is AlterTableAddTableElementStatement : s.Atomic(Sub() AddElements(s, st))
         Case TypeOf st Is AlterTableDropTableElementStatement : s.Atomic(Sub() DropElements(s, st))
         Case TypeOf st Is DropTableStatement : s.Atomic(Sub() DropTables(s, st))
         Case TypeOf st Is CreateIndexStatement : s.Atomic(Sub() CreateIndex(s, st))
         Case TypeOf st Is DropIndexStatement : s.Atomic(Sub() DropIndex(s, st))
         Case TypeOf st Is ViewStatementBody : s.Atomic(Sub() View(s, st, text))
         Case TypeOf st Is ProcedureStatementBody : s.Atomic(Sub() Routine(s, st, CType(st, ProcedureStatementBody).ProcedureReference.Name.BaseIdentifier.Value, "P", TypeOf st Is CreateProcedureStatement, TypeOf st Is CreateOrAlterProcedureStatement, text))
         Case TypeOf st Is FunctionStatementBody : s.Atomic(Sub() Routine(s, st, CType(st, FunctionStatementBody).Name.BaseIdentifier.Value, "FN", TypeOf st Is CreateFunctionStatement, False, text))
         Case TypeOf st Is TriggerStatementBody : s.Atomic(Sub() Trigger(s, st, text))
         Case TypeOf st Is DropViewStatement : s.Atomic(Sub() DropObjs(s, st, "V", "view"))
         Case TypeOf st Is DropProcedureStatement : s.Atomic(Sub() DropObjs(s, st, "P", "procedure"))
         Case TypeOf st Is DropFunctionStatement : s.Atomic(Sub() DropObjs(s, st, "FN", "function"))
         Case TypeOf st Is DropTriggerStatement : s.Atomic(Sub() DropObjs(s, st, "TR", "trigger"))
         Case TypeOf st Is SecurityStatement : s.Atomic(Sub() Sys.Grant(s, st))
         Case TypeOf st Is BackupDatabaseStatement : Backup(s, st)
         Case TypeOf st Is CreateDatabaseStatement
            If Not s.IsScript Then
               Dim n = CType(st, CreateDatabaseStatement).DatabaseName.Value
               If s.Srv.Exists(n) Then Throw New SqlErr(1801, "Database '" & n & "' already exists. Choose a different database name.", 16)
               s.Srv.GetDb(n, True, False)
            End If
         Case Else
            If Not Sys.Security(s, st) Then Throw New SqlErr(102, "The SQL Server stand-in does not support " & st.GetType().Name.Replace("Statement", "") & " statements.", 15)
      End Select
   End Sub

   Function Pfx(temp As Boolean) As String
      Return If(temp, "temp.", "")
   End Function

   Function GetTable(s As Session, n As String) As TableInfo
      If n.StartsWith("#") Then Return s.TempInfo(n)
      Return s.Db.Table(n, s)
   End Function

   ' a constant default as an SQL literal (for existing rows), or Nothing
   Function ConstLit(s As Session, e As ScalarExpression, t As TType) As String
      Dim x = e
      While TypeOf x Is ParenthesisExpression : x = CType(x, ParenthesisExpression).Expression : End While
      If Not (TypeOf x Is Literal OrElse (TypeOf x Is UnaryExpression AndAlso TypeOf CType(x, UnaryExpression).Expression Is Literal)) Then Return Nothing
      Dim v = ToLite(ToType(s.Eval(x), t))
      If v Is Nothing Then Return "NULL"
      If TypeOf v Is String Then Return Tr.Lit(CStr(v))
      If TypeOf v Is Double Then Return CDbl(v).ToString("R", Inv)
      Return Convert.ToString(v, Inv)
   End Function

   Function DefaultSql(s As Session, e As ScalarExpression, t As TType) As String
      Dim c = ConstLit(s, e, t)
      If c IsNot Nothing Then Return c
      Dim tr As New Tr(s)
      Dim x = tr.Ex(e, New Scope())
      If tr.P.Count > 0 Then Throw New SqlErr(128, "Variables are not allowed in a DEFAULT.", 15)
      Return "_cv(" & x.Sql & ", " & Tr.Lit(t.ToString()) & ")"
   End Function

   Function ColLine(s As Session, cd As ColumnDefinition, table As String, consts As List(Of String), ByRef ident As Long(), pkNames As List(Of String)) As String
      Dim t = If(cd.DataType Is Nothing, TType.Str(8000), TType.FromRef(cd.DataType))
      Dim nn = False
      Dim name = cd.ColumnIdentifier.Value
      For Each c In cd.Constraints
         If TypeOf c Is NullableConstraintDefinition Then nn = Not CType(c, NullableConstraintDefinition).Nullable
         If TypeOf c Is UniqueConstraintDefinition Then
            Dim u = CType(c, UniqueConstraintDefinition)
            ' An unnamed key constraint is named here as PK__ or UQ__ plus the table name with no
            ' suffix, unlike SQL Server, which adds a generated hexadecimal suffix to such system
            ' names.
            Dim cn = If(u.ConstraintIdentifier IsNot Nothing, u.ConstraintIdentifier.Value, If(u.IsPrimaryKey, "PK__", "UQ__") & table)
            If u.IsPrimaryKey Then nn = True : pkNames.Add(cn)
            consts.Add("CONSTRAINT " & Tr.QI(cn) & If(u.IsPrimaryKey, " PRIMARY KEY (", " UNIQUE (") & Tr.QI(name) & ")")
         End If
      Next
      If cd.IdentityOptions IsNot Nothing Then
         Dim seed = If(cd.IdentityOptions.IdentitySeed Is Nothing, 1L, CLng(ToType(s.Eval(cd.IdentityOptions.IdentitySeed), TType.BigInt)))
         Dim inc = If(cd.IdentityOptions.IdentityIncrement Is Nothing, 1L, CLng(ToType(s.Eval(cd.IdentityOptions.IdentityIncrement), TType.BigInt)))
         ident = {seed, inc, 0, 0} : nn = True
      End If
      Dim dflt = ""
      If cd.DefaultConstraint IsNot Nothing Then dflt = " DEFAULT (" & DefaultSql(s, cd.DefaultConstraint.Expression, t) & ")"
      Return Tr.QI(name) & " " & t.Decl() & If(nn, " NOT NULL", "") & dflt & If(t.IsStr, " COLLATE " & Tr.CollOf(If(cd.Collation Is Nothing, "", cd.Collation.Value)), "")
   End Function

   Function ConstraintLine(u As ConstraintDefinition, table As String, pkNames As List(Of String)) As String
      Dim uc = TryCast(u, UniqueConstraintDefinition)
      If uc IsNot Nothing Then
         Dim cn = If(uc.ConstraintIdentifier IsNot Nothing, uc.ConstraintIdentifier.Value, If(uc.IsPrimaryKey, "PK__", "UQ__") & table)
         If uc.IsPrimaryKey Then pkNames.Add(cn)
         Return "CONSTRAINT " & Tr.QI(cn) & If(uc.IsPrimaryKey, " PRIMARY KEY (", " UNIQUE (") & String.Join(", ", uc.Columns.Select(Function(c) Tr.QI(c.Column.MultiPartIdentifier.Identifiers.Last().Value))) & ")"
      End If
      Return Nothing
   End Function

   Sub CreateTable(s As Session, ct As CreateTableStatement)
      Dim name = ct.SchemaObjectName.BaseIdentifier.Value
      Dim temp = name.StartsWith("#")
      If GetTable(s, name) IsNot Nothing OrElse (Not temp AndAlso s.Db.Obj(name) IsNot Nothing) Then Throw New SqlErr(2714, "There is already an object named '" & name & "' in the database.", 16)
      If ct.Definition Is Nothing Then Throw New SqlErr(102, "CREATE TABLE AS SELECT is not supported.", 15)
      Dim lines As New List(Of String), consts As New List(Of String), pks As New List(Of String)
      Dim identCol As String = Nothing, ident As Long() = Nothing
      For Each cd In ct.Definition.ColumnDefinitions
         Dim id As Long() = Nothing
         lines.Add(ColLine(s, cd, name, consts, id, pks))
         If id IsNot Nothing Then ident = id : identCol = cd.ColumnIdentifier.Value
      Next
      For Each c In ct.Definition.TableConstraints
         Dim l = ConstraintLine(c, name, pks)
         If l IsNot Nothing Then consts.Add(l)
      Next
      ' primary key columns are NOT NULL
      For Each c In consts.Where(Function(x) x.Contains(" PRIMARY KEY ("))
         For Each m As Match In Regex.Matches(c.Substring(c.IndexOf(" PRIMARY KEY (")), """((?:[^""]|"""")+)""")
            Dim ix = lines.FindIndex(Function(l) l.StartsWith(Tr.QI(m.Groups(1).Value) & " ", StringComparison.OrdinalIgnoreCase))
            If ix >= 0 AndAlso Not lines(ix).Contains(" NOT NULL") Then lines(ix) = InsertNotNull(lines(ix))
         Next
      Next
      s.Lite.Exec(TableSql(name, temp, lines.Concat(consts).ToList()))
      If temp Then
         If ident IsNot Nothing Then s.TempIdent(name) = ident : s.TempIdentCols(name) = identCol
      Else
         Dim o = s.Db.AddObj(s.Lite, name, "U", 0, Nothing)
         For Each pk In pks : s.Db.AddObj(s.Lite, pk, "PK", o.Id, Nothing) : Next
         If ident IsNot Nothing Then
            s.Lite.Exec("INSERT OR REPLACE INTO _identity (tbl, col, seed, incr, last) VALUES (@t, @c, @s, @i, NULL)", New Dictionary(Of String, Object) From {{"@t", name}, {"@c", identCol}, {"@s", ident(0)}, {"@i", ident(1)}})
            s.Db.Idents(name) = ident : s.Db.IdentCols(name) = identCol
         End If
         s.Db.Reload(s.Lite, name)
      End If
   End Sub

   Function InsertNotNull(line As String) As String
      Dim m = Regex.Match(line, "^(""(?:[^""]|"""")+"" [^ ]+(?: text| blob)?)(.*)$")
      Return m.Groups(1).Value & " NOT NULL" & m.Groups(2).Value
   End Function

   Function TableSql(name As String, temp As Boolean, lines As List(Of String)) As String
      Return "CREATE " & If(temp, "TEMP ", "") & "TABLE " & Tr.QI(name) & " (" & vbLf & String.Join("," & vbLf, lines) & vbLf & ")"
   End Function

   Function TableLines(s As Session, ti As TableInfo) As List(Of String)
      Dim sql = If(ti.IsTemp, CStr(s.Lite.Scalar("SELECT sql FROM temp.sqlite_master WHERE type = 'table' AND name = " & Tr.Lit(ti.Name))), ti.CreateSql)
      Dim a = sql.IndexOf("(" & vbLf), b = sql.LastIndexOf(vbLf & ")")
      If a < 0 OrElse b < a Then Throw New SqlErr(50000, "The table '" & ti.Name & "' was not created by the stand-in and cannot be altered.")
      Return sql.Substring(a + 2, b - a - 2).Split({"," & vbLf}, StringSplitOptions.None).ToList()
   End Function

   Function LineCol(line As String) As String
      Dim m = Regex.Match(line, "^""((?:[^""]|"""")+)"" ")
      Return If(m.Success, m.Groups(1).Value.Replace("""""", """"), Nothing)
   End Function

   ' recreates a table with new column lines; values() gives the SELECT expression for each new column
   Sub Rebuild(s As Session, ti As TableInfo, lines As List(Of String), values As Dictionary(Of String, String))
      Dim p = Pfx(ti.IsTemp)
      Dim idx = s.Lite.Query("SELECT sql FROM " & p & "sqlite_master WHERE type = 'index' AND tbl_name = " & Tr.Lit(ti.Name) & " AND sql IS NOT NULL", Nothing).Rows.Select(Function(r) CStr(r(0))).ToList()
      Dim tmp = "_rb_" & ti.Name
      s.Lite.Exec("DROP TABLE IF EXISTS " & p & Tr.QI(tmp))
      s.Lite.Exec(TableSql(tmp, ti.IsTemp, lines))
      Dim cols = lines.Select(Function(l) LineCol(l)).Where(Function(c) c IsNot Nothing).ToList()
      s.Lite.Exec("INSERT INTO " & p & Tr.QI(tmp) & " (" & String.Join(", ", cols.Select(Function(c) Tr.QI(c))) & ") SELECT " & String.Join(", ", cols.Select(Function(c) If(values.ContainsKey(c), values(c), Tr.QI(c)))) & " FROM " & p & Tr.QI(ti.Name))
      s.Lite.Exec("DROP TABLE " & p & Tr.QI(ti.Name))
      s.Lite.Exec("ALTER TABLE " & p & Tr.QI(tmp) & " RENAME TO " & Tr.QI(ti.Name))
      For Each i In idx
         Try
            s.Lite.Exec(i)
         Catch
         End Try
      Next
      If Not ti.IsTemp Then s.Db.Reload(s.Lite, ti.Name)
   End Sub

   Function NeedTable(s As Session, so As SchemaObjectName) As TableInfo
      Dim n = so.BaseIdentifier.Value
      Dim ti = GetTable(s, n)
      If ti Is Nothing OrElse ti.IsView Then Throw New SqlErr(4902, "Cannot find the object """ & n & """ because it does not exist or you do not have permissions.", 16)
      Return ti
   End Function

   Sub AlterColumn(s As Session, st As AlterTableAlterColumnStatement)
      Dim ti = NeedTable(s, st.SchemaObjectName)
      Dim col = st.ColumnIdentifier.Value
      If ti.Col(col) Is Nothing Then Throw New SqlErr(4924, "ALTER TABLE ALTER COLUMN failed because column '" & col & "' does not exist in table '" & ti.Name & "'.", 16)
      ' ALTER COLUMN with no data type is accepted and changes nothing here, unlike SQL Server,
      ' which applies the option given, such as ADD or DROP ROWGUIDCOL.
      If st.DataType Is Nothing Then Return
      Dim t = TType.FromRef(st.DataType)
      Dim nn = st.AlterTableAlterColumnOption = AlterTableAlterColumnOption.NotNull
      Dim lines = TableLines(s, ti)
      Dim ix = lines.FindIndex(Function(l) Tr.Eq(LineCol(l), col))
      Dim dm = Regex.Match(lines(ix), " DEFAULT \((.*)\)(?: COLLATE TSQL\w*)?$")
      Dim dflt = If(dm.Success, " DEFAULT (" & dm.Groups(1).Value & ")", "")
      Dim cname = ti.Col(col).Name
      If lines.Any(Function(l) l.StartsWith("CONSTRAINT") AndAlso l.Contains(" PRIMARY KEY (") AndAlso l.Contains(Tr.QI(cname))) Then nn = True
      lines(ix) = Tr.QI(cname) & " " & t.Decl() & If(nn, " NOT NULL", "") & dflt & If(t.IsStr, " COLLATE " & Tr.CollOf(If(st.Collation Is Nothing, "", st.Collation.Value)), "")
      Rebuild(s, ti, lines, New Dictionary(Of String, String) From {{cname, "_cv(" & Tr.QI(cname) & ", " & Tr.Lit(t.ToString()) & ")"}})
   End Sub

   Sub AddElements(s As Session, st As AlterTableAddTableElementStatement)
      Dim ti = NeedTable(s, st.SchemaObjectName)
      Dim def = st.Definition
      Dim lines = TableLines(s, ti)
      Dim values As New Dictionary(Of String, String)
      Dim pks As New List(Of String), consts As New List(Of String)
      Dim changed = False
      For Each cd In def.ColumnDefinitions
         Dim n = cd.ColumnIdentifier.Value
         If ti.Col(n) IsNot Nothing OrElse lines.Any(Function(l) Tr.Eq(LineCol(l), n)) Then Throw New SqlErr(2705, "Column names in each table must be unique. Column name '" & n & "' in table '" & ti.Name & "' is specified more than once.", 16)
         Dim id As Long() = Nothing
         Dim line = ColLine(s, cd, ti.Name, consts, id, pks)
         Dim at = lines.FindIndex(Function(l) l.StartsWith("CONSTRAINT "))
         If at < 0 Then lines.Add(line) Else lines.Insert(at, line)
         Dim t = TType.FromRef(cd.DataType)
         If line.Contains(" NOT NULL") AndAlso cd.DefaultConstraint IsNot Nothing Then
            values(n) = DefaultSql(s, cd.DefaultConstraint.Expression, t)
         ElseIf cd.DefaultConstraint IsNot Nothing AndAlso cd.DefaultConstraint.WithValues Then
            values(n) = DefaultSql(s, cd.DefaultConstraint.Expression, t)
         ElseIf id IsNot Nothing Then
            If ti.IsTemp Then
               s.TempIdent(ti.Name) = id : s.TempIdentCols(ti.Name) = n
            Else
               s.Lite.Exec("INSERT OR REPLACE INTO _identity (tbl, col, seed, incr, last) VALUES (@t, @c, @s, @i, NULL)", New Dictionary(Of String, Object) From {{"@t", ti.Name}, {"@c", n}, {"@s", id(0)}, {"@i", id(1)}})
               s.Db.Idents(ti.Name) = id : s.Db.IdentCols(ti.Name) = n
            End If
            values(n) = "_nextid(" & Tr.Lit(ti.Name) & ")"
         Else
            values(n) = "NULL"
         End If
         changed = True
      Next
      For Each c In def.TableConstraints
         Dim uc = TryCast(c, UniqueConstraintDefinition)
         Dim dc = TryCast(c, DefaultConstraintDefinition)
         If uc IsNot Nothing Then
            Dim cn = If(uc.ConstraintIdentifier IsNot Nothing, uc.ConstraintIdentifier.Value, If(uc.IsPrimaryKey, "PK__", "UQ__") & ti.Name)
            ' A primary key added by ALTER TABLE becomes only a unique index here and its columns
            ' may stay nullable, whereas SQL Server rejects a primary key on nullable columns.
            s.Lite.Exec("CREATE UNIQUE INDEX " & Pfx(ti.IsTemp) & Tr.QI(ti.Name & "$" & cn) & " ON " & Tr.QI(ti.Name) & " (" & String.Join(", ", uc.Columns.Select(Function(x) Tr.QI(x.Column.MultiPartIdentifier.Identifiers.Last().Value))) & ")")
            If uc.IsPrimaryKey AndAlso Not ti.IsTemp Then s.Db.AddObj(s.Lite, cn, "PK", ti.Id, Nothing)
         ElseIf dc IsNot Nothing AndAlso dc.Column IsNot Nothing Then
            Dim ix = lines.FindIndex(Function(l) Tr.Eq(LineCol(l), dc.Column.Value))
            If ix < 0 Then Throw New SqlErr(1752, "Column '" & dc.Column.Value & "' in table '" & ti.Name & "' is invalid for creating a default constraint.", 16)
            Dim t = ti.Col(dc.Column.Value).T
            ' An existing default on the column is silently replaced here, whereas SQL Server
            ' refuses a second default constraint on a column that already has one.
            lines(ix) = Regex.Replace(lines(ix), " DEFAULT \(.*\)(?= COLLATE|$)", "")
            Dim m = Regex.Match(lines(ix), "^(.*?)( COLLATE TSQL\w*)?$")
            lines(ix) = m.Groups(1).Value & " DEFAULT (" & DefaultSql(s, dc.Expression, t) & ")" & m.Groups(2).Value
            changed = True
         End If
      Next
      If changed Then Rebuild(s, ti, lines, values)
      If Not ti.IsTemp Then
         For Each pk In pks : s.Db.AddObj(s.Lite, pk, "PK", ti.Id, Nothing) : Next
      End If
   End Sub

   Sub DropElements(s As Session, st As AlterTableDropTableElementStatement)
      Dim ti = NeedTable(s, st.SchemaObjectName)
      Dim lines = TableLines(s, ti)
      Dim changed = False
      For Each el In st.AlterTableDropTableElements
         Dim n = el.Name.Value
         If el.TableElementType = TableElementType.Column Then
            Dim ix = lines.FindIndex(Function(l) Tr.Eq(LineCol(l), n))
            If ix < 0 Then
               If el.IsIfExists Then Continue For
               Throw New SqlErr(4924, "ALTER TABLE DROP COLUMN failed because column '" & n & "' does not exist in table '" & ti.Name & "'.", 16)
            End If
            ' The column is removed even if an index or default constraint uses it, and an index
            ' that can no longer be rebuilt is dropped. SQL Server instead refuses to drop a
            ' column that such objects depend on.
            lines.RemoveAt(ix) : changed = True
         Else
            Dim iname = ti.Name & "$" & n
            If s.Lite.Scalar("SELECT name FROM " & Pfx(ti.IsTemp) & "sqlite_master WHERE type = 'index' AND name = " & Tr.Lit(iname)) IsNot Nothing Then
               s.Lite.Exec("DROP INDEX " & Pfx(ti.IsTemp) & Tr.QI(iname))
            Else
               Dim ix = lines.FindIndex(Function(l) l.StartsWith("CONSTRAINT " & Tr.QI(n) & " ", StringComparison.OrdinalIgnoreCase))
               If ix >= 0 Then lines.RemoveAt(ix) : changed = True
            End If
            If Not ti.IsTemp AndAlso s.Db.Obj(n) IsNot Nothing AndAlso s.Db.Obj(n).ParentId = ti.Id Then s.Db.DropObj(s.Lite, n)
         End If
      Next
      If changed Then Rebuild(s, ti, lines, New Dictionary(Of String, String))
   End Sub

   Sub DropTables(s As Session, st As DropTableStatement)
      For Each so In st.Objects
         Dim n = so.BaseIdentifier.Value
         Dim ti = GetTable(s, n)
         If ti Is Nothing OrElse ti.IsView Then
            If st.IsIfExists Then Continue For
            Throw New SqlErr(3701, "Cannot drop the table '" & n & "', because it does not exist or you do not have permission.", 11)
         End If
         s.Lite.Exec("DROP TABLE " & Pfx(ti.IsTemp) & Tr.QI(ti.Name))
         If ti.IsTemp Then
            s.TempIdent.Remove(n) : s.TempIdentCols.Remove(n)
         Else
            s.Db.DropObj(s.Lite, ti.Name)
            s.Lite.Exec("DELETE FROM _identity WHERE tbl = " & Tr.Lit(ti.Name))
            s.Db.Idents.Remove(ti.Name) : s.Db.IdentCols.Remove(ti.Name)
            s.Db.Tables.Remove(ti.Name)
         End If
      Next
   End Sub

   Sub CreateIndex(s As Session, st As CreateIndexStatement)
      Dim ti = NeedTable(s, st.OnName)
      Dim iname = ti.Name & "$" & st.Name.Value
      If s.Lite.Scalar("SELECT name FROM " & Pfx(ti.IsTemp) & "sqlite_master WHERE type = 'index' AND name = " & Tr.Lit(iname) & " COLLATE NOCASE") IsNot Nothing Then
         Throw New SqlErr(1913, "The operation failed because an index or statistics with name '" & st.Name.Value & "' already exists on table '" & ti.Name & "'.", 16)
      End If
      ' Only key columns and their sort order are read, so INCLUDE columns, a filter WHERE clause
      ' and CLUSTERED are ignored here, while SQL Server applies all of them.
      Dim cols = st.Columns.Select(Function(c) Tr.QI(c.Column.MultiPartIdentifier.Identifiers.Last().Value) & If(c.SortOrder = SortOrder.Descending, " DESC", ""))
      s.Lite.Exec("CREATE " & If(st.Unique, "UNIQUE ", "") & "INDEX " & Pfx(ti.IsTemp) & Tr.QI(iname) & " ON " & Tr.QI(ti.Name) & " (" & String.Join(", ", cols) & ")")
   End Sub

   Sub DropIndex(s As Session, st As DropIndexStatement)
      For Each c In st.DropIndexClauses
         Dim tn As String, ix As String
         If TypeOf c Is DropIndexClause Then
            tn = CType(c, DropIndexClause).Object.BaseIdentifier.Value : ix = CType(c, DropIndexClause).Index.Value
         Else
            Dim b = CType(c, BackwardsCompatibleDropIndexClause).Index
            tn = b.BaseIdentifier.Value : ix = b.ChildIdentifier.Value
         End If
         Dim temp = tn.StartsWith("#")
         Dim nm = s.Lite.Scalar("SELECT name FROM " & Pfx(temp) & "sqlite_master WHERE type = 'index' AND name = " & Tr.Lit(tn & "$" & ix) & " COLLATE NOCASE")
         If nm Is Nothing Then
            If st.IsIfExists Then Continue For
            Throw New SqlErr(3701, "Cannot drop the index '" & tn & "." & ix & "', because it does not exist or you do not have permission.", 11)
         End If
         s.Lite.Exec("DROP INDEX " & Pfx(temp) & Tr.QI(CStr(nm)))
      Next
   End Sub

   Sub View(s As Session, v As ViewStatementBody, text As String)
      Dim n = v.SchemaObjectName.BaseIdentifier.Value
      ' Only ALTER VIEW counts as an alter here, so CREATE OR ALTER VIEW on an existing view fails
      ' with 2714, unlike SQL Server, which replaces the view.
      Dim isAlter = TypeOf v Is AlterViewStatement
      Dim o = s.Db.Obj(n)
      If isAlter AndAlso (o Is Nothing OrElse o.XType <> "V") Then Throw New SqlErr(208, "Invalid object name '" & n & "'.", 16)
      If Not isAlter AndAlso (o IsNot Nothing OrElse s.Db.Table(n, s) IsNot Nothing) Then Throw New SqlErr(2714, "There is already an object named '" & n & "' in the database.", 16)
      Dim tr As New Tr(s)
      Dim q = tr.Qry(v.SelectStatement.QueryExpression, New Scope())
      If tr.P.Count > 0 Then
         For Each kv In tr.P
            q.Sql = q.Sql.Replace(kv.Key, If(IsNull(kv.Value), "NULL", If(TypeOf ToLite(kv.Value) Is String, Tr.Lit(CStr(ToLite(kv.Value))), Convert.ToString(ToLite(kv.Value), Inv))))
         Next
      End If
      Dim colList = If(v.Columns IsNot Nothing AndAlso v.Columns.Count > 0, " (" & String.Join(", ", v.Columns.Select(Function(c) Tr.QI(c.Value))) & ")", "")
      If isAlter Then s.Lite.Exec("DROP VIEW IF EXISTS " & Tr.QI(n))
      s.Lite.Exec("CREATE VIEW " & Tr.QI(n) & colList & " AS " & q.Sql)
      Dim def = Session.StmtText(v, text)
      If isAlter Then
         s.Lite.Exec("UPDATE _objects SET definition = @d WHERE id = @i", New Dictionary(Of String, Object) From {{"@d", def}, {"@i", o.Id}})
         o.Definition = def
      Else
         s.Db.AddObj(s.Lite, n, "V", 0, def)
      End If
      s.Db.Reload(s.Lite, n)
   End Sub

   Sub Routine(s As Session, st As TSqlStatement, n As String, xtype As String, isCreate As Boolean, createOrAlter As Boolean, text As String)
      Dim o = s.Db.Obj(n)
      Dim def = Session.StmtText(st, text)
      If createOrAlter Then isCreate = (o Is Nothing)
      If isCreate Then
         If o IsNot Nothing OrElse s.Db.Table(n, s) IsNot Nothing Then Throw New SqlErr(2714, "There is already an object named '" & n & "' in the database.", 16)
         s.Db.AddObj(s.Lite, n, xtype, 0, def)
      Else
         If o Is Nothing OrElse o.XType <> xtype Then Throw New SqlErr(208, "Invalid object name '" & n & "'.", 16)
         s.Lite.Exec("UPDATE _objects SET definition = @d WHERE id = @i", New Dictionary(Of String, Object) From {{"@d", def}, {"@i", o.Id}})
         o.Definition = def
      End If
   End Sub

   Sub Trigger(s As Session, st As TriggerStatementBody, text As String)
      Dim n = st.Name.BaseIdentifier.Value
      Dim tn = st.TriggerObject.Name.BaseIdentifier.Value
      Dim t = s.Db.Obj(tn)
      ' Only user tables ("U") are accepted as the trigger target, so a trigger on a view fails
      ' with 8197 here, whereas SQL Server accepts INSTEAD OF triggers on views.
      If t Is Nothing OrElse t.XType <> "U" Then Throw New SqlErr(8197, "The object '" & tn & "' does not exist or is invalid for this operation.", 16)
      Dim o = s.Db.Obj(n)
      Dim def = Session.StmtText(st, text)
      If TypeOf st Is CreateTriggerStatement Then
         If o IsNot Nothing Then Throw New SqlErr(2714, "There is already an object named '" & n & "' in the database.", 16)
         s.Db.AddObj(s.Lite, n, "TR", t.Id, def)
      Else
         If o Is Nothing OrElse o.XType <> "TR" Then Throw New SqlErr(208, "Invalid object name '" & n & "'.", 16)
         s.Lite.Exec("UPDATE _objects SET definition = @d, parent_id = @p WHERE id = @i", New Dictionary(Of String, Object) From {{"@d", def}, {"@p", t.Id}, {"@i", o.Id}})
         o.Definition = def : o.ParentId = t.Id
      End If
   End Sub

   Sub DropObjs(s As Session, st As DropObjectsStatement, xtype As String, word As String)
      For Each so In st.Objects
         Dim n = so.BaseIdentifier.Value
         Dim o = s.Db.Obj(n)
         If o Is Nothing OrElse o.XType <> xtype Then
            If st.IsIfExists Then Continue For
            Throw New SqlErr(3701, "Cannot drop the " & word & " '" & n & "', because it does not exist or you do not have permission.", 11)
         End If
         If xtype = "V" Then s.Lite.Exec("DROP VIEW IF EXISTS " & Tr.QI(o.Name)) : s.Db.Tables.Remove(o.Name)
         s.Db.DropObj(s.Lite, o.Name)
      Next
   End Sub

   Public Sub SelectInto(s As Session, into As SchemaObjectName, q As TQ, tr As Tr)
      Dim n = into.BaseIdentifier.Value
      Dim temp = n.StartsWith("#")
      If GetTable(s, n) IsNot Nothing OrElse (Not temp AndAlso s.Db.Obj(n) IsNot Nothing) Then Throw New SqlErr(2714, "There is already an object named '" & n & "' in the database.", 16)
      Dim lr = s.Lite.Query(q.Sql, tr.P)
      Dim rs = s.MakeResult(q, lr)
      Dim lines As New List(Of String)
      For Each c In rs.Cols
         If c.Name = "" Then Throw New SqlErr(1038, "An object or column name is missing or empty. For SELECT INTO statements, verify each column has a name.", 15, True)
         ' New columns take only the result type and are nullable with no IDENTITY property,
         ' whereas SQL Server's SELECT INTO normally carries over a source column's nullability
         ' and IDENTITY property.
         lines.Add(Tr.QI(c.Name) & " " & c.T.Decl() & If(c.T.IsStr, " COLLATE TSQL", ""))
      Next
      s.Lite.Exec(TableSql(n, temp, lines))
      Dim ins = "INSERT INTO " & Pfx(temp) & Tr.QI(n) & " VALUES (" & String.Join(", ", rs.Cols.Select(Function(c, i) "@p" & i)) & ")"
      For Each r In lr.Rows
         Dim ps As New Dictionary(Of String, Object)
         For i = 0 To r.Length - 1 : ps("@p" & i) = r(i) : Next
         s.Lite.Exec(ins, ps)
      Next
      If Not temp Then
         s.Db.AddObj(s.Lite, n, "U", 0, Nothing)
         s.Db.Reload(s.Lite, n)
      End If
      s.RowCount = lr.Rows.Count
      s.DoneCount(&HC1, lr.Rows.Count)
   End Sub

   Public Function MapPath(p As String) As String
      p = p.Replace("\", "/")
      ' A drive prefix is stripped, so C:\bak\db.bak is written to /bak/db.bak, whereas SQL Server
      ' writes to the given drive.
      If Regex.IsMatch(p, "^[A-Za-z]:/") Then p = p.Substring(2)
      Return p
   End Function

   Sub Backup(s As Session, st As BackupDatabaseStatement)
      Dim dbn = If(st.DatabaseName.Identifier IsNot Nothing, st.DatabaseName.Identifier.Value, ToStr(s.Eval(st.DatabaseName.ValueExpression)))
      If st.Devices.Count = 0 Then Throw New SqlErr(3206, "No entry in sysdevices for backup device. Update sysdevices and rerun statement.", 16)
      ' Only the first device is written, and WITH options such as DIFFERENTIAL or COMPRESSION are
      ' not read, whereas SQL Server stripes the backup across all listed devices and honours
      ' those options.
      Dim dev = st.Devices(0)
      Dim path As String
      If dev.PhysicalDevice IsNot Nothing Then
         path = ToStr(s.Eval(dev.PhysicalDevice))
      Else
         Dim ln = If(dev.LogicalDevice.Identifier IsNot Nothing, dev.LogicalDevice.Identifier.Value, ToStr(s.Eval(dev.LogicalDevice.ValueExpression)))
         If Not s.Srv.Devices.TryGetValue(ln, path) Then Throw New SqlErr(3206, "No entry in sysdevices for backup device '" & ln & "'. Update sysdevices and rerun statement.", 16)
      End If
      path = MapPath(path)
      Dim dir = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
      If Not IO.Directory.Exists(dir) Then Throw New SqlErr(3201, "Cannot open backup device '" & path & "'. Operating system error 3(The system cannot find the path specified.).", 16)
      Dim d = s.Srv.GetDb(dbn, False)
      ' Any existing file is replaced, whereas SQL Server by default (NOINIT) appends a new backup
      ' set to an existing media file.
      If IO.File.Exists(path) Then IO.File.Delete(path)
      If d Is s.Db Then
         If s.TranCount > 0 Then Throw New SqlErr(3021, "Cannot perform a backup or restore operation within a transaction.", 16)
         If Not s.Autocommit() Then s.Lite.Exec("COMMIT")
         Try
            s.Lite.Exec("VACUUM INTO " & Tr.Lit(path))
         Finally
            s.Lite.Exec("BEGIN")
         End Try
      Else
         Dim l As New Lite(d.Path)
         Fn.Register(l, Nothing)
         l.Exec("VACUUM INTO " & Tr.Lit(path))
         l.Conn.Close()
      End If
      ' The page count is the file length divided by 8192 using integer division, so a 20000-byte
      ' file reports 2 pages.
      Dim pages = CLng(New IO.FileInfo(path).Length \ 8192)
      s.Info("Processed " & pages & " pages for database '" & dbn & "', file '" & dbn & "' on file 1.", 4035)
      ' The elapsed time and rate in this message are fixed text, not measured as they are in SQL
      ' Server.
      s.Info("BACKUP DATABASE successfully processed " & pages & " pages in 0.100 seconds (1.000 MB/sec).", 3014)
   End Sub
End Module
