' Queries the web service for the current status of one stored electronic invoice and brings the
' local database and XML files in line with the answer. The function resolves the company or
' store, picks the endpoint setting by emission type, loads layout settings, and opens the shared
' connection through global fields. It then reads the access key, writes a consSitNFe request into
' the Temporario folder, and loads the certificate. It validates the request against its schema
' and sends it through a proxy class chosen by layout version, UF and emission type. It then
' branches on the returned cStat: on 100 it upserts returned events, builds and validates the
' authorized nfeProc file, stores it and updates the invoice row; other listed codes set FlaCanc;
' anything else returns False. With Option Compare Text, every = and <> between strings in this
' file ignores case, so a UF setting of "ce" still selects the CE proxy.
Option Compare Text

Imports System
Imports System.Net
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates


Imports NorreRen.NfeConsulta2
Imports NorreRen.NfeConsulta4
Imports NorreRen.AssinaXML
Imports NorreRen.NFeConsulta4_SVAN2
Imports NorreRen.NFeConsulta4CE

Partial Public Class modEnvia


    ''' <summary>
    ''' Returns True only when the service answered with one of the handled cStat values, and False
    ''' for a rejected emission type, a missing invoice or key, a certificate or schema error, an
    ''' unhandled cStat or any exception in the send/parse block. vMsgErro receives the text that
    ''' gFunMsgErro produces from the status or error message. A nonzero vSeqEmp_loja makes the
    ''' lookup use the store table instead of the company table.
    ''' </summary>
    Function gFunConsultaNFE(ByVal vServer As String, _
                             ByVal vDataBase As String, _
                             ByVal vLogin As String, _
                             ByVal vSenha As String, _
                             ByVal vSeqReg As Integer, _
                             ByVal vVerPro As String, _
                             ByVal vtpEmis As String, _
                             ByRef vMsgErro As String, _
                             Optional ByVal vSeqEmp As Integer = 1, _
                             Optional ByVal vSeqEmp_loja As Integer = 0 _
                             ) As Boolean

        ' gnSeqEmp keys the per-company "Path" and "cert" settings and the store join below, so a
        ' store number wins over the company number; for example vSeqEmp = 1 and vSeqEmp_loja = 4
        ' gives gnSeqEmp = 4.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        ' Only emission types "1", "3", "6" and "7" get past this point: "1" reads the NfeConsulta
        ' setting, and the other three read NfeConsulta_SCAN, both from slot 1. Any other value,
        ' including an empty string, returns False before any folder or database work is done.
        If vtpEmis = "1" Then
            gURL_NfeConsulta = gFunPegaRegistro("NfeConsulta", _
                                                "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeConsulta2.asmx", _
                                                1)
        ElseIf vtpEmis = "3" Or _
               vtpEmis = "6" Or _
               vtpEmis = "7" Then
            gURL_NfeConsulta = gFunPegaRegistro("NfeConsulta_SCAN", _
                                                "https://hom.nfe.fazenda.gov.br/SCAN/NfeConsulta2/NfeConsulta2.asmx", _
                                                1)

        Else
            gFunConsultaNFE = False
            vMsgErro = "Tipo de Emissão inválida"
            vMsgErro = gFunMsgErro(vMsgErro, _
                                   mnTipAmb, _
                                   vVerPro)
            Exit Function
        End If


        ' vPathAPL is the executable's folder, where the schemas subfolder is looked up. vPath is
        ' the per-company working root, taken from the "Path" setting of gnSeqEmp.
        Dim vPathAPL As String = My.Application.Info.DirectoryPath
        Dim vPath As String = gFunPegaRegistro("Path", _
                                               "C:\ValvoRio", _
                                               gnSeqEmp)
        Dim vArq_req As String = ""
        Dim vArq_ret As String = ""
        Dim vArq_xsd As String = ""
        Dim vCodMunic As String = ""
        Dim vEndUFE As String = ""


        ' Builds the working tree. Temporario holds the request, Gerados is read as the source of
        ' the generated invoice XML, and Autorizados receives the wrapped authorized file. Each
        ' folder is created only when it is missing, so repeated calls leave existing files alone.
        If Not System.IO.Directory.Exists(vPath) Then
            My.Computer.FileSystem.CreateDirectory(vPath)
        End If

        If Not System.IO.Directory.Exists(vPath & "\Gerados") Then
            My.Computer.FileSystem.CreateDirectory(vPath & "\Gerados")
        End If

        If Not System.IO.Directory.Exists(vPath & "\Autorizados") Then
            My.Computer.FileSystem.CreateDirectory(vPath & "\Autorizados")
        End If

        If Not System.IO.Directory.Exists(vPath & "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(vPath & "\Temporario")
        End If

        ' PEGA AS CONFIGURACOES DO WEBSERVICE
        mnTipAmb = gFunPegaRegistro("TipAmb", _
                                    "2", _
                                    1)

        ' mnVersao drives most later choices: the request version, the TLS level, the proxy class,
        ' the SOAP header and the version attributes written into nfeProc. mnUF only steers the
        ' proxy choice for layout 4.00.
        mnVersao = gFunPegaRegistro("Versao", "3.10", 1)

        mnUF = gFunPegaRegistro("UF", "", 1)

        ' versao is the version written into the request and used in the schema path. "3.10" and
        ' "4.00" pass through unchanged, and any other setting, such as "2.00", falls back to
        ' "2.01", while mnVersao keeps the raw value.
        Dim versao As String = "2.01"
        If mnVersao = "3.10" Then
            versao = "3.10"

        ElseIf mnVersao = "4.00" Then
            versao = "4.00"

        End If

        Dim collection As X509Certificate2Collection


        ' ServicePointManager.SecurityProtocol is process-wide, so this choice also applies to
        ' later HTTPS calls in the same process. Layout 4.00 restricts connections to TLS 1.2, and
        ' the other layouts allow TLS 1.0 through 1.2.
        If mnVersao = "4.00" Then
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Else
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        End If

        ' gSubAbreDatabase reads these four globals, so they must be assigned before the call.
        ' gDbSys is the connection used by every query and update below, and the response branches
        ' close it before returning.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase
        gSubAbreDatabase()


        Dim Rst As SqlClient.SqlDataReader = Nothing
        Dim vSql As String = ""
        Dim Cert As New X509Certificate2
        Dim vSerialNumber As String = ""
        vSql = ""

        ' Fetches the access key along with the issuer's UF and IBGE code. For a company, the join
        ' matches A.SeqEmp; for a store, it matches CodLoj = Str(gnSeqEmp), where Str adds a
        ' leading space (Str(4) = " 4") that SQL ignores. LEFT JOINs keep the invoice row even
        ' when the company or state row is missing, which leaves those columns null.
        vSql += "SELECT "
        vSql += "   B.EndUFE, "
        vSql += "   A.ChaveAcesso, "
        vSql += "   A.vnProt, "
        vSql += "   A.VersaoXML, "
        vSql += "   C.CodIBGE "
        vSql += "FROM "
        vSql += "   StMovNotaVda A "
        If vSeqEmp_loja = 0 Then
            vSql += "   LEFT JOIN SysEmpresa B "
            vSql += "     ON B.SeqReg = A.SeqEmp "
        Else
            vSql += "   LEFT JOIN SysEmpresa_loja B "
            vSql += "     ON B.CodLoj = " & Str(gnSeqEmp) & " "
        End If

        vSql += "   LEFT JOIN SysEstado C "
        vSql += "      ON C.UF = B.EndUFE "
        vSql += "WHERE "
        vSql += "   A.SeqReg = " & Trim(vSeqReg) & " "

        If gSubOpenDynaset(gDbSys, vSql, Rst) Then

            ' When no row matches vSeqReg, the reader and the connection are closed before
            ' returning False.
            If Not Rst.Read Then
                Rst.Close()
                gDbSys.Close()
                gFunConsultaNFE = False
                vMsgErro = "Nota Fiscal não existente"
                vMsgErro = gFunMsgErro(vMsgErro, _
                                       mnTipAmb, _
                                       vVerPro)
                Exit Function
            End If

            ' An invoice row without an access key is rejected, because the key names every file
            ' below and is the only identifier sent in the request.
            If gFunMostra(Rst, _
                          "ChaveAcesso", _
                          "") = "" Then
                gFunConsultaNFE = False
                vMsgErro = "Não é uma NFe"
                vMsgErro = gFunMsgErro(vMsgErro, _
                                       mnTipAmb, _
                                       vVerPro)
                Rst.Close()
                gDbSys.Close()
                Exit Function
            End If

            ' Both file names derive from the access key: the request is "<key>-ped-sit.xml" and
            ' the authorized file is "<key>-nfe.xml", the same name in both Autorizados and
            ' Gerados.
            vArq_req = Trim(gFunMostra(Rst, _
                                       "ChaveAcesso", _
                                       "")) & "-ped-sit.xml"
            vArq_ret = Trim(gFunMostra(Rst, _
                                       "ChaveAcesso", _
                                       "")) & "-nfe.xml"
            vCodMunic = gFunMostra(Rst, _
                                   "CodIBGE", _
                                   "")
            vEndUFE = gFunMostra(Rst, _
                                 "EndUFE", _
                                 "")

            '----------------------------------------------------
            ' gera o arquivo da nota
            '----------------------------------------------------
            Dim xml As XmlTextWriter
            ' Writes the request in UTF-8. xmlns is written as an ordinary attribute, which puts
            ' the namespace on the root element. The children tpAmb, xServ and chNFe are written
            ' in a fixed order that the schema validation below checks.
            xml = New XmlTextWriter(vPath & "\Temporario\" & vArq_req, System.Text.Encoding.UTF8)
            xml.WriteStartDocument()
            xml.WriteStartElement("consSitNFe")
            xml.WriteAttributeString("xmlns", "http://www.portalfiscal.inf.br/nfe")
            xml.WriteAttributeString("versao", versao)
            xml.WriteStartElement("tpAmb")
            xml.WriteString(mnTipAmb)
            xml.WriteEndElement()
            xml.WriteStartElement("xServ")
            xml.WriteString("CONSULTAR")
            xml.WriteEndElement()
            xml.WriteStartElement("chNFe")
            xml.WriteString(gFunMostra(Rst, _
                                       "ChaveAcesso", _
                                       ""))
            xml.WriteEndElement()
            xml.WriteEndElement()
            xml.Flush()
            xml.Close()

            ' The reader stays open until this point because chNFe is read from it again while the
            ' request is being written.
            Rst.Close()
            '----------------------------------------------------


            '========================================================================================
            'INICIO DO CÓDIGO DE ASSINATURA E SCHEMA
            '========================================================================================
            '========================================================================================
            Dim oDadosAssinatura As AssinaturaDigital = New AssinaturaDigital()
            ' BuscaNroSerie returns the certificate for the stored serial and reports a problem
            ' through vSerialNumber. A non-empty value counts as an error: the stored "cert"
            ' setting is cleared, so the next call starts without a serial, and the function
            ' returns False.
            Dim oCertificado As Certificado = New Certificado()

            Dim vCertificado As String = ""

            vCertificado = gFunPegaRegistro("cert", _
                                            "", _
                                            gnSeqEmp)

            Cert = oCertificado.BuscaNroSerie(vCertificado, _
                                              vSerialNumber)
            If vSerialNumber <> "" Then
                gFunGravaRegistro("cert", _
                                  "", _
                                  gnSeqEmp)
                gFunConsultaNFE = False
                vMsgErro = "Erro na assinatura eletronica: " & vSerialNumber
                vMsgErro = gFunMsgErro(vMsgErro, _
                                       mnTipAmb, _
                                       vVerPro)
                Exit Function
            End If

            ' When no serial was stored, the serial of the certificate just found is saved for
            ' gnSeqEmp so later calls look up the same certificate.
            If vCertificado = "" Then
                vCertificado = Cert.SerialNumber
                gFunGravaRegistro("cert", _
                                  vCertificado, _
                                  gnSeqEmp)
            End If

            '--------------------------------------------------------------------------------
            ' VALIDAÇÃO
            '--------------------------------------------------------------------------------
            vArq_xsd = "schemas\v" & versao & "\consSitNFe_v" & versao & ".xsd"
            ' The schema path is relative to the executable's folder and built from versao; for
            ' example, "4.00" gives schemas\v4.00\consSitNFe_v4.00.xsd. On failure, msErroStrCen
            ' is appended as detail and nothing is sent.
            If Not mFunValidaXML(vPath & "\Temporario\" & vArq_req, _
                                 vPathAPL & "\" & vArq_xsd) Then
                gFunConsultaNFE = False
                vMsgErro = "Erro na validação do XML (" & vArq_xsd & "): " & msErroStrCen

                vMsgErro = gFunMsgErro(vMsgErro, _
                                       mnTipAmb, _
                                       vVerPro)
                Exit Function
            End If

            '========================================================================================
            ' FIM DA ASSINATURA E SCHEMA
            '========================================================================================

            '**************************************************************************************************************
            ' PROCESSO DE ENVIO
            '**************************************************************************************************************            

            Dim xmlSend As Object

            ' xmlSend is typed Object, so its members bind late at run time. The class chosen here
            ' and the method called in the Try block must stay in step, because a mismatch only
            ' shows up as an exception caught below. For 4.00, emission types 6 and 7 take
            ' precedence over the UF setting. For older layouts, the issuer UF from the database
            ' row decides, and only BA and PR at 3.10 get their own proxies.
            If mnVersao = "4.00" Then
                If vtpEmis = "6" Or vtpEmis = "7" Then
                    xmlSend = New NFeConsulta4_SVC
                ElseIf mnUF = "SVAN" Then
                    xmlSend = New NFeConsulta4_SVAN2
                ElseIf mnUF = "CE" Then
                    xmlSend = New NFeConsulta4CE
                Else
                    xmlSend = New NFeConsulta4
                End If
            Else
                If vEndUFE = "BA" And mnVersao = "3.10" Then
                    xmlSend = New NfeConsulta
                ElseIf vEndUFE = "PR" And mnVersao = "3.10" Then
                    xmlSend = New NfeConsulta3
                Else
                    xmlSend = New NfeConsulta2
                End If
            End If

            ' The certificate is attached to the proxy's client certificates so it is presented on
            ' the HTTPS connection.
            xmlSend.ClientCertificates.Add(Cert)

            ' Only layout 3.10 sends the SOAP header, filled with the issuer state's CodIBGE as
            ' cUF and the raw mnVersao as versaoDados.
            If mnVersao = "3.10" Then
                Dim Cabecalho As New nfeCabecMsg
                Cabecalho.cUF = vCodMunic
                Cabecalho.versaoDados = mnVersao
                xmlSend.nfeCabecMsgValue = Cabecalho
            End If


            Dim retorno As String = String.Empty 'Codigo retornado pela SEFAZ

            Try

                Dim XmlNotaFiscal As XmlDocument
                Dim retornows As Object


                XmlNotaFiscal = New XmlDocument

                retornows = New Object

                ' The request is reloaded from the file that just passed validation, so the
                ' content sent is the validated content.
                XmlNotaFiscal.Load(vPath & "\Temporario\" & vArq_req)

                ' Mirrors the class choice above: the SVC, SVAN and CE proxies and the BA and PR
                ' 3.10 proxies expose nfeConsultaNF, the default 4.00 proxy exposes
                ' nfeConsultaNF4, and the remaining proxy exposes nfeConsultaNF2.
                If mnVersao = "4.00" Then
                    If vtpEmis = "6" Or vtpEmis = "7" Or mnUF = "SVAN" Or mnUF = "CE" Then
                        retornows = xmlSend.nfeConsultaNF(XmlNotaFiscal.DocumentElement)
                    Else
                        retornows = xmlSend.nfeConsultaNF4(XmlNotaFiscal.DocumentElement)
                    End If
                Else
                    If vEndUFE = "BA" And mnVersao = "3.10" Then
                        retornows = xmlSend.nfeConsultaNF(XmlNotaFiscal.DocumentElement)
                    ElseIf vEndUFE = "PR" And mnVersao = "3.10" Then
                        retornows = xmlSend.nfeConsultaNF(XmlNotaFiscal.DocumentElement)
                    Else
                        retornows = xmlSend.nfeConsultaNF2(XmlNotaFiscal.DocumentElement)
                    End If
                End If

                ' Takes the first cStat and xMotivo found in document order. If either element is
                ' absent, Item(0) is Nothing and reading InnerText throws, which ends in the
                ' Catch. vRetorno keeps the whole response markup so infProt can be cut out of it
                ' later.
                Dim vcStat As String = retornows.GetElementsByTagName("cStat").Item(0).InnerText
                Dim vxMotivo As String = retornows.GetElementsByTagName("xMotivo").Item(0).InnerText
                Dim vRetorno As String = retornows.InnerXml

                ' 100 - NF-E AUTORIZADA 
                ' 101 - NF-E CANCELADA 
                If vcStat = "100" Then

                    ' vCanc becomes True when any returned event has tpEvento "110111" together
                    ' with status "135". It switches the final invoice update from the
                    ' authorization fields to FlaCanc.
                    Dim vCanc As Boolean = False

                    gFunConsultaNFE = True
                    vMsgErro = vcStat & "-" & vxMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, _
                                           mnTipAmb, _
                                           vVerPro)

                    ' These three values come from the first matching element in the response and
                    ' feed the final UPDATE of the invoice row.
                    Dim vnProt As String
                    vnProt = retornows.GetElementsByTagName("nProt").Item(0).InnerText
                    Dim vdigVal As String
                    vdigVal = retornows.GetElementsByTagName("digVal").Item(0).InnerText
                    Dim vdhRecbto As String
                    vdhRecbto = retornows.GetElementsByTagName("dhRecbto").Item(0).InnerText

                    Dim i As Integer
                    ' Only direct children of the response named procEventoNFe are visited. Each
                    ' one produces one upsert in StMovNotaVdaEvento, run inside the loop.
                    For i = 0 To retornows.ChildNodes.Count - 1
                        If retornows.ChildNodes(i).Name = "procEventoNFe" Then


                            Dim oNoEven As XmlNode
                            Dim oNoInfEven As XmlNode
                            Dim vCStatEve As String
                            Dim vxMotiEve As String
                            Dim vnProtEve As String

                            oNoEven = retornows.ChildNodes(i)

                            ' The event's own data sits under evento/infEvento, and the
                            ' description fields sit one level deeper under detEvento.
                            oNoInfEven = gFunRetXML(oNoEven, "evento")
                            oNoInfEven = gFunRetXML(oNoInfEven, "infEvento")

                            Dim vdhEvento As String
                            vdhEvento = gFunRetText(oNoInfEven, "dhEvento")
                            ' Reformats the timestamp to "yyyyMMdd HH:mm:ss" by parsing the date
                            ' and time parts separately with DateValue and TimeValue. A value
                            ' these functions cannot parse throws and ends in the Catch.
                            vdhEvento = Format(DateValue(vdhEvento), "yyyyMMdd") & " " & Format(TimeValue(vdhEvento), "HH:mm:ss")

                            Dim vtpEvento As String
                            vtpEvento = gFunRetText(oNoInfEven, "tpEvento")

                            Dim vnSeqEvento As String
                            vnSeqEvento = gFunRetText(oNoInfEven, "nSeqEvento")

                            oNoInfEven = gFunRetXML(oNoInfEven, "detEvento")

                            Dim vdescEvento As String
                            vdescEvento = gFunRetText(oNoInfEven, "descEvento")

                            Dim vxCorrecao As String
                            vxCorrecao = gFunRetText(oNoInfEven, "xCorrecao")

                            Dim vxCondUso As String
                            vxCondUso = gFunRetText(oNoInfEven, "xCondUso")

                            ' PEGA AS DATAS DE RESPOSTA DO EVENTO
                            Dim oNoRetEven As XmlNode
                            ' The registration result (status, reason, registration time and
                            ' protocol) is read from retEvento/infEvento, separately from the
                            ' event data.
                            oNoRetEven = gFunRetXML(oNoEven, "retEvento")
                            oNoRetEven = gFunRetXML(oNoRetEven, "infEvento")

                            vCStatEve = gFunRetText(oNoRetEven, "cStat")
                            vxMotiEve = gFunRetText(oNoRetEven, "xMotivo")
                            Dim vdhRegEvento As String
                            vdhRegEvento = gFunRetText(oNoRetEven, "dhRegEvento")
                            vdhRegEvento = Format(DateValue(vdhRegEvento), "yyyyMMdd") & " " & Format(TimeValue(vdhRegEvento), "HH:mm:ss")
                            vnProtEve = gFunRetText(oNoRetEven, "nProt")

                            If vtpEvento = "110111" And vCStatEve = "135" Then
                                vCanc = True
                            End If

                            ' SQLLINHA is a list of "column = value ;" pairs separated by
                            ' vbNullChar, which gFunInsertUpdate2 consumes in mode 1 for the
                            ' UPDATE and mode 0 for the INSERT.
                            Dim SQLLINHA As String = ""

                            SQLLINHA = ""
                            SQLLINHA += "nProt = '" & gFunTrataAspa(vnProtEve) & "' ;" & vbNullChar & "  " ' varchar
                            SQLLINHA += "dhRegEvento = '" & vdhRegEvento & "' ;" & vbNullChar & "  "
                            SQLLINHA += "cStat = '" & gFunTrataAspa(vCStatEve) & "' ;" & vbNullChar & "  "
                            SQLLINHA += "xMotivo = '" & gFunTrataAspa(vxMotiEve) & "' ;" & vbNullChar & "  "
                            SQLLINHA += "FlaOK = 1 ;" & vbNullChar & "  " ' int default '0'

                            vSql = ""
                            ' Upserts on the key SeqRegNFe + nSeqEvento. Str(Val()) normalizes the
                            ' sequence number, so "01" becomes " 1" and matches numerically. The
                            ' UPDATE text is built before the extra pairs are appended, so an
                            ' existing row only has its protocol, registration time, status,
                            ' reason and FlaOK refreshed.
                            vSql = vSql & "IF EXISTS (SELECT * FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Trim(vSeqReg) & " AND nSeqEvento = " & Str(Val(vnSeqEvento)) & " ) "
                            vSql = vSql & "   UPDATE StMovNotaVdaEvento SET " & gFunInsertUpdate2(SQLLINHA, 1)
                            vSql = vSql & "   WHERE SeqRegNFe = " & Trim(vSeqReg) & " AND nSeqEvento = " & Str(Val(vnSeqEvento)) & " "
                            vSql += "ELSE "
                            ' Pairs appended here reach only the INSERT, so new rows also receive
                            ' the key columns, the descriptions and the event time.
                            SQLLINHA = SQLLINHA & "SeqRegNFe  =  " & Trim(vSeqReg) & "  ;" & vbNullChar & "  " ' int 
                            SQLLINHA = SQLLINHA & "nSeqEvento =  " & Str(Val(vnSeqEvento)) & "  ;" & vbNullChar & "  " ' int 
                            SQLLINHA = SQLLINHA & "descEvento = '" & gFunTrataAspa(vdescEvento) & "' ;" & vbNullChar & "  " ' varchar(50) 
                            SQLLINHA = SQLLINHA & "xCorrecao  = '" & gFunTrataAspa(vxCorrecao) & "' ;" & vbNullChar & "  " ' varchar(50) 
                            SQLLINHA = SQLLINHA & "xCondUso   = '" & gFunTrataAspa(vxCondUso) & "' ;" & vbNullChar & "  " ' varchar(50) 
                            SQLLINHA = SQLLINHA & "dhEvento   = '" & vdhEvento & "' ;" & vbNullChar & "  " ' datetime 
                            vSql += "   INSERT INTO StMovNotaVdaEvento " & gFunInsertUpdate2(SQLLINHA, 0)

                            gSubExecutaSQL(gDbSys, vSql, True)

                        End If
                    Next
                    '-------------------------------------------------
                    ' GRAVA O XML AUTORIZADO
                    '-------------------------------------------------
                    mSubCriaXMLAut(vSeqReg, _
                                   vPath & "\Autorizados\" & vArq_ret)

                    '--------------------------------------------------------
                    'pasta AUTORIZADOS
                    If Dir(vPath & "\Autorizados\" & vArq_ret, _
                           FileAttribute.Normal) = "" Then
                        ' Runs when the Autorizados file still does not exist after
                        ' mSubCriaXMLAut. In that case the authorized file is rebuilt from the
                        ' generated copy in Gerados.
                        Dim vMsgBox As Boolean = False

                        If Dir(vPath & "\Gerados\" & vArq_ret, _
                               FileAttribute.Normal) = "" Then

                            ' With no generated copy either, the user may choose to regenerate it.
                            ' The connection is closed before gFunTransmiteNFE runs with the same
                            ' arguments plus True, and it is reopened only on success; on failure
                            ' the function returns False. If the user declines, the Gerados check
                            ' below finds no file and nothing is written.
                            If MsgBox("Erro não existe o arquivo XML desta NFe, deseja recriar ?", _
                                      MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                                ' FECHA O BANCO PARA CALCULAR OS IMPOSTOS
                                gDbSys.Close()
                                If gFunTransmiteNFE(vServer, _
                                                    vDataBase, _
                                                    vLogin, _
                                                    vSenha, _
                                                    vSeqReg, _
                                                    vVerPro, _
                                                    vtpEmis, _
                                                    vMsgErro, _
                                                    True, _
                                                    vSeqEmp, _
                                                    vSeqEmp_loja) Then
                                    gSubAbreDatabase()
                                Else
                                    vMsgErro = "Não foi possivel regerar o XML"

                                    vMsgErro = gFunMsgErro(vMsgErro, _
                                                           mnTipAmb, _
                                                           vVerPro)
                                    gFunConsultaNFE = False
                                    Exit Function
                                End If

                            End If

                        End If


                        ' Wraps the generated invoice in nfeProc, followed by a protNFe built from
                        ' the infProt children of the response. The invoice text is written
                        ' verbatim between the header and protNFe.
                        If Dir(vPath & "\Gerados\" & vArq_ret, FileAttribute.Normal) <> "" Then
                            Dim sr = System.IO.File.OpenText(vPath & "\Gerados\" & vArq_ret)
                            Dim ArquivoXML As String = sr.ReadToEnd
                            sr.Close()

                            Dim vVersao_aux As String = ""
                            ' vVersao_aux is read from the invoice content itself and selects the
                            ' procNFe schema. It is independent of the mnVersao setting that fills
                            ' the version attributes.
                            vVersao_aux = gFunPegaVersao(ArquivoXML)

                            Dim vId As String = ""

                            ' gFunPegaXML returns the element with its tags, as its verbatim
                            ' writes into the file below show. The 7 and 8 characters trimmed
                            ' match the lengths of "<nProt>" and "</nProt>". For example,
                            ' "<nProt>123</nProt>" becomes "123</nProt>", then "123", then
                            ' "ID123".
                            vRetorno = gFunPegaXML(vRetorno, "infProt")
                            vId = gFunPegaXML(vRetorno, "nProt")
                            vId = Mid(vId, 8)
                            vId = Mid(vId, 1, Len(vId) - 8)
                            vId = "ID" & vId

                            Dim oGravarConteudoNFE As System.IO.StreamWriter
                            oGravarConteudoNFE = System.IO.File.CreateText(vPath & "\Autorizados\" & vArq_ret)
                            oGravarConteudoNFE.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            oGravarConteudoNFE.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")
                            oGravarConteudoNFE.Write(ArquivoXML)
                            oGravarConteudoNFE.Write("<protNFe versao=""" & mnVersao & """>")
                            oGravarConteudoNFE.Write("<infProt Id=""" & vId & """>")
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "tpAmb"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "verAplic"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "chNFe"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "dhRecbto"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "nProt"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "digVal"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "cStat"))
                            oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "xMotivo"))
                            oGravarConteudoNFE.Write("</infProt>")
                            oGravarConteudoNFE.Write("</protNFe>")
                            oGravarConteudoNFE.Write("</nfeProc>")
                            oGravarConteudoNFE.Close()
                            '---------------------------------------------------------------------------------
                            '--------------------------------------------------------------------------------
                            ' VALIDAÇÃO
                            '--------------------------------------------------------------------------------
                            If vVersao_aux = "4.00" Then
                                ' Picks the schema from the file's version: 4.00 and 3.10 have
                                ' their own schemas, and any other value uses the 2.00 schema.
                                vArq_xsd = "schemas\v4.00\procNFe_v4.00.xsd"

                            ElseIf vVersao_aux = "3.10" Then
                                vArq_xsd = "schemas\v3.10\procNFe_v3.10.xsd"
                            Else
                                vArq_xsd = "schemas\v2.00\procNFe_v2.00.xsd"
                            End If

                            ' A validation failure only shows a message box and skips storing the
                            ' XML. The function still runs the final invoice update and returns
                            ' True.
                            If Not mFunValidaXML(vPath & "\Autorizados\" & vArq_ret, _
                                                 vPathAPL & "\" & vArq_xsd) Then
                                MsgBox("Erro na validação do XML (" & vArq_xsd & "): " & msErroStrCen)
                            Else
                                ' GRAVA NO BANCO DE DADOS O XML AUTORIZADO DE USO
                                mSubGravaXMLAut(vSeqReg, _
                                                vPath & "\Autorizados\" & vArq_ret)
                            End If
                        End If
                        '--------------------------------
                    Else
                        '--------------------------------
                        'pasta AUTORIZADOS
                        Dim sr = System.IO.File.OpenText(vPath & "\Autorizados\" & vArq_ret)
                        ' The authorized file already exists. A case-insensitive search for
                        ' "infProt" decides whether it already carries the protocol.
                        Dim ArquivoXML As String = sr.ReadToEnd
                        sr.Close()

                        Dim vVersao_aux As String = ""
                        vVersao_aux = gFunPegaVersao(ArquivoXML)

                        If InStr(ArquivoXML, _
                                 "infProt", _
                                 CompareMethod.Text) = 0 Then
                            If MsgBox("Arquivo de NFe sem numero do protocolo, deseja incluir ?", _
                                      MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                                'muda o nome. 
                                My.Computer.FileSystem.RenameFile(vPath & "\Autorizados\" & vArq_ret, _
                                                                  "TMP_" & vArq_ret)
                                ' The original file is kept aside under a "TMP_" prefix, and a new
                                ' file with the same name is written from the content read before
                                ' the rename. If the user declines, the file stays as it is and is
                                ' still validated and stored below.
                                Dim vId As String = ""

                                vRetorno = gFunPegaXML(vRetorno, "infProt")
                                vId = gFunPegaXML(vRetorno, "nProt")
                                vId = Mid(vId, 8)
                                vId = Mid(vId, 1, Len(vId) - 8)
                                vId = "ID" & vId
                                Dim oGravarConteudoNFE As System.IO.StreamWriter
                                oGravarConteudoNFE = System.IO.File.CreateText(vPath & "\Autorizados\" & vArq_ret)
                                oGravarConteudoNFE.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                                oGravarConteudoNFE.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")
                                oGravarConteudoNFE.Write(ArquivoXML)
                                oGravarConteudoNFE.Write("<protNFe versao=""" & mnVersao & """>")
                                oGravarConteudoNFE.Write("<infProt Id=""" & vId & """>")
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "tpAmb"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "verAplic"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "chNFe"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "dhRecbto"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "nProt"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "digVal"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "cStat"))
                                oGravarConteudoNFE.Write(gFunPegaXML(vRetorno, "xMotivo"))
                                oGravarConteudoNFE.Write("</infProt>")
                                oGravarConteudoNFE.Write("</protNFe>")
                                oGravarConteudoNFE.Write("</nfeProc>")
                                oGravarConteudoNFE.Close()
                            End If
                        End If
                        '--------------------------------------------------------------------------------
                        ' VALIDAÇÃO
                        '--------------------------------------------------------------------------------
                        If vVersao_aux = "4.00" Then
                            ' Uses the same schema choice as the Gerados path, based on the
                            ' version read from the existing file.
                            vArq_xsd = "schemas\v4.00\procNFe_v4.00.xsd"

                        ElseIf vVersao_aux = "3.10" Then
                            vArq_xsd = "schemas\v3.10\procNFe_v3.10.xsd"
                        Else
                            vArq_xsd = "schemas\v2.00\procNFe_v2.00.xsd"
                        End If

                        ' As in the other path, a failed validation is only reported, and a valid
                        ' file is stored against vSeqReg.
                        If Not mFunValidaXML(vPath & "\Autorizados\" & vArq_ret, _
                                             vPathAPL & "\" & vArq_xsd) Then
                            MsgBox("Erro na validação do XML (" & vArq_xsd & "): " & msErroStrCen)
                        Else
                            ' GRAVA NO BANCO DE DADOS O XML AUTORIZADO DE USO
                            mSubGravaXMLAut(vSeqReg, _
                                            vPath & "\Autorizados\" & vArq_ret)
                        End If
                    End If

                    ' When a returned event set vCanc, the invoice row gets FlaCanc and the
                    ' reason. Otherwise it gets StatusNFE 99 plus digVal, the receipt time, the
                    ' protocol and the reason.
                    If vCanc Then
                        vSql += "UPDATE "
                        vSql += "   stMovNotaVda "
                        vSql += "SET "
                        vSql += "   FlaCanc   = 1, "
                        vSql += "   MotivoNFe = '" & gFunTrataAspa(vcStat & "-" & vxMotivo) & "' "
                        vSql += "WHERE "
                        vSql += "   SeqReg = " & Trim(vSeqReg) & " "
                    Else
                        vSql = ""

                        vSql += "UPDATE "
                        vSql += "   StMovNotaVda "
                        vSql += "SET "
                        vSql += "   StatusNFE     = 99, "
                        vSql += "   DigVal        = '" & gFunTrataAspa(vdigVal) & "', "
                        ' The receipt time is converted to the "yyyyMMdd HH:mm:ss" format used for
                        ' the event times.
                        vSql += "   dhRecbto       = '" & Format(DateValue(vdhRecbto), "yyyyMMdd") & " " & Format(TimeValue(vdhRecbto), "HH:mm:ss") & "', "
                        vSql += "   vnProt        = '" & gFunTrataAspa(vnProt) & "', "
                        vSql += "   MotivoNFe     = '" & gFunTrataAspa(vcStat & "-" & vxMotivo) & "' "
                        vSql += "WHERE "
                        vSql += "   SeqReg = " & Trim(vSeqReg) & " "
                    End If

                    ' Runs the final update and closes the connection. The True return value was
                    ' already set when cStat 100 was recognized.
                    gSubExecutaSQL(gDbSys, vSql, True)

                    gDbSys.Close()

                    Exit Function
                ElseIf vcStat = "101" Or vcStat = "218" Then
                    ' For 101 and 218, the first nProt in the response is stored in vnProtCanc
                    ' together with FlaCanc and the reason, and the function returns True.
                    gFunConsultaNFE = True
                    vMsgErro = vcStat & "-" & vxMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, _
                                           mnTipAmb, _
                                           vVerPro)
                    Dim vnProt As String
                    vnProt = retornows.GetElementsByTagName("nProt").Item(0).InnerText

                    vSql = ""
                    vSql += "UPDATE "
                    vSql += "   stMovNotaVda "
                    vSql += "SET "
                    vSql += "   FlaCanc    = 1, "
                    vSql += "   vnProtCanc = '" & gFunTrataAspa(vnProt) & "', "
                    vSql += "   MotivoNFe  = '" & gFunTrataAspa(vcStat & "-" & vxMotivo) & "' "
                    vSql += "WHERE "
                    vSql += "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vSql, True)
                    gDbSys.Close()
                    Exit Function
                ElseIf vcStat = "151" Or vcStat = "155" Or vcStat = "220" Then
                    ' For these codes, only FlaCanc and MotivoNFe are written to the invoice row,
                    ' and the function returns True.
                    gFunConsultaNFE = True
                    vMsgErro = vcStat & "-" & vxMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, _
                                           mnTipAmb, _
                                           vVerPro)
                    vSql = ""
                    vSql += "UPDATE "
                    vSql += "   stMovNotaVda "
                    vSql += "SET "
                    vSql += "   FlaCanc   = 1, "
                    vSql += "   MotivoNFe = '" & gFunTrataAspa(vcStat & "-" & vxMotivo) & "' "
                    vSql += "WHERE "
                    vSql += "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vSql, True)
                    gDbSys.Close()
                    Exit Function
                ElseIf vcStat = "102" Or vcStat = "206" Then
                    ' Same update as the previous branch for 102 and 206: FlaCanc plus the code
                    ' and reason, then True.
                    gFunConsultaNFE = True
                    vMsgErro = vcStat & "-" & vxMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, _
                                           mnTipAmb, _
                                           vVerPro)
                    vSql = ""
                    vSql += "UPDATE "
                    vSql += "   stMovNotaVda "
                    vSql += "SET "
                    vSql += "   FlaCanc   = 1, "
                    vSql += "   MotivoNFe = '" & gFunTrataAspa(vcStat & "-" & vxMotivo) & "' "
                    vSql += "WHERE "
                    vSql += "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vSql, True)
                    gDbSys.Close()
                    Exit Function
                ElseIf vcStat = "110" Or vcStat = "205" Or vcStat = "301" Or vcStat = "302" Or vcStat = "303" Then
                    ' Same update for 110, 205, 301, 302 and 303. No protocol or event data is
                    ' stored for these codes.
                    gFunConsultaNFE = True
                    vMsgErro = vcStat & "-" & vxMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, _
                                           mnTipAmb, _
                                           vVerPro)
                    vSql = ""
                    vSql += "UPDATE "
                    vSql += "   stMovNotaVda "
                    vSql += "SET "
                    vSql += "   FlaCanc   = 1, "
                    vSql += "   MotivoNFe = '" & gFunTrataAspa(vcStat & "-" & vxMotivo) & "' "
                    vSql += "WHERE "
                    vSql += "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vSql, True)
                    gDbSys.Close()
                    Exit Function
                Else

                    ' *****************************************************************************8
                    ' ( CRIMINAR CONSULTA NFE CANCELADA, CANCELADA(ANULACAO), OUTROS CODIGOS)
                    ' *****************************************************************************8

                    gDbSys.Close()
                    ' Any other cStat writes nothing to the database. The function returns False
                    ' with the code and reason as the message.
                    gFunConsultaNFE = False
                    vMsgErro = vcStat & "-" & vxMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, _
                                           mnTipAmb, _
                                           vVerPro)
                End If

            Catch ex As Exception
                ' Catches failures anywhere in sending, parsing, file handling or late binding.
                ' The connection is closed and the exception text is returned with the "Envio
                ' Retorno : " prefix.
                gDbSys.Close()
                gFunConsultaNFE = False
                vMsgErro = "Envio Retorno : " & ex.Message
                vMsgErro = gFunMsgErro(vMsgErro, _
                                       mnTipAmb, _
                                       vVerPro)
                Exit Function
            End Try
            '========================================================================================

            '========================================================================================
            ' Fim do Envio do Xml
            '========================================================================================

        Else
            ' Reached when gSubOpenDynaset could not run the invoice query. The connection is
            ' closed and a fixed message is returned with False.
            gDbSys.Close()
            gFunConsultaNFE = False
            vMsgErro = "Erro ao abrir a tabela de Nota Fiscal"
            vMsgErro = gFunMsgErro(vMsgErro, _
                                   mnTipAmb, _
                                   vVerPro)
            Exit Function
        End If


    End Function

End Class
