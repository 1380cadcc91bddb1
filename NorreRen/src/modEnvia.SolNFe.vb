' Requests one NF-e by its access key from the national distribution service and stores the
' returned XML in Recebido. The request is written to Temporario as distDFeInt and checked against
' the schema beside the executable. It is then sent with the certificate found by its stored
' serial number. Each returned document is base64-decoded to a .gz file, decompressed, and copied
' to Recebido when it holds infNFe. gnSeqEmp is set first because the Path and cert settings are
' read with it.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Security
Imports System.Security.Cryptography.X509Certificates

Partial Public Class modEnvia

    Public Function gFunSolNFe(ByVal vcUF As String, ByVal vCNPJ As String, ByVal vChaveNFe As String, ByVal vVerPro As String, ByRef vMsgErro As String, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean
        ' A nonzero store sequence overrides the company sequence: vSeqEmp 1 and vSeqEmp_loja 3
        ' set gnSeqEmp to 3, so Path and cert are read for 3.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        Dim vDirAtu As String
        vDirAtu = My.Application.Info.DirectoryPath

        Dim vPath As String
        ' Temporario and Recebido are expected under this folder. C:\ValvoRio is used when no Path
        ' entry exists.
        vPath = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)

        'Declaração das constantes e variaveis
        Dim vNomeXML As String = ""

        Dim vArqXSD As String = ""

        '******************************************
        '* Verificações iniciais do XML e geração
        '******************************************

        mnTipAmb = "1"
        mnVersao = "1.01"
        ' UF and the service URL are read with sequence 1, not gnSeqEmp.
        mnUF = gFunPegaRegistro("UF", "", 1)

        'Verifica a Url do SEFAZ
        If mnTipAmb = "1" Then
            ' With mnTipAmb fixed at "1" just above, the URL comes from the NFeDistribuicaoDFe
            ' setting, falling back to the production address given here.
            gURL_NFeDistribuicaoDFe = gFunPegaRegistro("NFeDistribuicaoDFe", "https://www1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx", 1)
        Else
            gURL_NFeDistribuicaoDFe = "https://hom.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx"
        End If
        '*******  habilita TLS 1.2 conecxao SEFAZ
        ServicePointManager.SecurityProtocol = 3072 'protocolo para conexao Sefaz

        '******************************************
        '* Declara e monta o certificado digital
        '******************************************
        Dim vCertificado As X509Certificate2 = New X509Certificate2
        Dim vMsg As String = ""

        '****************************************************
        '* Gera o XML de envio da DLL
        '****************************************************

        vNomeXML = "NFeDistribuicaoDFe-sol.xml"

        ' The file name is fixed, so each call overwrites the previous request in Temporario.
        Dim xmlDistNFeDFe As XmlTextWriter = New XmlTextWriter(vPath & "\Temporario\" & vNomeXML, Encoding.UTF8)

        xmlDistNFeDFe.WriteStartDocument()
        xmlDistNFeDFe.WriteStartElement("distDFeInt") 'distDFeInt
        ' Writing xmlns as an attribute puts distDFeInt and every child element in the portal
        ' fiscal namespace.
        xmlDistNFeDFe.WriteAttributeString("xmlns", "http://www.portalfiscal.inf.br/nfe")
        xmlDistNFeDFe.WriteAttributeString("versao", mnVersao)

        xmlDistNFeDFe.WriteStartElement("tpAmb") : xmlDistNFeDFe.WriteString(mnTipAmb) : xmlDistNFeDFe.WriteEndElement()
        xmlDistNFeDFe.WriteStartElement("cUFAutor") : xmlDistNFeDFe.WriteString(vcUF) : xmlDistNFeDFe.WriteEndElement()
        xmlDistNFeDFe.WriteStartElement("CNPJ") : xmlDistNFeDFe.WriteString(vCNPJ) : xmlDistNFeDFe.WriteEndElement()
        xmlDistNFeDFe.WriteStartElement("consChNFe")
        xmlDistNFeDFe.WriteStartElement("chNFe") : xmlDistNFeDFe.WriteString(vChaveNFe) : xmlDistNFeDFe.WriteEndElement()
        xmlDistNFeDFe.WriteEndElement() 'consChNFe

        xmlDistNFeDFe.WriteEndElement() 'distDFeInt fecha tag principal

        xmlDistNFeDFe.Flush()
        ' The writer must be closed before validation and xDoc.Load read the same file.
        xmlDistNFeDFe.Close()


        '****************************************************
        '* Faz a validacao com o arquivo XSD
        '****************************************************
        vArqXSD = "schemas\PL_NFeDistDFe_102\distDFeInt_v1.01.xsd"
        ' A validation failure returns before any certificate lookup or network call.
        If mFunValidaXML(vPath & "\Temporario\" & vNomeXML, vDirAtu & "\" & vArqXSD) = False Then
            gFunSolNFe = False
            vMsgErro = "Erro na validação do XML " & vArqXSD & "): " & msErroStrCen
            Exit Function
        End If

        '****************************************************
        '* Busca o certificado digital
        '****************************************************

        Dim vAD As AssinaXML.AssinaturaDigital
        vAD = New AssinaXML.AssinaturaDigital
        Dim vBuscaCS As AssinaXML.Certificado
        vBuscaCS = New AssinaXML.Certificado

        Dim vNumSerie As String = ""

        ' An empty stored serial is passed to BuscaNroSerie unchanged.
        vNumSerie = gFunPegaRegistro("cert", "", gnSeqEmp)
        vCertificado = vBuscaCS.BuscaNroSerie(vNumSerie, vMsg)

        ' Any text in vMsg counts as failure, even if a certificate object came back.
        If vMsg <> "" Then

            ' Clearing the stored serial makes the next call look up with an empty cert setting
            ' instead of repeating the failing serial.
            gFunGravaRegistro("cert", "", gnSeqEmp)

            gFunSolNFe = False
            vMsgErro = "Erro na assinatura eletronica: " & vMsg

            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        ElseIf vNumSerie = "" Then
            vNumSerie = vCertificado.SerialNumber
            gFunGravaRegistro("cert", vNumSerie, gnSeqEmp)
        End If

        '*****************************************************
        '* Cria o objeto de envio para o SEFAZ
        '*****************************************************

        Dim enviNFe As New NFeDistribuicaoDFe

        enviNFe.ClientCertificates.Add(vCertificado)
        Dim vRetorno As String = String.Empty

        Try


            '****************************************************
            '* Envia o arquivo XML para a SEFAZ
            '****************************************************


            Dim xDoc As System.Xml.XmlDocument = New XmlDocument()

            ' Declared as Object, so with Option Strict Off the calls on the reply bind at run
            ' time. A reply without cStat or xMotivo makes Item(0) Nothing, and the InnerText
            ' access throws into the Catch.
            Dim node2 As New Object

            xDoc.Load(vPath & "\Temporario\" & vNomeXML)
            node2 = enviNFe.nfeDistDFeInteresse(xDoc.DocumentElement)

            Dim vNode As XmlNode

            Dim vstat As String = node2.GetElementsByTagName("cStat").Item(0).InnerText
            Dim vMotivo As String = node2.GetElementsByTagName("xMotivo").Item(0).InnerText

            ' Only status 138 leads to extraction; any other status returns False.
            If vstat = "138" Then
                vNode = node2.GetElementsByTagName("loteDistDFeInt").Item(0)

                ' recupera cada item de cada doc do lote e grava os XMLs
                For i = 0 To vNode.ChildNodes.Count - 1 Step 1
                    Dim xmlFaturamento As String 'Arquivo compactado
                    ' Both temporary names share one timestamp to the second and differ only in
                    ' extension.
                    Dim vNomeTmpEnvioXML As String = vPath & "\Temporario\Tmp2_" & Format(Now, "yyyyMMddhhmmss") & ".xml"
                    'caminho do arquivo compactado
                    Dim pachFaturamento As String = vPath & "\Temporario\Tmp2_" & Format(Now, "yyyyMMddhhmmss") & ".gz"

                    ' FileMode.CreateNew below throws if the .gz already exists, so leftovers are
                    ' removed first.
                    If Dir(vNomeTmpEnvioXML) <> "" Then System.IO.File.Delete(vNomeTmpEnvioXML)

                    If Dir(pachFaturamento) <> "" Then System.IO.File.Delete(pachFaturamento)

                    Dim vnfeXml As XmlNode = vNode.ChildNodes(i)
                    ' Text that is not valid base64 makes FromBase64String throw, ending the whole
                    ' loop through the Catch with False, even after earlier documents were saved.
                    xmlFaturamento = vnfeXml.InnerText
                    'Lendo o arquivo texto 

                    Dim bytFaturamento As Byte() = System.Convert.FromBase64String(xmlFaturamento)
                    Dim fsFaturamento As System.IO.FileStream = New System.IO.FileStream(pachFaturamento, IO.FileMode.CreateNew)
                    fsFaturamento.Write(bytFaturamento, 0, bytFaturamento.Length)
                    fsFaturamento.Close()
                    'tranformando de novo em xml
                    DecompressFile(pachFaturamento, vNomeTmpEnvioXML)
                    ' Load into XmlDocument from the file...
                    Dim xmlFat As XmlDocument = New XmlDocument
                    ' With no resolver, loading does not fetch external DTDs or entities named in
                    ' the decompressed document.
                    xmlFat.XmlResolver = Nothing

                    xmlFat.Load(vNomeTmpEnvioXML)

                    ' Documents without an infNFe element are not copied to Recebido.
                    Dim vNodeXML As XmlNode = xmlFat.GetElementsByTagName("infNFe").Item(0)
                    If (Not vNodeXML Is Nothing) Then

                        Dim vNomeArq As String
                        vNomeArq = mFunRetAtribute(vNodeXML, "Id")
                        ' Drops the first three characters of Id, so "NFe35190..." becomes
                        ' "35190...".
                        vNomeArq = Mid(vNomeArq, 4)
                        vNomeArq = vPath & "\Recebido\" & vNomeArq & "-nfe"

                        'Verifica se já existe arquivo com esse nome, cria novo para nao substituir procNFe
                        Dim vTent As Integer = 0
                        ' Tries X-nfe.xml, then X-nfe(1).xml, X-nfe(2).xml and so on; when the
                        ' first two exist, vTent ends at 2.
                        While Dir(vNomeArq + IIf(vTent = 0, "", "(" & Trim(vTent) & ")") + ".xml") <> ""
                            vTent = vTent + 1
                        End While
                        vNomeArq = vNomeArq + IIf(vTent = 0, "", "(" & Trim(vTent) & ")")

                        System.IO.File.Copy(vNomeTmpEnvioXML, vNomeArq & ".xml", True)

                        System.IO.File.Delete(vNomeTmpEnvioXML)
                        System.IO.File.Delete(pachFaturamento)
                        xmlFat = Nothing

                    Else
                        xmlFat = Nothing
                    End If

                Next
                ' True is returned even when the lot was empty or no child held infNFe.
                gFunSolNFe = True
            Else
                ' The reply's status and reason form the message, e.g. cStat "656" gives "656-"
                ' followed by its xMotivo.
                vMsgErro = vstat & "-" & vMotivo
                gFunSolNFe = False
            End If


        Catch ex As Exception
            ' Exceptions from loading, sending, parsing or file access land here and are formatted
            ' by gFunMsgErro, as certificate errors are.
            gFunSolNFe = False
            vMsgErro = "Envio Retorno : " & ex.Message
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function

        End Try

    End Function

End Class
