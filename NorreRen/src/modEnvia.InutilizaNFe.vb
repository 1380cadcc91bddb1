' Requests the cancellation of a range of unused invoice numbers for one company, and records the
' result when the service approves it. gFunInutilizaNFE reads settings through gFunPegaRegistro,
' opens the database from the connection arguments, looks up the company's tax number and state
' code, and writes the request XML into the Temporario folder. That file is then signed with the
' configured certificate, checked against a versioned XSD, and sent through a version-specific
' service proxy. On status 102 it writes a combined request-plus-response file under Autorizados,
' stores it in StMovInutilizaNFe and validates it. Option Compare Text makes the string tests on
' version and status case-insensitive.
Option Compare Text

Imports System.Net.Mail
Imports NorreRen.ServicePointManager
Imports System.ServiceModel
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Web.Services.Protocols
Imports BarcodeLib
Imports NorreRen.BarcodeLib
Imports System.Media
Imports System.Web.Mail
Imports System.Web.Mail.SmtpMail
Imports System.Security.Cryptography.Pkcs
Imports System.Xml.Serialization
Imports NorreRen.AssinaXML
Imports NorreRen.TipCertificadoDigital
Imports NorreRen.AuthReturn
Imports NorreRen.VersaoXML

Partial Public Class modEnvia

    ''' <summary>
    ''' Returns True only when the service answers 102. vMsgErro carries the result text on both
    ''' success and failure, always passed through gFunMsgErro, and vSeqEmp selects the company row
    ''' and the per-company settings.
    ''' </summary>
    Function gFunInutilizaNFE(vServer As String, vDataBase As String, vLogin As String, vSenha As String, _
                                vVerPro As String, vAno As String, vModelo As String, vSerie As String, _
                                vNumIni As String, vNumFim As String, vMotInut As String, _
                                ByRef vMsgErro As String, _
                                Optional ByVal vSeqEmp As Integer = 1) As Boolean

        ' gnSeqEmp must be set first, because the Path and cert settings and the company query
        ' below all read it, while the TipAmb and Versao settings are read with a fixed 1.
        gnSeqEmp = vSeqEmp

        Dim vSchemaVersao As String

        Dim vCnpj As String

        vSchemaVersao = ""

        gURL_NfeInutilizacao = gFunPegaRegistro("NfeInutilizacao", "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeInutilizacao2.asmx", 1)
        Dim vCaminhoExeArq As String

        vCaminhoExeArq = My.Application.Info.DirectoryPath

        Dim vPathArq As String
        Dim vArqPedNome As String
        Dim vArqXMLAssinado As String
        Dim vArqNome As String

        vPathArq = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)

        vArqPedNome = ""
        vArqNome = ""

        ' Both folders are created up front because the request file is written into Temporario
        ' before any network call.
        If Not Directory.Exists(vPathArq) Then
            My.Computer.FileSystem.CreateDirectory(vPathArq)
        End If

        If Not Directory.Exists(vPathArq & "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(vPathArq & "\Temporario")
        End If

        mnTipAmb = gFunPegaRegistro("TipAmb", "2", 1)
        mnVersao = gFunPegaRegistro("Versao", "2.00", 1)

        ' mnTipAmb "2" is the test environment. Answering No returns False before the database is
        ' opened or any XML is written.
        If mnTipAmb = "2" Then
            If MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFe e mude para ambiente de produção, deseja continuar ?", vbYesNo) = vbYes Then
            Else
                gFunInutilizaNFE = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If

        ' SecurityProtocol is process-wide, so this choice affects every later HTTPS call in the
        ' program: 4.00 allows TLS 1.2 only, while older versions also allow TLS 1.0 and 1.1.
        If mnVersao = "4.00" Then
            Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Else
            Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
        End If

        ' gSubAbreDatabase opens gDbSys from these globals, so they must be assigned before the
        ' call.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase
        gSubAbreDatabase()

        'DECLARAÇÃO DUS VARIÁVEIS QUE PREENCHEM A CHAVE DA INUTILIZAÇÃO
        'cUF (Codigo do estado da inutilização) - FATO => CNPJ DA EMPRESA
        'ano - FATO => VEM DO S.O.
        'CNPJ  (CNPJ DA EMPRESA) - FATO => CNPJ DA EMPRESA
        'modelo - FATO => VEM DO S.O.
        'Serie - FATO => VEM DO S.O.
        'nNFIni (NUMERO INICIAL) - FATO => DA NOTA FISCAL DE SAIDA
        'nNFFin (NUMERO FINAL) - FATO => DA NOTA FISCAL DE SAIDA

        Dim vDbRst As SqlClient.SqlDataReader

        Dim vSQL As String

        Dim vUF As String
        Dim vNFeChave As String

        Dim vCertificado As New X509Certificate2

        Dim vErroCert As String = ""

        vSchemaVersao = ""

        vSQL = ""
        vSQL = vSQL & "SELECT "
        vSQL = vSQL & "   SysEmpresa.DocCGC, "
        vSQL = vSQL & "   SysEstado.CodIBGE "
        vSQL = vSQL & "FROM "
        vSQL = vSQL & "   SysEmpresa "
        vSQL = vSQL & "   LEFT JOIN SysEstado  "
        vSQL = vSQL & "      ON SysEstado.UF = SysEmpresa.EndUFE "
        vSQL = vSQL & "WHERE "
        ' Str puts a leading space before a non-negative number, which SQL ignores. The LEFT JOIN
        ' keeps the company row even when its UF matches no state, which leaves CodIBGE empty so
        ' it is caught below.
        vSQL = vSQL & "   SysEmpresa.SeqReg = " & Str(gnSeqEmp) & " "

        If gSubOpenDynaset(gDbSys, vSQL, vDbRst) Then
            If Not vDbRst.Read() Then
                vDbRst.Close()
                gDbSys.Close()
                gFunInutilizaNFE = False
                vMsgErro = "Empresa não cadastrada"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Else
                If gFunMostra(vDbRst, "DocCGC", "") = "" Then
                    gFunInutilizaNFE = False
                    vMsgErro = "CNPJ não cadastrada"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    vDbRst.Close()
                    gDbSys.Close()
                    Exit Function
                End If

                If gFunMostra(vDbRst, "CodIBGE", "") = "" Then
                    gFunInutilizaNFE = False
                    vMsgErro = "UF não cadastrada"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    vDbRst.Close()
                    gDbSys.Close()
                    Exit Function
                End If

                vCnpj = gFunMostra(vDbRst, "DocCGC", "")
                vUF = gFunMostra(vDbRst, "CodIBGE", "")

                ' Example: UF "35", ano "24", a 14-digit CNPJ, modelo "55", serie "1" and range
                ' "10" to "20" give "3524" + CNPJ + "55" + "001" + "000000010" + "000000020". Val
                ' turns non-numeric text into 0, so such input pads to all zeros.
                vNFeChave = vUF & vAno & vCnpj & vModelo & Format(Val(vSerie), "000") & Format(Val(vNumIni), "000000000") & Format(Val(vNumFim), "000000000")

                ' Both names derive from the key, so sending the same range again overwrites the
                ' earlier request and response files.
                vArqPedNome = vNFeChave & "-ped-inu.xml"
                vArqNome = vNFeChave & "-inu.xml"

                ' Create the XmlWriterSettings object.
                Dim xws As XmlWriterSettings = New XmlWriterSettings()
                ' Omitting the declaration matters because the request text is later inserted
                ' after the hand-written declaration of the ProcInutNFe file.
                xws.Encoding = Encoding.UTF8
                xws.Indent = True
                xws.IndentChars = "  "
                xws.OmitXmlDeclaration = True
                Dim xw As XmlWriter

                xw = XmlWriter.Create(vPathArq & "\Temporario\" & vArqPedNome, xws)

                xw.WriteStartElement("inutNFe", "http://www.portalfiscal.inf.br/nfe")

                ' Any Versao value other than these three writes no versao attribute, and further
                ' down it leaves the schema path empty.
                If mnVersao = "4.00" Then
                    xw.WriteAttributeString("versao", "4.00")
                ElseIf mnVersao = "3.10" Then
                    xw.WriteAttributeString("versao", "3.10")
                ElseIf mnVersao = "2.00" Then
                    xw.WriteAttributeString("versao", "2.00")
                End If

                xw.WriteStartElement("infInut")
                ' Id is "ID" followed by the same key that prefixes the file names.
                xw.WriteAttributeString("Id", "ID" & vNFeChave)

                xw.WriteStartElement("tpAmb")
                xw.WriteString(mnTipAmb)
                xw.WriteEndElement()

                xw.WriteStartElement("xServ")
                xw.WriteString("INUTILIZAR")
                xw.WriteEndElement()

                xw.WriteStartElement("cUF")
                xw.WriteString(vUF)
                xw.WriteEndElement()

                xw.WriteStartElement("ano")
                xw.WriteString(vAno)
                xw.WriteEndElement()

                xw.WriteStartElement("CNPJ")
                xw.WriteString(vCnpj)
                xw.WriteEndElement()

                xw.WriteStartElement("mod")
                xw.WriteString(vModelo)
                xw.WriteEndElement()

                xw.WriteStartElement("serie")
                ' serie, nNFIni and nNFFin are written exactly as passed, unpadded, unlike their
                ' zero-padded form inside the key.
                xw.WriteString(vSerie)
                xw.WriteEndElement()

                xw.WriteStartElement("nNFIni")
                xw.WriteString(vNumIni)
                xw.WriteEndElement()

                xw.WriteStartElement("nNFFin")
                xw.WriteString(vNumFim)
                xw.WriteEndElement()

                xw.WriteStartElement("xJust")
                xw.WriteString(gFunRetHTML(vMotInut))
                xw.WriteEndElement()

                xw.WriteEndElement() 'Fecha infInut
                xw.WriteEndElement() 'Fecha inutNFe

                xw.Flush()
                xw.Close()

                ' Only the reader is closed here; gDbSys stays open for the insert that follows an
                ' approved response.
                vDbRst.Close()

                Dim objReader As StreamReader
                ' The file is read back as text because the signer takes a string and exposes the
                ' signed result as a string.
                objReader = File.OpenText(vPathArq & "\Temporario\" & vArqPedNome)
                Dim vNFeRetorno_ As String = objReader.ReadToEnd()
                objReader.Close()
                Dim objAssinaXML As New AssinaturaDigital()
                Dim ObjCertificado As New Certificado()
                Dim vNumeroSerie As String = ""

                vNumeroSerie = gFunPegaRegistro("cert", "", gnSeqEmp)

                vCertificado = ObjCertificado.BuscaNroSerie(vNumeroSerie, vErroCert)

                ' A certificate lookup error blanks the stored "cert" setting for this company
                ' before returning False.
                If vErroCert <> "" Then
                    gFunGravaRegistro("cert", "", gnSeqEmp)
                    gFunInutilizaNFE = False
                    vMsgErro = "Erro na assinatura eletronica: " & vErroCert
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                'Chama rotina para assinar o arquivo. Obtém a string assinada para gravação.
                Dim resultado As Integer = objAssinaXML.Assinar(vNFeRetorno_, "infInut", vCertificado, "")

                ' The request file is overwritten with the signed text only when Assinar returns
                ' 0. The validation and sending below read whatever is on disk.
                If resultado = 0 Then
                    ' Grava arquivo assinado
                    Dim objTextWriter As StreamWriter = File.CreateText(vPathArq & "\Temporario\" & vArqPedNome)
                    objTextWriter.Write(objAssinaXML.XMLStringAssinado)
                    objTextWriter.Close()
                End If

                'Validação do XML com os arquivos XSD's
                If mnVersao = "4.00" Then
                    vSchemaVersao = "schemas\v4.00\inutNFe_v4.00.xsd"
                ElseIf mnVersao = "3.10" Then
                    vSchemaVersao = "schemas\v3.10\inutNFe_v3.10.xsd"
                ElseIf mnVersao = "2.00" Then
                    vSchemaVersao = "schemas\v2.00\inutNFe_v2.00.xsd"
                End If

                ' Schemas are resolved relative to the executable's folder. msErroStrCen holds the
                ' validator's message, which is appended for the caller.
                If Not mFunValidaXML(vPathArq & "\Temporario\" & vArqPedNome, vCaminhoExeArq & "\" & vSchemaVersao) Then
                    gFunInutilizaNFE = False
                    vMsgErro = "Erro na validação do XML (" & vSchemaVersao & "): " & msErroStrCen
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                ' Declared as Object so that both proxy types can share one variable.
                ' ClientCertificates, nfeCabecMsgValue and the send methods are bound at run time,
                ' which relies on Option Strict being off.
                Dim vAcao As Object

                If mnVersao = "4.00" Then
                    vAcao = New NFeInutilizacao4()
                Else
                    vAcao = New NfeInutilizacao2()
                End If

                ' The certificate used for signing is also attached to the proxy for HTTPS client
                ' authentication.
                vAcao.ClientCertificates.Add(vCertificado)

                ' Only 3.10 sends the nfeCabecMsg header with cUF and versaoDados; 2.00 uses the
                ' same proxy type without it.
                If mnVersao = "3.10" Then
                    'Informa versão do XML que está sendo enviado
                    Dim xzz1 As New nfeCabecMsg()

                    xzz1.cUF = vUF
                    xzz1.versaoDados = mnVersao

                    vAcao.nfeCabecMsgValue = xzz1
                End If

                Dim vRetView As String = String.Empty

                Try

                    Dim vXmlDoc As XmlDocument = New XmlDocument()
                    Dim nfeVersao As Object = New Object()

                    ' Carrega arquivo XML
                    vXmlDoc.Load(vPathArq & "\Temporario\" & vArqPedNome)

                    ' Chamada da Web Service do SEFAZ
                    If mnVersao = "4.00" Then
                        nfeVersao = vAcao.nfeInutilizacaoNF4(vXmlDoc.DocumentElement)
                    Else
                        nfeVersao = vAcao.nfeInutilizacaoNF2(vXmlDoc.DocumentElement)
                    End If

                    ' If the response lacks cStat or xMotivo, Item(0) is Nothing and reading
                    ' InnerText throws, which lands in the Catch with False.
                    Dim Status As String = nfeVersao.GetElementsByTagName("cStat").Item(0).InnerText
                    Dim MotivoStatus As String = nfeVersao.GetElementsByTagName("xMotivo").Item(0).InnerText
                    'Armazena o retorno do SEFAZ
                    vRetView = nfeVersao.InnerXml

                    If Status = "102" Then 'Inutilização homologada
                        Dim vProt As String = nfeVersao.GetElementsByTagName("nProt").Item(0).InnerText
                        Dim vData As String = nfeVersao.GetElementsByTagName("dhRecbto").Item(0).InnerText

                        gFunInutilizaNFE = True
                        vMsgErro = Status & "-" & MotivoStatus & " Protocolo: " & vProt
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                        'Montagem do XML de inutilização com o formato para ser armazenado
                        vRetView = nfeVersao.InnerXml

                        Dim vArqResposta As String

                        vArqResposta = vNFeChave & "-procInutNFe.xml"

                        ' vRetView is narrowed with gFunPegaXML on "infInut". Each response field
                        ' written below is then taken from it by tag name, in the order tpAmb,
                        ' verAplic, cStat, xMotivo, cUF, dhRecbto, nProt.
                        vRetView = gFunPegaXML(vRetView, "infInut")

                        'Abre arquivo e armazen
                        objReader = File.OpenText(vPathArq & "\Temporario\" & vArqPedNome)

                        vArqXMLAssinado = objReader.ReadToEnd()

                        objReader.Close()

                        If Not Directory.Exists(vPathArq & "\Autorizados") Then My.Computer.FileSystem.CreateDirectory(vPathArq & "\Autorizados")
                        Dim objWriter As StreamWriter = File.CreateText(vPathArq & "\Autorizados\" & vArqResposta)

                        ' The stored document is assembled as plain text: the signed request, then
                        ' a retInutNFe built from the response fields, all inside ProcInutNFe
                        ' tagged with the current version.
                        objWriter.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                        objWriter.Write("<ProcInutNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")
                        objWriter.Write(vArqXMLAssinado)
                        objWriter.Write("<retInutNFe versao=""" & mnVersao & """>")
                        objWriter.Write("<infInut>")
                        objWriter.Write(gFunPegaXML(vRetView, "tpAmb"))
                        objWriter.Write(gFunPegaXML(vRetView, "verAplic"))
                        objWriter.Write(gFunPegaXML(vRetView, "cStat"))
                        objWriter.Write(gFunPegaXML(vRetView, "xMotivo"))
                        objWriter.Write(gFunPegaXML(vRetView, "cUF"))
                        objWriter.Write(gFunPegaXML(vRetView, "dhRecbto"))
                        objWriter.Write(gFunPegaXML(vRetView, "nProt"))
                        objWriter.Write("</infInut>")
                        objWriter.Write("</retInutNFe>")
                        objWriter.Write("</ProcInutNFe>")

                        objWriter.Close()

                        ' Reading the file back makes the database copy identical to the file on
                        ' disk.
                        objReader = File.OpenText(vPathArq & "\Autorizados\" & vArqResposta)
                        vNFeRetorno_ = objReader.ReadToEnd()

                        objReader.Close()

                        Dim cmd As New SqlClient.SqlCommand

                        vSQL = ""
                        vSQL = vSQL & "INSERT INTO StMovInutilizaNFe "
                        vSQL = vSQL & "   (SeqEmp, DtaEnt, cUF,ano,CNPJ,ModNFe,serie,nNFIni,nNFFin,xJust, ArqXML)"
                        vSQL = vSQL & "VALUES "

                        ' SeqEmp is inlined, while the other values go in as parameters, and If(x,
                        ' "") turns a Nothing argument into an empty string. @arqNfe is explicitly
                        ' typed Text rather than having its type inferred from the value.
                        vSQL = vSQL & "   (" & Str(gnSeqEmp) & ", GETDATE(), @cUF, @ano, @CNPJ, @ModNFe,"
                        vSQL = vSQL & "    @serie, @nNFIni, @nNFFin, @xJust, @arqNfe)"

                        cmd.CommandText = vSQL
                        cmd.Parameters.AddWithValue("@cUF", If(vUF, ""))
                        cmd.Parameters.AddWithValue("@ano", If(vAno, ""))
                        cmd.Parameters.AddWithValue("@CNPJ", If(vCnpj, ""))
                        cmd.Parameters.AddWithValue("@ModNFe", If(vModelo, ""))
                        cmd.Parameters.AddWithValue("@serie", If(vSerie, ""))
                        cmd.Parameters.AddWithValue("@nNFIni", If(vNumIni, ""))
                        cmd.Parameters.AddWithValue("@nNFFin", If(vNumFim, ""))
                        cmd.Parameters.AddWithValue("@xJust", If(vMotInut, ""))
                        cmd.Parameters.Add("@arqNfe", SqlDbType.Text)
                        cmd.Parameters("@arqNfe").Value = vNFeRetorno_
                        cmd.Connection = gDbSys

                        cmd.ExecuteNonQuery()

                        cmd = Nothing
                        vNFeRetorno_ = Nothing
                        objReader = Nothing

                        If mnVersao = "4.00" Then
                            vSchemaVersao = "schemas\v4.00\procInutNFe_v4.00.xsd"
                        ElseIf mnVersao = "3.10" Then
                            vSchemaVersao = "schemas\v3.10\procInutNFe_v3.10.xsd"
                        ElseIf mnVersao = "2.00" Then
                            vSchemaVersao = "schemas\v2.00\procInutNFe_v2.00.xsd"
                        End If

                        ' A failed check here only shows a message box. The function still returns
                        ' True, because the range was already approved and the row stored.
                        If Not mFunValidaXML(vPathArq & "\Autorizados\" & vArqResposta, _
                                             vCaminhoExeArq & "\" & vSchemaVersao) Then
                            MsgBox("Erro na validação do XML (" & vSchemaVersao & "): " & msErroStrCen)
                        End If
                    Else
                        ' A non-102 status returns the code and reason joined as "cStat-xMotivo";
                        ' no Autorizados file or database row is written.
                        gDbSys.Close()
                        gFunInutilizaNFE = False
                        vMsgErro = Status & "-" & MotivoStatus
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    End If
                Catch ex As Exception
                    gDbSys.Close()
                    gFunInutilizaNFE = False
                    vMsgErro = "Envio Retorno : " & ex.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                End Try

            End If
        Else
            ' Reached when the company query itself could not be opened.
            gDbSys.Close()
            gFunInutilizaNFE = False
            vMsgErro = "Erro ao abrir a tabela da Empresa"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
        End If

    End Function

End Class
