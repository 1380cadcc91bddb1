' Stand-in for the tax authority's (SEFAZ) NF-e/NFC-e 4.00 web services: the services, told by the
' message's root element — enviNFe (authorisation: asynchronous with a receipt for indSinc 0,
' synchronous for indSinc 1), consReciNFe (receipt), consSitNFe (protocol query), envEvento (cancel,
' CC-e, the recipient's manifest), inutNFe (voiding a number range), distDFeInt (DF-e distribution).
' Each answers from the state it keeps, with the status codes and messages of the NF-e manual.
Imports System.IO.Compression

Public Module Servicos
   Const NFE = "http://www.portalfiscal.inf.br/nfe"
   Const VER_APLIC = "STANDIN_NFE_4.00"

   Function Executa(vMsg As XmlElement) As String
      Estado.Atualiza()
      If vMsg.NamespaceURI <> NFE Then Throw New Exception("Rejeição: Usar somente o namespace padrão da NF-e")
      Select Case vMsg.LocalName
         Case "enviNFe" : Return Autorizacao(vMsg)
         Case "consReciNFe" : Return RetAutorizacao(vMsg)
         Case "consSitNFe" : Return Consulta(vMsg)
         Case "envEvento" : Return RecepcaoEvento(vMsg)
         Case "inutNFe" : Return Inutiliza(vMsg)
         Case "distDFeInt" : Return Distribuicao(vMsg)
      End Select
      Throw New Exception("Rejeição: Falha no schema XML – inexiste a tag raiz esperada para a mensagem: " & vMsg.LocalName)
   End Function

   Private ReadOnly Property E As Estado
      Get
         Return Estado.Atual
      End Get
   End Property

   ' ---- Autorização (enviNFe) and its receipt (consReciNFe) ----

   Private Function Autorizacao(vMsg As XmlElement) As String
      Dim vNFes = Filhos(vMsg, "NFe")
      Dim vDh = Agora()
      Dim vPrim = If(vNFes.Count > 0, Filho(vNFes(0), "infNFe"), Nothing)
      Dim vUF = Txt(vPrim, "ide", "cUF")
      Dim vX = Raiz("retEnviNFe", vMsg.GetAttribute("versao")) & T("tpAmb", Txt(vPrim, "ide", "tpAmb")) & T("verAplic", VER_APLIC)
      If vNFes.Count = 0 OrElse vNFes.Count > 50 Then
         Return vX & Stat("225|Rejeição: Falha no Schema XML do lote de NFe") & T("cUF", vUF) & T("dhRecbto", vDh) & "</retEnviNFe>"
      End If
      Dim vProts = vNFes.Select(Function(n) Autoriza(n, vDh)).ToList()
      ' With indSinc 1 this stub processes and answers every note in the batch, up to 50, whereas
      ' SEFAZ rejects a synchronous batch that holds more than one NF-e.
      If Txt(vMsg, "indSinc") = "1" Then
         Estado.Grava()
         Return vX & Stat("104|Lote processado") & T("cUF", vUF) & T("dhRecbto", vDh) & String.Join("", vProts) & "</retEnviNFe>"
      End If
      Dim vRec As New Recibo With {.nRec = E.NovoRecibo(vUF), .cUF = vUF, .tpAmb = Txt(vPrim, "ide", "tpAmb"), .dhRecbto = vDh, .Protocolos = vProts}
      E.Recibos.Add(vRec)
      Estado.Grava()
      Return vX & Stat("103|Lote recebido com sucesso") & T("cUF", vUF) & T("dhRecbto", vDh) & "<infRec>" & T("nRec", vRec.nRec) & T("tMed", "1") & "</infRec></retEnviNFe>"
   End Function

   ' One note of a batch: checked, and kept when authorised. Returns its protNFe.
   Private Function Autoriza(vNFe As XmlElement, vDh As String) As String
      Dim vInf = Filho(vNFe, "infNFe")
      Dim vId = If(vInf Is Nothing, "", vInf.GetAttribute("Id"))
      Dim vChave = If(vId.StartsWith("NFe"), vId.Substring(3), vId)
      Dim vDig = ""
      Dim vErro = ""
      If vInf Is Nothing Then
         vErro = "225|Rejeição: Falha no Schema XML da NFe"
      ElseIf Not vId.StartsWith("NFe") Then
         vErro = "227|Rejeição: Erro na Chave de Acesso - Campo Id – falta a literal NFe"
      Else
         vErro = Assinatura(vInf, vDig)
         If vErro = "" Then vErro = Chave(vChave, vInf)
      End If
      Dim vCNPJ = Txt(vInf, "emit", "CNPJ"), vMod = Txt(vInf, "ide", "mod")
      Dim vSerie = CInt(Num(Txt(vInf, "ide", "serie"))), vNum = Num(Txt(vInf, "ide", "nNF"))
      If vErro = "" Then
         Dim vMesma = E.Notas.Find(Function(n) n.CNPJ = vCNPJ AndAlso n.Modelo = vMod AndAlso n.Serie = vSerie AndAlso n.Numero = vNum)
         If vMesma IsNot Nothing AndAlso vMesma.Chave = vChave Then
            vErro = "204|Rejeição: Duplicidade de NF-e [nProt:" & vMesma.nProt & "]"
         ElseIf vMesma IsNot Nothing Then
            vErro = "539|Rejeição: Duplicidade de NF-e, com diferença na Chave de Acesso [chNFe:" & vMesma.Chave & "][nProt:" & vMesma.nProt & "]"
         ElseIf E.Inutilizacoes.Exists(Function(i) i.CNPJ = vCNPJ AndAlso i.Modelo = vMod AndAlso i.Serie = vSerie AndAlso vNum >= i.Inicio AndAlso vNum <= i.Fim) Then
            vErro = "206|Rejeição: NF-e já está inutilizada na Base de dados da SEFAZ"
         End If
      End If
      Dim vProt = If(vErro = "", E.NovoProtocolo(Txt(vInf, "ide", "cUF")), "")
      Dim vXml = "<protNFe versao=""" & If(vInf Is Nothing, "4.00", vInf.GetAttribute("versao")) & """><infProt" & If(vProt = "", "", " Id=""ID" & vProt & """") & ">" &
                 T("tpAmb", Txt(vInf, "ide", "tpAmb")) & T("verAplic", VER_APLIC) & T("chNFe", vChave) & T("dhRecbto", vDh) &
                 If(vProt = "", "", T("nProt", vProt)) & If(vDig = "", "", T("digVal", vDig)) &
                 Stat(If(vErro = "", "100|Autorizado o uso da NF-e", vErro)) & "</infProt></protNFe>"
      If vProt <> "" Then
         Dim vNota As New Nota With {.Chave = vChave, .CNPJ = vCNPJ, .Dest = Txt(vInf, "dest", "CNPJ"), .Modelo = vMod, .Serie = vSerie,
                                     .Numero = vNum, .nProt = vProt, .XmlNFe = vNFe.OuterXml, .XmlProt = vXml}
         E.Notas.Add(vNota)
         ' The recipient finds the note's summary by DF-e distribution.
         E.NovoDocumento(vNota.Dest, "resNFe_v1.01.xsd",
                         Raiz("resNFe", "1.01") & T("chNFe", vChave) & T("CNPJ", vCNPJ) & T("xNome", Txt(vInf, "emit", "xNome")) & T("IE", Txt(vInf, "emit", "IE")) &
                         T("dhEmi", Txt(vInf, "ide", "dhEmi")) & T("tpNF", Txt(vInf, "ide", "tpNF")) & T("vNF", Txt(vInf, "total", "ICMSTot", "vNF")) &
                         T("digVal", vDig) & T("dhRecbto", vDh) & T("nProt", vProt) & T("cSitNFe", "1") & "</resNFe>")
      End If
      Return vXml
   End Function

   Private Function RetAutorizacao(vMsg As XmlElement) As String
      Dim vNRec = Txt(vMsg, "nRec")
      Dim vRec = E.Recibos.Find(Function(r) r.nRec = vNRec)
      Dim vX = Raiz("retConsReciNFe", vMsg.GetAttribute("versao")) & T("tpAmb", Txt(vMsg, "tpAmb")) & T("verAplic", VER_APLIC) & T("nRec", vNRec)
      If vRec Is Nothing Then
         Return vX & Stat("106|Lote não localizado") & T("cUF", Left(vNRec, 2)) & T("dhRecbto", Agora()) & "</retConsReciNFe>"
      End If
      ' A receipt here is always answered as a finished batch with its protocols, so a client
      ' never sees the "lote em processamento" answer that SEFAZ gives while a batch is still
      ' being processed.
      Return vX & Stat("104|Lote processado") & T("cUF", vRec.cUF) & T("dhRecbto", vRec.dhRecbto) & String.Join("", vRec.Protocolos) & "</retConsReciNFe>"
   End Function

   ' ---- Consulta protocolo (consSitNFe) ----

   Private Function Consulta(vMsg As XmlElement) As String
      Dim vChave = Txt(vMsg, "chNFe")
      Dim vX = Raiz("retConsSitNFe", vMsg.GetAttribute("versao")) & T("tpAmb", Txt(vMsg, "tpAmb")) & T("verAplic", VER_APLIC)
      Dim vResto = T("cUF", Left(vChave, 2)) & T("dhRecbto", Agora()) & T("chNFe", vChave)
      Dim vNota = E.AchaNota(vChave)
      If Not ChaveValida(vChave) Then Return vX & Stat("236|Rejeição: Chave de Acesso com dígito verificador inválido") & vResto & "</retConsSitNFe>"
      If vNota Is Nothing Then Return vX & Stat("217|Rejeição: NF-e não consta na base de dados da SEFAZ") & vResto & "</retConsSitNFe>"
      Return vX & Stat(If(vNota.Cancelada, "101|Cancelamento de NF-e homologado", "100|Autorizado o uso da NF-e")) & vResto &
             vNota.XmlProt & String.Join("", vNota.Eventos.Select(AddressOf ProcEvento)) & "</retConsSitNFe>"
   End Function

   ' ---- Recepção de eventos (envEvento) ----

   Private Function RecepcaoEvento(vMsg As XmlElement) As String
      Dim vEventos = Filhos(vMsg, "evento")
      Dim vDh = Agora()
      Dim vPrim = If(vEventos.Count > 0, Filho(vEventos(0), "infEvento"), Nothing)
      Dim vX = Raiz("retEnvEvento", vMsg.GetAttribute("versao")) & T("idLote", Txt(vMsg, "idLote")) & T("tpAmb", Txt(vPrim, "tpAmb")) & T("verAplic", VER_APLIC) & T("cOrgao", Txt(vPrim, "cOrgao"))
      If vEventos.Count = 0 OrElse vEventos.Count > 20 Then Return vX & Stat("215|Rejeição: Falha no schema XML") & "</retEnvEvento>"
      Dim vRets = vEventos.Select(Function(ev) RegistraEvento(ev, vDh)).ToList()
      Estado.Grava()
      Return vX & Stat("128|Lote de Evento Processado") & String.Join("", vRets) & "</retEnvEvento>"
   End Function

   ' One event: checked against the note and its earlier events, and kept when registered. Returns its retEvento.
   Private Function RegistraEvento(vEv As XmlElement, vDh As String) As String
      Dim vInf = Filho(vEv, "infEvento")
      Dim vTipo = Txt(vInf, "tpEvento"), vChave = Txt(vInf, "chNFe"), vAutor = Txt(vInf, "CNPJ")
      Dim vSeq = CInt(Num(Txt(vInf, "nSeqEvento")))
      Dim vNota = E.AchaNota(vChave)
      Dim vDesc = DescEvento(vTipo)
      Dim vDig = ""
      Dim vErro = If(vInf Is Nothing, "215|Rejeição: Falha no schema XML", Assinatura(vInf, vDig))
      If vErro = "" AndAlso vInf.GetAttribute("Id") <> "ID" & vTipo & vChave & vSeq.ToString("00") Then
         vErro = "572|Rejeição: Erro Atributo ID do evento não corresponde a concatenação dos campos (""ID"" + tpEvento + chNFe + nSeqEvento)"
      End If
      If vErro = "" AndAlso vDesc = "" Then vErro = "491|Rejeição: O tpEvento informado inválido"
      If vErro = "" AndAlso Not ChaveValida(vChave) Then vErro = "236|Rejeição: Chave de Acesso com dígito verificador inválido"
      If vErro = "" AndAlso vNota Is Nothing Then vErro = "494|Rejeição: Chave de Acesso inexistente"
      ' The emitter's events (11xxxx) come from the emitter; the manifest (21xxxx) from the recipient.
      If vErro = "" AndAlso vTipo.StartsWith("1") AndAlso vAutor <> vNota.CNPJ Then vErro = "574|Rejeição: O autor do evento diverge do emissor da NF-e"
      If vErro = "" AndAlso vTipo.StartsWith("2") AndAlso vAutor <> vNota.Dest Then vErro = "575|Rejeição: O autor do evento diverge do destinatário da NF-e"
      If vErro = "" Then
         Dim vUlt = vNota.Eventos.Where(Function(x) x.Tipo = vTipo).Select(Function(x) x.Seq).DefaultIfEmpty(0).Max()
         If vSeq <= vUlt Then
            vErro = "573|Rejeição: Duplicidade de Evento"
         ElseIf vSeq > vUlt + 1 Then
            vErro = "594|Rejeição: O número de sequencia do evento informado é maior que o permitido"
         End If
      End If
      If vErro = "" AndAlso vNota.Cancelada Then vErro = If(vTipo = "110111", "420|Rejeição: Cancelamento para NF-e já cancelada", "580|Rejeição: O evento exige uma NF-e autorizada")
      ' A cancellation is accepted at any time after authorisation, whereas SEFAZ rejects a
      ' cancellation sent after the legal deadline.
      If vErro = "" AndAlso vTipo = "110111" AndAlso Txt(vInf, "detEvento", "nProt") <> vNota.nProt Then
         vErro = "222|Rejeição: Protocolo de Autorização de Uso difere do cadastrado"
      End If

      Dim vProt = If(vErro = "", E.NovoProtocolo(Left(vChave, 2)), "")
      Dim vRet = "<retEvento versao=""1.00""><infEvento" & If(vProt = "", "", " Id=""ID" & vProt & """") & ">" &
                 T("tpAmb", Txt(vInf, "tpAmb")) & T("verAplic", VER_APLIC) & T("cOrgao", Txt(vInf, "cOrgao")) &
                 Stat(If(vErro = "", "135|Evento registrado e vinculado a NF-e", vErro)) & T("chNFe", vChave) & T("tpEvento", vTipo) &
                 T("xEvento", vDesc) & T("nSeqEvento", vSeq.ToString()) &
                 If(vNota IsNot Nothing AndAlso vNota.Dest <> "" AndAlso vTipo.StartsWith("1"), T("CNPJDest", vNota.Dest), "") &
                 T("dhRegEvento", vDh) & If(vProt = "", "", T("nProt", vProt)) & "</infEvento></retEvento>"
      If vProt <> "" Then
         Dim vEvento As New Evento With {.Tipo = vTipo, .Seq = vSeq, .nProt = vProt, .XmlEvento = vEv.OuterXml, .XmlRet = vRet}
         vNota.Eventos.Add(vEvento)
         If vTipo = "110111" Then vNota.Cancelada = True
         ' By DF-e distribution the recipient gets the emitter's events, and the whole note once it
         ' has taken notice of the operation or confirmed it.
         If vTipo.StartsWith("1") Then E.NovoDocumento(vNota.Dest, "procEventoNFe_v1.00.xsd", ProcEvento(vEvento))
         If vTipo = "210200" Or vTipo = "210210" Then E.NovoDocumento(vNota.Dest, "procNFe_v4.00.xsd", ProcNFe(vNota))
      End If
      Return vRet
   End Function

   Private Function DescEvento(vTipo As String) As String
      Select Case vTipo
         Case "110110" : Return "Carta de Correção"
         Case "110111" : Return "Cancelamento"
         Case "210200" : Return "Confirmação da Operação"
         Case "210210" : Return "Ciência da Operação"
         Case "210220" : Return "Desconhecimento da Operação"
         Case "210240" : Return "Operação não Realizada"
      End Select
      Return ""
   End Function

   ' ---- Inutilização (inutNFe) ----

   Private Function Inutiliza(vMsg As XmlElement) As String
      Dim vInf = Filho(vMsg, "infInut")
      Dim vCNPJ = Txt(vInf, "CNPJ"), vMod = Txt(vInf, "mod"), vSerie = CInt(Num(Txt(vInf, "serie")))
      Dim vIni = Num(Txt(vInf, "nNFIni")), vFim = Num(Txt(vInf, "nNFFin"))
      Dim vDig = ""
      Dim vErro = If(vInf Is Nothing, "215|Rejeição: Falha no schema XML", Assinatura(vInf, vDig))
      If vErro = "" AndAlso vIni > vFim Then vErro = "224|Rejeição: A faixa inicial é maior que a faixa final"
      If vErro = "" AndAlso E.Notas.Exists(Function(n) n.CNPJ = vCNPJ AndAlso n.Modelo = vMod AndAlso n.Serie = vSerie AndAlso n.Numero >= vIni AndAlso n.Numero <= vFim) Then
         vErro = "241|Rejeição: Um número da faixa já foi utilizado"
      End If
      If vErro = "" AndAlso E.Inutilizacoes.Exists(Function(i) i.CNPJ = vCNPJ AndAlso i.Modelo = vMod AndAlso i.Serie = vSerie AndAlso vIni <= i.Fim AndAlso vFim >= i.Inicio) Then
         vErro = "256|Rejeição: Uma NF-e da faixa já está inutilizada na Base de dados da SEFAZ"
      End If
      Dim vProt = ""
      If vErro = "" Then
         vProt = E.NovoProtocolo(Txt(vInf, "cUF"))
         E.Inutilizacoes.Add(New Inutilizacao With {.CNPJ = vCNPJ, .Modelo = vMod, .Serie = vSerie, .Ano = Txt(vInf, "ano"), .Inicio = vIni, .Fim = vFim, .nProt = vProt})
         Estado.Grava()
      End If
      Return Raiz("retInutNFe", vMsg.GetAttribute("versao")) & "<infInut" & If(vProt = "", "", " Id=""ID" & vProt & """") & ">" &
             T("tpAmb", Txt(vInf, "tpAmb")) & T("verAplic", VER_APLIC) & Stat(If(vErro = "", "102|Inutilização de número homologado", vErro)) &
             T("cUF", Txt(vInf, "cUF")) & T("ano", Txt(vInf, "ano")) & T("CNPJ", vCNPJ) & T("mod", vMod) & T("serie", Txt(vInf, "serie")) &
             T("nNFIni", Txt(vInf, "nNFIni")) & T("nNFFin", Txt(vInf, "nNFFin")) & T("dhRecbto", Agora()) & If(vProt = "", "", T("nProt", vProt)) &
             "</infInut></retInutNFe>"
   End Function

   ' ---- Distribuição DF-e (distDFeInt) ----

   Private Function Distribuicao(vMsg As XmlElement) As String
      Dim vCNPJ = Txt(vMsg, "CNPJ")
      Dim vMeus = E.Documentos.Where(Function(d) d.CNPJ = vCNPJ).ToList()
      Dim vMax As Long = If(vMeus.Count = 0, 0, vMeus.Max(Function(d) d.NSU))
      Dim vUlt As Long = vMax
      Dim vDocs As New List(Of DocDFe)
      Dim vErro = ""
      Dim vDist = Filho(vMsg, "distNSU"), vCons = Filho(vMsg, "consNSU"), vConsCh = Filho(vMsg, "consChNFe")
      If vDist IsNot Nothing Then
         Dim vDe = Num(Txt(vDist, "ultNSU"))
         If vDe > vMax Then vErro = "589|Rejeição: Número do NSU informado superior ao maior NSU da base de dados da SEFAZ"
         vDocs = vMeus.Where(Function(d) d.NSU > vDe).OrderBy(Function(d) d.NSU).Take(50).ToList()
         If vDocs.Count > 0 Then vUlt = vDocs.Last().NSU
      ElseIf vCons IsNot Nothing Then
         Dim vNSU = Num(Txt(vCons, "NSU"))
         vDocs = vMeus.Where(Function(d) d.NSU = vNSU).ToList()
      ElseIf vConsCh IsNot Nothing Then
         Dim vNota = E.AchaNota(Txt(vConsCh, "chNFe"))
         If vNota Is Nothing Then
            vErro = "217|Rejeição: NF-e não consta na base de dados da SEFAZ"
         ElseIf vNota.Dest <> vCNPJ AndAlso vNota.CNPJ <> vCNPJ Then
            vErro = "634|Rejeição: Destinatário da NF-e não tem o mesmo CNPJ raiz do solicitante do download"
         ElseIf vNota.Cancelada Then
            vErro = "653|Rejeição: NF-e Cancelada, arquivo indisponível para download"
         Else
            vDocs.Add(New DocDFe With {.NSU = 0, .CNPJ = vCNPJ, .Schema = "procNFe_v4.00.xsd", .Xml = ProcNFe(vNota)})
         End If
      Else
         vErro = "215|Rejeição: Falha no schema XML"
      End If
      ' This stub answers every distribution request in full, whereas SEFAZ rejects requests it
      ' judges too frequent with a "consumo indevido" rejection.
      If vErro = "" AndAlso vDocs.Count = 0 Then vErro = "137|Nenhum documento localizado"
      Dim vLote = String.Join("", vDocs.Select(Function(d) "<docZip NSU=""" & d.NSU.ToString("000000000000000") & """ schema=""" & d.Schema & """>" & Gzip(d.Xml) & "</docZip>"))
      Return Raiz("retDistDFeInt", vMsg.GetAttribute("versao")) & T("tpAmb", Txt(vMsg, "tpAmb")) & T("verAplic", VER_APLIC) &
             Stat(If(vErro = "", "138|Documento localizado", vErro)) & T("dhResp", Agora()) &
             T("ultNSU", vUlt.ToString("000000000000000")) & T("maxNSU", vMax.ToString("000000000000000")) &
             If(vLote = "", "", "<loteDistDFeInt>" & vLote & "</loteDistDFeInt>") & "</retDistDFeInt>"
   End Function

   ' ---- XML pieces ----

   Private Function ProcNFe(vNota As Nota) As String
      Return Raiz("nfeProc", "4.00") & vNota.XmlNFe & vNota.XmlProt & "</nfeProc>"
   End Function

   Private Function ProcEvento(vEv As Evento) As String
      Return Raiz("procEventoNFe", "1.00") & vEv.XmlEvento & vEv.XmlRet & "</procEventoNFe>"
   End Function

   Private Function Gzip(vXml As String) As String
      Using vMem As New IO.MemoryStream
         Using vZip As New GZipStream(vMem, CompressionLevel.Optimal, True)
            Dim vBytes = Encoding.UTF8.GetBytes(vXml)
            vZip.Write(vBytes, 0, vBytes.Length)
         End Using
         Return Convert.ToBase64String(vMem.ToArray())
      End Using
   End Function

   Private Function Raiz(vNome As String, vVersao As String) As String
      Return "<" & vNome & " xmlns=""" & NFE & """ versao=""" & vVersao & """>"
   End Function

   Private Function T(vNome As String, vValor As String) As String
      Return "<" & vNome & ">" & Esc(vValor) & "</" & vNome & ">"
   End Function

   ' "cStat|xMotivo" as its two elements.
   Private Function Stat(vCodMotivo As String) As String
      Dim vPartes = vCodMotivo.Split("|"c, 2)
      Return T("cStat", vPartes(0)) & T("xMotivo", vPartes(1))
   End Function

   Private Function Agora() As String
      Return DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz")
   End Function

   Private Function Num(vTexto As String) As Long
      Dim v As Long
      Long.TryParse(vTexto, v)
      Return v
   End Function

   Private Function Left(vTexto As String, n As Integer) As String
      Return If(vTexto.Length > n, vTexto.Substring(0, n), vTexto)
   End Function
End Module
