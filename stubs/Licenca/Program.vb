' Stand-in for the licence/update web service of this project (validaempresa: SOAP 1.1,
' document/literal wrapped, namespace http://tempuri.org/), on 127.0.0.1 only. It ALWAYS refuses:
' verificaCNPJ4 answers false, GeraChaveProduto gives no key (a reply without "00:"),
' VerificaUpdate answers false with a message that no update is offered. Nothing changes that.
' gravalog (the program's online log) writes its line to --log.
' Any other operation, or one without the elements the program's proxy sends, gets a SOAP fault.
' dotnet Licenca.dll --port <n> [--log <file>]
Module Program
   Const NS As String = "http://tempuri.org/"
   Const SOAP As String = "http://schemas.xmlsoap.org/soap/envelope/"
   ' The elements each operation's request carries, in the proxy's order.
   ReadOnly Operacoes As New Dictionary(Of String, String()) From {
      {"verificaCNPJ4", {"vCNPJ", "vRazSocial", "vTelefone", "vEMAIL", "vVerPro", "vFlaEmi"}},
      {"GeraChaveProduto", {"vCNPJ"}},
      {"VerificaUpdate", {"vCNPJ", "vVersao", "vMSG"}},
      {"gravalog", {"MacAdress", "CNPJ", "log", "app", "machinename"}}}
   Dim LogPath As String

   Function Main(args As String()) As Integer
      Dim port As Integer = 14340
      For i = 0 To args.Length - 2
         Select Case args(i).ToLowerInvariant()
            Case "--port" : port = CInt(args(i + 1))
            Case "--log" : LogPath = IO.Path.GetFullPath(args(i + 1))
         End Select
      Next
      Dim http As New HttpListener
      http.Prefixes.Add("http://127.0.0.1:" & port & "/")
      http.Start()
      Do
         Dim ctx = http.GetContext()
         Try
            Responde(ctx)
         Catch ex As Exception
            Log("erro: " & ex.Message)
         End Try
      Loop
   End Function

   Sub Responde(ctx As HttpListenerContext)
      Dim corpo As String
      Using r As New IO.StreamReader(ctx.Request.InputStream, Encoding.UTF8)
         corpo = r.ReadToEnd()
      End Using
      Dim status As Integer = 200, resposta As String
      Try
         Dim doc As New XmlDocument
         doc.LoadXml(corpo)
         Dim nsm As New XmlNamespaceManager(doc.NameTable)
         nsm.AddNamespace("s", SOAP)
         Dim op = TryCast(doc.SelectSingleNode("/s:Envelope/s:Body/*", nsm), XmlElement)
         If op Is Nothing OrElse op.NamespaceURI <> NS OrElse Not Operacoes.ContainsKey(op.LocalName) Then
            Throw New ApplicationException("Operação desconhecida: " & If(op Is Nothing, "(nenhuma)", "{" & op.NamespaceURI & "}" & op.LocalName))
         End If
         Dim valores As New Dictionary(Of String, String)
         For Each nome In Operacoes(op.LocalName)
            Dim el = op.Item(nome, NS)
            If el Is Nothing AndAlso nome <> "vMSG" Then Throw New ApplicationException(op.LocalName & ": falta o elemento " & nome)
            valores(nome) = If(el Is Nothing, "", el.InnerText)
         Next
         Log(op.LocalName & " " & String.Join(" ", valores.Select(Function(kv) kv.Key & "=" & kv.Value)))
         Select Case op.LocalName
            Case "verificaCNPJ4"
               resposta = Resultado("verificaCNPJ4", "<verificaCNPJ4Result>false</verificaCNPJ4Result>")
            Case "GeraChaveProduto"
               resposta = Resultado("GeraChaveProduto", "<GeraChaveProdutoResult>01:Nenhuma chave liberada para o CNPJ " & Esc(valores("vCNPJ")) & "</GeraChaveProdutoResult>")
            Case "gravalog"
               resposta = Resultado("gravalog", "")
            Case Else
               resposta = Resultado("VerificaUpdate", "<VerificaUpdateResult>false</VerificaUpdateResult><vMSG>Nenhuma atualização disponível para a versão " & Esc(valores("vVersao")) & ".</vMSG>")
         End Select
      Catch ex As Exception
         Log("falha: " & ex.Message)
         status = 500
         resposta = Envelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & Esc(ex.Message) & "</faultstring></soap:Fault>")
      End Try
      Dim b = Encoding.UTF8.GetBytes(resposta)
      ctx.Response.StatusCode = status
      ctx.Response.ContentType = "text/xml; charset=utf-8"
      ctx.Response.ContentLength64 = b.Length
      ctx.Response.OutputStream.Write(b, 0, b.Length)
      ctx.Response.Close()
   End Sub

   Function Resultado(op As String, conteudo As String) As String
      Return Envelope("<" & op & "Response xmlns=""" & NS & """>" & conteudo & "</" & op & "Response>")
   End Function

   Function Envelope(corpo As String) As String
      Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SOAP & """><soap:Body>" & corpo & "</soap:Body></soap:Envelope>"
   End Function

   Function Esc(s As String) As String
      Return Security.SecurityElement.Escape(s)
   End Function

   Sub Log(s As String)
      If LogPath IsNot Nothing Then IO.File.AppendAllText(LogPath, DateTime.Now.ToString("HH:mm:ss.fff ") & s & vbLf)
   End Sub
End Module
