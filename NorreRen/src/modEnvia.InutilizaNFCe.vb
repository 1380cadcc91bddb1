' Requests that a range of NFC-e numbers be made unusable (inutilizados) and archives the
' authority's reply, all in one long function. The function picks the company, reads its CNPJ and
' state code from the database, writes an inutNFe request into the Temporario folder, signs it,
' validates it against a version-specific schema and posts it through a late-bound service client.
' When status 102 comes back, it builds a ProcInutNFe file in Autorizados and stores that file's
' text in StMovInutilizaNFe. It sets the shared globals gnSeqEmp, mnTipAmb, mnVersao and the login
' fields before using them, and Option Compare Text makes its string comparisons case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.SqlClient
Imports NorreRen.AssinaXML

Partial Public Class modEnvia

    ''' <summary>
    ''' Returns True only when the service answers cStat 102. Every exit, successful or not, leaves
    ''' a message in vMsgErro after passing it through gFunMsgErro with the environment and vVerPro.
    ''' The number, series and year arguments are strings and go into the XML as given.
    ''' </summary>
    Public Function gFunInutilizaNFCe(vServer As String, vDataBase As String, vLogin As String, vSenha As String, vVerPro As String, vAno As String, vModelo As String, vSerie As String, vNumIni As String, vNumFim As String, vMotInut As String, ByRef vMsgErro As String, Optional vSeqEmp As Integer = 1, Optional vSeqEmp_loja As Integer = 0) As Boolean

        Dim sCNPJEmp As String
        Dim sCodIBGE As String
        Dim sIdInutiliz As String

        Dim sArquivoXSD As String = ""
        Dim sPathApp As String = My.Application.Info.DirectoryPath
        Dim sPathNFe As String
        Dim sArqInut As String = ""
        Dim sArqRetInut As String = ""


        ' A nonzero vSeqEmp_loja overrides vSeqEmp. The same value then selects the per-company
        ' registry entries and decides which table the company query reads.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        gURL_NfeInutilizacao = gFunPegaRegistro("NFCeInutilizacao", "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeInutilizacao2.asmx")

        sPathNFe = gFunPegaRegistro("NFCe_Path", "C:\ValvoRio", gnSeqEmp)


        ' Both folders must exist before XmlWriter.Create and File.CreateText write into
        ' Temporario, because neither call creates missing directories.
        If Not Directory.Exists(sPathNFe) Then
            My.Computer.FileSystem.CreateDirectory(sPathNFe)
        End If
        If Not Directory.Exists(sPathNFe + "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(sPathNFe + "\Temporario")
        End If

        ' Both values are kept as strings and compared as text. Later steps only recognise
        ' versions "4.00", "3.10" and "2.00".
        mnTipAmb = gFunPegaRegistro("NFCeTipAmb", "2")
        mnVersao = gFunPegaRegistro("NFCeVersao", "2.00")

        ' Environment "2" asks for confirmation. Answering anything but Yes ends the call with
        ' False before the database is touched.
        If mnTipAmb = "2" Then
            If MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFCe e mude para ambiente de produção, deseja continuar ?",
                   MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                gFunInutilizaNFCe = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If

        ' ServicePointManager.SecurityProtocol is process-wide, so this choice also applies to any
        ' other HTTPS calls this process makes afterwards.
        If mnVersao = "4.00" Then
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Else
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
        End If


        ' These globals are assigned before gSubAbreDatabase runs, so the connection in gDbSys is
        ' opened with the caller's credentials.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        gSubAbreDatabase()

        Dim sqlReader As SqlDataReader = Nothing
        Dim sSQL As String = ""
        Dim oCertificado As New X509Certificate2

        Dim sMsgErro As String = ""
        Dim objnfeinutilizacaonf2 As Object

        sSQL = ""
        ' The LEFT JOIN keeps the company row even when its UF has no SysEstado match. In that
        ' case CodIBGE comes back empty and is rejected further down.
        If vSeqEmp_loja = 0 Then
            sSQL = sSQL + "SELECT "
            sSQL = sSQL + "   SysEmpresa.DocCGC, "
            sSQL = sSQL + "   SysEstado.CodIBGE "
            sSQL = sSQL + "FROM "
            sSQL = sSQL + "   SysEmpresa "
            sSQL = sSQL + "   LEFT JOIN SysEstado  "
            sSQL = sSQL + "      ON SysEstado.UF = SysEmpresa.EndUFE "
            sSQL = sSQL + "WHERE "
            sSQL = sSQL + "   SysEmpresa.SeqReg = " & Str(gnSeqEmp) & " "
        Else
            sSQL = sSQL + "SELECT "
            sSQL = sSQL + "   SysEmpresa_loja.DocCGC, "
            sSQL = sSQL + "   SysEstado.CodIBGE "
            sSQL = sSQL + "FROM "
            sSQL = sSQL + "   SysEmpresa_loja  "
            sSQL = sSQL + "   LEFT JOIN SysEstado  "
            sSQL = sSQL + "      ON SysEstado.UF = SysEmpresa_loja.EndUFE "
            sSQL = sSQL + "WHERE "
            sSQL = sSQL + "   SysEmpresa_loja.CodLoj = " & Str(gnSeqEmp) & " "
        End If

        If gSubOpenDynaset(gDbSys, sSQL, sqlReader) Then
            If Not sqlReader.Read Then
                sqlReader.Close()
                gDbSys.Close()
                gFunInutilizaNFCe = False
                vMsgErro = "Empresa não cadastrada"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            Else

                ' Each early exit here closes both the reader and gDbSys before returning.
                If gFunMostra(sqlReader, "DocCGC") = "" Then
                    gFunInutilizaNFCe = False
                    vMsgErro = "CNPJ não cadastrada"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    sqlReader.Close()
                    gDbSys.Close()
                    Exit Function
                End If

                If gFunMostra(sqlReader, "CodIBGE") = "" Then
                    gFunInutilizaNFCe = False
                    vMsgErro = "UF não cadastrada"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    sqlReader.Close()
                    gDbSys.Close()
                    Exit Function
                End If

                sCNPJEmp = gFunMostra(sqlReader, "DocCGC")
                sCodIBGE = gFunMostra(sqlReader, "CodIBGE")

                ' The Id joins state code, year, CNPJ and model with the series padded to 3 digits
                ' and both numbers padded to 9. For example, vSerie "1", vNumIni "15" and vNumFim
                ' "20" add "001000000015000000020". Val returns 0 for non-numeric text, which
                ' gives zeros.
                sIdInutiliz = sCodIBGE & vAno & sCNPJEmp & vModelo & Format(Val(vSerie), "000") & Format(Val(vNumIni), "000000000") & Format(Val(vNumFim), "000000000")

                ' The request and reply file names both derive from the Id, so repeating a range
                ' overwrites the earlier files.
                sArqInut = sIdInutiliz + "-ped-inu.xml"
                sArqRetInut = sIdInutiliz + "-inu.xml"


                Dim xmlConfigs As XmlWriterSettings
                xmlConfigs = New XmlWriterSettings()
                xmlConfigs.Encoding = Encoding.UTF8
                xmlConfigs.Indent = True
                xmlConfigs.IndentChars = "  "
                ' No XML declaration is written, so the file holds only the inutNFe element that
                ' is later read back, signed and embedded.
                xmlConfigs.OmitXmlDeclaration = True

                Dim xmlGravador As XmlWriter = XmlWriter.Create(sPathNFe + "\Temporario\" + sArqInut, xmlConfigs)

                ' For any version other than the three listed, no versao attribute is written.
                xmlGravador.WriteStartElement("inutNFe", "http://www.portalfiscal.inf.br/nfe")
                If (mnVersao = "4.00") Then
                    xmlGravador.WriteAttributeString("versao", "4.00")
                ElseIf (mnVersao = "3.10") Then
                    xmlGravador.WriteAttributeString("versao", "3.10")
                ElseIf (mnVersao = "2.00") Then
                    xmlGravador.WriteAttributeString("versao", "2.00")
                End If
                xmlGravador.WriteStartElement("infInut")
                ' The "ID" prefix goes only into the attribute. The file names use the bare Id.
                xmlGravador.WriteAttributeString("Id", "ID" + sIdInutiliz)

                xmlGravador.WriteStartElement("tpAmb")
                xmlGravador.WriteString(mnTipAmb)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("xServ")
                xmlGravador.WriteString("INUTILIZAR")
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("cUF")
                xmlGravador.WriteString(sCodIBGE)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("ano")
                xmlGravador.WriteString(vAno)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("CNPJ")
                xmlGravador.WriteString(sCNPJEmp)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("mod")
                xmlGravador.WriteString(vModelo)
                xmlGravador.WriteEndElement()

                ' Unlike the Id, these elements carry the caller's strings unpadded.
                xmlGravador.WriteStartElement("serie")
                xmlGravador.WriteString(vSerie)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("nNFIni")
                xmlGravador.WriteString(vNumIni)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("nNFFin")
                xmlGravador.WriteString(vNumFim)
                xmlGravador.WriteEndElement()

                xmlGravador.WriteStartElement("xJust")
                ' The justification passes through gFunRetHTML here, while the database insert
                ' later stores the raw vMotInut.
                xmlGravador.WriteString(gFunRetHTML(vMotInut))
                xmlGravador.WriteEndElement()

                xmlGravador.WriteEndElement()
                xmlGravador.WriteEndElement()

                xmlGravador.Flush()
                xmlGravador.Close()
                sqlReader.Close()

                ' The finished file is read back as text because Assinar works on a string buffer,
                ' not on the writer.
                Dim objReadArq As StreamReader = File.OpenText(sPathNFe + "\Temporario\" + sArqInut)
                Dim sBuffer As String = objReadArq.ReadToEnd()
                objReadArq.Close()

                Dim objCertificado As New AssinaturaDigital
                Dim objCertificado2 As New Certificado

                Dim sSerial As String = ""

                sSerial = gFunPegaRegistro("cert", "", gnSeqEmp)
                ' The certificate is looked up by the serial stored for this company.
                oCertificado = objCertificado2.BuscaNroSerie(sSerial, sMsgErro)

                ' On a lookup error the stored serial is reset to "" before failing.
                If sMsgErro <> "" Then
                    gFunGravaRegistro("cert", "", gnSeqEmp)
                    gFunInutilizaNFCe = False
                    vMsgErro = "Erro na assinatura eletronica: " & sMsgErro
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                Dim nRet As Integer = objCertificado.Assinar(sBuffer, "infInut", oCertificado)

                ' The signed text replaces the request file only when Assinar returns 0. Otherwise
                ' the unsigned file stays in place for validation and sending.
                If nRet = 0 Then
                    Dim objGravarXML As StreamWriter = File.CreateText(sPathNFe + "\Temporario\" + sArqInut)
                    objGravarXML.Write(objCertificado.XMLStringAssinado)
                    objGravarXML.Close()
                End If

                ' For an unrecognised version sArquivoXSD stays "", so the schema path is just the
                ' application folder.
                If mnVersao = "4.00" Then
                    sArquivoXSD = "schemas\v4.00\inutNFe_v4.00.xsd"
                ElseIf mnVersao = "3.10" Then
                    sArquivoXSD = "schemas\v3.10\inutNFe_v3.10.xsd"
                ElseIf mnVersao = "2.00" Then
                    sArquivoXSD = "schemas\v2.00\inutNFe_v2.00.xsd"
                End If

                If Not mFunValidaXML(sPathNFe + "\Temporario\" + sArqInut, sPathApp & "\" & sArquivoXSD) Then
                    gFunInutilizaNFCe = False
                    vMsgErro = "Erro na validação do XML (" & sArquivoXSD & "): " & msErroStrCen
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                ' Only "4.00" gets the NFeInutilizacao4 client; every other version uses
                ' NfeInutilizacao2. The variable is typed Object, so ClientCertificates,
                ' nfeCabecMsgValue and the send methods are resolved at run time.
                If mnVersao = "4.00" Then
                    objnfeinutilizacaonf2 = New NFeInutilizacao4
                Else
                    objnfeinutilizacaonf2 = New NfeInutilizacao2
                End If

                objnfeinutilizacaonf2.ClientCertificates.Add(oCertificado)

                ' The nfeCabecMsg header with the state code and data version is attached only for
                ' version 3.10.
                If mnVersao = "3.10" Then
                    Dim objCabec As New nfeCabecMsg
                    objCabec.cUF = sCodIBGE
                    objCabec.versaoDados = mnVersao
                    objnfeinutilizacaonf2.nfeCabecMsgValue = objCabec
                End If

                Dim RetornoWS As String = String.Empty

                Try

                    Dim xmldoc As XmlDocument = New XmlDocument
                    Dim xmlnode As Object = New Object

                    ' The request is reloaded from disk so that the signed file content is what
                    ' gets sent as the DocumentElement.
                    xmldoc.Load(sPathNFe + "\Temporario\" + sArqInut)

                    If (mnVersao = "4.00") Then
                        xmlnode = objnfeinutilizacaonf2.nfeInutilizacaoNF4(xmldoc.DocumentElement)
                    Else
                        xmlnode = objnfeinutilizacaonf2.nfeInutilizacaoNF2(xmldoc.DocumentElement)
                    End If

                    ' If cStat or xMotivo is missing from the reply, Item(0) yields Nothing and
                    ' reading InnerText throws. The Catch below then reports that as an "Envio
                    ' Retorno" error.
                    Dim sStatus As String = xmlnode.GetElementsByTagName("cStat").Item(0).InnerText
                    Dim sMotivo As String = xmlnode.GetElementsByTagName("xMotivo").Item(0).InnerText


                    Dim XmlRetorno As String = xmlnode.InnerXml

                    ' Only status 102 counts as success; any other status ends in the Else branch
                    ' with "status-motivo" as the message.
                    If sStatus = "102" Then

                        Dim cProt As String = xmlnode.GetElementsByTagName("nProt").Item(0).InnerText
                        Dim dhRecbto As String = xmlnode.GetElementsByTagName("dhRecbto").Item(0).InnerText

                        ' The result is set to True before the archive file and database insert
                        ' are written. An exception in those later steps reaches the Catch and
                        ' turns the result back to False.
                        gFunInutilizaNFCe = True
                        vMsgErro = sStatus + "-" + sMotivo + " Protocolo: " + cProt
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                        'SALVANDO O PROTOCOLO COM O XML ASSINADO E AUTORIZADO DENTRO DA PASTA 'filename'
                        XmlRetorno = xmlnode.InnerXml

                        Dim arquivoNome As String = sIdInutiliz + "-procInutNFe.xml"
                        ' The reply is narrowed to its infInut part so that the field extractions
                        ' below read from that block.
                        XmlRetorno = gFunPegaXML(XmlRetorno, "infInut")

                        ' Escrever o arquivo
                        objReadArq = File.OpenText(sPathNFe + "\Temporario\" + sArqInut)
                        ' The signed request is read again so it can be nested verbatim inside
                        ' ProcInutNFe.
                        sBuffer = objReadArq.ReadToEnd()
                        objReadArq.Close()

                        If Not Directory.Exists(sPathNFe + "\Autorizados") Then My.Computer.FileSystem.CreateDirectory(sPathNFe + "\Autorizados")
                        Dim objGravarXML2 As StreamWriter = File.CreateText(sPathNFe + "\Autorizados\" + arquivoNome)

                        ' The archive is assembled by plain string concatenation: the wrapper, the
                        ' signed request, then a retInutNFe/infInut block rebuilt from the reply
                        ' fields in this fixed order.
                        objGravarXML2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                        objGravarXML2.Write("<ProcInutNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" + mnVersao + """>")

                        objGravarXML2.Write(sBuffer)

                        objGravarXML2.Write("<retInutNFe versao=""" + mnVersao + """>")

                        objGravarXML2.Write("<infInut>")

                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "tpAmb"))
                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "verAplic"))
                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "cStat"))
                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "xMotivo"))
                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "cUF"))
                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "dhRecbto"))
                        objGravarXML2.Write(gFunPegaXML(XmlRetorno, "nProt"))

                        objGravarXML2.Write("</infInut>")

                        objGravarXML2.Write("</retInutNFe>")

                        objGravarXML2.Write("</ProcInutNFe>")

                        objGravarXML2.Close()

                        ' The finished archive is read back so that the database row holds exactly
                        ' the text written to disk.
                        objReadArq = File.OpenText(sPathNFe + "\Autorizados\" + arquivoNome)
                        sBuffer = objReadArq.ReadToEnd()
                        objReadArq.Close()

                        Dim myCommand As New SqlCommand
                        sSQL = ""
                        sSQL = sSQL + "INSERT INTO StMovInutilizaNFe "
                        sSQL = sSQL + "   (SeqEmp, DtaEnt, cUF,ano,CNPJ,ModNFe,serie,nNFIni,nNFFin,xJust, ArqXML)"
                        sSQL = sSQL + "VALUES "
                        ' SeqEmp is inlined with Str, which puts a leading space before positive
                        ' numbers; the other values travel as parameters.
                        sSQL = sSQL + "   (" & Str(gnSeqEmp) & ", GETDATE(), @cUF, @ano, @CNPJ, @ModNFe,"
                        sSQL = sSQL + "    @serie, @nNFIni, @nNFFin, @xJust, @arqNfe)"

                        myCommand.CommandText = (sSQL)
                        myCommand.Parameters.AddWithValue("@cUF", sCodIBGE)
                        myCommand.Parameters.AddWithValue("@ano", vAno)
                        myCommand.Parameters.AddWithValue("@CNPJ", sCNPJEmp)
                        myCommand.Parameters.AddWithValue("@ModNFe", vModelo)
                        myCommand.Parameters.AddWithValue("@serie", vSerie)
                        myCommand.Parameters.AddWithValue("@nNFIni", vNumIni)
                        myCommand.Parameters.AddWithValue("@nNFFin", vNumFim)
                        myCommand.Parameters.AddWithValue("@xJust", vMotInut)
                        ' The archive text is bound as SqlDbType.Text instead of through
                        ' AddWithValue, so the full XML goes in as a text value.
                        myCommand.Parameters.Add("@arqNfe", SqlDbType.Text)
                        myCommand.Parameters("@arqNfe").Value = (sBuffer)
                        myCommand.Connection = (gDbSys)
                        myCommand.ExecuteNonQuery()
                        myCommand = Nothing

                        sBuffer = Nothing
                        objReadArq = Nothing

                        If mnVersao = "4.00" Then
                            sArquivoXSD = "schemas\v4.00\procInutNFe_v4.00.xsd"
                        ElseIf mnVersao = "3.10" Then
                            sArquivoXSD = "schemas\v3.10\procInutNFe_v3.10.xsd"
                        ElseIf mnVersao = "2.00" Then
                            sArquivoXSD = "schemas\v2.00\procInutNFe_v2.00.xsd"
                        End If

                        ' A schema failure of the archive only shows a message box. The function
                        ' still returns True, and the row already written stays in place.
                        If Not mFunValidaXML(sPathNFe + "\Autorizados\" + arquivoNome, sPathApp & "\" & sArquivoXSD) Then
                            MsgBox("Erro na validação do XML (" & sArquivoXSD & "): " & msErroStrCen)
                        End If

                    Else
                        ' Rejected replies close the connection and return the authority's status
                        ' and reason.
                        gDbSys.Close()

                        gFunInutilizaNFCe = False
                        vMsgErro = sStatus + "-" + sMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If

                Catch ex As System.Exception
                    ' Any exception from loading, sending, parsing, writing or inserting ends here
                    ' with the exception message as the error.
                    gDbSys.Close()

                    gFunInutilizaNFCe = False
                    vMsgErro = "Envio Retorno : " + ex.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End Try

            End If
        Else
            ' This branch runs when gSubOpenDynaset returns False, before any file or XML has been
            ' written.
            gDbSys.Close()
            gFunInutilizaNFCe = False
            vMsgErro = "Erro ao abrir a tabela da Empresa"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

    End Function


End Class
