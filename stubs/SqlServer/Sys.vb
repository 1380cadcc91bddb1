' Stand-in for SQL Server for this project: system procedures (sp_helpuser, sp_addrole, sp_adduser,
' sp_addlogin, sp_password, ...), GRANT/REVOKE and the login/user/role statements.
Public Module Sys
   Function ArgV(args As List(Of Tuple(Of String, Object, String)), name As String, pos As Integer) As Object
      Dim t = args.FirstOrDefault(Function(x) x.Item1 IsNot Nothing AndAlso Tr.Eq(x.Item1, name))
      If t Is Nothing AndAlso pos < args.Count AndAlso args(pos).Item1 Is Nothing Then t = args(pos)
      If t Is Nothing OrElse IsNull(t.Item2) Then Return Nothing
      Return t.Item2
   End Function
   Function SArg(args As List(Of Tuple(Of String, Object, String)), nm As String, pos As Integer) As String
      Dim v = ArgV(args, nm, pos)
      Return If(v Is Nothing, Nothing, ToStr(v).Trim())
   End Function
   Function PD(ParamArray kv() As Object) As Dictionary(Of String, Object)
      Dim d As New Dictionary(Of String, Object)
      For i = 0 To kv.Length - 1 Step 2 : d(CStr(kv(i))) = kv(i + 1) : Next
      Return d
   End Function

   Public Function CallProc(s As Session, name As String, args As List(Of Tuple(Of String, Object, String))) As Object
      Select Case name
         Case "sp_helpuser" : HelpUser(s, SArg(args, "@name_in_db", 0))
         Case "sp_addrole" : AddRole(s, SArg(args, "@rolename", 0))
         Case "sp_droprole" : DropPrincipal(s, SArg(args, "@rolename", 0), True)
         Case "sp_adduser" : AddUser(s, SArg(args, "@loginame", 0), SArg(args, "@name_in_db", 1), SArg(args, "@grpname", 2))
         Case "sp_grantdbaccess" : AddUser(s, SArg(args, "@loginame", 0), SArg(args, "@name_in_db", 1), Nothing)
         Case "sp_dropuser", "sp_revokedbaccess" : DropPrincipal(s, SArg(args, "@name_in_db", 0), False)
         Case "sp_addrolemember" : Member(s, SArg(args, "@rolename", 0), SArg(args, "@membername", 1), True)
         Case "sp_droprolemember" : Member(s, SArg(args, "@rolename", 0), SArg(args, "@membername", 1), False)
         Case "sp_addlogin"
            s.Srv.SetLogin(SArg(args, "@loginame", 0), If(SArg(args, "@passwd", 1), ""), SArg(args, "@defdb", 2), True)
            s.Info("New login created.", 15298)
         Case "sp_droplogin" : s.Srv.DropLogin(SArg(args, "@loginame", 0))
         Case "sp_password"
            Dim lg = If(SArg(args, "@loginame", 2), s.LoginName)
            Dim old = CStr(ArgV(args, "@old", 0)), nw = CStr(If(ArgV(args, "@new", 1), ""))
            If Not s.IsSa AndAlso Not s.Srv.CheckLogin(lg, If(old, "")) Then Throw New SqlErr(15151, "Cannot alter the login '" & lg & "', because it does not exist or you do not have permission.", 16)
            s.Srv.SetLogin(lg, nw)
            s.Info("Password changed.", 15478)
         Case "sp_defaultdb"
            Dim lg = SArg(args, "@loginame", 0), d = s.Srv.Logins()
            If Not d.ContainsKey(lg) Then Throw New SqlErr(15007, "'" & lg & "' is not a valid login or you do not have permission.", 16)
            ' No check is made that the named default database exists, whereas SQL Server rejects
            ' a database that does not exist.
            d(lg) = {d(lg)(0), d(lg)(1), SArg(args, "@defdb", 1)} : s.Srv.SaveLogins(d)
         ' The @devtype argument is not read, so no device type is checked, unlike SQL Server,
         ' which accepts only known device types.
         Case "sp_addumpdevice" : s.Srv.Devices(SArg(args, "@logicalname", 1)) = SArg(args, "@physicalname", 2)
         Case "sp_dropdevice" : s.Srv.Devices.Remove(SArg(args, "@logicalname", 0))
         Case "sp_executesql"
            Dim sql = ToStr(If(ArgV(args, "@stmt", 0), ""))
            Dim decl = SArg(args, "@params", 1)
            Dim rest = args.Skip(If(decl Is Nothing, 1, 2)).ToList()
            s.Frames.Add(New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase))
            s.Depth += 1
            Dim outs As New List(Of Tuple(Of String, String))
            Try
               If decl IsNot Nothing AndAlso decl <> "" Then
                  For Each b In s.Parse("DECLARE " & decl).Batches
                     For Each st In b.Statements
                        For Each d In CType(st, DeclareVariableStatement).Declarations
                           s.DeclareVar(d.VariableName.Value, TType.FromRef(d.DataType))
                        Next
                     Next
                  Next
                  Dim names = s.Frames.Last().Keys.ToList()
                  For i = 0 To rest.Count - 1
                     Dim n = If(rest(i).Item1, If(i < names.Count, names(i), Nothing))
                     If n IsNot Nothing AndAlso s.FindVar(n) IsNot Nothing Then s.SetVar(n, rest(i).Item2)
                     If rest(i).Item3 IsNot Nothing AndAlso n IsNot Nothing Then outs.Add(Tuple.Create(n, rest(i).Item3))
                  Next
               End If
               Dim script = s.Parse(sql)
               For Each b In script.Batches : s.Run(b.Statements, sql) : Next
            Catch ex As ReturnEx
            Finally
               s.Depth -= 1
               Dim f = s.Frames.Last()
               s.Frames.RemoveAt(s.Frames.Count - 1)
               For Each o In outs : s.SetVar(o.Item2, f(o.Item1).Value) : Next
            End Try
         Case "sp_helptext"
            Dim o = s.Db.Obj(SArg(args, "@objname", 0))
            If o Is Nothing OrElse o.Definition Is Nothing Then Throw New SqlErr(15197, "There is no text for object '" & SArg(args, "@objname", 0) & "'.", 16)
            Dim rs As New ResultSet
            rs.Cols.Add(New ColInfo("Text", New TType("nvarchar", 255)))
            ' Each line of the definition becomes exactly one row however long it is, while SQL
            ' Server also splits lines longer than 255 characters.
            For Each ln In o.Definition.Split(vbLf) : rs.Rows.Add({ln & vbLf}) : Next
            s.Emit(rs)
         Case Else
            Throw New SqlErr(2812, "Could not find stored procedure '" & name & "'.", 16)
      End Select
      Return 0L
   End Function

   Function Uid(s As Session, name As String) As Object
      Return s.Lite.Scalar("SELECT uid FROM _users WHERE name = @n", PD("@n", name))
   End Function

   Sub HelpUser(s As Session, name As String)
      Dim rs As New ResultSet
      Dim nv = New TType("nvarchar", 128)
      If name IsNot Nothing Then
         Dim r = s.Lite.Query("SELECT uid, issqlrole FROM _users WHERE name = @n", PD("@n", name))
         If r.Rows.Count = 0 Then
            ' a login name that is mapped to a user
            r = s.Lite.Query("SELECT uid, issqlrole FROM _users WHERE login = @n AND issqlrole = 0", PD("@n", name))
            If r.Rows.Count = 0 Then Throw New SqlErr(15198, "The name supplied (" & name & ") is not a user, role, or aliased login.", 16)
         End If
         If CLng(r.Rows(0)(1)) = 1 Then
            rs.Cols.AddRange({New ColInfo("Role_name", nv), New ColInfo("Role_id", TType.SmallInt), New ColInfo("Users_in_role", nv), New ColInfo("Userid", TType.SmallInt)})
            For Each m In s.Lite.Query("SELECT r.name, r.uid, u.name, u.uid FROM _users r JOIN _members m ON m.roleuid = r.uid JOIN _users u ON u.uid = m.uid WHERE r.uid = @u ORDER BY u.name", PD("@u", r.Rows(0)(0))).Rows
               rs.Rows.Add(m)
            Next
            s.Emit(rs) : Return
         End If
      End If
      rs.Cols.AddRange({New ColInfo("UserName", nv), New ColInfo("RoleName", nv), New ColInfo("LoginName", nv), New ColInfo("DefDBName", nv), New ColInfo("DefSchemaName", nv), New ColInfo("UserID", TType.SmallInt), New ColInfo("SID", New TType("varbinary", 85))})
      ' Every user mapped to a login gets the SID X'01', and every user except uid 1 gets the
      ' current database as its default, whereas SQL Server reports each login's own SID and
      ' default database.
      Dim sql = "SELECT u.name, coalesce(r.name, CASE WHEN u.uid = 1 THEN 'db_owner' ELSE 'public' END), u.login, CASE WHEN u.uid = 1 THEN 'master' ELSE @db END, CASE WHEN u.uid IN (3, 4) THEN NULL ELSE 'dbo' END, u.uid, CASE WHEN u.login IS NULL THEN NULL ELSE X'01' END " &
                "FROM _users u LEFT JOIN _members m ON m.uid = u.uid LEFT JOIN _users r ON r.uid = m.roleuid WHERE u.issqlrole = 0 AND (u.login IS NOT NULL OR u.uid IN (3, 4))" &
                If(name Is Nothing, "", " AND (u.name = @n OR u.login = @n)") & " ORDER BY u.name, r.name"
      For Each r In s.Lite.Query(sql, PD("@n", name, "@db", s.Db.Name)).Rows : rs.Rows.Add(r) : Next
      s.Emit(rs)
   End Sub

   Sub AddRole(s As Session, name As String)
      If name Is Nothing Then Throw New SqlErr(201, "Procedure or function 'sp_addrole' expects parameter '@rolename', which was not supplied.", 16)
      If Uid(s, name) IsNot Nothing Then Throw New SqlErr(15023, "User, group, or role '" & name & "' already exists in the current database.", 16)
      Dim u = Math.Max(16400L, CLng(If(s.Lite.Scalar("SELECT max(uid) FROM _users WHERE uid >= 16400"), 16399L)) + 1)
      s.Lite.Exec("INSERT INTO _users (uid, name, login, issqlrole) VALUES (@u, @n, NULL, 1)", PD("@u", u, "@n", name))
      s.Info("New role added.", 15029)
   End Sub

   Sub AddUser(s As Session, login As String, name As String, grp As String)
      If login Is Nothing Then Throw New SqlErr(201, "Procedure or function 'sp_adduser' expects parameter '@loginame', which was not supplied.", 16)
      If name Is Nothing Then name = login
      If Not Tr.Eq(login, "sa") AndAlso Not s.Srv.Logins().ContainsKey(login) Then Throw New SqlErr(15007, "'" & login & "' is not a valid login or you do not have permission.", 16)
      If Uid(s, name) IsNot Nothing OrElse s.Lite.Scalar("SELECT uid FROM _users WHERE login = @l", PD("@l", login)) IsNot Nothing Then Throw New SqlErr(15023, "User, group, or role '" & name & "' already exists in the current database.", 16)
      Dim g As Object = Nothing
      If grp IsNot Nothing Then
         g = Uid(s, grp)
         If g Is Nothing Then Throw New SqlErr(15014, "The role '" & grp & "' does not exist in the current database.", 16)
      End If
      Dim u = Math.Max(5L, CLng(If(s.Lite.Scalar("SELECT max(uid) FROM _users WHERE uid >= 5 AND uid < 16384"), 4L)) + 1)
      s.Lite.Exec("INSERT INTO _users (uid, name, login, issqlrole) VALUES (@u, @n, @l, 0)", PD("@u", u, "@n", name, "@l", login))
      If g IsNot Nothing Then s.Lite.Exec("INSERT INTO _members (uid, roleuid) VALUES (@u, @g)", PD("@u", u, "@g", g))
      s.Info("Granted database access to '" & login & "'.", 15298)
   End Sub

   ''' <summary>
   ''' The role flag is never read, so sp_droprole can remove a user and sp_dropuser a role, and a
   ''' role's memberships are deleted along with it; SQL Server rejects a principal of the wrong
   ''' kind and refuses to drop a role that still has members.
   ''' </summary>
   Sub DropPrincipal(s As Session, name As String, role As Boolean)
      Dim u = Uid(s, name)
      If u Is Nothing Then Throw New SqlErr(15008, "User '" & name & "' does not exist in the current database.", 16)
      If CLng(u) < 5 OrElse (CLng(u) >= 16384 AndAlso CLng(u) < 16400) Then Throw New SqlErr(15150, "Cannot drop the principal '" & name & "'.", 16)
      s.Lite.Exec("DELETE FROM _users WHERE uid = @u", PD("@u", u))
      s.Lite.Exec("DELETE FROM _members WHERE uid = @u OR roleuid = @u", PD("@u", u))
      s.Lite.Exec("DELETE FROM _perms WHERE grantee = @u", PD("@u", u))
   End Sub

   Sub Member(s As Session, role As String, mem As String, add As Boolean)
      Dim r = Uid(s, role), m = Uid(s, mem)
      If r Is Nothing Then Throw New SqlErr(15014, "The role '" & role & "' does not exist in the current database.", 16)
      If m Is Nothing Then Throw New SqlErr(15410, "User or role '" & mem & "' does not exist in this database.", 16)
      s.Lite.Exec("DELETE FROM _members WHERE uid = @m AND roleuid = @r", PD("@m", m, "@r", r))
      If add Then s.Lite.Exec("INSERT INTO _members (uid, roleuid) VALUES (@m, @r)", PD("@m", m, "@r", r))
   End Sub

   Function Bits(perm As String) As Integer
      Select Case perm.ToUpperInvariant()
         Case "SELECT" : Return 1
         Case "UPDATE" : Return 2
         Case "REFERENCES" : Return 4
         Case "INSERT" : Return 8
         Case "DELETE" : Return 16
         Case "EXECUTE", "EXEC" : Return 32
         Case "ALL" : Return 63
      End Select
      Return 0
   End Function

   ''' <summary>
   ''' Only permissions on a named object are kept, and a statement with no object target returns
   ''' without doing anything, unlike SQL Server's database-level permissions. Any SecurityStatement
   ''' that is not a GRANT clears bits, so a DENY passed here acts like a REVOKE instead of
   ''' recording a deny. An unknown permission name adds no bit, and the grantor is always uid 1.
   ''' </summary>
   Public Sub Grant(s As Session, st As SecurityStatement)
      If st.SecurityTargetObject Is Nothing OrElse st.SecurityTargetObject.ObjectName Is Nothing Then Return
      Dim onm = st.SecurityTargetObject.ObjectName.MultiPartIdentifier.Identifiers.Last().Value
      Dim o = s.Db.Obj(onm)
      If o Is Nothing Then Throw New SqlErr(15151, "Cannot find the object '" & onm & "', because it does not exist or you do not have permission.", 16)
      Dim b = 0
      For Each pm In st.Permissions : b = b Or Bits(String.Join(" ", pm.Identifiers.Select(Function(i) i.Value))) : Next
      For Each pr In st.Principals
         Dim u As Object
         If pr.PrincipalType = PrincipalType.Public Then
            u = 0L
         Else
            u = Uid(s, pr.Identifier.Value)
            If u Is Nothing Then Throw New SqlErr(15151, "Cannot find the user '" & pr.Identifier.Value & "', because it does not exist or you do not have permission.", 16)
         End If
         Dim cur = s.Lite.Scalar("SELECT actadd FROM _perms WHERE id = @i AND grantee = @u", PD("@i", o.Id, "@u", u))
         Dim nv = If(TypeOf st Is GrantStatement, CLng(If(cur, 0L)) Or b, CLng(If(cur, 0L)) And Not b)
         s.Lite.Exec("DELETE FROM _perms WHERE id = @i AND grantee = @u", PD("@i", o.Id, "@u", u))
         If nv <> 0 Then s.Lite.Exec("INSERT INTO _perms (id, grantee, grantor, actadd, actmod) VALUES (@i, @u, 1, @a, 0)", PD("@i", o.Id, "@u", u, "@a", nv))
      Next
   End Sub

   ' CREATE/ALTER/DROP LOGIN, CREATE/DROP USER, CREATE/DROP ROLE, ALTER ROLE ... ADD MEMBER
   Public Function Security(s As Session, st As TSqlStatement) As Boolean
      Select Case True
         Case TypeOf st Is CreateLoginStatement
            Dim c = CType(st, CreateLoginStatement)
            ' A login from a Windows account or a certificate becomes a password login with an
            ' empty password here, where SQL Server would create a login of that kind.
            Dim src = TryCast(c.Source, PasswordCreateLoginSource)
            Dim defdb As String = Nothing
            If src IsNot Nothing Then
               For Each o In src.Options
                  If TypeOf o Is IdentifierPrincipalOption AndAlso o.OptionKind = PrincipalOptionKind.DefaultDatabase Then defdb = CType(o, IdentifierPrincipalOption).Identifier.Value
               Next
            End If
            s.Srv.SetLogin(c.Name.Value, If(src Is Nothing, "", src.Password.Value), defdb, True)
         Case TypeOf st Is AlterLoginOptionsStatement
            Dim c = CType(st, AlterLoginOptionsStatement)
            ' Only the password option is acted on, and other options in the same statement, such
            ' as DEFAULT_DATABASE, change nothing, unlike SQL Server.
            For Each o In c.Options
               Dim pw = TryCast(o, PasswordAlterPrincipalOption)
               If pw IsNot Nothing Then
                  If Not s.IsSa AndAlso (pw.OldPassword Is Nothing OrElse Not s.Srv.CheckLogin(c.Name.Value, pw.OldPassword.Value)) Then Throw New SqlErr(15151, "Cannot alter the login '" & c.Name.Value & "', because it does not exist or you do not have permission.", 16)
                  s.Srv.SetLogin(c.Name.Value, pw.Password.Value)
               End If
            Next
         Case TypeOf st Is DropLoginStatement : s.Srv.DropLogin(CType(st, DropLoginStatement).Name.Value)
         Case TypeOf st Is CreateUserStatement
            Dim c = CType(st, CreateUserStatement)
            Dim lg = If(c.UserLoginOption IsNot Nothing AndAlso c.UserLoginOption.Identifier IsNot Nothing, c.UserLoginOption.Identifier.Value, c.Name.Value)
            AddUser(s, lg, c.Name.Value, Nothing)
         Case TypeOf st Is DropUserStatement : DropPrincipal(s, CType(st, DropUserStatement).Name.Value, False)
         Case TypeOf st Is CreateRoleStatement : AddRole(s, CType(st, CreateRoleStatement).Name.Value)
         Case TypeOf st Is DropRoleStatement : DropPrincipal(s, CType(st, DropRoleStatement).Name.Value, True)
         Case TypeOf st Is AlterRoleStatement
            Dim c = CType(st, AlterRoleStatement)
            If TypeOf c.Action Is AddMemberAlterRoleAction Then Member(s, c.Name.Value, CType(c.Action, AddMemberAlterRoleAction).Member.Value, True)
            If TypeOf c.Action Is DropMemberAlterRoleAction Then Member(s, c.Name.Value, CType(c.Action, DropMemberAlterRoleAction).Member.Value, False)
         Case Else
            Return False
      End Select
      Return True
   End Function
End Module
