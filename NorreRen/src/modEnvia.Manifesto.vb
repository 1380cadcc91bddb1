' Builds, signs, validates and transmits a recipient manifestation event for one electronic
' invoice access key, then archives the registered result. The event type number chooses an event
' code and description. Per-company settings are read through gFunPegaRegistro using the shared
' gnSeqEmp, and the event XML is written under a Temporario folder. The file is read back, signed
' on infEvento with the company certificate, wrapped in an envEvento batch, checked against an XSD
' and sent to NFeRecepcaoEvento4_AN. The reply's status codes set the Boolean result and vMsgErro,
' and Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text

Partial Public Class modEnvia

    ''' <summary>
    ''' Returns True only when the reply's second cStat is one of the accepted codes, and vMsgErro
    ''' is always passed through gFunMsgErro before returning; any exit that does not set the result
    ''' leaves the Boolean default, False.
    ''' </summary>
    Public Function gFunTransmiteManifesto(ByVal vChaveAcesso As String, _
                                                   ByVal vTipoEvento As Integer, _
                                                   ByVal xJust As String, _
                                                   ByVal vcUF As String, _
                                                   ByVal vCNPJ As String, _
                                                   ByVal vVerPro As String, _
                                                   ByRef vMsgErro As String, _
                                                   Optional ByVal vSeqEmp As Integer = 1, _
                                                   Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean
        Dim vSigla As String = ""
        Dim vDescricao As String = ""
        ' The sequence number stays 1 in this method, so the Id, the file names and nSeqEvento all
        ' carry "01" or "1".
        Dim vNSeqEvento As Integer = 1

        ' Maps the caller's type 1 to 4 to an event code and its description; any other value
        ' leaves both empty, so the Id and tpEvento get no event code.
        If vTipoEvento = 1 Then
            vSigla = "210200"
            vDescricao = "Confirmacao da Operacao"
        ElseIf vTipoEvento = 2 Then
            vSigla = "210210"
            vDescricao = "Ciencia da Operacao"
        ElseIf vTipoEvento = 3 Then
            vSigla = "210220"
            vDescricao = "Desconhecimento da Operacao"
        ElseIf vTipoEvento = 4 Then
            vSigla = "210240"
            vDescricao = "Operacao nao Realizada"
        End If

        ' A nonzero store number overrides the company number; for example, vSeqEmp 1 and
        ' vSeqEmp_loja 3 give gnSeqEmp 3, which the later Path and cert lookups then use.
        If vSeqEmp_loja = 0 Then gnSeqEmp = vSeqEmp Else gnSeqEmp = vSeqEmp_loja

        mnVersao = gFunPegaRegistro("Versao", "2.00", 1)
        mnTipAmb = gFunPegaRegistro("TipAmb", "2", 1)
        mnUF = gFunPegaRegistro("UF", "", 1)
        ' Environment "2" asks the user to confirm before anything is written; answering No ends
        ' with False and a cancellation message.
        If mnTipAmb = "2" Then
            If Not MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFe e mude para ambiente de produção, deseja continuar ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                gFunTransmiteManifesto = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If

        ' Version "4.00" allows a single protocol flag, while other versions OR three flags
        ' together so the connection can negotiate any of them.
        If mnVersao = "4.00" Then
            ServicePointManager.SecurityProtocol = CType(3072, SecurityProtocolType)
        Else
            ServicePointManager.SecurityProtocol = CType(3072 Or 768 Or 192, System.Net.SecurityProtocolType)
        End If

        Dim vURL_RecepcaoEvento As String = gFunProcuraService(mnTipAmb, gFunPegaRegistro("UF", "SP", 1), mnVersao, "RecepcaoEvento")
        ' Environment 1 reads the production endpoint setting and every other value reads the
        ' homologation one, each with a built-in default.
        If mnTipAmb = 1 Then
            gURL_RecepcaoEvento = gFunPegaRegistro("RecepcaoEvento_AN", "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", 1)
        Else
            gURL_RecepcaoEvento = gFunPegaRegistro("RecepcaoEvento_AN_Hom", "https://hom.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", 1)
        End If

        Dim vDirectoryPath As String = My.Application.Info.DirectoryPath

        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim vXML As String = ""
        Dim vCarta_Correcao As String = ""
        Dim vSchemaXML As String = ""

        ' Creates the base, Temporario and Autorizados folders up front, because the writer, the
        ' batch file and the final archive all assume they exist.
        If Not Directory.Exists(vPath) Then
            My.Computer.FileSystem.CreateDirectory(vPath)
        End If
        If Not Directory.Exists(vPath & "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(vPath & "\Temporario")
        End If
        If Not Directory.Exists(vPath & "\Autorizados") Then
            My.Computer.FileSystem.CreateDirectory(vPath & "\Autorizados")
        End If

        'Configuracoes do XML
        Dim xmlSettings As New System.Xml.XmlWriterSettings()
        xmlSettings.Encoding = Encoding.UTF8
        xmlSettings.Indent = True
        xmlSettings.IndentChars = "  "
        ' The declaration is omitted because the signed event is later embedded inside envEvento,
        ' where a second declaration would not be valid.
        xmlSettings.OmitXmlDeclaration = True

        ' For example, a key K gives the temporary event file name K & "01-env-cce.xml".
        vXML = Trim(vChaveAcesso) & Format(vNSeqEvento, "00") & "-env-cce.xml"

        ' The event time is set five minutes before the local clock; 14:30 becomes 14:25, written
        ' with the local UTC offset.
        Dim dhEvento As DateTime = DateAdd(DateInterval.Minute, -5, Now)

        ' The incoming vcUF is replaced, so cOrgao always carries this fixed value whatever the
        ' caller passed.
        vcUF = "91"
        Dim xmlw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(vPath & "\Temporario\" & vXML, xmlSettings)
        xmlw.WriteStartElement("evento", "http://www.portalfiscal.inf.br/nfe")
        xmlw.WriteAttributeString("versao", "1.00")

        ' <infEvento
        xmlw.WriteStartElement("infEvento")
        ' Id is "ID" plus event code, key and two-digit sequence; type 2 with key K gives
        ' "ID210210" & K & "01", and this is the element the signature references.
        xmlw.WriteAttributeString("Id", "ID" & vSigla & vChaveAcesso & Format(vNSeqEvento, "00"))
        ' <cOrgao>
        xmlw.WriteStartElement("cOrgao")
        xmlw.WriteString(vcUF)
        xmlw.WriteEndElement()                                                      ' </cOrgao>
        ' <tpAmb>2</tpAmb>
        xmlw.WriteStartElement("tpAmb")
        xmlw.WriteString(mnTipAmb)
        xmlw.WriteEndElement()                                                      ' </tpAmb>
        ' <CNPJ>99999999999999</CNPJ>
        xmlw.WriteStartElement("CNPJ")
        xmlw.WriteString(vCNPJ)
        xmlw.WriteEndElement()                                                      ' </CNPJ>
        ' <chNFe>
        xmlw.WriteStartElement("chNFe")
        xmlw.WriteString(vChaveAcesso)
        xmlw.WriteEndElement()                                                      ' </chNFe>
        ' <dhEvento>2019-04-16T23:41:40-03:00</dhEvento>
        xmlw.WriteStartElement("dhEvento")
        xmlw.WriteString(Format(dhEvento, "yyyy-MM-ddTHH:mm:sszzz")) '2019-04-18T11:49:25-03:00
        xmlw.WriteEndElement()                                                      ' </dhEvento>
        ' <tpEvento>
        xmlw.WriteStartElement("tpEvento")
        xmlw.WriteString(gFunRetHTML(vSigla))
        xmlw.WriteEndElement()                                                      ' </tpEvento>
        ' <nSeqEvento>1</nSeqEvento>
        xmlw.WriteStartElement("nSeqEvento")
        xmlw.WriteString(Trim(vNSeqEvento))
        xmlw.WriteEndElement()                                                      ' </nSeqEvento>
        ' <verEvento>1.00</verEvento>
        xmlw.WriteStartElement("verEvento")
        xmlw.WriteString(Trim("1.00"))
        xmlw.WriteEndElement()                                                      ' </verEvento>
        ' <detEvento versao="1.00">
        xmlw.WriteStartElement("detEvento")
        xmlw.WriteAttributeString("versao", "1.00")
        ' <descEvento>
        xmlw.WriteStartElement("descEvento")
        xmlw.WriteString(vDescricao)
        xmlw.WriteEndElement()                                                      ' </descEvento>

        ' Only type 4 carries a justification, which is escaped through gFunRetHTML like the event
        ' code.
        If vTipoEvento = 4 Then
            xmlw.WriteStartElement("xJust")
            xmlw.WriteString(gFunRetHTML(xJust))
            xmlw.WriteEndElement()
        End If

        xmlw.WriteEndElement()                                                      ' </detEvento>
        xmlw.WriteEndElement()                                                      ' </infEvento>
        ' Closes the root evento element; Flush and Close must finish before the file is reopened
        ' for reading.
        xmlw.WriteEndElement()
        xmlw.Flush()
        xmlw.Close()

        'Abrir o XML Gerado
        Dim streamreader As StreamReader

        ' The generated file is read back as a string, because the signer takes XML text rather
        ' than the writer.
        streamreader = File.OpenText(vPath & "\Temporario\" & vXML)
        Dim vRetorno As String = streamreader.ReadToEnd
        streamreader.Close()

        ''Assinatura XML----------------
        Dim pCertificado As New X509Certificate2
        Dim AD As New AssinaXML.AssinaturaDigital
        Dim Cert As New AssinaXML.Certificado
        Dim vCertificado As String = ""
        Dim vMsg As String = ""

        vCertificado = gFunPegaRegistro("cert", "", gnSeqEmp)
        pCertificado = Cert.BuscaNroSerie(vCertificado, vMsg)

        ' A non-empty message from the certificate lookup clears the stored serial for this
        ' company and ends with False before anything is signed.
        If vMsg <> "" Then
            gFunGravaRegistro("cert", "", gnSeqEmp)
            gFunTransmiteManifesto = False
            vMsgErro = "Erro na assinatura eletronica: " + vMsg
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        Dim vErro As Integer = Nothing


        'Assina o arquivo XML 
        vErro = AD.Assinar(vRetorno, "infEvento", pCertificado, "")

        Dim sw As StreamWriter
        ' On success the signed XML overwrites the temporary event file, and a second file wraps
        ' it in envEvento with an idLote built from the current time to the second (14 digits).
        If vErro = 0 Then
            Dim vxID As String = Trim(Format(Now(), "yyyyMMddHHmmss"))
            vCarta_Correcao = Trim(vChaveAcesso) & Format(vNSeqEvento, "00") & "-env-cce-lote.xml"
            sw = File.CreateText(vPath & "\Temporario\" & vXML)
            sw.Write(AD.XMLStringAssinado)
            sw.Close()

            sw = File.CreateText(vPath & "\Temporario\" & vCarta_Correcao)
            sw.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
            sw.Write("<envEvento xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
            sw.Write("<idLote>" & vxID & "</idLote>")
            sw.Write(AD.XMLStringAssinado)
            sw.Write("</envEvento>")
            sw.Close()
        Else
            gFunTransmiteManifesto = False
            vMsgErro = "Erro na assinatura eletronica: " & vErro
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        'Validação do XML -----------
        vSchemaXML = "schemas\Evento_ManifestaDest_PL\envConfRecebto_v1.00.xsd"

        ' The batch file, not the bare event, is validated against the schema under the
        ' application folder; msErroStrCen supplies the failure detail.
        If Not mFunValidaXML(vPath & "\Temporario\" & vCarta_Correcao _
                             , vDirectoryPath & "\" & vSchemaXML) Then
            gFunTransmiteManifesto = False
            vMsgErro = "Erro na validação do XML (" & vSchemaXML & "): " & msErroStrCen
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(vPath & "\Temporario\" & vCarta_Correcao)

        ' The same certificate used for signing is attached as the client certificate of the web
        ' service call.
        Dim vWS As New NFeRecepcaoEvento4_AN
        vWS.ClientCertificates.Add(pCertificado)
        Dim nfeCabecMsg As String = String.Empty


        Dim Result As String
        Try

            ' oXML is late-bound, so GetElementsByTagName and Item are resolved at run time; a
            ' missing element makes Item return Nothing and the InnerText access throws into the
            ' Catch below.
            Dim oXML As Object = New Object
            oXML = vWS.nfeRecepcaoEventoNF(xmlDoc.DocumentElement)

            Dim xStatusLote As String = oXML.GetElementsByTagName("cStat").Item(0).InnerText
            Dim xMotivoLote As String = oXML.GetElementsByTagName("xMotivo").Item(0).InnerText
            ' The first cStat is the batch status; only 128 goes on, and Item(1) then reads the
            ' status of the event inside retEvento.
            If xStatusLote = "128" Then
                Result = oXML.InnerXml
                xStatusLote = oXML.GetElementsByTagName("cStat").Item(1).InnerText
                xMotivoLote = oXML.GetElementsByTagName("xMotivo").Item(1).InnerText
                ' For these three event statuses the result is True and the event is archived; 573
                ' also returns True but writes no file, and any other code returns False.
                If xStatusLote = "128" Or xStatusLote = "135" Or xStatusLote = "136" Then
                    Dim xNumeroProtocolo As String = oXML.GetElementsByTagName("nProt").Item(0).InnerText
                    Dim xDataHoraAutorizacao As String = Format(DateValue(oXML.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "yyyyMMdd") & " " & Format(TimeValue(oXML.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "hh:mm.ss")
                    gFunTransmiteManifesto = True

                    vMsgErro = xStatusLote & "-" & xMotivoLote
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                    Result = oXML.InnerXml

                    'monta nome do arquivo
                    Dim vXmlFinal As String = Trim(vChaveAcesso) & Format(vNSeqEvento, "00") & "-procCCeNFe.xml"

                    ' Keeps only the retEvento fragment of the reply, to be paired with the evento
                    ' fragment taken from the sent batch.
                    Result = gFunPegaXML(Result, "retEvento")

                    'salvação XML Autorizados
                    streamreader = File.OpenText(vPath & "\Temporario\" & vCarta_Correcao)
                    Dim vEnvioCartaCorrecao As String = streamreader.ReadToEnd
                    streamreader.Close()
                    vEnvioCartaCorrecao = gFunPegaXML(vEnvioCartaCorrecao, "evento")

                    ' Writes the archive as procEventoNFe holding the sent event followed by the
                    ' reply, named key & "01-procCCeNFe.xml" under Autorizados.
                    sw = File.CreateText(vPath & "\Autorizados\" & vXmlFinal)
                    sw.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                    sw.Write("<procEventoNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                    sw.Write(vEnvioCartaCorrecao)
                    sw.Write(Result)
                    sw.Write("</procEventoNFe>")
                    sw.Close()
                    Exit Function

                ElseIf xStatusLote = "573" Then
                    gFunTransmiteManifesto = True
                    vMsgErro = xStatusLote & "-" & xMotivoLote
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                Else
                    gFunTransmiteManifesto = False
                    vMsgErro = xStatusLote & "-" & xMotivoLote
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            Else
                ' A batch status other than 128 returns False with that code and reason.
                gFunTransmiteManifesto = False
                vMsgErro = xStatusLote & "-" & xMotivoLote
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            End If
        Catch ex As Exception
            gFunTransmiteManifesto = False
            vMsgErro = "Envio Retorno : " + ex.Message
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
        End Try
    End Function

End Class
