' Builds one electronic invoice (NF-e) from a StMovNotaVda record, signs it, validates it against
' the XSD schemas, sends it to the tax authority's lot web service, then polls for the result and
' stores the authorized nfeProc XML. Control runs in order through settings, database records, the
' access key, XML generation with a shared XmlWriter and header reader, signing, sending and
' polling. The gFunTransmiteNFE_* helpers write XML sections and read the current row of that
' reader. Module globals such as gnSeqEmp, mnVersao, mnTipAmb and gDbSys are set first and read by
' the later steps. Progress is saved in StatusNFE and MotivoNFe, so a rerun can resume from a
' stored receipt.
Option Compare Text

Imports System.Xml
Imports System.IO
Imports System.Text
Imports NorreRen.br.com.sydevik.www2

Partial Public Class modEnvia

    ''' <summary>
    ''' Runs the whole issue cycle for note vSeqReg. It returns True after authorization, or after
    ''' signing alone when vFlaGeraXML is True; otherwise it returns False and sets vMsgErro.
    ''' vSeqEmp_loja picks the store record instead of the company record. The login arguments are
    ''' copied into globals before the database opens. When the note already has a receipt (nRec)
    ''' and vFlaGeraXML is False, XML generation and sending are skipped and only the receipt is
    ''' polled. Option Compare Text makes every string = and &lt;&gt; in this file case-insensitive,
    ''' so "ex" matches "EX" and "s" matches "S".
    ''' </summary>
    Public Function gFunTransmiteNFE(ByVal vServer As String, ByVal vDataBase As String, ByVal vLogin As String, ByVal vSenha As String, ByVal vSeqReg As Integer, ByVal vVerPro As String, ByVal vtpEmis As String, ByRef vMsgErro As String, ByVal vFlaGeraXML As Boolean, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0) As Boolean
        ' Running sum of the vDup amounts written in the cobr group. It starts at zero, so with no
        ' installments the payment group gets tPag 90 and vPag 0.00. Example: duplicates of 50.00
        ' and 30.00 leave 80.00, which becomes vPag.
        Dim vVlrDuplicata As Decimal
        ' gnSeqEmp is the key for company-level registry reads, for the emitter query and for the
        ' state-registration join. Example: vSeqEmp 1 with vSeqEmp_loja 3 gives gnSeqEmp 3, and
        ' the emitter is read from SysEmpresa_loja by CodLoj 3 instead of SysEmpresa by SeqReg.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        Dim mXMLGerado As String = ""
        Dim vTexto_xJust As String = ""
        Dim vTexto_dhCont As String = ""
        Dim vDebug As String = ""

        ' Emission types 2, 4 and 5 are refused before any database work, so nothing needs closing
        ' here. mnTipAmb is only reloaded from the registry further down, so the value passed to
        ' gFunMsgErro here is whatever the module held before this call.
        If vtpEmis = "2" Or vtpEmis = "4" Or vtpEmis = "5" Then
            gFunTransmiteNFE = False
            vMsgErro = "Tipo de Emissão inválida"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        ' Type 1 reads the normal service addresses and types 3, 6 and 7 read the _SCAN keys. Each
        ' falls back to the built-in homologation address when the registry has no value. Later in
        ' this function the web service class is chosen from mnVersao, vtpEmis and mnUF, not from
        ' these two globals.
        If vtpEmis = "1" Then
            gURL_NfeRecepcao = gFunPegaRegistro("NfeRecepcao", "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRecepcao2.asmx", 1)
            gURL_NfeRetRecepcao = gFunPegaRegistro("NfeRetRecepcao", "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRetRecepcao2.asmx", 1)
        ElseIf vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
            gURL_NfeRecepcao = gFunPegaRegistro("NfeRecepcao_SCAN", "https://hom.nfe.fazenda.gov.br/SCAN/NfeRecepcao2/NfeRecepcao2.asmx", 1)
            gURL_NfeRetRecepcao = gFunPegaRegistro("NfeRetRecepcao_SCAN", "https://hom.nfe.fazenda.gov.br/SCAN/NfeRetRecepcao2/NfeRetRecepcao2.asmx", 1)
        End If
        ' Registry settings in slot 1, each with a default when unset. mnTipAmb is written as-is
        ' into tpAmb and consReciNFe. "1" also sets FlaNFe after a lot is accepted, and "2"
        ' triggers the homologation prompt below. The flags are stored as integers with CInt, so a
        ' non-numeric registry value raises an exception here.
        mnTipAmb = gFunPegaRegistro("TipAmb", "2", 1)
        mnFlaImpFatura = CInt(gFunPegaRegistro("FlaImpFatura", "1", 1))
        mnFlaImpDescricao = CInt(gFunPegaRegistro("FlaImpDescricao", "0", 1))
        mnFlaPrtNfFrete = CInt(gFunPegaRegistro("FlaPrtNfFrete", "0", 1))
        mnFlaFaturaVista = CInt(gFunPegaRegistro("FlaFaturaVista", "1", 1))
        vDebug = gFunPegaRegistro("ModoDebug", "", 1)
        ' Forced to 1, so the order-number helper is always considered for non-import items.
        mnFlaImpPedVenda = 1
        ' mnVersao is compared as an exact string throughout: "4.00" and "3.10" each have their
        ' own branches, and any other text takes the 2.00 element names, schemas and service
        ' classes. Example: a registry value "4.0" matches neither and ends up on the 2.00 path.
        mnVersao = gFunPegaRegistro("Versao", "3.10", 1)
        ' mnUF is compared only with "SVRS", "MT" and "SVAN" when the web service class is chosen.
        ' Any other value uses the default class for the version.
        mnUF = gFunPegaRegistro("UF", "", 1)
        ' In homologation the user must confirm with Yes; any other answer returns False with a
        ' cancellation message, before the database is opened.
        If mnTipAmb = "2" Then
            If MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFe e mude para ambiente de produção, deseja continuar ?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                gFunTransmiteNFE = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If
        ' ServicePointManager.SecurityProtocol is process-wide, so this setting affects every
        ' later HTTPS call in the process. It is set to Tls12 again before the license check and
        ' after authorization, so the wider 3.10/2.00 protocol set stays in force only when the
        ' license check is not reached.
        If mnVersao = "4.00" Then
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Else
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
        End If
        ' Debug mode is on only when the registry value is "S" (or "s" under text comparison). It
        ' shows message boxes at the TLS, certificate and signing steps.
        If vDebug = "S" Then
            MsgBox(Net.ServicePointManager.SecurityProtocol)
        End If

        ' Schemas are resolved under vPathApl, the executable's folder. Generated files go under
        ' vPath, which comes from the registry per company (gnSeqEmp): Gerados holds the NFe file
        ' (unsigned, then overwritten signed), Temporario holds the lot and receipt-query files,
        ' and Autorizados holds the final nfeProc. The folders are created when missing so the
        ' later CreateText and XmlWriter.Create calls find them.
        Dim vPathApl As String = My.Application.Info.DirectoryPath
        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)
        If Not Directory.Exists(vPath) Then My.Computer.FileSystem.CreateDirectory(vPath)
        If Not Directory.Exists(vPath & "\Gerados") Then My.Computer.FileSystem.CreateDirectory(vPath & "\Gerados")
        If Not Directory.Exists(vPath & "\Autorizados") Then My.Computer.FileSystem.CreateDirectory(vPath & "\Autorizados")
        If Not Directory.Exists(vPath & "\Temporario") Then My.Computer.FileSystem.CreateDirectory(vPath & "\Temporario")

        ' mdr is reused for every query on gDbSys, and each gSubOpenDynaset call replaces it. The
        ' previous reader is closed before the next open because only one reader at a time is used
        ' on this connection; queries that must run while mdr is still open use their own
        ' connection instead.
        Dim mdr As SqlClient.SqlDataReader = Nothing
        Dim vComando As String = ""
        Dim vTipoNF As String = ""

        '-----------Cabeçalho da Empresa
        Dim vCodIBGE As String = ""
        Dim vEstEmp As String = ""
        Dim vCGCEmp As String = ""
        Dim vCNPJCont As String = ""
        Dim vRazSocEmp As String = ""
        Dim vNomEmpOrigem As String = ""
        Dim vEndLogEmp As String = ""
        Dim vEndNumEmp As String = ""
        Dim vEndCplEmp As String = ""
        Dim vEndBaiEmp As String = ""
        Dim vCodMun As String = ""
        Dim vCidLoc As String = ""
        Dim vEndCEPEmp As String = ""
        Dim vNumTelEmp As String = ""
        Dim vFisDocIES As String = ""
        Dim vCodInsST As String = ""
        Dim vFlaModoVenda As Integer = 0
        Dim vCODCRT As Integer = 0
        Dim vAliqPIS As Single = 0
        Dim vAliqCOFINS As Single = 0
        Dim vAliqPISClas As Single = 0
        Dim vAliqCOFINSClas As Single = 0
        Dim vpAliqPIS As Single = 0
        Dim vpAliqCOFINS As Single = 0
        Dim vVlrTotalTrib As Single = 0
        Dim vTotTrib_Total As Single = 0
        Dim vTotTrib_EST_Total As Single = 0
        Dim vCodIBPT_CHV As String
        Dim vNum_PedCliente As String = ""
        Dim vTotFCP_Total As Single = 0
        Dim vTotFCPST_Total As Single = 0
        Dim vTotFCPSTRet_Total As Single = 0
        Dim vBasePIS As Single = 0
        Dim vBaseCOFINS As Single = 0
        Dim vFlaComp As Integer = 0
        Dim vFlaImpDI As Integer = 0
        Dim vFlaExporta As Integer = 0
        Dim vFlaMotoDevCFe As Integer = 0
        Dim vTotalSE As Single = 0
        Dim vTipoImp As String = "1"
        Dim vidLote As String = ""
        Dim vtMed As Integer = 0
        Dim vnRec As String = ""
        Dim vVersaoXML As String = ""
        Dim vnCFOP As String
        Dim vCodNot As String = ""
        Dim vnProt As String
        Dim vpICMS As Single = 0
        Dim vTotalProduto As Single = 0
        Dim vTotFCP_Item As Single = 0
        Dim vTotICM_Dest As Single = 0
        Dim vTotICMRem_Dest As Single = 0
        Dim vVlrFatura As Decimal = 0
        Dim vQtdFat As Integer = 0
        Dim vFlaVendeu As Boolean = False
        Dim vFlaImpFamilia As Integer = 0
        Dim vQtdItem As Integer = 0
        Dim vFlaMercantil As Integer = 0
        ' Defaults of 4 decimals. The parameter reads below replace them, with a default of 2 when
        ' the parameter is unset.
        Dim vParQtdCasaDec As Integer = 4
        Dim vParMatCasaDecVend As Integer = 4
        Dim vArquivo As String = ""
        Dim vArquivoEnv As String = ""
        Dim vArquivoRec As String = ""
        Dim file As System.IO.StreamReader
        Dim bcabec As String
        Dim bcorpo As String
        ' This placeholder certificate is replaced by the one returned from BuscaNroSerie before
        ' it is used for signing or as a client certificate.
        Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate2 = New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim msgResult As String = ""
        Dim vSchema As String = ""
        ' E-mail sent to the license check. The company registry value wins; the EMailNFe column
        ' of the emitter record is used only when the registry value is empty.
        Dim vEMailNFe As String = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)
        ' The XML declaration is omitted because the signed NFe is later embedded inside the
        ' enviNFe and nfeProc wrappers, which write their own declaration. A second declaration in
        ' the middle of those files would make them invalid XML.
        Dim param As New XmlWriterSettings()
        param.Encoding = Encoding.UTF8
        param.Indent = True
        param.IndentChars = "  "
        param.OmitXmlDeclaration = True
        Dim vFlaImpUniNFE As Integer
        Dim vParNFeMult As Integer
        Dim vEmiNFComp As Boolean = False

        ' gSubAbreDatabase reads these globals, so they must be assigned before it runs. Every
        ' query in this function then uses gDbSys, and most exit paths close it before returning.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        gSubAbreDatabase()

        ' Contingency types need a justification and a contingency start time. Both are prefilled
        ' from registry slot 1 and saved back there after checking, so a retry of the same
        ' contingency reuses them. The stored values are cleared only after a normal-emission
        ' authorization.
        If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
            vTexto_xJust = gFunPegaRegistro("cont_xJust", "", 1)
            vTexto_dhCont = gFunPegaRegistro("cont_dhCont", "", 1)

            ' InputBox returns an empty string when the user cancels, so Cancel is handled by the
            ' empty-text check below. The text must be 15 to 256 characters long; for example, a
            ' 12-character justification is refused.
            vTexto_xJust = InputBox("Coloque a justificativa da contigência (min 15 caracteres)", "Justificativa", vTexto_xJust)
            If vTexto_xJust = "" Then
                ' mdr has not been opened yet on this path, so the Nothing check keeps the Close
                ' call from failing.
                If mdr IsNot Nothing Then mdr.Close()
                gDbSys.Close()
                gFunTransmiteNFE = False
                vMsgErro = "Deve-se colocar a justificativa em contigência"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
            If Len(vTexto_xJust) < 15 Then
                If mdr IsNot Nothing Then mdr.Close()
                gDbSys.Close()
                gFunTransmiteNFE = False
                vMsgErro = "Deve-se ter no mínimo 15 caracteres"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
            If Len(vTexto_xJust) > 256 Then
                If mdr IsNot Nothing Then mdr.Close()
                gDbSys.Close()
                gFunTransmiteNFE = False
                vMsgErro = "Deve-se ter no máximo 256 caracteres"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            ' When no contingency time is stored, the database server clock is used. Versions 3.10
            ' and 4.00 format it as year-month-day, the letter T, hours:minutes:seconds and the
            ' UTC offset (zzz, such as -03:00); older versions get the same text without the
            ' offset.
            If vTexto_dhCont = "" Then
                vComando = "SELECT GETDATE() AS DtaCont "
                If gSubOpenDynaset(gDbSys, vComando, mdr) Then
                    If mdr.Read Then
                        If mnVersao = "3.10" Or mnVersao = "4.00" Then
                            vTexto_dhCont = Format(gFunMostra(mdr, "DtaCont", ""), "yyyy-MM-ddTHH:mm:sszzz")
                        Else
                            vTexto_dhCont = Format(gFunMostra(mdr, "DtaCont", ""), "yyyy-MM-dd") & "T" & Format(gFunMostra(mdr, "DtaCont", ""), "HH:mm:ss")
                        End If
                    Else
                        mdr.Close()
                        gDbSys.Close()
                        gFunTransmiteNFE = False
                        vMsgErro = "Erro ao pegar a data de contigência"
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If
                Else
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Erro ao pegar a data de contigência"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            End If
            gFunGravaRegistro("cont_xJust", vTexto_xJust, 1)
            gFunGravaRegistro("cont_dhCont", vTexto_dhCont, 1)
        End If

        '------------------------------------------------------------CONFIGURAÇÃO DOS PARÂMETROS-----------------------------------------------------------------

        vFlaImpUniNFE = CInt(gFunPegaParametro("gParCodMatInt", "0"))
        gParNfeImpDadAdic = CInt(gFunPegaParametro("gParNfeImpDadAdic", "1"))
        gParNfeDecICMS = CInt(gFunPegaParametro("gParNfeDecICMS", "0"))   '0 - Não ; 1 -Sim
        vParQtdCasaDec = CInt(Val(gFunPegaParametro("gParQtdCasaDec", "2")))
        vParMatCasaDecVend = CInt(Val(gFunPegaParametro("gParMatCasaDecVend", "2")))
        vParNFeMult = CInt(Val(gFunPegaParametro("gParNFeMult", "0")))
        gParHabUniNFe = CInt(gFunPegaParametro("gParHabUniNFe", "0"))

        ' Counts order links for the note. When at least one exists, and gParNFeMult is nonzero,
        ' receivables are matched only by the note's own 'NF' code, both in the installment count
        ' and in the cobr query.
        vComando = ""
        vComando = vComando & "SELECT "
        vComando = vComando & "   COUNT(*) AS QtdPed "
        vComando = vComando & "FROM "
        vComando = vComando & "    StMovNotaVdaPed Y "
        vComando = vComando & "WHERE "
        vComando = vComando & "   Y.SeqNotVda = " & Trim(vSeqReg) & " "
        If gSubOpenDynaset(gDbSys, vComando, mdr) Then
            If mdr.Read Then
                If gFunMostra(mdr, "QtdPed", 0) > 0 Then
                    vEmiNFComp = True
                End If
            End If
        End If
        mdr.Close()

        ' Loads the emitter from the company or store table. The state's IBGE code and the
        ' municipality code are joined by state and by city name under an accent- and
        ' case-insensitive collation, so "Sao Paulo" matches "São Paulo". A city that matches
        ' nothing leaves CodMun empty, and the check below aborts.
        vComando = ""
        If vSeqEmp_loja = 0 Then
            vComando = vComando & "SELECT "
            vComando = vComando & "   A.*, "
            vComando = vComando & "   B.CodIBGE, "
            vComando = vComando & "   C.CodMun "
            vComando = vComando & "FROM "
            vComando = vComando & "   SysEmpresa A "
            vComando = vComando & "   LEFT JOIN SysEstado B "
            vComando = vComando & "      ON B.UF = A.EndUFE "
            vComando = vComando & "   LEFT JOIN SysMunicipio C "
            vComando = vComando & "      ON C.CodUF  = B.CodIBGE COLLATE Latin1_General_CI_AI AND "
            vComando = vComando & "         C.NomMun = A.EndCid COLLATE Latin1_General_CI_AI "
            vComando = vComando & "WHERE "
            vComando = vComando & "   A.SeqReg = " & Str(gnSeqEmp) & " "
        Else
            vComando = vComando & "SELECT "
            vComando = vComando & "   A.*, "
            vComando = vComando & "   B.CodIBGE, "
            vComando = vComando & "   C.CodMun "
            vComando = vComando & "FROM "
            vComando = vComando & "   SysEmpresa_loja A "
            vComando = vComando & "   LEFT JOIN SysEstado B "
            vComando = vComando & "      ON B.UF = A.EndUFE "
            vComando = vComando & "   LEFT JOIN SysMunicipio C "
            vComando = vComando & "      ON C.CodUF  = B.CodIBGE COLLATE Latin1_General_CI_AI AND "
            vComando = vComando & "         C.NomMun = A.EndCid COLLATE Latin1_General_CI_AI "
            vComando = vComando & "WHERE "
            vComando = vComando & "   A.CodLoj = " & Str(gnSeqEmp) & " "
        End If
        Dim vSeqRegNFRef As Integer
        Dim xContador As Integer
        Dim w1 As XmlTextWriter
        If gSubOpenDynaset(gDbSys, vComando, mdr) Then
            If mdr.Read Then
                ' DocCGC is used both as the CNPJ part of the access key and as the emitter
                ' document, and it is compared with the recipient document to detect notes issued
                ' to the emitter itself.
                vCGCEmp = gFunMostra(mdr, "DocCGC", "")
                vCNPJCont = gFunMostra(mdr, "CNPJCont", "")
                vEstEmp = UCase(gFunMostra(mdr, "EndUFE", ""))
                vCidLoc = gFunMostra(mdr, "EndCid", "")
                vRazSocEmp = gFunMostra(mdr, "RazSoc", "")
                vNomEmpOrigem = gFunMostra(mdr, "NomEmp", "")
                vEndLogEmp = gFunMostra(mdr, "EndNom", "")
                vEndNumEmp = gFunMostra(mdr, "EndNum", "")
                vEndCplEmp = gFunMostra(mdr, "EndCpl", "")
                vEndBaiEmp = gFunMostra(mdr, "EndBai", "")
                vEndCEPEmp = gFunMostra(mdr, "EndCEP", "")
                ' Only the digits of the phone are kept, through gFunRetornaNumero. The result is
                ' sent to the license check and to the emit helper.
                vNumTelEmp = gFunRetornaNumero(gFunMostra(mdr, "NumTelEmp", ""))
                vAliqPIS = gFunMostra(mdr, "AliPIS", 0)
                If vEMailNFe = "" Then
                    vEMailNFe = gFunMostra(mdr, "EMailNFe", "")
                End If
                vAliqCOFINS = gFunMostra(mdr, "AliCOFINS", 0)
                vCODCRT = gFunMostra(mdr, "CodCRT", 3)
                ' Phones of up to 8 digits get "11" in front. For example "12345678" becomes
                ' "1112345678"; a 10-digit phone is left as it is.
                If Len(vNumTelEmp) <= 8 Then
                    vNumTelEmp = "11" & vNumTelEmp
                End If
                ' The state registration is trimmed because the value goes straight into the emit
                ' helper and padding from a fixed-width column would end up in the XML.
                vFisDocIES = Trim(gFunMostra(mdr, "DocIES", ""))
                vCodIBGE = gFunMostra(mdr, "CodIBGE", "")
                ' Without a municipality code the emitter has no cMunFG, so the function stops
                ' with the unmatched city name in the message.
                If gFunMostra(mdr, "CodMun", "") = "" Then
                    mdr.Close()
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Municipio da Empresa origem " & vCidLoc & " inexistente"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
                ' cMunFG and the emit helper get the state IBGE code followed by the municipality
                ' code. Example: "12" and "34567" give "1234567". The recipient checks below
                ' expect this same seven-character form.
                vCodMun = vCodIBGE + gFunMostra(mdr, "CodMun", "")
                '---------------------------------------------
                'Verifica se a Licença é válida
                '---------------------------------------------
                Try
                    ' The license service is called over TLS 1.2. A False answer stops emission
                    ' with a license message. An exception is caught and emission continues, so an
                    ' unreachable service does not block the note.
                    Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                    Dim obj As New validaempresa
                    If obj.verificaCNPJ4(vCGCEmp, vRazSocEmp, vNumTelEmp, vEMailNFe, vVerPro, 0) = False Then
                        mdr.Close()
                        gDbSys.Close()
                        gFunTransmiteNFE = False
                        vMsgErro = "Licença do Software vencida, entre em contato com o fornecedor. www.fornecedor.example"
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If
                Catch ex As Exception
                    Dim mensagemErro As String = ""
                    mensagemErro = "Err: gFunTransmiteNFE - " & vRazSocEmp & " - Fone:" & vNumTelEmp & " EMail: " & vEMailNFe & " Versão: " & vVerPro & " ERRO:" & ex.Message
                End Try
            Else
                mdr.Close()
                gDbSys.Close()
                gFunTransmiteNFE = False
                vMsgErro = "Empresa emitente não cadastrada"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
            mdr.Close()
        Else
            gDbSys.Close()
            gFunTransmiteNFE = False
            vMsgErro = "Erro ao abrir a tabela SysEmpresa"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        '-------------------------------------------------------------------------------------------------------
        'cNF - Código Númerico
        '-------------------------------------------------------------------------------------------------------
        vComando = ""
        ' Gives the note an 8-digit random cNF when it has none; a cNF already stored is kept.
        ' Each draw seeds RAND from the month, second and millisecond and zero-pads the result to
        ' 8 digits through dbo.gFunPreencheZero. A value already used on another note is redrawn
        ' after a 10 ms wait, with at most nine tries (@n 1 to 9). The UPDATE runs only for a
        ' value not found in StMovNotaVda.
        vComando = vComando & "DECLARE @cNF char(8) "
        vComando = vComando & "DECLARE @n as int "
        vComando = vComando & "IF (SELECT COALESCE(cNF,'') FROM StMovNotaVda WHERE SeqReg = " & Trim(vSeqReg) & ") = '' "
        vComando = vComando & "   BEGIN "
        vComando = vComando & "   SELECT @cNF = dbo.gFunPreencheZero(RAND( (DATEPART(mm, GETDATE()) * 100000 ) + (DATEPART(ss, GETDATE()) * 1000 ) + DATEPART(ms, GETDATE()) ) * 100000000,8) "
        vComando = vComando & "   SELECT @n = 1 "
        vComando = vComando & "   WHILE @n < 10 "
        vComando = vComando & "      BEGIN "
        vComando = vComando & "      IF NOT EXISTS (SELECT * FROM StMovNotaVda WHERE cNF = @cNF) "
        vComando = vComando & "         BEGIN "
        vComando = vComando & "         UPDATE StMovNotaVda SET cNF = @cNF WHERE SeqReg = " & Trim(vSeqReg) & " "
        vComando = vComando & "         BREAK "
        vComando = vComando & "         END "
        vComando = vComando & "      ELSE "
        vComando = vComando & "         SELECT @cNF = dbo.gFunPreencheZero(RAND( (DATEPART(mm, GETDATE()) * 100000 ) + (DATEPART(ss, GETDATE()) * 1000 ) + DATEPART(ms, GETDATE()) ) * 100000000,8)  "
        vComando = vComando & "      WAITFOR DELAY '00:00:00.01' "
        vComando = vComando & "      SELECT @n = @n + 1 "
        vComando = vComando & "      END "
        vComando = vComando & "   END "
        ' The cNF must be in the table before the header query below, because that query reads it
        ' into both the access key and the cNF element.
        If gSubExecutaSQL(gDbSys, vComando, True) = False Then
            gDbSys.Close()
            gFunTransmiteNFE = False
            vMsgErro = "Erro ao gerar o campo cNF"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        '-------------------------------------------------------------------------------------------------------
        'PEGA DADOS IMPORTANTES PARA MONTAGEM DA CHAVE DA NFE
        '-------------------------------------------------------------------------------------------------------
        vComando = ""
        ' One row with the note header, the nature of operation, the client, the delivery address,
        ' the referenced note and several counts. FlaVenda is 0 for entry notes (TipNot '1') and
        ' for exit notes whose nature is flagged as simple remittance, service, return or import,
        ' and 1 otherwise; it reaches the PIS/COFINS helpers as vFlaVendeu.
        vComando = vComando & "SELECT "
        vComando = vComando & "   A.CodNot, "
        vComando = vComando & "   A.cNF, "
        vComando = vComando & "   A.DtaEnt, "
        vComando = vComando & "   A.DtaSai, "
        vComando = vComando & "   A.HorSai, "
        vComando = vComando & "   A.TipNot, "
        vComando = vComando & "   A.CodSerie, "
        vComando = vComando & "   A.CfoOpr, "
        vComando = vComando & "   A.nRec, "
        vComando = vComando & "   A.tMed, "
        vComando = vComando & "   A.idLote, "
        vComando = vComando & "   A.indPres, "
        vComando = vComando & "   A.FlaModoVenda, "
        vComando = vComando & "   A.NatOperacao, "
        vComando = vComando & "   B.NomCFO, "
        vComando = vComando & "   B.FlaComp, "
        vComando = vComando & "   CASE "
        vComando = vComando & "      WHEN A.TipNot = '1' THEN 0 "
        vComando = vComando & "      WHEN A.TipNot = '0' AND B.FlaSimRem = 1 THEN 0 "
        vComando = vComando & "      WHEN A.TipNot = '0' AND B.FlaServ = 1 THEN 0 "
        vComando = vComando & "      WHEN A.TipNot = '0' AND B.FlaDev = 1 THEN 0 "
        vComando = vComando & "      WHEN A.TipNot = '0' AND B.FlaImp = 1 THEN 0 "
        vComando = vComando & "      ELSE 1"
        vComando = vComando & "   END AS FlaVenda, "
        vComando = vComando & "   B.FlaImp AS FlaImp, "
        vComando = vComando & "   A.AliICMSNF, "
        vComando = vComando & "   A.VersaoXML, "
        vComando = vComando & "   A.FlaNFComp, "
        vComando = vComando & "   A.FlaRemCFe, "
        vComando = vComando & "   A.ObsCorpNota,  "
        vComando = vComando & "   A.ImpLocDes,  "
        vComando = vComando & "   A.ImpUFDes,  "
        vComando = vComando & "   A.CodPais,  "
        vComando = vComando & "   A.NomPais,  "
        vComando = vComando & "   A.VlrTotal,  "
        vComando = vComando & "   A.VlrICMS,  "
        vComando = vComando & "   A.VlrICMSDeson, "
        vComando = vComando & "   A.VlrFatura,  "
        vComando = vComando & "   A.FlaImpFam,  "
        vComando = vComando & "   A.CodPedCli, "
        vComando = vComando & "   A.IndIBPT_CHV, "
        vComando = vComando & "   A.CNPJ_interm, "
        vComando = vComando & "   A.NomFan_Interm, "
        vComando = vComando & "   IETAB.CodInsST, "
        vComando = vComando & "   C.CodCgcCpf, "
        vComando = vComando & "   C.RazSoc, "
        vComando = vComando & "   C.EndLog, "
        vComando = vComando & "   C.EndNom, "
        vComando = vComando & "   C.EndNum, "
        vComando = vComando & "   C.EndBai, "
        vComando = vComando & "   C.EndCid, "
        vComando = vComando & "   C.EndUF, "
        vComando = vComando & "   C.EndCEP, "
        vComando = vComando & "   C.DDD, "
        vComando = vComando & "   C.NumTel, "
        vComando = vComando & "   C.CodReg, "
        vComando = vComando & "   C.Suframa, "
        vComando = vComando & "   E.CodIBGE, "
        vComando = vComando & "   RTRIM(F.CodUF) + RTRIM(F.CodMun) AS CodMun, "
        vComando = vComando & "   A.FlaRetira , "
        ' When the note has no delivery street of its own, every delivery column falls back to the
        ' client's 'EN' address. A single non-empty EndNomPEnt switches all of these columns to
        ' the note's values together.
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.RazSoc ELSE A.RazSocPEnt END AS RazSocEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.CodCgcCpf ELSE A.CodCgcCpfPEnt END AS CodCgcCpfEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.CodInscEst ELSE A.CodInscEstPEnt END AS CodInscEstEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndLog ELSE A.EndLogPEnt END AS EndLogEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndNom ELSE A.EndNomPEnt END AS EndNomEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndNum ELSE A.EndNumPEnt END AS EndNumEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndBai ELSE A.EndBaiPEnt END AS EndBaiEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndCEP ELSE A.EndCEPPEnt END AS EndCEPEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndCid ELSE A.EndCidPEnt END AS EndCidEnt, "
        vComando = vComando & "   CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndUF ELSE A.EndUFPEnt END AS EndUFEnt, "
        vComando = vComando & "   RTRIM(F1.CodUF) + RTRIM(F1.CodMun) AS CodMunEnt, "
        ' The reference key is the note's own RefNFe; when that is null it is the stored key of
        ' the note pointed to by SeqRegNFRef. The complementary and return checks below need
        ' either this key or the referenced note or coupon number.
        vComando = vComando & "   COALESCE(A.RefNFe, CP.ChaveAcesso) AS ChaveAcessoRef, "
        vComando = vComando & "   A.refECF_mod, "
        vComando = vComando & "   A.refECF_nECF, "
        vComando = vComando & "   A.refECF_nCOO, "
        vComando = vComando & "   CP.DtaEnt      AS DtaEntRef, "
        vComando = vComando & "   CP.CodNot      AS CodNotRef, "
        vComando = vComando & "   CP.CodSerie    AS CodSerieRef, "
        vComando = vComando & "   A.SeqRegNFRef  AS SeqRegNFRef, "
        vComando = vComando & "   PED.Flag_ML  AS Flag_ML, "
        vComando = vComando & "   REF.SeqInc     AS SeqInc_NFRef, "
        vComando = vComando & "   REFUF.CodIBGE  AS CodUF_NFRef, "
        vComando = vComando & "   REF.AAMM       AS AAMM_NFRef, "
        vComando = vComando & "   REF.CodCgcCpf  AS CodCgcCpf_NFRef , "
        vComando = vComando & "   REF.InscEst    AS InscEst_NFRef, "
        vComando = vComando & "   REF.mod        AS mod_NFRef, "
        vComando = vComando & "   REF.serie      AS serie_NFRef, "
        vComando = vComando & "   REF.nNF        AS nNF_NFRef, "
        vComando = vComando & "   REF.refCTe     AS refCTe_NFRef, "
        ' QtdNFeRef_Exp counts export items that carry a referenced NFe key, and a nonzero count
        ' switches NFref to those keys. CodNCMRef is the highest NCM among the referenced note's
        ' items. QtdItem decides whether complementary notes get a det section.
        vComando = vComando & "   (SELECT COUNT(*) FROM StMovItemVda Y LEFT JOIN StMovItemVda_Exp Z ON Z.SeqReg = Y.SeqReg WHERE Y.TipMov = 'VEND' and Y.SeqEmp = A.SeqEmp AND Y.CodLoj = A.CodLoj AND Y.CodMov = A.CodMov AND Z.SeqReg IS NOT NULL AND COALESCE(Z.chNFe,'') <> '') AS QtdNFeRef_Exp, "
        vComando = vComando & "   (SELECT MAX(Z.CodClasExt) FROM StMovItemVda Y LEFT JOIN SysClasFiscal Z ON Z.CodClas = Y.ClasFis WHERE Y.TipMov = 'VEND' and Y.SeqEmp = CP.SeqEmp AND Y.CodLoj = CP.CodLoj AND Y.CodMov = CP.CodMov) AS CodNCMRef, "
        vComando = vComando & "   (SELECT COUNT(*) FROM StMovItemVda Y WHERE Y.TipMov = 'VEND' and Y.SeqEmp = A.SeqEmp AND Y.CodLoj = A.CodLoj AND Y.CodMov = A.CodMov) AS QtdItem, "

        ' QtdFat adds the nonzero receivables linked to the note to the nonzero StMovFatura rows.
        ' With mnFlaImpFatura 0 it is the constant 0, which suppresses the cobr group and makes
        ' indPag "0" in versions before 4.00.
        If mnFlaImpFatura <> 0 Then
            vComando = vComando & "   ( "
            vComando = vComando & "   SELECT "
            vComando = vComando & "      COUNT(*) "
            vComando = vComando & "   FROM "
            vComando = vComando & "      stMovNotaVda X "
            vComando = vComando & "      LEFT JOIN StMovPedVenda Y "
            vComando = vComando & "         ON Y.SeqEmp = X.SeqEmpOrc AND "
            vComando = vComando & "            Y.CodLoj = X.CodLojOrc AND "
            vComando = vComando & "            Y.CodMov = X.CodMovOrc "
            vComando = vComando & "      LEFT JOIN FinOprRecCobr Z "
            vComando = vComando & "        ON Z.SeqEmp = X.SeqEmp AND "
            vComando = vComando & "           Z.CodLoj = X.CodLoj AND "
            ' Receivable codes are 'NF' followed by the note SeqReg (characters 3 to 10), or 'PV'
            ' followed by the order SeqReg (characters 3 to 9). Example: CodRec "NF00001234"
            ' matches note 1234. In multi-note mode only 'NF' codes count; otherwise 'PV' codes
            ' count when the note has a linked order and 'NF' codes when it does not.
            If vParNFeMult <> 0 And vEmiNFComp Then
                vComando = vComando & "           SUBSTRING(Z.CodRec,1,2) = 'NF' AND "
                vComando = vComando & "           CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg "
            Else
                vComando = vComando & "           ( "
                vComando = vComando & "             ( "
                vComando = vComando & "               Y.SeqReg IS NULL AND "
                vComando = vComando & "               SUBSTRING(Z.CodRec,1,2) = 'NF' AND "
                vComando = vComando & "               CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg "
                vComando = vComando & "             ) OR ( "
                vComando = vComando & "               Y.SeqReg IS NOT NULL AND "
                vComando = vComando & "               SUBSTRING(Z.CodRec,1,2) = 'PV' AND "
                vComando = vComando & "               CONVERT(int, SUBSTRING(Z.CodRec,3,7)) = Y.SeqReg "
                vComando = vComando & "             ) "
                vComando = vComando & "           ) "
            End If
            vComando = vComando & "    WHERE "
            vComando = vComando & "       X.SeqReg = " & Trim(vSeqReg) & " AND "
            ' With mnFlaFaturaVista 0, installments dated on or before the note's issue date
            ' (A.DtaEnt of the outer query) are left out of the count. With 1, every nonzero
            ' installment counts.
            If mnFlaFaturaVista = 0 Then
                vComando = vComando & "       Z.Data > A.DtaEnt AND "
            End If
            vComando = vComando & "       COALESCE(Z.Valor,0) <> 0 "
            vComando = vComando & "   ) + "
            vComando = vComando & "   ( "
            vComando = vComando & "   SELECT "
            vComando = vComando & "      COUNT(*) "
            vComando = vComando & "   FROM "
            vComando = vComando & "      StMovFatura X "
            vComando = vComando & "    WHERE "
            vComando = vComando & "       X.SeqNot = " & Trim(vSeqReg) & " AND "
            If mnFlaFaturaVista = 0 Then
                vComando = vComando & "       X.Data > A.DtaEnt AND "
            End If
            vComando = vComando & "       COALESCE(X.Valor,0) <> 0 "
            vComando = vComando & "   ) AS QtdFat "
        Else
            vComando = vComando & "   0 AS QtdFat "
        End If
        vComando = vComando & "FROM "
        vComando = vComando & "   StMovNotaVda A "
        vComando = vComando & "   LEFT JOIN SysNatOperacao B "
        vComando = vComando & "      ON B.CodCFO = A.CfoOpr "
        vComando = vComando & "   LEFT JOIN StCliente C "
        vComando = vComando & "      ON C.SeqReg = A.SeqCli "
        vComando = vComando & "   LEFT JOIN StClienteEnd D "
        vComando = vComando & "      ON D.SeqCli = C.SeqReg AND  "
        vComando = vComando & "         D.TipEnd = 'EN'  "
        vComando = vComando & "   LEFT JOIN SysEstado E "
        vComando = vComando & "      ON E.UF = C.EndUF "
        vComando = vComando & "   LEFT JOIN SysMunicipio F "
        vComando = vComando & "      ON F.CodUF  = E.CodIBGE COLLATE Latin1_General_CI_AI AND "
        vComando = vComando & "         F.NomMun = C.EndCid COLLATE Latin1_General_CI_AI "
        vComando = vComando & "   LEFT JOIN SysEstado E1 "
        vComando = vComando & "      ON E1.UF = CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndUF ELSE A.EndUFPEnt END "
        vComando = vComando & "   LEFT JOIN SysMunicipio F1 "
        vComando = vComando & "      ON F1.CodUF  = E1.CodIBGE COLLATE Latin1_General_CI_AI AND "
        vComando = vComando & "         F1.NomMun = CASE WHEN COALESCE(A.EndNomPEnt,'') = '' THEN D.EndCid ELSE A.EndCidPEnt END COLLATE Latin1_General_CI_AI "
        vComando = vComando & "   LEFT JOIN StMovNotaVda CP "
        vComando = vComando & "      ON CP.SeqReg = A.SeqRegNFRef "
        vComando = vComando & "   LEFT JOIN StMovNotaVdaNFeRef REF "
        vComando = vComando & "      ON REF.SeqRegNFe = A.SeqReg "
        vComando = vComando & "   LEFT JOIN SysEstado REFUF "
        vComando = vComando & "      ON REFUF.UF = REF.cUF "
        vComando = vComando & "   LEFT JOIN SysEmpInsEstST IETAB "
        vComando = vComando & "      ON IETAB.UF  = C.EndUF AND "
        vComando = vComando & "         IETAB.SeqEmp = " & Str(gnSeqEmp) & " "
        vComando = vComando & "   LEFT JOIN StMovPedVenda PED "
        vComando = vComando & "      ON PED.SeqEmp = A.SeqEmpOrc AND "
        vComando = vComando & "         PED.CodLoj = A.CodLojOrc AND "
        vComando = vComando & "         PED.CodMov = A.CodMovOrc "
        vComando = vComando & "WHERE "
        vComando = vComando & "   A.SeqReg = " & Trim(vSeqReg) & " "

        ' A failed open and a missing note row each return False after closing what is open. The
        ' reader stays open after Read succeeds, because the helpers called below read this row.
        If gSubOpenDynaset(gDbSys, vComando, mdr) = False Then
            gDbSys.Close()
            gFunTransmiteNFE = False
            vMsgErro = "Erro ao abrir a tabela de Nota Fiscal"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If
        If mdr.Read = False Then
            mdr.Close()
            gDbSys.Close()
            gFunTransmiteNFE = False
            vMsgErro = "Nota Fiscal não existente"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        Else
            Dim vDigChaNFE As String = ""
            Dim mModNFe As String = "55"
            Dim mChaveAcesso As String = ""
            Dim mTipoEmissao As String = "0"
            Dim mFinaNFe As String
            Dim mTipoEmitindo As String = ""
            Dim vFlaAjuste As Boolean = False
            Dim mChaveAcessoRef As String = ""
            Dim mModECF As String = ""
            Dim mNroECF As String = ""
            Dim mNroCOO As String = ""
            Dim vCodNCMRef As String = ""
            Dim vObsCorpNota As String = ""
            Dim vRef As String = ""
            Dim vImpLocDes As String = ""
            Dim vImpUFDes As String = ""
            Dim vEndUF As String = ""

            ' FlaNFComp picks the note's purpose. 1 is a price complement (mFinaNFe 2). 2 is a tax
            ' complement (3). 3 is a return (4). 4 is an adjustment, written as finNFe 3 through
            ' mTipoEmitindo while mFinaNFe stays 1, so items and totals follow the normal path.
            ' Complements need a reference key or referenced note number; returns need a key or a
            ' coupon COO.
            If gFunMostra(mdr, "FlaNFComp", 0) = 1 Then
                'COMPLEMENTAR DE PREÇO
                vSeqRegNFRef = gFunMostra(mdr, "SeqRegNFRef", 0)

                '-------------------------------------------------------------------------------------------------------
                'PEGA DADOS DA CAPA DA NOTA DA NOTA DE ORIGEM
                '-------------------------------------------------------------------------------------------------------
                mFinaNFe = "2"
                mChaveAcessoRef = gFunMostra(mdr, "ChaveAcessoRef", "")
                vCodNCMRef = gFunMostra(mdr, "CodNCMRef", "")
                If gFunMostra(mdr, "ChaveAcessoRef", "") = "" And gFunMostra(mdr, "CodNotRef", "") = "" Then
                    mdr.Close()
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Para emissão de NF Complementar precisa-se digitar a NF de origem"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

            ElseIf gFunMostra(mdr, "FlaNFComp", 0) = 2 Then
                'COMPLEMENTAR DE IMPOSTOS
                mFinaNFe = "3"

                mChaveAcessoRef = gFunMostra(mdr, "ChaveAcessoRef", "")
                vCodNCMRef = gFunMostra(mdr, "CodNCMRef", "")
                If gFunMostra(mdr, "ChaveAcessoRef", "") = "" And gFunMostra(mdr, "CodNotRef", "") = "" Then
                    mdr.Close()
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Para emissão de NF Complementar precisa-se digitar a NF de origem"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            ElseIf gFunMostra(mdr, "FlaNFComp", 0) = 3 Then
                'DEVOLUÇÃO
                vSeqRegNFRef = gFunMostra(mdr, "SeqRegNFRef", 0)

                '-------------------------------------------------------------------------------------------------------
                'PEGA DADOS DA CAPA DA NOTA DA NOTA DE ORIGEM
                '-------------------------------------------------------------------------------------------------------
                mFinaNFe = "4"
                mChaveAcessoRef = gFunMostra(mdr, "ChaveAcessoRef", "")
                mModECF = gFunMostra(mdr, "refECF_mod", "")
                mNroECF = gFunMostra(mdr, "refECF_nECF", "")
                mNroCOO = gFunMostra(mdr, "refECF_nCOO", "")
                If gFunMostra(mdr, "ChaveAcessoRef", "") = "" And gFunMostra(mdr, "refECF_nCOO", "") = "" Then
                    mdr.Close()
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Para emissão de NF de Devolução precisa-se digitar a NF de origem"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            ElseIf gFunMostra(mdr, "FlaNFComp", 0) = 4 Then
                'Ajuste
                vFlaAjuste = True
                mTipoEmitindo = "3"
                mFinaNFe = "1"
            ElseIf gFunMostra(mdr, "FlaRemCFe", 0) = 1 Then
                vFlaMotoDevCFe = 1
                mFinaNFe = "1"
                mChaveAcessoRef = gFunMostra(mdr, "ChaveAcessoRef", "")
                mModECF = gFunMostra(mdr, "refECF_mod", "")
                mNroECF = gFunMostra(mdr, "refECF_nECF", "")
                mNroCOO = gFunMostra(mdr, "refECF_nCOO", "")
            ElseIf gFunMostra(mdr, "VlrTotal", 0) = 0 And (gFunMostra(mdr, "VlrICMS", 0) <> 0 Or gFunMostra(mdr, "VlrICMS", 0)) And vCGCEmp = gFunMostra(mdr, "CodCgcCpf", "") Then
                mTipoEmitindo = "3"
                mFinaNFe = "1"
            Else
                mFinaNFe = "1"
            End If

            ' The recipient municipality must resolve to a seven-character code unless the state
            ' is "EX". Example: an unmatched city gives a code shorter than 7 characters and stops
            ' emission.
            If Len(gFunMostra(mdr, "CodMun", "")) < 7 And gFunMostra(mdr, "EndUF", "") <> "EX" Then
                gFunTransmiteNFE = False
                vMsgErro = "Municipio " + gFunMostra(mdr, "EndCid", "") + " Inexistente"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                mdr.Close()
                gDbSys.Close()
                Exit Function
            End If
            ' The delivery municipality is checked only when the delivery street is filled and
            ' differs from the client's street. The delivery columns already fall back to the 'EN'
            ' address, so in that case they name a separate place.
            If gFunMostra(mdr, "EndNomEnt", "") <> "" And gFunMostra(mdr, "EndNomEnt", "") <> gFunMostra(mdr, "EndNom", "") Then
                If Len(gFunMostra(mdr, "CodMunEnt", "")) < 7 Then
                    gFunTransmiteNFE = False
                    vMsgErro = "Municipio (Entrega) " + gFunMostra(mdr, "EndCidEnt", "") + " Inexistente"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    mdr.Close()
                    gDbSys.Close()
                    Exit Function
                End If
            End If
            ' A CFOP beginning with 7 marks an export. Each item then gets detExport rows, and the
            ' exporta group is written after infAdic.
            If Mid(gFunMostra(mdr, "CfoOpr", ""), 1, 1) = "7" Then
                vFlaExporta = 1
            Else
                vFlaExporta = 0
            End If
            vQtdItem = gFunMostra(mdr, "QtdItem", 0)
            vFlaImpDI = gFunMostra(mdr, "FlaImp", 0)

            ' vFlaComp is kept only for normal-purpose notes. Complements and returns get 0, which
            ' disables the grouped-service section and the zeroing of the total-tribute base.
            If mFinaNFe <> "1" Then
                vFlaComp = 0
            Else
                vFlaComp = gFunMostra(mdr, "FlaComp", 0)
            End If

            vFlaImpFamilia = gFunMostra(mdr, "FlaImpFam", 0)

            vFlaModoVenda = gFunMostra(mdr, "FlaModoVenda", 0)
            If gFunMostra(mdr, "FlaVenda", 0) = 1 Then
                vFlaVendeu = True
            Else
                vFlaVendeu = False
            End If
            vCodInsST = gFunMostra(mdr, "CodInsST", "")
            vnRec = gFunMostra(mdr, "nRec", "")
            ' Receipt data from a previous send. An empty nRec means the note is generated and
            ' sent again; a stored nRec leads straight to polling unless vFlaGeraXML forces
            ' regeneration.
            vtMed = CInt(Val(gFunMostra(mdr, "tMed", "0")))
            vidLote = gFunMostra(mdr, "idLote", "")
            vnCFOP = Mid(gFunMostra(mdr, "CfoOpr", ""), 1, 4)
            ' A missing VersaoXML reads as "1.10". When an existing receipt is reused, this value
            ' must equal mnVersao or the function stops.
            vVersaoXML = gFunMostra(mdr, "VersaoXML", "1.10")
            vObsCorpNota = gFunMostra(mdr, "ObsCorpNota", "")
            vImpLocDes = gFunMostra(mdr, "ImpLocDes", "")
            vImpUFDes = gFunMostra(mdr, "ImpUFDes", "")
            vEndUF = gFunMostra(mdr, "EndUF", "")
            vNum_PedCliente = gFunMostra(mdr, "CodPedCli", "")
            vFlaMercantil = gFunMostra(mdr, "Flag_ML", 0)
            vQtdFat = gFunMostra(mdr, "QtdFat", 0)
            vTotalProduto = gFunMostra(mdr, "VlrTotal", 0)
            ' vVlrTotalTrib is the base of the approximate-tribute percentage. It is zero for
            ' vFlaComp 2, which keeps that text out of infCpl.
            If vFlaComp = 2 Then
                vVlrTotalTrib = 0
            Else
                vVlrTotalTrib = gFunMostra(mdr, "VlrTotal", 0)
            End If
            vCodIBPT_CHV = gFunMostra(mdr, "IndIBPT_CHV", "")
            vVlrFatura = gFunMostra(mdr, "VlrFatura", 0)
            ' Price complements pass a zero note ICMS rate to the ICMS helpers that take vpICMS
            ' (10, 30, 70, 90, 201, 202, 900); the other purposes pass the note's AliICMSNF.
            If mFinaNFe = "2" Then
                vpICMS = 0
            Else
                vpICMS = gFunMostra(mdr, "AliICMSNF", 0)
            End If
            vCodNot = gFunMostra(mdr, "CodNot", "")

            ' The key is built in a fixed order: state code, year and month of issue (yyMM),
            ' emitter CNPJ, model 55, series padded to 3 digits, number padded to 9, emission
            ' type, then cNF. Example: series "1" becomes "001" and number "123" becomes
            ' "000000123". Only series and number are padded, so the other parts must already have
            ' their full lengths.
            mChaveAcesso = ""
            'cUF:  Código da UF do emitente do Documento Fiscal
            mChaveAcesso = mChaveAcesso & vCodIBGE
            'AAMM: Ano e Mês
            mChaveAcesso = mChaveAcesso & Format(gFunMostra(mdr, "DtaEnt", ""), "yyMM")
            'CNPJ: CNPJ do emitente
            mChaveAcesso = mChaveAcesso & vCGCEmp
            'mod:  Código do modelo do Documento Fiscal (55-NFE; 57-CTE)
            mChaveAcesso = mChaveAcesso & mModNFe
            'serie:  Série do documento fiscal
            mChaveAcesso = mChaveAcesso & Format(Val(gFunMostra(mdr, "CodSerie", "")), "000")
            'nNF: Número do documento fiscal
            mChaveAcesso = mChaveAcesso & Format(Val(gFunMostra(mdr, "CodNot", "")), "000000000")
            'tpEmis: Tipo de Emissão
            mChaveAcesso = mChaveAcesso & vtpEmis
            'cNF: Código Numérico
            mChaveAcesso = mChaveAcesso + gFunMostra(mdr, "cNF", "")

            ' The check digit from mFunDigVerMod11 is appended to the key. The same digit is
            ' written to cDV, so the key and the ide group stay consistent.
            vDigChaNFE = mFunDigVerMod11(mChaveAcesso)    'Dig
            mChaveAcesso = mChaveAcesso & vDigChaNFE

            '-------------------------------------------------------------------------------------------------------
            'GERA ARQUIVO XML
            '-------------------------------------------------------------------------------------------------------
            vArquivo = mChaveAcesso & "-nfe.xml"

            ' Generation runs when there is no receipt yet, or when the caller forces it with
            ' vFlaGeraXML, even if a receipt exists.
            If vnRec = "" Or vFlaGeraXML = True Then
                'Gera o XML
                Dim xmlNFe As XmlWriter = XmlWriter.Create(vPath & "\Gerados\" & vArquivo, param)
                ' The root carries the NF-e namespace. The Id attribute "NFe" plus the key is what
                ' the signature targets when Assinar signs the infNFe element.
                xmlNFe.WriteStartElement("NFe", "http://www.portalfiscal.inf.br/nfe")
                xmlNFe.WriteStartElement("infNFe")
                xmlNFe.WriteAttributeString("Id", "NFe" & mChaveAcesso)
                xmlNFe.WriteAttributeString("versao", mnVersao)
                xmlNFe.WriteStartElement("ide")

                xmlNFe.WriteStartElement("cUF")
                xmlNFe.WriteString(vCodIBGE)
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("cNF")
                xmlNFe.WriteString(gFunMostra(mdr, "cNF", ""))
                xmlNFe.WriteEndElement()

                ' The nature-of-operation text typed on the note wins over the CFOP name. Free
                ' text goes through gFunRetHTML before it is written, here and in the other
                ' descriptive elements.
                xmlNFe.WriteStartElement("natOp")
                If gFunMostra(mdr, "NatOperacao", "") <> "" Then
                    xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "NatOperacao", "")))
                Else
                    xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "NomCFO", "")))
                End If
                xmlNFe.WriteEndElement()

                ' indPag exists only before 4.00, and in 4.00 it moves into the pag group. It is
                ' "1" when any installment was counted and "0" otherwise.
                If mnVersao <> "4.00" Then
                    xmlNFe.WriteStartElement("indPag")
                    If gFunMostra(mdr, "QtdFat", 0) > 0 Then
                        xmlNFe.WriteString("1")
                    Else
                        xmlNFe.WriteString("0")
                    End If
                    xmlNFe.WriteEndElement()
                End If
                xmlNFe.WriteStartElement("mod")
                xmlNFe.WriteString(mModNFe)
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("serie")
                ' Val and Trim drop leading zeros, so series "001" is written as "1" and number
                ' "000123" as "123". The access key above holds the padded forms.
                xmlNFe.WriteString(Trim(Val(gFunMostra(mdr, "CodSerie", ""))))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("nNF")
                xmlNFe.WriteString(Trim(Val(gFunMostra(mdr, "CodNot", ""))))
                xmlNFe.WriteEndElement()
                ' 3.10 and 4.00 write dhEmi with time and UTC offset; older versions write dEmi
                ' with the date only.
                If mnVersao = "3.10" Or mnVersao = "4.00" Then
                    xmlNFe.WriteStartElement("dhEmi")
                    xmlNFe.WriteString(Format(gFunMostra(mdr, "DtaEnt", ""), "yyyy-MM-ddTHH:mm:sszzz"))
                    xmlNFe.WriteEndElement()
                Else
                    xmlNFe.WriteStartElement("dEmi")
                    xmlNFe.WriteString(Format(gFunMostra(mdr, "DtaEnt", ""), "yyyy-MM-dd"))
                    xmlNFe.WriteEndElement()
                End If

                ' dhSaiEnt is written only when the exit date is not null. HorSai is read by
                ' position: characters 1 to 2 give the hour and 4 to 5 the minutes, so "14:30"
                ' gives 14 and 30, and seconds are always 0. A time text in another layout
                ' produces different values or an invalid DateTime.
                If VarType(mdr("DtaSai")) <> vbNull Then
                    Dim vDtaSai As String
                    Dim vHorSai As String
                    Dim dhSaiEntData As Date

                    vDtaSai = Format(gFunMostra(mdr, "DtaSai", ""), "yyyyMMdd")
                    vHorSai = gFunMostra(mdr, "HorSai", "")

                    dhSaiEntData = New DateTime(CInt(Val(Mid(vDtaSai, 1, 4))), CInt(Val(Mid(vDtaSai, 5, 2))), CInt(Val(Mid(vDtaSai, 7, 2))), CInt(Val(Mid(vHorSai, 1, 2))), CInt(Val(Mid(vHorSai, 4, 2))), 0)

                    xmlNFe.WriteStartElement("dhSaiEnt")
                    xmlNFe.WriteString(Format(dhSaiEntData, "yyyy-MM-ddTHH:mm:sszzz"))
                    xmlNFe.WriteEndElement()
                End If

                ' tpNF is the reverse of TipNot: TipNot "1" gives tpNF "0" and anything else gives
                ' "1". vTipoNF keeps the written value for the IPI and return helpers and for the
                ' installment condition.
                xmlNFe.WriteStartElement("tpNF")
                If gFunMostra(mdr, "TipNot", "") = "1" Then
                    vTipoNF = "0"
                    xmlNFe.WriteString("0")
                Else
                    vTipoNF = "1"
                    xmlNFe.WriteString("1")
                End If
                xmlNFe.WriteEndElement()

                ' idDest is 3 for a foreign recipient ("EX"), 1 when the recipient's state equals
                ' the emitter's and 2 otherwise.
                xmlNFe.WriteStartElement("idDest")
                If gFunMostra(mdr, "EndUF", "") = "EX" Then
                    xmlNFe.WriteString("3")
                ElseIf gFunMostra(mdr, "EndUF", "") = vEstEmp Then
                    xmlNFe.WriteString("1")
                Else
                    xmlNFe.WriteString("2")
                End If
                xmlNFe.WriteEndElement()

                'cMunFG é o codigo do Municipio de Ocorrência do Fator Gerador do ICMS
                'O local de ocorrência do fato gerador do ICMS é o municipio do emitente da nota
                xmlNFe.WriteStartElement("cMunFG")
                xmlNFe.WriteString(vCodMun)
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("tpImp")
                xmlNFe.WriteString(vTipoImp)
                xmlNFe.WriteEndElement()

                ' tpEmis must equal the emission-type digit inside the access key; both come from
                ' the same vtpEmis.
                xmlNFe.WriteStartElement("tpEmis")
                xmlNFe.WriteString(vtpEmis)
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("cDV")
                xmlNFe.WriteString(vDigChaNFE)
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("tpAmb")
                xmlNFe.WriteString(mnTipAmb)
                xmlNFe.WriteEndElement()

                ' Adjustments and self-addressed zero-total notes write mTipoEmitindo; every other
                ' note writes its purpose code.
                xmlNFe.WriteStartElement("finNFe")
                If mTipoEmitindo <> "" Then
                    xmlNFe.WriteString(mTipoEmitindo)
                Else
                    xmlNFe.WriteString(mFinaNFe)
                End If
                xmlNFe.WriteEndElement()

                ' FlaModoVenda 0 marks a final-consumer sale (indFinal 1); any other value writes
                ' 0.
                xmlNFe.WriteStartElement("indFinal")
                If vFlaModoVenda = 0 Then
                    'Se for para o consumidor final
                    xmlNFe.WriteString("1")
                Else
                    xmlNFe.WriteString("0")
                End If
                xmlNFe.WriteEndElement()

                ' Complements always write indPres 0. Other notes use the stored value, where 100
                ' is added as an offset that is removed here: 102 is written as 2 and 1 stays 1.
                ' The resulting mIndPres decides whether indIntermed follows.
                Dim mIndPres As Integer = 0
                xmlNFe.WriteStartElement("indPres")
                If mFinaNFe = "2" Or mFinaNFe = "3" Then
                    mIndPres = 0
                    xmlNFe.WriteString("0")
                Else
                    If gFunMostra(mdr, "indPres", 0) >= 100 Then
                        mIndPres = gFunMostra(mdr, "indPres", 0) - 100
                        xmlNFe.WriteString(Trim(gFunMostra(mdr, "indPres", 0) - 100))
                    Else
                        mIndPres = gFunMostra(mdr, "indPres", 0)
                        xmlNFe.WriteString(Trim(gFunMostra(mdr, "indPres", 0)))
                    End If
                End If
                xmlNFe.WriteEndElement()

                ' indIntermed is written only for presence types 2, 3, 4 and 9 on non-complement
                ' notes. It is "1" when the note has an intermediary CNPJ and "0" otherwise; the
                ' CNPJ itself goes into infIntermed near the end.
                If Not (mFinaNFe = "2" Or mFinaNFe = "3") Then
                    If mIndPres = 2 Or mIndPres = 3 Or mIndPres = 4 Or mIndPres = 9 Then
                        xmlNFe.WriteStartElement("indIntermed")
                        If gFunMostra(mdr, "CNPJ_interm", "") = "" Then
                            xmlNFe.WriteString("0")
                        Else
                            xmlNFe.WriteString("1")
                        End If
                        xmlNFe.WriteEndElement()
                    End If
                End If

                xmlNFe.WriteStartElement("procEmi")
                xmlNFe.WriteString(mTipoEmissao)
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("verProc")
                xmlNFe.WriteString(vVerPro)
                xmlNFe.WriteEndElement()

                ' In contingency, dhCont and xJust go into ide from the values confirmed at the
                ' start.
                If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
                    xmlNFe.WriteStartElement("dhCont")
                    xmlNFe.WriteString(vTexto_dhCont)
                    xmlNFe.WriteEndElement()

                    xmlNFe.WriteStartElement("xJust")
                    xmlNFe.WriteString(gFunRetHTML(vTexto_xJust))
                    xmlNFe.WriteEndElement()
                End If

                'Grupo de informações de documentos fiscais referenciados
                If mnVersao = "3.10" Or mnVersao = "4.00" Then
                    ' When export items carry referenced NFe keys, NFref lists each distinct key.
                    ' This query runs on a separate connection because mdr is still open on
                    ' gDbSys, positioned on the header row that the emit, dest and entrega helpers
                    ' read afterwards.
                    If gFunMostra(mdr, "QtdNFeRef_Exp", "") > 0 Then
                        Dim mdr_Ref As SqlClient.SqlDataReader = Nothing
                        Dim mdb_Ref As SqlClient.SqlConnection = New SqlClient.SqlConnection
                        Try
                            mdb_Ref = New SqlClient.SqlConnection(gConnectSys)
                            mdb_Ref.Open()
                        Catch ex As Exception
                            gFunTransmiteNFE = False
                            vMsgErro = "Erro : " & ex.Message
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End Try

                        vComando = ""
                        vComando = vComando & "SELECT DISTINCT  "
                        vComando = vComando & "   C.chNFe  "
                        vComando = vComando & "FROM  "
                        vComando = vComando & "   stMovNotaVda A "
                        vComando = vComando & "   LEFT JOIN StMovItemVda B "
                        vComando = vComando & "      ON B.TipMov =  'VEND' AND B.SeqEmp = A.SeqEmp AND B.CodLoj = A.CodLoj AND B.CodMov = A.CodMov  "
                        vComando = vComando & "   LEFT JOIN StMovItemVda_Exp C ON C.SeqReg = B.SeqReg  "
                        vComando = vComando & "WHERE "
                        vComando = vComando & "   A.SeqReg = " & Trim(vSeqReg) & " AND "
                        vComando = vComando & "   COALESCE(C.chNFe,'') <> '' "
                        If gSubOpenDynaset(mdb_Ref, vComando, mdr_Ref) Then
                            xmlNFe.WriteStartElement("NFref")
                            Do While mdr_Ref.Read
                                xmlNFe.WriteStartElement("refNFe")
                                xmlNFe.WriteString(gFunMostra(mdr_Ref, "chNFe", ""))
                                xmlNFe.WriteEndElement()
                            Loop
                            mdr_Ref.Close()
                            xmlNFe.WriteEndElement()
                        End If
                    Else
                        ' Otherwise gFunTransmiteNFE_comp writes any reference for complements,
                        ' returns or coupon-linked remittances from the current header row.
                        gFunTransmiteNFE_comp(mFinaNFe, vCodIBGE, vCGCEmp, vFlaMotoDevCFe, xmlNFe, mdr)
                    End If
                End If

                ' Closes ide. emit, dest and entrega must run before mdr.Close because they read
                ' the header row, and their order here is the element order of the XML.
                xmlNFe.WriteEndElement()

                gFunTransmiteNFE_emit(vCGCEmp, vRazSocEmp, vNomEmpOrigem, vEndLogEmp, vEndNumEmp, vEndCplEmp, vEndBaiEmp, vCodMun, vCidLoc, vEstEmp, vEndCEPEmp, vNumTelEmp, vFisDocIES, vCodInsST, vCODCRT, xmlNFe, mdr)

                gFunTransmiteNFE_dest(xmlNFe, mdr)
                gFunTransmiteNFE_entrega(xmlNFe, mdr)
                mdr.Close()
                ' autXML is written only when the company has an authorized document. More than 11
                ' characters is written as CNPJ and 1 to 11 as CPF; for example, an 11-digit value
                ' is written as CPF. A value of spaces only leaves an empty autXML element.
                If vCNPJCont <> "" Then
                    xmlNFe.WriteStartElement("autXML")
                    If Len(Trim(vCNPJCont)) > 11 Then
                        xmlNFe.WriteStartElement("CNPJ")
                        xmlNFe.WriteString(vCNPJCont)
                        xmlNFe.WriteEndElement()
                    ElseIf Len(Trim(vCNPJCont)) > 0 And Len(Trim(vCNPJCont)) <= 11 Then
                        xmlNFe.WriteStartElement("CPF")
                        xmlNFe.WriteString(vCNPJCont)
                        xmlNFe.WriteEndElement()
                    End If
                    xmlNFe.WriteEndElement()
                End If
                '-----------------------------------------------------------------------
                'ICMS-TOTAL
                '-----------------------------------------------------------------------
                vBasePIS = 0
                vBaseCOFINS = 0

                ' And binds tighter than Or, so normal notes (1) and returns (4) always get items,
                ' while price (2) and tax (3) complements get them only when the note has sale
                ' items (QtdItem above 0). Example: a tax complement with no items skips straight
                ' to the totals.
                If mFinaNFe = "1" Or mFinaNFe = "4" Or mFinaNFe = "2" And vQtdItem > 0 Or mFinaNFe = "3" And vQtdItem > 0 Then
                    Dim vQtdItens As Integer
                    Dim vCFOTemp As String
                    Dim vQtdeDec As Integer

                    ' nItem numbering starts at 1 and runs across the product loop and then the
                    ' grouped-service loop, so service items continue the sequence.
                    vQtdItens = 1

                    ' With vFlaComp 2 no product items are written; only the grouped-service
                    ' section below produces det entries.
                    If vFlaComp <> 2 Then
                        ' Family mode reads 'VDAF' rows with no product-catalog join. It fills the
                        ' catalog-only columns with fixed values: no EAN, conversion factor 1, no
                        ' tax-unit dimension, zero base reductions and NULL PIS/COFINS rates. All
                        ' rows are returned in document order.
                        If vFlaImpFamilia <> 0 Then
                            vComando = ""
                            vComando = vComando & "SELECT  "
                            vComando = vComando & "    StMovItemVda.SeqReg,"
                            vComando = vComando & "    StMovItemVda.SeqOrdDoc AS SeqOrdDoc,"
                            vComando = vComando & "    StMovItemVda.CodMat    AS CodMat,"
                            vComando = vComando & "    StMovItemVda.CodMat    AS CodInt,"
                            vComando = vComando & "    StMovItemVda.Descricao AS Descricao, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt,"
                            vComando = vComando & "    COALESCE(SysClasFiscal.CodANP ,'') AS CodANP, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.comp ,'') AS descANP, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CEST ,'') AS CEST, "
                            vComando = vComando & "    StMovItemVda.SitTrib   AS SitTrib,"
                            vComando = vComando & "    StMovItemVda.UN        AS UN, "
                            vComando = vComando & "    NULL                   AS UNtrib, "
                            vComando = vComando & "    1                      AS FatorConvTrib,  "
                            vComando = vComando & "    ''                     AS CodEAN,  "
                            vComando = vComando & "    ''                     AS CodEANun,  "
                            vComando = vComando & "    0                      AS DimQtde,  "
                            vComando = vComando & "    StMovItemVda.Qtde      AS Qtde, "
                            vComando = vComando & "    StMovItemVda.VlrUnit   AS VlrUnit, "
                            vComando = vComando & "    StMovItemVda.VlrTotal  AS VlrTotal, "
                            vComando = vComando & "    StMovItemVda.PerIcms   AS PerIcms, "
                            vComando = vComando & "    StMovItemVda.AliICMSEst  as AliICMSEst, "
                            vComando = vComando & "    StMovItemVda.AliICMSOut  as AliICMSOut, "
                            vComando = vComando & "    StMovItemVda.AliICMSCreSN , "
                            vComando = vComando & "    StMovItemVda.VlrIcmsCreSN , "
                            vComando = vComando & "    StMovItemVda.VlrBasePIS, "
                            vComando = vComando & "    StMovItemVda.VlrBaseCOFINS, "
                            vComando = vComando & "    StMovItemVda.PerIPI    AS PerIPI, "
                            vComando = vComando & "    StMovItemVda.VlrIPI    AS VlrIPI, "
                            vComando = vComando & "    SysClasFiscal.CSTIPI   AS CSTIPI,"
                            vComando = vComando & "    SysClasFiscal.cEnqIPI  AS cEnqIPI,"
                            vComando = vComando & "    StMovItemVda.VlrMVA    AS VlrMVA, "
                            vComando = vComando & "    StMovItemVda.vlrBase   AS vlrBase, "
                            vComando = vComando & "    StMovItemVda.vlrICMS   AS vlrICMS, "
                            vComando = vComando & "    StMovItemVda.vBCUFDest, "
                            vComando = vComando & "    StMovItemVda.pFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.pICMSUFDest, "
                            vComando = vComando & "    StMovItemVda.pICMSInter, "
                            vComando = vComando & "    StMovItemVda.pICMSInterPart, "
                            vComando = vComando & "    StMovItemVda.vFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.vICMSUFDest, "
                            vComando = vComando & "    StMovItemVda.vICMSUFRemet, "
                            vComando = vComando & "    StMovItemVda.vBCFCP, "
                            vComando = vComando & "    StMovItemVda.pFCP, "
                            vComando = vComando & "    StMovItemVda.vFCP, "
                            vComando = vComando & "    StMovItemVda.vBCFCPST, "
                            vComando = vComando & "    StMovItemVda.pFCPST, "
                            vComando = vComando & "    StMovItemVda.vFCPST, "
                            vComando = vComando & "    StMovItemVda.vBCFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.pFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.vFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.pST, "
                            vComando = vComando & "    StMovItemVda.vBCFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.VlrICMSDeson, "
                            vComando = vComando & "    StMovItemVda.TotTrib   AS TotTrib, "
                            vComando = vComando & "    StMovItemVda.TotTrib_EST  AS TotTrib_EST, "
                            vComando = vComando & "    0 AS pRedBC, "
                            vComando = vComando & "    0 AS pRedBCST, "
                            vComando = vComando & "    0 AS vICMSOp, "
                            vComando = vComando & "    0 AS pDif, "
                            vComando = vComando & "    0 AS vICMSDif , "
                            vComando = vComando & "    0 AS FlaNaoICMS , "
                            vComando = vComando & "    NULL AS AliPIS, "
                            vComando = vComando & "    NULL AS AliCofins, "
                            vComando = vComando & "    NULL AS AliPISItem, "
                            vComando = vComando & "    NULL AS AliCofinsItem, "
                            vComando = vComando & "    stMovNotaVda.ImpNumDI, "
                            vComando = vComando & "    stMovNotaVda.ImpLocDes, "
                            vComando = vComando & "    stMovNotaVda.ImpUFDes, "
                            vComando = vComando & "    stMovNotaVda.ImpCodExp, "
                            vComando = vComando & "    stMovNotaVda.ImpDtaDI, "
                            vComando = vComando & "    stMovNotaVda.ImpDtaDes, "
                            vComando = vComando & "    StMovItemVda.ImpNumAdi, "
                            vComando = vComando & "    StMovItemVda.ImpNumSeq, "
                            vComando = vComando & "    StMovItemVda.ImpDesDI, "
                            vComando = vComando & "    CASE WHEN COALESCE(StMovItemVda.ImpCodFab,'') = '' THEN stMovNotaVda.ImpCodFab ELSE StMovItemVda.ImpCodFab END AS ImpCodFab, "
                            vComando = vComando & "    stMovNotaVda.ImpUFTerceiro, "
                            vComando = vComando & "    stMovNotaVda.ImptpViaTransp, "
                            vComando = vComando & "    stMovNotaVda.ImpvAFRMM, "
                            vComando = vComando & "    stMovNotaVda.ImptpIntermedio, "
                            vComando = vComando & "    stMovNotaVda.ImpCNPJAdqui, "
                            vComando = vComando & "    StMovItemVda.xPed, "
                            vComando = vComando & "    StMovItemVda.nItemPed, "
                            vComando = vComando & "    StMovItemVda.AliII, "
                            vComando = vComando & "    StMovItemVda.VlrII, "
                            vComando = vComando & "    StMovItemVda.vlrBaseSub      AS vlrBaseSub, "
                            vComando = vComando & "    StMovItemVda.vlrICMSSub      AS vlrICMSSub, "
                            vComando = vComando & "    StMovItemVda.vlrBaseSubCpa   AS vlrBaseSubCpa, "
                            vComando = vComando & "    StMovItemVda.vlrICMSSubCpa   AS vlrICMSSubCpa, "
                            vComando = vComando & "    StMovItemVda.vlrDesconto     AS vlrDesconto, "
                            vComando = vComando & "    StMovItemVda.vlrFrete        AS vlrFrete, "
                            vComando = vComando & "    StMovItemVda.vlrSeguro       AS vlrSeguro, "
                            vComando = vComando & "    StMovItemVda.vlrOutro        AS vlrOutro, "
                            vComando = vComando & "    StMovItemVda.FlaNaoTot       AS FlaNaoTot, "
                            vComando = vComando & "    StMovItemVda.vlrFreteIPI     AS vlrFreteIPI, "
                            vComando = vComando & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                            vComando = vComando & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                            vComando = vComando & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                            vComando = vComando & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI  "
                            vComando = vComando & " FROM  "
                            vComando = vComando & "    stMovNotaVda  "
                            vComando = vComando & "    LEFT JOIN StMovItemVda "
                            vComando = vComando & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                            vComando = vComando & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                            vComando = vComando & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                            vComando = vComando & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                            vComando = vComando & "   LEFT JOIN SysClasFiscal "
                            vComando = vComando & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                            vComando = vComando & "    LEFT JOIN StMovNotaCST  "
                            vComando = vComando & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                            ' The ICMS situation is mapped to the CST key used in StMovNotaCST. A
                            ' three-character value keeps its last two characters, empty becomes
                            ' '00', '01' becomes '10', two characters are used as they are, and
                            ' anything else becomes '00'. Example: '020' looks up CST '20'.
                            vComando = vComando & "         StMovNotaCST.CodCST = CASE "
                            vComando = vComando & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                            vComando = vComando & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                            vComando = vComando & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                            vComando = vComando & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                            vComando = vComando & "                                    ELSE '00' "
                            vComando = vComando & "                                  END "
                            vComando = vComando & " WHERE  "
                            vComando = vComando & "     stMovNotaVda.SeqReg =  " & Trim(vSeqReg) & " "
                            vComando = vComando & " ORDER BY "
                            vComando = vComando & "     SeqOrdDoc"
                        Else
                            vComando = ""
                            vComando = vComando & "SELECT  "
                            vComando = vComando & "    StMovItemVda.SeqReg,"
                            vComando = vComando & "    StMovItemVda.SeqOrdDoc, "
                            vComando = vComando & "    COALESCE(StCadPro.CodPrd, StMovItemVda.CodMat) AS CodMat, "
                            vComando = vComando & "    COALESCE(StCadPro.CodInt, StMovItemVda.CodMat) AS CodInt, "
                            ' With mnFlaImpDescricao 1 the catalog description wins over the text
                            ' typed on the item; otherwise the item text wins and the catalog
                            ' fills the gaps.
                            If mnFlaImpDescricao = 1 Then
                                vComando = vComando & "    COALESCE(StCadPro.Descricao, StMovItemVda.Descricao)  AS Descricao, "
                            Else
                                vComando = vComando & "    COALESCE(StMovItemVda.Descricao, StCadPro.Descricao)  AS Descricao, "
                            End If
                            vComando = vComando & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CodANP ,'') AS CodANP, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.comp,'') AS descANP, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CEST ,'') AS CEST, "
                            vComando = vComando & "    StMovItemVda.SitTrib AS SitTrib, "
                            ' With gParHabUniNFe on, the sale item's unit is used; otherwise the
                            ' product catalog's unit is used.
                            If gParHabUniNFe <> 0 Then
                                vComando = vComando & "    StMovItemVda.UN,  "
                            Else
                                vComando = vComando & "    StCadPro.UN,  "
                            End If
                            vComando = vComando & "    StCadPro.UNtrib,  "
                            vComando = vComando & "    StCadPro.FatorConvTrib,  "
                            vComando = vComando & "    StCadPro.CodEAN,  "
                            vComando = vComando & "    StCadPro.CodEANun,  "
                            vComando = vComando & "    StCadPro.DimQtde,  "
                            vComando = vComando & "    StMovItemVda.Qtde,  "
                            vComando = vComando & "    StMovItemVda.VlrUnit, "
                            vComando = vComando & "    StMovItemVda.VlrTotal, "
                            vComando = vComando & "    StMovItemVda.PerIcms, "
                            vComando = vComando & "    StMovItemVda.AliICMSEst  as AliICMSEst, "
                            vComando = vComando & "    StMovItemVda.AliICMSOut  as AliICMSOut, "
                            vComando = vComando & "    StMovItemVda.AliICMSCreSN , "
                            vComando = vComando & "    StMovItemVda.VlrIcmsCreSN , "
                            vComando = vComando & "    StMovItemVda.VlrBasePIS, "
                            vComando = vComando & "    StMovItemVda.VlrBaseCOFINS, "
                            vComando = vComando & "    StMovItemVda.PerIPI, "
                            vComando = vComando & "    StMovItemVda.VlrIPI, "
                            vComando = vComando & "    COALESCE(SysNatOperacao.CSTIPI,SysClasFiscal.CSTIPI)   AS CSTIPI, "
                            vComando = vComando & "    COALESCE(SysNatOperacao.cEnqIPI,SysClasFiscal.cEnqIPI) AS cEnqIPI, "
                            vComando = vComando & "    StMovItemVda.vlrMVA, "
                            vComando = vComando & "    StMovItemVda.vlrBase, "
                            vComando = vComando & "    StMovItemVda.vlrICMS, "
                            vComando = vComando & "    StMovItemVda.vBCUFDest, "
                            vComando = vComando & "    StMovItemVda.pFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.pICMSUFDest, "
                            vComando = vComando & "    StMovItemVda.pICMSInter, "
                            vComando = vComando & "    StMovItemVda.pICMSInterPart, "
                            vComando = vComando & "    StMovItemVda.vFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.vICMSUFDest, "
                            vComando = vComando & "    StMovItemVda.vICMSUFRemet, "
                            vComando = vComando & "    StMovItemVda.vBCFCP, "
                            vComando = vComando & "    StMovItemVda.pFCP, "
                            vComando = vComando & "    StMovItemVda.vFCP, "
                            vComando = vComando & "    StMovItemVda.vBCFCPST, "
                            vComando = vComando & "    StMovItemVda.pFCPST, "
                            vComando = vComando & "    StMovItemVda.vFCPST, "
                            vComando = vComando & "    StMovItemVda.vBCFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.pFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.vFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.pST, "
                            vComando = vComando & "    StMovItemVda.vBCFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.VlrICMSDeson, "
                            vComando = vComando & "    StMovItemVda.TotTrib, "
                            vComando = vComando & "    StMovItemVda.TotTrib_EST, "
                            ' Price complements send zero reductions and no deferral. For the
                            ' other purposes pRedBC is 100 minus the nature's reduction when there
                            ' is one. Example: RedICMS 40 gives pRedBC 60, and RedICMS 0 stays 0.
                            If mFinaNFe = "2" Then
                                vComando = vComando & "    0 AS pRedBC, "
                                vComando = vComando & "    0 AS pRedBCST, "
                                vComando = vComando & "    0 AS vICMSOp, "
                                vComando = vComando & "    0 AS pDif, "
                                vComando = vComando & "    0 AS vICMSDif, "
                            Else
                                vComando = vComando & "    CASE WHEN COALESCE(SysNatOperacao.RedICMS,0) = 0 THEN 0 ELSE 100 - COALESCE(SysNatOperacao.RedICMS,0) END AS pRedBC, "
                                vComando = vComando & "    CASE WHEN COALESCE(SysNatOperacao.RedICMSST,0) = 0 THEN 0 ELSE 100 - COALESCE(SysNatOperacao.RedICMSST,0) END AS pRedBCST, "
                                vComando = vComando & "    StMovItemVda.vICMSOp, "
                                vComando = vComando & "    StMovItemVda.pDif, "
                                vComando = vComando & "    StMovItemVda.vICMSDif, "
                            End If
                            vComando = vComando & "    COALESCE(SysNatOperacao.FlaNaoICMS,0) AS FlaNaoICMS , "
                            vComando = vComando & "    SysClasFiscal.AliPIS, "
                            vComando = vComando & "    SysClasFiscal.AliCofins, "
                            vComando = vComando & "    StMovItemVda.AliPIS AS AliPISItem, "
                            vComando = vComando & "    StMovItemVda.AliCofins AS AliCofinsItem, "
                            vComando = vComando & "    stMovNotaVda.ImpNumDI, "
                            vComando = vComando & "    stMovNotaVda.ImpLocDes, "
                            vComando = vComando & "    stMovNotaVda.ImpUFDes, "
                            vComando = vComando & "    stMovNotaVda.ImpCodExp, "
                            vComando = vComando & "    stMovNotaVda.ImpDtaDI, "
                            vComando = vComando & "    stMovNotaVda.ImpDtaDes, "
                            vComando = vComando & "    StMovItemVda.ImpNumAdi, "
                            vComando = vComando & "    StMovItemVda.ImpNumSeq, "
                            vComando = vComando & "    StMovItemVda.ImpDesDI, "
                            vComando = vComando & "    CASE WHEN COALESCE(StMovItemVda.ImpCodFab,'') = '' THEN stMovNotaVda.ImpCodFab ELSE StMovItemVda.ImpCodFab END AS ImpCodFab, "
                            vComando = vComando & "    stMovNotaVda.ImpUFTerceiro, "
                            vComando = vComando & "    stMovNotaVda.ImptpViaTransp, "
                            vComando = vComando & "    stMovNotaVda.ImpvAFRMM, "
                            vComando = vComando & "    stMovNotaVda.ImptpIntermedio, "
                            vComando = vComando & "    stMovNotaVda.ImpCNPJAdqui, "
                            vComando = vComando & "    StMovItemVda.xPed, "
                            vComando = vComando & "    StMovItemVda.nItemPed, "
                            vComando = vComando & "    StMovItemVda.AliII, "
                            vComando = vComando & "    StMovItemVda.VlrII, "
                            vComando = vComando & "    StMovItemVda.vlrBaseSub, "
                            vComando = vComando & "    StMovItemVda.vlrICMSSub, "
                            vComando = vComando & "    StMovItemVda.vlrBaseSubCpa, "
                            vComando = vComando & "    StMovItemVda.vlrICMSSubCpa, "
                            vComando = vComando & "    StMovItemVda.vlrDesconto, "
                            vComando = vComando & "    StMovItemVda.vlrFrete, "
                            vComando = vComando & "    StMovItemVda.vlrSeguro, "
                            vComando = vComando & "    StMovItemVda.vlrOutro, "
                            vComando = vComando & "    StMovItemVda.FlaNaoTot, "
                            vComando = vComando & "    StMovItemVda.vlrFreteIPI, "
                            vComando = vComando & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                            vComando = vComando & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                            vComando = vComando & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                            vComando = vComando & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0)  + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100  AS VlrTotalIPI "
                            vComando = vComando & " FROM  "
                            vComando = vComando & "    stMovNotaVda  "
                            vComando = vComando & "    LEFT JOIN StMovItemVda "
                            vComando = vComando & "      ON StMovItemVda.TipMov =  'VEND' AND "
                            vComando = vComando & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                            vComando = vComando & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                            vComando = vComando & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                            vComando = vComando & "    LEFT JOIN StCadPro "
                            vComando = vComando & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                            vComando = vComando & "    LEFT JOIN SysClasFiscal "
                            vComando = vComando & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                            vComando = vComando & "    LEFT JOIN StMovNotaCST  "
                            vComando = vComando & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                            vComando = vComando & "         StMovNotaCST.CodCST = CASE "
                            vComando = vComando & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                            vComando = vComando & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                            vComando = vComando & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                            vComando = vComando & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                            vComando = vComando & "                                    ELSE '00' "
                            vComando = vComando & "                                  END "
                            vComando = vComando & "    LEFT JOIN SysNatOperacao  "
                            ' The nature of operation is looked up by the CST-specific CFOP when
                            ' the note has one for this item's CST, and otherwise by the note's
                            ' CFOP. That nature supplies the IPI codes, the reductions and
                            ' FlaNaoICMS.
                            vComando = vComando & "      ON SysNatOperacao.CodCfo = COALESCE(StMovNotaCST.CodCFOP, stMovNotaVda.CfoOpr) "
                            vComando = vComando & " WHERE  "
                            vComando = vComando & "     stMovNotaVda.SeqReg =  " & Trim(vSeqReg) & " AND "
                            ' The first part takes regular product rows: not '9999', not child
                            ' movements (CodMovSeq set, which the grouped-service section reports)
                            ' and not services. The UNION adds the '9999' rows with item data
                            ' only. UNION also removes rows that are identical in every column,
                            ' and the result is in document order.
                            vComando = vComando & "     StMovItemVda.CodMat <> '9999' AND       "
                            vComando = vComando & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                            vComando = vComando & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                            vComando = vComando & "  "
                            vComando = vComando & " UNION "
                            vComando = vComando & "  "
                            vComando = vComando & " SELECT  "
                            vComando = vComando & "    StMovItemVda.SeqReg,"
                            vComando = vComando & "    StMovItemVda.SeqOrdDoc, "
                            vComando = vComando & "    StMovItemVda.CodMat, "
                            vComando = vComando & "    StMovItemVda.CodMat AS CodInt, "
                            vComando = vComando & "    StMovItemVda.Descricao, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CodANP ,'') AS CodANP, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.comp,'') AS descANP, "
                            vComando = vComando & "    COALESCE(SysClasFiscal.CEST ,'') AS CEST, "
                            vComando = vComando & "    StMovItemVda.SitTrib AS SitTrib, "
                            vComando = vComando & "    StMovItemVda.UN, "
                            vComando = vComando & "    NULL AS UNtrib,  "
                            vComando = vComando & "    1 AS FatorConvTrib,  "
                            vComando = vComando & "    '' AS CodEAN,  "
                            vComando = vComando & "    '' AS CodEANun,  "
                            vComando = vComando & "    0  AS DimQtde,  "
                            vComando = vComando & "    StMovItemVda.Qtde, "
                            vComando = vComando & "    StMovItemVda.VlrUnit, "
                            vComando = vComando & "    StMovItemVda.VlrTotal, "
                            vComando = vComando & "    StMovItemVda.PerIcms, "
                            vComando = vComando & "    StMovItemVda.AliICMSEst  as AliICMSEst, "
                            vComando = vComando & "    StMovItemVda.AliICMSOut  as AliICMSOut, "
                            vComando = vComando & "    StMovItemVda.AliICMSCreSN , "
                            vComando = vComando & "    StMovItemVda.VlrIcmsCreSN , "
                            vComando = vComando & "    StMovItemVda.VlrBasePIS, "
                            vComando = vComando & "    StMovItemVda.VlrBaseCOFINS, "
                            vComando = vComando & "    StMovItemVda.PerIPI, "
                            vComando = vComando & "    StMovItemVda.VlrIPI, "
                            vComando = vComando & "    COALESCE(SysNatOperacao.CSTIPI,SysClasFiscal.CSTIPI)   AS CSTIPI, "
                            vComando = vComando & "    COALESCE(SysNatOperacao.cEnqIPI,SysClasFiscal.cEnqIPI) AS cEnqIPI, "
                            vComando = vComando & "    StMovItemVda.vlrMVA, "
                            vComando = vComando & "    StMovItemVda.vlrBase, "
                            vComando = vComando & "    StMovItemVda.vlrICMS, "
                            vComando = vComando & "    StMovItemVda.vBCUFDest, "
                            vComando = vComando & "    StMovItemVda.pFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.pICMSUFDest, "
                            vComando = vComando & "    StMovItemVda.pICMSInter, "
                            vComando = vComando & "    StMovItemVda.pICMSInterPart, "
                            vComando = vComando & "    StMovItemVda.vFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.vICMSUFDest, "
                            vComando = vComando & "    StMovItemVda.vICMSUFRemet, "
                            vComando = vComando & "    StMovItemVda.vBCFCP, "
                            vComando = vComando & "    StMovItemVda.pFCP, "
                            vComando = vComando & "    StMovItemVda.vFCP, "
                            vComando = vComando & "    StMovItemVda.vBCFCPST, "
                            vComando = vComando & "    StMovItemVda.pFCPST, "
                            vComando = vComando & "    StMovItemVda.vFCPST, "
                            vComando = vComando & "    StMovItemVda.vBCFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.pFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.vFCPSTRet, "
                            vComando = vComando & "    StMovItemVda.pST, "
                            vComando = vComando & "    StMovItemVda.vBCFCPUFDest, "
                            vComando = vComando & "    StMovItemVda.VlrICMSDeson, "
                            vComando = vComando & "    StMovItemVda.TotTrib, "
                            vComando = vComando & "    StMovItemVda.TotTrib_EST, "
                            If mFinaNFe = "2" Then
                                vComando = vComando & "    0 AS pRedBC, "
                                vComando = vComando & "    0 AS pRedBCST, "
                                vComando = vComando & "    0 AS vICMSOp, "
                                vComando = vComando & "    0 AS pDif, "
                                vComando = vComando & "    0 AS vICMSDif, "
                            Else
                                vComando = vComando & "    CASE WHEN COALESCE(SysNatOperacao.RedICMS,0) = 0 THEN 0 ELSE 100 - COALESCE(SysNatOperacao.RedICMS,0) END AS pRedBC, "
                                vComando = vComando & "    CASE WHEN COALESCE(SysNatOperacao.RedICMSST,0) = 0 THEN 0 ELSE 100 - COALESCE(SysNatOperacao.RedICMSST,0) END AS pRedBCST, "
                                vComando = vComando & "    StMovItemVda.vICMSOp, "
                                vComando = vComando & "    StMovItemVda.pDif, "
                                vComando = vComando & "    StMovItemVda.vICMSDif, "
                            End If
                            vComando = vComando & "    COALESCE(SysNatOperacao.FlaNaoICMS,0) AS FlaNaoICMS , "
                            vComando = vComando & "    SysClasFiscal.AliPIS, "
                            vComando = vComando & "    SysClasFiscal.AliCofins, "
                            vComando = vComando & "    StMovItemVda.AliPIS AS AliPISItem, "
                            vComando = vComando & "    StMovItemVda.AliCofins AS AliCofinsItem, "
                            vComando = vComando & "    stMovNotaVda.ImpNumDI, "
                            vComando = vComando & "    stMovNotaVda.ImpLocDes, "
                            vComando = vComando & "    stMovNotaVda.ImpUFDes, "
                            vComando = vComando & "    stMovNotaVda.ImpCodExp, "
                            vComando = vComando & "    stMovNotaVda.ImpDtaDI, "
                            vComando = vComando & "    stMovNotaVda.ImpDtaDes, "
                            vComando = vComando & "    StMovItemVda.ImpNumAdi, "
                            vComando = vComando & "    StMovItemVda.ImpNumSeq, "
                            vComando = vComando & "    StMovItemVda.ImpDesDI, "
                            vComando = vComando & "    CASE WHEN COALESCE(StMovItemVda.ImpCodFab,'') = '' THEN stMovNotaVda.ImpCodFab ELSE StMovItemVda.ImpCodFab END AS ImpCodFab, "
                            vComando = vComando & "    stMovNotaVda.ImpUFTerceiro, "
                            vComando = vComando & "    stMovNotaVda.ImptpViaTransp, "
                            vComando = vComando & "    stMovNotaVda.ImpvAFRMM, "
                            vComando = vComando & "    stMovNotaVda.ImptpIntermedio, "
                            vComando = vComando & "    stMovNotaVda.ImpCNPJAdqui, "
                            vComando = vComando & "    StMovItemVda.xPed, "
                            vComando = vComando & "    StMovItemVda.nItemPed, "
                            vComando = vComando & "    StMovItemVda.AliII, "
                            vComando = vComando & "    StMovItemVda.VlrII, "
                            vComando = vComando & "    StMovItemVda.vlrBaseSub, "
                            vComando = vComando & "    StMovItemVda.vlrICMSSub, "
                            vComando = vComando & "    StMovItemVda.vlrBaseSubCpa, "
                            vComando = vComando & "    StMovItemVda.vlrICMSSubCpa, "
                            vComando = vComando & "    StMovItemVda.vlrDesconto, "
                            vComando = vComando & "    StMovItemVda.vlrFrete, "
                            vComando = vComando & "    StMovItemVda.vlrSeguro, "
                            vComando = vComando & "    StMovItemVda.vlrOutro, "
                            vComando = vComando & "    StMovItemVda.FlaNaoTot, "
                            vComando = vComando & "    StMovItemVda.vlrFreteIPI, "
                            vComando = vComando & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                            vComando = vComando & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                            vComando = vComando & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                            ' In the '9999' part, VlrTotalIPI leaves out the import-duty value
                            ' that the other part adds to the IPI base.
                            vComando = vComando & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0)) * StMovItemVda.PerIPI / 100  AS VlrTotalIPI "
                            vComando = vComando & " FROM  "
                            vComando = vComando & "    stMovNotaVda  "
                            vComando = vComando & "    LEFT JOIN StMovItemVda "
                            vComando = vComando & "      ON StMovItemVda.TipMov =  'VEND' AND "
                            vComando = vComando & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                            vComando = vComando & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                            vComando = vComando & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                            vComando = vComando & "    LEFT JOIN SysClasFiscal "
                            vComando = vComando & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                            vComando = vComando & "    LEFT JOIN StMovNotaCST  "
                            vComando = vComando & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                            vComando = vComando & "         StMovNotaCST.CodCST = CASE "
                            vComando = vComando & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                            vComando = vComando & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                            vComando = vComando & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                            vComando = vComando & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                            vComando = vComando & "                                    ELSE '00' "
                            vComando = vComando & "                                  END "
                            vComando = vComando & "    LEFT JOIN SysNatOperacao  "
                            vComando = vComando & "      ON SysNatOperacao.CodCfo = COALESCE(StMovNotaCST.CodCFOP, stMovNotaVda.CfoOpr) "
                            vComando = vComando & " WHERE  "
                            vComando = vComando & "     stMovNotaVda.SeqReg =  " & Trim(vSeqReg) & " AND "
                            vComando = vComando & "     StMovItemVda.CodMat = '9999' AND       "
                            vComando = vComando & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                            vComando = vComando & " ORDER BY "
                            vComando = vComando & "     StMovItemVda.SeqOrdDoc            "
                        End If

                        ' Each row becomes one det. Export details and referenced keys are read on
                        ' their own connections because this reader stays open on gDbSys for the
                        ' whole loop.
                        If gSubOpenDynaset(gDbSys, vComando, mdr) Then
                            Do While mdr.Read
                                Dim vFlaIPI As Boolean = True
                                Dim vFlaICMS102 As Boolean = False

                                ' The item CFOP is chosen in this order: the item's own CFOP, the
                                ' CST-specific CFOP, the note CFOP from this query, and finally
                                ' the header CFOP. All are cut to four characters.
                                If gFunMostra(mdr, "CodCfoIte", "") <> "" Then
                                    vCFOTemp = gFunMostra(mdr, "CodCfoIte", "")
                                Else
                                    If gFunMostra(mdr, "CodCfoCST", "") <> "" Then
                                        vCFOTemp = gFunMostra(mdr, "CodCfoCST", "")
                                    Else
                                        If gFunMostra(mdr, "CodCfoNFE", "") <> "" Then
                                            vCFOTemp = gFunMostra(mdr, "CodCfoNFE", "")
                                        Else
                                            vCFOTemp = vnCFOP
                                        End If
                                    End If
                                End If
                                '-------------------------------------------------------------------------------------------------------
                                'PEGA ALIQUOTAS DAS TABELAS PIS / COFINS
                                '-------------------------------------------------------------------------------------------------------
                                vAliqPISClas = gFunMostra(mdr, "AliPIS", -1)
                                vAliqCOFINSClas = gFunMostra(mdr, "AliCOFINS", -1)

                                vpAliqPIS = gFunMostra(mdr, "AliPISItem", -1)
                                vpAliqCOFINS = gFunMostra(mdr, "AliCOFINSItem", -1)

                                xmlNFe.WriteStartElement("det")
                                xmlNFe.WriteAttributeString("nItem", Trim(vQtdItens))

                                xmlNFe.WriteStartElement("prod")

                                xmlNFe.WriteStartElement("cProd")
                                ' '9999' rows have no product code, so cProd becomes "CFOP" plus
                                ' the CFOP, for example "CFOP5102".
                                If gFunMostra(mdr, "CodMat", "") = "9999" Then
                                    xmlNFe.WriteString(gFunRetHTML("CFOP" & vCFOTemp))
                                Else
                                    If vFlaImpUniNFE = 0 Then
                                        xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodMat", "")))
                                    Else
                                        xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodInt", "")))
                                    End If
                                End If
                                xmlNFe.WriteEndElement()

                                ' cEAN is always written. Without an EAN it is empty before 4.00
                                ' and "SEM GTIN" in 4.00.
                                xmlNFe.WriteStartElement("cEAN")
                                If gFunMostra(mdr, "CodEAN", "") <> "" Then
                                    xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodEAN", "")))
                                Else
                                    If mnVersao = "4.00" Then
                                        xmlNFe.WriteString(gFunRetHTML("SEM GTIN"))
                                    End If
                                End If
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("xProd")
                                xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "Descricao", "")))
                                xmlNFe.WriteEndElement()

                                ' NCM and CEST are written only when present, with non-digits
                                ' removed by gFunRetornaNumero.
                                If gFunMostra(mdr, "CodClasExt", "") <> "" Then
                                    xmlNFe.WriteStartElement("NCM")
                                    xmlNFe.WriteString(gFunRetornaNumero(gFunMostra(mdr, "CodClasExt", "")))
                                    xmlNFe.WriteEndElement()
                                End If

                                If gFunMostra(mdr, "CEST", "") <> "" Then
                                    xmlNFe.WriteStartElement("CEST")
                                    xmlNFe.WriteString(gFunRetornaNumero(gFunMostra(mdr, "CEST", "")))
                                    xmlNFe.WriteEndElement()
                                End If

                                xmlNFe.WriteStartElement("CFOP")
                                xmlNFe.WriteString(vCFOTemp)
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("uCom")
                                xmlNFe.WriteString(gFunMostra(mdr, "UN", ""))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("qCom")
                                ' The decimal count from gFunCheckDec is capped at 4, and 0 gives
                                ' an integer format. Format follows the current culture, so the
                                ' comma is replaced with a dot. Example: 3 decimals for quantity
                                ' 2.5 gives "2.500".
                                vQtdeDec = gFunCheckDec(CDec(gFunMostra(mdr, "Qtde", 0)), 4, CInt(Val(vParQtdCasaDec)))
                                If vQtdeDec > 4 Then
                                    vQtdeDec = 4
                                End If
                                If vQtdeDec = 0 Then
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0"), ",", "."))
                                Else
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0." & Mid("00000000000", 1, vQtdeDec)), ",", "."))
                                End If
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("vUnCom")
                                ' Unit-price decimals come from the parameter: 0 gives an integer,
                                ' above 10 gives 10 places, and otherwise the pattern has that
                                ' many zeros, taken from the eleven-zero string. Example: 2 with
                                ' price 12.3 gives "12.30".
                                If vParMatCasaDecVend = 0 Then
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0"), ",", "."))
                                ElseIf vParMatCasaDecVend > 10 Then
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0.0000000000"), ",", "."))
                                Else
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0." & Mid("00000000000", 1, vParMatCasaDecVend)), ",", "."))
                                End If
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("vProd")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrTotal", 0), "0.00"), ",", "."))
                                xmlNFe.WriteEndElement() 'vprod

                                ' cEANTrib prefers the tax-unit EAN, then the commercial EAN, then
                                ' "SEM GTIN" in 4.00; before 4.00 it is left empty.
                                xmlNFe.WriteStartElement("cEANTrib")
                                If gFunMostra(mdr, "CodEANun", "") <> "" Then
                                    xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodEANun", "")))
                                Else
                                    If gFunMostra(mdr, "CodEAN", "") <> "" Then
                                        xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodEAN", "")))
                                    Else
                                        If mnVersao = "4.00" Then
                                            xmlNFe.WriteString(gFunRetHTML("SEM GTIN"))
                                        End If
                                    End If
                                End If
                                xmlNFe.WriteEndElement() 'ceantrib

                                ' When the product has a tax-unit dimension, the tax unit is fixed
                                ' as "UN", the quantity is multiplied by it and the price divided
                                ' by it. Example: quantity 3, dimension 10 and price 50 give qTrib
                                ' 30 and vUnTrib 5. The decimal count here is not capped
                                ' beforehand, so values above 4 use the four-decimal branch.
                                If gFunMostra(mdr, "DimQtde", 0) <> 0 Then
                                    xmlNFe.WriteStartElement("uTrib")
                                    xmlNFe.WriteString("UN")
                                    xmlNFe.WriteEndElement()

                                    xmlNFe.WriteStartElement("qTrib")
                                    vQtdeDec = gFunCheckDec(CDec(gFunMostra(mdr, "Qtde", 0)), 4, CInt(Val(vParQtdCasaDec)))
                                    If vQtdeDec = 0 Then
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0) * gFunMostra(mdr, "DimQtde", 0), "0"), ",", "."))
                                    ElseIf vQtdeDec > 4 Then
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0) * gFunMostra(mdr, "DimQtde", 0), "0.0000"), ",", "."))
                                    Else
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0) * gFunMostra(mdr, "DimQtde", 0), "0." & Mid("00000000000", 1, vQtdeDec)), ",", "."))
                                    End If
                                    xmlNFe.WriteEndElement()

                                    xmlNFe.WriteStartElement("vUnTrib")
                                    If vParMatCasaDecVend = 0 Then
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0) / gFunMostra(mdr, "DimQtde", 0), "0"), ",", "."))
                                    ElseIf vParMatCasaDecVend > 10 Then
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0) / gFunMostra(mdr, "DimQtde", 0), "0.0000000000"), ",", "."))
                                    Else
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0) / gFunMostra(mdr, "DimQtde", 0), "0." & Mid("00000000000", 1, vParMatCasaDecVend)), ",", "."))
                                    End If
                                    xmlNFe.WriteEndElement()
                                Else
                                    ' The tax unit falls back in order: catalog UNtrib, then the
                                    ' commercial unit, then "UN" when both are blank.
                                    xmlNFe.WriteStartElement("uTrib")
                                    If Trim(gFunMostra(mdr, "UNtrib", "")) <> "" Then
                                        xmlNFe.WriteString(gFunMostra(mdr, "UNtrib", ""))
                                    Else
                                        If Trim(gFunMostra(mdr, "UN", "")) = "" Then
                                            xmlNFe.WriteString("UN")
                                        Else
                                            xmlNFe.WriteString(gFunMostra(mdr, "UN", ""))
                                        End If
                                    End If
                                    xmlNFe.WriteEndElement()
                                    ' With a tax unit and a factor other than 0 or 1, qTrib is
                                    ' quantity times factor with four decimals and vUnTrib is
                                    ' price divided by factor. Example: quantity 2, factor 12 and
                                    ' price 120 give "24.0000" and 10. A factor of 0 or 1 keeps
                                    ' qCom's quantity, so no division by zero occurs.
                                    xmlNFe.WriteStartElement("qTrib")
                                    If Trim(gFunMostra(mdr, "UNtrib", "")) <> "" Then
                                        If gFunMostra(mdr, "FatorConvTrib", 0) = 1 Or gFunMostra(mdr, "FatorConvTrib", 0) = 0 Then
                                            vQtdeDec = gFunCheckDec(CDec(gFunMostra(mdr, "Qtde", 0)), 4, CInt(Val(vParQtdCasaDec)))
                                            If vQtdeDec = 0 Then
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0"), ",", "."))
                                            ElseIf vQtdeDec > 4 Then
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0.0000"), ",", "."))
                                            Else
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0." & Mid("00000000000", 1, vQtdeDec)), ",", "."))
                                            End If
                                        Else
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0) * gFunMostra(mdr, "FatorConvTrib", 0), "0.0000"), ",", "."))
                                        End If
                                    Else
                                        vQtdeDec = gFunCheckDec(CDec(gFunMostra(mdr, "Qtde", 0)), 4, CInt(Val(vParQtdCasaDec)))
                                        If vQtdeDec = 0 Then
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0"), ",", "."))
                                        ElseIf vQtdeDec > 4 Then
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0.0000"), ",", "."))
                                        Else
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0." & Mid("00000000000", 1, vQtdeDec)), ",", "."))
                                        End If
                                    End If

                                    xmlNFe.WriteEndElement()
                                    xmlNFe.WriteStartElement("vUnTrib")
                                    If Trim(gFunMostra(mdr, "UNtrib", "")) <> "" Then
                                        If gFunMostra(mdr, "FatorConvTrib", 0) = 1 Or gFunMostra(mdr, "FatorConvTrib", 0) = 0 Then
                                            If vParMatCasaDecVend = 0 Then
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0"), ",", "."))
                                            ElseIf vParMatCasaDecVend > 10 Then
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0.0000000000"), ",", "."))
                                            Else
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0." & Mid("00000000000", 1, vParMatCasaDecVend)), ",", "."))
                                            End If
                                        Else
                                            If vParMatCasaDecVend = 0 Then
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0) / gFunMostra(mdr, "FatorConvTrib", 0), "0"), ",", "."))
                                            ElseIf vParMatCasaDecVend > 10 Then
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0) / gFunMostra(mdr, "FatorConvTrib", 0), "0.0000000000"), ",", "."))
                                            Else
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0) / gFunMostra(mdr, "FatorConvTrib", 0), "0." & Mid("00000000000", 1, vParMatCasaDecVend)), ",", "."))
                                            End If
                                        End If
                                    Else
                                        If vParMatCasaDecVend = 0 Then
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0"), ",", "."))
                                        ElseIf vParMatCasaDecVend > 10 Then
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0.0000000000"), ",", "."))
                                        Else
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0." & Mid("00000000000", 1, vParMatCasaDecVend)), ",", "."))
                                        End If
                                    End If
                                    xmlNFe.WriteEndElement()
                                End If

                                ' Freight, insurance, discount and other charges are written only
                                ' when nonzero.
                                If gFunMostra(mdr, "VlrFrete", 0) <> 0 Then
                                    xmlNFe.WriteStartElement("vFrete")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrFrete", 0), "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement()
                                End If
                                If gFunMostra(mdr, "VlrSeguro", 0) <> 0 Then
                                    xmlNFe.WriteStartElement("vSeg")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrSeguro", 0), "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement()
                                End If
                                If gFunMostra(mdr, "VlrDesconto", 0) <> 0 Then
                                    xmlNFe.WriteStartElement("vDesc")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrDesconto", 0), "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement()
                                End If
                                If gFunMostra(mdr, "VlrOutro", 0) <> 0 Then
                                    xmlNFe.WriteStartElement("vOutro")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrOutro", 0), "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement()
                                End If
                                ' indTot is 1 unless the item is flagged to stay out of the note
                                ' total.
                                xmlNFe.WriteStartElement("indTot")
                                If gFunMostra(mdr, "FlaNaoTot", 0) = 0 Then
                                    xmlNFe.WriteString("1")
                                Else
                                    xmlNFe.WriteString("0")
                                End If
                                xmlNFe.WriteEndElement()
                                'Declaração de Importação
                                If vFlaImpDI = 1 Then
                                    gFunTransmiteNFE_nItem_DI(xmlNFe, mdr)
                                Else
                                    If mnFlaImpPedVenda <> 0 Then
                                        If gFunMostra(mdr, "xPed", "") <> "" Or vNum_PedCliente <> "" Then
                                            gFunTransmiteNFE_nItem_xPed(vNum_PedCliente, CStr(vQtdItens), xmlNFe, mdr)
                                        End If
                                    End If
                                End If
                                ' For exports, each StMovItemVda_Exp row of this item becomes one
                                ' detExport. exportInd is added only when a registration or key is
                                ' present, with qExport to four decimals. A separate connection is
                                ' opened because mdr is still being read on gDbSys.
                                If vFlaExporta = 1 Then
                                    Dim mdr_exp As SqlClient.SqlDataReader = Nothing
                                    Dim mdb_exp As SqlClient.SqlConnection = New SqlClient.SqlConnection
                                    Try
                                        mdb_exp = New SqlClient.SqlConnection(gConnectSys)
                                        mdb_exp.Open()
                                    Catch ex As Exception
                                        gFunTransmiteNFE = False
                                        vMsgErro = "Erro : " & ex.Message
                                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                                        Exit Function
                                    End Try
                                    vComando = ""
                                    vComando = vComando & "SELECT "
                                    vComando = vComando & "   * "
                                    vComando = vComando & "FROM "
                                    vComando = vComando & "   StMovItemVda_Exp "
                                    vComando = vComando & "WHERE "
                                    vComando = vComando & "   SeqReg = " & Trim(gFunMostra(mdr, "SeqReg", 0)) & " "

                                    If gSubOpenDynaset(mdb_exp, vComando, mdr_exp) = True Then
                                        Do While mdr_exp.Read
                                            xmlNFe.WriteStartElement("detExport")
                                            If gFunMostra(mdr_exp, "nDraw", "") <> "" Then
                                                xmlNFe.WriteStartElement("nDraw")
                                                xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr_exp, "nDraw", "")))
                                                xmlNFe.WriteEndElement()
                                            End If
                                            If gFunMostra(mdr_exp, "nRE", "") <> "" Or gFunMostra(mdr_exp, "chNFe", "") <> "" Then
                                                xmlNFe.WriteStartElement("exportInd")
                                                xmlNFe.WriteStartElement("nRE")
                                                xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr_exp, "nRE", "")))
                                                xmlNFe.WriteEndElement()
                                                xmlNFe.WriteStartElement("chNFe")
                                                xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr_exp, "chNFe", "")))
                                                xmlNFe.WriteEndElement()
                                                xmlNFe.WriteStartElement("qExport")
                                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr_exp, "qExport", 0), "0.0000"), ",", "."))
                                                xmlNFe.WriteEndElement()
                                                xmlNFe.WriteEndElement()
                                            End If
                                            xmlNFe.WriteEndElement()
                                        Loop
                                        mdr_exp.Close()
                                    End If
                                    mdb_exp.Close()
                                End If
                                ' The fuel group is added when the item's four-digit CFOP occurs
                                ' in vStrComb, compared without regard to case.
                                If InStr(vStrComb, Mid(vCFOTemp, 1, 4), CompareMethod.Text) > 0 Then
                                    gFunTransmiteNFE_nItem_comb(vEndUF, xmlNFe, mdr)
                                End If

                                'Finalizando a linha do item
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("imposto")
                                ' vTotTrib is the sum of federal and state approximate tributes
                                ' for the item; for example 10.50 and 3.20 give 13.70. The
                                ' separate sums feed the total and the infCpl text.
                                If gFunMostra(mdr, "TotTrib", 0) <> 0 Or gFunMostra(mdr, "TotTrib_EST", 0) <> 0 Then
                                    vTotTrib_Total = vTotTrib_Total + gFunMostra(mdr, "TotTrib", 0)
                                    vTotTrib_EST_Total = vTotTrib_EST_Total + gFunMostra(mdr, "TotTrib_EST", 0)
                                    xmlNFe.WriteStartElement("vTotTrib")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "TotTrib", 0) + gFunMostra(mdr, "TotTrib_EST", 0), "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement()
                                End If

                                '-----------------------------------------------------------------------
                                'ICMS-SEM-INCIDENCIA
                                '-----------------------------------------------------------------------
                                If gFunMostra(mdr, "CodMat", "") = "9999" And gFunMostra(mdr, "VlrTotal", 0) = 0 And mFinaNFe <> "2" Then
                                    xmlNFe.WriteStartElement("ICMS")
                                    xmlNFe.WriteStartElement("ICMS40")

                                    xmlNFe.WriteStartElement("orig")
                                    xmlNFe.WriteString("0")
                                    xmlNFe.WriteEndElement()

                                    xmlNFe.WriteStartElement("CST")
                                    xmlNFe.WriteString("40")
                                    xmlNFe.WriteEndElement()

                                    xmlNFe.WriteEndElement() 'icms40
                                    xmlNFe.WriteEndElement() 'icms

                                    xmlNFe.WriteStartElement("PIS")
                                    xmlNFe.WriteStartElement("PISNT")
                                    xmlNFe.WriteStartElement("CST")
                                    xmlNFe.WriteString("07")
                                    xmlNFe.WriteEndElement()
                                    xmlNFe.WriteEndElement() 'pisnt
                                    xmlNFe.WriteEndElement() 'pis

                                    xmlNFe.WriteStartElement("COFINS")
                                    xmlNFe.WriteStartElement("COFINSNT")
                                    xmlNFe.WriteStartElement("CST")
                                    xmlNFe.WriteString("07")
                                    xmlNFe.WriteEndElement()
                                    xmlNFe.WriteEndElement() 'cofinsnt
                                    xmlNFe.WriteEndElement() 'cofins
                                Else

                                    xmlNFe.WriteStartElement("ICMS")

                                    ' The ICMS group is chosen from SitTrib. A two-character code,
                                    ' or characters 2 to 4 of a longer code, is matched against 00
                                    ' to 90. Example: "040" trims to "40" and uses ICMS40. Groups
                                    ' 40, 41 and 50 also set vFlaIPI to False, which goes to the
                                    ' PIS/COFINS helpers.
                                    If gFunMostra(mdr, "SitTrib", "") = "" Or gFunMostra(mdr, "SitTrib", "") = "0" Or gFunMostra(mdr, "SitTrib", "") = "00" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "00" Then
                                        gFunTransmiteNFE_ICMS00(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "10" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "10" Then
                                        gFunTransmiteNFE_ICMS10(vpICMS, xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "20" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "20" Then
                                        gFunTransmiteNFE_ICMS20(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "30" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "30" Then
                                        gFunTransmiteNFE_ICMS30(vpICMS, xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "40" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "40" Then
                                        vFlaIPI = False
                                        gFunTransmiteNFE_ICMS40(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "41" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "41" Then
                                        vFlaIPI = False
                                        gFunTransmiteNFE_ICMS41(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "50" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "50" Then
                                        vFlaIPI = False
                                        gFunTransmiteNFE_ICMS50(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "51" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "51" Then
                                        gFunTransmiteNFE_ICMS51(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "60" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "60" Then
                                        gFunTransmiteNFE_ICMS60(xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "70" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "70" Then
                                        gFunTransmiteNFE_ICMS70(vpICMS, xmlNFe, mdr)
                                    ElseIf gFunMostra(mdr, "SitTrib", "") = "90" Or Trim(Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)) = "90" Then
                                        gFunTransmiteNFE_ICMS90(vpICMS, xmlNFe, mdr)
                                    Else
                                        ' Codes not matched above are read as characters 2 to 4
                                        ' and sent to the Simples Nacional helpers. Example:
                                        ' "0102" gives "102". Each of these branches sets
                                        ' vFlaICMS102 for PIS/COFINS. A code that matches no case
                                        ' leaves ICMS empty.
                                        Select Case Mid(gFunMostra(mdr, "SitTrib", ""), 2, 3)
                                            Case "101" 'Simples Nacional
                                                vFlaICMS102 = True
                                                gFunTransmiteNFE_ICMS101(xmlNFe, mdr)
                                            Case "102", "103", "300", "400"
                                                vFlaICMS102 = True
                                                gFunTransmiteNFE_ICMS102(xmlNFe, mdr)
                                            Case "201"
                                                vFlaICMS102 = True
                                                gFunTransmiteNFE_ICMS201(vpICMS, xmlNFe, mdr)
                                            Case "202", "203"
                                                vFlaICMS102 = True
                                                gFunTransmiteNFE_ICMS202(vpICMS, xmlNFe, mdr)
                                            Case "500"
                                                vFlaICMS102 = True
                                                gFunTransmiteNFE_ICMS500(xmlNFe, mdr)
                                            Case "900"
                                                vFlaICMS102 = True
                                                gFunTransmiteNFE_ICMS900(vpICMS, xmlNFe, mdr)
                                        End Select
                                    End If
                                    xmlNFe.WriteEndElement()
                                    ' Returns skip the item IPI group because their IPI goes into
                                    ' impostoDevol after imposto is closed.
                                    If mFinaNFe <> "4" Then
                                        gFunTransmiteNFE_nItem_IPI(vTipoNF, xmlNFe, mdr)
                                    End If
                                    If vFlaImpDI <> 0 Then
                                        gFunTransmiteNFE_nItem_II(xmlNFe, mdr)
                                    End If
                                    gFunTransmiteNFE_nItem_PIS(vAliqPIS, vBasePIS, vpAliqPIS, vAliqPISClas, vFlaVendeu, mFinaNFe, vFlaICMS102, vFlaIPI, xmlNFe, mdr)
                                    gFunTransmiteNFE_nItem_COFINS(vAliqCOFINS, vBaseCOFINS, vpAliqCOFINS, vAliqCOFINSClas, vFlaVendeu, mFinaNFe, vFlaICMS102, vFlaIPI, xmlNFe, mdr)
                                    ' Interstate destination ICMS is written and added up only
                                    ' when the item has a destination base. FCP is rounded to
                                    ' cents per item before summing, so the total equals the sum
                                    ' of the printed values. Complements replace these sums with
                                    ' header values before the totals are written.
                                    If gFunMostra(mdr, "vBCUFDest", 0) <> 0 Then
                                        vTotFCP_Item = vTotFCP_Item + Math.Round(gFunMostra(mdr, "vFCPUFDest", 0), 2)
                                        vTotICM_Dest = vTotICM_Dest + gFunMostra(mdr, "vICMSUFDest", 0)
                                        vTotICMRem_Dest = vTotICMRem_Dest + gFunMostra(mdr, "vICMSUFRemet", 0)
                                        gFunTransmiteNFE_UFDEST(xmlNFe, mdr)
                                    End If
                                End If

                                xmlNFe.WriteEndElement() 'imposto

                                ' The returned-IPI group follows imposto inside det, which is why
                                ' it is written after imposto closes.
                                If mFinaNFe = "4" Then
                                    gFunTransmiteNFE_impostoDevol(vTipoNF, xmlNFe, mdr)
                                End If

                                ' Items with any FCP value get an infAdProd text.
                                ' Destination-state FCP replaces the plain FCP and FCP-ST text.
                                ' Example: pFCP 2 and vFCP 4 give "FCP: 2.00% R$4.00", formatted
                                ' with the current culture's decimal separator.
                                If gFunMostra(mdr, "pFCP", 0) <> 0 Or gFunMostra(mdr, "vFCP", 0) <> 0 Or gFunMostra(mdr, "pFCPST", 0) <> 0 Or gFunMostra(mdr, "vFCPST", 0) <> 0 Or gFunMostra(mdr, "pFCPUFDest", 0) <> 0 Or gFunMostra(mdr, "vFCPUFDest", 0) <> 0 Then
                                    Dim inf_fcp As String = ""
                                    If gFunMostra(mdr, "pFCPUFDest", 0) <> 0 Or gFunMostra(mdr, "vFCPUFDest", 0) <> 0 Then
                                        inf_fcp = inf_fcp & "FCP-UF Dest: " & Format(gFunMostra(mdr, "pFCPUFDest", 0), "0.00") & "% R$" & Format(gFunMostra(mdr, "vFCPUFDest", 0), "0.00")
                                    Else
                                        If gFunMostra(mdr, "pFCP", 0) <> 0 Or gFunMostra(mdr, "vFCP", 0) <> 0 Then
                                            inf_fcp = inf_fcp & "FCP: " & Format(gFunMostra(mdr, "pFCP", 0), "0.00") & "% R$" & Format(gFunMostra(mdr, "vFCP", 0), "0.00")
                                        End If
                                        If gFunMostra(mdr, "pFCPST", 0) <> 0 Or gFunMostra(mdr, "vFCPST", 0) <> 0 Then
                                            inf_fcp = inf_fcp & "FCP-ST: " & Format(gFunMostra(mdr, "pFCPST", 0), "0.00") & "% R$" & Format(gFunMostra(mdr, "vFCPST", 0), "0.00")
                                        End If
                                    End If

                                    xmlNFe.WriteStartElement("infAdProd")
                                    xmlNFe.WriteString(gFunRetHTML(inf_fcp))
                                    xmlNFe.WriteEndElement()
                                End If

                                xmlNFe.WriteEndElement() 'det

                                vQtdItens = vQtdItens + 1
                            Loop
                            mdr.Close()
                        End If
                    End If

                    '-------------------------------------------------------------------------------------------------------
                    'ITENS DA NOTA FISCAL QUE SÃO SERVIÇOS
                    '-------------------------------------------------------------------------------------------------------
                    vTotalSE = 0
                    ' For vFlaComp 1 or 2, child movements (CodMovSeq set) are grouped by product
                    ' into extra det lines. Quantity is rounded to 1 decimal and unit price is the
                    ' highest, rounded to 3. The total is their product: 2.46 units at 10.0004
                    ' become 2.5 × 10.000 = 25.00.
                    If vFlaComp = 1 Or vFlaComp = 2 Then
                        vComando = ""
                        vComando = vComando & "SELECT  "
                        vComando = vComando & "    StCadPro.CodPrd AS CodMat, "
                        vComando = vComando & "    StCadPro.CodInt , "
                        vComando = vComando & "    StCadPro.Descricao  AS Descricao, "
                        vComando = vComando & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                        vComando = vComando & "    StCadPro.SitTrib AS SitTrib, "
                        vComando = vComando & "    StCadPro.UN,  "
                        vComando = vComando & "    ROUND(SUM(StMovItemVda.Qtde),1) AS Qtde,  "
                        vComando = vComando & "    ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrUnit, "
                        vComando = vComando & "    ROUND(SUM(StMovItemVda.Qtde),1) * ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrTotal, "
                        vComando = vComando & "    0        AS PerIcms, "
                        vComando = vComando & "    0        as AliICMSEst, "
                        vComando = vComando & "    0        as AliICMSOut, "
                        vComando = vComando & "    NULL AS VlrBasePIS, "
                        vComando = vComando & "    NULL AS VlrBaseCOFINS, "
                        vComando = vComando & "    0        AS PerIPI, "
                        vComando = vComando & "    0        AS vlrMVA, "
                        vComando = vComando & "    0        AS vlrBase, "
                        vComando = vComando & "    0        AS vlrICMS, "
                        vComando = vComando & "    0        AS vlrBaseSub, "
                        vComando = vComando & "    0        AS vlrICMSSub, "
                        vComando = vComando & "    0        AS vlrBaseSubCpa, "
                        vComando = vComando & "    0        AS vlrICMSSubCpa, "
                        vComando = vComando & "    0        AS vlrDesconto, "
                        vComando = vComando & "    0        AS vlrFrete, "
                        vComando = vComando & "    0        AS vlrSeguro, "
                        vComando = vComando & "    0        AS vlrOutro, "
                        vComando = vComando & "    0        AS FlaNaoTot, "
                        ' With vFlaComp 1 the CFOP becomes the note's first digit followed by 902,
                        ' for example 5102 becomes 5902; with 2 the note CFOP is kept.
                        If vFlaComp = 2 Then
                            vComando = vComando & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOprNot,"
                            vComando = vComando & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOpr, "
                        Else
                            vComando = vComando & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOprNot,"
                            vComando = vComando & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOpr, "
                        End If
                        vComando = vComando & "    0        AS VlrTotalIPI "
                        vComando = vComando & " FROM  "
                        vComando = vComando & "    stMovNotaVda  "
                        vComando = vComando & "    LEFT JOIN StMovItemVda "
                        vComando = vComando & "      ON StMovItemVda.TipMov =  'VEND' AND "
                        vComando = vComando & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                        vComando = vComando & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                        vComando = vComando & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                        vComando = vComando & "    LEFT JOIN StCadPro "
                        vComando = vComando & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                        vComando = vComando & "    LEFT JOIN SysClasFiscal "
                        vComando = vComando & "      ON SysClasFiscal.CodClas = StCadPro.ClasFis "
                        vComando = vComando & " WHERE  "
                        vComando = vComando & "     stMovNotaVda.SeqReg =  " & Trim(vSeqReg) & " AND "
                        vComando = vComando & "     StMovItemVda.CodMat <> '9999' AND       "
                        vComando = vComando & "     COALESCE(StMovItemVda.CodMovSeq, 0) <> 0 AND  "
                        vComando = vComando & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                        vComando = vComando & "GROUP BY "
                        vComando = vComando & "     StCadPro.CodPrd, "
                        vComando = vComando & "     StCadPro.CodInt, "
                        vComando = vComando & "     StCadPro.Descricao, "
                        vComando = vComando & "     SysClasFiscal.CodClasExt, "
                        vComando = vComando & "     StCadPro.SitTrib, "
                        vComando = vComando & "     StCadPro.UN "
                        vComando = vComando & "ORDER BY "
                        vComando = vComando & "     StCadPro.CodPrd, "
                        vComando = vComando & "     StCadPro.Descricao "

                        If gSubOpenDynaset(gDbSys, vComando, mdr) Then
                            Do While mdr.Read

                                xmlNFe.WriteStartElement("det")
                                xmlNFe.WriteAttributeString("nItem", Trim(vQtdItens))
                                xmlNFe.WriteStartElement("prod")

                                xmlNFe.WriteStartElement("cProd")
                                If vFlaImpUniNFE = 0 Then
                                    xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodMat", "")))
                                Else
                                    xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "CodInt", "")))
                                End If
                                xmlNFe.WriteEndElement()

                                ' cEAN and cEANTrib are written empty for grouped lines, since the
                                ' query has no EAN.
                                xmlNFe.WriteStartElement("cEAN")
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("xProd")
                                xmlNFe.WriteString(gFunRetHTML(gFunMostra(mdr, "Descricao", "")))
                                xmlNFe.WriteEndElement()
                                If gFunMostra(mdr, "CodClasExt", "") <> "" Then
                                    xmlNFe.WriteStartElement("NCM")
                                    xmlNFe.WriteString(gFunRetornaNumero(gFunMostra(mdr, "CodClasExt", "")))
                                    xmlNFe.WriteEndElement()
                                End If

                                xmlNFe.WriteStartElement("CFOP")
                                xmlNFe.WriteString(Mid(gFunMostra(mdr, "CfoOpr", ""), 1, 4))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("uCom")
                                xmlNFe.WriteString(gFunMostra(mdr, "UN", ""))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("qCom")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0.0000"), ",", "."))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("vUnCom")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0.0000"), ",", "."))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("vProd")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrTotal", 0), "0.00"), ",", "."))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("cEANTrib")
                                xmlNFe.WriteEndElement() 'ceantrib

                                xmlNFe.WriteStartElement("uTrib")
                                xmlNFe.WriteString(gFunMostra(mdr, "UN", ""))
                                xmlNFe.WriteEndElement() 'UN

                                xmlNFe.WriteStartElement("qTrib")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Qtde", 0), "0.0000"), ",", "."))
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("vUnTrib")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "VlrUnit", 0), "0.0000"), ",", "."))
                                xmlNFe.WriteEndElement()

                                ' Grouped lines count in the total only for vFlaComp 2.
                                xmlNFe.WriteStartElement("indTot")
                                If vFlaComp = 2 Then    'Complementar de Imposto
                                    xmlNFe.WriteString("1")
                                Else
                                    xmlNFe.WriteString("0")
                                End If
                                xmlNFe.WriteEndElement()

                                'Finalizando a linha do item
                                xmlNFe.WriteEndElement() 'prod

                                xmlNFe.WriteStartElement("imposto")
                                'Tributação
                                xmlNFe.WriteStartElement("ICMS")

                                ' Grouped lines always use ICMSSN102 with CSOSN 400. The origin is
                                ' the first character of a three-character situation code and 0
                                ' otherwise. PIS and COFINS use not-taxed CST 07.
                                xmlNFe.WriteStartElement("ICMSSN102")
                                If Len(Trim(gFunMostra(mdr, "SitTrib", ""))) = 3 Then
                                    xmlNFe.WriteStartElement("orig")
                                    xmlNFe.WriteString(Mid(gFunMostra(mdr, "SitTrib", ""), 1, 1))
                                    xmlNFe.WriteEndElement()
                                Else
                                    xmlNFe.WriteStartElement("orig")
                                    xmlNFe.WriteString("0")
                                    xmlNFe.WriteEndElement()
                                End If
                                xmlNFe.WriteStartElement("CSOSN")
                                xmlNFe.WriteString("400")
                                xmlNFe.WriteEndElement()
                                xmlNFe.WriteEndElement() 'icmssn102

                                xmlNFe.WriteEndElement() 'icms

                                xmlNFe.WriteStartElement("PIS")
                                xmlNFe.WriteStartElement("PISNT")
                                xmlNFe.WriteStartElement("CST")
                                xmlNFe.WriteString("07")
                                xmlNFe.WriteEndElement()
                                xmlNFe.WriteEndElement() 'pisnt
                                xmlNFe.WriteEndElement() 'pis

                                xmlNFe.WriteStartElement("COFINS")
                                xmlNFe.WriteStartElement("COFINSNT")
                                xmlNFe.WriteStartElement("CST")
                                xmlNFe.WriteString("07")
                                xmlNFe.WriteEndElement()
                                xmlNFe.WriteEndElement() 'cofinsnt
                                xmlNFe.WriteEndElement() 'cofins

                                xmlNFe.WriteEndElement() 'imposto
                                xmlNFe.WriteEndElement() 'det

                                vQtdItens = vQtdItens + 1

                                ' vTotalSE adds up the grouped lines and is passed to the totals
                                ' helper with vFlaComp.
                                vTotalSE = vTotalSE + gFunMostra(mdr, "VlrTotal", 0)

                            Loop
                            mdr.Close()
                        End If
                    End If
                End If

                '------- ínicio dos valores totais da nota
                vComando = ""
                vComando = vComando & "SELECT  "
                vComando = vComando & "   stMovNotaVda.VlrBaseICM AS ValorBaseICMS,      "
                vComando = vComando & "   COALESCE(stMovNotaVda.VlrBruVenda,0) AS ValorTotalProd,"
                vComando = vComando & "   stMovNotaVda.VlrTotal,  "
                vComando = vComando & "   stMovNotaVda.VlrICMS,  "
                vComando = vComando & "   stMovNotaVda.VlrBaseICMSSub,  "
                vComando = vComando & "   stMovNotaVda.VlrICMSSub,  "
                vComando = vComando & "   stMovNotaVda.VlrFrete,  "
                vComando = vComando & "   stMovNotaVda.VlrServico,"
                vComando = vComando & "   stMovNotaVda.VlrSeguro,  "
                vComando = vComando & "   stMovNotaVda.VlrOutros,  "
                vComando = vComando & "   stMovNotaVda.VlrDesc,  "
                vComando = vComando & "   stMovNotaVda.VlrICMSDeson,  "
                vComando = vComando & "   stMovNotaVda.VlrIPI,  "
                vComando = vComando & "   stMovNotaVda.VlrISS,  "
                vComando = vComando & "   stMovNotaVda.VlrII,  "
                vComando = vComando & "   stMovNotaVda.TotTrib,  "
                vComando = vComando & "   stMovNotaVda.TotTrib_EST,  "
                vComando = vComando & "   stMovNotaVda.vFCP,  "
                vComando = vComando & "   stMovNotaVda.vFCPST,  "
                vComando = vComando & "   stMovNotaVda.vFCPSTRet,  "
                vComando = vComando & "   stMovNotaVda.vIPIDevol,  "
                vComando = vComando & "   CASE "
                vComando = vComando & "      WHEN COALESCE(stMovNotaVda.VlrServico,0) = 0 THEN ''"
                vComando = vComando & "      ELSE '5%'"
                vComando = vComando & "   END AS AliqISS,           "
                vComando = vComando & "   stMovNotaVda.FreRazSoc AS FreNom,"
                vComando = vComando & "   stMovNotaVda.modFrete,"
                vComando = vComando & "   stMovNotaVda.FreCta,"
                vComando = vComando & "   stMovNotaVda.FreCodANTT, "
                vComando = vComando & "   stMovNotaVda.FrePlaca, "
                vComando = vComando & "   stMovNotaVda.FreUfPlaca,"
                vComando = vComando & "   stMovNotaVda.FreCGCCPF,"
                vComando = vComando & "   stMovNotaVda.FreEndNom,"
                vComando = vComando & "   stMovNotaVda.FreEndMun,"
                vComando = vComando & "   stMovNotaVda.FreEndUf,"
                vComando = vComando & "   stMovNotaVda.FreIE,"
                vComando = vComando & "   stMovNotaVda.FreQtd,"
                vComando = vComando & "   stMovNotaVda.FreEsp,"
                vComando = vComando & "   stMovNotaVda.FreMarca,"
                vComando = vComando & "   stMovNotaVda.FreNum,"
                vComando = vComando & "   stMovNotaVda.PesBru,"
                vComando = vComando & "   stMovNotaVda.PesLiq,"
                vComando = vComando & "   stMovNotaVda.ObsCorpNota , "
                vComando = vComando & "   stMovNotaVda.ObsNatOpe, "
                vComando = vComando & "   stMovNotaVda.ObsNota, "
                vComando = vComando & "   stMovNotaVda.vFCPUFDest, "
                vComando = vComando & "   stMovNotaVda.vICMSUFDest, "
                vComando = vComando & "   stMovNotaVda.vICMSUFRemet, "
                vComando = vComando & "   stMovNotaVda.CNPJ_interm, "
                vComando = vComando & "   stMovNotaVda.NomFan_Interm "
                vComando = vComando & "FROM "
                vComando = vComando & "   stMovNotaVda "
                vComando = vComando & "   LEFT JOIN SysNatOperacao "
                vComando = vComando & "      ON SysNatOperacao.CodCFO = stMovNotaVda.CfoOpr  "
                vComando = vComando & "WHERE "
                vComando = vComando & "   stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " "

                If gSubOpenDynaset(gDbSys, vComando, mdr) Then
                    If mdr.Read Then
                        Dim vDestIntermed As String
                        Dim vNomeIntermed As String

                        vDestIntermed = gFunMostra(mdr, "CNPJ_interm", "")
                        vNomeIntermed = gFunMostra(mdr, "NomFan_Interm", "")

                        ' Complements take the destination-state totals from the header because
                        ' their items were not summed above.
                        If mFinaNFe = "2" Or mFinaNFe = "3" Then
                            vTotFCP_Item = gFunMostra(mdr, "vFCPUFDest", 0)
                            vTotICM_Dest = gFunMostra(mdr, "vICMSUFDest", 0)
                            vTotICMRem_Dest = gFunMostra(mdr, "vICMSUFRemet", 0)
                        End If

                        vTotFCP_Total = gFunMostra(mdr, "vFCP", 0)
                        vTotFCPST_Total = gFunMostra(mdr, "vFCPST", 0)
                        vTotFCPSTRet_Total = gFunMostra(mdr, "vFCPSTRet", 0)

                        ' The total helper gets the federal and state tribute sums as one value,
                        ' together with the destination totals, the grouped-service total and the
                        ' PIS/COFINS bases built item by item.
                        gFunTransmiteNFE_total(vTotTrib_Total + vTotTrib_EST_Total, vTotFCP_Item, vTotICM_Dest, vTotICMRem_Dest, vFlaComp, vTotalSE, vBasePIS, vBaseCOFINS, mFinaNFe, xmlNFe, mdr)
                        gFunTransmiteNFE_transp(vCodNot, xmlNFe, mdr)
                        ' Tax complements put the note observation in infAdFisco and only the
                        ' nature's observation in infCpl. Other notes combine the nature and note
                        ' observations when gParNfeImpDadAdic is on, then prefix the note-body
                        ' text. Example: "A" and "B" with the flag on and body "X" give "X A B".
                        If mFinaNFe = "3" Then
                            vRef = gFunMostra(mdr, "ObsNota", "")
                            vObsCorpNota = gFunMostra(mdr, "ObsNatOpe", "")
                        Else
                            If gFunMostra(mdr, "ObsNatOpe", "") <> "" Then
                                If gParNfeImpDadAdic <> 0 Then
                                    vObsCorpNota = gFunMostra(mdr, "ObsNatOpe", "") + " " + gFunMostra(mdr, "ObsNota", "")
                                Else
                                    vObsCorpNota = gFunMostra(mdr, "ObsNatOpe", "")
                                End If
                            Else
                                If gParNfeImpDadAdic <> 0 Then
                                    vObsCorpNota = gFunMostra(mdr, "ObsNota", "")
                                Else
                                    vObsCorpNota = ""
                                End If
                            End If
                            vObsCorpNota = gFunMostra(mdr, "ObsCorpNota", "") + " " + vObsCorpNota
                        End If
                        mdr.Close()

                        ' The payment starts as cash and turns to installments when any
                        ' installment falls due more than two days from today, or when there is
                        ' more than one installment.
                        Dim mDaAVista As Boolean = True
                        ' The cobr group is written only when installments exist, the note is not
                        ' a tax-only complement (vFlaComp 2), the note is an exit (tpNF 1) and it
                        ' is not an adjustment.
                        If mnFlaImpFatura And vQtdFat >= 1 And Not (vFlaComp = 2) And vTipoNF = 1 And Not vFlaAjuste Then
                            vComando = ""
                            ' The first part takes nonzero receivables linked to the note (same
                            ' NF/PV rules as the count) and excludes natures flagged as simple
                            ' remittance. The UNION adds every StMovFatura row of the note. The
                            ' rows are in due-date order for the duplicates.
                            vComando = vComando & "SELECT "
                            vComando = vComando & "   FinOprRecCobr.SeuNum , "
                            vComando = vComando & "   FinOprRecCobr.Data, "
                            vComando = vComando & "   FinOprRecCobr.Valor "
                            vComando = vComando & "FROM "
                            vComando = vComando & "   stMovNotaVda "
                            vComando = vComando & "   LEFT JOIN SysNatOperacao "
                            vComando = vComando & "      ON SysNatOperacao.CodCfo = stMovNotaVda.CfoOpr "
                            vComando = vComando & "   LEFT JOIN StMovPedVenda "
                            vComando = vComando & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND "
                            vComando = vComando & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND "
                            vComando = vComando & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc AND "
                            vComando = vComando & "         COALESCE(stMovNotaVda.FlaCanCFe,0) = 0 AND "
                            vComando = vComando & "         COALESCE(stMovNotaVda.FlaDevCFe,0) = 0 AND "
                            vComando = vComando & "         COALESCE(stMovNotaVda.FlaRemCFe,0) = 0 "
                            vComando = vComando & "   LEFT JOIN FinOprRecCobr "
                            vComando = vComando & "     ON FinOprRecCobr.SeqEmp = stMovNotaVda.SeqEmp AND "
                            vComando = vComando & "        FinOprRecCobr.CodLoj = stMovNotaVda.CodLoj AND "
                            If vParNFeMult <> 0 And vEmiNFComp Then
                                vComando = vComando & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'NF' AND "
                                vComando = vComando & "            CONVERT(int,SUBSTRING(FinOprRecCobr.CodRec,3,8)) = stMovNotaVda.SeqReg "
                            Else
                                vComando = vComando & "        ( "
                                vComando = vComando & "          ( "
                                vComando = vComando & "            StMovPedVenda.SeqReg IS NULL AND "
                                vComando = vComando & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'NF' AND "
                                vComando = vComando & "            CONVERT(int,SUBSTRING(FinOprRecCobr.CodRec,3,8)) = stMovNotaVda.SeqReg "
                                vComando = vComando & "          ) OR ( "
                                vComando = vComando & "            StMovPedVenda.SeqReg IS NOT NULL AND "
                                vComando = vComando & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'PV' AND "
                                vComando = vComando & "            CONVERT(int, SUBSTRING(FinOprRecCobr.CodRec,3,7)) = StMovPedVenda.SeqReg "
                                vComando = vComando & "          ) "
                                vComando = vComando & "        ) "
                            End If
                            vComando = vComando & "WHERE "
                            vComando = vComando & "    stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " AND "
                            vComando = vComando & "    COALESCE(SysNatOperacao.FlaSimRem, 0) = 0 AND "
                            vComando = vComando & "    COALESCE(FinOprRecCobr.Valor,0) <> 0 "
                            vComando = vComando & " "
                            vComando = vComando & "UNION "
                            vComando = vComando & " "
                            vComando = vComando & "SELECT  "
                            vComando = vComando & "   StMovFatura.SeuNum,  "
                            vComando = vComando & "   StMovFatura.Data,  "
                            vComando = vComando & "   StMovFatura.Valor  "
                            vComando = vComando & "FROM "
                            vComando = vComando & "   StMovFatura "
                            vComando = vComando & "WHERE "
                            vComando = vComando & "   StMovFatura.SeqNot = " & Trim(vSeqReg) & "  "
                            vComando = vComando & "ORDER BY "
                            vComando = vComando & "   Data "

                            If gSubOpenDynaset(gDbSys, vComando, mdr) Then
                                Dim Seq As Integer = 1
                                Dim vVlrParcela As Single = 0
                                Dim vVlrParcial As Decimal = 0
                                Dim vVlrTotParcela As Integer = 0
                                Dim vAjuste As Single = 0

                                ' yyyyMMdd text sorts the same way as dates, so comparing strings
                                ' here compares due dates. The same pass counts the rows and adds
                                ' up their values for the checks below.
                                Do While mdr.Read
                                    If Format(gFunMostra(mdr, "Data", Now), "yyyyMMdd") > Format(DateAdd(DateInterval.Day, 2, Now), "yyyyMMdd") Then
                                        mDaAVista = False
                                    End If

                                    vVlrParcial = vVlrParcial + gFunMostra(mdr, "Valor", 0)
                                    vVlrTotParcela = vVlrTotParcela + 1
                                Loop
                                If vVlrTotParcela > 1 Then
                                    mDaAVista = False
                                End If

                                mdr.Close()
                                'Busca para imprimir as parcelas
                                gSubOpenDynaset(gDbSys, vComando, mdr)
                                If mdr.Read Then
                                    Dim mvTotalProduto As Decimal = 0
                                    Dim mvFatura_vOrig As Decimal = 0
                                    Dim mvFatura_vLiq As Decimal = 0

                                    ' When products exceed the invoice value, the difference
                                    ' becomes the discount. Example: products 110 and invoice 100
                                    ' give vOrig 110, vDesc 10 and vLiq 100. Otherwise vOrig and
                                    ' vLiq are the invoice value and the discount is 0.
                                    If vTotalProduto > vVlrFatura Then
                                        mvTotalProduto = vTotalProduto
                                        mvFatura_vOrig = vTotalProduto - vVlrFatura
                                        mvFatura_vLiq = vVlrFatura
                                    Else
                                        mvTotalProduto = vVlrFatura
                                        mvFatura_vOrig = 0
                                        mvFatura_vLiq = vVlrFatura
                                    End If

                                    xmlNFe.WriteStartElement("cobr")
                                    xmlNFe.WriteStartElement("fat")
                                    If mnVersao = "4.00" Then
                                        xmlNFe.WriteStartElement("nFat")
                                        xmlNFe.WriteString(gFunMostra(mdr, "SeuNum", ""))
                                        xmlNFe.WriteEndElement() 'nfat
                                    End If
                                    xmlNFe.WriteStartElement("vOrig")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(mvTotalProduto, "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement() 'vorig
                                    If mnVersao = "4.00" Then
                                        xmlNFe.WriteStartElement("vDesc")
                                        xmlNFe.WriteString(gFunStrSubstitui(Format(mvFatura_vOrig, "0.00"), ",", "."))
                                        xmlNFe.WriteEndElement() 'vdesc
                                    End If
                                    xmlNFe.WriteStartElement("vLiq")
                                    xmlNFe.WriteString(gFunStrSubstitui(Format(mvFatura_vLiq, "0.00"), ",", "."))
                                    xmlNFe.WriteEndElement() 'vliq
                                    xmlNFe.WriteEndElement() 'fat
                                    Dim i As Integer = 1
                                    ' The first row was already read, so the loop writes and then
                                    ' advances. In 4.00 nDup is the sequence "001", "002" and so
                                    ' on; earlier versions use each row's SeuNum.
                                    Do
                                        xmlNFe.WriteStartElement("dup")
                                        xmlNFe.WriteStartElement("nDup")
                                        If mnVersao = "4.00" Then
                                            xmlNFe.WriteString(Format(i, "000"))
                                        Else
                                            xmlNFe.WriteString(gFunMostra(mdr, "SeuNum", ""))
                                        End If
                                        xmlNFe.WriteEndElement() 'ndup
                                        xmlNFe.WriteStartElement("dVenc")
                                        xmlNFe.WriteString(Format(gFunMostra(mdr, "Data", ""), "yyyy-MM-dd"))
                                        xmlNFe.WriteEndElement() 'dvenc
                                        xmlNFe.WriteStartElement("vDup")
                                        ' When the installments do not add up to the note's
                                        ' invoice value, the value is split evenly and the last
                                        ' share absorbs the rounding. Example: 100 over 3 gives
                                        ' 33.33, 33.33 and 33.34. When they match, each row's own
                                        ' value is written.
                                        If vVlrParcial <> vVlrFatura Then
                                            vVlrParcela = Math.Round(vVlrFatura / vVlrTotParcela, 2)
                                            If Seq = vVlrTotParcela Then
                                                vVlrParcela = CSng(vVlrFatura) - vAjuste
                                            Else
                                                vAjuste = vAjuste + vVlrParcela
                                            End If
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrParcela, "0.00"), ",", "."))
                                            vVlrDuplicata = CSng(vVlrDuplicata) + vVlrParcela
                                        Else
                                            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(mdr, "Valor", 0), "0.00"), ",", "."))
                                            vVlrDuplicata = vVlrDuplicata + gFunMostra(mdr, "Valor", 0)
                                        End If
                                        xmlNFe.WriteEndElement() 'vdup
                                        xmlNFe.WriteEndElement() 'dup
                                        Seq += 1
                                        i = i + 1
                                    Loop While mdr.Read
                                    xmlNFe.WriteEndElement() 'cobr
                                End If
                                mdr.Close()
                            End If
                        End If

                        ' Adjustments write one payment of type 90 with value 0.00 and no indPag.
                        If vFlaAjuste Then
                            xmlNFe.WriteStartElement("pag")
                            xmlNFe.WriteStartElement("detPag")
                            xmlNFe.WriteStartElement("tPag")
                            xmlNFe.WriteString("90")
                            xmlNFe.WriteEndElement()

                            xmlNFe.WriteStartElement("vPag")
                            xmlNFe.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
                            xmlNFe.WriteEndElement()
                            xmlNFe.WriteEndElement()
                            xmlNFe.WriteEndElement()
                        Else
                            xmlNFe.WriteStartElement("pag")
                            xmlNFe.WriteStartElement("detPag")
                            xmlNFe.WriteStartElement("indPag")

                            If mDaAVista Then
                                xmlNFe.WriteString("0")
                            Else
                                xmlNFe.WriteString("1")
                            End If
                            xmlNFe.WriteEndElement()

                            ' Flag_ML orders pay the product total with type 18. Other notes use
                            ' type 15 when duplicates were written and 90 when none were, with
                            ' vPag equal to the duplicates' sum.
                            If vFlaMercantil = 1 Then
                                xmlNFe.WriteStartElement("tPag")
                                xmlNFe.WriteString("18")
                                xmlNFe.WriteEndElement()

                                xmlNFe.WriteStartElement("vPag")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(vTotalProduto, "0.00"), ",", "."))
                                xmlNFe.WriteEndElement()
                            Else
                                If vVlrDuplicata <> 0 Then
                                    xmlNFe.WriteStartElement("tPag")
                                    xmlNFe.WriteString("15")
                                    xmlNFe.WriteEndElement()
                                Else
                                    xmlNFe.WriteStartElement("tPag")
                                    xmlNFe.WriteString("90")
                                    xmlNFe.WriteEndElement()
                                End If

                                xmlNFe.WriteStartElement("vPag")
                                xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrDuplicata, "0.00"), ",", "."))
                                xmlNFe.WriteEndElement()
                            End If

                            xmlNFe.WriteEndElement()
                            xmlNFe.WriteEndElement()
                        End If
                        '-----------------------------------------------------------------------
                        'informações de intermediador
                        '-----------------------------------------------------------------------
                        If vDestIntermed <> "" Then
                            xmlNFe.WriteStartElement("infIntermed")

                            xmlNFe.WriteStartElement("CNPJ")
                            xmlNFe.WriteString(vDestIntermed)
                            xmlNFe.WriteEndElement()

                            xmlNFe.WriteStartElement("idCadIntTran")
                            xmlNFe.WriteString(vNomeIntermed)
                            xmlNFe.WriteEndElement()

                            xmlNFe.WriteEndElement()
                        End If

                        '-----------------------------------------------------------------------
                        'INF-ADIC
                        '-----------------------------------------------------------------------
                        If vTotICM_Dest <> 0 Or vTotICMRem_Dest <> 0 Then
                            If Trim(vObsCorpNota) <> "" Then
                                If Mid(Trim(vObsCorpNota), Len(Trim(vObsCorpNota)), 1) <> "." Then
                                    vObsCorpNota = vObsCorpNota & ". "
                                End If
                            End If
                            vObsCorpNota = vObsCorpNota & "Emenda Constitucional 87/2015. Icms UF Dest R$ " & Format(vTotICM_Dest, "#,##0.00") & " UF Remet R$ " & Format(vTotICMRem_Dest, "#,##0.00") & " "
                        End If

                        ' The approximate-tribute text needs a nonzero base. With federal tribute
                        ' only it shows a percentage: 25.00 on a base of 100.00 gives 25.00%. With
                        ' a state part it shows both amounts and the IBPT key instead.
                        If (vTotTrib_Total <> 0 Or vTotTrib_EST_Total <> 0) And vVlrTotalTrib <> 0 Then
                            If Trim(vObsCorpNota) <> "" Then
                                If Mid(Trim(vObsCorpNota), Len(Trim(vObsCorpNota)), 1) <> "." Then
                                    vObsCorpNota = vObsCorpNota & ". "
                                End If
                            End If
                            If vTotTrib_EST_Total = 0 Then
                                Dim vPerTrib As Decimal
                                vPerTrib = vTotTrib_Total / vVlrTotalTrib * 100
                                vObsCorpNota = vObsCorpNota & "Val Aprox Tributos R$" & Format(vTotTrib_Total, "#,##0.00") & " (" & Format(vPerTrib, "0.00") & "%) Fonte: IBPT. "
                            Else
                                vObsCorpNota = vObsCorpNota & "Trib aprox R$: " & Format(vTotTrib_Total, "#,##0.00") & " Federal e R$ " & Format(vTotTrib_EST_Total, "#,##0.00") & " Estadual. "
                                vObsCorpNota = vObsCorpNota & "Fonte: IBPT " & vCodIBPT_CHV
                            End If
                        End If

                        ' FCP totals go into vRef, so they end up in infAdFisco rather than
                        ' infCpl.
                        If vTotFCP_Total <> 0 Or vTotFCPST_Total <> 0 Or vTotFCP_Item <> 0 Then
                            If vTotFCP_Total <> 0 Then
                                vRef = vRef & "Total FCP: R$" & Format(vTotFCP_Total, "0.00") & " "
                            End If
                            If vTotFCPST_Total <> 0 Then
                                vRef = vRef & "Total FCP-ST: R$" & Format(vTotFCPST_Total, "0.00") & " "
                            End If
                            If vTotFCP_Item <> 0 Then
                                vRef = vRef & "Total FCP-UF Destino: R$" & Format(vTotFCP_Item, "0.00") & " "
                            End If
                        End If

                        ' infAdic is written only when one of the texts is non-blank after
                        ' gFunRetHTML, and each child element is written only when its own text is
                        ' non-blank.
                        If Trim(gFunRetHTML(vObsCorpNota)) <> "" Or Trim(gFunRetHTML(vRef)) <> "" Then
                            xmlNFe.WriteStartElement("infAdic")
                            If Trim(vRef) <> "" Then
                                xmlNFe.WriteStartElement("infAdFisco")
                                xmlNFe.WriteString(gFunRetHTML(vRef))
                                xmlNFe.WriteEndElement()
                            End If

                            If Trim(gFunRetHTML(vObsCorpNota)) <> "" Then
                                xmlNFe.WriteStartElement("infCpl")
                                xmlNFe.WriteString(gFunRetHTML(vObsCorpNota))
                                xmlNFe.WriteEndElement()
                            End If

                            xmlNFe.WriteEndElement() 'infadic
                        End If

                        ' Version 3.10 and later use UFSaidaPais and xLocExporta; earlier versions
                        ' use UFEmbarq and xLocEmbarq, with the same values.
                        If vFlaExporta = 1 Then
                            xmlNFe.WriteStartElement("exporta")
                            If mnVersao = "3.10" Or mnVersao = "4.00" Then
                                xmlNFe.WriteStartElement("UFSaidaPais")
                                xmlNFe.WriteString(gFunRetHTML(vImpUFDes))
                                xmlNFe.WriteEndElement()
                                xmlNFe.WriteStartElement("xLocExporta")
                                xmlNFe.WriteString(gFunRetHTML(vImpLocDes))
                                xmlNFe.WriteEndElement()
                            Else
                                xmlNFe.WriteStartElement("UFEmbarq")
                                xmlNFe.WriteString(gFunRetHTML(vImpUFDes))
                                xmlNFe.WriteEndElement()
                                xmlNFe.WriteStartElement("xLocEmbarq")
                                xmlNFe.WriteString(gFunRetHTML(vImpLocDes))
                                xmlNFe.WriteEndElement()
                            End If
                            xmlNFe.WriteEndElement()
                        End If

                        ' Fixed technical-responsible contact data is written for every note that
                        ' reaches this point.
                        xmlNFe.WriteStartElement("infRespTec")
                        xmlNFe.WriteStartElement("CNPJ")
                        xmlNFe.WriteString(gFunRetHTML("11222333000181"))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("xContato")
                        xmlNFe.WriteString(gFunRetHTML("JOAO EXEMPLO"))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("email")
                        xmlNFe.WriteString(gFunRetHTML("contato@fornecedor.example"))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("fone")
                        xmlNFe.WriteString(gFunRetHTML("11999990000"))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteEndElement()
                    End If
                End If

                ' The writer must be closed before the file is read back, so the text passed to
                ' the signer is complete.
                xmlNFe.Flush()
                xmlNFe.Close()
                file = System.IO.File.OpenText(vPath & "\Gerados\" & vArquivo)
                Dim vXML As String = file.ReadToEnd()
                file.Close()

                If vDebug = "S" Then
                    MsgBox("Vai Procurar Certificado")
                End If

                Dim AsDig As New AssinaXML.AssinaturaDigital
                Dim certificado As New AssinaXML.Certificado
                Dim Assinou As Integer

                Dim sNumSerieCertificado As String = ""
                ' The saved serial number is per company (gnSeqEmp). When a lookup fails, the
                ' stored serial is blanked and the note's status is reset to 0 unless it is 7.
                sNumSerieCertificado = gFunPegaRegistro("cert", "", gnSeqEmp)
                If vDebug = "S" Then
                    MsgBox(sNumSerieCertificado)
                End If
                cert = certificado.BuscaNroSerie(sNumSerieCertificado, msgResult)
                If vDebug = "S" Then
                    MsgBox("certificado" & cert.ToString)
                End If
                If msgResult <> "" Then
                    vComando = ""
                    vComando = vComando & "UPDATE "
                    vComando = vComando & "   StMovNotaVda "
                    vComando = vComando & "SET "
                    vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 0 END , "
                    vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa(msgResult) & "' "
                    vComando = vComando & "WHERE "
                    vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vComando, True)
                    gDbSys.Close()
                    Call gFunGravaRegistro("cert", "", gnSeqEmp)
                    gFunTransmiteNFE = False
                    vMsgErro = "Erro na assinatura eletronica: " & msgResult
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                If vDebug = "S" Then
                    MsgBox("Vai Assinar")
                End If
                ' Assinar signs the infNFe element with the certificate; 0 means success. The
                ' signed XML is then available in XMLStringAssinado.
                Assinou = AsDig.Assinar(vXML, "infNFe", cert, vDebug)
                If vDebug = "S" Then
                    MsgBox("Assinou: " & Str(Assinou))
                End If
                If Assinou = 0 Then
                    ' The lot id is a 14-digit timestamp (yyyyMMddHHmmss). It also names the lot
                    ' file, so two sends in the same second would use the same file name.
                    vidLote = Trim(Format(Now, "yyyyMMddHHmmss"))
                    vArquivoEnv = vidLote & "-env-lote.xml"

                    'Salva Arquivo XML na Pasta Gerados
                    Dim w As StreamWriter
                    ' The unsigned file in Gerados is replaced by the signed text. The authorized
                    ' nfeProc later embeds this signed version.
                    w = System.IO.File.CreateText(vPath & "\Gerados\" & vArquivo)
                    w.Write(AsDig.XMLStringAssinado)
                    w.Close()

                    ' A generate-only run stops here with True. The signed XML is on disk, nothing
                    ' is sent and the database status is not changed.
                    If vFlaGeraXML = True Then
                        gDbSys.Close()
                        gFunTransmiteNFE = True
                        Exit Function
                    End If

                    'Salva arquivo de envio na pasta temporario
                    Dim envXML As StreamWriter
                    ' The lot envelope wraps the signed NFe with idLote. In 3.10 and 4.00 indSinc
                    ' is 0, so the response carries a receipt number that is polled further down.
                    envXML = System.IO.File.CreateText(vPath & "\Temporario\" & vArquivoEnv)
                    If mnVersao = "4.00" Then
                        envXML.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                        envXML.Write("<enviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00"">")
                        envXML.Write("<idLote>" & vidLote & "</idLote>")
                        envXML.Write("<indSinc>0</indSinc>")
                        envXML.Write(AsDig.XMLStringAssinado)
                        envXML.Write("</enviNFe>")
                    ElseIf mnVersao = "3.10" Then
                        envXML.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                        envXML.Write("<enviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""3.10"">")
                        envXML.Write("<idLote>" & vidLote & "</idLote>")
                        envXML.Write("<indSinc>0</indSinc>")
                        envXML.Write(AsDig.XMLStringAssinado)
                        envXML.Write("</enviNFe>")
                    Else
                        envXML.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                        envXML.Write("<enviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""2.00"">")
                        envXML.Write("<idLote>" & vidLote & "</idLote>")
                        envXML.Write(AsDig.XMLStringAssinado)
                        envXML.Write("</enviNFe>")
                    End If
                    envXML.Close()
                Else
                    vComando = ""
                    vComando = vComando & "UPDATE "
                    vComando = vComando & "   StMovNotaVda "
                    vComando = vComando & "SET "
                    vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 0 END , "
                    vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa("Erro na assinatura eletronica: " & AsDig.mensagemResultado) & "' "
                    vComando = vComando & "WHERE "
                    vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vComando, True)
                    gDbSys.Close()

                    gFunTransmiteNFE = False
                    vMsgErro = "Erro na assinatura eletronica: " & AsDig.mensagemResultado
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
                ' When no serial was saved, the one found is stored for the company so later runs
                ' find the same certificate.
                If sNumSerieCertificado = "" Then
                    sNumSerieCertificado = cert.SerialNumber
                    gFunGravaRegistro("cert", sNumSerieCertificado, gnSeqEmp)
                End If

                If mnVersao = "4.00" Then
                    vSchema = "schemas\v4.00\enviNFe_v4.00.xsd"
                ElseIf mnVersao = "3.10" Or mnVersao = "4.00" Then
                    vSchema = "schemas\v3.10\enviNFe_v3.10.xsd"
                Else
                    vSchema = "schemas\v2.00\enviNFe_v2.00.xsd"
                End If

                ' The lot is checked against the version's enviNFe schema. A failure stores the
                ' schema error, cut to 255 characters, and returns False without sending.
                If mFunValidaXML(vPath & "\Temporario\" & vArquivoEnv, vPathApl & "\" & vSchema) = False Then
                    vComando = ""
                    vComando = vComando & "UPDATE "
                    vComando = vComando & "   StMovNotaVda "
                    vComando = vComando & "SET "
                    vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 0 END , "
                    vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa(Mid("Erro na validação do XML (" & vSchema & "): " & msErroStrCen, 1, 255)) & "' "
                    vComando = vComando & "WHERE "
                    vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vComando, True)
                    gDbSys.Close()

                    gFunTransmiteNFE = False
                    vMsgErro = "Erro na validação do XML " & vSchema & "): " & msErroStrCen
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                ' Before the send, status 5 (unless 7), the key and the emission type are saved,
                ' so the key stays recorded even if the send fails.
                vComando = ""
                vComando = vComando & "UPDATE "
                vComando = vComando & "   StMovNotaVda "
                vComando = vComando & "SET "
                vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                vComando = vComando & "   ChaveAcesso   = '" & mChaveAcesso & "', "
                vComando = vComando & "   tpEmis        = '" & gFunTrataAspa(vtpEmis) & "' "
                vComando = vComando & "WHERE "
                vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                gSubExecutaSQL(gDbSys, vComando, True)

                Dim xmlDoc As XmlDocument = New XmlDocument()
                xmlDoc.Load(vPath & "\Temporario\" & vArquivoEnv)
                Dim retorno As Object = New Object

                ' The service client is late-bound (Object), so its members are resolved at run
                ' time. In 4.00 contingency types 6 and 7 and the SVRS/MT registry values pick
                ' specific classes; in 3.10 emitters in PR use their own class.
                If mnVersao = "4.00" Then
                    If vtpEmis = "6" Then
                        retorno = New NFeAutorizacao4_SVAN2
                    ElseIf vtpEmis = "7" Then
                        retorno = New NFeAutorizacao4_SVRS
                    ElseIf mnUF = "SVRS" Then
                        retorno = New NFeAutorizacao4_SVRS
                    ElseIf mnUF = "MT" Then
                        retorno = New NFeAutorizacao4MT
                    Else
                        retorno = New NfeAutorizacao4
                    End If
                ElseIf mnVersao = "3.10" Then
                    If vEstEmp = "PR" Then
                        retorno = New NfeAutorizacao3
                    Else
                        retorno = New NfeAutorizacao
                    End If
                Else
                    retorno = New NfeRecepcao2
                End If

                ' The certificate is attached as the client certificate for the mutually
                ' authenticated HTTPS call.
                retorno.ClientCertificates.Add(cert)

                ' Only 3.10 needs the SOAP header object with the state code and data version.
                If mnVersao = "3.10" Then
                    Dim nfeCabecMsgX As New nfeCabecMsg
                    nfeCabecMsgX.cUF = vCodIBGE
                    nfeCabecMsgX.versaoDados = mnVersao
                    retorno.nfeCabecMsgValue = nfeCabecMsgX
                End If

                Dim nfeResultMsg As String = String.Empty
                Try
                    Dim NFeAutorizacaoResult As Object = New Object
                    If mnVersao = "4.00" Then
                        NFeAutorizacaoResult = retorno.nfeAutorizacaoLote(xmlDoc.DocumentElement)
                    ElseIf mnVersao = "3.10" Then
                        If vEstEmp = "PR" Then
                            NFeAutorizacaoResult = retorno.nfeAutorizacaoLote(xmlDoc.DocumentElement)
                        Else
                            NFeAutorizacaoResult = retorno.nfeAutorizacaoLote(xmlDoc.DocumentElement)
                        End If
                    Else
                        NFeAutorizacaoResult = retorno.nfeRecepcaoLote2(xmlDoc.DocumentElement)
                    End If
                    Dim xMotivo As String
                    ' The first cStat and xMotivo in the answer are the lot-level result.
                    Dim cStat As String = NFeAutorizacaoResult.GetElementsByTagName("cStat").Item(0).InnerText
                    xMotivo = NFeAutorizacaoResult.GetElementsByTagName("xMotivo").Item(0).InnerText

                    ' Status 103 is the only lot result that leads to polling. It stores the
                    ' receipt, the average time, the receipt date and time (reformatted as
                    ' "yyyyMMdd HH:mm:ss"), the lot id and the version, and sets status 10 unless
                    ' 7. FlaNFe is set only in production (tpAmb 1).
                    If cStat = "103" Then
                        vnRec = NFeAutorizacaoResult.GetElementsByTagName("nRec").Item(0).InnerText
                        vtMed = CInt(Val(NFeAutorizacaoResult.GetElementsByTagName("tMed").Item(0).InnerText))
                        vComando = ""
                        vComando = vComando & "UPDATE "
                        vComando = vComando & "   StMovNotaVda "
                        vComando = vComando & "SET "
                        If mnTipAmb = "1" Then
                            vComando = vComando & "   FlaNFe    = 1, "
                        End If
                        vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 10 END , "
                        vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa(xMotivo) & "', "
                        vComando = vComando & "   ChaveAcesso   = '" & mChaveAcesso & "', "
                        vComando = vComando & "   tpEmis        = '" & gFunTrataAspa(vtpEmis) & "', "
                        vComando = vComando & "   nRec          = '" & gFunTrataAspa(vnRec) & "', "
                        vComando = vComando & "   dtaRec        = '" & Format(DateValue(NFeAutorizacaoResult.GetElementsByTagName("dhRecbto").Item(0).InnerText), "yyyyMMdd") & " " & Format(TimeValue(NFeAutorizacaoResult.GetElementsByTagName("dhRecbto").Item(0).InnerText), "HH:mm:ss") & "', "
                        vComando = vComando & "   tMed          = " & Trim(vtMed) & ", "
                        vComando = vComando & "   idLote        = '" & Trim(vidLote) & "', "
                        vComando = vComando & "   VersaoXML     = '" & mnVersao & "' "
                        vComando = vComando & "WHERE "
                        vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "

                        If gSubExecutaSQL(gDbSys, vComando, True) = False Then
                            gDbSys.Close()
                            gFunTransmiteNFE = False
                            vMsgErro = "Erro ao gravar o Recibo"
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If
                    Else
                        ' Any other lot status stores status 5 with the code and text, clears
                        ' VersaoXML and returns False.
                        vComando = ""
                        vComando = vComando & "UPDATE "
                        vComando = vComando & "   StMovNotaVda "
                        vComando = vComando & "SET "
                        vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                        vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa(cStat & "-" & xMotivo) & "', "
                        vComando = vComando & "   VersaoXML     = NULL "
                        vComando = vComando & "WHERE "
                        vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                        gSubExecutaSQL(gDbSys, vComando, True)
                        gDbSys.Close()
                        gFunTransmiteNFE = False
                        vMsgErro = cStat & "-" & xMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If
                Catch exp As Exception
                    vComando = ""
                    vComando = vComando & "UPDATE "
                    vComando = vComando & "   StMovNotaVda "
                    vComando = vComando & "SET "
                    vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                    vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa("Envio Lote : " & exp.Message) & "', "
                    vComando = vComando & "   VersaoXML     = NULL "
                    vComando = vComando & "WHERE "
                    vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vComando, True)
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Envio Lote : " & exp.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End Try
            Else
                ' Polling an existing receipt only: the stored version must match the configured
                ' one (for example "3.10" stored with "4.00" configured stops here). The
                ' certificate is loaded only for the query.
                mdr.Close()
                If mnVersao <> vVersaoXML Then
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Atenção, Nota fiscal eletrônica emitida na versão " & vVersaoXML & " não poderá ser processada na versão " & mnVersao & " "
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If

                Dim AsDig As New AssinaXML.AssinaturaDigital
                Dim certificado As New AssinaXML.Certificado
                Dim sNumSerieCertificado As String = ""
                sNumSerieCertificado = gFunPegaRegistro("cert", "", gnSeqEmp)
                cert = certificado.BuscaNroSerie(sNumSerieCertificado, msgResult)
                If msgResult <> "" Then
                    Call gFunGravaRegistro("cert", "", gnSeqEmp)
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Erro na assinatura eletronica: " & msgResult
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            End If

            'Recebimento de Recibo
            mSubPausa(2)
            xContador = 0

            ' The receipt query file is named after the receipt number. It holds tpAmb and nRec
            ' under consReciNFe, with the namespace written as an attribute.
            vArquivoRec = vnRec & "-pro-rec.xml"
            w1 = New XmlTextWriter(vPath & "\Temporario\" & vArquivoRec, System.Text.Encoding.UTF8)
            w1.WriteStartDocument()
            w1.Formatting = System.Xml.Formatting.None
            w1.Indentation = 0

            w1.WriteStartElement("consReciNFe")
            w1.WriteAttributeString("xmlns", "http://www.portalfiscal.inf.br/nfe")
            w1.WriteAttributeString("versao", mnVersao)

            w1.WriteStartElement("tpAmb")
            w1.WriteString(mnTipAmb)
            w1.WriteEndElement()

            w1.WriteStartElement("nRec")
            w1.WriteString(vnRec)
            w1.WriteEndElement()

            w1.WriteEndElement()
            w1.Flush()
            w1.Close()

            If mnVersao = "4.00" Then
                vSchema = "schemas\v4.00\consReciNFe_v4.00.xsd"
            ElseIf mnVersao = "3.10" Then
                vSchema = "schemas\v3.10\consReciNFe_v3.10.xsd"
            Else
                vSchema = "schemas\v2.00\consReciNFe_v2.00.xsd"
            End If
            ' The query file is checked against the consReciNFe schema of the version before any
            ' call.
            If mFunValidaXML(vPath & "\Temporario\" & vArquivoRec, vPathApl & "\" & vSchema) = False Then
                gDbSys.Close()
                gFunTransmiteNFE = False
                vMsgErro = "Erro na validação do XML (" & vSchema & "): " & msErroStrCen
                Exit Function
            End If

            bcabec = mFunCriaCabecalho("1.02", "1.10")

            file = System.IO.File.OpenText(vPath & "\Temporario\" & vArquivoRec)
            bcorpo = file.ReadToEnd()
            file.Close()

            ' Up to five queries are made. Status 105, or 104 with a 301 protocol, leaves the loop
            ' running; every other result leaves the function or the loop.
            Do While (xContador <= 5)

                ' The query file and the service client are rebuilt on each attempt. As with
                ' sending, 4.00 chooses the class by contingency type and mnUF, and 3.10 by the
                ' emitter's state.
                Dim xmlDoc As XmlDocument = New XmlDocument()
                xmlDoc.Load(vPath & "\Temporario\" & vArquivoRec)
                Dim xMotivo As String
                Dim cStat As String
                Dim nfeRetinfProtResultMsg As String
                Dim retorno As Object
                If mnVersao = "4.00" Then
                    If vtpEmis = "6" Then
                        retorno = New NFeRetAutorizacao4_SVAN2
                    ElseIf vtpEmis = "7" Then
                        retorno = New NFeRetAutorizacao4_SVRS
                    ElseIf mnUF = "SVAN" Then
                        retorno = New NFeRetAutorizacao4_SVAN2
                    ElseIf mnUF = "SVRS" Then
                        retorno = New NFeRetAutorizacao4_SVRS
                    Else
                        retorno = New NFeRetAutorizacao4
                    End If
                ElseIf mnVersao = "3.10" Then
                    If vEstEmp = "PR" Then
                        retorno = New NfeRetAutorizacao3
                    Else
                        retorno = New NfeRetAutorizacao
                    End If
                Else
                    retorno = New NfeRetRecepcao2
                End If

                retorno.ClientCertificates.Add(cert)

                Dim nfeRetResult As Object
                If mnVersao = "3.10" Then
                    Dim nfeCabecMsgX As New nfeCabecMsg
                    nfeCabecMsgX.cUF = vCodIBGE
                    nfeCabecMsgX.versaoDados = mnVersao
                    retorno.nfeCabecMsgValue = nfeCabecMsgX
                End If
                nfeRetResult = New Object

                Try
                    Dim resultX As Object = New Object
                    If mnVersao = "4.00" Then
                        resultX = retorno.nfeRetAutorizacaoLote(xmlDoc.DocumentElement)
                    ElseIf mnVersao = "3.10" Then
                        If vEstEmp = "PR" Then
                            resultX = retorno.nfeRetAutorizacao(xmlDoc.DocumentElement)
                        Else
                            resultX = retorno.nfeRetAutorizacaoLote(xmlDoc.DocumentElement)
                        End If
                    Else
                        resultX = retorno.nfeRetRecepcao2(xmlDoc.DocumentElement)
                    End If

                    cStat = resultX.GetElementsByTagName("cStat").Item(0).InnerText
                    xMotivo = resultX.GetElementsByTagName("xMotivo").Item(0).InnerText

                    ' With 104 the lot was processed. The second cStat and xMotivo (index 1) are
                    ' those of the note's protocol, and the first ones are the lot's.
                    If cStat = "104" Then
                        nfeRetinfProtResultMsg = resultX.InnerXml
                        cStat = resultX.GetElementsByTagName("cStat").Item(1).InnerText
                        xMotivo = resultX.GetElementsByTagName("xMotivo").Item(1).InnerText
                        ' Authorization clears the stored contingency texts only after normal
                        ' emission; in contingency they stay saved.
                        If cStat = "100" Then
                            If Not (vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7") Then
                                Call gFunGravaRegistro("cont_xJust", "", 1)
                                Call gFunGravaRegistro("cont_dhCont", "", 1)
                            End If

                            vnProt = resultX.GetElementsByTagName("nProt").Item(0).InnerText
                            Dim digVal As String = resultX.GetElementsByTagName("digVal").Item(0).InnerText
                            Dim dhRecbto As String = resultX.GetElementsByTagName("dhRecbto").Item(0).InnerText

                            ' Status 99 is written unconditionally, even over 7, together with the
                            ' digest, the receipt time, the protocol number and the motive. The
                            ' contingency fields are filled in contingency and set to NULL
                            ' otherwise.
                            vComando = ""
                            vComando = vComando & "UPDATE "
                            vComando = vComando & "   StMovNotaVda "
                            vComando = vComando & "SET "
                            vComando = vComando & "   StatusNFE     = 99, "
                            vComando = vComando & "   DigVal        = '" & gFunTrataAspa(digVal) & "', "
                            vComando = vComando & "   dhRecbto       = '" & Format(DateValue(dhRecbto), "yyyyMMdd") & " " & Format(TimeValue(dhRecbto), "HH:mm:ss") & "', "
                            vComando = vComando & "   vnProt        = '" & gFunTrataAspa(vnProt) & "', "
                            vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa(cStat & "-" & xMotivo) & "', "
                            If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
                                vComando = vComando & "  ContxJust  = '" & gFunTrataAspa(vTexto_xJust) & "' , "
                                vComando = vComando & "  ContdhCont = '" & gFunTrataAspa(vTexto_dhCont) & "' "
                            Else
                                vComando = vComando & " ContxJust  = NULL , "
                                vComando = vComando & " ContdhCont = NULL "
                            End If
                            vComando = vComando & "WHERE "
                            vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                            gSubExecutaSQL(gDbSys, vComando, True)

                            ' The signed NFe from Gerados is read so it can be wrapped with the
                            ' protocol into nfeProc.
                            file = System.IO.File.OpenText(vPath & "\Gerados\" & vArquivo)
                            Dim vNFe As String = file.ReadToEnd()
                            file.Close()

                            'Vamos pegar apenas o Protocolo
                            Dim IDProt As String = ""
                            ' When gFunPegaXML returns the element with its tags, dropping the
                            ' first seven characters and everything up to the first ">" removes
                            ' the opening infProt tag with its attributes. Dropping the last ten
                            ' characters removes "</infProt>", which leaves only the protocol's
                            ' inner content.
                            nfeRetinfProtResultMsg = gFunPegaXML(nfeRetinfProtResultMsg, "infProt")
                            nfeRetinfProtResultMsg = Mid(nfeRetinfProtResultMsg, 8)
                            nfeRetinfProtResultMsg = Mid(nfeRetinfProtResultMsg, InStr(nfeRetinfProtResultMsg, ">", CompareMethod.Text) + 1)
                            nfeRetinfProtResultMsg = Mid(nfeRetinfProtResultMsg, 1, Len(nfeRetinfProtResultMsg) - 10)

                            ' The same trimming drops "<nProt>" (7 characters) and "</nProt>" (8
                            ' characters). For example, protocol 123 gives the Id "ID123".
                            IDProt = gFunPegaXML(nfeRetinfProtResultMsg, "nProt")
                            IDProt = Mid(IDProt, 8)
                            IDProt = Mid(IDProt, 1, Len(IDProt) - 8)
                            IDProt = "ID" & IDProt

                            Dim w2 As StreamWriter
                            w2 = System.IO.File.CreateText(vPath & "\Autorizados\" & vArquivo)
                            w2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            w2.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")
                            w2.Write(vNFe)
                            w2.Write("<protNFe versao=""" & mnVersao & """>")
                            w2.Write("<infProt Id=""" & IDProt & """>")
                            w2.Write(nfeRetinfProtResultMsg)
                            w2.Write("</infProt>")
                            w2.Write("</protNFe>")
                            w2.Write("</nfeProc>")
                            w2.Close()

                            If mnVersao = "4.00" Then
                                vSchema = "schemas\v4.00\procNFe_v4.00.xsd"
                            ElseIf mnVersao = "3.10" Then
                                vSchema = "schemas\v3.10\procNFe_v3.10.xsd"
                            Else
                                vSchema = "schemas\v2.00\procNFe_v2.00.xsd"
                            End If
                            ' A schema failure of the final nfeProc is only shown in a dialog; the
                            ' authorized status is already saved. On success mSubGravaXMLAut
                            ' stores the file for the note.
                            If mFunValidaXML(vPath & "\Autorizados\" & vArquivo, vPathApl & "\" & vSchema) = False Then
                                MsgBox("Erro na validação do XML (" & vSchema & "): " & msErroStrCen)
                            Else
                                Call mSubGravaXMLAut(vSeqReg, vPath & "\Autorizados\" & vArquivo)
                            End If

                            ' After authorization the license service is called with flag 1 over
                            ' TLS 1.2, and its answer is not checked.
                            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                            Dim objWEBService As validaempresa
                            objWEBService = New validaempresa
                            objWEBService.verificaCNPJ4(vCGCEmp, vRazSocEmp, vNumTelEmp, vEMailNFe, vVerPro, 1)
                            Exit Do
                        End If

                        ' Status 302 also saves an nfeProc with the protocol and returns False
                        ' with the code and text. The status columns are not updated on this path,
                        ' and the schema is the 4.00 one or else the 3.10 one.
                        If cStat = "302" Then
                            nfeRetinfProtResultMsg = resultX.InnerXml
                            Dim digVal As String = resultX.GetElementsByTagName("digVal").Item(0).InnerText
                            Dim dhRecbto As String = resultX.GetElementsByTagName("dhRecbto").Item(0).InnerText

                            file = System.IO.File.OpenText(vPath & "\Gerados\" & vArquivo)
                            Dim vNFe As String = file.ReadToEnd()
                            file.Close()

                            Dim vnProt2 As String = ""
                            nfeRetinfProtResultMsg = gFunPegaXML(nfeRetinfProtResultMsg, "infProt")
                            nfeRetinfProtResultMsg = Mid(nfeRetinfProtResultMsg, 8)
                            nfeRetinfProtResultMsg = Mid(nfeRetinfProtResultMsg, InStr(nfeRetinfProtResultMsg, ">", CompareMethod.Text) + 1)
                            nfeRetinfProtResultMsg = Mid(nfeRetinfProtResultMsg, 1, Len(nfeRetinfProtResultMsg) - 10)

                            vnProt2 = gFunPegaXML(nfeRetinfProtResultMsg, "nProt")
                            vnProt2 = Mid(vnProt2, 8)
                            vnProt2 = Mid(vnProt2, 1, Len(vnProt2) - 8)
                            vnProt2 = "ID" & vnProt2

                            Dim w2 As StreamWriter
                            w2 = System.IO.File.CreateText(vPath & "\Autorizados\" & vArquivo)
                            w2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            w2.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")
                            w2.Write(vNFe)
                            w2.Write("<protNFe versao=""" & mnVersao & """>")
                            w2.Write("<infProt Id=""" & vnProt2 & """>")
                            w2.Write(nfeRetinfProtResultMsg)
                            w2.Write("</infProt>")
                            w2.Write("</protNFe>")
                            w2.Write("</nfeProc>")
                            w2.Close()

                            If mnVersao = "4.00" Then
                                vSchema = "schemas\v4.00\procNFe_v4.00.xsd"
                            Else
                                vSchema = "schemas\v3.10\procNFe_v3.10.xsd"
                            End If

                            If mFunValidaXML(vPath & "\Autorizados\" & vArquivo, vPathApl & "\" & vSchema) = False Then
                                MsgBox("Erro na validação do XML (" & vSchema & "): " & msErroStrCen)
                            Else
                                Call mSubGravaXMLAut(vSeqReg, vPath & "\Autorizados\" & vArquivo)
                            End If

                            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                            Dim objWEBService As validaempresa
                            objWEBService = New validaempresa
                            objWEBService.verificaCNPJ4(vCGCEmp, vRazSocEmp, vNumTelEmp, vEMailNFe, vVerPro, 1)

                            gFunTransmiteNFE = False
                            vMsgErro = cStat & "-" & xMotivo
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If

                        If cStat = "301" Then
                            'Bug da Receita - Deixar lá para salvar apenas o XML e depois fazer no PP
                        Else
                            ' Other protocol results store status 5 and clear nRec, dtaRec, tMed
                            ' and idLote, so the next call generates and sends the note again.
                            ' Codes 280 to 290 also blank the saved certificate serial so a new
                            ' certificate is looked up.
                            vComando = ""
                            vComando = vComando & "UPDATE "
                            vComando = vComando & "   StMovNotaVda "
                            vComando = vComando & "SET "
                            vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                            vComando = vComando & "   MotivoNFe = '" & gFunTrataAspa(cStat & "-" & xMotivo) & "', "
                            vComando = vComando & "   nRec      = NULL, "
                            vComando = vComando & "   dtaRec    = NULL, "
                            vComando = vComando & "   tMed      = NULL, "
                            vComando = vComando & "   idLote    = NULL "
                            vComando = vComando & "WHERE "
                            vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                            If gSubExecutaSQL(gDbSys, vComando, True) = False Then
                                gDbSys.Close()
                                gFunTransmiteNFE = False
                                vMsgErro = "Erro ao gravar o Recibo"
                                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                                Exit Function
                            End If
                            If Val(cStat) >= 280 And Val(cStat) <= 290 Then
                                Call gFunGravaRegistro("cert", "", gnSeqEmp)
                            End If
                            gDbSys.Close()
                            gFunTransmiteNFE = False
                            vMsgErro = cStat & "-" & xMotivo
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If
                    ElseIf cStat <> "105" Then
                        vComando = ""
                        vComando = vComando & "UPDATE "
                        vComando = vComando & "   StMovNotaVda "
                        vComando = vComando & "SET "
                        vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                        vComando = vComando & "   MotivoNFe = '" & gFunTrataAspa(cStat & "-" & xMotivo) & "', "
                        vComando = vComando & "   nRec   = NULL, "
                        vComando = vComando & "   dtaRec = NULL, "
                        vComando = vComando & "   tMed   = NULL, "
                        vComando = vComando & "   idLote = NULL "
                        vComando = vComando & "WHERE "
                        vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                        If gSubExecutaSQL(gDbSys, vComando, True) = False Then
                            gDbSys.Close()
                            gFunTransmiteNFE = False
                            vMsgErro = "Erro ao gravar o Recibo"
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If
                        gDbSys.Close()
                        gFunTransmiteNFE = False
                        vMsgErro = cStat & "-" & xMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If
                Catch exp As Exception
                    vComando = ""
                    vComando = vComando & "UPDATE "
                    vComando = vComando & "   StMovNotaVda "
                    vComando = vComando & "SET "
                    vComando = vComando & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                    vComando = vComando & "   MotivoNFe     = '" & gFunTrataAspa("Envio Retorno : " & exp.Message) & "' "
                    vComando = vComando & "WHERE "
                    vComando = vComando & "   SeqReg = " & Trim(vSeqReg) & " "
                    gSubExecutaSQL(gDbSys, vComando, True)
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Envio Retorno : " & exp.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End Try
                ' The counter runs 1 to 5, so the fifth unsuccessful query ends the function with
                ' the last status in the message.
                xContador = xContador + 1
                If xContador >= 5 Then
                    gDbSys.Close()
                    gFunTransmiteNFE = False
                    vMsgErro = "Esgotado a quantidade de tentativas, tente novamente mais tarde" & vbNewLine
                    vMsgErro = vMsgErro & "Ult Status: " & cStat & "-" & xMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
                mSubPausa(2)
            Loop
            ' The DANFE is printed after the connection closes. It receives the caller's login and
            ' vSeqEmp, not the store code.
            gDbSys.Close()
            Call gSubPrintDanfe(vServer, vDataBase, vLogin, vSenha, vSeqReg, False, vSeqEmp, 0)
            gFunTransmiteNFE = True
        End If
    End Function

End Class
