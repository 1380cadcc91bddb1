' Stand-in for SQL Server for this project: the server (logins, databases, log) and each database's
' catalog (tables with their declared T-SQL types, procedures, functions, triggers, users).
Imports System.Security.Cryptography

Public Class ObjInfo
   Public Id As Long, Name As String, XType As String, ParentId As Long, Definition As String
End Class

Public Class TableInfo
   Public Name As String, IsView As Boolean, IsTemp As Boolean, Id As Long
   Public Cols As List(Of ColInfo)
   Public NotNull As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
   Public Colls As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
   Public Ident As String, CreateSql As String, Db As DbInfo
   Dim Inferring As Boolean
   Public Function GetCols(s As Session) As List(Of ColInfo)
      If IsView AndAlso Not Inferring AndAlso Db IsNot Nothing Then
         Dim o = Db.Obj(Name)
         If o IsNot Nothing AndAlso o.Definition IsNot Nothing Then
            Inferring = True
            Try
               Dim v = TryCast(Db.ParseDef(s, o), ViewStatementBody)
               If v IsNot Nothing Then
                  Dim q = New Tr(s).Qry(v.SelectStatement.QueryExpression, New Scope())
                  If q.Cols IsNot Nothing AndAlso q.Cols.Count = Cols.Count Then
                     Return q.Cols.Select(Function(c, i) New ColInfo(Cols(i).Name, If(c.T, Cols(i).T))).ToList()
                  End If
               End If
            Catch
            Finally
               Inferring = False
            End Try
         End If
      End If
      Return Cols
   End Function
   Public Function Col(n As String) As ColInfo
      Return Cols.FirstOrDefault(Function(c) Tr.Eq(c.Name, n))
   End Function
End Class

Public Class DbInfo
   Public Name As String, Path As String, Lock As New Object, Srv As Server
   Public Tables As New Dictionary(Of String, TableInfo)(StringComparer.OrdinalIgnoreCase)
   Public Objs As New Dictionary(Of String, ObjInfo)(StringComparer.OrdinalIgnoreCase)
   Public Idents As New Dictionary(Of String, Long())(StringComparer.OrdinalIgnoreCase)  ' table -> seed, incr, last, hasLast
   Public IdentCols As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
   Dim Parsed As New Dictionary(Of String, TSqlStatement)

   ''' <summary>
   ''' Most columns of these compatibility views are fixed values. For example, sysindexes always
   ''' reports 0 in rows, rowcnt and the page counts, and sysusers reports NULL for sid, whereas SQL
   ''' Server fills them from real data.
   ''' </summary>
   Public Const Init As String = "
CREATE TABLE _objects (id INTEGER PRIMARY KEY, name nvarchar(128) COLLATE TSQL, xtype char(2) COLLATE TSQL, parent_id int DEFAULT 0, crdate datetime text, definition ntext);
CREATE TABLE _identity (tbl nvarchar(128) PRIMARY KEY COLLATE TSQL, col nvarchar(128), seed bigint, incr bigint, last bigint);
CREATE TABLE _users (uid INTEGER PRIMARY KEY, name nvarchar(128) COLLATE TSQL UNIQUE, login nvarchar(128) COLLATE TSQL, issqlrole int);
CREATE TABLE _members (uid int, roleuid int);
CREATE TABLE _perms (id int, grantee int, grantor int, actadd int, actmod int);
INSERT INTO _users VALUES (0, 'public', NULL, 1), (1, 'dbo', 'sa', 0), (2, 'guest', NULL, 0), (3, 'INFORMATION_SCHEMA', NULL, 0), (4, 'sys', NULL, 0),
 (16384, 'db_owner', NULL, 1), (16385, 'db_accessadmin', NULL, 1), (16386, 'db_securityadmin', NULL, 1), (16387, 'db_ddladmin', NULL, 1),
 (16389, 'db_backupoperator', NULL, 1), (16390, 'db_datareader', NULL, 1), (16391, 'db_datawriter', NULL, 1), (16392, 'db_denydatareader', NULL, 1), (16393, 'db_denydatawriter', NULL, 1);
CREATE VIEW sysobjects AS SELECT name, id, xtype, 1 AS uid, 0 AS info, 0 AS status, 0 AS base_schema_ver, 0 AS replinfo, parent_id AS parent_obj, crdate,
 0 AS ftcatid, 0 AS schema_ver, 0 AS stats_schema_ver, CASE WHEN xtype IN ('PK', 'UQ') THEN 'K' ELSE xtype END AS type, 0 AS userstat, 0 AS sysstat, 0 AS indexdel,
 crdate AS refdate, 0 AS version, 0 AS deltrig, 0 AS instrig, 0 AS updtrig, 0 AS seltrig, 0 AS category, 0 AS cache FROM _objects;
CREATE VIEW syscolumns AS SELECT p.name AS name, o.id AS id, _xtype(p.type) AS xtype, 0 AS typestat, _xtype(p.type) AS xusertype, _collen(p.type) AS length,
 _colprec(p.type) AS xprec, _colscale(p.type) AS xscale, p.cid + 1 AS colid, 0 AS xoffset, 0 AS bitpos, 0 AS reserved, 0 AS colstat, 0 AS cdefault, 0 AS domain,
 0 AS number, p.cid + 1 AS colorder, NULL AS autoval, 0 AS offset, 0 AS collationid, 0 AS language, CASE WHEN p.""notnull"" THEN 0 ELSE 8 END AS status,
 _xtype(p.type) AS type, 0 AS usertype, NULL AS printfmt, _colprec(p.type) AS prec, _colscale(p.type) AS scale, 0 AS iscomputed, 0 AS isoutparam,
 1 - p.""notnull"" AS isnullable, _colcoll(o.name, p.name, p.type) AS collation, NULL AS tdscollation
 FROM _objects o JOIN pragma_table_info(o.name) p WHERE o.xtype IN ('U', 'V');
CREATE VIEW sysindexes AS SELECT o.id AS id, 0 AS status, NULL AS first, il.seq + 1 AS indid, NULL AS root, 0 AS minlen, il.""unique"" AS keycnt, 0 AS groupid,
 0 AS dpages, 0 AS reserved, 0 AS used, 0 AS rowcnt, 0 AS rowmodctr, 0 AS reserved3, 0 AS reserved4, 0 AS xmaxlen, 0 AS maxirow, 0 AS OrigFillFactor,
 0 AS StatVersion, 0 AS reserved2, NULL AS FirstIAM, 0 AS impid, 0 AS lockflags, 0 AS pgmodctr, NULL AS keys, _ixname(o.name, il.name) AS name,
 NULL AS statblob, 0 AS maxlen, 0 AS rows FROM _objects o JOIN pragma_index_list(o.name) il WHERE o.xtype = 'U';
CREATE VIEW sysusers AS SELECT uid, 0 AS status, name, NULL AS sid, NULL AS roles, NULL AS createdate, NULL AS updatedate, 0 AS altuid, NULL AS password,
 CASE WHEN uid >= 16384 THEN uid ELSE 0 END AS gid, NULL AS environ, CASE WHEN login IS NOT NULL THEN 1 ELSE 0 END AS hasdbaccess,
 CASE WHEN login IS NOT NULL THEN 1 ELSE 0 END AS islogin, 0 AS isntname, 0 AS isntgroup, 0 AS isntuser,
 CASE WHEN issqlrole = 0 AND login IS NOT NULL THEN 1 ELSE 0 END AS issqluser, 0 AS isaliased, issqlrole, 0 AS isapprole FROM _users;
CREATE VIEW syspermissions AS SELECT id, grantee, grantor, actadd, actmod, 0 AS seladd, 0 AS selmod, 0 AS updadd, 0 AS updmod, 0 AS refadd, 0 AS refmod FROM _perms;
CREATE VIEW sysmembers AS SELECT uid AS memberuid, roleuid AS groupuid FROM _members;
CREATE VIEW syscomments AS SELECT id, 1 AS number, 1 AS colid, 0 AS status, definition AS text FROM _objects WHERE definition IS NOT NULL;
"

   Public Function Connect(s As Session) As Lite
      Dim l As New Lite(Path)
      Fn.Register(l, s)
      l.Exec("PRAGMA busy_timeout=10000")
      l.Exec("PRAGMA synchronous=NORMAL")
      l.Exec("PRAGMA legacy_alter_table=ON")
      l.Exec("PRAGMA recursive_triggers=OFF")
      Return l
   End Function

   Public Sub Load(l As Lite)
      Tables.Clear() : Objs.Clear() : Idents.Clear() : IdentCols.Clear() : Parsed.Clear()
      For Each r In l.Query("SELECT id, name, xtype, parent_id, definition FROM _objects", Nothing).Rows
         Objs(CStr(r(1))) = New ObjInfo With {.Id = CLng(r(0)), .Name = CStr(r(1)), .XType = CStr(r(2)).Trim(), .ParentId = If(IsNull(r(3)), 0, CLng(r(3))), .Definition = If(IsNull(r(4)), Nothing, CStr(r(4)))}
      Next
      For Each r In l.Query("SELECT tbl, col, seed, incr, last FROM _identity", Nothing).Rows
         Idents(CStr(r(0))) = {CLng(r(2)), CLng(r(3)), If(IsNull(r(4)), 0, CLng(r(4))), If(IsNull(r(4)), 0, 1)}
         IdentCols(CStr(r(0))) = CStr(r(1))
      Next
      For Each r In l.Query("SELECT name, type, sql FROM sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%'", Nothing).Rows
         LoadTable(l, CStr(r(0)), CStr(r(1)) = "view", If(IsNull(r(2)), "", CStr(r(2))))
      Next
   End Sub

   Public Sub LoadTable(l As Lite, n As String, isView As Boolean, sql As String)
      Dim ti As New TableInfo With {.Name = n, .IsView = isView, .CreateSql = sql, .Cols = New List(Of ColInfo), .Db = Me}
      For Each r In l.Query("SELECT name, type, ""notnull"" FROM pragma_table_info(" & Tr.Lit(n) & ")", Nothing).Rows
         Dim t = TType.Parse(CStr(If(r(1), "")))
         If t IsNot Nothing AndAlso t.Rank = 0 Then t = Nothing
         ti.Cols.Add(New ColInfo(CStr(r(0)), t))
         If CLng(r(2)) <> 0 Then ti.NotNull.Add(CStr(r(0)))
      Next
      For Each m As Match In Regex.Matches(sql, "^""((?:[^""]|"""")+)"" [^\r\n]*COLLATE (TSQL\w*)", RegexOptions.Multiline)
         ti.Colls(m.Groups(1).Value.Replace("""""", """")) = m.Groups(2).Value
      Next
      If IdentCols.ContainsKey(n) Then ti.Ident = IdentCols(n)
      Dim o = Obj(n)
      If o IsNot Nothing Then ti.Id = o.Id
      Tables(n) = ti
   End Sub

   Public Sub Reload(l As Lite, n As String)
      Tables.Remove(n)
      Dim r = l.Query("SELECT name, type, sql FROM sqlite_master WHERE type IN ('table', 'view') AND name = " & Tr.Lit(n) & " COLLATE NOCASE", Nothing)
      If r.Rows.Count > 0 Then LoadTable(l, CStr(r.Rows(0)(0)), CStr(r.Rows(0)(1)) = "view", If(IsNull(r.Rows(0)(2)), "", CStr(r.Rows(0)(2))))
   End Sub

   Public Function Table(n As String, s As Session) As TableInfo
      Dim t As TableInfo = Nothing
      ' A name with one leading underscore never resolves to a table here, because such names hold
      ' the stub's own catalog tables (_objects, _identity, _users and others). On SQL Server such
      ' names are ordinary user tables.
      If n.StartsWith("_") AndAlso Not n.StartsWith("__") Then Return Nothing
      Tables.TryGetValue(n, t)
      Return t
   End Function

   Public Function Obj(n As String) As ObjInfo
      Dim o As ObjInfo = Nothing
      Objs.TryGetValue(n, o)
      Return o
   End Function

   Public Function IsUdf(n As String) As Boolean
      Dim o = Obj(n)
      Return o IsNot Nothing AndAlso o.XType = "FN"
   End Function

   Public Function UdfType(n As String, s As Session) As TType
      Dim f = TryCast(ParseDef(s, Obj(n)), FunctionStatementBody)
      If f Is Nothing OrElse TypeOf f.ReturnType IsNot ScalarFunctionReturnType Then Return Nothing
      Return TType.FromRef(CType(f.ReturnType, ScalarFunctionReturnType).DataType)
   End Function

   Public Function ParseDef(s As Session, o As ObjInfo) As TSqlStatement
      Dim st As TSqlStatement = Nothing
      If Parsed.TryGetValue(o.Definition, st) Then Return st
      Dim sc = s.Parse(o.Definition)
      st = sc.Batches(0).Statements(0)
      Parsed(o.Definition) = st
      Return st
   End Function

   Public Function TriggersOf(table As String, kind As String, s As Session) As List(Of ObjInfo)
      Dim r As New List(Of ObjInfo)
      Dim t = Obj(table)
      If t Is Nothing Then Return r
      ' The triggers are taken in creation order (ascending id), whereas SQL Server guarantees no
      ' order beyond the first and last triggers set with sp_settriggerorder.
      For Each o In Objs.Values.Where(Function(x) x.XType = "TR" AndAlso x.ParentId = t.Id).OrderBy(Function(x) x.Id)
         Dim d = TryCast(ParseDef(s, o), TriggerStatementBody)
         If d Is Nothing Then Continue For
         For Each a In d.TriggerActions
            If (kind = "I" AndAlso a.TriggerActionType = TriggerActionType.Insert) OrElse (kind = "U" AndAlso a.TriggerActionType = TriggerActionType.Update) OrElse (kind = "D" AndAlso a.TriggerActionType = TriggerActionType.Delete) Then r.Add(o) : Exit For
         Next
      Next
      Return r
   End Function

   Public Function HasTriggers(table As String, kind As String, s As Session) As Boolean
      Dim t = Obj(table)
      If t Is Nothing Then Return False
      If Not Objs.Values.Any(Function(x) x.XType = "TR" AndAlso x.ParentId = t.Id) Then Return False
      Return TriggersOf(table, kind, s).Count > 0
   End Function

   Public Function AddObj(l As Lite, name As String, xtype As String, parent As Long, def As String) As ObjInfo
      Dim id = CLng(If(l.Scalar("SELECT max(id) FROM _objects"), 0L)) + 1
      If id < 1000 Then id = 1000
      Dim o As New ObjInfo With {.Id = id, .Name = name, .XType = xtype, .ParentId = parent, .Definition = def}
      l.Exec("INSERT INTO _objects (id, name, xtype, parent_id, crdate, definition) VALUES (@i, @n, @x, @p, getdate(), @d)", New Dictionary(Of String, Object) From {{"@i", o.Id}, {"@n", name}, {"@x", xtype}, {"@p", parent}, {"@d", def}})
      Objs(name) = o
      Return o
   End Function

   Public Sub DropObj(l As Lite, name As String)
      Dim o = Obj(name)
      If o Is Nothing Then Return
      l.Exec("DELETE FROM _objects WHERE id = @i OR parent_id = @i", New Dictionary(Of String, Object) From {{"@i", o.Id}})
      l.Exec("DELETE FROM _perms WHERE id = @i", New Dictionary(Of String, Object) From {{"@i", o.Id}})
      Objs.Remove(name)
      For Each k In Objs.Values.Where(Function(x) x.ParentId = o.Id).Select(Function(x) x.Name).ToList() : Objs.Remove(k) : Next
   End Sub

   ' ---- identity
   Public Function NextId(s As Session, table As String) As Long
      Dim a As Long() = Nothing
      If table.StartsWith("#") Then
         If Not s.TempIdent.TryGetValue(table, a) Then Throw New SqlErr(50000, "No identity on " & table)
      ElseIf Not Idents.TryGetValue(table, a) Then
         Throw New SqlErr(50000, "No identity on " & table)
      End If
      Dim v = If(a(3) = 0, a(0), a(2) + a(1))
      a(2) = v : a(3) = 1
      s.Identity = CDec(v)
      If Not table.StartsWith("#") Then s.Lite.Exec("UPDATE _identity SET last = " & v & " WHERE tbl = " & Tr.Lit(table))
      Return v
   End Function
   Public Function TempIdentCol(s As Session, table As String) As String
      Dim v As String = Nothing
      s.TempIdentCols.TryGetValue(table, v)
      Return v
   End Function
   Public Sub BumpIdent(s As Session, ti As TableInfo)
      Dim a As Long() = Nothing
      If Not (If(ti.IsTemp, s.TempIdent, Idents)).TryGetValue(ti.Name, a) Then Return
      Dim m = s.Lite.Scalar("SELECT max(" & Tr.QI(ti.Ident) & ") FROM " & If(ti.IsTemp, "temp.", "") & Tr.QI(ti.Name))
      If IsNull(m) Then Return
      If a(3) = 0 OrElse CLng(m) > a(2) Then
         a(2) = CLng(m) : a(3) = 1
         If Not ti.IsTemp Then s.Lite.Exec("UPDATE _identity SET last = " & a(2) & " WHERE tbl = " & Tr.Lit(ti.Name))
      End If
   End Sub
   Public Sub ResetIdent(s As Session, table As String)
      Dim a As Long() = Nothing
      If Idents.TryGetValue(table, a) Then
         a(2) = 0 : a(3) = 0
         s.Lite.Exec("UPDATE _identity SET last = NULL WHERE tbl = " & Tr.Lit(table))
      End If
   End Sub

   ' ---- users
   Public Function HasLogin(s As Session, login As String) As Boolean
      Return s.Lite.Scalar("SELECT uid FROM _users WHERE login = @l AND issqlrole = 0", New Dictionary(Of String, Object) From {{"@l", login}}) IsNot Nothing
   End Function
End Class

Public Class Server
   Public Port As Integer, DataDir As String, ScriptPath As String, SaPassword As String, LogPath As String
   ' Databases that are not made at login (--no-create): opening one that isn't there fails with 4060, as on SQL Server.
   Public NoCreate As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
   ' Databases made from a script of their own (--script-db) instead of ScriptPath.
   Public DbScripts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
   Public Name As String = "SQLSTANDIN"
   Dim Dbs As New Dictionary(Of String, DbInfo)(StringComparer.OrdinalIgnoreCase)
   Dim NextSpid As Integer = 51
   ReadOnly LogLock As New Object
   Public Devices As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

   Public Sub Log(s As String)
      If LogPath Is Nothing Then Return
      SyncLock LogLock
         IO.File.AppendAllText(LogPath, DateTime.Now.ToString("HH:mm:ss.fff ") & s & vbLf)
      End SyncLock
   End Sub

   ' ---- logins (name, password hash, default database) in <data>/logins.tsv
   Function LoginsFile() As String
      Return IO.Path.Combine(DataDir, "logins.tsv")
   End Function
   Public Shared Function Hash(name As String, pw As String) As String
      Return Convert.ToHexString(SHA256.HashData(Encoding.UTF8.GetBytes(name.ToLowerInvariant() & ":" & pw)))
   End Function
   Public Function Logins() As Dictionary(Of String, String())
      Dim d As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
      SyncLock LogLock
         If IO.File.Exists(LoginsFile()) Then
            For Each ln In IO.File.ReadAllLines(LoginsFile())
               Dim p = ln.Split(vbTab)
               If p.Length >= 2 Then d(p(0)) = p
            Next
         End If
      End SyncLock
      Return d
   End Function
   Public Sub SaveLogins(d As Dictionary(Of String, String()))
      SyncLock LogLock
         IO.File.WriteAllLines(LoginsFile(), d.Values.Select(Function(p) String.Join(vbTab, p)))
      End SyncLock
   End Sub
   Public Sub SetLogin(name As String, pw As String, Optional defdb As String = Nothing, Optional create As Boolean = False)
      If Tr.Eq(name, "sa") Then
         If create Then Throw New SqlErr(15025, "The server principal 'sa' already exists.", 16)
         SaPassword = pw : Return
      End If
      Dim d = Logins()
      If create AndAlso d.ContainsKey(name) Then Throw New SqlErr(15025, "The server principal '" & name & "' already exists.", 16)
      If Not create AndAlso Not d.ContainsKey(name) Then Throw New SqlErr(15151, "Cannot alter the login '" & name & "', because it does not exist or you do not have permission.", 16)
      Dim old = If(d.ContainsKey(name), d(name), Nothing)
      d(name) = {name, Hash(name, If(pw, "")), If(defdb, If(old IsNot Nothing AndAlso old.Length > 2, old(2), "master"))}
      SaveLogins(d)
   End Sub
   Public Sub DropLogin(name As String)
      Dim d = Logins()
      If Not d.Remove(name) Then Throw New SqlErr(15151, "Cannot drop the login '" & name & "', because it does not exist or you do not have permission.", 16)
      SaveLogins(d)
   End Sub
   Public Function CheckLogin(name As String, pw As String) As Boolean
      If Tr.Eq(name, "sa") Then Return pw = SaPassword
      Dim d = Logins()
      Return d.ContainsKey(name) AndAlso d(name)(1) = Hash(name, pw)
   End Function

   ' ---- databases
   Public Function DbFile(name As String) As String
      Return IO.Path.Combine(DataDir, name & ".db")
   End Function
   Public Function Exists(name As String) As Boolean
      SyncLock Dbs
         Return Dbs.ContainsKey(name) OrElse IO.File.Exists(DbFile(name))
      End SyncLock
   End Function

   Public Function GetDb(name As String, create As Boolean, Optional withScript As Boolean = True) As DbInfo
      If name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 OrElse name = "" Then Throw New SqlErr(4060, "Cannot open database """ & name & """ requested by the login. The login failed.", 11)
      SyncLock Dbs
         Dim d As DbInfo = Nothing
         If Dbs.TryGetValue(name, d) Then Return d
         Dim f = DbFile(name)
         Dim isNew = Not IO.File.Exists(f)
         ' A missing database that is not listed in NoCreate is created the first time it is
         ' opened, whereas SQL Server never creates a database at login and always fails with
         ' 4060.
         If isNew AndAlso (Not create OrElse NoCreate.Contains(name)) Then Throw New SqlErr(4060, "Cannot open database """ & name & """ requested by the login. The login failed.", 11)
         d = New DbInfo With {.Name = name, .Path = f, .Srv = Me}
         If isNew Then
            Dim l As New Lite(f)
            Fn.Register(l, Nothing)
            l.Exec("PRAGMA journal_mode=WAL")
            For Each stmt In DbInfo.Init.Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
               If stmt.Trim() <> "" Then l.Exec(stmt)
            Next
            d.Load(l)
            l.Conn.Close()
            Dbs(name) = d
            Dim sys = {"master", "tempdb", "model", "msdb"}.Contains(name.ToLowerInvariant())
            If withScript AndAlso Not sys AndAlso (ScriptPath IsNot Nothing OrElse DbScripts.ContainsKey(name)) Then RunScript(d)
         Else
            Dim l As New Lite(f)
            Fn.Register(l, Nothing)
            d.Load(l)
            l.Conn.Close()
            Dbs(name) = d
         End If
         Return d
      End SyncLock
   End Function

   Sub RunScript(d As DbInfo)
      Dim ScriptPath = If(DbScripts.ContainsKey(d.Name), DbScripts(d.Name), Me.ScriptPath)
      If Not IO.File.Exists(ScriptPath) Then
         Log("create database " & d.Name & ": script not found: " & ScriptPath)
         Return
      End If
      Log("create database " & d.Name & " from " & ScriptPath)
      Dim s As New Session(Me, d, 1) With {.LoginName = "sa", .IsSa = True, .IsScript = True}
      Dim text = IO.File.ReadAllText(ScriptPath)
      ' GO separates batches, as in sqlcmd
      For Each b In Regex.Split(text, "^\s*GO\s*(?:--.*)?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
         If b.Trim() = "" Then Continue For
         s.Out = New TokenBuf
         s.RunBatch(b, Nothing, False)
      Next
      s.Close()
      Log("create database " & d.Name & ": done")
   End Sub

   Public Function OpenSession(user As String, pass As String, db As String) As Session
      If Not CheckLogin(user, pass) Then Throw New SqlErr(18456, "Login failed for user '" & user & "'.", 14)
      If db = "" Then
         Dim lg = Logins()
         db = If(lg.ContainsKey(user) AndAlso lg(user).Length > 2, lg(user)(2), "master")
      End If
      Dim d = GetDb(db, True)
      Dim spid As Integer
      SyncLock Dbs
         spid = NextSpid : NextSpid += 1 : If NextSpid > 30000 Then NextSpid = 51
      End SyncLock
      Dim s As New Session(Me, d, spid) With {.LoginName = If(Tr.Eq(user, "sa"), "sa", user), .IsSa = Tr.Eq(user, "sa")}
      If Not s.IsSa Then
         Dim r = s.Lite.Query("SELECT uid, name FROM _users WHERE login = @l AND issqlrole = 0", New Dictionary(Of String, Object) From {{"@l", user}})
         If r.Rows.Count = 0 Then
            s.Lite.Conn.Close()
            Throw New SqlErr(4060, "Cannot open database """ & db & """ requested by the login. The login failed.", 11)
         End If
         s.UserId = CInt(r.Rows(0)(0)) : s.UserName = CStr(r.Rows(0)(1))
      End If
      Log("login " & user & " -> " & d.Name & " (spid " & spid & ")")
      Return s
   End Function

   Public Sub Listen()
      Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, Port)
      l.Start()
      Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & Port & ", data " & DataDir)
      Log("listening on 127.0.0.1:" & Port)
      Do
         Dim so = l.AcceptSocket()
         so.NoDelay = True
         Dim c As New TdsConn(Me, so)
         Dim th As New Threading.Thread(AddressOf c.Run) With {.IsBackground = True}
         th.Start()
      Loop
   End Sub
End Class
