Option Compare Text

Imports System.IO
Imports System.Xml

Partial Public Class modEnvia

    'NF-e - MODELO 65
    Function gFunTransmiteNFCe(ByVal vServer As String, _
                              ByVal vDataBase As String, _
                              ByVal vLogin As String, _
                              ByVal vSenha As String, _
                              ByVal vSeqRegPed As Integer, _
                              ByVal vVerPro As String, _
                              ByVal vtpEmis As String, _
                              ByRef vMsgErro As String, _
                              ByVal vFlaGeraXML As Boolean, _
                              Optional ByVal vSeqEmp As Integer = 1, _
                              Optional vSeqEmp_loja As Integer = 0, _
                              Optional ByVal vFlaCompleto As Boolean = False) As Boolean

        '
        ' vFlaGeraXML -> não utilizado
        '

        gnSeqEmp = vSeqEmp

        ' Contingency justification and contingency timestamp. They are filled only when vtpEmis
        ' is 3, 6 or 7, are kept in the registry between runs so the next InputBox starts with the
        ' last text, and end up both in the ide block (xJust, dhCont) and in the ContxJust and
        ' ContdhCont columns once the invoice is authorized.
        Dim vcont_xJust As String = ""
        Dim vcont_dhCont As String = ""

        ' vtpEmis 2, 4 and 5 are refused before anything else is read or opened. A value of 1
        ' selects the normal reception entries and 3, 6 or 7 the contingency entries; any other
        ' value leaves both URL fields with whatever they already held.
        If vtpEmis = "2" Or vtpEmis = "4" Or vtpEmis = "5" Then
            gFunTransmiteNFCe = False
            vMsgErro = "Tipo de Emissão inválida"
            ' gFunMsgErro receives mnTipAmb here, but mnTipAmb is only loaded from the registry
            ' further down, so at this point it still holds the value the shared field already
            ' had.
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        ElseIf vtpEmis = "1" Then
            ' The second argument is the fallback handed to gFunPegaRegistro for the key in the
            ' first argument; these reception URL fields are filled for company 1 regardless of
            ' vSeqEmp.
            gURL_NfeRecepcao = gFunPegaRegistro("NFCeRecepcao", "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRecepcao2.asmx", 1)
            gURL_NfeRetRecepcao = gFunPegaRegistro("NFCeRetRecepcao", "https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRetRecepcao2.asmx", 1)
        ElseIf vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
            ' Contingency keys carry the _SCAN suffix so they can be configured separately from
            ' the normal reception entries in the same registry area.
            gURL_NfeRecepcao = gFunPegaRegistro("NFCeRecepcao_SCAN", "https://hom.nfe.fazenda.gov.br/SCAN/NfeRecepcao2/NfeRecepcao2.asmx", 1)
            gURL_NfeRetRecepcao = gFunPegaRegistro("NFCeRetRecepcao_SCAN", "https://hom.nfe.fazenda.gov.br/SCAN/NfeRetRecepcao2/NfeRetRecepcao2.asmx", 1)
        End If
        ' The QR code query URL becomes the prefix of the qrCode text, and the NFC-e query URL is
        ' written into urlChave inside infNFeSupl of both the Gerados file and the lot.
        gURL_ConsultaQRCode = gFunPegaRegistro("NFCeConsultaQRCode", "https://www.homologacao.nfce.fazenda.sp.gov.br/NFCeConsultaPublica/Paginas/ConsultaQRCode.aspx", 1)
        gURL_ConsultaNFCe = gFunPegaRegistro("NFCeConsultaNFCe", "https://homologacao.nfe.fazenda.sp.gov.br/ConsultaNFe/consulta/publica/ConsultarNFe.aspx", 1)
        ' gcIdToken is later passed through Val and Trim before entering the QR parameter, so
        ' leading zeros disappear: a stored "000001" goes into the QR text as "1".
        gcIdToken = gFunPegaRegistro("IdToken", "000001", 1)
        ' gCSC never appears in the QR text itself; it is appended to the parameter string only as
        ' input to EncriptSha1, and the resulting hash is what goes into the URL.
        gCSC = gFunPegaRegistro("CSC", "00000000-0000-0000-0000-000000000000", 1)
        ' mnTipAmb "2" triggers the confirmation box below, replaces the customer name and the
        ' first item description with fixed homologation text, and is written into tpAmb, the QR
        ' parameters and the consReciNFe request.
        mnTipAmb = gFunPegaRegistro("NFCeTipAmb", "2", 1)
        ' mnVersao is written to the infNFe, nfeProc, protNFe and consReciNFe versao attributes
        ' and to the VersaoXML column; the enviNFe header and the schema paths use the literal
        ' 4.00 instead of this value.
        mnVersao = gFunPegaRegistro("NFCeVersao", "4.00", 1)
        ' mnUF is not the emitter's state: it only chooses which return-service class the polling
        ' loop creates ("SVAN", "SVRS" or the default), while mCodUF, read from SysEmpresa,
        ' chooses the authorization class.
        mnUF = gFunPegaRegistro("NFCeUF", "", 1)

        ' The emission is interactive: answering anything but Yes returns False before any
        ' database or file work, so nothing is numbered for an order that the user declines to
        ' send in homologation.
        If mnTipAmb = "2" Then
            If MsgBox("Emissão em ambiente de Homologação, somente para testes, caso quiser emitir em ambiente de produção entre na opção Parametro de NFe e mude para ambiente de produção, deseja continuar ?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                gFunTransmiteNFCe = False
                vMsgErro = "Cancelado pelo usuário"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
        End If

        ' ServicePointManager.SecurityProtocol is process-wide, so this setting affects every
        ' later HTTPS call in the application, not only the fiscal web services used here.
        System.Net.ServicePointManager.SecurityProtocol = _
     System.Net.SecurityProtocolType.Tls12

        ' The schema files are resolved relative to the executable's folder, for example mpathProg
        ' & "\schemas\v4.00\enviNFe_v4.00.xsd", so that folder must ship with the program.
        Dim mpathProg As String = My.Application.Info.DirectoryPath
        ' The work folder is read per company (gnSeqEmp), unlike the web-service settings above
        ' which always use key set 1.
        Dim mpathCertif As String = gFunPegaRegistro("NFCe_Path", "C:\LansavanNFCe", gnSeqEmp)

        '
        ' Verifica a existencia dos diretorios
        '
        If System.IO.Directory.Exists(mpathCertif) = False Then
            ' CreateDirectory also creates any missing parent folders; the three subfolder checks
            ' that follow must run before the XmlWriter and StreamWriter calls, which would
            ' otherwise fail on a missing path.
            My.Computer.FileSystem.CreateDirectory(mpathCertif)
        End If
        If System.IO.Directory.Exists(mpathCertif & "\Gerados") = False Then
            My.Computer.FileSystem.CreateDirectory(mpathCertif & "\Gerados")
        End If
        If System.IO.Directory.Exists(mpathCertif & "\Autorizados") = False Then
            My.Computer.FileSystem.CreateDirectory(mpathCertif & "\Autorizados")
        End If
        If System.IO.Directory.Exists(mpathCertif & "\Temporario") = False Then
            My.Computer.FileSystem.CreateDirectory(mpathCertif & "\Temporario")
        End If

        '
        ' Pega os parametros da NFE
        '
        Dim mDynacase As SqlClient.SqlDataReader = Nothing
        ' mSqlStr is rebuilt from empty before every query and update below; each block must reset
        ' it because the text is assembled by repeated concatenation.
        Dim mSqlStr As String = ""
        Dim mCodLoj As Integer = 0
        Dim mCodMun As String = ""
        Dim mCodUF As String = ""
        Dim mCnpjCpfFil As String = ""
        Dim mNomFil As String = ""
        Dim mNomEmpFil As String = ""
        Dim mEndFil As String = ""
        Dim mEndNumFil As String = ""
        Dim mEndCplFil As String = ""
        Dim mEndBaiFil As String = ""
        Dim mCodMunCarro As String = ""
        Dim mEndCidFil As String = ""
        Dim mEndCepFil As String = ""
        Dim mNumTelFil As String = ""
        Dim mNroInsFil As String = ""
        ' When this flag is 1 and PIS, COFINS and ICMS rates are all positive for an item, the
        ' ICMS amount is subtracted from that item's PIS/COFINS base inside the item loop.
        Dim mFlaIsentoICMS_PisCofins As Integer = 0
        ' CodCRT from SysEmpresa, defaulting to 3 when the column is null; value 1 turns on
        ' mnFlaSN and lets FlaCreSN decide mnFlaCreSN, any other value turns both off.
        Dim mCodCRT As Integer = 0

        ' PIS and COFINS rates use -1 inside the item loop to mean "no value found", so the
        ' precedence classification, then nature of operation, then company can be decided by
        ' comparing against -1.
        Dim mAliPIS As Decimal = 0
        Dim mAliCOFINS As Decimal = 0
        Dim mAliPIS_ClaFis As Decimal = 0
        Dim mAliCOFINS_ClaFis As Decimal = 0
        ' Approximate-tax sums across all items; they feed the total vTotTrib element and the
        ' "Trib aprox" text in infCpl, and the text is added only when the federal sum is above
        ' zero.
        Dim vVlrTotTribItem_Federal As Decimal = 0
        Dim vVlrTotTribItem_Estadual As Decimal = 0
        Dim mIBPT_chave As String
        Dim mIBPT_versao As String
        Dim mValorProd As Decimal = 0
        Dim mValorItemDesc As Decimal = 0
        Dim mValorFreteTotal As Decimal = 0
        Dim mValorSeguro As Decimal = 0
        Dim mValorOutro As Decimal = 0
        Dim mValorNota As Decimal = 0
        Dim vTotalNota As Decimal = 0
        Dim mValorCupDev As Decimal = 0
        Dim mAliICMS As Decimal = 0
        Dim mAliICMSCreSN As Decimal = 0
        Dim mbaseIcmsSoma As Decimal = 0
        Dim mICMSSoma As Decimal = 0
        Dim mBaseICMS_ST As Decimal = 0
        Dim mValorICMS_ST As Decimal = 0

        Dim mQRCode As String = ""
        ' Written as tpImp in the ide block; no path in this function changes it.
        Dim mTipImp As String = "4"
        Dim mCodLoteI As String = ""
        Dim mTempoMedio As Integer = 0
        Dim mNumRecibo As String = ""
        Dim mVersaoXML As String = ""
        Dim mCodDocStr As String = ""
        Dim mProtNfe As String
        Dim mImpCst As Boolean = False
        ' Holds the model code 65; it is written to the mod element, inserted into the access key
        ' and stored in CodModNF. The separate <indFinal> element is written with a literal "1",
        ' not with this variable.
        Dim indFinal As String = "65"
        Dim mArquivoXML As String = ""
        Dim mArquivoLote As String = ""
        Dim mArquivoRec As String = ""
        Dim r As StreamReader
        Dim xmlStr As String
        ' Replaced by the certificate returned from BuscaNroSerie; the same object signs the XML
        ' and is attached as client certificate to each web-service instance.
        Dim x509 As New System.Security.Cryptography.X509Certificates.X509Certificate2
        ' After BuscaNroSerie the code treats any non-empty value here as a failure text: it is
        ' stored in MotivoNFe and shown in vMsgErro, and the saved certificate name is cleared.
        Dim xSerialNumber As String = ""            'Serial number do Certificado
        Dim xPath_Schemas As String = ""

        '
        ' Pega o email para enviar o XML
        '
        Dim mEmailFrom As String = gFunPegaRegistro("EMAIL_FROM", "", gnSeqEmp)

        ' No XML declaration is written, so the text read back for signing starts at the NFe
        ' element; the declaration is added by hand only to the lot and nfeProc files.
        Dim cfgXML As New XmlWriterSettings()
        cfgXML.Encoding = System.Text.Encoding.UTF8
        cfgXML.Indent = True
        cfgXML.IndentChars = "  "
        cfgXML.OmitXmlDeclaration = True

        ' These shared fields must be set before gSubAbreDatabase, because every later query in
        ' this function uses gDbSys or gConnectSys built from them.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        Call gSubAbreDatabase()

        ' First check: lists items of the order that have quantity above zero, are not locked
        ' (FlaCompLock 0) and lack a fiscal classification; such items could not get NCM, CFOP or
        ' tax data.
        mSqlStr = ""
        mSqlStr = mSqlStr & "SELECT  "
        mSqlStr = mSqlStr & "   PRO.Descricao "
        mSqlStr = mSqlStr & "FROM  "
        mSqlStr = mSqlStr & "   StMovPedVenda PED "
        mSqlStr = mSqlStr & "   LEFT JOIN StMovItemPed ITE "
        mSqlStr = mSqlStr & "      ON ITE.TipMov = 'VEND' AND "
        mSqlStr = mSqlStr & "         ITE.SeqEmp = PED.SeqEmp AND "
        mSqlStr = mSqlStr & "         ITE.CodLoj = PED.CodLoj AND "
        mSqlStr = mSqlStr & "         ITE.CodMov = PED.CodMov "
        mSqlStr = mSqlStr & "   LEFT JOIN StCadPro PRO "
        mSqlStr = mSqlStr & "      ON PRO.CodPrd = ITE.CodMat  "
        mSqlStr = mSqlStr & "   LEFT JOIN SysClasFiscal CLA "
        mSqlStr = mSqlStr & "      ON CLA.CodClas = PRO.ClasFis "
        mSqlStr = mSqlStr & " WHERE  "
        mSqlStr = mSqlStr & "   COALESCE(PRO.ClasFis,'') = '' AND "
        mSqlStr = mSqlStr & "   ITE.QTDE > 0 AND "
        mSqlStr = mSqlStr & "   COALESCE(ITE.FlaCompLock,0) = 0 AND "
        ' Trim(Val(vSeqRegPed)) turns the integer into text without the leading space that Str
        ' adds, e.g. 42 becomes "42" here while Str(42) elsewhere gives " 42"; SQL accepts both.
        mSqlStr = mSqlStr & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " "

        ' vMsgErro is emptied first so that any text after the loop means at least one
        ' unclassified item; each one adds "Item:<description> - sem Clas.Fiscal" followed by an
        ' encoded line break. If the query cannot be opened the check is skipped and processing
        ' continues.
        If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) Then
            vMsgErro = ""
            Do Until mDynacase.Read = False
                vMsgErro = vMsgErro + "Item:" + gFunMostra(mDynacase, "Descricao", "") + " - sem Clas.Fiscal &#13;&#10;"
            Loop
            mDynacase.Close()
            ' This exit returns the raw list without gFunMsgErro, so the caller sees one line per
            ' blocked product.
            If vMsgErro <> "" Then
                gDbSys.Close()
                gFunTransmiteNFCe = False
                Exit Function
            End If
        End If
        '
        ' Pegar a quantidade de registro a ser transmitida
        '
        Dim mQtdeReg As Integer = 0

        ' Counts the items that will become det elements, with the same filters the item query
        ' uses later; a zero here means the invoice would have no products.
        mSqlStr = ""
        mSqlStr = mSqlStr & "SELECT  "
        mSqlStr = mSqlStr & "    COUNT(*) AS Qtde "
        mSqlStr = mSqlStr & " FROM  "
        mSqlStr = mSqlStr & "   StMovPedVenda PED "
        mSqlStr = mSqlStr & "   LEFT JOIN StMovItemPed ITE "
        mSqlStr = mSqlStr & "      ON ITE.TipMov = 'VEND' AND "
        mSqlStr = mSqlStr & "         ITE.SeqEmp = PED.SeqEmp AND "
        mSqlStr = mSqlStr & "         ITE.CodLoj = PED.CodLoj AND "
        mSqlStr = mSqlStr & "         ITE.CodMov = PED.CodMov "
        mSqlStr = mSqlStr & "   LEFT JOIN StCadPro PRO "
        mSqlStr = mSqlStr & "      ON PRO.CodPrd = ITE.CodMat  "
        mSqlStr = mSqlStr & "   LEFT JOIN SysClasFiscal CLA "
        mSqlStr = mSqlStr & "      ON CLA.CodClas = PRO.ClasFis "
        mSqlStr = mSqlStr & " WHERE  "
        mSqlStr = mSqlStr & "   COALESCE(PRO.ClasFis,'') <> '' AND "
        mSqlStr = mSqlStr & "   ITE.QTDE > 0 AND "
        mSqlStr = mSqlStr & "   COALESCE(ITE.FlaCompLock,0) = 0 AND "
        mSqlStr = mSqlStr & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " "

        If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) Then
            If mDynacase.Read Then
                mQtdeReg = gFunMostra(mDynacase, "Qtde", 0)
            End If
            mDynacase.Close()
        End If

        ' Returns before any number is assigned, so an order with no billable items never consumes
        ' a fiscal number.
        If mQtdeReg = 0 Then
            vMsgErro = "Não há itens para ser transmitida"
            gDbSys.Close()
            gFunTransmiteNFCe = False
            Exit Function
        End If

        ' Second connection for work done while a reader on gDbSys is still open: the CFOP lookup
        ' and the item UPDATE inside the item loop run on it while mDynacase keeps gDbSys busy.
        Dim mFunDbSys As New SqlClient.SqlConnection

        Try
            ' If this connection fails the method closes gDbSys and returns with the return
            ' value left at False.
            mFunDbSys = New SqlClient.SqlConnection(gConnectSys)
            mFunDbSys.Open()
        Catch errConn As Exception
            vMsgErro = errConn.Message
            gDbSys.Close()
            Exit Function
        End Try

        ' An order that already has a protocol is treated as finished: the function reprints it
        ' (unless vFlaCompleto) and returns True without building or sending anything.
        mSqlStr = ""
        mSqlStr = mSqlStr & "SELECT "
        mSqlStr = mSqlStr & "   A.vnProt "
        mSqlStr = mSqlStr & "FROM "
        mSqlStr = mSqlStr & "   StMovPedVenda A "
        mSqlStr = mSqlStr & "WHERE "
        mSqlStr = mSqlStr & "   A.SeqReg = " & Str(vSeqRegPed) & " "
        If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) Then
            If mDynacase.Read Then
                If gFunMostra(mDynacase, "vnProt", "") <> "" Then
                    mDynacase.Close()
                    mFunDbSys.Close()
                    gDbSys.Close()
                    gFunTransmiteNFCe = True
                    ' vFlaCompleto True suppresses printing here and after authorization; the same
                    ' flag also switches the payment block from one cash line to the detailed
                    ' receipt lookup.
                    If vFlaCompleto = False Then
                        gFunImprimeNFCe(vSeqRegPed, vLogin, vSenha, vMsgErro)
                    End If
                    Exit Function
                End If
            End If
            mDynacase.Close()
        End If

        ' Contingency data is asked before numbering, so a user who cancels the justification
        ' leaves the order without a fiscal number.
        If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then

            vcont_xJust = gFunPegaRegistro("cont_xJust", "", 1)
            vcont_dhCont = gFunPegaRegistro("cont_dhCont", "", 1)

            ' InputBox returns an empty string on Cancel, which the next check treats exactly like
            ' an empty justification.
            vcont_xJust = InputBox("Coloque a justificatida da contigência (min 15 caracteres)", "Justificativa", vcont_xJust)

            ' Closing mDynacase again is harmless here; the reader was already closed after the
            ' protocol query.
            If vcont_xJust = "" Then
                mDynacase.Close()
                mFunDbSys.Close()
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Deve-se colocar a justificativa em contigência"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            ' Length is checked on the untrimmed text: 15 characters is the minimum and 256 the
            ' maximum, so a justification of exactly 256 characters passes.
            If Len(vcont_xJust) < 15 Then
                mDynacase.Close()
                mFunDbSys.Close()
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Deve-se ter no mínimo 15 caracteres"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            If Len(vcont_xJust) > 256 Then
                mDynacase.Close()
                mFunDbSys.Close()
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Deve-se ter no máximo 256 caracteres"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If

            ' A saved dhCont is reused, so every contingency invoice issued before the next normal
            ' authorization carries the same contingency start time; only when none is saved is
            ' the SQL Server clock read.
            If vcont_dhCont = "" Then
                mSqlStr = "SELECT GETDATE() AS DtaCont "
                If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) Then
                    If mDynacase.Read Then
                        ' The pattern yields date, the literal T, time and the UTC offset such as
                        ' -03:00, matching the dhEmi format written in the ide block.
                        vcont_dhCont = Format(gFunMostra(mDynacase, "DtaCont", ""), "yyyy-MM-ddTHH:mm:sszzz")
                        mDynacase.Close()
                    Else
                        mDynacase.Close()
                        mFunDbSys.Close()
                        gDbSys.Close()
                        gFunTransmiteNFCe = False
                        vMsgErro = "Erro ao pegar a data de contigência"
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If
                Else
                    mFunDbSys.Close()
                    gDbSys.Close()
                    gFunTransmiteNFCe = False
                    vMsgErro = "Erro ao pegar a data de contigência"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
            End If

            ' Both values are saved under key set 1, so they are shared by all companies; they are
            ' cleared only when an invoice issued with a normal tpEmis is authorized.
            gFunGravaRegistro("cont_xJust", vcont_xJust, 1)
            gFunGravaRegistro("cont_dhCont", vcont_dhCont, 1)

        End If
        '
        ' Pega os parametros de NFE
        '
        Dim mCodMatInt As Integer = gFunPegaParametro("gParCodMatInt", "0")
        ' Parameters read through gFunPegaParametro; mCodMatInt chooses whether cProd comes from
        ' CodMat (0) or CodInt (any other value).
        gParNfeImpDadAdic = gFunPegaParametro("gParNfeImpDadAdic", "1")

        gParNfeDecICMS = gFunPegaParametro("gParNfeDecICMS", "0")

        ' gParValorFixoOutros decides how the order's VlrOutro is used: 1 adds it to vNF and
        ' writes it in vOutro, greater than 1 spreads it into each item's unit price, and 0 leaves
        ' it out of the invoice.
        gParValorFixoOutros = gFunPegaParametro("gParValorFixoOutros", "0")

        '
        ' Pegar as informações do emitente
        '
        mSqlStr = ""
        ' Loads the emitter company gnSeqEmp with its state IBGE code and municipality code; both
        ' joins are LEFT, so a missing state or city is detected by the empty CodMun check below.
        mSqlStr = mSqlStr & "SELECT "
        mSqlStr = mSqlStr & "   A.*, "
        mSqlStr = mSqlStr & "   B.CodIBGE, "
        mSqlStr = mSqlStr & "   C.CodMun "
        mSqlStr = mSqlStr & "FROM "
        mSqlStr = mSqlStr & "   SysEmpresa A "
        mSqlStr = mSqlStr & "   LEFT JOIN SysEstado B "
        mSqlStr = mSqlStr & "      ON B.UF = A.EndUFE "
        mSqlStr = mSqlStr & "   LEFT JOIN SysMunicipio C "
        ' The accent- and case-insensitive collation lets a city typed as "Sao Paulo" in
        ' SysEmpresa match "São Paulo" in SysMunicipio.
        mSqlStr = mSqlStr & "      ON C.CodUF  = B.CodIBGE COLLATE Latin1_General_CI_AI AND "
        mSqlStr = mSqlStr & "         C.NomMun = A.EndCid COLLATE Latin1_General_CI_AI "
        mSqlStr = mSqlStr & "WHERE "
        mSqlStr = mSqlStr & "   A.SeqReg = " & Str(gnSeqEmp) & " "
        If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) Then
            If mDynacase.Read Then
                mCnpjCpfFil = gFunMostra(mDynacase, "DocCGC", "")
                ' Upper-cased state abbreviation; besides the UF element it chooses the
                ' authorization web-service class, where "PR" gets NfeAutorizacao3.
                mCodUF = CStr(UCase(gFunMostra(mDynacase, "EndUFE", "")))
                mEndCidFil = gFunMostra(mDynacase, "EndCid", "")
                mNomFil = gFunMostra(mDynacase, "RazSoc", "")
                mNomEmpFil = gFunMostra(mDynacase, "NomEmp", "")
                mEndFil = gFunMostra(mDynacase, "EndNom", "")
                mEndNumFil = gFunMostra(mDynacase, "EndNum", "")
                mEndCplFil = gFunMostra(mDynacase, "EndCpl", "")
                mEndBaiFil = gFunMostra(mDynacase, "EndBai", "")
                mEndCepFil = gFunMostra(mDynacase, "EndCEP", "")
                mNumTelFil = gFunRetornaNumero(gFunMostra(mDynacase, "NumTelEmp", ""))

                mAliPIS = gFunMostra(mDynacase, "AliPIS", 0)
                mAliCOFINS = gFunMostra(mDynacase, "AliCOFINS", 0)
                mFlaIsentoICMS_PisCofins = gFunMostra(mDynacase, "FlaIsentoICMS_PisCofins", 0)

                ' The registry setting EMAIL_FROM wins; the company's EMailNFe is used only when
                ' that setting is empty. The address is only sent to the company check call after
                ' authorization.
                If mEmailFrom = "" Then
                    mEmailFrom = gFunMostra(mDynacase, "EMailNFe", "")
                End If

                ' CodCRT is written to the CRT element as text; mnFlaSN and mnFlaCreSN are shared
                ' fields, so their values remain after this function returns.
                mCodCRT = gFunMostra(mDynacase, "CodCRT", 3)
                If mCodCRT = 1 Then
                    mnFlaSN = True
                    mnFlaCreSN = IIf(gFunMostra(mDynacase, "FlaCreSN", 0) = 1, True, False)
                Else
                    mnFlaSN = False
                    mnFlaCreSN = False
                End If

                ' Numbers with eight digits or fewer are prefixed with "11": "12345678" becomes
                ' "1112345678", and an empty phone becomes just "11".
                If Len(mNumTelFil) <= 8 Then
                    mNumTelFil = "11" & mNumTelFil
                End If

                ' State registration is trimmed and written to IE as is; an empty value produces
                ' an empty IE element.
                mNroInsFil = Trim(gFunMostra(mDynacase, "DocIES", ""))

                ' Despite the name, mCodMun holds the state IBGE code from SysEstado; it is
                ' written to cUF and is the first part of the access key.
                mCodMun = gFunMostra(mDynacase, "CodIBGE", "")

                ' A city name that does not match SysMunicipio stops the emission, because cMunFG
                ' and cMun could not be filled.
                If gFunMostra(mDynacase, "CodMun", "") = "" Then
                    mDynacase.Close()
                    mFunDbSys.Close()
                    gDbSys.Close()
                    gFunTransmiteNFCe = False
                    vMsgErro = "Municipio da Empresa origem " & mEndCidFil & " inexistente"
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
                ' Full municipality code built by joining the state code and the city code, e.g.
                ' "35" and "12345" give "3512345"; it is used for cMunFG and cMun.
                mCodMunCarro = mCodMun + gFunMostra(mDynacase, "CodMun", "")
            Else
                mDynacase.Close()
                mFunDbSys.Close()
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Empresa emitente não cadastrada"
                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                Exit Function
            End If
            mDynacase.Close()
        Else
            mFunDbSys.Close()
            gDbSys.Close()
            gFunTransmiteNFCe = False
            vMsgErro = "Erro ao abrir a tabela SysEmpresa"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        '
        ' Gera o número da NFCe que para ser gerado nesta fase
        '
        mSqlStr = ""
        ' One server-side batch assigns the fiscal number and cNF. Because it only numbers orders
        ' whose CodCupFis or cNF is still empty, a later rerun of a failed emission reuses the
        ' same number and cNF, and the access key stays the same.
        mSqlStr = mSqlStr & "DECLARE " & vbCrLf
        mSqlStr = mSqlStr & "   @CodDoc       Integer, " & vbCrLf
        mSqlStr = mSqlStr & "   @LenNF        integer, " & vbCrLf
        mSqlStr = mSqlStr & "   @CodCupFis    char(10), " & vbCrLf
        mSqlStr = mSqlStr & "   @CodDocStr    char(10), " & vbCrLf
        mSqlStr = mSqlStr & "   @cNF          char(8), " & vbCrLf
        mSqlStr = mSqlStr & "   @n            int, " & vbCrLf
        mSqlStr = mSqlStr & "   @CodSerieNF   char(3) " & vbCrLf
        ' Only an order without CodCupFis takes a new number from the company counter; an order
        ' already numbered just gets dhEmi refreshed, so a retry keeps its number but carries a
        ' new emission time.
        mSqlStr = mSqlStr & "IF (SELECT COALESCE(CodCupFis,'') FROM StMovPedVenda WHERE SeqReg = " & Str(vSeqRegPed) & ") = '' " & vbCrLf
        mSqlStr = mSqlStr & "   BEGIN " & vbCrLf
        mSqlStr = mSqlStr & "   SELECT @CodCupFis = CodUltCupFis, @CodSerieNF = CodSerCupFis FROM SysEmpresa WHERE SeqReg = " & Str(gnSeqEmp) & " " & vbCrLf
        mSqlStr = mSqlStr & "   IF @CodCupFis IS NULL " & vbCrLf
        mSqlStr = mSqlStr & "      BEGIN " & vbCrLf
        mSqlStr = mSqlStr & "      RAISERROR('Nao ha um codigo de nota cadastrada nesta empresa',16,1) " & vbCrLf
        mSqlStr = mSqlStr & "      GOTO FIM " & vbCrLf
        mSqlStr = mSqlStr & "      END " & vbCrLf
        ' The company's last number is converted to int and incremented. A stored "000123" gives
        ' @CodDoc 124, and DATALENGTH of the trimmed text gives @LenNF 6.
        mSqlStr = mSqlStr & "   SELECT @CodDoc = CONVERT(int, @CodCupFis ) + 1 " & vbCrLf
        ' When the stored number is blank, @LenNF becomes 10, the width of the char(10) variable.
        mSqlStr = mSqlStr & "   SELECT @LenNF = DATALENGTH(rtrim(@CodCupFis)) " & vbCrLf
        mSqlStr = mSqlStr & "   IF @LenNF = 0 " & vbCrLf
        mSqlStr = mSqlStr & "      SELECT @LenNF = 10 " & vbCrLf
        ' PreencheZero receives the new number and @LenNF as @Digitos; its @Retorno output is
        ' written back both to the company counter and to the order.
        mSqlStr = mSqlStr & "   EXEC PreencheZero " & vbCrLf
        mSqlStr = mSqlStr & "       @Codigo = @CodDoc, " & vbCrLf
        mSqlStr = mSqlStr & "       @Digitos = @LenNF, " & vbCrLf
        mSqlStr = mSqlStr & "       @Retorno = @CodDocStr OUTPUT " & vbCrLf
        mSqlStr = mSqlStr & "   UPDATE SysEmpresa SET CodUltCupFis = @CodDocStr WHERE SeqReg = " & Str(gnSeqEmp) & " " & vbCrLf
        mSqlStr = mSqlStr & "   UPDATE StMovPedVenda "
        mSqlStr = mSqlStr & "   SET CodModNF = '" & indFinal & "', CodCupFis = @CodDocStr, CodSerieNF = @CodSerieNF, dhEmi = GETDATE(), Tipo_Envio_ECF = 1 "
        mSqlStr = mSqlStr & "   WHERE SeqReg = " & Str(vSeqRegPed) & " " & vbCrLf
        mSqlStr = mSqlStr & "   END " & vbCrLf
        mSqlStr = mSqlStr & "ELSE "
        mSqlStr = mSqlStr & "   UPDATE StMovPedVenda SET dhEmi = GETDATE() WHERE SeqReg = " & Str(vSeqRegPed) & " " & vbCrLf
        ' The random code is produced only once per order; an existing cNF is kept so the access
        ' key of a retried emission does not change.
        mSqlStr = mSqlStr & "IF (SELECT COALESCE(cNF,'') FROM StMovPedVenda WHERE SeqReg = " & Str(vSeqRegPed) & ") = '' " & vbCrLf
        mSqlStr = mSqlStr & "   BEGIN " & vbCrLf
        ' RAND is seeded from month, second and millisecond, and the result in [0,1) is scaled by
        ' 100000000 before gFunPreencheZero turns it into eight characters.
        mSqlStr = mSqlStr & "   SELECT @cNF = dbo.gFunPreencheZero(RAND( (DATEPART(mm, GETDATE()) * 100000 ) + (DATEPART(ss, GETDATE()) * 1000 ) + DATEPART(ms, GETDATE()) ) * 100000000,8) " & vbCrLf
        mSqlStr = mSqlStr & "   SELECT @n = 1 " & vbCrLf
        mSqlStr = mSqlStr & "   WHILE @n < 10 " & vbCrLf
        mSqlStr = mSqlStr & "      BEGIN " & vbCrLf
        ' Up to nine candidates are tried; the first one not used by any other order is stored. If
        ' every candidate collides, cNF stays empty.
        mSqlStr = mSqlStr & "      IF NOT EXISTS (SELECT * FROM StMovPedVenda WHERE cNF = @cNF) " & vbCrLf
        mSqlStr = mSqlStr & "         BEGIN " & vbCrLf
        mSqlStr = mSqlStr & "         UPDATE StMovPedVenda SET cNF = @cNF WHERE SeqReg = " & Str(vSeqRegPed) & " " & vbCrLf
        mSqlStr = mSqlStr & "         BREAK " & vbCrLf
        mSqlStr = mSqlStr & "         END " & vbCrLf
        mSqlStr = mSqlStr & "      ELSE " & vbCrLf
        mSqlStr = mSqlStr & "         SELECT @cNF = dbo.gFunPreencheZero(RAND( (DATEPART(mm, GETDATE()) * 100000 ) + (DATEPART(ss, GETDATE()) * 1000 ) + DATEPART(ms, GETDATE()) ) * 100000000,8)  " & vbCrLf
        ' The short delay lets the millisecond part of the seed change before the next candidate
        ' is drawn.
        mSqlStr = mSqlStr & "      WAITFOR DELAY '00:00:00.01' " & vbCrLf
        mSqlStr = mSqlStr & "      SELECT @n = @n + 1 " & vbCrLf
        mSqlStr = mSqlStr & "      END " & vbCrLf
        mSqlStr = mSqlStr & "   END " & vbCrLf
        mSqlStr = mSqlStr & "FIM: "

        ' Failure of the batch, including the RAISERROR for a company without a counter, stops the
        ' emission before any XML is written.
        If gSubExecutaSQL(gDbSys, mSqlStr, True) = False Then
            mFunDbSys.Close()
            gDbSys.Close()
            gFunTransmiteNFCe = False
            vMsgErro = "Erro ao gerar o campo cNF"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        ' Chave e versao do IBPT
        mIBPT_chave = gFunPegaParametro("gParIBPT_chave", "")
        ' mIBPT_chave is appended after "Fonte: IBPT" in the infCpl text.
        mIBPT_versao = gFunPegaParametro("gParIBPT_versao", "")

        ' Reloads the order after numbering so CodCupFis, CodSerieNF, cNF and dhEmi reflect what
        ' the batch just wrote.
        mSqlStr = ""
        mSqlStr = mSqlStr & "SELECT "
        mSqlStr = mSqlStr & "   A.CodLoj, "
        mSqlStr = mSqlStr & "   A.vnProt, "
        mSqlStr = mSqlStr & "   A.CodCupFis, "
        mSqlStr = mSqlStr & "   A.cNF, "
        mSqlStr = mSqlStr & "   A.CodSerieNF, "
        mSqlStr = mSqlStr & "   'VENDA' AS NatOperacao, "
        mSqlStr = mSqlStr & "   A.dhEmi, "
        mSqlStr = mSqlStr & "   A.dhSaiEnt, "
        ' FlaCPFNFe is a constant 1 in the SELECT, so the recipient block depends only on
        ' CodCgcCpf and TipCPF.
        mSqlStr = mSqlStr & "   1 AS FlaCPFNFe, "
        mSqlStr = mSqlStr & "   C.CodCgcCpf, "
        mSqlStr = mSqlStr & "   A.CodCgcCpfPEnt, "
        mSqlStr = mSqlStr & "   C.NomCli, "
        mSqlStr = mSqlStr & "   A.TipCPF, "
        mSqlStr = mSqlStr & "   A.nRec, "
        mSqlStr = mSqlStr & "   A.tMed, "
        mSqlStr = mSqlStr & "   A.idLote, "
        mSqlStr = mSqlStr & "   A.VersaoXML, "
        mSqlStr = mSqlStr & "   A.VlrTotal, "
        mSqlStr = mSqlStr & "   A.VlrDevol, "
        mSqlStr = mSqlStr & "   A.VlrDesc, "
        mSqlStr = mSqlStr & "   A.VlrFrete, "
        mSqlStr = mSqlStr & "   A.VlrSeguro, "
        mSqlStr = mSqlStr & "   A.VlrOutro "
        mSqlStr = mSqlStr & "FROM "
        mSqlStr = mSqlStr & "   StMovPedVenda A "
        mSqlStr = mSqlStr & "   LEFT JOIN StCliente C "
        mSqlStr = mSqlStr & "       ON C.SeqReg = A.SeqCli  "
        mSqlStr = mSqlStr & "WHERE "
        mSqlStr = mSqlStr & "   A.SeqReg = " & Str(vSeqRegPed) & " "
        If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) = False Then
            mFunDbSys.Close()
            gDbSys.Close()
            gFunTransmiteNFCe = False
            vMsgErro = "Erro ao abrir a tabela de Nota Fiscal"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        ' The reader stays open from here through the ide, emit and dest blocks, which read the
        ' order fields directly from it.
        If mDynacase.Read = False Then
            mDynacase.Close()
            mFunDbSys.Close()
            gDbSys.Close()
            gFunTransmiteNFCe = False
            vMsgErro = "Nota Fiscal não existente"
            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
            Exit Function
        End If

        Dim mCodVerificador As String = ""
        Dim mIdentificador As String = ""
        Dim mprocEmi As String = "0"
        Dim mfinNFe As String = "1"
        mImpCst = True

        ' CodLoj is later part of every payment lookup key together with gnSeqEmp.
        mCodLoj = gFunMostra(mDynacase, "CodLoj", 0)
        mNumRecibo = gFunMostra(mDynacase, "nRec", "")
        mProtNfe = gFunMostra(mDynacase, "vnProt", "")
        mTempoMedio = CInt(Val(gFunMostra(mDynacase, "tMed", "0")))
        mCodLoteI = gFunMostra(mDynacase, "idLote", "")
        ' Null VersaoXML reads as "1.10"; in the branch for an order with a pending receipt this
        ' value is compared with mnVersao.
        mVersaoXML = gFunMostra(mDynacase, "VersaoXML", "1.10")
        mCodDocStr = gFunMostra(mDynacase, "CodCupFis", "")
        mValorItemDesc = gFunMostra(mDynacase, "VlrDesc", 0)
        mValorFreteTotal = gFunMostra(mDynacase, "VlrFrete", 0)
        mValorSeguro = gFunMostra(mDynacase, "VlrSeguro", 0)
        mValorOutro = gFunMostra(mDynacase, "VlrOutro", 0)
        mValorNota = gFunMostra(mDynacase, "VlrTotal", 0)
        mValorCupDev = gFunMostra(mDynacase, "VlrDevol", 0)

        '
        ' Monta a chave de acesso
        '
        mIdentificador = ""
        ' Access key: cUF, yyMM of dhEmi, emitter CNPJ, model 65, series padded to 3 digits,
        ' number padded to 9, tpEmis and the 8-character cNF. With a two-digit state code and a
        ' 14-digit CNPJ this is 43 characters before the check digit.
        mIdentificador = mIdentificador & mCodMun
        mIdentificador = mIdentificador & Format(gFunMostra(mDynacase, "dhEmi", ""), "yyMM")
        mIdentificador = mIdentificador & mCnpjCpfFil
        mIdentificador = mIdentificador & indFinal
        ' Val removes any stored padding and Format pads again, so a series "1" or "001" both give
        ' "001" and number "124" gives "000000124".
        mIdentificador = mIdentificador & Format(Val(gFunMostra(mDynacase, "CodSerieNF", "")), "000")
        mIdentificador = mIdentificador & Format(Val(gFunMostra(mDynacase, "CodCupFis", "")), "000000000")
        mIdentificador = mIdentificador & vtpEmis
        mIdentificador = mIdentificador + gFunMostra(mDynacase, "cNF", "")
        ' The check digit from mFunDigVerMod11 is appended, making the full key; the same digit is
        ' written separately into cDV.
        mCodVerificador = mFunDigVerMod11(mIdentificador)
        mIdentificador = mIdentificador & mCodVerificador
        ' File name shared by Gerados and Autorizados, so the authorized copy overwrites nothing
        ' but its own key.
        mArquivoXML = mIdentificador & "-nfe.xml"

        ' The XML is built and sent only when the order has neither receipt nor protocol; an order
        ' with a receipt takes the Else branch and goes straight to polling.
        If mNumRecibo = "" And mProtNfe = "" Then

            ' The writer creates or overwrites the Gerados file for this key, so a retry
            ' regenerates it from the current order data.
            Dim xmlChavWr As XmlWriter = XmlWriter.Create(mpathCertif & "\Gerados\" & mArquivoXML, cfgXML)
            xmlChavWr.WriteStartElement("NFe", "http://www.portalfiscal.inf.br/nfe")
            xmlChavWr.WriteStartElement("infNFe")
            ' The Id attribute "NFe" plus the key is the reference the signature points to when
            ' Assinar signs the infNFe element.
            xmlChavWr.WriteAttributeString("Id", "NFe" & mIdentificador)
            xmlChavWr.WriteAttributeString("versao", mnVersao)

            xmlChavWr.WriteStartElement("ide")

            xmlChavWr.WriteStartElement("cUF")
            xmlChavWr.WriteString(mCodMun)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("cNF")
            xmlChavWr.WriteString(gFunMostra(mDynacase, "cNF", ""))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("natOp")
            xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "NatOperacao", "")))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("mod")
            xmlChavWr.WriteString(indFinal)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("serie")
            ' Trim(Val(...)) writes series and number without padding, e.g. "001" becomes "1",
            ' while the key above uses the padded forms.
            xmlChavWr.WriteString(Trim(Val(gFunMostra(mDynacase, "CodSerieNF", ""))))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("nNF")
            xmlChavWr.WriteString(Trim(Val(gFunMostra(mDynacase, "CodCupFis", ""))))
            xmlChavWr.WriteEndElement()

            ' Adaptação dhEmi
            Dim t01 As String = Format(gFunMostra(mDynacase, "dhEmi", ""), "yyyy-MM-ddTHH:mm:sszzz")
            ' Same date-time-offset pattern used for dhCont, e.g. a date, "T", the time and
            ' "-03:00".
            xmlChavWr.WriteStartElement("dhEmi")
            xmlChavWr.WriteString(t01)
            xmlChavWr.WriteEndElement()

            ' tpNF, idDest, indFinal, indPres, procEmi and finNFe below are fixed values; none of
            ' them is read from the order.
            xmlChavWr.WriteStartElement("tpNF")
            xmlChavWr.WriteString("1")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("idDest")
            xmlChavWr.WriteString("1")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("cMunFG")
            xmlChavWr.WriteString(mCodMunCarro)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("tpImp")
            xmlChavWr.WriteString(mTipImp)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("tpEmis")
            xmlChavWr.WriteString(vtpEmis)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("cDV")
            xmlChavWr.WriteString(mCodVerificador)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("tpAmb")
            xmlChavWr.WriteString(mnTipAmb)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("finNFe")
            xmlChavWr.WriteString(mfinNFe)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("indFinal")
            xmlChavWr.WriteString("1")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("indPres")
            xmlChavWr.WriteString("1")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("procEmi")
            xmlChavWr.WriteString(mprocEmi)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("verProc")
            xmlChavWr.WriteString(vVerPro)
            xmlChavWr.WriteEndElement()

            ' dhCont and xJust are written only for contingency types and come last in ide, after
            ' verProc.
            If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
                xmlChavWr.WriteStartElement("dhCont")
                xmlChavWr.WriteString(vcont_dhCont)
                xmlChavWr.WriteEndElement()
                xmlChavWr.WriteStartElement("xJust")
                xmlChavWr.WriteString(gFunRetHTML(vcont_xJust))
                xmlChavWr.WriteEndElement()
            End If

            ' Closes ide; every WriteStartElement in this function must be matched by
            ' WriteEndElement in the same order or the nesting of the following blocks shifts.
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("emit")
            xmlChavWr.WriteStartElement("CNPJ")
            xmlChavWr.WriteString(mCnpjCpfFil)
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("xNome")
            xmlChavWr.WriteString(gFunRetHTML(mNomFil))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("xFant")
            xmlChavWr.WriteString(gFunRetHTML(mNomEmpFil))
            xmlChavWr.WriteEndElement()
            '
            ' fone e enderEmit tem que ficar junto (sobe o fone para o enderEmit)
            '
            xmlChavWr.WriteStartElement("enderEmit")
            xmlChavWr.WriteStartElement("xLgr")
            ' Street is escaped by gFunRetHTML first and then cut to its first 60 characters.
            xmlChavWr.WriteString(Mid(gFunRetHTML(mEndFil), 1, 60))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("nro")
            ' An empty number or district is written as "." so the element is never empty.
            If mEndNumFil = "" Then
                xmlChavWr.WriteString(".")
            Else
                xmlChavWr.WriteString(gFunRetHTML(mEndNumFil))
            End If
            xmlChavWr.WriteEndElement()
            ' xCpl is omitted entirely when the complement is empty, rather than written empty.
            If mEndCplFil <> "" Then
                xmlChavWr.WriteStartElement("xCpl")
                xmlChavWr.WriteString(gFunRetHTML(mEndCplFil))
                xmlChavWr.WriteEndElement()
            End If
            xmlChavWr.WriteStartElement("xBairro")
            If mEndBaiFil = "" Then
                xmlChavWr.WriteString(".")
            Else
                xmlChavWr.WriteString(gFunRetHTML(mEndBaiFil))
            End If
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("cMun")
            xmlChavWr.WriteString(mCodMunCarro)
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("xMun")
            xmlChavWr.WriteString(gFunRetHTML(mEndCidFil))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("UF")
            xmlChavWr.WriteString(gFunRetHTML(mCodUF))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("CEP")
            xmlChavWr.WriteString(mEndCepFil)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("cPais")
            xmlChavWr.WriteString("1058")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("xPais")
            xmlChavWr.WriteString("Brasil")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("fone")
            xmlChavWr.WriteString(mNumTelFil)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("IE")
            xmlChavWr.WriteString(mNroInsFil)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("CRT")
            ' Trim converts the integer CRT to text, e.g. 1 becomes "1".
            xmlChavWr.WriteString(Trim(mCodCRT))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteEndElement()

            Dim cpfCliPed As String = ""

            '
            ' Tem cliente então coloca o destinatario
            '
            If gFunMostra(mDynacase, "FlaCPFNFe", 0) = 1 And Trim(gFunMostra(mDynacase, "CodCgcCpf", "")) <> "" And gFunMostra(mDynacase, "TipCPF", 0) <> 1 Then

                ' The recipient block is written only when the customer has a document and TipCPF
                ' is not 1. With TipCPF 2 the order's own CodCgcCpfPEnt is used instead of the
                ' customer's CodCgcCpf.
                xmlChavWr.WriteStartElement("dest")

                If gFunMostra(mDynacase, "TipCPF", 0) = 2 Then
                    ' Length of the trimmed document decides the element: more than 11 characters
                    ' goes to CNPJ, 1 to 11 to CPF, so "12345678901" is a CPF and a 14-digit value
                    ' a CNPJ. If the chosen field is empty, dest has no identifier element.
                    If Len(Trim(gFunMostra(mDynacase, "CodCgcCpfPEnt", ""))) > 11 Then
                        cpfCliPed = gFunMostra(mDynacase, "CodCgcCpfPEnt", "")
                        xmlChavWr.WriteStartElement("CNPJ")
                        xmlChavWr.WriteString(cpfCliPed)
                        xmlChavWr.WriteEndElement()
                    Else
                        If Len(Trim(gFunMostra(mDynacase, "CodCgcCpfPEnt", ""))) > 0 And Len(Trim(gFunMostra(mDynacase, "CodCgcCpfPEnt", ""))) <= 11 Then
                            cpfCliPed = gFunMostra(mDynacase, "CodCgcCpfPEnt", "")
                            xmlChavWr.WriteStartElement("CPF")
                            xmlChavWr.WriteString(cpfCliPed)
                            xmlChavWr.WriteEndElement()
                        End If
                    End If
                Else
                    If Len(Trim(gFunMostra(mDynacase, "CodCgcCpf", ""))) > 11 Then
                        cpfCliPed = gFunMostra(mDynacase, "CodCgcCpf", "")
                        xmlChavWr.WriteStartElement("CNPJ")
                        xmlChavWr.WriteString(cpfCliPed)
                        xmlChavWr.WriteEndElement()
                    Else
                        If Len(Trim(gFunMostra(mDynacase, "CodCgcCpf", ""))) > 0 And Len(Trim(gFunMostra(mDynacase, "CodCgcCpf", ""))) <= 11 Then
                            cpfCliPed = gFunMostra(mDynacase, "CodCgcCpf", "")
                            xmlChavWr.WriteStartElement("CPF")
                            xmlChavWr.WriteString(cpfCliPed)
                            xmlChavWr.WriteEndElement()
                        End If
                    End If
                End If

                ' xNome is written only when the customer has a name; in homologation the fixed
                ' notice replaces it, cut to 60 characters like the real name.
                If gFunMostra(mDynacase, "NomCli", "") <> "" Then
                    xmlChavWr.WriteStartElement("xNome")
                    If mnTipAmb = "2" Then
                        xmlChavWr.WriteString(Mid(gFunRetHTML("NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL"), 1, 60))
                    Else
                        xmlChavWr.WriteString(Mid(gFunRetHTML(gFunMostra(mDynacase, "NomCli", "")), 1, 60))
                    End If
                    xmlChavWr.WriteEndElement()
                End If

                ' indIEDest is fixed at 9 for every recipient written here.
                xmlChavWr.WriteStartElement("indIEDest")
                xmlChavWr.WriteString("9")
                xmlChavWr.WriteEndElement()

                xmlChavWr.WriteEndElement()
            End If

            ' The order reader must be closed before mDynacase is reused for the item query on the
            ' same connection.
            mDynacase.Close()

            '
            ' Cria a sessão de item
            '

            Dim mSeqItem As Integer = 1

            ' Item query with the same filters as the count above, ordered by SeqOrdDoc so nItem
            ' follows document order.
            mSqlStr = ""
            mSqlStr = mSqlStr & "SELECT  "
            mSqlStr = mSqlStr & "    ITE.SeqReg, "
            mSqlStr = mSqlStr & "    ITE.CodMat AS CodMat, "
            mSqlStr = mSqlStr & "    PRO.CodInt AS CodInt, "
            mSqlStr = mSqlStr & "    PRO.CodEAN,  "
            mSqlStr = mSqlStr & "    PRO.Descricao  AS Descricao, "
            mSqlStr = mSqlStr & "    COALESCE(CLA.CodClasExt, '')  AS CodClasExt, "
            mSqlStr = mSqlStr & "    COALESCE(CLA.CEST ,'') AS CEST, "
            '
            ' SitTrib = tributação cadastrada no momento do cadastro do produto
            '
            mSqlStr = mSqlStr & "    PRO.SitTrib AS SitTrib, "
            mSqlStr = mSqlStr & "    PRO.UN AS UN,  "
            mSqlStr = mSqlStr & "    PRO.CodEANun,  "
            mSqlStr = mSqlStr & "    ITE.Qtde,  "
            ' The Qtde > 0 condition in the WHERE clause keeps this division defined for every
            ' returned row.
            mSqlStr = mSqlStr & "    ITE.VlrTotal / ITE.Qtde AS VlrUnit, "
            mSqlStr = mSqlStr & "    ITE.VlrFrete, "
            mSqlStr = mSqlStr & "    ITE.VlrTotal, "
            mSqlStr = mSqlStr & "    CLA.IndIBPT_NAC, "
            mSqlStr = mSqlStr & "    CLA.IndIBPT_IMP, "
            mSqlStr = mSqlStr & "    CLA.IndIBPT_EST, "
            mSqlStr = mSqlStr & "    CLA.AliPIS AS AliPIS_ClaFis, "
            mSqlStr = mSqlStr & "    CLA.AliCofins AS AliCofins_ClaFis, "
            mSqlStr = mSqlStr & "    EMP.AliPIS, "
            mSqlStr = mSqlStr & "    EMP.AliCofins "
            mSqlStr = mSqlStr & " FROM  "
            mSqlStr = mSqlStr & "   StMovPedVenda PED "
            mSqlStr = mSqlStr & "   LEFT JOIN StMovItemPed ITE "
            mSqlStr = mSqlStr & "      ON ITE.TipMov = 'VEND' AND "
            mSqlStr = mSqlStr & "         ITE.SeqEmp = PED.SeqEmp AND "
            mSqlStr = mSqlStr & "         ITE.CodLoj = PED.CodLoj AND "
            mSqlStr = mSqlStr & "         ITE.CodMov = PED.CodMov "
            mSqlStr = mSqlStr & "   LEFT JOIN StCadPro PRO "
            mSqlStr = mSqlStr & "      ON PRO.CodPrd = ITE.CodMat  "
            mSqlStr = mSqlStr & "   LEFT JOIN SysClasFiscal CLA "
            mSqlStr = mSqlStr & "      ON CLA.CodClas = PRO.ClasFis "
            ' Company rates come from the company that owns the order (PED.SeqEmp), which may
            ' differ from gnSeqEmp used for the emitter.
            mSqlStr = mSqlStr & "   LEFT JOIN SysEmpresa EMP "
            mSqlStr = mSqlStr & "      ON EMP.SeqReg = PED.SeqEmp "
            mSqlStr = mSqlStr & " WHERE  "
            mSqlStr = mSqlStr & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " AND "
            mSqlStr = mSqlStr & "   COALESCE(PRO.ClasFis,'') <> '' AND "
            mSqlStr = mSqlStr & "   COALESCE(ITE.FlaCompLock,0) = 0 AND "
            mSqlStr = mSqlStr & "   ITE.QTDE > 0 "
            mSqlStr = mSqlStr & "ORDER BY "
            mSqlStr = mSqlStr & "   ITE.SeqOrdDoc "

            ' Running PIS and COFINS totals; they travel through the helper calls and end up in
            ' vPIS and vCOFINS of the totals block.
            Dim vPisAcumulador As Decimal = 0
            Dim vCofinsAcumulador As Decimal = 0

            ' If this query cannot be opened, no det element is written and the XML continues
            ' straight to the totals with zero values.
            If gSubOpenDynaset(gDbSys, mSqlStr, mDynacase) Then
                Do Until mDynacase.Read = False

                    Dim mDynacase2 As SqlClient.SqlDataReader = Nothing

                    Dim mSeqReg As Integer = gFunMostra(mDynacase, "SeqReg", 0)
                    ' First character of SitTrib; it decides between the national and import IBPT
                    ' index and is passed to the ICMS helpers. Empty SitTrib becomes "0" below.
                    Dim mCodCstTmp As String = Mid(gFunMostra(mDynacase, "SitTrib", ""), 1, 1)
                    ' Full SitTrib, normalised by mFunVerificaCST_CSSOSN before it drives the CFOP
                    ' lookup and the ICMS group choice.
                    Dim mSitTribTmp As String = gFunMostra(mDynacase, "SitTrib", "")
                    Dim mCodCfo As String = ""

                    Dim mVlrTotItem As Decimal = gFunMostra(mDynacase, "VlrTotal", 0)
                    Dim mVlrTotItemDesc As Decimal = gFunMostra(mDynacase, "VlrTotal", 0)
                    Dim mVlrItem As Decimal = gFunMostra(mDynacase, "VlrUnit", 0)
                    Dim mQtdeItem As Decimal = gFunMostra(mDynacase, "Qtde", 0)

                    Dim vVlrIBPT_Federal As Decimal = 0
                    Dim vVlrIBPT_Estadual As Decimal = 0

                    ' -1 marks a null rate: the classification rate wins when present, otherwise
                    ' the nature-of-operation rate, otherwise the company rate.
                    mAliPIS_ClaFis = gFunMostra(mDynacase, "AliPIS_ClaFis", -1)
                    mAliCOFINS_ClaFis = gFunMostra(mDynacase, "AliCofins_ClaFis", -1)
                    mAliCOFINS = gFunMostra(mDynacase, "AliCofins", -1)
                    mAliPIS = gFunMostra(mDynacase, "AliPIS", -1)

                    ' Spreads the order's VlrOutro over items in proportion to value. Example: qty
                    ' 2, unit 10.00, item total 20.00, VlrOutro 5, VlrTotal 100 gives 20 × 0.05 =
                    ' 1.00, plus 20 = 21, divided by 2 = 10.50 per unit and 21.00 total. VlrTotal
                    ' of the order must be non-zero here or the Decimal division throws.
                    If gParValorFixoOutros > 1 Then
                        Dim vVlrNota As Decimal = 0

                        ' The ratio mValorOutro / mValorNota is the share of extra charges per
                        ' unit of sale value, applied to this item's quantity times price.
                        vVlrNota = (mQtdeItem * mVlrItem) * (mValorOutro / mValorNota)

                        vVlrNota = vVlrNota + mVlrTotItemDesc

                        vVlrNota = Math.Round(vVlrNota / mQtdeItem, 2)

                        mVlrItem = vVlrNota

                        mVlrTotItemDesc = mVlrItem * mQtdeItem

                        mVlrTotItem = mVlrTotItemDesc
                    End If

                    ' From here on mSitTribTmp holds the normalised code compared against "00",
                    ' "60", "101", "102", "103", "300", "400" and "500".
                    mSitTribTmp = mFunVerificaCST_CSSOSN(mSitTribTmp)
                    '
                    ' Testa se ha algum CST
                    '
                    If mCodCstTmp = "" Then
                        ' An item with empty SitTrib is treated as origin "0", which selects the
                        ' national IBPT index.
                        mCodCstTmp = "0"
                    End If

                    ' Finds the CFOP and rates for this tax situation among natures of operation
                    ' flagged FlaECF; only the first returned row is read and the query has no
                    ' ORDER BY.
                    mSqlStr = ""
                    mSqlStr = mSqlStr & "SELECT "
                    mSqlStr = mSqlStr & "   A.CodCfo, "
                    mSqlStr = mSqlStr & "   A.AliICMS, "
                    mSqlStr = mSqlStr & "   A.AliCofins, "
                    mSqlStr = mSqlStr & "   A.AliPIS, "
                    mSqlStr = mSqlStr & "   A.AliICMSCreSN "
                    mSqlStr = mSqlStr & "FROM "
                    mSqlStr = mSqlStr & "   SysNatOperacao A "
                    mSqlStr = mSqlStr & "WHERE "
                    mSqlStr = mSqlStr & "   A.FlaECF = 1 AND "
                    '
                    ' Quando a CST estiver zerada, utiliza-se a CST de criação
                    '
                    If mSitTribTmp = "00" Then
                        ' Situation "00" also matches natures with blank CST, "500" also matches
                        ' CST "60", and "102" also matches "101"; any other code needs an exact
                        ' CST match.
                        mSqlStr = mSqlStr & "   (COALESCE(A.CST,'') = '" & mSitTribTmp & "' OR COALESCE(A.CST,'') = '') "
                    ElseIf mSitTribTmp = "500" Then
                        mSqlStr = mSqlStr & "   (COALESCE(A.CST,'') = '60' OR COALESCE(A.CST,'') = '500') "
                    ElseIf mSitTribTmp = "102" Then
                        mSqlStr = mSqlStr & "   (COALESCE(A.CST,'') = '102' OR COALESCE(A.CST,'') = '101') "
                    Else
                        mSqlStr = mSqlStr & "   A.CST = '" & mSitTribTmp & "' "
                    End If

                    ' Runs on mFunDbSys because mDynacase still holds gDbSys. If the query cannot
                    ' be opened, mCodCfo stays empty and the item is still written.
                    If gSubOpenDynaset(mFunDbSys, mSqlStr, mDynacase2) Then
                        If mDynacase2.Read Then
                            ' Only the first four characters of CodCfo are used for the CFOP
                            ' element and the item update.
                            mCodCfo = Mid(gFunMostra(mDynacase2, "CodCfo", ""), 1, 4)

                            ' Nature-of-operation PIS and COFINS rates replace the company rates
                            ' only when not null; classification rates still take precedence in
                            ' the update below.
                            If gFunMostra(mDynacase2, "AliCOFINS", -1) <> -1 Then
                                mAliCOFINS = gFunMostra(mDynacase2, "AliCOFINS", -1)
                            End If
                            If gFunMostra(mDynacase2, "AliPIS", -1) <> -1 Then
                                mAliPIS = gFunMostra(mDynacase2, "AliPIS", -1)
                            End If

                            ' ICMS and Simples credit rates come only from the nature of operation
                            ' and default to 0 when null.
                            mAliICMS = gFunMostra(mDynacase2, "AliICMS", 0)
                            mAliICMSCreSN = gFunMostra(mDynacase2, "AliICMSCreSN", 0)
                        Else
                            ' No matching nature of operation aborts the whole emission. The
                            ' number and cNF already assigned stay on the order, and the Gerados
                            ' file is left partly written.
                            gFunTransmiteNFCe = False
                            vMsgErro = "CFOP inexistente para a CST [" & mSitTribTmp & "] "

                            mDynacase2.Close()
                            mDynacase.Close()
                            xmlChavWr.Close()

                            gDbSys.Close()

                            mFunDbSys.Close()

                            Exit Function
                        End If
                        mDynacase2.Close()
                    End If

                    '
                    ' Atualizar a StMovItemPed com a cfo corrente
                    '
                    mSqlStr = ""
                    ' Stores the CFOP and effective rates on the item row. The result of
                    ' gFunExeSQL is not checked, so a failed update does not stop the emission.
                    mSqlStr = mSqlStr & "UPDATE StMovItemPed "
                    mSqlStr = mSqlStr & "SET "
                    mSqlStr = mSqlStr & "   CodCfo = '" & mCodCfo & "', "
                    ' Str writes a period as decimal separator regardless of culture, so a rate of
                    ' 1.65 becomes " 1.65" in the SQL text.
                    mSqlStr = mSqlStr & "   AliPIS = " & Str(IIf(mAliPIS_ClaFis = -1, mAliPIS, mAliPIS_ClaFis)) & ", "
                    mSqlStr = mSqlStr & "   AliCofins = " & Str(IIf(mAliCOFINS_ClaFis = -1, mAliCOFINS, mAliCOFINS_ClaFis)) & " "
                    mSqlStr = mSqlStr & "WHERE SeqReg = " & Str(mSeqReg) & " "
                    Call gFunExeSQL(mFunDbSys, mSqlStr, False, "")

                    ' Origins 0, 3, 4, 5 and 8 use the national index, all others the import
                    ' index. Example: item 100.00 with IndIBPT_NAC 13.45 gives 13.45, rounded per
                    ' item before it is added to the total.
                    If mCodCstTmp = "0" Or mCodCstTmp = "3" Or mCodCstTmp = "4" Or mCodCstTmp = "5" Or mCodCstTmp = "8" Then
                        vVlrIBPT_Federal = Math.Round((mVlrTotItemDesc * gFunMostra(mDynacase, "IndIBPT_NAC", 0)) / 100, 2)
                        vVlrTotTribItem_Federal = vVlrTotTribItem_Federal + vVlrIBPT_Federal
                    Else
                        vVlrIBPT_Federal = Math.Round((mVlrTotItemDesc * gFunMostra(mDynacase, "IndIBPT_IMP", 0)) / 100, 2)
                        vVlrTotTribItem_Federal = vVlrTotTribItem_Federal + vVlrIBPT_Federal
                    End If

                    ' State estimate uses IndIBPT_EST for every origin, e.g. 100.00 at 18 gives
                    ' 18.00.
                    vVlrIBPT_Estadual = Math.Round((mVlrTotItemDesc * gFunMostra(mDynacase, "IndIBPT_EST", 0)) / 100, 2)
                    vVlrTotTribItem_Estadual = vVlrTotTribItem_Estadual + vVlrIBPT_Estadual

                    ' Sum of item totals after any spreading of extra charges; it becomes vProd of
                    ' the totals and the base of vNF.
                    mValorProd = mValorProd + mVlrTotItemDesc

                    ' nItem starts at 1 and grows only at the end of the loop body, so item
                    ' numbers have no gaps.
                    xmlChavWr.WriteStartElement("det")
                    xmlChavWr.WriteAttributeString("nItem", Trim(mSeqItem))

                    xmlChavWr.WriteStartElement("prod")
                    xmlChavWr.WriteStartElement("cProd")
                    ' mCodMatInt 0 writes the material code, any other value writes the internal
                    ' code.
                    If mCodMatInt = 0 Then
                        xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "CodMat", "")))
                    Else
                        xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "CodInt", "")))
                    End If
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("cEAN")
                    ' A product without barcode is written as "SEM GTIN" instead of an empty
                    ' element.
                    If gFunMostra(mDynacase, "CodEAN", "") <> "" Then
                        xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "CodEAN", "")))
                    Else
                        xmlChavWr.WriteString(gFunRetHTML("SEM GTIN"))
                    End If
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("xProd")
                    ' In homologation only the first item's description is replaced by the notice;
                    ' the other items keep their real descriptions.
                    If mSeqItem = 1 And mnTipAmb = "2" Then
                        xmlChavWr.WriteString(gFunRetHTML("NOTA FISCAL EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL"))
                    Else
                        xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "Descricao", "")))
                    End If
                    xmlChavWr.WriteEndElement()

                    ' NCM and CEST are omitted when empty; when present they pass through
                    ' gFunRetornaNumero before being written.
                    If gFunMostra(mDynacase, "CodClasExt", "") <> "" Then
                        xmlChavWr.WriteStartElement("NCM")
                        xmlChavWr.WriteString(gFunRetornaNumero(gFunMostra(mDynacase, "CodClasExt", "")))
                        xmlChavWr.WriteEndElement()
                    End If

                    If gFunMostra(mDynacase, "CEST", "") <> "" Then
                        xmlChavWr.WriteStartElement("CEST")
                        xmlChavWr.WriteString(gFunRetornaNumero(gFunMostra(mDynacase, "CEST", "")))
                        xmlChavWr.WriteEndElement()
                    End If

                    xmlChavWr.WriteStartElement("CFOP")
                    xmlChavWr.WriteString(mCodCfo)
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("uCom")
                    xmlChavWr.WriteString(gFunMostra(mDynacase, "UN", ""))
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("qCom")
                    ' Format uses the current culture, so under a comma-decimal culture 1.5
                    ' formats as "1,5000"; gFunStrSubstitui turns the comma into a period, giving
                    ' "1.5000". Every amount in this function goes through the same two steps.
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(mQtdeItem, "0.0000"), ",", "."))
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("vUnCom")
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(mVlrItem, "0.0000"), ",", "."))
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("vProd")
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(mVlrTotItemDesc, "0.00"), ",", "."))
                    xmlChavWr.WriteEndElement()

                    ' Tax barcode falls back first to the product barcode and then to "SEM GTIN".
                    xmlChavWr.WriteStartElement("cEANTrib")
                    If gFunMostra(mDynacase, "CodEANun", "") <> "" Then
                        xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "CodEANun", "")))
                    Else
                        If gFunMostra(mDynacase, "CodEAN", "") <> "" Then
                            xmlChavWr.WriteString(gFunRetHTML(gFunMostra(mDynacase, "CodEAN", "")))
                        Else
                            xmlChavWr.WriteString(gFunRetHTML("SEM GTIN"))
                        End If
                    End If
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("uTrib")
                    ' uTrib defaults to "UN" when empty, while uCom above is written as stored,
                    ' even if empty.
                    If Trim(gFunMostra(mDynacase, "UN", "")) = "" Then
                        xmlChavWr.WriteString("UN")
                    Else
                        xmlChavWr.WriteString(gFunMostra(mDynacase, "UN", ""))
                    End If
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("qTrib")
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(mQtdeItem, "0.0000"), ",", "."))
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("vUnTrib")
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(mVlrItem, "0.0000"), ",", "."))
                    xmlChavWr.WriteEndElement()

                    ' Item freight is written only when non-zero; the total vFrete later comes
                    ' from the order's VlrFrete, not from these item values.
                    If gFunMostra(mDynacase, "VlrFrete", 0) <> 0 Then
                        xmlChavWr.WriteStartElement("vFrete")
                        xmlChavWr.WriteString(gFunStrSubstitui(Format(gFunMostra(mDynacase, "VlrFrete", 0), "0.00"), ",", "."))
                        xmlChavWr.WriteEndElement()
                    End If

                    xmlChavWr.WriteStartElement("indTot")
                    xmlChavWr.WriteString("1")
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("imposto")

                    ' Item vTotTrib is the federal plus state estimate and is omitted when both
                    ' are zero.
                    If vVlrIBPT_Federal <> 0 Or vVlrIBPT_Estadual <> 0 Then
                        xmlChavWr.WriteStartElement("vTotTrib")
                        xmlChavWr.WriteString(gFunStrSubstitui(Format(vVlrIBPT_Federal + vVlrIBPT_Estadual, "0.00"), ",", "."))
                        xmlChavWr.WriteEndElement()
                    End If

                    xmlChavWr.WriteStartElement("ICMS")

                    ' The ICMS group is chosen by the normalised code; a code not listed here
                    ' leaves the ICMS element empty.
                    If mSitTribTmp = "00" Then
                        ' Only "00" items feed vBC and vICMS: 100.00 at 18% adds 100.00 to the
                        ' base and 18.00 to the tax, rounded per item.
                        mbaseIcmsSoma = mbaseIcmsSoma + mVlrTotItem
                        mICMSSoma = mICMSSoma + Math.Round((mVlrTotItem * mAliICMS) / 100, 2)
                        gFunTransmiteNFCe_ICMS00(xmlChavWr, mCodCstTmp, mVlrTotItem, mAliICMS)
                    ElseIf mSitTribTmp = "60" Then
                        gFunTransmiteNFCe_ICMS60(xmlChavWr, mCodCstTmp)
                    ElseIf mSitTribTmp = "101" Then
                        ' Credit amount for 101 is computed here: 100.00 at a credit rate of 1.25
                        ' gives 1.25.
                        gFunTransmiteNFCe_ICMS101(xmlChavWr, mCodCstTmp, mAliICMSCreSN, Math.Round((mVlrTotItem * mAliICMSCreSN) / 100, 2))
                    ElseIf mSitTribTmp = "102" Or mSitTribTmp = "103" Or mSitTribTmp = "300" Or mSitTribTmp = "400" Then
                        ' Codes 102, 103, 300 and 400 share one helper that receives the code
                        ' itself to write the right element.
                        gFunTransmiteNFCe_ICMS102(xmlChavWr, mCodCstTmp, mSitTribTmp)
                    ElseIf mSitTribTmp = "500" Then
                        gFunTransmiteNFCe_ICMS500(xmlChavWr, mCodCstTmp)
                    End If

                    xmlChavWr.WriteEndElement()

                    ' PIS/COFINS base starts at the item total, already including any spread extra
                    ' charges.
                    Dim vbasePisCofinsIsenta As Decimal = mVlrTotItem

                    '
                    ' Abater o ICMS da base de Pis Cofins dos isentos
                    '
                    If mFlaIsentoICMS_PisCofins = 1 And mAliPIS > 0 And mAliCOFINS > 0 And mAliICMS > 0 Then
                        ' Example: base 100.00 with ICMS 18% becomes 100.00 - 18.00 = 82.00.
                        vbasePisCofinsIsenta = vbasePisCofinsIsenta - Math.Round((vbasePisCofinsIsenta * mAliICMS) / 100, 2)
                    End If

                    ' The helpers take Single values; Single keeps about seven significant digits,
                    ' so rates and running totals pass through that precision on each item.
                    Dim vStrAliPIS As Single = Convert.ToSingle(mAliPIS)
                    Dim vStrValorPisPorItem As Single = Convert.ToSingle(vPisAcumulador)
                    Dim vStrValorPisPorItemAli As Single = Convert.ToSingle(mAliPIS_ClaFis)

                    gFunTransmiteNFCe_nItem_PIS(vStrAliPIS, vStrValorPisPorItem, vStrValorPisPorItemAli, mImpCst, mfinNFe, vbasePisCofinsIsenta, xmlChavWr)

                    ' The Single variables are copied back after the call, so any change the
                    ' helper makes through them carries to the next item and to vPIS.
                    mAliPIS_ClaFis = vStrValorPisPorItemAli
                    vPisAcumulador = vStrValorPisPorItem
                    mAliPIS = vStrAliPIS

                    Dim vStrCofins As Single = Convert.ToSingle(mAliCOFINS)
                    Dim vStrValorCofinsPorItem As Single = Convert.ToSingle(vCofinsAcumulador)
                    Dim vStrValorCofinsPorItemAli As Single = Convert.ToSingle(mAliCOFINS_ClaFis)
                    gFunTransmiteNFCe_nItem_COFINS(vStrCofins, vStrValorCofinsPorItem, vStrValorCofinsPorItemAli, mImpCst, mfinNFe, vbasePisCofinsIsenta, xmlChavWr)

                    mAliCOFINS_ClaFis = vStrValorCofinsPorItemAli
                    vCofinsAcumulador = vStrValorCofinsPorItem
                    mAliCOFINS = vStrCofins

                    ' Closes imposto and then det.
                    xmlChavWr.WriteEndElement()
                    xmlChavWr.WriteEndElement()

                    mSeqItem = mSeqItem + 1

                Loop

                ' Closes the item reader; gDbSys is free again for the numbered updates that
                ' follow.
                mDynacase.Close()

            End If
            ' Later error paths call Close on this connection again; closing a closed
            ' SqlConnection does nothing.
            mFunDbSys.Close()

            ' vBC and vICMS hold only the sums from "00" items; vBCST and vST stay at zero because
            ' nothing in this function adds to them.
            xmlChavWr.WriteStartElement("total")
            xmlChavWr.WriteStartElement("ICMSTot")
            xmlChavWr.WriteStartElement("vBC")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mbaseIcmsSoma, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vICMS")
            Dim vvICMS As String = gFunStrSubstitui(Format(mICMSSoma, "0.00"), ",", ".")
            xmlChavWr.WriteString(vvICMS)
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vICMSDeson")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vFCP")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vBCST")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mBaseICMS_ST, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vST")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorICMS_ST, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vFCPST")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vFCPSTRet")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vProd")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorProd, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            ' Example: vProd 100, freight 5, insurance 0, discount 10, other 3 gives 98 with mode
            ' 1 and 95 otherwise; under mode greater than 1 the other charges are already inside
            ' vProd.
            If gParValorFixoOutros = 1 Then
                vTotalNota = mValorProd + mValorFreteTotal + mValorSeguro - mValorItemDesc + mValorOutro
            Else
                vTotalNota = mValorProd + mValorFreteTotal + mValorSeguro - mValorItemDesc
            End If

            xmlChavWr.WriteStartElement("vFrete")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorFreteTotal, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vSeg")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorSeguro, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vDesc")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorItemDesc, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vII")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vIPI")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vIPIDevol")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            ' vPIS and vCOFINS are the running totals as left by the helpers after the last item.
            xmlChavWr.WriteStartElement("vPIS")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(vPisAcumulador, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vCOFINS")
            xmlChavWr.WriteString(gFunStrSubstitui(Format(vCofinsAcumulador, "0.00"), ",", "."))
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vOutro")

            ' vOutro carries the order's other charges only in mode 1; in every other mode it is
            ' zero.
            If gParValorFixoOutros = 1 Then
                xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorOutro, "0.00"), ",", "."))
            Else
                xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            End If

            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteStartElement("vNF")
            Dim vvNF As String = gFunStrSubstitui(Format(vTotalNota, "0.00"), ",", ".")
            xmlChavWr.WriteString(vvNF)
            xmlChavWr.WriteEndElement()

            ' Total vTotTrib is omitted when both estimate sums are zero.
            If vVlrTotTribItem_Federal <> 0 Or vVlrTotTribItem_Estadual <> 0 Then
                xmlChavWr.WriteStartElement("vTotTrib")
                xmlChavWr.WriteString(gFunStrSubstitui(Format(vVlrTotTribItem_Federal + vVlrTotTribItem_Estadual, "0.00"), ",", "."))
                xmlChavWr.WriteEndElement()
            End If

            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteEndElement()

            ' modFrete is fixed at 9 and no other transport data is written.
            xmlChavWr.WriteStartElement("transp")

            xmlChavWr.WriteStartElement("modFrete")
            xmlChavWr.WriteString("9")
            xmlChavWr.WriteEndElement()

            xmlChavWr.WriteEndElement()

            'Criar bloco detalhe do pagamento

            If vFlaCompleto = True Then

                ' Detailed payment lines are read from the receipt tables on a separate
                ' connection; every lookup uses gnSeqEmp, CodLoj and a CodRec built from the order
                ' number.
                Dim vTrocoTot As Decimal = 0

                ' An error opening this connection returns False with the XmlWriter still open and
                ' the Gerados file incomplete.
                Dim mFunCmd As New SqlClient.SqlConnection
                Dim mFunDR As SqlClient.SqlDataReader = Nothing

                Try
                    mFunCmd = New SqlClient.SqlConnection(gConnectSys)
                    mFunCmd.Open()
                Catch errConn2 As Exception
                    gFunTransmiteNFCe = False
                    vMsgErro = errConn2.Message

                    mDynacase.Close()

                    gDbSys.Close()
                    mFunDbSys.Close()

                    Exit Function
                End Try

                xmlChavWr.WriteStartElement("pag")

                ' When the return credit covers the whole invoice, the excess is change and the
                ' cash lookup is skipped: credit 120.00 against total 100.00 gives change 20.00.
                If mValorCupDev > vTotalNota Then
                    vTrocoTot = mValorCupDev - vTotalNota
                Else

                    '
                    ' Dinheiro
                    '
                    Dim mCodRec3 As String = "PV" & Format(vSeqRegPed, "0000000") & "5" & Format(1, "00")

                    ' Receipt keys are "PV", the order number in seven digits, a payment type
                    ' digit and, for cash and card, a two-digit line. For order 42 cash is
                    ' "PV0000042501", cards "PV0000042300" to "PV0000042303", cheque "PV00000422",
                    ' boleto "PV00000421", convenio "PV00000425".
                    mSqlStr = ""
                    mSqlStr = mSqlStr & "SELECT "
                    mSqlStr = mSqlStr & "   * "
                    mSqlStr = mSqlStr & "FROM  "
                    mSqlStr = mSqlStr & "   FinOprRecibo "
                    mSqlStr = mSqlStr & "WHERE "
                    mSqlStr = mSqlStr & "   SeqEmp = " & Trim(gnSeqEmp) & " AND "
                    mSqlStr = mSqlStr & "   CodLoj = " & Trim(mCodLoj) & " AND "
                    mSqlStr = mSqlStr & "   CodRec = '" & mCodRec3 & "'  "

                    If gSubOpenDynaset(mFunCmd, mSqlStr, mFunDR) Then
                        If mFunDR.Read = True Then

                            ' A cash line is written only when VlrTroco and VlrCash differ; with
                            ' both equal there is no cash detPag at all.
                            If gFunMostra(mFunDR, "VlrTroco", 0) - gFunMostra(mFunDR, "VlrCash", 0) <> 0 Then

                                xmlChavWr.WriteStartElement("detPag")

                                xmlChavWr.WriteStartElement("indPag")
                                xmlChavWr.WriteString("0")
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteStartElement("tPag")
                                xmlChavWr.WriteString("01")
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteStartElement("vPag")

                                ' vPag is cash minus change when cash is larger: VlrCash 50.00 and
                                ' VlrTroco 10.00 give 40.00; otherwise it is 0.00.
                                If gFunMostra(mFunDR, "VlrCash", 0) > gFunMostra(mFunDR, "VlrTroco", 0) Then
                                    Dim vTemp As Decimal = Math.Round(gFunMostra(mFunDR, "VlrCash", 0) - gFunMostra(mFunDR, "VlrTroco", 0), 2)
                                    xmlChavWr.WriteString(gFunStrSubstitui(Format(vTemp, "0.00"), ",", "."))
                                Else
                                    xmlChavWr.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
                                End If

                                xmlChavWr.WriteEndElement()

                                ' When change exceeds cash, the difference becomes vTrocoTot and
                                ' is written as vTroco after all payment lines.
                                If gFunMostra(mFunDR, "VlrTroco", 0) > gFunMostra(mFunDR, "VlrCash", 0) Then
                                    vTrocoTot = Math.Round(gFunMostra(mFunDR, "VlrTroco", 0) - gFunMostra(mFunDR, "VlrCash", 0), 2)
                                End If

                                xmlChavWr.WriteEndElement()
                            End If

                        End If
                        mFunDR.Close()
                    End If
                End If

                '
                ' Cartão
                '
                Dim mContLinha3 As Integer = 0
                Dim mCodRec2 As String
                ' Four card lines, suffixes 00 to 03, are looked up; each key reads only its first
                ' row and is skipped when VlrTotal is not positive.
                Do
                    mCodRec2 = "PV" & Format(vSeqRegPed, "0000000") & "3" & Format(mContLinha3, "00")

                    mSqlStr = ""
                    mSqlStr = mSqlStr & "SELECT "
                    mSqlStr = mSqlStr & "   B.FlaTipo,  "
                    mSqlStr = mSqlStr & "   A.* "
                    mSqlStr = mSqlStr & "FROM  "
                    mSqlStr = mSqlStr & "   FinOprRecCV A "
                    mSqlStr = mSqlStr & "   LEFT JOIN SysOpCartao B ON B.SeqReg = A.CodCart "
                    mSqlStr = mSqlStr & "WHERE "
                    mSqlStr = mSqlStr & "   A.SeqEmp = " & Trim(gnSeqEmp) & " AND "
                    mSqlStr = mSqlStr & "   A.CodLoj = " & Trim(mCodLoj) & " AND "
                    mSqlStr = mSqlStr & "   A.CodRec = '" & mCodRec2 & "' "

                    If gSubOpenDynaset(mFunCmd, mSqlStr, mFunDR) Then
                        If mFunDR.Read = True Then
                            ' Each card row becomes its own detPag with the full VlrTotal of that
                            ' row.
                            If gFunMostra(mFunDR, "VlrTotal", 0) > 0 Then

                                xmlChavWr.WriteStartElement("detPag")

                                xmlChavWr.WriteStartElement("indPag")
                                xmlChavWr.WriteString("0")
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteStartElement("tPag")
                                ' FlaTipo "C" writes tPag 03, any other value, including a missing
                                ' card type, writes 04.
                                If gFunMostra(mFunDR, "FlaTipo", "") = "C" Then
                                    xmlChavWr.WriteString("03")
                                Else
                                    xmlChavWr.WriteString("04")
                                End If
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteStartElement("vPag")
                                xmlChavWr.WriteString(gFunStrSubstitui(Format(gFunMostra(mFunDR, "VlrTotal", 0), "0.00"), ",", "."))
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteStartElement("card")
                                xmlChavWr.WriteStartElement("tpIntegra")
                                ' FlaTEF 1 writes tpIntegra 1, anything else 2.
                                If gFunMostra(mFunDR, "FlaTEF", 0) = 1 Then
                                    xmlChavWr.WriteString("1")
                                Else
                                    xmlChavWr.WriteString("2")
                                End If
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteStartElement("tBand")
                                ' Brand is found by substring of the card name, first match wins,
                                ' and Option Compare Text makes InStr case-insensitive, so "Visa
                                ' Electron" gives 01. A name containing none of the listed words
                                ' gives 99.
                                If InStr(gFunMostra(mFunDR, "NomeCartao", ""), "VISA") > 0 Then
                                    xmlChavWr.WriteString("01")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "MASTER") > 0 Then
                                    xmlChavWr.WriteString("02")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "AMEX") > 0 Or InStr(gFunMostra(mFunDR, "NomeCartao", ""), "AMERI") > 0 Then
                                    xmlChavWr.WriteString("03")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "SORO") > 0 Then
                                    xmlChavWr.WriteString("04")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "DINER") > 0 Then
                                    xmlChavWr.WriteString("05")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "ELO") > 0 Then
                                    xmlChavWr.WriteString("06")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "HIPER") > 0 Then
                                    xmlChavWr.WriteString("07")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "AURA") > 0 Then
                                    xmlChavWr.WriteString("08")
                                ElseIf InStr(gFunMostra(mFunDR, "NomeCartao", ""), "CABAL") > 0 Then
                                    xmlChavWr.WriteString("09")
                                Else
                                    xmlChavWr.WriteString("99")
                                End If
                                xmlChavWr.WriteEndElement()

                                ' cAut is written only when an authorization code exists.
                                If gFunMostra(mFunDR, "Autoriz", "") <> "" Then
                                    xmlChavWr.WriteStartElement("cAut")
                                    xmlChavWr.WriteString(gFunMostra(mFunDR, "Autoriz", ""))
                                    xmlChavWr.WriteEndElement()
                                End If
                                xmlChavWr.WriteEndElement()

                                xmlChavWr.WriteEndElement()

                            End If
                        End If
                        mFunDR.Close()
                    End If
                    ' The Loop While condition stops after suffix 03, giving exactly four lookups.
                    mContLinha3 = mContLinha3 + 1

                Loop While mContLinha3 < 4

                '
                ' Cheque
                '
                Dim mCodRec4 As String = "PV" & Format(vSeqRegPed, "0000000") & "2"

                ' All cheque rows for the order are summed into one detPag with tPag 02; no line
                ' is written when the sum is zero.
                mSqlStr = ""
                mSqlStr = mSqlStr & "SELECT "
                mSqlStr = mSqlStr & "   CodMov, "
                mSqlStr = mSqlStr & "   CodSeq, "
                mSqlStr = mSqlStr & "   Data, "
                mSqlStr = mSqlStr & "   Valor, "
                mSqlStr = mSqlStr & "   CodBco, "
                mSqlStr = mSqlStr & "   CodCheque "
                mSqlStr = mSqlStr & "FROM "
                mSqlStr = mSqlStr & "   FinOprRecCheque "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqEmp = " & Trim(gnSeqEmp) & " AND "
                mSqlStr = mSqlStr & "   CodLoj = " & Trim(mCodLoj) & " AND "
                mSqlStr = mSqlStr & "   CodRec = '" & mCodRec4 & "' "
                mSqlStr = mSqlStr & "ORDER BY "
                mSqlStr = mSqlStr & "   CodSeq "

                ' Rows are read in CodSeq order, though only their sum is used.
                If gSubOpenDynaset(mFunCmd, mSqlStr, mFunDR) Then
                    Dim vValorCheque As Decimal = 0
                    Do Until mFunDR.Read = False
                        vValorCheque = vValorCheque + gFunMostra(mFunDR, "Valor", 0)
                    Loop
                    mFunDR.Close()
                    If vValorCheque > 0 Then

                        xmlChavWr.WriteStartElement("detPag")

                        xmlChavWr.WriteStartElement("indPag")
                        xmlChavWr.WriteString("0")
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteStartElement("tPag")
                        xmlChavWr.WriteString("02")
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteStartElement("vPag")
                        xmlChavWr.WriteString(gFunStrSubstitui(Format(vValorCheque, "0.00"), ",", "."))
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteEndElement()

                    End If
                End If

                '
                ' Boleto
                '
                Dim mCodRec5 As String = "PV" & Format(vSeqRegPed, "0000000") & "1"

                ' Boleto rows are summed into one detPag with tPag 15; no line is written when the
                ' sum is zero.
                mSqlStr = ""
                mSqlStr = mSqlStr & "SELECT "
                mSqlStr = mSqlStr & "   CodMov, "
                mSqlStr = mSqlStr & "   CodSeq, "
                mSqlStr = mSqlStr & "   Data, "
                mSqlStr = mSqlStr & "   Valor, "
                mSqlStr = mSqlStr & "   '' AS CodCheque, "
                mSqlStr = mSqlStr & "   FlaTipo , "
                mSqlStr = mSqlStr & "   DtaDep "
                mSqlStr = mSqlStr & "FROM "
                mSqlStr = mSqlStr & "   FinOprRecCobr "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqEmp = " & Trim(gnSeqEmp) & " AND "
                mSqlStr = mSqlStr & "   CodLoj = " & Trim(mCodLoj) & " AND "
                mSqlStr = mSqlStr & "   CodRec = '" & mCodRec5 & "' "
                mSqlStr = mSqlStr & "ORDER BY "
                mSqlStr = mSqlStr & "   CodSeq "

                If gSubOpenDynaset(mFunCmd, mSqlStr, mFunDR) Then
                    Dim vValorBoleto As Decimal = 0
                    Do Until mFunDR.Read = False
                        vValorBoleto = vValorBoleto + gFunMostra(mFunDR, "Valor", 0)
                    Loop
                    mFunDR.Close()

                    If vValorBoleto > 0 Then

                        xmlChavWr.WriteStartElement("detPag")

                        xmlChavWr.WriteStartElement("indPag")
                        xmlChavWr.WriteString("0")
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteStartElement("tPag")
                        xmlChavWr.WriteString("15")
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteStartElement("vPag")
                        xmlChavWr.WriteString(gFunStrSubstitui(Format(vValorBoleto, "0.00"), ",", "."))
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteEndElement()

                    End If

                End If

                '
                ' Convenio
                '
                Dim mCodRec6 As String = "PV" & Format(vSeqRegPed, "0000000") & "5"

                ' Convenio rows use the bare type digit 5, without line suffix, and are summed
                ' into one detPag with tPag 05.
                mSqlStr = ""
                mSqlStr = mSqlStr & "SELECT "
                mSqlStr = mSqlStr & "   CodMov, "
                mSqlStr = mSqlStr & "   CodSeq, "
                mSqlStr = mSqlStr & "   Data, "
                mSqlStr = mSqlStr & "   Valor, "
                mSqlStr = mSqlStr & "   AutzVale, "
                mSqlStr = mSqlStr & "   '' AS CodCheque, "
                mSqlStr = mSqlStr & "   FlaTipo , "
                mSqlStr = mSqlStr & "   DtaDep "
                mSqlStr = mSqlStr & "FROM "
                mSqlStr = mSqlStr & "   FinOprRecCobr "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqEmp = " & Trim(gnSeqEmp) & " AND "
                mSqlStr = mSqlStr & "   CodLoj = " & Trim(mCodLoj) & " AND "
                mSqlStr = mSqlStr & "   CodRec = '" & mCodRec6 & "' "
                mSqlStr = mSqlStr & "ORDER BY "
                mSqlStr = mSqlStr & "   CodSeq "

                If gSubOpenDynaset(mFunCmd, mSqlStr, mFunDR) Then
                    Dim vValorConvenio As Decimal = 0
                    Do Until mFunDR.Read = False
                        vValorConvenio = vValorConvenio + gFunMostra(mFunDR, "Valor", 0)
                    Loop
                    mFunDR.Close()
                    If vValorConvenio > 0 Then

                        xmlChavWr.WriteStartElement("detPag")

                        xmlChavWr.WriteStartElement("indPag")
                        xmlChavWr.WriteString("0")
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteStartElement("tPag")
                        xmlChavWr.WriteString("05")
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteStartElement("vPag")
                        xmlChavWr.WriteString(gFunStrSubstitui(Format(vValorConvenio, "0.00"), ",", "."))
                        xmlChavWr.WriteEndElement()

                        xmlChavWr.WriteEndElement()
                    End If
                End If

                ' A return credit becomes its own detPag with tPag 05 for its full value, even
                ' when part of it was counted as change above.
                If mValorCupDev > 0 Then

                    xmlChavWr.WriteStartElement("detPag")

                    xmlChavWr.WriteStartElement("indPag")
                    xmlChavWr.WriteString("0")
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("tPag")
                    xmlChavWr.WriteString("05")
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteStartElement("vPag")
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(mValorCupDev, "0.00"), ",", "."))
                    xmlChavWr.WriteEndElement()

                    xmlChavWr.WriteEndElement()

                End If

                Dim mCodRec As String = "PV" & Format(vSeqRegPed, "0000000") & "6" & Format(1, "00")

                mSqlStr = ""
                mSqlStr = mSqlStr & "SELECT "
                mSqlStr = mSqlStr & "   * "
                mSqlStr = mSqlStr & "FROM  "
                mSqlStr = mSqlStr & "   FinOprRecibo "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqEmp = " & Trim(gnSeqEmp) & " AND "
                mSqlStr = mSqlStr & "   CodLoj = " & Trim(mCodLoj) & " AND "
                mSqlStr = mSqlStr & "   CodRec = '" & mCodRec & "'  "

                If gSubOpenDynaset(mFunCmd, mSqlStr, mFunDR) Then
                    If mFunDR.Read = True Then
                        ' Only the first row is read, and only a positive VlrRec produces a line.
                        If gFunMostra(mFunDR, "VlrRec", 0) > 0 Then

                            xmlChavWr.WriteStartElement("detPag")

                            xmlChavWr.WriteStartElement("indPag")
                            xmlChavWr.WriteString("0")
                            xmlChavWr.WriteEndElement()

                            xmlChavWr.WriteStartElement("tPag")
                            xmlChavWr.WriteString("17")
                            xmlChavWr.WriteEndElement()

                            xmlChavWr.WriteStartElement("vPag")
                            xmlChavWr.WriteString(gFunStrSubstitui(Format(gFunMostra(mFunDR, "VlrRec", 0), "0.00"), ",", "."))
                            xmlChavWr.WriteEndElement()

                            xmlChavWr.WriteEndElement()
                        End If
                    End If
                    mFunDR.Close()
                End If

                ' vTroco is written after every detPag, inside pag, and only when positive.
                If vTrocoTot > 0 Then
                    xmlChavWr.WriteStartElement("vTroco")
                    xmlChavWr.WriteString(gFunStrSubstitui(Format(vTrocoTot, "0.00"), ",", "."))
                    xmlChavWr.WriteEndElement()
                End If
                mFunCmd.Close()

                xmlChavWr.WriteEndElement()
            Else
                ' Without vFlaCompleto the payment is a single cash line of the invoice total, so
                ' it always equals vNF.
                xmlChavWr.WriteStartElement("pag")
                xmlChavWr.WriteStartElement("detPag")
                xmlChavWr.WriteStartElement("indPag")
                xmlChavWr.WriteString("0")
                xmlChavWr.WriteEndElement()
                xmlChavWr.WriteStartElement("tPag")
                xmlChavWr.WriteString("01")
                xmlChavWr.WriteEndElement()
                xmlChavWr.WriteStartElement("vPag")
                xmlChavWr.WriteString(gFunStrSubstitui(Format(vTotalNota, "0.00"), ",", "."))
                xmlChavWr.WriteEndElement()

                xmlChavWr.WriteEndElement()
                xmlChavWr.WriteEndElement()
            End If
            '
            ' Lança as informações adicionais
            '
            Dim mMsgNota As String = ""
            ' The message uses "#,##0.00" under the current culture, so 1234.5 appears as
            ' "1.234,50" in a comma-decimal culture. It is added only when the federal sum is
            ' positive and always mentions the state sum, even when that is zero.
            If vVlrTotTribItem_Federal > 0 Then
                mMsgNota = mMsgNota & "Trib aprox R$: " & Format(vVlrTotTribItem_Federal, "#,##0.00") & " Federal e R$ " & Format(vVlrTotTribItem_Estadual, "#,##0.00") & " Estadual. "
                mMsgNota = mMsgNota & "Fonte: IBPT " & mIBPT_chave
            End If

            ' infAdic is written only for a non-empty message.
            If Trim(gFunRetHTML(mMsgNota)) <> "" Then
                xmlChavWr.WriteStartElement("infAdic")
                If Trim(gFunRetHTML(mMsgNota)) <> "" Then
                    xmlChavWr.WriteStartElement("infCpl")
                    xmlChavWr.WriteString(gFunRetHTML(mMsgNota))
                    xmlChavWr.WriteEndElement()
                End If
                xmlChavWr.WriteEndElement()
            End If

            ' infRespTec values are fixed text written through gFunRetHTML, not read from
            ' settings.
            xmlChavWr.WriteStartElement("infRespTec")
            xmlChavWr.WriteStartElement("CNPJ")
            xmlChavWr.WriteString(gFunRetHTML("00000000000000"))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("xContato")
            xmlChavWr.WriteString(gFunRetHTML("FULANO DE TAL"))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("email")
            xmlChavWr.WriteString(gFunRetHTML("suporte@software.example"))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteStartElement("fone")
            xmlChavWr.WriteString(gFunRetHTML("11900000000"))
            xmlChavWr.WriteEndElement()
            xmlChavWr.WriteEndElement()

            ' The writer must be flushed and closed before the file is reopened below, or the text
            ' read for signing would be incomplete.
            xmlChavWr.Flush()
            xmlChavWr.Close()

            ' Retorna o arquivo gerado
            r = File.OpenText(mpathCertif & "\Gerados\" & mArquivoXML)
            ' The whole unsigned NFe is read back as text because Assinar works on a string and
            ' returns the signed string in XMLStringAssinado.
            Dim nfeXMLString As String = r.ReadToEnd()
            r.Close()

            ' Signing objects used only in this send path; the polling path creates its own pair.
            Dim pAss As New AssinaXML.AssinaturaDigital
            Dim pCertif As New AssinaXML.Certificado

            Dim mNomCertificado As String = ""           'Nome do certificado

            '
            ' Nome do certificado
            '
            mNomCertificado = gFunPegaRegistro("cert_NFCe", "", gnSeqEmp)
            ' The certificate is looked up by the name saved under cert_NFCe for the company; on
            ' success with no saved name, its serial number is saved below so later runs pick the
            ' same certificate.
            x509 = pCertif.BuscaNroSerie(mNomCertificado, xSerialNumber)
            ' On certificate failure the order gets SAT_Status 4, StatusNFE 0 and the text in
            ' MotivoNFe, and the saved name is cleared so the next attempt looks up a certificate
            ' anew.
            If xSerialNumber <> "" Then
                mSqlStr = ""
                mSqlStr = mSqlStr & "UPDATE "
                mSqlStr = mSqlStr & "   StMovPedVenda "
                mSqlStr = mSqlStr & "SET "
                mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                ' Every update in this function that records a failure or pending state keeps
                ' StatusNFE 7 unchanged; only the two authorization updates overwrite it with 99.
                mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 0 END , "
                mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa(xSerialNumber) & "' "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "
                Call gSubExecutaSQL(gDbSys, mSqlStr, True)
                gDbSys.Close()
                Call gFunGravaRegistro("cert_NFCe", "", gnSeqEmp)
                gFunTransmiteNFCe = False
                vMsgErro = "Erro na assinatura eletronica: " & xSerialNumber
                Exit Function
            End If

            ' Assinar returning 0 is the success case; the element name "infNFe" chooses what is
            ' signed.
            If pAss.Assinar(nfeXMLString, "infNFe", x509, "") = 0 Then
                ' The lot id is the current time to the second, 14 digits, and is stored in idLote
                ' once the receipt comes back.
                mCodLoteI = Trim(Format(Now, "yyyyMMddHHmmss"))
                mArquivoLote = mCodLoteI & "-env-lote.xml"

                Dim mUrl_QRCode As String = gURL_ConsultaQRCode & "?"
                Dim mParamQR As String = ""
                Dim mHashQR As String = ""

                Dim mResultado As Object = New Object
                ' gFunPegaXML returns the whole Signature element including its tags, and is
                ' applied again to reach DigestValue.
                mResultado = gFunPegaXML(pAss.XMLStringAssinado, "Signature")

                Dim mDigVal As String = gFunPegaXML(mResultado, "DigestValue")
                ' "<DigestValue>" is 13 characters, so starting at character 14 drops the opening
                ' tag.
                mDigVal = Mid(mDigVal, 14)

                ' "</DigestValue>" is 14 characters, so cutting 14 from the end leaves just the
                ' digest text.
                mDigVal = Mid(mDigVal, 1, Len(mDigVal) - 14)

                ' The QR text is the URL, "?p=", then key, "2", tpAmb and the token id separated
                ' by "|", then "|" and the hash.
                mUrl_QRCode = gURL_ConsultaQRCode & "?p="

                mParamQR = ""
                ' Example parameter before hashing: the 44-digit key, then "|2|2|1" for
                ' homologation with token "000001".
                mParamQR = mParamQR & mIdentificador & "|"
                mParamQR = mParamQR & "2" & "|"
                'Ambiente
                mParamQR = mParamQR & mnTipAmb & "|"
                ' Código da identificação do CSC
                mParamQR = mParamQR & Trim(Val(gcIdToken))

                ' EncriptSha1 runs over the parameter string with gCSC appended; the CSC itself is
                ' not added to mParamQR.
                mHashQR = EncriptSha1(mParamQR & gCSC)
                mParamQR = mParamQR & "|" & mHashQR
                mQRCode = mUrl_QRCode & mParamQR

                ' The signed Gerados file is rebuilt by hand: NFe root, signed infNFe, infNFeSupl
                ' with the QR code in CDATA and the query URL, then Signature. infNFeSupl must
                ' stay between infNFe and Signature.
                Dim objWriter As StreamWriter = File.CreateText(mpathCertif & "\Gerados\" & mArquivoXML)
                objWriter.Write("<NFe xmlns=""http://www.portalfiscal.inf.br/nfe"">")
                objWriter.Write(gFunPegaXML(pAss.XMLStringAssinado, "infNFe"))

                ' CDATA lets the "&" and "|" characters of the QR URL pass without escaping.
                objWriter.Write("<infNFeSupl><qrCode><![CDATA[" & mQRCode & "]]></qrCode><urlChave>" & gURL_ConsultaNFCe & "</urlChave></infNFeSupl>")

                objWriter.Write(gFunPegaXML(pAss.XMLStringAssinado, "Signature"))
                objWriter.Write("</NFe>")
                objWriter.Close()

                ' The lot file repeats the same NFe inside enviNFe with the XML declaration; this
                ' file, not the Gerados one, is validated and sent.
                objWriter = File.CreateText(mpathCertif & "\Temporario\" & mArquivoLote)
                objWriter.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                objWriter.Write("<enviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00"">")
                objWriter.Write("<idLote>" & mCodLoteI & "</idLote>")
                ' indSinc 1 asks for a synchronous answer, which is why the reply below can
                ' already carry the protocol under status 104.
                objWriter.Write("<indSinc>1</indSinc>")
                objWriter.Write("<NFe xmlns=""http://www.portalfiscal.inf.br/nfe"">")
                objWriter.Write(gFunPegaXML(pAss.XMLStringAssinado, "infNFe"))

                objWriter.Write("<infNFeSupl><qrCode><![CDATA[" & mQRCode & "]]></qrCode><urlChave>" & gURL_ConsultaNFCe & "</urlChave></infNFeSupl>")

                objWriter.Write(gFunPegaXML(pAss.XMLStringAssinado, "Signature"))
                objWriter.Write("</NFe>")
                objWriter.Write("</enviNFe>")
                objWriter.Close()
            Else
                ' A signing failure records the helper's message on the order with SAT_Status 4
                ' and returns False; the fiscal number stays assigned.
                mSqlStr = ""
                mSqlStr = mSqlStr & "UPDATE "
                mSqlStr = mSqlStr & "   StMovPedVenda "
                mSqlStr = mSqlStr & "SET "
                mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 0 END , "
                mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa("Erro na assinatura eletronica: " & pAss.mensagemResultado) & "' "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "
                Call gSubExecutaSQL(gDbSys, mSqlStr, True)
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Erro na assinatura eletronica: " & pAss.mensagemResultado
                Exit Function
            End If

            ' The certificate's serial number is saved only after a successful signature, so a
            ' failed lookup never stores a name.
            If mNomCertificado = "" Then
                mNomCertificado = x509.SerialNumber
                Call gFunGravaRegistro("cert_NFCe", mNomCertificado, gnSeqEmp)
            End If

            '
            ' Pegar o xsd direto do programa executando
            '
            xPath_Schemas = "schemas\v4.00\enviNFe_v4.00.xsd"

            ' The lot is checked against the enviNFe schema before sending; msErroStrCen carries
            ' the validation text, cut to 255 characters for MotivoNFe.
            If mFunValidaXML(mpathCertif & "\Temporario\" & mArquivoLote, mpathProg & "\" & xPath_Schemas) = False Then
                mSqlStr = ""
                mSqlStr = mSqlStr & "UPDATE "
                mSqlStr = mSqlStr & "   StmovPedVenda "
                mSqlStr = mSqlStr & "SET "
                mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 0 END , "
                ' Mid keeps the first 255 characters so the text fits MotivoNFe; gFunTrataAspa is
                ' applied after the cut.
                mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa(Mid("Erro na validação do XML (" & xPath_Schemas & "): " & msErroStrCen, 1, 255)) & "' "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "
                Call gSubExecutaSQL(gDbSys, mSqlStr, True)
                gDbSys.Close()

                gFunTransmiteNFCe = False
                vMsgErro = "Erro na validação do XML " & xPath_Schemas & "): " & msErroStrCen
                Exit Function
            End If

            '
            ' Grava a chave de acesso e o tipo de emissão
            '
            mSqlStr = ""
            ' Key and tpEmis are stored with StatusNFE 5 before sending, so the key is already on
            ' the order if the call throws.
            mSqlStr = mSqlStr & "UPDATE "
            mSqlStr = mSqlStr & "   StMovPedVenda "
            mSqlStr = mSqlStr & "SET "
            mSqlStr = mSqlStr & "   StatusNFE = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
            mSqlStr = mSqlStr & "   ChaveAcesso  = '" & gFunTrataAspa(mIdentificador) & "', "
            mSqlStr = mSqlStr & "   tpEmis = '" & gFunTrataAspa(vtpEmis) & "' "
            mSqlStr = mSqlStr & "WHERE "
            mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "

            gSubExecutaSQL(gDbSys, mSqlStr, True)

            Dim xmlntCons As New System.Xml.XmlDocument

            ' The lot is loaded into a DOM because the service methods take the DocumentElement.
            xmlntCons.Load(mpathCertif & "\Temporario\" & mArquivoLote)

            Dim webServiceRecepcao As Object = New Object

            ' "PR" uses NfeAutorizacao3; every other state, including "GO", uses NfeAutorizacao4.
            ' The late-bound Object calls below depend on Option Strict being off.
            If mCodUF = "PR" Then
                webServiceRecepcao = New NfeAutorizacao3
            ElseIf mCodUF = "GO" Then
                webServiceRecepcao = New NfeAutorizacao4
            Else
                webServiceRecepcao = New NfeAutorizacao4
            End If

            ' The signing certificate is also the client certificate for the TLS connection to the
            ' service.
            webServiceRecepcao.ClientCertificates.Add(x509)

            Dim statusServico As String = String.Empty

            Try
                Dim retorno2 As Object = New Object

                If mCodUF = "PR" Then
                    retorno2 = webServiceRecepcao.nfeAutorizacaoLote(xmlntCons.DocumentElement)
                Else
                    retorno2 = webServiceRecepcao.nfeAutorizacaoLote(xmlntCons.DocumentElement)
                End If

                ' Item(0) is the status of the lot answer; when the lot was processed (104) the
                ' protocol's own status is Item(1).
                Dim v_cStat As String = retorno2.GetElementsByTagName("cStat").Item(0).InnerText
                Dim v_xMotivo As String = retorno2.GetElementsByTagName("xMotivo").Item(0).InnerText

                ' 103 means the lot was received and a receipt issued: nRec, tMed, idLote and the
                ' receive time are stored with StatusNFE 10, and the function then falls into the
                ' polling block because mNumRecibo is now set and mProtNfe empty.
                If v_cStat = "103" Then

                    ' mNumRecibo must be set here, because the polling block after this If is
                    ' entered only when it is non-empty.
                    mNumRecibo = retorno2.GetElementsByTagName("nRec").Item(0).InnerText
                    mTempoMedio = Val(retorno2.GetElementsByTagName("tMed").Item(0).InnerText)

                    mSqlStr = ""
                    mSqlStr = mSqlStr & "UPDATE "
                    mSqlStr = mSqlStr & "   StMovPedVenda "
                    mSqlStr = mSqlStr & "SET "
                    mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                    mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 10 END , "
                    mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa(v_xMotivo) & "', "
                    mSqlStr = mSqlStr & "   ChaveAcesso = '" & gFunTrataAspa(mIdentificador) & "', "
                    mSqlStr = mSqlStr & "   tpEmis        = '" & gFunTrataAspa(vtpEmis) & "', "
                    mSqlStr = mSqlStr & "   nRec          = '" & gFunTrataAspa(mNumRecibo) & "', "
                    ' dhRecbto is parsed with DateValue and TimeValue and rewritten as "yyyyMMdd
                    ' HH:mm:ss" for the datetime column.
                    mSqlStr = mSqlStr & "   dtaRec        = '" & Format(DateValue(retorno2.GetElementsByTagName("dhRecbto").Item(0).InnerText), "yyyyMMdd") & " " & Format(TimeValue(retorno2.GetElementsByTagName("dhRecbto").Item(0).InnerText), "HH:mm:ss") & "', "
                    mSqlStr = mSqlStr & "   tMed          = " & Trim(mTempoMedio) & ", "
                    mSqlStr = mSqlStr & "   idLote        = '" & Trim(mCodLoteI) & "', "
                    mSqlStr = mSqlStr & "   VersaoXML     = '" & mnVersao & "' "
                    mSqlStr = mSqlStr & "WHERE "
                    mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "

                    If gSubExecutaSQL(gDbSys, mSqlStr, True) = False Then
                        gDbSys.Close()
                        gFunTransmiteNFCe = False
                        vMsgErro = "Erro ao gravar o Recibo"
                        Exit Function
                    End If
                Else
                    '
                    ' Postou o processamento
                    '
                    If v_cStat = "104" Then
                        ' The raw InnerXml is kept so the infProt text can be cut out below for
                        ' the nfeProc file.
                        Dim retorno As String = retorno2.InnerXml
                        v_cStat = retorno2.GetElementsByTagName("cStat").Item(1).InnerText
                        v_xMotivo = retorno2.GetElementsByTagName("xMotivo").Item(1).InnerText
                        ' Status 100 and 204 are both handled as authorized; for 204 no digVal is
                        ' read and MotivoNFe gets a fixed text instead of the service's reason.
                        If v_cStat = "100" Or v_cStat = "204" Then

                            Dim vDigVal As String = ""
                            ' Saved contingency text and time are cleared only after a
                            ' normal-emission authorization, so contingency invoices keep sharing
                            ' them until then.
                            If Not (vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7") Then
                                gFunGravaRegistro("cont_xJust", "", 1)
                                gFunGravaRegistro("cont_dhCont", "", 1)
                            End If
                            ' The first nProt in the answer is taken as the protocol number.
                            mProtNfe = retorno2.GetElementsByTagName("nProt").Item(0).InnerText
                            If v_cStat = "100" Then
                                vDigVal = retorno2.GetElementsByTagName("digVal").Item(0).InnerText
                            End If
                            Dim v_dhRecbto As String = retorno2.GetElementsByTagName("dhRecbto").Item(0).InnerText

                            mSqlStr = ""
                            mSqlStr = mSqlStr & "UPDATE "
                            mSqlStr = mSqlStr & "   StMovPedVenda "
                            mSqlStr = mSqlStr & "SET "
                            ' SAT_Status 5 and StatusNFE 99 are set unconditionally, also
                            ' replacing status 7.
                            mSqlStr = mSqlStr & "   SAT_Status    = 5 , "
                            mSqlStr = mSqlStr & "   StatusNFE     = 99, "
                            mSqlStr = mSqlStr & "   DigVal        = '" & gFunTrataAspa(vDigVal) & "', "
                            mSqlStr = mSqlStr & "   dhRecbto       = '" & Format(DateValue(v_dhRecbto), "yyyyMMdd") & " " & Format(TimeValue(v_dhRecbto), "HH:mm:ss") & "', "
                            mSqlStr = mSqlStr & "   vnProt        = '" & gFunTrataAspa(mProtNfe) & "', "
                            If v_cStat = "100" Then
                                mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa(v_cStat & "-" & v_xMotivo) & "', "
                            Else
                                ' For 204 the stored reason is written as if the invoice had just
                                ' been authorized.
                                mSqlStr = mSqlStr & "   MotivoNFe     = '100-Autorizado o uso da NF-e', "
                            End If
                            mSqlStr = mSqlStr & "   QRCode        = '" & gFunTrataAspa(mQRCode) & "', "
                            If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
                                mSqlStr = mSqlStr & "  ContxJust  = '" & gFunTrataAspa(vcont_xJust) & "' , "
                                mSqlStr = mSqlStr & "  ContdhCont = '" & gFunTrataAspa(vcont_dhCont) & "' "
                            Else
                                mSqlStr = mSqlStr & " ContxJust  = NULL , "
                                mSqlStr = mSqlStr & " ContdhCont = NULL "
                            End If

                            mSqlStr = mSqlStr & "WHERE "
                            mSqlStr = mSqlStr & "   SeqReg = " & Trim(vSeqRegPed) & " "

                            gSubExecutaSQL(gDbSys, mSqlStr, True)

                            ' The signed Gerados file, with infNFeSupl, is read again so it can be
                            ' wrapped in nfeProc.
                            nfeXMLString = ""
                            r = File.OpenText(mpathCertif & "\Gerados\" & mArquivoXML)
                            nfeXMLString = r.ReadToEnd()
                            r.Close()

                            Dim mId As String = ""

                            ' "<infProt" is 8 characters, so Mid from 8 plus the skip past the
                            ' first ">" drops the opening tag and its attributes, and cutting 10
                            ' characters removes "</infProt>", leaving only the inner content.
                            retorno = gFunPegaXML(retorno, "infProt")
                            retorno = Strings.Mid(retorno, 8)
                            retorno = Strings.Mid(retorno, InStr(retorno, ">") + 1)
                            retorno = Strings.Mid(retorno, 1, Len(retorno) - (10))

                            ' "<nProt>" is 7 and "</nProt>" 8 characters, so the two Mid calls
                            ' leave the number, e.g. "135000000000001" becomes Id
                            ' "ID135000000000001".
                            mId = gFunPegaXML(retorno, "nProt")
                            mId = Strings.Mid(mId, 8)
                            mId = Strings.Mid(mId, 1, Len(mId) - 8)

                            mId = "ID" & mId

                            ' nfeProc is written by hand: declaration, nfeProc, the signed NFe,
                            ' then protNFe with infProt rebuilt around the extracted content.
                            Dim objWriter As StreamWriter = File.CreateText(mpathCertif & "\Autorizados\" & mArquivoXML)
                            objWriter.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            objWriter.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")
                            objWriter.Write(nfeXMLString)
                            objWriter.Write("<protNFe versao=""" & mnVersao & """>")
                            objWriter.Write("<infProt Id=""" & mId & """>")
                            objWriter.Write(retorno)
                            objWriter.Write("</infProt>")
                            objWriter.Write("</protNFe>")
                            objWriter.Write("</nfeProc>")

                            objWriter.Close()

                            xPath_Schemas = "schemas\v4.00\procNFe_v4.00.xsd"

                            ' A schema failure here only shows a message box; the order is already
                            ' marked authorized and the function still returns True.
                            If mFunValidaXML(mpathCertif & "\Autorizados\" & mArquivoXML, mpathProg & "\" & xPath_Schemas) = False Then
                                MsgBox("Erro na validação do XML (" & xPath_Schemas & "): " & msErroStrCen)
                            Else

                                ' Only a valid nfeProc is stored with mSubGravaXMLNFCeAut and
                                ' printed; any printing exception is swallowed so it cannot change
                                ' the result.
                                Call mSubGravaXMLNFCeAut(vSeqRegPed, mpathCertif & "\Autorizados\" & mArquivoXML)
                                Try
                                    If vFlaCompleto = False Then
                                        gFunImprimeNFCe(vSeqRegPed, vLogin, vSenha, vMsgErro)
                                    End If
                                Catch errPrt As Exception

                                End Try
                            End If

                            System.Net.ServicePointManager.SecurityProtocol = _
                            System.Net.SecurityProtocolType.Tls12

                            ' This remote check sends the emitter's CNPJ, name, phone, e-mail and
                            ' program version; it sits inside the outer Try, so an exception from
                            ' it is handled by the Catch below.
                            Dim wsEmpDoValidaEmpresa As New br.com.sydevik.www2.validaempresa
                            wsEmpDoValidaEmpresa.verificaCNPJ4(mCnpjCpfFil, mNomFil, mNumTelFil, mEmailFrom, vVerPro, 1)

                            gDbSys.Close()
                            gFunTransmiteNFCe = True

                            Exit Function

                        Else
                            '
                            ' Formação do XML está incorreta
                            '
                            mSqlStr = ""
                            ' A processed lot whose protocol status is neither 100 nor 204 is
                            ' recorded with StatusNFE 5, the status and reason in MotivoNFe, and
                            ' VersaoXML cleared.
                            mSqlStr = mSqlStr & "UPDATE "
                            mSqlStr = mSqlStr & "   StMovPedVenda "
                            mSqlStr = mSqlStr & "SET "
                            mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                            mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                            mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa(v_cStat & "-" & v_xMotivo) & "', "
                            mSqlStr = mSqlStr & "   VersaoXML     = NULL "
                            mSqlStr = mSqlStr & "WHERE "
                            mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "

                            gSubExecutaSQL(gDbSys, mSqlStr, True)

                            gDbSys.Close()
                            gFunTransmiteNFCe = False

                            vMsgErro = v_cStat & "-" & v_xMotivo

                            Exit Function
                        End If
                    Else
                        'Formação do xml não foi validada pela Sefaz
                        mSqlStr = ""
                        ' Any lot status other than 103 and 104 is recorded the same way and
                        ' returns the status and reason in vMsgErro.
                        mSqlStr = mSqlStr & "UPDATE "
                        mSqlStr = mSqlStr & "   StMovPedVenda "
                        mSqlStr = mSqlStr & "SET "
                        mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                        mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                        mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa(v_cStat & "-" & v_xMotivo) & "', "
                        mSqlStr = mSqlStr & "   VersaoXML     = NULL "
                        mSqlStr = mSqlStr & "WHERE "
                        mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "

                        gSubExecutaSQL(gDbSys, mSqlStr, True)

                        gDbSys.Close()
                        gFunTransmiteNFCe = False

                        vMsgErro = v_cStat & "-" & v_xMotivo

                        Exit Function
                    End If
                End If
            Catch ex As Exception
                ' Exceptions from the send, from parsing the answer or from the later steps in
                ' this Try are stored as "Envio Lote : " plus the message.
                mSqlStr = ""
                mSqlStr = mSqlStr & "UPDATE "
                mSqlStr = mSqlStr & "   StMovPedVenda "
                mSqlStr = mSqlStr & "SET "
                mSqlStr = mSqlStr & "   SAT_Status    = 4 , "
                mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa("Envio Lote : " & ex.Message) & "', "
                mSqlStr = mSqlStr & "   VersaoXML     = NULL "
                mSqlStr = mSqlStr & "WHERE "
                mSqlStr = mSqlStr & "   SeqReg = " & Str(vSeqRegPed) & " "
                gSubExecutaSQL(gDbSys, mSqlStr, True)
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Envio Lote : " & ex.Message
                Exit Function
            End Try
        Else
            ' Order with a pending receipt: nothing is rebuilt, the stored nRec is polled below.
            mDynacase.Close()
            mFunDbSys.Close()
            '
            ' Verifica a versão em que a NFCe foi emitida
            '
            If mnVersao <> mVersaoXML Then
                ' An order whose stored VersaoXML differs from the configured version is refused;
                ' a null VersaoXML read as "1.10" also fails this check under version 4.00.
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Atenção, NFCe emitida na versão " & mVersaoXML & " não poderá ser processada na versão " & mnVersao & " "
                Exit Function
            End If

            Dim pAss As New AssinaXML.AssinaturaDigital
            Dim pCertif As New AssinaXML.Certificado

            Dim mNomCertificado As String = ""           'Nome do certificado

            '
            ' Nome do certificado
            '
            mNomCertificado = gFunPegaRegistro("cert_NFCe", "", gnSeqEmp)

            ' The certificate is reloaded here because the polling service also needs it as client
            ' certificate.
            x509 = pCertif.BuscaNroSerie(mNomCertificado, xSerialNumber)

            ' Unlike the send path, this path clears the saved certificate name without updating
            ' the order row.
            If xSerialNumber <> "" Then
                gFunGravaRegistro("cert_NFCe", "", gnSeqEmp)
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Erro na assinatura eletronica: " & xSerialNumber
                Exit Function
            End If
        End If

        ' This block runs when a receipt is held without a protocol.
        ' It builds a consReciNFe from mNumRecibo and queries it until an answer is final.
        If mNumRecibo <> "" And mProtNfe = "" Then

            ' Executa a função consultar lote

            Call mSubPausa(2)

            ' Attempt counter for the receipt query; the loop exits with an error once it reaches
            ' 5.
            Dim mCont As Integer = 0

            ' The request file name is the receipt number plus "-pro-rec.xml" in Temporario.
            mArquivoRec = mNumRecibo & "-pro-rec.xml"

            ' cria um xml de consulta
            Dim xmlnt As New System.Xml.XmlTextWriter(mpathCertif & "\Temporario\" & mArquivoRec, System.Text.Encoding.UTF8)

            ' XmlTextWriter writes the declaration itself; xmlns is written as a plain attribute,
            ' so child elements are in the default namespace.
            xmlnt.WriteStartDocument()
            xmlnt.Formatting = System.Xml.Formatting.None
            xmlnt.Indentation = 0

            xmlnt.WriteStartElement("consReciNFe")
            xmlnt.WriteAttributeString("xmlns", "http://www.portalfiscal.inf.br/nfe")
            xmlnt.WriteAttributeString("versao", mnVersao)

            xmlnt.WriteStartElement("tpAmb")
            xmlnt.WriteString(mnTipAmb)
            xmlnt.WriteEndElement()

            xmlnt.WriteStartElement("nRec")
            xmlnt.WriteString(mNumRecibo)
            xmlnt.WriteEndElement()

            xmlnt.WriteEndElement()

            xmlnt.Flush()
            xmlnt.Close()

            xPath_Schemas = "schemas\v4.00\consReciNFe_v4.00.xsd"

            ' The request is checked against the consReciNFe schema before the first query.
            If mFunValidaXML(mpathCertif & "\Temporario\" & mArquivoRec, mpathProg & "\" & xPath_Schemas) = False Then
                gDbSys.Close()
                gFunTransmiteNFCe = False
                vMsgErro = "Erro na validação do XML (" & xPath_Schemas & "): " & msErroStrCen
                Exit Function
            End If

            r = File.OpenText(mpathCertif & "\Temporario\" & mArquivoRec)
            xmlStr = r.ReadToEnd()

            r.Close()

            ' Chama o serviço de consultar lote
            Do Until mCont > 5

                ' The request file is reloaded and a new service object created on every attempt.
                Dim xmlntCons2 As New System.Xml.XmlDocument

                xmlntCons2.Load(mpathCertif & "\Temporario\" & mArquivoRec)

                Dim v_xMotivo As String
                Dim v_cStat As String
                Dim retorno As String

                Dim webServiceRecepcao As Object

                ' tpEmis 6 or 7 uses the SVC class; otherwise mnUF "SVAN" or "SVRS", compared
                ' case-insensitively under Option Compare Text, picks those classes, and any other
                ' value the default class.
                If vtpEmis = "6" Or vtpEmis = "7" Then
                    webServiceRecepcao = New NFeRetAutorizacao4_SVC
                ElseIf mnUF = "SVAN" Then
                    webServiceRecepcao = New NFeRetAutorizacao4_SVAN2
                ElseIf mnUF = "SVRS" Then
                    webServiceRecepcao = New NFeRetAutorizacao4_SVRS
                Else
                    webServiceRecepcao = New NFeRetAutorizacao4
                End If

                ' Each new service instance gets the certificate before the call.
                webServiceRecepcao.ClientCertificates.Add(x509)

                Dim vRetorno As Object = New Object

                Try
                    Dim retorno2 As Object = New Object
                    retorno2 = webServiceRecepcao.nfeRetAutorizacaoLote(xmlntCons2.DocumentElement)

                    ' 104 means processed and the protocol status is read as Item(1); 105 means
                    ' still processing and falls through to another attempt; any other lot status
                    ' ends the polling.
                    v_cStat = retorno2.GetElementsByTagName("cStat").Item(0).InnerText
                    v_xMotivo = retorno2.GetElementsByTagName("xMotivo").Item(0).InnerText

                    ' Only inside 104 does the protocol status decide between authorized, the 302
                    ' path, a silent retry or a rejection.
                    If v_cStat = "104" Then
                        retorno = retorno2.InnerXml

                        v_cStat = retorno2.GetElementsByTagName("cStat").Item(1).InnerText
                        v_xMotivo = retorno2.GetElementsByTagName("xMotivo").Item(1).InnerText

                        ' Only 100 counts as authorized in this loop; 204 is not handled specially
                        ' here.
                        If v_cStat = "100" Then
                            If Not (vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7") Then
                                Call gFunGravaRegistro("cont_xJust", "", 1)
                                Call gFunGravaRegistro("cont_dhCont", "", 1)
                            End If

                            mProtNfe = retorno2.GetElementsByTagName("nProt").Item(0).InnerText
                            Dim vDigVal As String = retorno2.GetElementsByTagName("digVal").Item(0).InnerText
                            Dim vdhRecbto As String = retorno2.GetElementsByTagName("dhRecbto").Item(0).InnerText

                            ' Same authorized update as the send path; mQRCode is only filled in
                            ' the send path, so its value here depends on which path reached the
                            ' loop.
                            mSqlStr = ""
                            mSqlStr = mSqlStr & "UPDATE "
                            mSqlStr = mSqlStr & "   StMovPedVenda "
                            mSqlStr = mSqlStr & "SET "
                            mSqlStr = mSqlStr & "   SAT_Status = 5,  "
                            mSqlStr = mSqlStr & "   StatusNFE  = 99, "
                            mSqlStr = mSqlStr & "   DigVal     = '" & gFunTrataAspa(vDigVal) & "', "
                            mSqlStr = mSqlStr & "   dhRecbto   = '" & Format(DateValue(vdhRecbto), "yyyyMMdd") & " " & Format(TimeValue(vdhRecbto), "HH:mm:ss") & "', "
                            mSqlStr = mSqlStr & "   vnProt     = '" & gFunTrataAspa(mProtNfe) & "', "
                            mSqlStr = mSqlStr & "   MotivoNFe  = '" & gFunTrataAspa(v_cStat & "-" & v_xMotivo) & "', "
                            mSqlStr = mSqlStr & "   QRCode     = '" & gFunTrataAspa(mQRCode) & "', "
                            If vtpEmis = "3" Or vtpEmis = "6" Or vtpEmis = "7" Then
                                mSqlStr = mSqlStr & "  ContxJust  = '" & gFunTrataAspa(vcont_xJust) & "' , "
                                mSqlStr = mSqlStr & "  ContdhCont = '" & gFunTrataAspa(vcont_dhCont) & "' "
                            Else
                                mSqlStr = mSqlStr & " ContxJust  = NULL , "
                                mSqlStr = mSqlStr & " ContdhCont = NULL "
                            End If
                            mSqlStr = mSqlStr & "WHERE "
                            mSqlStr = mSqlStr & "   SeqReg = " & Trim(vSeqRegPed) & " "
                            Call gSubExecutaSQL(gDbSys, mSqlStr, True)

                            r = File.OpenText(mpathCertif & "\Gerados\" & mArquivoXML)
                            Dim mCodDtoXML2 As String = r.ReadToEnd()
                            r.Close()

                            Dim mId2 As String = ""

                            ' Same string cutting as in the send path: the inner content of
                            ' infProt and the nProt number become the new infProt element.
                            retorno = gFunPegaXML(retorno, "infProt")
                            retorno = Mid(retorno, 8)
                            retorno = Mid(retorno, InStr(retorno, ">") + 1)
                            retorno = Mid(retorno, 1, Len(retorno) - (10))

                            mId2 = gFunPegaXML(retorno, "nProt")
                            mId2 = Mid(mId2, 8)
                            mId2 = Mid(mId2, 1, Len(mId2) - 8)

                            mId2 = "ID" & mId2

                            Dim objWriter2 As StreamWriter = File.CreateText(mpathCertif & "\Autorizados\" & mArquivoXML)

                            objWriter2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            objWriter2.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")

                            objWriter2.Write(mCodDtoXML2)
                            objWriter2.Write("<protNFe versao=""" & mnVersao & """>")
                            objWriter2.Write("<infProt Id=""" & mId2 & """>")
                            objWriter2.Write(retorno)
                            objWriter2.Write("</infProt>")
                            objWriter2.Write("</protNFe>")
                            objWriter2.Write("</nfeProc>")

                            objWriter2.Close()

                            xPath_Schemas = "schemas\v4.00\procNFe_v4.00.xsd"
                            ' As in the send path, a schema failure only shows a message; the
                            ' function still ends with True after Exit Do.
                            If mFunValidaXML(mpathCertif & "\Autorizados\" & mArquivoXML, mpathProg & "\" & xPath_Schemas) = False Then
                                MsgBox("Erro na validação do XML (" & xPath_Schemas & "): " & msErroStrCen)
                            Else

                                Call mSubGravaXMLNFCeAut(vSeqRegPed, mpathCertif & "\Autorizados\" & mArquivoXML)

                                Try
                                    If vFlaCompleto = False Then
                                        gFunImprimeNFCe(vSeqRegPed, vLogin, vSenha, vMsgErro)
                                    End If
                                Catch errPrt As Exception

                                End Try
                            End If

                            System.Net.ServicePointManager.SecurityProtocol = _
                            System.Net.SecurityProtocolType.Tls12

                            Dim wsEmpDoValidaEmpresa As New br.com.sydevik.www2.validaempresa
                            wsEmpDoValidaEmpresa.verificaCNPJ4(mCnpjCpfFil, mNomFil, mNumTelFil, mEmailFrom, vVerPro, 1)

                            Exit Do
                        ElseIf v_cStat = "302" Then
                            retorno = retorno2.InnerXml

                            Dim vDigVal As String = retorno2.GetElementsByTagName("digVal").Item(0).InnerText
                            Dim vdhRecbto As String = retorno2.GetElementsByTagName("dhRecbto").Item(0).InnerText

                            ' Lê o arquivo gerado
                            r = File.OpenText(mpathCertif & "\Gerados\" & mArquivoXML)
                            Dim mCodDtoXML2 As String = r.ReadToEnd()
                            r.Close()

                            Dim mId2 As String = ""

                            retorno = gFunPegaXML(retorno, "infProt")
                            retorno = Mid(retorno, 8)
                            retorno = Mid(retorno, InStr(retorno, ">") + 1)
                            retorno = Mid(retorno, 1, Len(retorno) - (10))

                            mId2 = gFunPegaXML(retorno, "nProt")
                            mId2 = Mid(mId2, 8)
                            mId2 = Mid(mId2, 1, Len(mId2) - 8)

                            mId2 = "ID" & mId2

                            Dim objWriter2 As StreamWriter = File.CreateText(mpathCertif & "\Autorizados\" & mArquivoXML)

                            objWriter2.Write("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
                            objWriter2.Write("<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""" & mnVersao & """>")

                            objWriter2.Write(mCodDtoXML2)
                            objWriter2.Write("<protNFe versao=""" & mnVersao & """>")
                            objWriter2.Write("<infProt Id=""" & mId2 & """>")
                            objWriter2.Write(retorno)
                            objWriter2.Write("</infProt>")
                            objWriter2.Write("</protNFe>")
                            objWriter2.Write("</nfeProc>")

                            objWriter2.Close()

                            xPath_Schemas = "schemas\v4.00\procNFe_v4.00.xsd"
                            If mFunValidaXML(mpathCertif & "\Autorizados\" & mArquivoXML, mpathProg & "\" & xPath_Schemas) = False Then
                                MsgBox("Erro na validação do XML (" & xPath_Schemas & "): " & msErroStrCen)
                            Else
                                ' This path calls mSubGravaXMLAut, not mSubGravaXMLNFCeAut used
                                ' after status 100.
                                Call mSubGravaXMLAut(vSeqRegPed, mpathCertif & "\Autorizados\" & mArquivoXML)
                            End If

                            System.Net.ServicePointManager.SecurityProtocol = _
                            System.Net.SecurityProtocolType.Tls12

                            Dim wsEmpDoValidaEmpresa As New br.com.sydevik.www2.validaempresa
                            wsEmpDoValidaEmpresa.verificaCNPJ4(mCnpjCpfFil, mNomFil, mNumTelFil, mEmailFrom, vVerPro, 1)

                            ' gDbSys is not closed before this return, unlike the other exits.
                            gFunTransmiteNFCe = False
                            vMsgErro = v_cStat & "-" & v_xMotivo
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)

                            Exit Function

                        ElseIf v_cStat = "301" Then

                        Else

                            ' Any other protocol status rejects the invoice: receipt fields are
                            ' cleared so the next run builds and sends a new lot. Status 301 takes
                            ' an empty branch above and just retries.
                            mSqlStr = ""
                            mSqlStr = mSqlStr & "UPDATE "
                            mSqlStr = mSqlStr & "   StMovPedVenda "
                            mSqlStr = mSqlStr & "SET "
                            mSqlStr = mSqlStr & "   SAT_Status = 4,  "
                            mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                            mSqlStr = mSqlStr & "   MotivoNFe = '" & gFunTrataAspa(v_cStat & "-" & v_xMotivo) & "', "
                            mSqlStr = mSqlStr & "   nRec      = NULL, "
                            mSqlStr = mSqlStr & "   dtaRec    = NULL, "
                            mSqlStr = mSqlStr & "   tMed      = NULL, "
                            mSqlStr = mSqlStr & "   idLote    = NULL "
                            mSqlStr = mSqlStr & "WHERE "
                            mSqlStr = mSqlStr & "   SeqReg = " & Trim(vSeqRegPed) & " "

                            If gSubExecutaSQL(gDbSys, mSqlStr, True) = False Then
                                gDbSys.Close()
                                gFunTransmiteNFCe = False
                                vMsgErro = "Erro ao gravar o Recibo"
                                vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                                Exit Function
                            End If

                            '
                            ' Limpar as senhas erradas
                            '
                            If Val(v_cStat) >= 280 And Val(v_cStat) <= 290 Then
                                ' Statuses 280 to 290 clear the saved certificate name: "285"
                                ' clears it, "291" does not.
                                Call gFunGravaRegistro("cert_NFCe", "", gnSeqEmp)
                            End If

                            gDbSys.Close()
                            gFunTransmiteNFCe = False
                            vMsgErro = v_cStat & "-" & v_xMotivo
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function

                        End If
                    ElseIf v_cStat <> "105" Then
                        ' A lot status other than 104 and 105 also clears the receipt fields so
                        ' the order can be sent again.
                        mSqlStr = ""
                        mSqlStr = mSqlStr & "UPDATE "
                        mSqlStr = mSqlStr & "   StMovPedVenda "
                        mSqlStr = mSqlStr & "SET "
                        mSqlStr = mSqlStr & "   SAT_Status = 4,  "
                        mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                        mSqlStr = mSqlStr & "   MotivoNFe = '" & gFunTrataAspa(v_cStat & "-" & v_xMotivo) & "', "
                        mSqlStr = mSqlStr & "   nRec   = NULL, "
                        mSqlStr = mSqlStr & "   dtaRec = NULL, "
                        mSqlStr = mSqlStr & "   tMed   = NULL, "
                        mSqlStr = mSqlStr & "   idLote = NULL "
                        mSqlStr = mSqlStr & "WHERE "
                        mSqlStr = mSqlStr & "   SeqReg = " & Trim(vSeqRegPed) & " "

                        If gSubExecutaSQL(gDbSys, mSqlStr, True) = False Then
                            gDbSys.Close()
                            gFunTransmiteNFCe = False
                            vMsgErro = "Erro ao gravar o Recibo"
                            vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                            Exit Function
                        End If

                        gDbSys.Close()
                        gFunTransmiteNFCe = False
                        vMsgErro = v_cStat & "-" & v_xMotivo
                        vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                        Exit Function
                    End If

                Catch ex As Exception
                    '
                    ' Grava o erro
                    '
                    mSqlStr = ""
                    ' An exception records the reason but keeps nRec, so a later call polls the
                    ' same receipt again.
                    mSqlStr = mSqlStr & "UPDATE "
                    mSqlStr = mSqlStr & "   StMovPedVenda "
                    mSqlStr = mSqlStr & "SET "
                    mSqlStr = mSqlStr & "   StatusNFE     = CASE WHEN COALESCE(StatusNFE,0) = 7 THEN 7 ELSE 5 END , "
                    mSqlStr = mSqlStr & "   MotivoNFe     = '" & gFunTrataAspa("Envio Retorno : " & ex.Message) & "' "
                    mSqlStr = mSqlStr & "WHERE "
                    mSqlStr = mSqlStr & "   SeqReg = " & Trim(vSeqRegPed) & " "
                    gSubExecutaSQL(gDbSys, mSqlStr, True)

                    gDbSys.Close()
                    gFunTransmiteNFCe = False
                    vMsgErro = "Envio Retorno : " & ex.Message
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function

                End Try

                ' Counted after each answer: attempts 1 to 5 run, and after the fifth the function
                ' returns with the last status in vMsgErro.
                mCont = mCont + 1
                If mCont >= 5 Then
                    gDbSys.Close()
                    gFunTransmiteNFCe = False
                    vMsgErro = "Esgotado a quantidade de tentativas, tente novamente mais tarde" & vbCrLf
                    vMsgErro = vMsgErro & "Ult Status: " & v_cStat & "-" & v_xMotivo
                    vMsgErro = gFunMsgErro(vMsgErro, mnTipAmb, vVerPro)
                    Exit Function
                End If
                ' Pause between attempts; the first query is also preceded by mSubPausa(2).
                Call mSubPausa(2)
            Loop

        Else
            ' Reached only when there is no pending receipt; with a protocol the invoice is
            ' printed unless vFlaCompleto.
            If mProtNfe <> "" Then
                Try
                    If vFlaCompleto = False Then
                        gFunImprimeNFCe(vSeqRegPed, vLogin, vSenha, vMsgErro)
                    End If

                Catch errPrt As Exception

                End Try
            End If
        End If

        ' Reached after Exit Do on status 100 in the polling loop or through the branch above, and
        ' both return True.
        gDbSys.Close()

        gFunTransmiteNFCe = True

    End Function

End Class
