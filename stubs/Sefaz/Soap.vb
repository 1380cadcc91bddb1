' Stand-in for the tax authority's (SEFAZ) web services: the HTTP listener and the SOAP envelopes.
' Answers SOAP 1.2 (application/soap+xml) and SOAP 1.1 (text/xml) in the version asked. The request's
' body holds nfeDadosMsg (document/literal bare) or <method><nfeDadosMsg> (wrapped); the answer is
' wrapped the way the library's proxies (WebServices.vb, Reference.vb) read it back.
Imports System.Net

Public Module Servidor
   Public LogPath As String = ""

   Const SOAP11 = "http://schemas.xmlsoap.org/soap/envelope/"
   Const SOAP12 = "http://www.w3.org/2003/05/soap-envelope"

   Sub Escuta(vPorta As Integer)
      Dim vOuvinte As New HttpListener
      ' The stub listens on plain http on the loopback address and asks for no client certificate,
      ' whereas SEFAZ's services run over HTTPS and require the emitter's client certificate.
      vOuvinte.Prefixes.Add("http://127.0.0.1:" & vPorta & "/")
      vOuvinte.Start()
      Console.WriteLine("Sefaz stand-in on http://127.0.0.1:" & vPorta & "/")
      ' One request at a time: the state is read and written by one thread only.
      Do
         Dim vCtx = vOuvinte.GetContext()
         Try
            Atende(vCtx)
         Catch ex As Exception
            Log("erro: " & ex.ToString())
            Try
               vCtx.Response.StatusCode = 500
               vCtx.Response.Close()
            Catch
            End Try
         End Try
      Loop
   End Sub

   Sub Log(vTexto As String)
      If LogPath = "" Then Return
      IO.File.AppendAllText(LogPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") & vTexto & vbLf)
   End Sub

   Private Sub Atende(vCtx As HttpListenerContext)
      Dim vCorpo As String
      Using r As New IO.StreamReader(vCtx.Request.InputStream, Encoding.UTF8)
         vCorpo = r.ReadToEnd()
      End Using
      Dim vTipo As String = If(vCtx.Request.ContentType, "")
      Dim vAcao As String = If(vCtx.Request.Headers("SOAPAction"), "")
      Dim m = RegularExpressions.Regex.Match(vTipo, "action=""?([^"";]*)")
      If m.Success Then vAcao = m.Groups(1).Value
      vAcao = vAcao.Trim(""""c)

      Dim vEnv As New XmlDocument With {.PreserveWhitespace = True}
      Dim vNsEnv As String = If(vTipo.Contains("soap+xml"), SOAP12, SOAP11)
      Dim vResposta As String
      Try
         vEnv.LoadXml(vCorpo)
         vNsEnv = vEnv.DocumentElement.NamespaceURI
         vResposta = Responde(vEnv, vNsEnv, vAcao)
      Catch ex As Exception
         Log(vCtx.Request.Url.AbsolutePath & " falha: " & ex.Message)
         vResposta = Falha(vNsEnv, ex.Message)
         vCtx.Response.StatusCode = 500
      End Try

      Dim vBytes = Encoding.UTF8.GetBytes(vResposta)
      vCtx.Response.ContentType = If(vNsEnv = SOAP12, "application/soap+xml; charset=utf-8", "text/xml; charset=utf-8")
      vCtx.Response.ContentLength64 = vBytes.Length
      vCtx.Response.OutputStream.Write(vBytes, 0, vBytes.Length)
      vCtx.Response.Close()
   End Sub

   ' The message in the body, the service's answer, and the envelope around it.
   Private Function Responde(vEnv As XmlDocument, vNsEnv As String, vAcao As String) As String
      Dim vBody As XmlElement = Nothing
      For Each n As XmlNode In vEnv.DocumentElement.ChildNodes
         If n.NodeType = XmlNodeType.Element AndAlso n.LocalName = "Body" Then vBody = n
      Next
      If vBody Is Nothing Then Throw New Exception("Envelope SOAP sem Body")
      Dim vParte As XmlElement = PrimeiroFilho(vBody)
      If vParte Is Nothing Then Throw New Exception("Body SOAP vazio")
      Dim vNs As String = vParte.NamespaceURI
      Dim vMetodo As String = If(vAcao.Contains("/"), vAcao.Substring(vAcao.LastIndexOf("/"c) + 1), vAcao)
      Dim vWrapped As Boolean = vParte.LocalName <> "nfeDadosMsg"
      Dim vDados As XmlElement = vParte
      If vWrapped Then
         vMetodo = vParte.LocalName
         vDados = Nothing
         For Each n As XmlNode In vParte.ChildNodes
            If n.NodeType = XmlNodeType.Element AndAlso n.LocalName = "nfeDadosMsg" Then vDados = n
         Next
         If vDados Is Nothing Then Throw New Exception("nfeDadosMsg não informado")
      End If

      ' The message as its own document: the signatures were made over it outside the envelope.
      Dim vMsg As New XmlDocument With {.PreserveWhitespace = True}
      Dim vTexto As Boolean = PrimeiroFilho(vDados) Is Nothing
      vMsg.LoadXml(If(vTexto, vDados.InnerText, PrimeiroFilho(vDados).OuterXml))

      Dim vRet As String = Servicos.Executa(vMsg.DocumentElement)
      Log(vMetodo & " " & vMsg.DocumentElement.LocalName & " -> " & String.Join(",", From c In RegularExpressions.Regex.Matches(vRet, "<cStat>(\d+)</cStat>") Select c.Groups(1).Value))

      Dim vConteudo As String
      If vWrapped Then
         Dim vValor As String = If(vTexto, Esc(vRet), vRet)
         vConteudo = "<" & vMetodo & "Response xmlns=""" & vNs & """><" & vMetodo & "Result>" & vValor & "</" & vMetodo & "Result></" & vMetodo & "Response>"
      Else
         Dim vNome = NomeResultado(vNs, vMetodo)
         vConteudo = "<" & vNome & " xmlns=""" & vNs & """>" & vRet & "</" & vNome & ">"
      End If
      Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & vNsEnv & """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" & vConteudo & "</soap:Body></soap:Envelope>"
   End Function

   ' The element the bare proxies read their answer from: nfeResultMsg for the 4.00 services (the
   ' national event service's nfeRecepcaoEventoNF answers nfeRecepcaoEventoNFResult), <method>Result before.
   Private Function NomeResultado(vNs As String, vMetodo As String) As String
      If vMetodo = "nfeRecepcaoEventoNF" Then Return "nfeRecepcaoEventoNFResult"
      If vNs.EndsWith("4") Or vMetodo = "" Then Return "nfeResultMsg"
      If vMetodo = "NfeRetAutorizacaoLote" Then Return "nfeRetAutorizacaoResult"
      Return Char.ToLowerInvariant(vMetodo(0)) & vMetodo.Substring(1) & "Result"
   End Function

   Private Function Falha(vNsEnv As String, vMotivo As String) As String
      Dim vCodigo = If(vNsEnv = SOAP12, "<soap:Code><soap:Value>soap:Receiver</soap:Value></soap:Code><soap:Reason><soap:Text xml:lang=""pt"">" & Esc(vMotivo) & "</soap:Text></soap:Reason>",
                       "<faultcode>soap:Server</faultcode><faultstring>" & Esc(vMotivo) & "</faultstring>")
      Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & vNsEnv & """><soap:Body><soap:Fault>" & vCodigo & "</soap:Fault></soap:Body></soap:Envelope>"
   End Function

   Function PrimeiroFilho(vEl As XmlNode) As XmlElement
      For Each n As XmlNode In vEl.ChildNodes
         If n.NodeType = XmlNodeType.Element Then Return n
      Next
      Return Nothing
   End Function

   Function Esc(vTexto As String) As String
      Return System.Security.SecurityElement.Escape(If(vTexto, ""))
   End Function
End Module
