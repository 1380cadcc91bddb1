' Cancels an issued NFC-e with a signed cancellation event, sent to the fiscal event web service.
' gFunCancelaNFCe checks the reason, opens the database from the login values it is given, and
' upserts a 'Cancelamento' row in StMovPedVenda_Evento. It then builds the event XML from that
' row, signs it with the stored certificate, wraps it in an envEvento batch and checks it against
' an XSD. After the web service answers, it writes the status back to the row and, on success,
' saves a procEventoNFe file. Option Compare Text makes every VB string comparison here
' case-insensitive, but not the SQL strings.
Option Compare Text

Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class modEnvia


    ' _______________________________________________________________________________________
    ' 
    ' FUNCTION: gFunCancelaNFCe
    ' ______________________________________________________________________________________
    Public Function gFunCancelaNFCe(vServer As String, vDataBase As String, vLogin As String, vSenha As String, vSeqRegPed As Integer, vMotivoErro As String, vVerPro As String, ByRef vMsgErro As String, Optional vSeqEmp As Integer = 1, Optional vSeqEmp_loja As Integer = 0) As Boolean
        ' Set before anything else because the SysEmpresa join and the certificate lookup both
        ' read gnSeqEmp; vSeqEmp_loja is not read anywhere in this method.
        gnSeqEmp = vSeqEmp
        ' Spaces at the ends do not count, so a 20-character reason padded from 14 real characters
        ' is rejected. This exit happens before any database connection is opened, so nothing
        ' needs closing.
        If Len(Trim(vMotivoErro)) < 15 Then
            gFunCancelaNFCe = False
            vMsgErro = "Motivo de cancelamento tem que ter pelo menos 15 caracteres"
            Exit Function
        End If

        Dim sVersaoArq As String

        ' Gives major.minor.build with zero padding; version 1.2.3 becomes "1.02.003".
        sVersaoArq = Format(My.Application.Info.Version.Major, "0") _
                & "." & Format(My.Application.Info.Version.Minor, "00") _
                & "." & Format(My.Application.Info.Version.Build, "000")

        ' mnVersao and mnTipAmb come from gFunPegaRegistro, with "2.00" and "2" passed as fallback
        ' arguments. mnTipAmb goes as-is into the tpAmb element.
        mnVersao = gFunPegaRegistro("NFCeVersao", "2.00", 1)

        mnTipAmb = gFunPegaRegistro("NFCeTipAmb", "2", 1)

        ' ServicePointManager.SecurityProtocol applies to the whole process, so this choice also
        ' affects other HTTPS calls made later in the same process.
        If mnVersao = "4.00" Then
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Else
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        End If

        Dim sPath As String ' Path do Executavel
        Dim sPth As String ' Path do XML

        sPath = My.Application.Info.DirectoryPath
        ' Temporario under this path holds the unsigned event, the signed event and the batch.
        ' Autorizados under the same path receives the final proc file but is not created here.
        sPth = gFunPegaRegistro("NFCe_Path", "C:\SyroLix", 1)

        Dim sArqXML As String
        Dim sArqSCH As String
        Dim sArqXMLorigem As String

        sArqXML = ""
        sArqSCH = ""
        sArqXMLorigem = ""

        If Not Directory.Exists(sPth) Then My.Computer.FileSystem.CreateDirectory(sPth)
        If Not Directory.Exists(sPth & "\Temporario") Then My.Computer.FileSystem.CreateDirectory(sPth & "\Temporario")

        ' gSubAbreDatabase works from these globals, so they must be assigned before it is called;
        ' gDbSys is the connection every later query and Close uses.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase
        gSubAbreDatabase()
        Dim rs As SqlClient.SqlDataReader

        Dim cSQL As String

        cSQL = ""

        Dim oCert As New X509Certificate2
        Dim s_cert_serialnumber As String

        Dim sArq As String
        Dim nSeqNFe As Integer
        Dim sChaveNFe As String
        Dim sCodMun As String

        Dim sNumLot As String

        Dim sDhEvento As String

        Dim nProt As String

        Dim sArqEec As String

        Dim sVersao As String

        ' Selects the web service URL key: "1" is normal issue, and "3" or "6" are set below from
        ' the series or tpEmis of the order.
        sVersao = "1"

        ' A cancellation row with FlaOK = 1 means an earlier call already finished. The method
        ' then stops before any XML is built or sent.
        cSQL = "SELECT * FROM StMovPedVenda_Evento WHERE SeqRegPed = " & Str(vSeqRegPed) & " AND  descEvento = 'Cancelamento'  "

        If gSubOpenDynaset(gDbSys, cSQL, rs) Then
            If rs.Read Then
                If gFunMostra(rs, "FlaOK", 0) = 1 Then
                    rs.Close()
                    gDbSys.Close()
                    gFunCancelaNFCe = False
                    vMsgErro = "NFCe já foi cancelada"
                    Exit Function
                End If
            End If
            rs.Close()
        End If

        ' A series of 900 or more takes priority over tpEmis "6"; for example series 900 with
        ' tpEmis 6 gives "3".
        cSQL = "SELECT tpEmis, CodSerieNF FROM StMovPedVenda WHERE SeqReg = " & Trim(vSeqRegPed) & " "
        If gSubOpenDynaset(gDbSys, cSQL, rs) Then
            If rs.Read Then
                If Val(gFunMostra(rs, "CodSerieNF", "")) >= 900 Then
                    sVersao = "3"
                ElseIf gFunMostra(rs, "tpEmis", "") = "6" Then
                    sVersao = "6"
                End If
            End If
            rs.Close()
        End If

        ' Both keys use the same fallback URL, so the two routes differ only when the settings
        ' hold different values.
        If sVersao = "1" Then
            gURL_RecepcaoEvento = gFunPegaRegistro("NFCeRecepcaoEvento", "https://homologacao.nfce.fazenda.sp.gov.br/ws/recepcaoevento.asmx", 1)
        ElseIf sVersao = "3" Or sVersao = "6" Or sVersao = "7" Then
            gURL_RecepcaoEvento = gFunPegaRegistro("NFCeRecepcaoEvento_SCAN", "https://homologacao.nfce.fazenda.sp.gov.br/ws/recepcaoevento.asmx", 1)
        End If

        ' One batch does an upsert. With no cancellation row yet, it inserts one with nSeqEvento =
        ' MAX + 1 (1 for the first event), a timestamp ten seconds in the past, the reason and
        ' type 110111. On a retry it updates only the reason, and also resets dhEvento when the
        ' earlier cStat was 577 or 579.
        cSQL = ""
        cSQL = cSQL & "IF NOT EXISTS (SELECT * FROM StMovPedVenda_Evento WHERE SeqRegPed = " & Str(vSeqRegPed) & " AND  descEvento = 'Cancelamento')  "
        cSQL = cSQL & "   INSERT INTO StMovPedVenda_Evento (SeqRegPed, nSeqEvento, dhEvento, xCorrecao, descEvento, tpEvento)  "
        cSQL = cSQL & "   SELECT "
        cSQL = cSQL & "      " & Str(vSeqRegPed) & ", "
        cSQL = cSQL & "      COALESCE((SELECT MAX(Y.nSeqEvento) FROM StMovPedVenda_Evento Y WHERE Y.SeqRegPed = " & Str(vSeqRegPed) & " ),0)+1, "
        cSQL = cSQL & "      dateadd(ss,-10,GETDATE()), "
        cSQL = cSQL & "      '" & gFunTrataAspa(vMotivoErro) & "', "
        cSQL = cSQL & "      'Cancelamento', "
        cSQL = cSQL & "      '110111' "
        cSQL = cSQL & "ELSE "
        cSQL = cSQL & "   IF (SELECT cStat FROM StMovPedVenda_Evento WHERE SeqRegPed = " & Str(vSeqRegPed) & " AND  descEvento = 'Cancelamento') = '577' OR "
        cSQL = cSQL & "      (SELECT cStat FROM StMovPedVenda_Evento WHERE SeqRegPed = " & Str(vSeqRegPed) & " AND  descEvento = 'Cancelamento') = '579' "
        cSQL = cSQL & "      UPDATE "
        cSQL = cSQL & "         StMovPedVenda_Evento "
        cSQL = cSQL & "      SET "
        cSQL = cSQL & "         dhEvento = dateadd(ss,-10,GETDATE()), "
        cSQL = cSQL & "         xCorrecao = '" & gFunTrataAspa(vMotivoErro) & "' "
        cSQL = cSQL & "      WHERE "
        cSQL = cSQL & "         SeqRegPed = " & Str(vSeqRegPed) & " AND  "
        cSQL = cSQL & "         descEvento = 'Cancelamento' "
        cSQL = cSQL & "   ELSE "
        cSQL = cSQL & "      UPDATE "
        cSQL = cSQL & "         StMovPedVenda_Evento "
        cSQL = cSQL & "      SET "
        cSQL = cSQL & "         xCorrecao = '" & gFunTrataAspa(vMotivoErro) & "' "
        cSQL = cSQL & "      WHERE "
        cSQL = cSQL & "         SeqRegPed = " & Str(vSeqRegPed) & " AND  "
        cSQL = cSQL & "         descEvento = 'Cancelamento' "

        ' The result is not checked, so a failed upsert only shows up below when the event row is
        ' missing.
        gSubExecutaSQL(gDbSys, cSQL, True)

        ' Reads the event row back together with the note's access key and protocol, the company
        ' CNPJ and the state IBGE code. Every field of the XML comes from this single record.
        cSQL = ""
        cSQL = cSQL & "SELECT "
        cSQL = cSQL & "   Eve.*, "
        cSQL = cSQL & "   A.ChaveAcesso, "
        cSQL = cSQL & "   A.vnProt, "
        cSQL = cSQL & "   B.DocCGC, "
        cSQL = cSQL & "   C.CodIBGE "
        cSQL = cSQL & "FROM "
        cSQL = cSQL & "   StMovPedVenda_Evento Eve "
        cSQL = cSQL & "   LEFT JOIN StMovPedVenda A "
        cSQL = cSQL & "     ON A.SeqReg = Eve.SeqRegPed "
        cSQL = cSQL & "   LEFT JOIN SysEmpresa B "
        ' The company comes from gnSeqEmp, not from the order, so the CNPJ and cOrgao follow the
        ' vSeqEmp parameter.
        cSQL = cSQL & "     ON B.SeqReg = " & Str(gnSeqEmp) & " "
        cSQL = cSQL & "   LEFT JOIN SysEstado C "
        cSQL = cSQL & "      ON C.UF = B.EndUFE "
        cSQL = cSQL & "WHERE "
        cSQL = cSQL & "   Eve.SeqRegPed = " & Trim(vSeqRegPed) & " AND "
        cSQL = cSQL & "   Eve.descEvento = 'Cancelamento' "

        ' If this query cannot be opened, no branch runs and the function returns False, the
        ' Boolean default, with vMsgErro left unchanged.
        If gSubOpenDynaset(gDbSys, cSQL, rs) Then
            If Not rs.Read Then
                rs.Close()
                gDbSys.Close()
                gFunCancelaNFCe = False
                vMsgErro = "Cancelamento não existente"
            Else
                If gFunMostra(rs, "ChaveAcesso", "") = "" Then
                    gFunCancelaNFCe = False
                    vMsgErro = "Nota Fiscal sem chave de acesso"
                    rs.Close()
                    gDbSys.Close()
                Else

                    sChaveNFe = gFunMostra(rs, "ChaveAcesso", "")
                    ' The XML always uses sequence 1 here, whatever nSeqEvento the upsert stored
                    ' in the table.
                    nSeqNFe = 1

                    ' For key K the file is K01-evtCancNFe.xml, and the batch below becomes
                    ' K01-evtCancNFe-lote.xml.
                    sArq = Trim(sChaveNFe) & Format(nSeqNFe, "00") & "-evtCancNFe.xml"

                    sCodMun = gFunMostra(rs, "CodIBGE", "")

                    nProt = gFunMostra(rs, "vnProt", "")

                    Dim SettingsX As XmlWriterSettings = New XmlWriterSettings()

                    SettingsX.Encoding = Encoding.UTF8

                    SettingsX.Indent = True
                    SettingsX.IndentChars = ("  ")
                    ' No declaration is written because the file is read back as text and its
                    ' content is placed inside the envEvento batch. A declaration there would end
                    ' up in the middle of the batch document.
                    SettingsX.OmitXmlDeclaration = True

                    Dim xmlWriter As XmlWriter = XmlWriter.Create(sPth & "\Temporario\" & sArq, SettingsX)

                    xmlWriter.WriteStartElement("evento", "http://www.portalfiscal.inf.br/nfe")
                    xmlWriter.WriteAttributeString("versao", "1.00")

                    xmlWriter.WriteStartElement("infEvento")
                    ' The Id is "ID" + tpEvento + key + "01", e.g. "ID110111" followed by the
                    ' 44-character key and "01". The signature below is applied to the element
                    ' that carries this Id.
                    xmlWriter.WriteAttributeString("Id", "ID" & gFunMostra(rs, "tpEvento", "") & sChaveNFe & Format(nSeqNFe, "00"))

                    xmlWriter.WriteStartElement("cOrgao")
                    xmlWriter.WriteString(sCodMun)
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("tpAmb")
                    xmlWriter.WriteString(mnTipAmb)
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("CNPJ")
                    xmlWriter.WriteString(gFunMostra(rs, "DocCGC", ""))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("chNFe")
                    xmlWriter.WriteString(sChaveNFe)
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("dhEvento")
                    ' The value written is the stored dhEvento, which the upsert set ten seconds
                    ' back. The zzz part adds the local UTC offset, such as -03:00.
                    Dim dhGerado As DateTime = gFunMostra(rs, "dhEvento", Now)
                    xmlWriter.WriteString(Format(dhGerado, "yyyy-MM-ddTHH:mm:sszzz"))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("tpEvento")
                    xmlWriter.WriteString(gFunRetHTML(gFunMostra(rs, "tpEvento", "")))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("nSeqEvento")
                    xmlWriter.WriteString(Trim(nSeqNFe))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("verEvento")
                    xmlWriter.WriteString(Trim("1.00"))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("detEvento")
                    xmlWriter.WriteAttributeString("versao", "1.00")

                    xmlWriter.WriteStartElement("descEvento")
                    xmlWriter.WriteString(gFunRetHTML(gFunMostra(rs, "descEvento", "")))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("nProt")
                    xmlWriter.WriteString(gFunRetHTML(nProt))
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteStartElement("xJust")
                    xmlWriter.WriteString(gFunRetHTML(gFunMostra(rs, "xCorrecao", "")))
                    xmlWriter.WriteEndElement()

                    ' Closes detEvento, then infEvento and evento.
                    xmlWriter.WriteEndElement()

                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndElement()

                    xmlWriter.Flush()
                    xmlWriter.Close()

                    rs.Close()

                    ' The file is read back as a string because Assinar signs a string, not the
                    ' file on disk.
                    Dim objReader As StreamReader
                    objReader = File.OpenText(sPth & "\Temporario\" & sArq)
                    Dim xStr As String
                    xStr = objReader.ReadToEnd()
                    objReader.Close()

                    Dim Sign As New AssinaXML.AssinaturaDigital
                    Dim fun As New AssinaXML.Certificado

                    Dim strSerial As String

                    strSerial = ""
                    ' The certificate serial is stored per company under cert_NFCe.
                    strSerial = gFunPegaRegistro("cert_NFCe", "", gnSeqEmp)

                    ' A non-empty s_cert_serialnumber is treated as an error text. The stored
                    ' serial is then blanked so the next call starts without it.
                    oCert = fun.BuscaNroSerie(strSerial, s_cert_serialnumber)
                    If s_cert_serialnumber <> "" Then
                        gFunGravaRegistro("cert_NFCe", "", gnSeqEmp)
                        gFunCancelaNFCe = False
                        vMsgErro = "Erro na assinatura eletronica: " & s_cert_serialnumber
                        gDbSys.Close()
                        Exit Function
                    Else
                        Dim r As Integer
                        ' Only a return of 0 counts as success. Any other code is reported in the
                        ' error message.
                        r = Sign.Assinar(xStr, "infEvento", oCert, "")
                        If r = 0 Then
                            ' The batch id is the current time as 14 digits (yyyyMMddHHmmss), so
                            ' two sends in the same second get the same idLote.
                            sDhEvento = Trim(Format(Now(), "yyyyMMddHHmmss"))
                            sNumLot = Trim(sChaveNFe) & Format(nSeqNFe, "00") & "-evtCancNFe-lote.xml"
                            ' The signed XML overwrites the unsigned event file of the same name.
                            Dim objWriter As New StreamWriter(sPth & "\Temporario\" & sArq)
                            objWriter.Write(Sign.XMLStringAssinado)
                            objWriter.Close()

                            ' The batch is written by hand as text. The event is placed inside
                            ' envEvento unchanged so the signed bytes are not altered.
                            Dim objFileStream As New StreamWriter(sPth & "\Temporario\" & sNumLot)
                            objFileStream.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            objFileStream.Write("<envEvento xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                            objFileStream.Write("<idLote>" & sDhEvento & "</idLote>")
                            objFileStream.Write(Sign.XMLStringAssinado)
                            objFileStream.Write("</envEvento>")
                            objFileStream.Close()

                        Else
                            gFunCancelaNFCe = False
                            vMsgErro = "Erro na assinatura eletronica: " & CStr(r)
                            gDbSys.Close()
                            Exit Function
                        End If

                        sArqEec = "schemas\Evento_Canc_PL\envEventoCancNFe_v1.00.xsd"
                        ' The schema path is relative to the executable folder, not to sPth.
                        ' msErroStrCen holds the validation text set by mFunValidaXML.
                        If Not mFunValidaXML(sPth & "\Temporario\" & sNumLot, sPath & "\" & sArqEec) Then
                            gFunCancelaNFCe = False
                            vMsgErro = "Erro na validação do XML (" & sArqEec & "): " & msErroStrCen
                            gDbSys.Close()
                            Exit Function
                        End If

                        Dim docX As XmlDocument
                        docX = New XmlDocument
                        ' The batch is loaded as an XmlDocument because the proxy call takes its
                        ' root element.
                        docX.Load(sPth & "\Temporario\" & sNumLot)

                        'Instantiate webservice
                        Dim objWS As NFeRecepcaoEvento4
                        ' The client certificate must be the same one that signed the event; the
                        ' TLS handshake uses it.
                        objWS = New NFeRecepcaoEvento4
                        'Add client certificate in the request
                        objWS.ClientCertificates.Add(oCert)
                        'The webReference accepts the defined xml as parameter

                        Dim verEnv As String
                        verEnv = String.Empty

                        Dim cStatRetEnv As String
                        Dim xMotRetEnv As String


                        Try

                            ' xmlRet is Object, so the calls below are late bound and resolved
                            ' only at run time. A missing element throws and ends in the Catch.
                            Dim xmlRet As New Object

                            xmlRet = objWS.nfeRecepcaoEvento4(docX.DocumentElement)

                            ' The first cStat and xMotivo in the reply are those of the batch;
                            ' only batch status 128 leads on to the event result.
                            cStatRetEnv = xmlRet.GetElementsByTagName("cStat").Item(0).InnerText
                            xMotRetEnv = xmlRet.GetElementsByTagName("xMotivo").Item(0).InnerText
                            If cStatRetEnv = "128" Then
                                Dim xmlDocRet As String = xmlRet.InnerXml
                                ' With batch status 128, the second cStat and xMotivo are those of
                                ' the event itself. These values replace the batch ones in the row
                                ' and in the message.
                                cStatRetEnv = xmlRet.GetElementsByTagName("cStat").Item(1).InnerText
                                xMotRetEnv = xmlRet.GetElementsByTagName("xMotivo").Item(1).InnerText

                                cSQL = ""
                                cSQL = cSQL & "UPDATE "
                                cSQL = cSQL & "   StMovPedVenda_Evento "
                                cSQL = cSQL & "SET "
                                cSQL = cSQL & "   cStat   = '" & gFunTrataAspa(cStatRetEnv) & "', "
                                cSQL = cSQL & "   xMotivo = '" & gFunTrataAspa(xMotRetEnv) & "' "
                                cSQL = cSQL & "WHERE "
                                cSQL = cSQL & "   SeqRegPed = " & Trim(vSeqRegPed) & " AND "
                                cSQL = cSQL & "   descEvento = 'Cancelamento' "

                                ' The event status is stored before any branching, so rejections
                                ' are also kept. The 577 and 579 values later decide whether a
                                ' retry resets dhEvento.
                                If Not gSubExecutaSQL(gDbSys, cSQL, True) Then
                                    gDbSys.Close()
                                    gFunCancelaNFCe = False
                                    vMsgErro = "Erro ao gravar o Status"
                                    Exit Try
                                End If

                                ' Any of these event statuses counts as an accepted cancellation;
                                ' the branch stores the protocol and the registration time and
                                ' sets FlaOK.
                                If cStatRetEnv = "128" Or cStatRetEnv = "135" Or cStatRetEnv = "136" Or cStatRetEnv = "155" Then
                                    ' Item(0) is used because the reply holds a single event, so
                                    ' the first nProt is that event's protocol.
                                    nProt = xmlRet.GetElementsByTagName("nProt").Item(0).InnerText
                                    ' Date and time are parsed separately from dhRegEvento and
                                    ' joined as "yyyyMMdd HH:mm.ss" for the database column.
                                    sDhEvento = Format(DateValue(xmlRet.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "yyyyMMdd") & " " & Format(TimeValue(xmlRet.GetElementsByTagName("dhRegEvento").Item(0).InnerText), "HH:mm.ss")

                                    cSQL = ""
                                    cSQL = cSQL & "UPDATE StMovPedVenda_Evento "
                                    cSQL = cSQL & "SET "
                                    cSQL = cSQL & "   nProt       = '" & gFunTrataAspa(nProt) & "', "
                                    cSQL = cSQL & "   dhRegEvento = '" & sDhEvento & "', "
                                    cSQL = cSQL & "   FlaOK       = 1 "
                                    cSQL = cSQL & "WHERE SeqRegPed = " & Trim(vSeqRegPed) & " AND descEvento = 'Cancelamento' "

                                    If Not gSubExecutaSQL(gDbSys, cSQL, True) Then
                                        gDbSys.Close()
                                        gFunCancelaNFCe = False
                                        vMsgErro = "Erro ao gravar o Status"
                                        Exit Try
                                    End If

                                    ' Success is set before the proc file is written. An exception
                                    ' in the file steps below still reaches the Catch, which
                                    ' returns False even though FlaOK is already 1.
                                    gFunCancelaNFCe = True
                                    vMsgErro = cStatRetEnv & "-" & xMotRetEnv

                                    xmlDocRet = xmlRet.InnerXml

                                    Dim sArqProc As String
                                    sArqProc = Trim(sChaveNFe) & Format(nSeqNFe, "00") & "-procEventoCancNFe.xml"

                                    ' Keeps only the retEvento part of the reply, which goes after
                                    ' the event inside procEventoNFe.
                                    xmlDocRet = gFunPegaXML(xmlDocRet, "retEvento")

                                    objReader = File.OpenText(sPth & "\Temporario\" & sNumLot)

                                    Dim nfeXml As String

                                    nfeXml = objReader.ReadToEnd()
                                    objReader.Close()

                                    ' Takes the signed evento back out of the batch file, so the
                                    ' proc file holds the same signed bytes that were sent.
                                    nfeXml = gFunPegaXML(nfeXml, "evento")

                                    ' For key K the file is Autorizados\K01-procEventoCancNFe.xml;
                                    ' the Autorizados folder must already exist.
                                    Dim WdocXXX As New StreamWriter(sPth & "\Autorizados\" & sArqProc)
                                    WdocXXX.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                                    WdocXXX.Write("<procEventoNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00"">")
                                    WdocXXX.Write(nfeXml)
                                    WdocXXX.Write(xmlDocRet)
                                    WdocXXX.Write("</procEventoNFe>")
                                    WdocXXX.Close()

                                    ' Stored through mSubGravaXMLCancNFCe before schema
                                    ' validation, so the file is recorded even if it then fails
                                    ' the check.
                                    mSubGravaXMLCancNFCe(vSeqRegPed, sPth & "\Autorizados\" & sArqProc)

                                    sArqEec = "schemas\Evento_Canc_PL\procEventoCancNFe_v1.00.xsd"

                                    ' A failure here only shows a message box and does not change
                                    ' the True result.
                                    If Not mFunValidaXML(sPth & "\Autorizados\" & sArqProc, sPath & "\" & sArqEec) Then
                                        MsgBox("Erro na validação do XML (" & sArqEec & "): " & msErroStrCen)
                                    End If
                                    gDbSys.Close()

                                    Exit Try

                                ElseIf cStatRetEnv = "573" Then

                                    ' Status 573 sets FlaOK, so a later call stops at the "já foi
                                    ' cancelada" check, but this call still returns False with the
                                    ' status text.
                                    cSQL = ""
                                    cSQL = cSQL & "UPDATE "
                                    cSQL = cSQL & "   StMovPedVenda_Evento "
                                    cSQL = cSQL & "SET "
                                    cSQL = cSQL & "   FlaOK   = 1 "
                                    cSQL = cSQL & "WHERE "
                                    cSQL = cSQL & "   SeqRegPed = " & Trim(vSeqRegPed) & " AND "
                                    cSQL = cSQL & "   descEvento = 'Cancelamento' "

                                    If Not gSubExecutaSQL(gDbSys, cSQL, True) Then
                                        gDbSys.Close()
                                        gFunCancelaNFCe = False
                                        vMsgErro = "Erro ao gravar o Status"
                                        Exit Try
                                    End If

                                    gDbSys.Close()
                                    gFunCancelaNFCe = False
                                    vMsgErro = cStatRetEnv & "-" & xMotRetEnv
                                    Exit Try

                                Else
                                    ' Any other event status leaves FlaOK unset. The cStat stored
                                    ' above then decides, on a retry, whether the upsert resets
                                    ' dhEvento.
                                    gDbSys.Close()
                                    gFunCancelaNFCe = False
                                    vMsgErro = cStatRetEnv & "-" & xMotRetEnv
                                    Exit Try
                                End If

                            Else
                                ' A batch status other than 128 is returned as the message; the
                                ' database row keeps its earlier cStat.
                                gDbSys.Close()
                                gFunCancelaNFCe = False
                                vMsgErro = cStatRetEnv & "-" & xMotRetEnv
                            End If

                        Catch ex As Exception
                            ' Covers network faults, missing reply elements and file errors after
                            ' the send. The connection is closed and the exception text is
                            ' returned.
                            gDbSys.Close()
                            gFunCancelaNFCe = False
                            vMsgErro = "Envio Retorno : " + ex.Message
                        End Try
                    End If

                End If

            End If
        Else

        End If

    End Function

End Class
