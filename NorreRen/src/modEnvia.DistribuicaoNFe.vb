' Pulls the fiscal documents addressed to one company or store from the national NF-e distribution
' web service and imports each one locally. gFunDistribuicaoNFe reads the company's CNPJ, state
' code and last recorded NSU from the database, and writes a distDFeInt request to a temporary
' file. It validates that file against the 1.01 schema and sends it with the client certificate
' whose serial is kept in the settings. Each base64 gzip document in the reply is unpacked,
' classified, copied into a per-CNPJ folder and handed to the matching import routine, and a
' status form logs each step. The connection values and gnSeqEmp live in shared globals, which
' both entry points assign before opening the database or the import form.
Option Compare Text

Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates

Partial Public Class modEnvia

#Region "Imports SEFAZ"

    ''' <summary>
    ''' Copies the connection values into the shared globals and opens the XML import form modally.
    ''' When a path is passed, the import runs on that path before the dialog appears and the load
    ''' button is hidden.
    ''' </summary>
    Public Sub mSubImportaNFe(ByVal vServer As String, ByVal vDataBase As String, ByVal vLogin As String, ByVal vSenha As String, Optional ByVal vPath As String = "")
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        Dim XML As New frmImportaXML
        ' Option Compare Text makes every string comparison in this file case-insensitive; an
        ' omitted path arrives as the empty default and skips the preload.
        If vPath <> "" Then
            XML.mnPath = vPath
            XML.mSubImportaXML()
            XML.cmdCarregaXML.Visible = False
        End If
        XML.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns True only when the service answers with status 138 and the document loop finishes.
    ''' Every other path returns False and sets vMsgErro through gFunMsgErro; a certificate error
    ''' falls through to the end without a jump.
    ''' </summary>
    Public Function gFunDistribuicaoNFe(ByVal vServer As String, ByVal vDataBase As String, ByVal vLogin As String, ByVal vSenha As String, ByVal vVerPro As String, ByRef vMsgErro As String, Optional ByVal vSeqEmp As Int32 = 1, Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean

        ' A nonzero store code takes precedence, so vSeqEmp = 1 with vSeqEmp_loja = 7 sets
        ' gnSeqEmp to 7, and the query below then reads SysEmpresa_loja by CodLoj 7.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        Dim strTipoDoc As String

        Dim xDataEmi As Date

        Dim TipoNumero As Integer

        Dim TipoEvento As String
        Dim nSeqEvento As String
        Dim chNFe As String

        Dim PathProgram As String = My.Application.Info.DirectoryPath
        ' The base folder comes from the per-company settings with a fixed default. Temporario
        ' holds the request and the unpacked scratch files, while Recebido holds the stored
        ' documents in one subfolder per CNPJ.
        Dim PathNFe As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        Dim PathNFe_CNPJ As String = ""
        Dim ArquivoNFe As String = ""
        Dim ArquivoNFe_OK As String = ""
        Dim cUF As String = ""
        Dim chNFe_Sem As String = ""
        Dim CNPJ As String = ""
        Dim ultNSU As String = ""
        Dim maxNSU As String = ""

        If Not Directory.Exists(PathNFe) Then
            My.Computer.FileSystem.CreateDirectory(PathNFe)
        End If

        If Not Directory.Exists(PathNFe & "\Temporario") Then
            My.Computer.FileSystem.CreateDirectory(PathNFe & "\Temporario")
        End If

        If Not Directory.Exists(PathNFe & "\Recebido") Then
            My.Computer.FileSystem.CreateDirectory(PathNFe & "\Recebido")
        End If

        ' tpAmb and versao are written into the request, and the version must agree with the 1.01
        ' schema used for validation further down; the UF setting is read for company 1 rather
        ' than gnSeqEmp.
        mnTipAmb = "1"
        mnVersao = "1.01"
        mnUF = gFunPegaRegistro("UF", "", 1)

        '//Definindo o URL de Serviço
        If mnTipAmb = "1" Then
            ' The production address can be overridden through a stored setting, which is read for
            ' company 1 and not for gnSeqEmp.
            gURL_NFeDistribuicaoDFe = gFunPegaRegistro("NFeDistribuicaoDFe", "https://www1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx", 1)
        Else
            gURL_NFeDistribuicaoDFe = "https://hom.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx"
        End If

        ' Sets TLS 1.2 for the whole process before the web service is called.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        gSubAbreDatabase()

        ' The status form is shown non-modally. Each message is inserted at row 0 so the newest
        ' stays on top, and DoEvents lets the form repaint during the synchronous work.
        Dim frmStatus As New frmStatus
        frmStatus.Show()
        frmStatus.Refresh()
        Application.DoEvents()


        Dim lReader As SqlClient.SqlDataReader = Nothing
        Dim SQL As String = ""

        Dim xCertificado As New X509Certificate2
        Dim MsgErro As String = ""

        ' Fetches one row for the selected company or store: CNPJ, state abbreviation, the IBGE
        ' state code through a left join, and the highest ultNSU stored for gnSeqEmp. MAX compares
        ' the NSU as text, which follows numeric order only while every stored value has the same
        ' width as the 15-digit default.
        SQL = ""
        SQL += "SELECT "
        SQL += "   B.DocCGC, "
        SQL += "   B.EndUFE, "
        SQL += "   C.CodIBGE, "
        SQL += "   (SELECT MAX(Y.ultNSU) FROM StDisNFe_NSU Y WHERE Y.SeqEmp = " & Trim(gnSeqEmp) & ") AS UltNSU "
        SQL += "FROM "
        If vSeqEmp_loja = 0 Then
            SQL += "SysEmpresa B "
            SQL += "LEFT JOIN SysEstado C ON C.UF = B.EndUFE "
            SQL += "WHERE "
            SQL += "   B.SeqReg = " & Str(gnSeqEmp) & "  "
        Else
            SQL += "SysEmpresa_loja B "
            SQL += "LEFT JOIN SysEstado C ON C.UF = B.EndUFE "
            SQL += "WHERE "
            SQL += "   B.CodLoj = " & Str(gnSeqEmp) & "  "
        End If

        If gSubOpenDynaset(gDbSys, SQL, lReader) Then

            ' No company or store row means there is nothing to request, so the reader and
            ' connection are closed and control jumps to vFim with False.
            If Not lReader.Read Then
                lReader.Close()
                gDbSys.Close()
                gFunDistribuicaoNFe = False
                vMsgErro = "Empresa inexistente"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                frmStatus.GridStatus.Rows.Insert(0)
                frmStatus.GridStatus.Item(1, 0).Value = Format(Now, "dd/MM/yy")
                frmStatus.GridStatus.Item(2, 0).Value = ""
                frmStatus.GridStatus.Item(3, 0).Value = vMsgErro
                frmStatus.Refresh()
                Application.DoEvents()

                GoTo vFim
            End If

            ArquivoNFe = "NFeDistribuicaoDFe-sol.xml"

            ' cUF becomes cUFAutor in the request. If the state was not found in SysEstado, the
            ' left join leaves it empty and schema validation rejects the file.
            cUF = gFunMostra(lReader, "CodIBGE", "")
            chNFe_Sem = gFunMostra(lReader, "EndUFE", "")

            CNPJ = gFunMostra(lReader, "DocCGC", "")

            ' When nothing is recorded yet, the 15-zero default asks the service for documents
            ' from the start.
            ultNSU = gFunMostra(lReader, "UltNSU", "000000000000000")

            If Not Directory.Exists(PathNFe & "\Recebido\CNPJ_" & CNPJ) Then
                My.Computer.FileSystem.CreateDirectory(PathNFe & "\Recebido\CNPJ_" & CNPJ)
            End If

            ' Stored documents land in Recebido\CNPJ_<cnpj>, so each company's files are kept
            ' apart.
            PathNFe_CNPJ = PathNFe & "\Recebido\CNPJ_" & CNPJ

            frmStatus.GridStatus.Rows.Insert(0)
            frmStatus.GridStatus.Item(1, 0).Value = Format(Now, "dd/MM/yy")
            frmStatus.GridStatus.Item(2, 0).Value = ""
            frmStatus.GridStatus.Item(3, 0).Value = "Importando CNPJ: " & CNPJ
            frmStatus.Refresh()
            Application.DoEvents()

            ' The elements are written in the order tpAmb, cUFAutor, CNPJ, distNSU/ultNSU, which
            ' the schema check below requires. The namespace is written as a plain xmlns attribute
            ' on the root, so every child inherits it.
            Dim writer As XmlTextWriter = New XmlTextWriter(PathNFe & "\Temporario\" & ArquivoNFe, System.Text.Encoding.UTF8)
            writer.WriteStartDocument()

            writer.WriteStartElement("distDFeInt")
            writer.WriteAttributeString("xmlns", "http://www.portalfiscal.inf.br/nfe")
            writer.WriteAttributeString("versao", mnVersao)

            writer.WriteStartElement("tpAmb")
            writer.WriteString(mnTipAmb)
            writer.WriteEndElement()

            writer.WriteStartElement("cUFAutor")
            writer.WriteString(cUF)
            writer.WriteEndElement()

            writer.WriteStartElement("CNPJ")
            writer.WriteString(CNPJ)
            writer.WriteEndElement()

            writer.WriteStartElement("distNSU")
            writer.WriteStartElement("ultNSU")
            writer.WriteString(ultNSU)
            writer.WriteEndElement()
            writer.WriteEndElement()

            writer.WriteEndElement()
            writer.Flush()
            writer.Close()

            ' The reader is closed only after every value it supplied has been copied into locals.
            lReader.Close()

            ' The schema path is relative to the program folder, and a failed check reports the
            ' schema name with the text held in msErroStrCen.
            ArquivoNFe_OK = "schemas\PL_NFeDistDFe_102\distDFeInt_v1.01.xsd"

            If Not mFunValidaXML(PathNFe & "\Temporario\" & ArquivoNFe, PathProgram & "\" & ArquivoNFe_OK) Then
                gFunDistribuicaoNFe = False
                vMsgErro = "Erro na validação do XML " & ArquivoNFe_OK & "): " & msErroStrCen

                frmStatus.GridStatus.Rows.Insert(0)
                frmStatus.GridStatus.Item(1, 0).Value = Format(Now, "dd/MM/yy")
                frmStatus.GridStatus.Item(2, 0).Value = ""
                frmStatus.GridStatus.Item(3, 0).Value = vMsgErro
                frmStatus.Refresh()
                Application.DoEvents()

                GoTo vFim
            End If

            '//Lê Certificado
            Dim X509 As New AssinaXML.AssinaturaDigital
            Dim Certificado As New AssinaXML.Certificado '//Certificado

            Dim sCertNumero As String = ""
            sCertNumero = gFunPegaRegistro("cert", "", gnSeqEmp)

            xCertificado = Certificado.BuscaNroSerie(sCertNumero, MsgErro)

            If MsgErro <> "" Then
                gFunGravaRegistro("cert", "", gnSeqEmp)
                gFunDistribuicaoNFe = False
                vMsgErro = "Erro na assinatura eletronica: " & MsgErro
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Else
                If sCertNumero = "" Then
                    sCertNumero = xCertificado.SerialNumber
                    gFunGravaRegistro("cert", sCertNumero, gnSeqEmp)
                End If

                Dim wsDistribuicao As New NFeDistribuicaoDFe

                '//Adiciona o Certificado
                wsDistribuicao.ClientCertificates.Add(xCertificado)

                Dim StrResultado As String = String.Empty

                Try
                    Dim xXML As New XmlDocument

                    frmStatus.GridStatus.Rows.Insert(0)
                    frmStatus.GridStatus.Item(1, 0).Value = Format(Now, "dd/MM/yy")
                    frmStatus.GridStatus.Item(2, 0).Value = ""
                    frmStatus.GridStatus.Item(3, 0).Value = "Solicitando o pacote no SEFAZ"
                    frmStatus.Refresh()
                    Application.DoEvents()


                    ' The reply is held in an Object, so the GetElementsByTagName calls on it are
                    ' bound at run time.
                    Dim XmlConsNFeReturn = New Object

                    xXML.Load(PathNFe & "\Temporario\" + ArquivoNFe)

                    XmlConsNFeReturn = wsDistribuicao.nfeDistDFeInteresse(xXML.DocumentElement)

                    Dim xlote As XmlNode
                    Dim nRetorno As XmlNode
                    Dim xMotivo As String
                    ' A reply without cStat or xMotivo gives Item(0) as Nothing, and reading
                    ' InnerText then throws into the Catch below.
                    Dim cStat As String = XmlConsNFeReturn.GetElementsByTagName("cStat").Item(0).InnerText
                    xMotivo = XmlConsNFeReturn.GetElementsByTagName("xMotivo").Item(0).InnerText

                    ' Only status 138 is processed as a batch. Any other status closes the
                    ' connection and returns False with the status and reason as the message.
                    If cStat = "138" Then
                        frmStatus.GridStatus.Rows.Insert(0)
                        frmStatus.GridStatus.Item(1, 0).Value = Format(Now, "dd/MM/yy")
                        frmStatus.GridStatus.Item(2, 0).Value = ""
                        frmStatus.GridStatus.Item(3, 0).Value = "Processando o Pacote recebido"
                        frmStatus.Refresh()
                        Application.DoEvents()

                        ' The ultNSU and maxNSU from the reply replace the requested value and are
                        ' recorded after the loop, so the next call's MAX continues from here.
                        ultNSU = XmlConsNFeReturn.GetElementsByTagName("ultNSU").Item(0).InnerText
                        maxNSU = XmlConsNFeReturn.GetElementsByTagName("maxNSU").Item(0).InnerText

                        xlote = XmlConsNFeReturn.GetElementsByTagName("loteDistDFeInt").Item(0)

                        ' Each child of loteDistDFeInt carries one document as base64 text of gzip
                        ' data.
                        For i As Integer = 0 To xlote.ChildNodes.Count - 1

                            ' Names combine the current time with a four-digit index, so i = 3
                            ' ends in 0003.xml. The index keeps names apart within one second, and
                            ' leftovers are deleted first because FileMode.CreateNew throws on an
                            ' existing file.
                            Dim PathNFefile As String = PathNFe & "\Temporario\Tmp_" & Format(Now, "yyyyMMddhhmmss") & Format(i, "0000") & ".xml"
                            Dim PathNFefile_gz As String = PathNFe & "\Temporario\Tmp_" & Format(Now, "yyyyMMddhhmmss") & Format(i, "0000") & ".gz"

                            If Dir(PathNFefile) <> "" Then File.Delete(PathNFefile)
                            If Dir(PathNFefile_gz) <> "" Then File.Delete(PathNFefile_gz)

                            nRetorno = xlote.ChildNodes.Item(i)

                            Dim content As String = nRetorno.InnerText

                            ' Content that is not valid base64 throws FormatException. The Catch
                            ' then abandons the remaining documents and the NSU is not recorded.
                            Dim bytes As Byte() = Convert.FromBase64String(content)

                            Dim destFile As FileStream = New FileStream(PathNFefile_gz, System.IO.FileMode.CreateNew)

                            destFile.Write(bytes, 0, bytes.Length)
                            destFile.Close()

                            ' DecompressFile writes the unpacked XML to PathNFefile, after which
                            ' the gzip file is no longer needed.
                            DecompressFile(PathNFefile_gz, PathNFefile)

                            File.Delete(PathNFefile_gz)

                            Dim xXML_gz As New XmlDocument
                            xXML_gz.Load(PathNFefile)

                            Dim xNode_NFe As XmlNode = Nothing

                            ' The first matching tag decides the type: 1 summary, 2 event summary,
                            ' 3 processed event with infEvento as the node, 4 processed invoice
                            ' with infNFe as the node. A document matching none keeps a null node
                            ' and its unpacked file stays in Temporario.
                            If Not xXML_gz.GetElementsByTagName("resNFe").Item(0) Is Nothing Then
                                xNode_NFe = xXML_gz.GetElementsByTagName("resNFe").Item(0)
                                TipoNumero = 1
                                strTipoDoc = "NFe Resumo"
                            ElseIf Not xXML_gz.GetElementsByTagName("resEvento").Item(0) Is Nothing Then
                                xNode_NFe = xXML_gz.GetElementsByTagName("resEvento").Item(0)
                                TipoNumero = 2
                                strTipoDoc = "Evento"
                            ElseIf Not xXML_gz.GetElementsByTagName("procEventoNFe").Item(0) Is Nothing Then
                                xNode_NFe = xXML_gz.GetElementsByTagName("infEvento").Item(0)
                                TipoNumero = 3
                                strTipoDoc = "Evento"
                            ElseIf Not xXML_gz.GetElementsByTagName("nfeProc").Item(0) Is Nothing Then
                                xNode_NFe = xXML_gz.GetElementsByTagName("infNFe").Item(0)
                                TipoNumero = 4
                                strTipoDoc = "NFe Completa"
                            Else
                                strTipoDoc = ""
                                Debug.Print("")
                            End If

                            frmStatus.GridStatus.Rows.Insert(0)
                            frmStatus.GridStatus.Item(0, 0).Value = strTipoDoc
                            frmStatus.Refresh()
                            Application.DoEvents()

                            If Not xNode_NFe Is Nothing Then

                                ' For a full invoice, the key is the Id attribute of infNFe minus
                                ' its first three characters, and the date is dhEmi from ide.
                                If TipoNumero = 4 Then
                                    chNFe = mFunRetAtribute(xNode_NFe, "Id")
                                    chNFe = Mid(chNFe, 4)

                                    nRetorno = xXML_gz.GetElementsByTagName("ide").Item(0)
                                    ' The text is converted to Date implicitly; a value that does
                                    ' not convert throws into the outer Catch.
                                    xDataEmi = gFunRetText(nRetorno, "dhEmi")
                                ElseIf TipoNumero = 2 Then
                                    chNFe = gFunRetText(xNode_NFe, "chNFe")

                                    ' Types 2 and 3 read chNFe and their date from different tags,
                                    ' and TipoEvento and nSeqEvento are filled only here for use
                                    ' in the type 2 file name.
                                    Dim nProt As String = gFunRetText(xNode_NFe, "nProt")
                                    xDataEmi = gFunRetText(xNode_NFe, "dhRecbto")
                                    TipoEvento = gFunRetText(xNode_NFe, "tpEvento")
                                    nSeqEvento = gFunRetText(xNode_NFe, "nSeqEvento")
                                ElseIf TipoNumero = 3 Then
                                    chNFe = gFunRetText(xNode_NFe, "chNFe")
                                    xDataEmi = gFunRetText(xNode_NFe, "dhEvento")

                                    nRetorno = xXML_gz.GetElementsByTagName("detEvento").Item(0)

                                    Dim xdescEvento As String = gFunRetText(nRetorno, "descEvento")

                                    ' The comparison ignores case. A processed event described as
                                    ' a cancellation is switched to type 5 and relabelled on its
                                    ' status row.
                                    If UCase(xdescEvento) = UCase("Cancelamento") Then
                                        TipoNumero = 5
                                        frmStatus.GridStatus.Item(0, 0).Value = "Cancelamento"
                                    End If
                                ElseIf TipoNumero = 1 Then
                                    chNFe = gFunRetText(xNode_NFe, "chNFe")
                                    xDataEmi = gFunRetText(xNode_NFe, "dhRecbto")
                                End If

                                frmStatus.GridStatus.Item(1, 0).Value = Format(xDataEmi, "dd/MM/yy")
                                frmStatus.GridStatus.Item(2, 0).Value = chNFe
                                frmStatus.GridStatus.Item(3, 0).Value = "Importando....."
                                frmStatus.Refresh()
                                Application.DoEvents()


                                Dim RecNumero As String = ""
                                Dim PathNFeNew_Arquivo As String = ""

                                ' Builds the stored file name from the type. With key K, type 1
                                ' gives K-nfe-res and type 4 gives K-nfe. Type 2 with tpEvento T
                                ' and nSeqEvento 1 gives TK1-eve. Types 3 and 5 pad the sequence
                                ' to two digits, so sequence 1 gives K01-procCCeNFe or
                                ' K01-procEventoCancNFe.
                                If TipoNumero = 1 Then
                                    PathNFeNew_Arquivo = PathNFe_CNPJ & "\" & chNFe & "-nfe-res"
                                ElseIf TipoNumero = 2 Then
                                    PathNFeNew_Arquivo = PathNFe_CNPJ & "\" & TipoEvento & chNFe & nSeqEvento & "-eve"
                                ElseIf TipoNumero = 3 Then
                                    Dim vnSeqEvento As Int32 = CInt(Val(gFunRetText(xNode_NFe, "nSeqEvento")))
                                    PathNFeNew_Arquivo = PathNFe_CNPJ & "\" & chNFe & Format(vnSeqEvento, "00") & "-procCCeNFe"
                                ElseIf TipoNumero = 4 Then
                                    PathNFeNew_Arquivo = PathNFe_CNPJ & "\" & chNFe & "-nfe"
                                ElseIf TipoNumero = 5 Then
                                    Dim vnSeqEvento As Int32 = CInt(Val(gFunRetText(xNode_NFe, "nSeqEvento")))
                                    PathNFeNew_Arquivo = PathNFe_CNPJ & "\" & chNFe & Format(vnSeqEvento, "00") & "-procEventoCancNFe"
                                End If

                                xXML_gz = Nothing

                                ' Copying with overwrite lets a document received again replace
                                ' the stored file. The file's write time is then set to the
                                ' document date, and the temporary copy is removed.
                                File.Copy(PathNFefile, PathNFeNew_Arquivo & ".xml", True)
                                File.SetLastWriteTime(PathNFeNew_Arquivo & ".xml", xDataEmi)
                                File.Delete(PathNFefile)

                                ' Each type hands its stored file to an import routine, with type
                                ' 1 also passing the CNPJ and types 2, 3 and 5 sharing the event
                                ' routine. On failure the row turns red and shows the text left in
                                ' RecNumero by the call.
                                If TipoNumero = 1 Then
                                    If mSubImportaNFeCompraResumo(PathNFeNew_Arquivo & ".xml", CNPJ, RecNumero) Then
                                        frmStatus.GridStatus.Item(3, 0).Value = "Importado OK"
                                    Else
                                        frmStatus.GridStatus.Rows(0).DefaultCellStyle.ForeColor = Color.Red
                                        frmStatus.GridStatus.Item(3, 0).Value = RecNumero
                                    End If
                                ElseIf TipoNumero = 2 Then
                                    If mSubEventoNFeCompra(PathNFeNew_Arquivo & ".xml", RecNumero) Then
                                        frmStatus.GridStatus.Item(3, 0).Value = "Importado OK"
                                    Else
                                        frmStatus.GridStatus.Rows(0).DefaultCellStyle.ForeColor = Color.Red
                                        frmStatus.GridStatus.Item(3, 0).Value = RecNumero
                                    End If
                                ElseIf TipoNumero = 3 Then
                                    If mSubEventoNFeCompra(PathNFeNew_Arquivo & ".xml", RecNumero) Then
                                        frmStatus.GridStatus.Item(3, 0).Value = "Importado OK"
                                    Else
                                        frmStatus.GridStatus.Rows(0).DefaultCellStyle.ForeColor = Color.Red
                                        frmStatus.GridStatus.Item(3, 0).Value = RecNumero
                                    End If
                                ElseIf TipoNumero = 4 Then
                                    If mSubImportaNFeCompra(PathNFeNew_Arquivo & ".xml", RecNumero) Then
                                        frmStatus.GridStatus.Item(3, 0).Value = "Importado OK"
                                    Else
                                        frmStatus.GridStatus.Rows(0).DefaultCellStyle.ForeColor = Color.Red
                                        frmStatus.GridStatus.Item(3, 0).Value = RecNumero
                                    End If
                                ElseIf TipoNumero = 5 Then
                                    If mSubEventoNFeCompra(PathNFeNew_Arquivo & ".xml", RecNumero) Then
                                        frmStatus.GridStatus.Item(3, 0).Value = "Importado OK"
                                    Else
                                        frmStatus.GridStatus.Rows(0).DefaultCellStyle.ForeColor = Color.Red
                                        frmStatus.GridStatus.Item(3, 0).Value = RecNumero
                                    End If
                                End If

                                frmStatus.Refresh()
                                Application.DoEvents()

                            Else
                                xXML_gz = Nothing
                            End If
                        Next

                        ' After the loop the returned ultNSU is inserted once per company, and the
                        ' IF NOT EXISTS guard skips a duplicate row when the service repeats the
                        ' same value. Quotes are doubled inside the literals. The row is written
                        ' even when individual imports failed, since those failures only mark
                        ' their status rows.
                        SQL = "IF NOT EXISTS (SELECT * FROM StDisNFe_NSU WHERE SeqEmp = " & Trim(gnSeqEmp) & " AND ultNSU = '" & Replace(ultNSU, "'", "''") & "') "
                        SQL += "   INSERT INTO StDisNFe_NSU (SeqEmp, ultNSU, DtaSol, maxNSU) VALUES (" & Trim(gnSeqEmp) & ", '" & Replace(ultNSU, "'", "''") & "', GETDATE(), '" & Replace(maxNSU, "'", "''") & "') "
                        gSubExecutaSQL(gDbSys, SQL, True)

                        gFunDistribuicaoNFe = True

                    Else
                        gDbSys.Close()
                        gFunDistribuicaoNFe = False
                        vMsgErro = cStat & "-" & xMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        GoTo vFim
                    End If

                Catch ex As Exception
                    gDbSys.Close()
                    gFunDistribuicaoNFe = False
                    vMsgErro = "Envio Retorno : " & ex.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                End Try
            End If
        Else
            ' Reached when gSubOpenDynaset reports failure, before any request is built.
            gDbSys.Close()
            gFunDistribuicaoNFe = False
            vMsgErro = "Erro ao abrir a tabela de Nota Fiscal"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
        End If
' Every early exit arrives here with the return value and vMsgErro already set; the status form is
' left open for the user.
vFim:

    End Function

#End Region


End Class
