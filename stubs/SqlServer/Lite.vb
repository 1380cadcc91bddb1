' Stand-in for SQL Server for this project: runs one SQLite statement at a time (SQLitePCL raw API),
' binding parameters and reading rows with their declared column types.
Imports SQLitePCL

Public Class LiteResult
   Public Names As New List(Of String), Decls As New List(Of String), Rows As New List(Of Object())
End Class

Public Class Lite
   Public Conn As Microsoft.Data.Sqlite.SqliteConnection
   Public ReadOnly Property H As sqlite3
      Get
         Return Conn.Handle
      End Get
   End Property
   Public PendingErr As Exception   ' an error thrown inside a user function during a step

   Public Sub New(path As String)
      Conn = New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & path & ";Pooling=False")
      Conn.Open()
      ' "x" is an identifier only (SQLite would take an unknown one as a string; SQL Server answers 207)
      Dim lnR As Integer
      raw.sqlite3_db_config(H, 1013, 0, lnR)
      raw.sqlite3_db_config(H, 1014, 0, lnR)
   End Sub

   Function Prep(sql As String) As sqlite3_stmt
      Dim st As sqlite3_stmt = Nothing
      Dim rc = raw.sqlite3_prepare_v2(H, sql, st)
      If rc <> 0 Then
         Dim m = raw.sqlite3_errmsg(H).utf8_to_string()
         If st IsNot Nothing Then st.Dispose()
         Throw MapErr(m, sql)
      End If
      Return st
   End Function

   Sub Bind(st As sqlite3_stmt, ps As Dictionary(Of String, Object))
      Dim n = raw.sqlite3_bind_parameter_count(st)
      For i = 1 To n
         Dim nm = raw.sqlite3_bind_parameter_name(st, i).utf8_to_string()
         Dim v As Object = Nothing
         If ps IsNot Nothing AndAlso nm IsNot Nothing Then ps.TryGetValue(nm, v)
         v = ToLite(v)
         If v Is Nothing Then
            raw.sqlite3_bind_null(st, i)
         ElseIf TypeOf v Is Long Then
            raw.sqlite3_bind_int64(st, i, CLng(v))
         ElseIf TypeOf v Is Double Then
            raw.sqlite3_bind_double(st, i, CDbl(v))
         ElseIf TypeOf v Is Byte() Then
            raw.sqlite3_bind_blob(st, i, CType(v, Byte()))
         Else
            raw.sqlite3_bind_text(st, i, CStr(v))
         End If
      Next
   End Sub

   Public Shared Function ColVal(st As sqlite3_stmt, i As Integer) As Object
      Select Case raw.sqlite3_column_type(st, i)
         Case 1 : Return raw.sqlite3_column_int64(st, i)
         Case 2 : Return raw.sqlite3_column_double(st, i)
         Case 3 : Return raw.sqlite3_column_text(st, i).utf8_to_string()
         Case 4 : Return raw.sqlite3_column_blob(st, i).ToArray()
      End Select
      Return Nothing
   End Function

   Sub StepErr(rc As Integer, sql As String)
      Dim m = raw.sqlite3_errmsg(H).utf8_to_string()
      If PendingErr IsNot Nothing Then
         Dim e = PendingErr : PendingErr = Nothing : Throw e
      End If
      Throw MapErr(m, sql)
   End Sub

   ' runs a query; rowLimit > 0 stops after that many rows
   Public Function Query(sql As String, ps As Dictionary(Of String, Object), Optional rowLimit As Long = 0, Optional onRow As Action(Of Object()) = Nothing) As LiteResult
      Dim r As New LiteResult
      PendingErr = Nothing
      Using st = Prep(sql)
         Bind(st, ps)
         Dim nc = raw.sqlite3_column_count(st)
         For i = 0 To nc - 1
            r.Names.Add(raw.sqlite3_column_name(st, i).utf8_to_string())
            r.Decls.Add(raw.sqlite3_column_decltype(st, i).utf8_to_string())
         Next
         Do
            Dim rc = raw.sqlite3_step(st)
            If rc = 100 Then
               Dim row(nc - 1) As Object
               For i = 0 To nc - 1 : row(i) = ColVal(st, i) : Next
               If onRow IsNot Nothing Then onRow(row) Else r.Rows.Add(row)
               If rowLimit > 0 AndAlso r.Rows.Count >= rowLimit Then Exit Do
            ElseIf rc = 101 Then
               Exit Do
            Else
               StepErr(rc, sql)
            End If
         Loop
      End Using
      Return r
   End Function

   Public Function Exec(sql As String, Optional ps As Dictionary(Of String, Object) = Nothing) As Integer
      PendingErr = Nothing
      Using st = Prep(sql)
         Bind(st, ps)
         Do
            Dim rc = raw.sqlite3_step(st)
            If rc = 101 Then Exit Do
            If rc <> 100 Then StepErr(rc, sql)
         Loop
      End Using
      Return raw.sqlite3_changes(H)
   End Function

   Public Function Scalar(sql As String, Optional ps As Dictionary(Of String, Object) = Nothing) As Object
      Dim r = Query(sql, ps, 1)
      If r.Rows.Count = 0 Then Return Nothing
      Return r.Rows(0)(0)
   End Function

   Public Shared Function MapErr(m As String, sql As String) As SqlErr
      Dim x As Match
      x = Regex.Match(m, "no such table: (?:main\.|temp\.)?(.+)$")
      If x.Success Then Return New SqlErr(208, "Invalid object name '" & x.Groups(1).Value & "'.", 16, True)
      x = Regex.Match(m, "no such column: ""?(.+?)""?(?: - should this be.*)?$")
      If x.Success Then Return New SqlErr(207, "Invalid column name '" & x.Groups(1).Value.Split("."c).Last() & "'.", 16, True)
      x = Regex.Match(m, "UNIQUE constraint failed: ([^.]+)\.")
      ' Every UNIQUE failure is reported as a PRIMARY KEY violation named PK_ plus the table. SQL
      ' Server names the actual constraint, reports a UNIQUE KEY constraint as such, and uses
      ' error 2601 for a unique index.
      If x.Success Then Return New SqlErr(2627, "Violation of PRIMARY KEY constraint 'PK_" & x.Groups(1).Value & "'. Cannot insert duplicate key in object 'dbo." & x.Groups(1).Value & "'.", 14)
      x = Regex.Match(m, "NOT NULL constraint failed: ([^.]+)\.(.+)$")
      If x.Success Then Return New SqlErr(515, "Cannot insert the value NULL into column '" & x.Groups(2).Value & "', table '" & x.Groups(1).Value & "'; column does not allow nulls. INSERT fails.", 16)
      x = Regex.Match(m, "(?:table|view|index) (.+) already exists")
      If x.Success Then Return New SqlErr(2714, "There is already an object named '" & x.Groups(1).Value.Trim(""""c) & "' in the database.", 16)
      x = Regex.Match(m, "duplicate column name: (.+)$")
      If x.Success Then Return New SqlErr(2705, "Column names in each table must be unique. Column name '" & x.Groups(1).Value & "' is specified more than once.", 16)
      x = Regex.Match(m, "no such function: (.+)$")
      If x.Success Then Return New SqlErr(195, "'" & x.Groups(1).Value & "' is not a recognized built-in function name.", 15, True)
      ' This message names no constraint, database, table or column. SQL Server's 547 message
      ' includes all of these, along with the statement kind.
      If m.Contains("FOREIGN KEY constraint failed") Then Return New SqlErr(547, "The statement conflicted with a FOREIGN KEY constraint.", 16)
      If m.Contains("ambiguous column name") Then Return New SqlErr(209, "Ambiguous column name '" & m.Substring(m.IndexOf(":"c) + 1).Trim().Split("."c).Last() & "'.", 16, True)
      If m.Contains("syntax error") OrElse m.Contains("near """) Then Return New SqlErr(102, "Incorrect syntax (" & m & ").", 15, True)
      Return New SqlErr(50000, m, 16, True)
   End Function
End Class
