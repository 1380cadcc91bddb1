' Stand-in for SQL Server for this project: one client session and the T-SQL interpreter
' (variables, control flow, cursors, procedures, triggers); each query or DML statement runs on SQLite.
Public Class VarSlot
   Public T As TType, Value As Object
End Class

Class GotoEx
   Inherits Exception
   Public Label As String
   Sub New(l As String)
      Label = l
   End Sub
End Class
Class BreakEx
   Inherits Exception
End Class
Class ContinueEx
   Inherits Exception
End Class
Class ReturnEx
   Inherits Exception
   Public Value As Object
End Class
Class AbortEx
   Inherits Exception
End Class

Public Class CursorState
   Public Sel As SelectStatement, Rows As List(Of Object()), Cols As List(Of TType), Pos As Integer
   Public Table As String, Ids As List(Of Object), At As Integer = -1   ' a cursor over one table: its rows' rowids, the row last fetched
End Class

Public Class TrigCtx
   Public Ins As String, Del As String, Updated As HashSet(Of String)
End Class

Public Class Session
   Public Srv As Server, Db As DbInfo, Lite As Lite, Spid As Integer
   Public LoginName As String, UserName As String = "dbo", UserId As Integer = 1, IsSa As Boolean
   Public Out As New TokenBuf, Conn As TdsConn
   Public Frames As New List(Of Dictionary(Of String, VarSlot))
   Public Identity As Object, RowCount As Long, FetchStatus As Integer = -1, LastError As Integer, TranCount As Integer
   Public RowCountLimit As Long, NoCount As Boolean
   Public Cursors As New Dictionary(Of String, CursorState)(StringComparer.OrdinalIgnoreCase)
   Public Depth As Integer, InRpc As Boolean, InUdf As Integer, TxGen As Integer
   Public Trig As TrigCtx, TrigTables As New List(Of String)
   Public TempIdent As New Dictionary(Of String, Long())(StringComparer.OrdinalIgnoreCase)
   Public TempIdentCols As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
   Public Funcs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
   Public IsScript As Boolean, TrigRollback As Boolean
   Dim Sp As Integer, HeldLock As Object
   Public ReadOnly Property DbName As String
      Get
         Return Db.Name
      End Get
   End Property
   Public ReadOnly Property TrigUpdated As HashSet(Of String)
      Get
         Return If(Trig Is Nothing, Nothing, Trig.Updated)
      End Get
   End Property

   Public Sub New(srv As Server, db As DbInfo, spid As Integer)
      Me.Srv = srv : Me.Db = db : Me.Spid = spid
      Lite = Db.Connect(Me)
   End Sub

   Public Sub Reset()
      SyncLock Db.Lock
         Try
            If Not Autocommit() Then Lite.Exec("ROLLBACK")
         Catch
         End Try
         TranCount = 0 : RowCountLimit = 0 : NoCount = False : Cursors.Clear() : Identity = Nothing : LastError = 0
         For Each t In Lite.Query("SELECT name FROM temp.sqlite_master WHERE type = 'table'", Nothing).Rows
            Try
               Lite.Exec("DROP TABLE temp." & Tr.QI(CStr(t(0))))
            Catch
            End Try
         Next
         TempIdent.Clear() : TempIdentCols.Clear()
      End SyncLock
   End Sub

   Public Sub Close()
      Reset()
      Lite.Conn.Close()
   End Sub

   Function Autocommit() As Boolean
      Return SQLitePCL.raw.sqlite3_get_autocommit(Lite.H) <> 0
   End Function

   ' ---------- variables
   Public Function FindVar(n As String) As VarSlot
      If Frames.Count = 0 Then Return Nothing
      Dim v As VarSlot = Nothing
      Frames(Frames.Count - 1).TryGetValue(n, v)
      Return v
   End Function
   Public Sub DeclareVar(n As String, t As TType, Optional v As Object = Nothing)
      Dim f = Frames(Frames.Count - 1)
      ' DECLARE runs each time it is reached, so a DECLARE inside a WHILE body raises error 134 on
      ' the second pass. SQL Server treats DECLARE as a declaration and lets a loop pass over it
      ' again without error.
      If f.ContainsKey(n) Then Throw New SqlErr(134, "The variable name '" & n & "' has already been declared. Variable names must be unique within a query batch or stored procedure.", 15, True)
      f(n) = New VarSlot With {.T = t, .Value = ToType(v, t)}
   End Sub
   Public Sub SetVar(n As String, v As Object)
      Dim s = FindVar(n)
      If s Is Nothing Then Throw New SqlErr(137, "Must declare the scalar variable """ & n & """.", 15, True)
      s.Value = ToType(v, s.T)
   End Sub

   Public Function TrigMap(n As String) As String
      If Trig Is Nothing Then Return Nothing
      If Tr.Eq(n, "inserted") Then Return Trig.Ins
      If Tr.Eq(n, "deleted") Then Return Trig.Del
      Return Nothing
   End Function

   Public Function TempInfo(n As String) As TableInfo
      Dim r = Lite.Query("SELECT name, type, ""notnull"" FROM pragma_table_info(" & Tr.Lit(n) & ", 'temp')", Nothing)
      If r.Rows.Count = 0 Then Return Nothing
      Dim ti As New TableInfo With {.Name = n, .IsTemp = True, .Cols = New List(Of ColInfo)}
      For Each row In r.Rows
         ti.Cols.Add(New ColInfo(CStr(row(0)), If(TType.Parse(CStr(If(row(1), ""))), TType.VarMax)))
         If CLng(row(2)) <> 0 Then ti.NotNull.Add(CStr(row(0)))
      Next
      If TempIdent.ContainsKey(n) Then ti.Ident = Db.TempIdentCol(Me, n)
      Return ti
   End Function

   Public Sub EnsureUdf(n As String)
      If Funcs.Contains(n) Then Return
      Funcs.Add(n)
      Fn.RegisterUdf(Me, n)
   End Sub

   ' ---------- output
   Function DoneTok() As Integer
      Return If(Depth > 0 OrElse InRpc, &HFF, &HFD)
   End Function
   Sub DoneCount(cmd As Integer, n As Long)
      Out.Done(DoneTok(), If(NoCount, 0, &H10), cmd, n)
   End Sub
   Public Sub Info(msg As String, Optional num As Integer = 0, Optional cls As Integer = 0)
      Out.Msg(False, num, 1, cls, msg, Srv.Name, "", 1)
   End Sub
   Sub Report(e As SqlErr, stmtText As String)
      LastError = e.Number
      ' The line number sent with every message is 1 in this stub, whereas SQL Server reports the
      ' line of the batch where the error occurred.
      Out.Msg(True, e.Number, e.State, e.Cls, e.Message, Srv.Name, "", 1)
      Out.Done(DoneTok(), 2, 0, 0)
      Srv.Log("  ERROR " & e.Number & " (spid " & Spid & ", " & Db.Name & "): " & e.Message & vbLf & "    in: " & Left1(stmtText, 2000))
   End Sub
   Shared Function Left1(s As String, n As Integer) As String
      If s Is Nothing Then Return ""
      Return If(s.Length > n, s.Substring(0, n) & "...", s)
   End Function

   ' ---------- batches
   Public Function Parse(sql As String) As TSqlScript
      Dim p As New TSql160Parser(True)
      Dim errs As IList(Of ParseError) = Nothing
      Dim f = p.Parse(New IO.StringReader(sql), errs)
      If errs IsNot Nothing AndAlso errs.Count > 0 Then
         Dim e = errs(0)
         Dim m = e.Message
         If e.Number = 46010 OrElse m.StartsWith("Incorrect syntax") Then
            Dim x = Regex.Match(m, "near (.+)\.$")
            m = "Incorrect syntax near '" & If(x.Success, x.Groups(1).Value.Trim("'"c), "") & "'."
         End If
         ' Parse errors carry their line only inside the message text, while the message's line
         ' field stays 1. SQL Server sends the line in that field and not in the text.
         Throw New SqlErr(102, m & " (line " & e.Line & ")", 15, True)
      End If
      Return CType(f, TSqlScript)
   End Function

   Public Sub RunBatch(sql As String, prms As List(Of Tuple(Of String, TType, Object, Boolean)), isRpc As Boolean, Optional declText As String = Nothing)
      Threading.Monitor.Enter(Db.Lock)
      HeldLock = Db.Lock
      Try
         Srv.Log("batch (spid " & Spid & ", " & Db.Name & ", " & LoginName & "):" & vbLf & sql & If(prms Is Nothing OrElse prms.Count = 0, "", vbLf & "  params: " & String.Join(", ", prms.Select(Function(p) p.Item1 & "=" & If(IsNull(p.Item3), "NULL", ToStr(p.Item3))))))
         InRpc = isRpc
         Frames.Clear() : Frames.Add(New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase))
         Dim script As TSqlScript
         Try
            If declText IsNot Nothing AndAlso declText.Trim() <> "" Then
               For Each b In Parse("DECLARE " & Regex.Replace(declText, "\s+OUT(PUT)?\b", "", RegexOptions.IgnoreCase)).Batches
                  For Each st In b.Statements
                     For Each d In CType(st, DeclareVariableStatement).Declarations
                        DeclareVar(d.VariableName.Value, TType.FromRef(d.DataType))
                     Next
                  Next
               Next
               For Each p In prms
                  If FindVar(p.Item1) IsNot Nothing Then SetVar(p.Item1, p.Item3)
               Next
            End If
            script = Parse(sql)
         Catch e As SqlErr
            Report(e, sql) : Return
         End Try
         If Not Autocommit() AndAlso TranCount = 0 Then
            Try
               Lite.Exec("COMMIT")
            Catch
            End Try
         End If
         If Autocommit() Then Lite.Exec("BEGIN")
         Try
            For Each b In script.Batches
               Run(b.Statements, sql)
            Next
         Catch ex As AbortEx
         Catch ex As ReturnEx
         Catch ex As GotoEx
            Report(New SqlErr(133, "A GOTO statement references the label '" & ex.Label & "' but the label has not been declared.", 15), sql)
         End Try
         If TranCount = 0 AndAlso Not Autocommit() Then
            Try
               Lite.Exec("COMMIT")
            Catch ex As SqlErr
               Report(ex, "COMMIT")
               Try
                  Lite.Exec("ROLLBACK")
               Catch
               End Try
            End Try
         End If
      Finally
         Threading.Monitor.Exit(HeldLock)
      End Try
   End Sub

   Public Sub RunRpc(name As String, prms As List(Of Tuple(Of String, TType, Object, Boolean)))
      If Tr.Eq(name, "sp_executesql") Then
         Dim stmt = If(prms.Count > 0, ToStr(prms(0).Item3), "")
         Dim decl = If(prms.Count > 1 AndAlso prms(1).Item1.ToLowerInvariant() <> "@stmt" AndAlso Not IsNull(prms(1).Item3) AndAlso (prms(1).Item1 = "" OrElse Tr.Eq(prms(1).Item1, "@params")), ToStr(prms(1).Item3), Nothing)
         Dim rest = prms.Skip(If(decl Is Nothing, 1, 2)).ToList()
         RunBatch(stmt, rest, True, If(decl, ""))
      Else
         ' a procedure called by name: EXEC with the given parameters
         Dim sb As New StringBuilder("EXEC " & name)
         Dim decl As New List(Of String)
         For i = 0 To prms.Count - 1
            Dim p = prms(i)
            Dim pn = If(p.Item1 = "", "@__p" & i, p.Item1)
            decl.Add(pn & " " & p.Item2.ToString())
            sb.Append(If(i = 0, " ", ", ") & If(p.Item1 = "", "", p.Item1 & " = ") & pn & If(p.Item4, " OUTPUT", ""))
         Next
         RunBatch(sb.ToString(), prms.Select(Function(p, i) Tuple.Create(If(p.Item1 = "", "@__p" & i, p.Item1), p.Item2, p.Item3, p.Item4)).ToList(), True, String.Join(", ", decl))
      End If
      Out.B(&H79) : Out.I32(0)
      Out.Done(&HFE, 0, &HE0, 0)
   End Sub

   ' runs a statement list; GOTO jumps to a label in this list or is passed up
   Public Sub Run(list As IList(Of TSqlStatement), text As String)
      Dim i = 0
      While i < list.Count
         Dim st = list(i)
         Try
            Exec(st, text)
            If Not TypeOf st Is IfStatement AndAlso Not TypeOf st Is BeginEndBlockStatement AndAlso Not TypeOf st Is WhileStatement Then LastError = 0
         Catch g As GotoEx
            Dim ix = -1
            For j = 0 To list.Count - 1
               Dim lb = TryCast(list(j), LabelStatement)
               If lb IsNot Nothing AndAlso Tr.Eq(lb.Value.TrimEnd(":"c).Trim(), g.Label) Then ix = j
            Next
            If ix < 0 Then Throw
            i = ix
         Catch e As SqlErr
            Report(e, StmtText(st, text))
            If e.AbortBatch Then Throw New AbortEx
         Catch e As Exception When Not (TypeOf e Is BreakEx OrElse TypeOf e Is ContinueEx OrElse TypeOf e Is ReturnEx OrElse TypeOf e Is AbortEx)
            Srv.Log("  internal error: " & e.ToString())
            Report(New SqlErr(50000, "Internal error in the SQL Server stand-in: " & e.Message, 16, True), StmtText(st, text))
            Throw New AbortEx
         End Try
         i += 1
      End While
   End Sub

   Shared Function StmtText(st As TSqlFragment, text As String) As String
      Try
         Return text.Substring(st.StartOffset, st.FragmentLength)
      Catch
         Return text
      End Try
   End Function

   ' statement-level atomicity through savepoints
   Sub Atomic(a As Action)
      If InUdf > 0 Then a() : Return
      Sp += 1
      Dim nm = "sp" & Sp, gen = TxGen
      Lite.Exec("SAVEPOINT " & nm)
      Try
         a()
         If gen = TxGen Then Lite.Exec("RELEASE " & nm)
      Catch
         If gen = TxGen Then
            Try
               Lite.Exec("ROLLBACK TO " & nm) : Lite.Exec("RELEASE " & nm)
            Catch
            End Try
         End If
         Throw
      Finally
         Sp -= 1
      End Try
   End Sub

   ' ---------- evaluation helpers
   Public Function Eval(e As ScalarExpression, Optional ByRef t As TType = Nothing) As Object
      If TypeOf e Is VariableReference Then
         Dim v = FindVar(CType(e, VariableReference).Name)
         If v Is Nothing Then Throw New SqlErr(137, "Must declare the scalar variable """ & CType(e, VariableReference).Name & """.", 15, True)
         t = v.T : Return v.Value
      End If
      If TypeOf e Is StringLiteral Then t = TType.Str(CType(e, StringLiteral).Value.Length) : Return CType(e, StringLiteral).Value
      If TypeOf e Is IntegerLiteral Then t = TType.Int : Return CLng(CType(e, IntegerLiteral).Value)
      If TypeOf e Is NullLiteral Then t = Nothing : Return Nothing
      Dim tr As New Tr(Me)
      Dim x = tr.Ex(e, New Scope())
      t = x.T
      Return FromLite(Lite.Scalar("SELECT " & x.Sql, tr.P), x.T)
   End Function
   Public Function EvalConst(e As ScalarExpression, tr As Tr, sc As Scope) As Object
      Return Eval(e)
   End Function
   Function Cond(b As BooleanExpression) As Boolean
      Dim tr As New Tr(Me)
      Dim s = tr.Bo(b, New Scope())
      Return CLng(If(Lite.Scalar("SELECT CASE WHEN " & s & " THEN 1 ELSE 0 END", tr.P), 0L)) = 1
   End Function

   ' builds the result set of a translated query
   Public Function MakeResult(q As TQ, lr As LiteResult) As ResultSet
      Dim rs As New ResultSet
      Dim n = lr.Names.Count
      Dim useQ = q IsNot Nothing AndAlso q.Cols IsNot Nothing AndAlso q.Cols.Count = n
      For i = 0 To n - 1
         Dim nm = If(useQ, q.Cols(i).Name, lr.Names(i))
         Dim t = If(useQ, q.Cols(i).T, Nothing)
         If t Is Nothing AndAlso lr.Decls(i) IsNot Nothing Then t = TType.Parse(lr.Decls(i))
         If t IsNot Nothing AndAlso t.Rank = 0 AndAlso t.Name <> "time" Then t = Nothing
         If t Is Nothing Then
            Dim ml = 0
            For Each r In lr.Rows
               If IsNull(r(i)) Then Continue For
               Dim vt = TType.OfValue(r(i))
               If vt.IsStr Then
                  ml = Math.Max(ml, CStr(r(i)).Length)
               ElseIf t Is Nothing OrElse (t.IsInt AndAlso vt.Name = "float") OrElse (t.Name = "int" AndAlso vt.Name = "bigint") Then
                  t = vt
               End If
            Next
            If t Is Nothing Then t = If(ml > 0, TType.Str(ml), TType.Int)
            If ml > 0 AndAlso Not t.IsStr Then t = TType.Str(ml)
         ElseIf t.IsStr AndAlso t.Len < 0 AndAlso t.Name <> "text" AndAlso t.Name <> "ntext" Then
            Dim ml = 1
            For Each r In lr.Rows
               If Not IsNull(r(i)) Then ml = Math.Max(ml, ToStr(r(i)).Length)
            Next
            If ml <= If(t.IsUni, 4000, 8000) Then t = New TType(t.Name, ml)
         End If
         If t.Name = "decimal" OrElse t.Name = "numeric" Then
            ' widen the precision when a value does not fit (e.g. sums of decimal(18,2))
            Dim need = t.Prec
            For Each r In lr.Rows
               If IsNull(r(i)) OrElse TypeOf r(i) Is String OrElse TypeOf r(i) Is Byte() Then Continue For
               Dim a = Math.Abs(ToDbl(r(i)))
               If a >= 1 Then need = Math.Max(need, CInt(Math.Floor(Math.Log10(a))) + 1 + t.Scale)
            Next
            If need > t.Prec Then t = TType.Dec(Math.Min(38, need), t.Scale)
         End If
         If nm IsNot Nothing AndAlso nm.StartsWith("_c") AndAlso Not useQ Then nm = ""
         rs.Cols.Add(New ColInfo(If(nm, ""), t))
      Next
      rs.Rows = lr.Rows
      Return rs
   End Function

   Public Capture As List(Of ResultSet)
   Public Sub Emit(rs As ResultSet)
      If Capture IsNot Nothing Then Capture.Add(rs) : RowCount = rs.Rows.Count : Return
      Out.Result(rs)
      RowCount = rs.Rows.Count
      DoneCount(&HC1, rs.Rows.Count)
   End Sub

   ' ---------- statements
   Sub Exec(st As TSqlStatement, text As String)
      Select Case True
         Case TypeOf st Is SelectStatement : DoSelect(st, text)
         Case TypeOf st Is InsertStatement : Atomic(Sub() Dml.Insert(Me, CType(st, InsertStatement).InsertSpecification))
         Case TypeOf st Is UpdateStatement : Atomic(Sub() Dml.Update(Me, CType(st, UpdateStatement).UpdateSpecification))
         Case TypeOf st Is DeleteStatement : Atomic(Sub() Dml.Delete(Me, CType(st, DeleteStatement).DeleteSpecification))
         Case TypeOf st Is DeclareVariableStatement
            For Each d In CType(st, DeclareVariableStatement).Declarations
               Dim t = TType.FromRef(d.DataType)
               DeclareVar(d.VariableName.Value, t)
               If d.Value IsNot Nothing Then SetVar(d.VariableName.Value, Eval(d.Value))
            Next
         Case TypeOf st Is SetVariableStatement
            Dim s = CType(st, SetVariableStatement)
            Dim v = Eval(s.Expression)
            Dim op = Tr.AssignOp(s.AssignmentKind)
            If op <> "" Then v = Fn.Arith(op, ToLite(FindVar(s.Variable.Name).Value), ToLite(v))
            SetVar(s.Variable.Name, v)
         Case TypeOf st Is IfStatement
            Dim s = CType(st, IfStatement)
            If Cond(s.Predicate) Then
               Run({s.ThenStatement}, text)
            ElseIf s.ElseStatement IsNot Nothing Then
               Run({s.ElseStatement}, text)
            End If
         Case TypeOf st Is WhileStatement
            Dim s = CType(st, WhileStatement)
            While Cond(s.Predicate)
               Try
                  Run({s.Statement}, text)
               Catch ex As BreakEx
                  Exit While
               Catch ex As ContinueEx
               End Try
            End While
         Case TypeOf st Is BeginEndBlockStatement : Run(CType(st, BeginEndBlockStatement).StatementList.Statements, text)
         Case TypeOf st Is LabelStatement
         Case TypeOf st Is GoToStatement : Throw New GotoEx(CType(st, GoToStatement).LabelName.Value)
         Case TypeOf st Is BreakStatement : Throw New BreakEx
         Case TypeOf st Is ContinueStatement : Throw New ContinueEx
         Case TypeOf st Is ReturnStatement
            Dim r = CType(st, ReturnStatement)
            Throw New ReturnEx With {.Value = If(r.Expression Is Nothing, Nothing, Eval(r.Expression))}
         Case TypeOf st Is PrintStatement : Info(ToStr(If(Eval(CType(st, PrintStatement).Expression), "")))
         Case TypeOf st Is RaiseErrorStatement : RaiseErr(st)
         Case TypeOf st Is WaitForStatement
            Dim w = CType(st, WaitForStatement)
            ' WAITFOR DELAY is capped at 60 seconds here, where SQL Server waits the full
            ' interval. Any other WAITFOR form, such as WAITFOR TIME, returns at once in this
            ' stub, while SQL Server waits until that time of day.
            If w.WaitForOption = WaitForOption.Delay Then
               Dim d = ToType(Eval(w.Parameter), TType.DateT)
               Dim ms = Math.Min(60000, CDate(d).TimeOfDay.TotalMilliseconds)
               Threading.Thread.Sleep(CInt(ms))
            End If
         Case TypeOf st Is ExecuteStatement : ExecProc(CType(st, ExecuteStatement).ExecuteSpecification, text)
         Case TypeOf st Is DeclareCursorStatement
            Dim d = CType(st, DeclareCursorStatement)
            ' Declaring a cursor whose name already exists replaces it silently here. SQL Server
            ' raises an error that a cursor with that name already exists.
            Cursors(d.Name.Value) = New CursorState With {.Sel = d.CursorDefinition.Select}
         Case TypeOf st Is OpenCursorStatement
            Dim c = Cur(CType(st, CursorStatement))
            Dim tr As New Tr(Me), sc As New Scope()
            Dim q = tr.Qry(c.Sel.QueryExpression, sc)
            Dim qs = TryCast(c.Sel.QueryExpression, QuerySpecification)
            Dim one = qs IsNot Nothing AndAlso qs.UniqueRowFilter <> UniqueRowFilter.Distinct AndAlso qs.GroupByClause Is Nothing AndAlso sc.Srcs.Count = 1 AndAlso sc.Srcs(0).Base
            Dim lr = Lite.Query(If(one, "SELECT " & Tr.QI(sc.Srcs(0).Alia) & ".rowid, " & q.Sql.Substring(7), q.Sql), tr.P)
            c.Table = If(one, sc.Srcs(0).Table, Nothing) : c.Ids = If(one, lr.Rows.Select(Function(r) r(0)).ToList(), Nothing) : c.At = -1
            If one Then lr.Rows = lr.Rows.Select(Function(r) r.Skip(1).ToArray()).ToList() : lr.Names.RemoveAt(0) : lr.Decls.RemoveAt(0)
            Dim rs = MakeResult(q, lr)
            c.Rows = lr.Rows : c.Cols = rs.Cols.Select(Function(x) x.T).ToList() : c.Pos = 0
         Case TypeOf st Is FetchCursorStatement
            Dim f = CType(st, FetchCursorStatement)
            Dim c = Cur(f)
            If c.Rows Is Nothing Then Throw New SqlErr(16917, "Cursor is not open.", 16)
            Dim o = If(f.FetchType Is Nothing, FetchOrientation.Next, f.FetchType.Orientation)
            ' FETCH ABSOLUTE and RELATIVE fall through as NEXT here, whereas SQL Server moves to
            ' the given position. FIRST, LAST and PRIOR are also accepted on cursors not declared
            ' SCROLL, which SQL Server rejects.
            Select Case o
               Case FetchOrientation.First : c.Pos = 0
               Case FetchOrientation.Last : c.Pos = c.Rows.Count - 1
               Case FetchOrientation.Prior : c.Pos -= 2
            End Select
            If c.Pos >= 0 AndAlso c.Pos < c.Rows.Count Then
               Dim row = c.Rows(c.Pos) : c.At = c.Pos : c.Pos += 1
               FetchStatus = 0
               If f.IntoVariables IsNot Nothing AndAlso f.IntoVariables.Count > 0 Then
                  For i = 0 To f.IntoVariables.Count - 1
                     SetVar(f.IntoVariables(i).Name, FromLite(row(i), c.Cols(i)))
                  Next
               Else
                  Dim rs As New ResultSet
                  For i = 0 To c.Cols.Count - 1 : rs.Cols.Add(New ColInfo("", c.Cols(i))) : Next
                  rs.Rows.Add(row) : Emit(rs)
               End If
            Else
               If c.Pos < 0 Then c.Pos = 0 Else c.Pos = c.Rows.Count
               c.At = -1
               FetchStatus = -1
            End If
         ' CLOSE on a cursor that is not open just sets Rows to Nothing here. SQL Server raises
         ' error 16917 for it.
         Case TypeOf st Is CloseCursorStatement : Cur(CType(st, CursorStatement)).Rows = Nothing
         Case TypeOf st Is DeallocateCursorStatement : Cur(CType(st, CursorStatement)) : Cursors.Remove(CType(st, CursorStatement).Cursor.Name.Value)
         Case TypeOf st Is SetRowCountStatement
            RowCountLimit = CLng(ToType(Eval(CType(st, SetRowCountStatement).NumberRows), TType.BigInt))
         Case TypeOf st Is PredicateSetStatement
            Dim p = CType(st, PredicateSetStatement)
            ' Only NOCOUNT is applied. Other ON/OFF options such as ANSI_NULLS or XACT_ABORT are
            ' accepted and have no effect here, unlike SQL Server, where they change how later
            ' statements behave.
            If (p.Options And SetOptions.NoCount) <> 0 Then NoCount = p.IsOn
         ' SET IDENTITY_INSERT, SET TRANSACTION ISOLATION LEVEL and the other SET commands in this
         ' case are ignored. In SQL Server they control explicit IDENTITY inserts, isolation and
         ' other session settings.
         Case TypeOf st Is SetIdentityInsertStatement, TypeOf st Is SetTransactionIsolationLevelStatement, TypeOf st Is SetCommandStatement
         Case TypeOf st Is BeginTransactionStatement
            TranCount += 1
            If TranCount = 1 Then Out.EnvBin(8, BitConverter.GetBytes(CLng(Spid) * 1000 + TxGen), {})
         Case TypeOf st Is CommitTransactionStatement
            If TranCount = 0 Then Throw New SqlErr(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 16)
            TranCount -= 1
            If TranCount = 0 Then
               Lite.Exec("COMMIT") : Lite.Exec("BEGIN")
               Out.EnvBin(9, {}, BitConverter.GetBytes(CLng(Spid) * 1000 + TxGen))
            End If
         Case TypeOf st Is RollbackTransactionStatement
            Dim had = TranCount > 0
            If Not had AndAlso Trig Is Nothing Then Throw New SqlErr(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 16)
            Lite.Exec("ROLLBACK") : TxGen += 1 : Lite.Exec("BEGIN")
            TranCount = 0
            If had Then Out.EnvBin(10, {}, BitConverter.GetBytes(CLng(Spid) * 1000 + TxGen - 1))
            If Trig IsNot Nothing Then TrigRollback = True
         Case TypeOf st Is UseStatement : UseDb(CType(st, UseStatement).DatabaseName.Value)
         Case TypeOf st Is TruncateTableStatement
            Dim n = CType(st, TruncateTableStatement).TableName.BaseIdentifier.Value
            Dim tr As New Tr(Me) : Dim ti As TableInfo = Nothing
            Dim sql = tr.TableRef(CType(st, TruncateTableStatement).TableName, ti)
            If ti Is Nothing Then Throw New SqlErr(4701, "Cannot find the object """ & n & """ because it does not exist or you do not have permissions.", 16)
            Atomic(Sub() Lite.Exec("DELETE FROM " & sql))
            Db.ResetIdent(Me, ti.Name)
         Case Else
            Ddl.Exec(Me, st, text)
      End Select
   End Sub

   Function Cur(c As CursorStatement) As CursorState
      Dim s As CursorState = Nothing
      If Not Cursors.TryGetValue(c.Cursor.Name.Value, s) Then Throw New SqlErr(16916, "A cursor with the name '" & c.Cursor.Name.Value & "' does not exist.", 16)
      Return s
   End Function

   ' the rowid of the row of the table that the cursor last fetched (DELETE ... WHERE CURRENT OF)
   Public Function CurRowId(cu As CursorId, table As String) As Object
      Dim c As CursorState = Nothing
      If Not Cursors.TryGetValue(cu.Name.Value, c) Then Throw New SqlErr(16916, "A cursor with the name '" & cu.Name.Value & "' does not exist.", 16)
      If c.Ids Is Nothing OrElse Not Tr.Eq(c.Table, table) Then Throw New SqlErr(16929, "The cursor is READ ONLY.", 16)
      If c.Rows Is Nothing OrElse c.At < 0 Then Throw New SqlErr(16930, "The requested row is not in the fetch buffer.", 16)
      Return c.Ids(c.At)
   End Function

   Sub UseDb(name As String)
      If Tr.Eq(name, Db.Name) OrElse IsScript Then Return
      Dim nd = Srv.GetDb(name, True)
      If Not IsSa AndAlso Not nd.HasLogin(Me, LoginName) Then Throw New SqlErr(916, "The server principal """ & LoginName & """ is not able to access the database """ & name & """ under the current security context.", 14)
      If Not Autocommit() Then Lite.Exec("COMMIT")
      Dim old = Db
      Lite.Conn.Close()
      Threading.Monitor.Enter(nd.Lock)
      Threading.Monitor.Exit(HeldLock)
      HeldLock = nd.Lock
      Db = nd
      Funcs.Clear()
      Lite = Db.Connect(Me)
      Lite.Exec("BEGIN")
      Out.EnvStr(1, nd.Name, old.Name)
      Info("Changed database context to '" & nd.Name & "'.", 5701)
   End Sub

   Sub RaiseErr(st As RaiseErrorStatement)
      Dim t As TType = Nothing
      Dim m = Eval(st.FirstParameter, t)
      Dim sev = CInt(ToType(Eval(st.SecondParameter), TType.Int)), state = CInt(ToType(Eval(st.ThirdParameter), TType.Int))
      Dim num = 50000, msg As String
      If TypeOf m Is Long Then
         ' A numeric first argument gives the text "Error n" here. SQL Server looks the number up
         ' in sys.messages and fails when no such message is defined.
         num = CInt(m) : msg = "Error " & num
      Else
         msg = ToStr(If(m, ""))
      End If
      Dim args = st.OptionalParameters.Select(Function(x) Eval(x)).ToList()
      Dim ai = 0
      ' Flags, width and precision in a placeholder are matched but ignored, so %5d gives the
      ' plain value here. SQL Server pads or truncates as the placeholder asks.
      msg = Regex.Replace(msg, "%[-+ 0#]*\d*(?:\.\d+)?(?:h|l)?([sdiuxXo%])", Function(mm)
                                                                            If mm.Groups(1).Value = "%" Then Return "%"
                                                                            If ai >= args.Count Then Return "(null)"
                                                                            ai += 1
                                                                            Return If(IsNull(args(ai - 1)), "(null)", ToStr(args(ai - 1)))
                                                                         End Function)
      If sev >= 11 Then
         ' Severities above 18 are lowered to 18 and thrown without WITH LOG. SQL Server requires
         ' WITH LOG and sysadmin membership for severity 19 and above, and ends the connection at
         ' 20 and above.
         Throw New SqlErr(num, msg, Math.Min(sev, 18)) With {.State = Math.Max(1, state)}
      End If
      Out.Msg(False, num, Math.Max(1, state), sev, msg, Srv.Name, "", 1)
   End Sub

   Sub DoSelect(ss As SelectStatement, text As String)
      Dim qe = ss.QueryExpression
      Dim qs = TryCast(qe, QuerySpecification)
      Dim assign = qs IsNot Nothing AndAlso qs.SelectElements.Any(Function(e) TypeOf e Is SelectSetVariable)
      Dim tr As New Tr(Me) With {.VarFuncs = assign}
      Dim q = tr.Qry(qe, New Scope(), RowCountLimit)
      If ss.Into IsNot Nothing Then
         Atomic(Sub() Ddl.SelectInto(Me, ss.Into, q, tr))
         Return
      End If
      Dim lr = Lite.Query(q.Sql, tr.P)
      If assign Then
         RowCount = lr.Rows.Count
         Return
      End If
      Emit(MakeResult(q, lr))
   End Sub

   ' ---------- EXEC
   Sub ExecProc(es As ExecuteSpecification, text As String)
      Dim ent = es.ExecutableEntity
      Dim sl = TryCast(ent, ExecutableStringList)
      If sl IsNot Nothing Then
         Dim sql = String.Join("", sl.Strings.Select(Function(x) ToStr(If(Eval(x), ""))))
         RunNested(sql)
         Return
      End If
      Dim pr = CType(ent, ExecutableProcedureReference)
      Dim name As String
      If pr.ProcedureReference.ProcedureVariable IsNot Nothing Then
         name = ToStr(Eval(pr.ProcedureReference.ProcedureVariable))
      Else
         name = pr.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value
      End If
      Dim args As New List(Of Tuple(Of String, Object, String))   ' name, value, output variable
      For Each p In ent.Parameters
         Dim v = If(p.ParameterValue Is Nothing, Nothing, If(TypeOf p.ParameterValue Is DefaultLiteral, DBNull.Value, Eval(p.ParameterValue)))
         Dim outVar = If(p.IsOutput AndAlso TypeOf p.ParameterValue Is VariableReference, CType(p.ParameterValue, VariableReference).Name, Nothing)
         args.Add(Tuple.Create(If(p.Variable Is Nothing, Nothing, p.Variable.Name), v, outVar))
      Next
      Dim ret As Object = 0L
      If name.StartsWith("sp_", StringComparison.OrdinalIgnoreCase) AndAlso Not Db.Objs.ContainsKey(name) Then
         ret = Sys.CallProc(Me, name.ToLowerInvariant(), args)
      Else
         ret = RunProc(name, args)
      End If
      If es.Variable IsNot Nothing Then SetVar(es.Variable.Name, If(ret, 0L))
   End Sub

   Public Sub RunNested(sql As String)
      Dim script = Parse(sql)
      Frames.Add(New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase))
      Depth += 1
      Try
         For Each b In script.Batches : Run(b.Statements, sql) : Next
      Catch ex As ReturnEx
      Finally
         Depth -= 1
         Frames.RemoveAt(Frames.Count - 1)
      End Try
   End Sub

   Function RunProc(name As String, args As List(Of Tuple(Of String, Object, String))) As Object
      Dim o = Db.Obj(name)
      If o Is Nothing OrElse o.XType <> "P" Then Throw New SqlErr(2812, "Could not find stored procedure '" & name & "'.", 16)
      Dim def = CType(Db.ParseDef(Me, o), ProcedureStatementBody)
      Dim frame As New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase)
      Dim outs As New List(Of Tuple(Of String, String))
      ' Arguments that match no parameter by name, and positional arguments beyond the parameter
      ' list, are ignored here. SQL Server raises an error for an unknown parameter name or for
      ' too many arguments.
      For i = 0 To def.Parameters.Count - 1
         Dim pp = def.Parameters(i)
         Dim t = TType.FromRef(pp.DataType)
         Dim a = args.FirstOrDefault(Function(x) x.Item1 IsNot Nothing AndAlso Tr.Eq(x.Item1, pp.VariableName.Value))
         If a Is Nothing AndAlso i < args.Count AndAlso args(i).Item1 Is Nothing Then a = args(i)
         Dim v As Object
         If a IsNot Nothing AndAlso Not TypeOf a.Item2 Is DBNull Then
            v = a.Item2
            If a.Item3 IsNot Nothing Then outs.Add(Tuple.Create(pp.VariableName.Value, a.Item3))
         ElseIf pp.Value IsNot Nothing Then
            v = Eval(pp.Value)
         Else
            Throw New SqlErr(201, "Procedure or function '" & name & "' expects parameter '" & pp.VariableName.Value & "', which was not supplied.", 16)
         End If
         frame(pp.VariableName.Value) = New VarSlot With {.T = t, .Value = ToType(v, t)}
      Next
      Frames.Add(frame)
      Depth += 1
      Dim ret As Object = 0L
      Dim saveNoCount = NoCount
      Try
         Run(def.StatementList.Statements, o.Definition)
      Catch ex As ReturnEx
         ret = If(ex.Value, 0L)
      Finally
         Depth -= 1
         Frames.RemoveAt(Frames.Count - 1)
         NoCount = saveNoCount
      End Try
      For Each op In outs
         SetVar(op.Item2, frame(op.Item1).Value)
      Next
      Return ret
   End Function

   ' runs a scalar user function (called from SQLite)
   Public Function RunUdf(name As String, args As Object()) As Object
      Dim o = Db.Obj(name)
      Dim def = CType(Db.ParseDef(Me, o), FunctionStatementBody)
      Dim frame As New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase)
      For i = 0 To def.Parameters.Count - 1
         Dim pp = def.Parameters(i)
         Dim t = TType.FromRef(pp.DataType)
         Dim v As Object = If(i < args.Length, args(i), Nothing)
         If TypeOf v Is DBNull Then v = Nothing
         frame(pp.VariableName.Value) = New VarSlot With {.T = t, .Value = ToType(v, t)}
      Next
      Dim rt = TType.FromRef(CType(def.ReturnType, ScalarFunctionReturnType).DataType)
      Frames.Add(frame)
      Depth += 1 : InUdf += 1
      Dim saveOut = Out, saveRc = RowCount
      Out = New TokenBuf
      Try
         Run(def.StatementList.Statements, o.Definition)
      Catch ex As ReturnEx
         Return ToLite(ToType(ex.Value, rt))
      Finally
         Depth -= 1 : InUdf -= 1
         Frames.RemoveAt(Frames.Count - 1)
         If Out.ErrCount > 0 Then
            saveOut.Bytes(Out.Ms.ToArray())
         End If
         Out = saveOut : RowCount = saveRc
      End Try
      Return Nothing
   End Function

   ' runs the triggers of a table after a DML statement
   Public Sub FireTriggers(table As String, kind As String, ins As String, del As String, updated As HashSet(Of String))
      For Each o In Db.TriggersOf(table, kind, Me)
         ' A trigger that is already running is skipped, so it never re-enters, even indirectly.
         ' SQL Server, with the default nested-triggers setting, fires it again through another
         ' table's trigger, up to 32 nesting levels.
         If TrigTables.Contains(o.Name) Then Continue For
         Dim def = CType(Db.ParseDef(Me, o), TriggerStatementBody)
         Dim save = Trig, saveRc = RowCount
         Trig = New TrigCtx With {.Ins = ins, .Del = del, .Updated = updated}
         TrigTables.Add(o.Name)
         Frames.Add(New Dictionary(Of String, VarSlot)(StringComparer.OrdinalIgnoreCase))
         Depth += 1
         Try
            Run(def.StatementList.Statements, o.Definition)
         Catch ex As ReturnEx
         Finally
            Depth -= 1
            Frames.RemoveAt(Frames.Count - 1)
            TrigTables.Remove(o.Name)
            Trig = save : RowCount = saveRc
         End Try
      Next
   End Sub
End Class
