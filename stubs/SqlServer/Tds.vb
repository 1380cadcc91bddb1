' Stand-in for SQL Server for this project: the TDS 7.4 wire protocol (PRELOGIN, LOGIN7, SQL batch,
' RPC sp_executesql, transaction requests) as Mono's and .NET's SqlClient speak it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Numerics

Public Class ColInfo
   Public Name As String, T As TType
   Public Sub New(n As String, t As TType)
      Name = n : Me.T = t
   End Sub
End Class

Public Class ResultSet
   Public Cols As New List(Of ColInfo), Rows As New List(Of Object())
End Class

' token stream of one response
Public Class TokenBuf
   Public Ms As New IO.MemoryStream
   Dim LastDone As Long = -1, LastDoneEnd As Long = -1
   Public ErrCount As Integer
   Public Shared ReadOnly Coll() As Byte = {&H9, &H4, &HD0, &H0, &H34}

   Public Sub B(x As Integer)
      Ms.WriteByte(CByte(x And &HFF))
   End Sub
   Public Sub U16(x As Integer)
      B(x) : B(x >> 8)
   End Sub
   Public Sub I32(x As Integer)
      Ms.Write(BitConverter.GetBytes(x), 0, 4)
   End Sub
   Public Sub I64(x As Long)
      Ms.Write(BitConverter.GetBytes(x), 0, 8)
   End Sub
   Public Sub Bytes(x As Byte())
      Ms.Write(x, 0, x.Length)
   End Sub
   Public Sub BVar(s As String)   ' B_VARCHAR
      s = If(s, "") : If s.Length > 255 Then s = s.Substring(0, 255)
      B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
   End Sub
   Public Sub USVar(s As String)  ' US_VARCHAR
      s = If(s, "") : If s.Length > 32000 Then s = s.Substring(0, 32000)
      U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
   End Sub

   Public Sub Done(tok As Integer, status As Integer, curcmd As Integer, count As Long)
      If tok = &HFD OrElse tok = &HFE Then LastDone = Ms.Position
      B(tok) : U16(status Or 1) : U16(curcmd) : I64(count)
      If tok = &HFD OrElse tok = &HFE Then LastDoneEnd = Ms.Position
   End Sub
   ' clears DONE_MORE on the final DONE (adds one if none was written)
   Public Sub Finish(Optional tok As Integer = &HFD)
      If LastDone < 0 OrElse LastDoneEnd <> Ms.Length Then Done(tok, 0, 0, 0)
      Dim p = Ms.Position
      Ms.Position = LastDone + 1
      Dim st = Ms.ReadByte() : Ms.Position = LastDone + 1 : Ms.WriteByte(CByte(st And &HFE))
      Ms.Position = p
   End Sub
   Public Sub Msg(isErr As Boolean, num As Integer, state As Integer, cls As Integer, text As String, server As String, proc As String, line As Integer)
      Dim t As New TokenBuf
      t.I32(num) : t.B(state) : t.B(cls) : t.USVar(text) : t.BVar(server) : t.BVar(proc) : t.I32(line)
      B(If(isErr, &HAA, &HAB)) : U16(CInt(t.Ms.Length)) : Bytes(t.Ms.ToArray())
      If isErr Then ErrCount += 1
   End Sub
   Public Sub EnvStr(type As Integer, nv As String, ov As String)
      Dim t As New TokenBuf
      t.B(type) : t.BVar(nv) : t.BVar(ov)
      B(&HE3) : U16(CInt(t.Ms.Length)) : Bytes(t.Ms.ToArray())
   End Sub
   Public Sub EnvBin(type As Integer, nv As Byte(), ov As Byte())
      Dim t As New TokenBuf
      t.B(type) : t.B(nv.Length) : t.Bytes(nv) : t.B(ov.Length) : t.Bytes(ov)
      B(&HE3) : U16(CInt(t.Ms.Length)) : Bytes(t.Ms.ToArray())
   End Sub

   ' ---- result sets
   Shared Function Kind(t As TType) As String
      If t Is Nothing Then Return "varchar"
      Select Case t.Name
         Case "int", "bigint", "smallint", "tinyint", "bit", "float", "real", "money", "smallmoney", "decimal", "numeric", "datetime", "smalldatetime", "uniqueidentifier" : Return t.Name
         ' Date and datetime2 columns go out as datetime, so clients see that type and its
         ' precision instead of SQL Server's own date or datetime2 types.
         Case "date", "datetime2" : Return "datetime"
         Case "char", "varchar" : Return If(t.Len < 0 OrElse t.Len > 8000, "varcharmax", t.Name)
         Case "nchar", "nvarchar", "sysname" : Return If(t.Len < 0 OrElse t.Len > 4000, "nvarcharmax", If(t.Name = "nchar", "nchar", "nvarchar"))
         Case "text" : Return "varcharmax"
         Case "ntext" : Return "nvarcharmax"
         Case "binary", "varbinary" : Return If(t.Len < 0 OrElse t.Len > 8000, "varbinarymax", t.Name)
         Case "image" : Return "varbinarymax"
      End Select
      Return "varchar"
   End Function
   Shared Function DecLen(p As Integer) As Integer
      Return If(p <= 9, 5, If(p <= 19, 9, If(p <= 28, 13, 17)))
   End Function

   Public Sub ColMeta(cols As List(Of ColInfo))
      B(&H81) : U16(cols.Count)
      For Each c In cols
         I32(0) : U16(&H9)   ' nullable, updateable unknown
         Dim t = c.T
         Select Case Kind(t)
            Case "int" : B(&H26) : B(4)
            Case "bigint" : B(&H26) : B(8)
            Case "smallint" : B(&H26) : B(2)
            Case "tinyint" : B(&H26) : B(1)
            Case "bit" : B(&H68) : B(1)
            Case "float" : B(&H6D) : B(8)
            Case "real" : B(&H6D) : B(4)
            Case "money" : B(&H6E) : B(8)
            Case "smallmoney" : B(&H6E) : B(4)
            Case "decimal", "numeric" : B(If(t.Name = "numeric", &H6C, &H6A)) : B(DecLen(t.Prec)) : B(t.Prec) : B(t.Scale)
            Case "datetime" : B(&H6F) : B(8)
            Case "smalldatetime" : B(&H6F) : B(4)
            Case "uniqueidentifier" : B(&H24) : B(16)
            Case "char" : B(&HAF) : U16(t.Len) : Bytes(Coll)
            Case "varchar" : B(&HA7) : U16(Math.Max(1, If(t Is Nothing, 8000, t.Len))) : Bytes(Coll)
            Case "varcharmax" : B(&HA7) : U16(&HFFFF) : Bytes(Coll)
            Case "nchar" : B(&HEF) : U16(t.Len * 2) : Bytes(Coll)
            Case "nvarchar" : B(&HE7) : U16(Math.Max(1, t.Len) * 2) : Bytes(Coll)
            Case "nvarcharmax" : B(&HE7) : U16(&HFFFF) : Bytes(Coll)
            Case "binary" : B(&HAD) : U16(t.Len)
            Case "varbinary" : B(&HA5) : U16(Math.Max(1, t.Len))
            Case "varbinarymax" : B(&HA5) : U16(&HFFFF)
         End Select
         BVar(c.Name)
      Next
   End Sub

   Sub Plp(data As Byte())
      If data Is Nothing Then I64(-1) : Return
      I64(data.Length)
      If data.Length > 0 Then I32(data.Length) : Bytes(data)
      I32(0)
   End Sub

   Public Sub Row(cols As List(Of ColInfo), vals As Object())
      B(&HD1)
      For i = 0 To cols.Count - 1
         Dim t = cols(i).T, v = vals(i)
         Dim k = Kind(t)
         If Not IsNull(v) Then v = FromLite(v, If(t, TType.VarMax))
         If IsNull(v) Then
            Select Case k
               Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary" : U16(&HFFFF)
               Case "varcharmax", "nvarcharmax", "varbinarymax" : I64(-1)
               Case Else : B(0)
            End Select
            Continue For
         End If
         Select Case k
            Case "int" : B(4) : I32(CInt(v))
            Case "bigint" : B(8) : I64(CLng(v))
            Case "smallint" : B(2) : U16(CInt(v))
            Case "tinyint" : B(1) : B(CInt(v))
            Case "bit" : B(1) : B(If(CLng(v) <> 0, 1, 0))
            Case "float" : B(8) : Bytes(BitConverter.GetBytes(CDbl(v)))
            Case "real" : B(4) : Bytes(BitConverter.GetBytes(CSng(v)))
            Case "money"
               Dim x = CLng(Math.Round(CDec(v) * 10000D)) : B(8) : I32(CInt(x >> 32)) : I32(CInt(x And &HFFFFFFFFL))
            Case "smallmoney" : B(4) : I32(CInt(Math.Round(CDec(v) * 10000D)))
            Case "decimal", "numeric"
               Dim d = Math.Round(CDec(v), t.Scale, MidpointRounding.AwayFromZero)
               Dim bi = BigInteger.Parse(Math.Abs(d).ToString("F" & t.Scale, Inv).Replace(".", ""), Inv)
               Dim n = DecLen(t.Prec), bb = bi.ToByteArray()
               B(n) : B(If(d < 0, 0, 1))
               For j = 0 To n - 2 : B(If(j < bb.Length, bb(j), 0)) : Next
            Case "datetime"
               Dim d = CDate(v)
               Dim days = CInt((d.Date - Epoch).TotalDays), tk = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
               If tk >= 25920000 Then days += 1 : tk = 0
               B(8) : I32(days) : I32(CInt(tk))
            Case "smalldatetime"
               Dim d = CDate(v) : B(4) : U16(CInt((d.Date - Epoch).TotalDays)) : U16(d.Hour * 60 + d.Minute)
            Case "uniqueidentifier" : B(16) : Bytes(CType(v, Guid).ToByteArray())
            Case "char", "varchar"
               Dim bs = Enc1252.GetBytes(ToStr(v)) : If bs.Length > 8000 Then ReDim Preserve bs(7999)
               U16(bs.Length) : Bytes(bs)
            Case "nchar", "nvarchar"
               Dim bs = Encoding.Unicode.GetBytes(ToStr(v)) : If bs.Length > 8000 Then ReDim Preserve bs(7999)
               U16(bs.Length) : Bytes(bs)
            Case "varcharmax" : Plp(Enc1252.GetBytes(ToStr(v)))
            Case "nvarcharmax" : Plp(Encoding.Unicode.GetBytes(ToStr(v)))
            Case "binary", "varbinary"
               Dim bs = CType(ToType(v, New TType("varbinary", -1)), Byte()) : U16(bs.Length) : Bytes(bs)
            Case "varbinarymax" : Plp(CType(ToType(v, New TType("varbinary", -1)), Byte()))
         End Select
      Next
   End Sub

   Public Sub Result(rs As ResultSet)
      ColMeta(rs.Cols)
      For Each r In rs.Rows : Row(rs.Cols, r) : Next
   End Sub
End Class

' reads a request payload
Public Class TdsReader
   Public D As Byte(), P As Integer
   Public Sub New(d As Byte())
      Me.D = d
   End Sub
   Public Function B() As Integer
      P += 1 : Return D(P - 1)
   End Function
   Public Function U16() As Integer
      P += 2 : Return D(P - 2) Or (CInt(D(P - 1)) << 8)
   End Function
   Public Function I32() As Integer
      P += 4 : Return BitConverter.ToInt32(D, P - 4)
   End Function
   Public Function I64() As Long
      P += 8 : Return BitConverter.ToInt64(D, P - 8)
   End Function
   Public Function Bytes(n As Integer) As Byte()
      Dim r(n - 1) As Byte : Array.Copy(D, P, r, 0, n) : P += n : Return r
   End Function
   Public Function BVar() As String
      Dim n = B() : Return Encoding.Unicode.GetString(Bytes(n * 2))
   End Function
   Public Function Plp() As Byte()
      Dim total = I64()
      If total = -1 Then Return Nothing
      Dim ms As New IO.MemoryStream
      Do
         Dim n = I32() : If n = 0 Then Exit Do
         ms.Write(D, P, n) : P += n
      Loop
      Return ms.ToArray()
   End Function
   Public Sub SkipHeaders()
      If D.Length >= 4 Then
         Dim tot = BitConverter.ToInt32(D, 0)
         If tot >= 4 AndAlso tot <= D.Length AndAlso tot < 1000 Then P = tot
      End If
   End Sub

   ' TYPE_INFO + value of an RPC parameter: returns the value and its T-SQL type
   Public Function TypedValue(ByRef t As TType) As Object
      Dim ty = B()
      Select Case ty
         Case &H26, &H68, &H6D, &H6E, &H6F, &H24 ' INTN BITN FLTN MONEYN DATETIMN GUIDN
            Dim ml = B(), l = B()
            Select Case ty
               Case &H26 : t = If(ml = 8, TType.BigInt, If(ml = 2, TType.SmallInt, If(ml = 1, New TType("tinyint"), TType.Int)))
               Case &H68 : t = TType.Bit
               Case &H6D : t = If(ml = 4, New TType("real"), TType.Flt)
               Case &H6E : t = If(ml = 4, New TType("smallmoney"), TType.Money)
               Case &H6F : t = If(ml = 4, New TType("smalldatetime"), TType.DateT)
               Case &H24 : t = New TType("uniqueidentifier")
            End Select
            If l = 0 Then Return Nothing
            Dim bs = Bytes(l)
            Select Case ty
               Case &H26 : Return If(l = 1, CLng(bs(0)), If(l = 2, CLng(BitConverter.ToInt16(bs, 0)), If(l = 4, CLng(BitConverter.ToInt32(bs, 0)), BitConverter.ToInt64(bs, 0))))
               Case &H68 : Return CLng(bs(0))
               Case &H6D : Return If(l = 4, CDbl(BitConverter.ToSingle(bs, 0)), BitConverter.ToDouble(bs, 0))
               Case &H6E
                  If l = 4 Then Return CDec(BitConverter.ToInt32(bs, 0)) / 10000D
                  Return CDec((CLng(BitConverter.ToInt32(bs, 0)) << 32) Or CLng(BitConverter.ToUInt32(bs, 4))) / 10000D
               Case &H6F
                  If l = 4 Then Return Epoch.AddDays(BitConverter.ToUInt16(bs, 0)).AddMinutes(BitConverter.ToUInt16(bs, 2))
                  Return Epoch.AddDays(BitConverter.ToInt32(bs, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(bs, 4) / 0.3))
               Case &H24 : Return New Guid(bs)
            End Select
         Case &H6A, &H6C  ' DECIMALN NUMERICN
            B() : Dim pr = B(), sc = B()
            t = TType.Dec(pr, sc)
            Dim l = B() : If l = 0 Then Return Nothing
            Dim sign = B(), mag = Bytes(l - 1)
            Dim bi As New BigInteger(mag.Concat({CByte(0)}).ToArray())
            Dim d = CDec(bi.ToString(Inv)) / CDec(Math.Pow(10, sc))
            Return If(sign = 0, -d, d)
         Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD  ' big var/char, nvar/nchar, varbinary/binary
            Dim ml = U16()
            Dim isBin = (ty = &HA5 OrElse ty = &HAD), isUni = (ty = &HE7 OrElse ty = &HEF)
            If Not isBin Then Bytes(5)
            t = New TType(If(isBin, "varbinary", If(isUni, "nvarchar", "varchar")), If(ml = &HFFFF, -1, If(isUni, ml \ 2, ml)))
            Dim data As Byte()
            If ml = &HFFFF Then
               data = Plp()
            Else
               Dim l = U16() : data = If(l = &HFFFF, Nothing, Bytes(l))
            End If
            If data Is Nothing Then Return Nothing
            If isBin Then Return data
            Return If(isUni, Encoding.Unicode.GetString(data), Enc1252.GetString(data))
         Case &H23, &H63, &H22  ' TEXT NTEXT IMAGE
            I32()
            If ty <> &H22 Then Bytes(5)
            t = New TType(If(ty = &H23, "text", If(ty = &H63, "ntext", "image")), -1)
            Dim l = I32() : If l = -1 Then Return Nothing
            Dim data = Bytes(l)
            If ty = &H22 Then Return data
            Return If(ty = &H63, Encoding.Unicode.GetString(data), Enc1252.GetString(data))
         Case &H28  ' DATEN
            t = New TType("date")
            Dim l = B() : If l = 0 Then Return Nothing
            Dim bs = Bytes(3) : Return New DateTime(1, 1, 1).AddDays(bs(0) Or (CInt(bs(1)) << 8) Or (CInt(bs(2)) << 16))
         Case &H2A, &H29 ' DATETIME2N TIMEN
            Dim sc = B() : t = If(ty = &H2A, New TType("datetime2"), New TType("time"))
            Dim l = B() : If l = 0 Then Return Nothing
            Dim bs = Bytes(l), tl = If(sc <= 2, 3, If(sc <= 4, 4, 5))
            Dim ticks As Long = 0
            For j = tl - 1 To 0 Step -1 : ticks = (ticks << 8) Or bs(j) : Next
            ticks = CLng(ticks * Math.Pow(10, 7 - sc))
            If ty = &H29 Then Return Epoch.AddTicks(ticks)
            Return New DateTime(1, 1, 1).AddDays(bs(tl) Or (CInt(bs(tl + 1)) << 8) Or (CInt(bs(tl + 2)) << 16)).AddTicks(ticks)
         Case &H38 : t = TType.Int : Return CLng(I32())
         Case &H7F : t = TType.BigInt : Return I64()
         Case &H34 : t = TType.SmallInt : Return CLng(CShort(U16()))
         Case &H30 : t = New TType("tinyint") : Return CLng(B())
         Case &H32 : t = TType.Bit : Return CLng(B())
         Case &H3E : t = TType.Flt : Return BitConverter.ToDouble(Bytes(8), 0)
      End Select
      ' Types not listed here, such as datetimeoffset, xml or table-valued parameters, are refused
      ' with error 8009, while SQL Server accepts them.
      Throw New SqlErr(8009, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Type 0x" & Hex(ty) & " is not supported.", 16, True)
   End Function
End Class

Public Class TdsConn
   Public Srv As Server, Sock As Socket, Ns As NetworkStream
   Public PacketSize As Integer = 4096
   Public Sess As Session
   Dim Login As String = "", DbName As String = ""

   Public Sub New(s As Server, so As Socket)
      Srv = s : Sock = so : Ns = New NetworkStream(so, True)
   End Sub

   Function ReadFull(buf As Byte(), n As Integer) As Boolean
      Dim got = 0
      While got < n
         Dim r = Ns.Read(buf, got, n - got)
         If r <= 0 Then Return False
         got += r
      End While
      Return True
   End Function

   Function ReadMessage(ByRef type As Integer, ByRef status As Integer) As Byte()
      Dim ms As New IO.MemoryStream
      Dim hdr(7) As Byte
      Do
         If Not ReadFull(hdr, 8) Then Return Nothing
         type = hdr(0) : status = status Or hdr(1)
         Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
         Dim body(len - 9) As Byte
         If len > 8 AndAlso Not ReadFull(body, len - 8) Then Return Nothing
         ms.Write(body, 0, Math.Max(0, len - 8))
         If (hdr(1) And 1) = 1 Then Exit Do
      Loop
      Return ms.ToArray()
   End Function

   Sub Send(type As Integer, data As Byte())
      Dim max = PacketSize - 8, pos = 0, id = 1
      Do
         Dim n = Math.Min(max, data.Length - pos)
         Dim last = (pos + n >= data.Length)
         Dim pk(n + 7) As Byte
         pk(0) = CByte(type) : pk(1) = If(last, 1, 0) : pk(2) = CByte((n + 8) >> 8) : pk(3) = CByte((n + 8) And &HFF)
         ' Only the low byte of the session id is put into the header, in the second SPID byte,
         ' while SQL Server sends the full two-byte SPID.
         pk(4) = 0 : pk(5) = CByte(If(Sess Is Nothing, 0, Sess.Spid And &HFF)) : pk(6) = CByte(id And &HFF) : pk(7) = 0
         Array.Copy(data, pos, pk, 8, n)
         Ns.Write(pk, 0, pk.Length)
         pos += n : id += 1
         If last Then Exit Do
      Loop
      Ns.Flush()
   End Sub

   Public Sub Run()
      Try
         Do
            Dim type = 0, status = 0
            Dim msg = ReadMessage(type, status)
            If msg Is Nothing Then Exit Do
            Select Case type
               Case &H12 : PreLogin(msg)
               Case &H10 : If Not DoLogin(msg) Then Exit Do
               Case &H1, &H3, &HE
                  If Sess Is Nothing Then Exit Do
                  If (status And &H8) <> 0 OrElse (status And &H10) <> 0 Then Sess.Reset()
                  Dim tb As New TokenBuf
                  Sess.Out = tb
                  Try
                     Select Case type
                        Case &H1 : Batch(msg, tb)
                        Case &H3 : Rpc(msg, tb)
                        Case &HE : TransMgr(msg, tb)
                     End Select
                  Catch ex As Exception
                     Srv.Log("internal error: " & ex.ToString())
                     tb.Msg(True, 50000, 1, 16, "Internal error in the SQL Server stand-in: " & ex.Message, Srv.Name, "", 1)
                     tb.Done(&HFD, 2, 0, 0)
                  End Try
                  tb.Finish()
                  Send(4, tb.Ms.ToArray())
               Case &H6
                  ' The attention is answered at once with DONE_ATTN. Each request has already run
                  ' to its end before the next message is read, so nothing is cancelled, unlike
                  ' SQL Server.
                  Dim tb As New TokenBuf : tb.Done(&HFD, &H20, 0, 0) : tb.Finish() : Send(4, tb.Ms.ToArray())
               Case Else
                  Exit Do
            End Select
         Loop
      Catch ex As IO.IOException
      Catch ex As SocketException
      Catch ex As Exception
         Srv.Log("connection error: " & ex.ToString())
      Finally
         Try
            If Sess IsNot Nothing Then Sess.Close()
         Catch
         End Try
         Try
            Sock.Close()
         Catch
         End Try
      End Try
   End Sub

   ''' <summary>
   ''' The client's PRELOGIN options are never read, and the same reply goes out every time, while
   ''' SQL Server builds its answer from the values the client sent.
   ''' </summary>
   Sub PreLogin(msg As Byte())
      ' VERSION 15.0.2000, ENCRYPTION NOT_SUP, INSTOPT, THREADID, MARS off
      Dim r As Byte() = {0, 0, &H1A, 0, 6, 1, 0, &H20, 0, 1, 2, 0, &H21, 0, 1, 3, 0, &H22, 0, 0, 4, 0, &H22, 0, 1, &HFF, &HF, 0, 7, &HD0, 0, 0, 2, 0, 0}
      Send(4, r)
   End Sub

   Function Str7(d As Byte(), at As Integer) As String
      Dim off = BitConverter.ToUInt16(d, at), len = BitConverter.ToUInt16(d, at + 2)
      If len = 0 OrElse off + len * 2 > d.Length Then Return ""
      Return Encoding.Unicode.GetString(d, off, len * 2)
   End Function

   ''' <summary>
   ''' Only the user, password, database, attach-file name and packet size are read from LOGIN7. The
   ''' TDS version, option flags and feature extensions are neither checked nor answered, and the
   ''' LOGINACK always reports the same fixed version.
   ''' </summary>
   Function DoLogin(d As Byte()) As Boolean
      Dim ps = BitConverter.ToInt32(d, 8)
      Dim user = Str7(d, 40)
      Dim poff = BitConverter.ToUInt16(d, 44), plen = BitConverter.ToUInt16(d, 46)
      Dim pw(plen * 2 - 1) As Byte
      For i = 0 To plen * 2 - 1
         Dim x = d(poff + i) Xor &HA5 : pw(i) = CByte(((x << 4) Or (x >> 4)) And &HFF)
      Next
      Dim pass = Encoding.Unicode.GetString(pw)
      Dim db = Str7(d, 68)
      Dim attach = If(d.Length > 86, Str7(d, 82), "")
      ' The named file is not attached: its name without the extension is simply used as the
      ' database name, unlike SQL Server.
      If db = "" AndAlso attach <> "" Then
         db = IO.Path.GetFileNameWithoutExtension(attach.Replace("\", "/"))
      End If
      Dim tb As New TokenBuf
      Try
         Sess = Srv.OpenSession(user, pass, db)
      Catch ex As SqlErr
         Srv.Log("login refused: " & user & " db=" & db & ": " & ex.Message)
         If ex.Number <> 18456 Then tb.Msg(True, ex.Number, 1, ex.Cls, ex.Message, Srv.Name, "", 1)
         tb.Msg(True, 18456, 1, 14, "Login failed for user '" & user & "'.", Srv.Name, "", 1)
         tb.Done(&HFD, 2, 0, 0) : tb.Finish()
         Send(4, tb.Ms.ToArray())
         Return False
      End Try
      If ps >= 512 AndAlso ps <= 32767 Then PacketSize = ps Else If ps = 0 Then PacketSize = 4096
      Sess.Conn = Me
      tb.EnvStr(1, Sess.DbName, "master")
      tb.Msg(False, 5701, 2, 0, "Changed database context to '" & Sess.DbName & "'.", Srv.Name, "", 1)
      tb.EnvBin(7, TokenBuf.Coll, {})
      tb.EnvStr(2, "us_english", "")
      tb.Msg(False, 5703, 1, 0, "Changed language setting to us_english.", Srv.Name, "", 1)
      Dim la As New TokenBuf
      la.B(1) : la.B(&H74) : la.B(0) : la.B(0) : la.B(4) : la.BVar("Microsoft SQL Server") : la.B(15) : la.B(0) : la.B(7) : la.B(&HD0)
      tb.B(&HAD) : tb.U16(CInt(la.Ms.Length)) : tb.Bytes(la.Ms.ToArray())
      tb.EnvStr(4, CStr(PacketSize), "4096")
      tb.Done(&HFD, 0, 0, 0) : tb.Finish()
      Send(4, tb.Ms.ToArray())
      Return True
   End Function

   Sub Batch(msg As Byte(), tb As TokenBuf)
      Dim r As New TdsReader(msg)
      r.SkipHeaders()
      Dim sql = Encoding.Unicode.GetString(msg, r.P, msg.Length - r.P)
      Sess.RunBatch(sql, Nothing, False)
   End Sub

   Sub Rpc(msg As Byte(), tb As TokenBuf)
      Dim r As New TdsReader(msg)
      r.SkipHeaders()
      Dim nl = r.U16(), procName As String
      If nl = &HFFFF Then
         Dim id = r.U16()
         ' Only procedure id 10 is given a name. Other ids, which SQL Server maps to its own
         ' system procedures such as sp_prepare or sp_execute, become "#" followed by the number.
         procName = If(id = 10, "sp_executesql", "#" & id)
      Else
         procName = Encoding.Unicode.GetString(r.Bytes(nl * 2))
      End If
      ' The RPC option flags are read and ignored.
      r.U16()
      Dim prms As New List(Of Tuple(Of String, TType, Object, Boolean))
      While r.P < msg.Length
         ' Reading stops at the first batch separator, so only the first RPC of a request is run,
         ' whereas SQL Server runs each one in turn.
         If msg(r.P) = &H80 OrElse msg(r.P) = &HFF Then Exit While
         Dim name = r.BVar(), flags = r.B()
         Dim t As TType = Nothing
         Dim v = r.TypedValue(t)
         prms.Add(Tuple.Create(name, t, v, (flags And 1) = 1))
      End While
      Sess.RunRpc(procName, prms)
   End Sub

   Sub TransMgr(msg As Byte(), tb As TokenBuf)
      Dim r As New TdsReader(msg)
      r.SkipHeaders()
      Dim req = r.U16()
      Select Case req
         Case 5 : Sess.RunBatch("BEGIN TRANSACTION", Nothing, False)
         Case 7 : Sess.RunBatch("IF @@TRANCOUNT > 0 COMMIT TRANSACTION", Nothing, False)
         Case 8 : Sess.RunBatch("IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION", Nothing, False)
         ' Only begin, commit and rollback are carried out, and any other request, such as a
         ' savepoint, gets a bare DONE. The isolation level and the transaction name in a begin
         ' request are not read.
         Case Else : tb.Done(&HFD, 0, 0, 0)
      End Select
   End Sub
End Class
