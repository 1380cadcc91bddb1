' Builds, signs, validates and sends a correction-letter (CCe) event for an electronic invoice,
' then records the tax service's answer. gFunTransmiteCCe reads its settings through
' gFunPegaRegistro and opens gDbSys from the credentials passed in. It then reads the event row
' joined to its invoice, company and state, and writes an unsigned evento XML into the Temporario
' folder. That event is signed, wrapped in an envEvento lot, checked against a schema and posted
' through a web-service proxy chosen by version and UF. The function returns True only when the
' event is registered, reports its outcome in vMsgErro through gFunMsgErro, and closes gDbSys
' before every return once the event query has run.
Option Compare Text

Imports System.Security.Cryptography

Partial Public Class modEnvia

    '-------------------------------------------------------------------------------------------------
    Public Function gFunTransmiteCCe(vServer As String, vDataBase As String, vLogin As String, vSenha As String, _
                                      vSeqReg As Integer, vVerPro As String _
                                      , ByRef vMsgErro As String, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean

        ' A store number, when given, replaces the company number in the shared gnSeqEmp, so the
        ' Path and cert settings read later come from that store; for example vSeqEmp=1 with
        ' vSeqEmp_loja=3 gives gnSeqEmp=3.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        ' These three settings fall back to "2.00", "2" and an empty UF, and are read with key set
        ' 1 rather than gnSeqEmp, unlike Path and cert below.
        mnVersao = gFunPegaRegistro("Versao", "2.00", 1)

        mnTipAmb = gFunPegaRegistro("TipAmb", "2", 1)
        mnUF = gFunPegaRegistro("UF", "", 1)

        If mnTipAmb = "2" Then
            ' The empty Yes branch just continues, while No returns False before any folder, file
            ' or database work is done.
            If MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFe e mude para ambiente de produção, deseja continuar ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Else
                gFunTransmiteCCe = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If

        ' ServicePointManager is process-wide, so this choice also applies to every other HTTPS
        ' call in the process; "4.00" allows TLS 1.2 alone, while any other version allows TLS
        ' 1.0, 1.1 and 1.2.
        If mnVersao = "4.00" Then
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        Else
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
        End If

        ' The default URL is looked up with UF defaulting to "SP" here, whereas mnUF defaults to
        ' empty; a stored "RecepcaoEvento" setting overrides it, and the result is kept in the
        ' shared gURL_RecepcaoEvento.
        Dim sURL = gFunProcuraService(mnTipAmb, gFunPegaRegistro("UF", "SP", 1), mnVersao, "RecepcaoEvento")
        gURL_RecepcaoEvento = gFunPegaRegistro("RecepcaoEvento", sURL, 1)

        Dim sAppPath As String = My.Application.Info.DirectoryPath
        ' Temporario is created below when missing, but the Autorizados subfolder written after a
        ' successful send is not created in this function and must already exist.
        Dim sPathDefault As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)

        Dim sNomeArq As String = ""
        Dim sNomeArqSchema As String = ""
        Dim sCodIBGE As String = ""

        If Not System.IO.Directory.Exists(sPathDefault) Then
            My.Computer.FileSystem.CreateDirectory(sPathDefault)
        End If

        If Not System.IO.Directory.Exists(sPathDefault + "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(sPathDefault + "\Temporario")
        End If

        'Abre conexão com o banco de dados.
        gsUserId = vLogin
        ' These shared globals are what gSubAbreDatabase uses to open gDbSys, so they must be set
        ' before that call.
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        gSubAbreDatabase()

        Dim oRs As SqlClient.SqlDataReader = Nothing
        Dim sSql As String = ""

        Dim oCert As New X509Certificates.X509Certificate2()
        Dim sCertVal As String = ""

        Dim sChaveAcesso As String = ""
        Dim nSeqEvento As Integer = 0

        Dim sLote As String = ""
        Dim sNomeArqLote As String = ""

        sSql = ""
        ' The two queries differ only in the company join: SysEmpresa by A.SeqEmp without a store,
        ' SysEmpresa_loja by A.CodLoj with one. Both yield ChaveAcesso, DocCGC for the CNPJ
        ' element and CodIBGE for cOrgao and the 3.10 header; the LEFT JOINs leave ChaveAcesso
        ' empty when the invoice is missing, which is checked below.
        If vSeqEmp_loja = 0 Then
            sSql += "SELECT "
            sSql += "   Eve.*, "
            sSql += "   A.ChaveAcesso, "
            sSql += "   B.DocCGC, "
            sSql += "   C.CodIBGE "
            sSql += "FROM "
            sSql += "   StMovNotaVdaEvento Eve "
            sSql += "   LEFT JOIN StMovNotaVda A "
            sSql += "     ON A.SeqReg = Eve.SeqRegNFe "
            sSql += "   LEFT JOIN SysEmpresa B "
            sSql += "     ON B.SeqReg = A.SeqEmp "
            sSql += "   LEFT JOIN SysEstado C "
            sSql += "      ON C.UF = B.EndUFE "
            sSql += "WHERE "
            sSql += "   Eve.SeqReg = " & Trim(vSeqReg) & " "
        Else
            sSql += "SELECT "
            sSql += "   Eve.*, "
            sSql += "   A.ChaveAcesso, "
            sSql += "   B.DocCGC, "
            sSql += "   C.CodIBGE "
            sSql += "FROM "
            sSql += "   StMovNotaVdaEvento Eve "
            sSql += "   LEFT JOIN StMovNotaVda A "
            sSql += "     ON A.SeqReg = Eve.SeqRegNFe "
            sSql += "   LEFT JOIN SysEmpresa_loja B "
            sSql += "     ON B.CodLoj = A.CodLoj "
            sSql += "   LEFT JOIN SysEstado C "
            sSql += "      ON C.UF = B.EndUFE "
            sSql += "WHERE "
            sSql += "   Eve.SeqReg = " & Trim(vSeqReg) & " "
        End If

        ' If the query cannot be opened, the function returns False without setting vMsgErro.
        If gSubOpenDynaset(gDbSys, sSql, oRs) Then

            ' Only the first row is used, since the filter is the event's SeqReg.
            If Not oRs.Read Then
                oRs.Close()
                gDbSys.Close()
                gFunTransmiteCCe = False
                vMsgErro = "CCe não existente"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            Else
                If gFunMostra(oRs, "ChaveAcesso", "") = "" Then
                    gFunTransmiteCCe = False
                    vMsgErro = "Nota Fiscal sem chave de acesso"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    oRs.Close()
                    gDbSys.Close()
                    Exit Function
                End If
            End If

            sChaveAcesso = gFunMostra(oRs, "ChaveAcesso", "")

            nSeqEvento = gFunMostra(oRs, "nSeqEvento", 0)

            ' The name joins the key, a two-digit sequence and a suffix, so sequence 1 gives
            ' "<key>01-env-cce.xml"; the signed event later overwrites this same file.
            sNomeArq = Trim(sChaveAcesso) + Format(nSeqEvento, "00") + "-env-cce.xml"
            sCodIBGE = gFunMostra(oRs, "CodIBGE", "")

            Dim oSettings As New System.Xml.XmlWriterSettings()
            oSettings.Encoding = System.Text.Encoding.UTF8
            oSettings.Indent = True
            oSettings.IndentChars = "  "
            oSettings.OmitXmlDeclaration = True
            ' The XML declaration is omitted because this event is later copied into the lot,
            ' which writes its own declaration first.
            Dim oXMLw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sPathDefault + "\Temporario\" + sNomeArq, oSettings)

            oXMLw.WriteStartElement("evento", "http://www.portalfiscal.inf.br/nfe")
            oXMLw.WriteAttributeString("versao", "1.00")

            oXMLw.WriteStartElement("infEvento")

            ' The Id is "ID" + tpEvento + access key + two-digit sequence, so sequence 3 ends in
            ' "03"; nSeqEvento itself is written unpadded further down.
            oXMLw.WriteAttributeString("Id", "ID" + gFunMostra(oRs, "tpEvento", "") + sChaveAcesso + Format(nSeqEvento, "00"))

            oXMLw.WriteStartElement("cOrgao")
            oXMLw.WriteString(sCodIBGE)
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("tpAmb")
            oXMLw.WriteString(mnTipAmb)
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("CNPJ")
            oXMLw.WriteString(gFunMostra(oRs, "DocCGC", ""))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("chNFe")
            oXMLw.WriteString(sChaveAcesso)
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("dhEvento")
            ' When the column gives nothing, gFunMostra returns Now(); the format yields local
            ' time with its offset, such as "...T14:05:09-03:00".
            Dim dDh As DateTime = gFunMostra(oRs, "dhEvento", Now())
            oXMLw.WriteString(Format(dDh, "yyyy-MM-ddTHH:mm:sszzz"))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("tpEvento")
            ' tpEvento, xCorrecao and xCondUso pass through gFunRetHTML before writing, while
            ' descEvento, CNPJ and cOrgao are written as read.
            oXMLw.WriteString(gFunRetHTML(gFunMostra(oRs, "tpEvento", "")))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("nSeqEvento")
            oXMLw.WriteString(Trim(nSeqEvento))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("verEvento")
            oXMLw.WriteString(Trim("1.00"))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("detEvento")
            oXMLw.WriteAttributeString("versao", "1.00")

            oXMLw.WriteStartElement("descEvento")
            oXMLw.WriteString(gFunMostra(oRs, "descEvento", ""))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("xCorrecao")
            oXMLw.WriteString(gFunRetHTML(gFunMostra(oRs, "xCorrecao", "")))
            oXMLw.WriteEndElement()

            oXMLw.WriteStartElement("xCondUso")
            oXMLw.WriteString(gFunRetHTML(gFunMostra(oRs, "xCondUso", "")))
            oXMLw.WriteEndElement()

            ' These three closes end detEvento, infEvento and the evento root, in that order.
            oXMLw.WriteEndElement()

            oXMLw.WriteEndElement()

            oXMLw.WriteEndElement()

            oXMLw.Flush()
            oXMLw.Close()

            oRs.Close()

            ' The file is read back as a string because Assinar works on XML text.
            Dim oArqTxt As System.IO.StreamReader = System.IO.File.OpenText(sPathDefault + "\Temporario\" + sNomeArq)
            Dim sXML As String = oArqTxt.ReadToEnd()
            oArqTxt.Close()

            Dim oAD As AssinaXML.AssinaturaDigital = New AssinaXML.AssinaturaDigital
            Dim oCertifM As New AssinaXML.Certificado
            Dim Cnpj = ""

            Cnpj = gFunPegaRegistro("cert", "", gnSeqEmp)

            ' Any non-empty text returned in sCertVal counts as a certificate error; the stored
            ' "cert" setting for gnSeqEmp is then blanked and the function returns False.
            oCert = oCertifM.BuscaNroSerie(Cnpj, sCertVal)                          'PEGA CERTIFICADO

            If sCertVal <> "" Then                                                       'Critica certificado
                gFunGravaRegistro("cert", "", gnSeqEmp)
                gDbSys.Close()
                gFunTransmiteCCe = False
                vMsgErro = "Erro na assinatura eletronica: " & sCertVal
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            ' Assinar signs the infEvento element; 0 is success, and any other code is placed in
            ' the error message.
            Dim nRet As Integer = oAD.Assinar(sXML, "infEvento", _
                                             oCert, "")

            If nRet = 0 Then

                ' The lot id is the current time to the second, giving 14 digits in the form
                ' yyyyMMddHHmmss.
                sLote = Trim(Format(Now(), "yyyyMMddHHmmss"))
                sNomeArqLote = Trim(sChaveAcesso) + Format(nSeqEvento, "00") + "-env-cce-lote.xml"

                Dim oArqTxtLote As System.IO.StreamWriter
                ' The unsigned event file is overwritten with the signed XML under the same name.
                oArqTxtLote = System.IO.File.CreateText(sPathDefault + "\Temporario" + "\" + sNomeArq)
                oArqTxtLote.Write(oAD.XMLStringAssinado)
                oArqTxtLote.Close()

                Dim oArqTxt2 As System.IO.StreamWriter
                oArqTxt2 = System.IO.File.CreateText(sPathDefault + "\Temporario" + "\" + sNomeArqLote)

                ' The lot is built as plain text: declaration, envEvento root with the portal
                ' namespace, idLote, then the signed event, so it is schema-checked only
                ' afterwards.
                oArqTxt2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                oArqTxt2.Write("<envEvento xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                oArqTxt2.Write("<idLote>" & sLote & "</idLote>")
                oArqTxt2.Write(oAD.XMLStringAssinado)
                oArqTxt2.Write("</envEvento>")
                oArqTxt2.Close()
            Else
                gDbSys.Close()
                gFunTransmiteCCe = False
                vMsgErro = "Erro na assinatura eletronica: " & Trim(nRet)
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            'Validacao com o Schema na pasta Schema
            sNomeArqSchema = "schemas\CCe_v1.00a\envCCe_v1.00.xsd"
            ' The lot file is validated against a schema under the application folder, and on
            ' failure msErroStrCen is appended to the message.
            If Not mFunValidaXML(sPathDefault + "\Temporario" + "\" + sNomeArqLote, sAppPath + "\" + sNomeArqSchema) Then
                gDbSys.Close()
                gFunTransmiteCCe = False
                vMsgErro = "Erro na validação do XML (" & sNomeArqSchema & "): " + msErroStrCen
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            Dim oXmlConteudo As System.Xml.XmlDocument = New System.Xml.XmlDocument()
            oXmlConteudo.Load(sPathDefault + "\Temporario\" + sNomeArqLote)

            ' The proxy is held as Object and called late-bound: "4.00" with UF "SVAN" uses
            ' NFeRecepcaoEvento4_SVAN2 and nfeRecepcaoEvento, other "4.00" uses NFeRecepcaoEvento4
            ' and nfeRecepcaoEvento4, and any other version uses RecepcaoEvento.
            Dim sRet As Object
            If mnVersao = "4.00" Then
                If mnUF = "SVAN" Then
                    sRet = New NFeRecepcaoEvento4_SVAN2
                Else
                    sRet = New NFeRecepcaoEvento4
                End If
            Else
                sRet = New RecepcaoEvento
            End If

            'Add do ceritificado ao objeto
            sRet.ClientCertificates.Add(oCert)

            'Configura o cabeçalho da cmsg caso seja versao 3.10
            If mnVersao = "3.10" Then
                ' Only version "3.10" gets a header, with cUF taken from CodIBGE; the default
                ' "2.00" and "4.00" send none.
                Dim oCabec As New nfeCabecMsg

                oCabec.cUF = sCodIBGE
                oCabec.versaoDados = "1.00"

                sRet.nfeCabecMsgValue = oCabec

            End If


            'Envia o arquivo via HTTP aplicando o certificado digital.
            Dim sResposta As String = String.Empty

            Try
                Dim oRetorno As Object = New Object

                ' Each proxy receives the lot's root element, not a string.
                If mnVersao = "4.00" Then
                    If mnUF = "SVAN" Then
                        oRetorno = sRet.nfeRecepcaoEvento(oXmlConteudo.DocumentElement)
                    Else
                        oRetorno = sRet.nfeRecepcaoEvento4(oXmlConteudo.DocumentElement)
                    End If
                Else
                    oRetorno = sRet.nfeRecepcaoEvento(oXmlConteudo.DocumentElement)
                End If

                ' Item(0) holds the lot-level status and reason.
                Dim sStatus As String = oRetorno.GetElementsByTagName("cStat").Item(0).InnerText
                Dim sMotivo As String = oRetorno.GetElementsByTagName("xMotivo").Item(0).InnerText

                If sStatus = "128" Then 'Lote de Evento Processado
                    Dim sRetInner As String = oRetorno.InnerXml

                    ' Item(1) is the first cStat and xMotivo inside the returned event, which
                    ' overwrite the lot values; a lot at 128 with an event at 135 stores and
                    ' reports "135".
                    sStatus = oRetorno.GetElementsByTagName("cStat").Item(1).InnerText
                    sMotivo = oRetorno.GetElementsByTagName("xMotivo").Item(1).InnerText

                    sSql = ""
                    sSql += "UPDATE "
                    sSql += "   StMovNotaVdaEvento "
                    sSql += "SET "
                    ' The event-level status and reason are saved before branching, so rejected
                    ' events also keep their cStat and xMotivo.
                    sSql += "   cStat   = '" & gFunTrataAspa(sStatus) & "', "
                    sSql += "   xMotivo = '" & gFunTrataAspa(sMotivo) & "' "
                    sSql += "WHERE "
                    sSql += "   SeqReg = " & Trim(vSeqReg) & " "

                    If Not gSubExecutaSQL(gDbSys, sSql, True) Then
                        gDbSys.Close()
                        gFunTransmiteCCe = False
                        vMsgErro = "Erro ao gravar o Status"
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If

                    ' Event-level codes 128, 135 and 136 are handled as registered: the protocol
                    ' and registration time are stored and FlaOK is set to 1.
                    If sStatus = "128" Or sStatus = "135" Or sStatus = "136" Then
                        Dim sProt As String = oRetorno.GetElementsByTagName("nProt").Item(0).InnerText
                        ' The date and time parts of dhRegEvento are parsed separately and rebuilt
                        ' as "yyyyMMdd HH:mm:ss" for the SQL text.
                        Dim sDhRegEvento As String = Format(DateValue(oRetorno.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "yyyyMMdd") + " " + _
                                     Format(TimeValue(oRetorno.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "HH:mm:ss")

                        '>>> Evento registrado e vinculado a NF-e 
                        sSql = ""
                        sSql += "UPDATE "
                        sSql += "   StMovNotaVdaEvento "
                        sSql += "SET "
                        sSql += "   nProt       = '" & gFunTrataAspa(sProt) & "', "
                        sSql += "   dhRegEvento = '" & sDhRegEvento & "', "
                        sSql += "   FlaOK       = 1 "
                        sSql += "WHERE "
                        sSql += "   SeqReg = " & Trim(vSeqReg) & " "

                        If Not gSubExecutaSQL(gDbSys, sSql, True) Then
                            gDbSys.Close()
                            gFunTransmiteCCe = False
                            vMsgErro = "Erro ao gravar o Status"
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If

                        ' The result is True from this point even if the file writing or
                        ' validation below fails to pass the schema, unless an exception reaches
                        ' the Catch.
                        gFunTransmiteCCe = True
                        vMsgErro = sStatus + "-" + sMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                        sRetInner = oRetorno.InnerXml
                        sNomeArq = Trim(sChaveAcesso) + Format(nSeqEvento, "00") + "-procCCeNFe.xml"

                        ' gFunPegaXML cuts the retEvento part out of the response, and then the
                        ' evento part out of the lot file; both are wrapped in procEventoNFe and
                        ' saved to Autorizados as "<key><seq>-procCCeNFe.xml".
                        sRetInner = gFunPegaXML(sRetInner, "retEvento")

                        oArqTxt = System.IO.File.OpenText(sPathDefault + "\Temporario\" + sNomeArqLote)
                        Dim sXMLEvento As String = oArqTxt.ReadToEnd()
                        oArqTxt.Close()

                        sXMLEvento = gFunPegaXML(sXMLEvento, "evento")

                        Dim oArqTxt2 As System.IO.StreamWriter
                        oArqTxt2 = System.IO.File.CreateText(sPathDefault + "\Autorizados\" + sNomeArq)
                        oArqTxt2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                        oArqTxt2.Write("<procEventoNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                        oArqTxt2.Write(sXMLEvento)
                        oArqTxt2.Write(sRetInner)
                        oArqTxt2.Write("</procEventoNFe>")
                        oArqTxt2.Close()

                        ' The saved file is handed to mSubGravaXMLNFEvento before schema
                        ' validation, so a schema failure here only shows a message box.
                        mSubGravaXMLNFEvento(vSeqReg, sPathDefault + "\Autorizados\" + sNomeArq)

                        sNomeArqSchema = "schemas\CCe_v1.00a\procCCeNFe_v1.00.xsd"
                        If Not mFunValidaXML(sPathDefault + "\Autorizados\" + sNomeArq, sAppPath + "\" + sNomeArqSchema) Then
                            MsgBox("Erro na validação do XML (" & sNomeArqSchema & "): " & msErroStrCen)
                        End If

                        gDbSys.Close()
                        Exit Function
                    ElseIf sStatus = "573" Then
                        sSql = ""
                        sSql += "UPDATE "
                        sSql += "   StMovNotaVdaEvento "
                        sSql += "SET "
                        sSql += "   FlaOK   = 1 "
                        sSql += "WHERE "
                        sSql += "   SeqReg = " & Trim(vSeqReg) & " "

                        If Not gSubExecutaSQL(gDbSys, sSql, True) Then
                            gDbSys.Close()
                            gFunTransmiteCCe = False
                            vMsgErro = "Erro ao gravar o Status"
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If

                        gDbSys.Close()
                        gFunTransmiteCCe = False
                        vMsgErro = sStatus + "-" + sMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    Else
                        gDbSys.Close()
                        gFunTransmiteCCe = False
                        vMsgErro = sStatus + "-" + sMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If
                Else
                    ' A lot-level status other than 128 returns False before the status UPDATE, so
                    ' the stored cStat and xMotivo stay unchanged.
                    gDbSys.Close()
                    gFunTransmiteCCe = False
                    vMsgErro = sStatus + "-" + sMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            Catch ex As Exception
                ' Any exception in sending or parsing lands here, including a missing cStat or
                ' xMotivo node, because XmlNodeList.Item returns Nothing and InnerText then fails.
                gDbSys.Close()
                gFunTransmiteCCe = False
                vMsgErro = "Envio Retorno : " & ex.Message
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End Try
        Else
            ' When the event query cannot be opened, the function returns False without setting
            ' vMsgErro and without closing gDbSys.
            gFunTransmiteCCe = False
            Exit Function
        End If

    End Function

End Class
