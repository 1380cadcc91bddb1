' Cancels an already authorized NF-e by building a cancellation event (tpEvento 110111), signing
' it with the company certificate, wrapping it in an envEvento batch, validating it against the
' XSD and sending it to the event reception web service. Settings come from gFunPegaRegistro and
' are kept in module-level fields (gnSeqEmp, mnVersao, mnTipAmb, mnUF) that later steps read. The
' database globals must be set before gSubAbreDatabase opens gDbSys. The cancellation row in
' StMovNotaVdaEvento is created or refreshed first, then read back joined with the note, the
' company and the state, and the response updates that same row. Option Compare Text makes every
' string "=" here case-insensitive, so for example "svan" also matches "SVAN".
Option Compare Text

Imports NorreRen.modDB
Imports NorreRen.modGL
Imports System.Xml
Imports System.IO

Partial Public Class modEnvia

    ''' <summary>
    ''' vSeqReg is the StMovNotaVda key of the note. vMotivoErro is the justification, stored as
    ''' xCorrecao and sent as xJust. vMsgErro always comes back formatted by gFunMsgErro. The result
    ''' is True only when the event's cStat is 128, 135, 136 or 155.
    ''' </summary>
    Function gFunCancelaNFeEve(ByVal vServer As String, _
                          ByVal vDataBase As String, _
                          ByVal vLogin As String, _
                          ByVal vSenha As String, _
                          ByVal vSeqReg As Integer, _
                          ByVal vMotivoErro As String, _
                          ByVal vVerPro As String, _
                          ByRef vMsgErro As String, _
                          Optional ByVal vSeqEmp As Integer = 1, _
                          Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean

        Dim vRetorno As Boolean
        Dim oAD As XmlDocument

        ' A nonzero vSeqEmp_loja replaces vSeqEmp as gnSeqEmp. It also switches the company join
        ' below to SysEmpresa_loja.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If
        ' Version, environment and UF are read with 1 as the last argument, while Path and cert
        ' further down use gnSeqEmp.
        mnVersao = gFunPegaRegistro("Versao", "2.00", 1)
        mnTipAmb = gFunPegaRegistro("TipAmb", "2", 1)
        mnUF = gFunPegaRegistro("UF", "", 1)
        ' Environment "2" asks for confirmation first. Declining leaves vRetorno at its default
        ' False and returns before any database or file work.
        If mnTipAmb = "2" Then
            If MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFe e mude para ambiente de produção, deseja continuar ?", vbYesNo) <> vbYes Then
                vRetorno = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If
        ' ServicePointManager.SecurityProtocol is process-wide. Version 4.00 restricts every later
        ' HTTPS call to TLS 1.2, while other versions allow TLS 1.0 to 1.2.
        If mnVersao = "4.00" Then
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Else
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
        End If
        Dim sPathAplicacao As String = My.Application.Info.DirectoryPath
        Dim sPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim nomeArquivo As String = ""
        Dim xmlSchemaCanc As String = ""
        Dim arquivoResultado As String
        Dim vSeqRegEvento As Integer = 0
        Dim vcUF As String = ""

        'Verifica se o diretorio base existe
        If Directory.Exists(sPath) = False Then
            My.Computer.FileSystem.CreateDirectory(sPath)
        End If

        If Directory.Exists(sPath & "\Temporario") = False Then
            My.Computer.FileSystem.CreateDirectory(sPath & "\Temporario")
        End If

        ' gSubAbreDatabase opens gDbSys from these four globals, so they must be assigned before
        ' it is called.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase
        gSubAbreDatabase()

        Dim rsDados As SqlClient.SqlDataReader = Nothing
        Dim sSQL As String = ""
        Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate2 = New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim msgCert As String = ""
        Dim chaveNFe As String = ""
        Dim nSeqEventoCanc As Integer = 0
        Dim idLote As String = ""
        Dim arquivoRet As String = ""
        Dim vnProt As String = ""
        Dim tipoEvpMsg As String = "1"

        ' A series of 900 or more gives tipoEvpMsg "3" whatever tpEmis holds. Otherwise tpEmis "6"
        ' gives "6", and anything else keeps "1". Example: CodSerie 1 with tpEmis 6 gives "6", and
        ' CodSerie 900 gives "3".
        sSQL = "SELECT tpEmis, CodSerie FROM StMovNotaVda WHERE SeqReg = " & Str(vSeqReg) & " "
        If gSubOpenDynaset(gDbSys, sSQL, rsDados) = True Then
            If rsDados.Read Then
                If (Val(gFunMostra(rsDados, "CodSerie", "")) >= 900) Then
                    tipoEvpMsg = "3"
                Else
                    If gFunMostra(rsDados, "tpEmis", "") = "6" Then
                        tipoEvpMsg = "6"
                    End If
                End If
            End If
            rsDados.Close()
        End If

        ' The default URL comes from gFunProcuraService for the environment, UF and version. A
        ' registry entry, when present, overrides it: RecepcaoEvento for type "1", and
        ' RecepcaoEvento_SCAN for the contingency types.
        Dim vURL_Autoriza As String
        vURL_Autoriza = gFunProcuraService(mnTipAmb, gFunPegaRegistro("UF", "SP", 1),
                                           mnVersao, "RecepcaoEvento")
        Dim vURL_Autoriza_SCAN As String
        vURL_Autoriza_SCAN = gFunProcuraService(mnTipAmb, "SCAN",
                                                mnVersao, "RecepcaoEvento_SCAN")
        If tipoEvpMsg = "1" Then
            gURL_RecepcaoEvento = gFunPegaRegistro("RecepcaoEvento", vURL_Autoriza, 1)
        ElseIf tipoEvpMsg = "3" Or tipoEvpMsg = "6" Or tipoEvpMsg = "7" Then
            gURL_RecepcaoEvento = gFunPegaRegistro("RecepcaoEvento_SCAN", vURL_Autoriza, 1)
        End If

        ' Upsert of the single cancellation row. With no row, one is inserted with nSeqEvento =
        ' highest existing nSeqEvento of the note + 1 (events 1 and 2 present gives 3) and
        ' dhEvento 10 seconds before the server clock. With a row whose cStat is '577' or '579',
        ' dhEvento and the justification are refreshed. Otherwise only the justification changes.
        sSQL = ""
        sSQL = sSQL & "IF NOT EXISTS (SELECT * FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Str(vSeqReg) & " AND  descEvento = 'Cancelamento')  "
        sSQL = sSQL & "   INSERT INTO StMovNotaVdaEvento (SeqRegNFe, nSeqEvento, dhEvento, xCorrecao, descEvento, tpEvento)  "
        sSQL = sSQL & "   SELECT "
        sSQL = sSQL & "      " & Str(vSeqReg) & ", "
        sSQL = sSQL & "      COALESCE((SELECT MAX(Y.nSeqEvento) FROM StMovNotaVdaEvento Y WHERE Y.SeqRegNFe = " & Str(vSeqReg) & "),0)+1, "
        sSQL = sSQL & "      dateadd(ss,-10,GETDATE()), "
        sSQL = sSQL & "      '" & gFunTrataAspa(vMotivoErro) & "', "
        sSQL = sSQL & "      'Cancelamento', "
        sSQL = sSQL & "      '110111' "
        sSQL = sSQL & "ELSE "
        sSQL = sSQL & "   IF (SELECT cStat FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Str(vSeqReg) & " AND  descEvento = 'Cancelamento') = '577' OR "
        sSQL = sSQL & "      (SELECT cStat FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Str(vSeqReg) & " AND  descEvento = 'Cancelamento') = '579' "
        sSQL = sSQL & "      UPDATE "
        sSQL = sSQL & "         StMovNotaVdaEvento "
        sSQL = sSQL & "      SET "
        sSQL = sSQL & "         dhEvento = dateadd(ss,-10,GETDATE()), "
        sSQL = sSQL & "         xCorrecao = '" & gFunTrataAspa(vMotivoErro) & "' "
        sSQL = sSQL & "      WHERE "
        sSQL = sSQL & "         SeqRegNFe = " & Str(vSeqReg) & " AND  "
        sSQL = sSQL & "         descEvento = 'Cancelamento' "
        sSQL = sSQL & "   ELSE "
        sSQL = sSQL & "      UPDATE "
        sSQL = sSQL & "         StMovNotaVdaEvento "
        sSQL = sSQL & "      SET "
        sSQL = sSQL & "         xCorrecao = '" & gFunTrataAspa(vMotivoErro) & "' "
        sSQL = sSQL & "      WHERE "
        sSQL = sSQL & "         SeqRegNFe = " & Str(vSeqReg) & " AND  "
        sSQL = sSQL & "         descEvento = 'Cancelamento' "
        gSubExecutaSQL(gDbSys, sSQL, True)

        ' vSeqRegEvento stays 0 when no row is found, so the next query reads nothing and the
        ' function reports "Cancelamento não existente".
        sSQL = "SELECT SeqReg FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Str(vSeqReg) & " AND  descEvento = 'Cancelamento'"
        If gSubOpenDynaset(gDbSys, sSQL, rsDados) = True Then
            If rsDados.Read Then
                vSeqRegEvento = gFunMostra(rsDados, "SeqReg", 0)
            End If
            rsDados.Close()
        End If

        ' DocCGC supplies the CNPJ and CodIBGE supplies cOrgao and the 3.10 header cUF. In the
        ' store branch, the company row is picked by CodLoj = gnSeqEmp, not by the note's SeqEmp.
        sSQL = ""
        sSQL = sSQL & "SELECT "
        sSQL = sSQL & "   Eve.*, "
        sSQL = sSQL & "   A.ChaveAcesso, "
        sSQL = sSQL & "   A.vnProt, "
        sSQL = sSQL & "   B.DocCGC, "
        sSQL = sSQL & "   C.CodIBGE "
        sSQL = sSQL & "FROM "
        sSQL = sSQL & "   StMovNotaVdaEvento Eve "
        sSQL = sSQL & "   LEFT JOIN StMovNotaVda A "
        sSQL = sSQL & "     ON A.SeqReg = Eve.SeqRegNFe "
        If vSeqEmp_loja = 0 Then
            sSQL = sSQL & "   LEFT JOIN SysEmpresa B "
            sSQL = sSQL & "     ON B.SeqReg = A.SeqEmp "
        Else
            sSQL = sSQL & "   LEFT JOIN SysEmpresa_loja B "
            sSQL = sSQL & "     ON B.CodLoj = " & Str(gnSeqEmp) & " "
        End If
        sSQL = sSQL & "   LEFT JOIN SysEstado C "
        sSQL = sSQL & "      ON C.UF = B.EndUFE "
        sSQL = sSQL & "WHERE "
        sSQL = sSQL & "   Eve.SeqReg = " & Trim(vSeqRegEvento) & " "
        If gSubOpenDynaset(gDbSys, sSQL, rsDados) = True Then
            If Not rsDados.Read Then
                rsDados.Close()
                gDbSys.Close()
                vRetorno = False
                vMsgErro = "Cancelamento não existente"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            Else
                ' Without an access key no event Id or chNFe can be built, so the function stops
                ' and closes the connection.
                If gFunMostra(rsDados, "ChaveAcesso", "") = "" Then
                    vRetorno = False
                    vMsgErro = "Nota Fiscal sem chave de acesso"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    rsDados.Close()
                    gDbSys.Close()
                    Exit Function
                End If
                chaveNFe = gFunMostra(rsDados, "ChaveAcesso", "")
                ' The sequence sent is always 1, whatever nSeqEvento the row holds. It appears as
                ' "01" in the file name and the Id, and as "1" in nSeqEvento.
                nSeqEventoCanc = 1
                nomeArquivo = Trim(chaveNFe) & Format(nSeqEventoCanc, "00") & "-evtCancNFe.xml"
                vcUF = gFunMostra(rsDados, "CodIBGE", "")
                vnProt = gFunMostra(rsDados, "vnProt", "")
                ' The XML declaration is omitted because this signed text is later embedded inside
                ' envEvento and procEventoNFe, which write their own declaration.
                Dim sw As New XmlWriterSettings()
                sw.Encoding = System.Text.Encoding.UTF8
                sw.Indent = True
                sw.IndentChars = ("  ")
                sw.OmitXmlDeclaration = True
                ' The event file is created (or overwritten) in Temporario, named
                ' <key>01-evtCancNFe.xml.
                Dim writer As XmlWriter = XmlWriter.Create(sPath & "\Temporario\" & nomeArquivo, sw)
                writer.WriteStartElement("evento", "http://www.portalfiscal.inf.br/nfe")

                writer.WriteAttributeString("versao", "1.00")
                writer.WriteStartElement("infEvento")
                ' The Id is "ID" + tpEvento + key + "01". With tpEvento 110111 and a 44-character
                ' key, that is 2+6+44+2 = 54 characters.
                writer.WriteAttributeString("Id", "ID" + gFunMostra(rsDados, "tpEvento", "") + chaveNFe + Format(nSeqEventoCanc, "00"))
                writer.WriteStartElement("cOrgao")
                writer.WriteString(vcUF)
                writer.WriteEndElement()
                writer.WriteStartElement("tpAmb")
                writer.WriteString(mnTipAmb)
                writer.WriteEndElement()
                writer.WriteStartElement("CNPJ")
                writer.WriteString(gFunMostra(rsDados, "DocCGC", ""))
                writer.WriteEndElement()
                writer.WriteStartElement("chNFe")
                writer.WriteString(chaveNFe)
                writer.WriteEndElement()
                writer.WriteStartElement("dhEvento")
                ' The row's dhEvento is used, with Now only as fallback. The zzz specifier appends
                ' the local UTC offset, such as -03:00.
                Dim vDtRef As Date = gFunMostra(rsDados, "dhEvento", Now)
                writer.WriteString(Format(vDtRef, "yyyy-MM-ddTHH:mm:sszzz"))
                writer.WriteEndElement()
                writer.WriteStartElement("tpEvento")
                writer.WriteString(gFunRetHTML(gFunMostra(rsDados, "tpEvento", "")))
                writer.WriteEndElement()
                writer.WriteStartElement("nSeqEvento")
                writer.WriteString(Trim(nSeqEventoCanc))
                writer.WriteEndElement()
                writer.WriteStartElement("verEvento")
                writer.WriteString(Trim("1.00"))
                writer.WriteEndElement()
                writer.WriteStartElement("detEvento")
                writer.WriteAttributeString("versao", "1.00")
                writer.WriteStartElement("descEvento")
                writer.WriteString(gFunRetHTML(gFunMostra(rsDados, "descEvento", "")))
                writer.WriteEndElement()
                writer.WriteStartElement("nProt")
                writer.WriteString(gFunRetHTML(vnProt))
                writer.WriteEndElement()
                writer.WriteStartElement("xJust")
                writer.WriteString(gFunRetHTML(gFunMostra(rsDados, "xCorrecao", "")))
                writer.WriteEndElement()
                ' These three closes end detEvento, infEvento and evento, in that order.
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.WriteEndElement()
                writer.Flush()
                writer.Close()
                rsDados.Close()

                ' The whole unsigned file is read back as a string because Assinar works on XML
                ' text.
                Dim objReader As StreamReader = File.OpenText(sPath & "\Temporario\" & nomeArquivo)
                Dim textoArq As String = objReader.ReadToEnd
                objReader.Close()
                'Lê os arquivos e assina os mesmos
                Dim oAsinaNFe As New AssinaXML.AssinaturaDigital
                Dim oCertificado As New AssinaXML.Certificado
                Dim sResultado As Integer
                Dim sCertNroSerie As String = ""
                ' The certificate is located by the serial number saved for gnSeqEmp. If
                ' BuscaNroSerie reports any message, the saved serial is blanked and the function
                ' fails.
                sCertNroSerie = gFunPegaRegistro("cert", "", gnSeqEmp)
                cert = oCertificado.BuscaNroSerie(sCertNroSerie, msgCert)
                If msgCert <> "" Then
                    gFunGravaRegistro("cert", "", gnSeqEmp)
                    gDbSys.Close()
                    vRetorno = False
                    vMsgErro = "Erro na assinatura eletronica: " & msgCert
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
                ' Assinar signs the infEvento element. Zero means success, and any other value is
                ' returned to the caller inside the error text.
                sResultado = oAsinaNFe.Assinar(textoArq, "infEvento", cert, "")
                If sResultado = 0 Then
                    ' idLote is the current time as 14 digits (yyyyMMddHHmmss).
                    idLote = Trim(Format(Now, "yyyyMMddHHmmss"))
                    arquivoRet = Trim(chaveNFe) & Format(nSeqEventoCanc, "00") & "-evtCancNFe-lote.xml"
                    ' The signed XML overwrites the unsigned event file. A second file,
                    ' <key>01-evtCancNFe-lote.xml, wraps the same signed text in envEvento with
                    ' the idLote.
                    Dim wsw1 As StreamWriter = File.CreateText(sPath & "\Temporario\" & nomeArquivo)
                    wsw1.Write(oAsinaNFe.XMLStringAssinado)
                    wsw1.Close()
                    Dim wsw As StreamWriter = File.CreateText(sPath & "\Temporario\" & arquivoRet)
                    wsw.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                    wsw.Write("<envEvento xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                    wsw.Write("<idLote>" & idLote & "</idLote>")
                    wsw.Write(oAsinaNFe.XMLStringAssinado)
                    wsw.Write("</envEvento>")
                    wsw.Close()
                Else
                    gDbSys.Close()
                    vRetorno = False
                    vMsgErro = "Erro na assinatura eletronica: " & Trim(sResultado)
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                ' The schema path is relative to the application folder, not to sPath.
                xmlSchemaCanc = "schemas\Evento_Canc_PL\envEventoCancNFe_v1.00.xsd"

                ' On failure msErroStrCen holds the validator's message. Nothing has been sent
                ' yet, so the event row keeps its current status.
                If mFunValidaXML(sPath & "\Temporario\" & arquivoRet, sPathAplicacao & "\" & xmlSchemaCanc) = False Then
                    gDbSys.Close()
                    vRetorno = False
                    vMsgErro = "Erro na validação do XML (" & xmlSchemaCanc & "): " & msErroStrCen
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                ' The batch file is loaded so that its root element (envEvento) can be passed
                ' directly as the web service argument.
                oAD = New XmlDocument
                oAD.Load(sPath & "\Temporario\" & arquivoRet)

                ' The client is late-bound through Object because the three service classes expose
                ' different method names. Version 4.00 with UF SVAN uses nfeRecepcaoEvento on
                ' NFeRecepcaoEvento4_SVAN2, other 4.00 cases use nfeRecepcaoEvento4, and all other
                ' versions use RecepcaoEvento.
                Dim recepcao As Object
                If mnVersao = "4.00" Then
                    If mnUF = "SVAN" Then
                        recepcao = New NFeRecepcaoEvento4_SVAN2
                    Else
                        recepcao = New NFeRecepcaoEvento4
                    End If
                Else
                    recepcao = New RecepcaoEvento
                End If
                ' The same certificate that signed the event is attached for client authentication
                ' on the HTTPS connection.
                recepcao.ClientCertificates.Add(cert)
                ' Only version 3.10 gets the nfeCabecMsg SOAP header, carrying the state code read
                ' from CodIBGE.
                If mnVersao = "3.10" Then
                    Dim cb As New nfeCabecMsg
                    cb.cUF = vcUF
                    cb.versaoDados = "1.00"
                    recepcao.nfeCabecMsgValue = cb
                End If
                arquivoResultado = String.Empty
                Try
                    Dim resposta As Object = New Object()
                    If mnVersao = "4.00" Then
                        If mnUF = "SVAN" Then
                            resposta = recepcao.nfeRecepcaoEvento(oAD.DocumentElement)
                        Else
                            resposta = recepcao.nfeRecepcaoEvento4(oAD.DocumentElement)
                        End If
                    Else
                        resposta = recepcao.nfeRecepcaoEvento(oAD.DocumentElement)
                    End If

                    'Ler o retorno
                    Dim cStat As String = resposta.GetElementsByTagName("cStat").Item(0).InnerText
                    Dim xMotivo As String = resposta.GetElementsByTagName("xMotivo").Item(0).InnerText

                    ' For a batch cStat of '128', the second cStat and xMotivo pair (index 1)
                    ' holds the event's own result. That pair overwrites the batch values.
                    If cStat = "128" Then
                        Dim resultadoLote As String = resposta.InnerXml

                        cStat = resposta.GetElementsByTagName("cStat").Item(1).InnerText

                        xMotivo = resposta.GetElementsByTagName("xMotivo").Item(1).InnerText

                        'Verifica o Status
                        sSQL = ""
                        ' The event's status is stored whether it was accepted or not, so a later
                        ' call can act on the cStat it finds (see the '577'/'579' test above).
                        sSQL = sSQL & "UPDATE "
                        sSQL = sSQL & "   StMovNotaVdaEvento "
                        sSQL = sSQL & "SET "
                        sSQL = sSQL & "   cStat   = '" & gFunTrataAspa(cStat) & "', "
                        sSQL = sSQL & "   xMotivo = '" & gFunTrataAspa(xMotivo) & "' "
                        sSQL = sSQL & "WHERE "
                        sSQL = sSQL & "   SeqReg = " & Trim(vSeqRegEvento) & " "
                        If gSubExecutaSQL(gDbSys, sSQL, True) = False Then
                            gDbSys.Close()
                            vRetorno = False
                            vMsgErro = "Erro ao gravar o Status"
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If

                        ' Example: event cStat 135 stores the protocol and dhRegEvento, sets FlaOK
                        ' = 1, writes the procEventoNFe file and returns True.
                        If cStat = "128" Or cStat = "135" Or cStat = "136" Or cStat = "155" Then

                            'Verifica o Status
                            Dim xNProt As String = resposta.GetElementsByTagName("nProt").Item(0).InnerText
                            ' The registration time is rebuilt as "yyyyMMdd HH:mm:ss" from
                            ' DateValue and TimeValue of the response text, giving a string SQL
                            ' Server accepts as a datetime literal.
                            Dim dhRegEvento As String = Format(DateValue(resposta.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "yyyyMMdd") & " " & Format(TimeValue(resposta.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "HH:mm:ss")
                            sSQL = ""
                            sSQL = sSQL & "UPDATE "
                            sSQL = sSQL & "   StMovNotaVdaEvento "
                            sSQL = sSQL & "SET "
                            sSQL = sSQL & "   nProt       = '" & gFunTrataAspa(xNProt) & "', "
                            sSQL = sSQL & "   dhRegEvento = '" & dhRegEvento & "', "
                            sSQL = sSQL & "   FlaOK       = 1 "
                            sSQL = sSQL & "WHERE "
                            sSQL = sSQL & "   SeqReg = " & Trim(vSeqRegEvento) & " "
                            If gSubExecutaSQL(gDbSys, sSQL, True) = False Then
                                gDbSys.Close()
                                vRetorno = False
                                vMsgErro = "Erro ao gravar o Status"
                                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                                Exit Function
                            End If

                            vRetorno = True

                            vMsgErro = cStat & "-" & xMotivo
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                            ' The procEventoNFe file combines the evento element taken from the
                            ' batch file with the retEvento element taken from the response. Both
                            ' are cut out by gFunPegaXML.
                            resultadoLote = resposta.InnerXml
                            Dim arquivoCancRet As String = Trim(chaveNFe) & Format(nSeqEventoCanc, "00") & "-procEventoCancNFe.xml"

                            resultadoLote = gFunPegaXML(resultadoLote, "retEvento")

                            objReader = File.OpenText(sPath & "\Temporario\" & arquivoRet)
                            Dim textoArqCanc As String = objReader.ReadToEnd
                            objReader.Close()

                            textoArqCanc = gFunPegaXML(textoArqCanc, "evento")

                            ' The file is written to sPath\Autorizados, named
                            ' <key>01-procEventoCancNFe.xml.
                            Dim sw10 As StreamWriter = File.CreateText(sPath & "\Autorizados\" & arquivoCancRet)
                            sw10.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            sw10.Write("<procEventoNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                            sw10.Write(textoArqCanc)
                            sw10.Write(resultadoLote)
                            sw10.Write("</procEventoNFe>")
                            sw10.Close()

                            ' The stored file path links the authorized XML to the event row.
                            mSubGravaXMLNFEvento(vSeqRegEvento, sPath & "\Autorizados\" & arquivoCancRet)

                            Dim vMsgConsulta As String = ""
                            ' The note's status is re-queried with the same connection and company
                            ' parameters, so the note row reflects the cancellation.
                            gFunConsultaNFE(vServer, vDataBase, vLogin, vSenha, vSeqReg, vVerPro, "1", vMsgConsulta, vSeqEmp, vSeqEmp_loja)

                            ' A schema failure here only shows a message box. The cancellation is
                            ' already registered, so True is still returned.
                            xmlSchemaCanc = "schemas\Evento_Canc_PL\procEventoCancNFe_v1.00.xsd"

                            If mFunValidaXML(sPath & "\Autorizados\" & arquivoCancRet, sPathAplicacao & "\" & xmlSchemaCanc) = False Then
                                MsgBox("Erro na validação do XML (" & xmlSchemaCanc & "): " & msErroStrCen)
                            End If
                            Return vRetorno
                        Else
                            ' cStat '573' marks the event row as done (FlaOK = 1) but still
                            ' returns False, with the code and reason in vMsgErro.
                            If cStat = "573" Then
                                sSQL = ""
                                sSQL = sSQL & "UPDATE "
                                sSQL = sSQL & "   StMovNotaVdaEvento "
                                sSQL = sSQL & "SET "
                                sSQL = sSQL & "   FlaOK   = 1 "
                                sSQL = sSQL & "WHERE "
                                sSQL = sSQL & "   SeqReg = " & Trim(vSeqRegEvento) & " "
                                If gSubExecutaSQL(gDbSys, sSQL, True) = False Then
                                    gDbSys.Close()
                                    vRetorno = False
                                    vMsgErro = "Erro ao gravar o Status"
                                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                                    Exit Function
                                End If

                                gDbSys.Close()
                                vRetorno = False

                                vMsgErro = cStat & "-" & xMotivo
                                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                                Exit Function
                            End If

                            ' Any other event cStat leaves FlaOK unchanged and returns False with
                            ' that code and reason.
                            gDbSys.Close()
                            vRetorno = False

                            vMsgErro = cStat & "-" & xMotivo
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If
                    End If

                    ' A batch cStat other than '128' leads here. No database update is made, and
                    ' the batch code and reason are returned.
                    gDbSys.Close()
                    vRetorno = False

                    vMsgErro = cStat & "-" & xMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                Catch ex As Exception
                    gDbSys.Close()
                    vRetorno = False

                    vMsgErro = "Envio Retorno : " & ex.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                End Try

            End If
        Else
            ' Reached when the event query cannot be opened at all.
            gDbSys.Close()
            vRetorno = False

            vMsgErro = "Erro ao abrir a tabela: "
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
        End If

        ' Every path that reaches here, apart from the accepted branch which returns earlier,
        ' carries False.
        Return vRetorno

    End Function

End Class
