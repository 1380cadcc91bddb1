Imports Microsoft.Win32

''' <summary>
''' NorreRen's entry points that the program itself does not call, each called as a caller
''' would (a New NorreRen.modEnvia with the server, database, login and password) against the
''' program's database and the stand-ins that .ci/test starts.
''' </summary>
Public Class tstNorreRen
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste
    Private mServidor As String
    Private mnSeqEmp As Integer
    ' The coupons' numbering of this test database starts here: a series of its own at the stand-ins,
    ' which keep the numbers of earlier runs.
    Private mnNumero As Integer

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mServidor = "127.0.0.1," & mBase.mPorta
        mnNumero = CInt(Convert.ToInt64(Right(mBase.mDatabase, 6), 16) Mod 9000000) * 100
        ' The database made and upgraded by the first sa login, and its company as a shop.
        If mBase.mLogins = 0 Then
            mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
            mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', RazSoc = 'Comercio Teste Ltda', NomEmp = 'Comercio Teste', EndNom = 'Rua das Flores', " &
                            "EndNum = '100', EndBai = 'Centro', EndCid = 'Campinas', EndUFE = 'SP', EndCEP = '13010000', NumTelEmp = '1932320000', DocIES = '244000000111', CodCRT = 3, CodUltCupFis = @p0, CodSerCupFis = '001' " &
                            "INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf, EMail) VALUES ('1', 'Cliente Teste', 'Cliente Teste S/A', '33444555000172', 'cliente@teste.example') " &
                            "INSERT INTO SysClasFiscal (CodClas, CodClasExt, IndIBPT_NAC, IndIBPT_EST, IndIBPT_IMP) VALUES ('C1', '7318.15.00', 13.45, 18, 15) " &
                            "INSERT INTO SysNatOperacao (CodCfo, NomCfo, CST, AliICMS, FlaECF) VALUES ('5102', 'Venda', '00', 18, 1) " &
                            "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib, ClasFis) VALUES ('P1', 'P1', 'Parafuso sextavado', 'UN', '000', 'C1')", Format(mnNumero, "000000000"))
        End If
        mnSeqEmp = CInt(mBase.gFunLeValor("SELECT MIN(SeqReg) FROM SysEmpresa"))
        mBase.mMensagens.Clear()
    End Sub

    ''' <summary>A sale (order) of 10 screws at 25.00 to customer 1; returns its SeqReg.</summary>
    Private Function mFunPedido(ByVal vCodMov As Integer, Optional ByVal vCodCli As String = "1", Optional ByVal vSeqEmp As Integer = 0) As Integer
        mBase.gSubGrava("INSERT INTO StMovPedVenda (SeqEmp, CodLoj, CodMov, COD_CLI, SeqCli, CodNF, DtaEnt, VlrTotal, VlrTotPed) SELECT @p0, 0, @p1, @p3, MAX(SeqReg), @p2, GETDATE(), 250, 250 FROM StCliente WHERE CodCli = @p3 " &
                        "INSERT INTO StMovItemPed (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, CodMat, Descricao, UN, Qtde, VlrUnit, VlrTotal, SitTrib) " &
                        "VALUES ('VEND', @p0, 0, @p1, 1, 'P1', 'Parafuso sextavado', 'UN', 10, 25, 250, '000')", If(vSeqEmp = 0, mnSeqEmp, vSeqEmp), vCodMov, Format(vCodMov, "000000"), vCodCli)
        Return CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM StMovPedVenda"))
    End Function

    ''' <summary>The library's SAT settings (HKCU\Software\SMSNFe\&lt;folder&gt;\SAT), as a caller sets them.</summary>
    Private Sub mSubRegistroSAT(ByVal vNome As String, ByVal vValor As String)
        Using lcChave As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\SMSNFe\" & NorreRen.modGL.gFunGetPath(Environment.CurrentDirectory) & "\SAT")
            lcChave.SetValue(vNome, vValor)
        End Using
    End Sub

    ''' <summary>
    ''' SAT: the sale's CF-e request goes to the device (stand-in), its answer (key, number, QR
    ''' signature) is stored on the order, the CF-e filed under Autorizados and the coupon printed
    ''' on the raw port (ESC/POS printer, "\\" port: a file here).
    ''' </summary>
    <Fact>
    Public Sub SAT_VendaGeraCFeEImprimeCupom()
        Dim lcPorta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-sat.prn")
        Dim lcDir As String = Environment.GetEnvironmentVariable("SATSTUB_DIR")
        Dim lcMsg As String = ""
        Dim lnSeqPed As Integer = mFunPedido(101)

        Dim lnErros As Integer = mBase.gFunErrosSQL().Count
        mSubRegistroSAT("Path", lcDir)
        mSubRegistroSAT("Modelo_SAT", "1")
        mSubRegistroSAT("ModImpressora", "1")
        mSubRegistroSAT("PrtPort", "\" & Replace(lcPorta, "/", "\"))

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteSAT(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, lcMsg, mnSeqEmp)), lcMsg)

        Dim lcChave As String = mBase.gFunLeValor("SELECT SAT_chaveConsulta FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed)
        Assert.Matches("^CFe35\d{4}1122233300018159\d{22}$", lcChave)
        Assert.Equal(5, CInt(mBase.gFunLeValor("SELECT SAT_Status FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed)))
        Assert.Equal(Mid(lcChave, 35, 6), mBase.gFunLeValor("SELECT CodCupFis FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed))
        Assert.Equal("250.00", mBase.gFunLeValor("SELECT SAT_valorTotalCFe FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed))
        Dim lcCFe As New Xml.XmlDocument
        lcCFe.Load(IO.Path.Combine(lcDir, "Autorizados", "AD" & Mid(lcChave, 4) & ".XML"))
        Assert.Equal("250.00", lcCFe.SelectSingleNode("/CFe/infCFe/total/vCFe").InnerText)
        Assert.Equal("73181500", lcCFe.SelectSingleNode("/CFe/infCFe/det/prod/NCM").InnerText)

        Dim lcCupom As String = IO.File.ReadAllText(lcPorta)
        Assert.Contains("CUPOM FISCAL ELETRONICO - SAT", lcCupom)
        Assert.Contains("Parafuso sextavado", lcCupom)
        Assert.Contains(Mid(lcChave, 4), lcCupom)
        ' The QR text (over 256 characters, padded) is followed by the separator's command (ESC SI) right after the length its command declares.
        Dim lcBytes As String = Text.Encoding.GetEncoding(28591).GetString(IO.File.ReadAllBytes(lcPorta))
        Dim lnQR As Integer = lcBytes.IndexOf(ChrW(&H1D) & "kQ" & ChrW(0) & ChrW(8) & vbLf & ChrW(1)) + 9
        Assert.Equal(ChrW(27) & ChrW(15), Mid(lcBytes, lnQR + 1 + AscW(lcBytes(lnQR - 2)) + 256 * AscW(lcBytes(lnQR - 1)), 2))
        Assert.Equal(lnErros, mBase.gFunErrosSQL().Count)
    End Sub

    ''' <summary>SAT: 3 screws for 20.00 (unit 6.6667): the items the device totals stay within the cash paid, and the coupon is issued.</summary>
    <Fact>
    Public Sub SAT_VendaUnitarioDizima_PagamentoCobreTotal()
        Dim lcPorta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-sat3.prn")
        Dim lcMsg As String = ""
        Dim lnSeqPed As Integer = mFunPedido(103)
        mBase.gSubGrava("UPDATE StMovItemPed SET Qtde = 3, VlrUnit = 6.6667, VlrTotal = 20 WHERE CodMov = 103")
        mSubRegistroSAT("Path", Environment.GetEnvironmentVariable("SATSTUB_DIR"))
        mSubRegistroSAT("Modelo_SAT", "1")
        mSubRegistroSAT("ModImpressora", "1")
        mSubRegistroSAT("PrtPort", "\" & Replace(lcPorta, "/", "\"))

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteSAT(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, lcMsg, mnSeqEmp)), lcMsg)
        Assert.Equal(5, CInt(mBase.gFunLeValor("SELECT SAT_Status FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed)))
    End Sub

    ''' <summary>SAT: a sale the device refuses (its shop has no CNPJ yet): the refusal code and reason reach the caller and the order keeps status 4 for a new try.</summary>
    <Fact>
    Public Sub SAT_VendaRecusadaPeloSAT_Status4()
        Dim lcMsg As String = ""
        mBase.gSubGrava("INSERT INTO SysEmpresa (CodEmp, SeqGrp, NomEmp, EndUFE, CodCRT) VALUES ('0003', 1, 'Filial sem CNPJ', 'SP', 3)")
        Dim lnSeqPed As Integer = mFunPedido(102, "1", CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM SysEmpresa")))
        mSubRegistroSAT("Path", Environment.GetEnvironmentVariable("SATSTUB_DIR"))
        mSubRegistroSAT("Modelo_SAT", "1")

        Assert.False(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteSAT(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, lcMsg, mnSeqEmp)))
        Assert.StartsWith("SAT: Erro de validação do conteúdo" & Environment.NewLine & "(1999)Rejeição: Erro não catalogado", lcMsg)
        Assert.Equal(4, CInt(mBase.gFunLeValor("SELECT SAT_Status FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed)))
        Assert.Null(mBase.gFunLeValor("SELECT SAT_chaveConsulta FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed))
    End Sub

    ''' <summary>
    ''' The NFC-e settings of the company (as the library's parameters keep them): services and folder,
    ''' homologation environment (its question answered Yes), the certificate of the NF-e.
    ''' </summary>
    Private Function mFunRegistroNFCe() As String
        Dim lcUrl As String = "http://127.0.0.1:" & Environment.GetEnvironmentVariable("SEFAZ_PORT") & "/ws/"
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-nfce")
        For Each lcPar As String() In {({"NFCeRecepcao", lcUrl & "NFeAutorizacao4.asmx"}), ({"NFCeRetRecepcao", lcUrl & "NFeRetAutorizacao4.asmx"}),
                                     ({"NFCeRecepcaoEvento", lcUrl & "NFeRecepcaoEvento4.asmx"}), ({"NFCeInutilizacao", lcUrl & "NFeInutilizacao4.asmx"}),
                                     ({"NFCe_Path", lcPasta}), ({"NFCeTipAmb", "2"}), ({"NFCeVersao", "4.00"}), ({"NFCeUF", "SP"}),
                                     ({"IdToken", "000001"}), ({"CSC", "0123456789ABCDEF0123456789ABCDEF"}), ({"cert_NFCe", Environment.GetEnvironmentVariable("NFE_CERT")})}
            NorreRen.modGL.gFunGravaRegistro(lcPar(0), lcPar(1), mnSeqEmp)
        Next
        mBase.mSim = True
        Return lcPasta
    End Function

    ''' <summary>
    ''' NFC-e: a sale authorised by the tax authority's stand-in (QR code built with the CSC, the
    ''' authorised XML and the sale's protocol written), its coupon printed on the default printer
    ''' (VB6 Printer → CUPS PDF), then cancelled.
    ''' </summary>
    <Fact>
    Public Sub NFCe_TransmiteImprimeCancela()
        Dim lcPasta As String = mFunRegistroNFCe()
        Dim lcMsg As String = ""
        Dim lnSeqPed As Integer = mFunPedido(201)
        Dim lnErros As Integer = mBase.gFunErrosSQL().Count
        Dim lcPDF As New IO.DirectoryInfo(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF"))
        Dim ldInicio As Date = Now

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, "4.00", "1", lcMsg, True, mnSeqEmp)), lcMsg)

        Dim lcChave As String = mBase.gFunLeValor("SELECT ChaveAcesso FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed)
        Assert.Matches("^35\d{4}1122233300018165\d{22}$", lcChave)
        Assert.NotNull(mBase.gFunLeValor("SELECT vnProt FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed))
        ' The licence call after the authorisation is refused (its answer is not checked): the NFC-e goes on.
        Assert.Contains("verificaCNPJ4 vCNPJ=11222333000181", IO.File.ReadAllText(Environment.GetEnvironmentVariable("LICSTUB_LOG")))
        Dim lcProc As New Xml.XmlDocument
        lcProc.Load(IO.Path.Combine(lcPasta, "Autorizados", lcChave & "-nfe.xml"))
        Assert.Equal("100", lcProc.GetElementsByTagName("cStat")(0).InnerText)
        Assert.Contains("p=" & lcChave & "|2|", lcProc.GetElementsByTagName("qrCode")(0).InnerText)
        Assert.True(mBase.gFunEspera(Function() lcPDF.Exists AndAlso lcPDF.GetFiles("*.pdf").Any(Function(f) f.LastWriteTime >= ldInicio)))

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunCancelaNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, "Venda registrada em duplicidade", "4.00", lcMsg, mnSeqEmp)), lcMsg)
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT FlaOK FROM StMovPedVenda_Evento WHERE descEvento = 'Cancelamento' AND SeqRegPed = " & lnSeqPed)))
        Assert.Equal(lnErros, mBase.gFunErrosSQL().Count)
    End Sub

    ''' <summary>
    ''' NFC-e already authorised, printed again (twice) on an ESC/POS printer at a "\\" port (a file here): the QR
    ''' command's length bytes go out as one byte each, so the blank lines and the cut (ESC i) follow the declared
    ''' length; and each print gives back its database connection (the second opens no new one at the server).
    ''' </summary>
    <Fact>
    Public Sub NFCe_ReimprimeNaImpressoraESCPOS_QRCodeEConexao()
        Dim lcPorta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-nfce.prn")
        Dim lcMsg As String = ""
        Dim lcChave As String = mFunNotaAutorizada(204)
        Dim lnSeqPed As Integer = CInt(mBase.gFunLeValor("SELECT SeqReg FROM StMovPedVenda WHERE ChaveAcesso = '" & lcChave & "'"))
        Dim lfLogins As Func(Of Integer) = Function() IO.File.ReadAllLines(Environment.GetEnvironmentVariable("SQLSTUB_LOG")).Count(Function(l) l.Contains("login sa -> "))
        NorreRen.modGL.gFunGravaRegistro("ModImpressora", "1", 1)
        NorreRen.modGL.gFunGravaRegistro("PrtPort", "\" & Replace(lcPorta, "/", "\"), 1)
        Try
            Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, "4.00", "1", lcMsg, True, mnSeqEmp)), lcMsg)
            Dim lnLogins As Integer = lfLogins()
            Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, "4.00", "1", lcMsg, True, mnSeqEmp)), lcMsg)
            Assert.Equal(lnLogins, lfLogins())
        Finally
            NorreRen.modGL.gFunGravaRegistro("ModImpressora", "3", 1)
            NorreRen.modGL.gFunGravaRegistro("PrtPort", "", 1)
        End Try

        Dim lcBytes As String = Text.Encoding.GetEncoding(28591).GetString(IO.File.ReadAllBytes(lcPorta))
        Dim lnQR As Integer = lcBytes.IndexOf(ChrW(&H1D) & "kQ" & ChrW(0) & ChrW(8) & vbLf & ChrW(1)) + 9
        Assert.Contains("p=" & lcChave & "|2|", lcBytes.Substring(lnQR))
        Assert.Equal(StrDup(4, vbLf) & ChrW(27) & "i", Mid(lcBytes, lnQR + 1 + AscW(lcBytes(lnQR - 2)) + 256 * AscW(lcBytes(lnQR - 1))))
    End Sub

    ''' <summary>NFC-e with a 10.00 discount on the sale: the cash payment sent is the note's total (vNF), not the products' sum.</summary>
    <Fact>
    Public Sub NFCe_Desconto_PagamentoIgualAoTotal()
        Dim lcPasta As String = mFunRegistroNFCe()
        Dim lcMsg As String = ""
        Dim lnSeqPed As Integer = mFunPedido(203)
        mBase.gSubGrava("UPDATE StMovPedVenda SET VlrDesc = 10 WHERE SeqReg = @p0", lnSeqPed)

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, "4.00", "1", lcMsg, True, mnSeqEmp)), lcMsg)

        Dim lcProc As New Xml.XmlDocument
        lcProc.Load(IO.Path.Combine(lcPasta, "Autorizados", mBase.gFunLeValor("SELECT ChaveAcesso FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed) & "-nfe.xml"))
        Assert.Equal("240.00", lcProc.GetElementsByTagName("vNF")(0).InnerText)
        Assert.Equal("240.00", lcProc.GetElementsByTagName("vPag")(0).InnerText)
    End Sub

    ''' <summary>A cancel reason shorter than 15 characters is refused with the code's message; nothing is sent.</summary>
    <Fact>
    Public Sub NFCe_CancelaMotivoCurto_Recusa()
        Dim lcMsg As String = ""
        Assert.False(New NorreRen.modEnvia().gFunCancelaNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, mFunPedido(202), "Erro", "4.00", lcMsg, mnSeqEmp))
        Assert.Equal("Motivo de cancelamento tem que ter pelo menos 15 caracteres", lcMsg)
    End Sub

    ''' <summary>NFC-e number range voided by the stand-in: the procInutNFe file and the row.</summary>
    <Fact>
    Public Sub NFCe_InutilizaFaixa()
        Dim lcPasta As String = mFunRegistroNFCe()
        Dim lcMsg As String = ""

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunInutilizaNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, "4.00", Format(Now, "yy"), "65", "1", CStr(mnNumero + 50), CStr(mnNumero + 60), "Falha no sistema ao emitir os cupons", lcMsg, mnSeqEmp)), lcMsg)
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM StMovInutilizaNFe WHERE ModNFe = '65'")))
        Assert.NotEmpty(IO.Directory.GetFiles(IO.Path.Combine(lcPasta, "Autorizados"), "*-procInutNFe.xml"))
    End Sub

    ''' <summary>A sale to customer vCodCli authorised as NFC-e by the stand-in: a note it holds for that customer. Returns its key.</summary>
    Private Function mFunNotaAutorizada(ByVal vCodMov As Integer, Optional ByVal vCodCli As String = "1") As String
        Dim lcMsg As String = ""
        Dim lnSeqPed As Integer = mFunPedido(vCodMov, vCodCli)
        mFunRegistroNFCe()
        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteNFCe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqPed, "4.00", "1", lcMsg, True, mnSeqEmp, 0, True)), lcMsg)
        Return mBase.gFunLeValor("SELECT ChaveAcesso FROM StMovPedVenda WHERE SeqReg = " & lnSeqPed)
    End Function

    ''' <summary>The NF-e settings of company vSeqEmp: its folder, the national services, the test certificate, the e-mail server.</summary>
    Private Function mFunRegistroNFe(ByVal vSeqEmp As Integer) As String
        Dim lcUrl As String = "http://127.0.0.1:" & Environment.GetEnvironmentVariable("SEFAZ_PORT") & "/ws/"
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-nfe" & vSeqEmp)
        NorreRen.modGL.gFunGravaRegistro("Path", lcPasta, vSeqEmp)
        For Each lcPar As String() In {({"cert", Environment.GetEnvironmentVariable("NFE_CERT")}), ({"SMTP_SERVER", "127.0.0.1"}), ({"SMTP_PORT", Environment.GetEnvironmentVariable("SMTP_PORT")}),
                                     ({"SMTP_LOGIN", "nfe"}), ({"SMTP_SENHA", "nfe"}), ({"EMAIL_FROM", "nfe@empresa.teste"})}
            NorreRen.modGL.gFunGravaRegistro(lcPar(0), lcPar(1), vSeqEmp)
        Next
        For Each lcPar As String() In {({"RecepcaoEvento_AN", lcUrl & "NFeRecepcaoEvento4.asmx"}), ({"RecepcaoEvento_AN_Hom", lcUrl & "NFeRecepcaoEvento4.asmx"}),
                                     ({"NFeDistribuicaoDFe", lcUrl & "NFeDistribuicaoDFe.asmx"}), ({"TipAmb", "2"}), ({"Versao", "4.00"}), ({"UF", "SP"})}
            NorreRen.modGL.gFunGravaRegistro(lcPar(0), lcPar(1), 1)
        Next
        Return lcPasta
    End Function

    ''' <summary>The recipient's manifest: confirmation of the operation (210200) of a note the stand-in holds, accepted and filed as procEventoNFe (in a new NF-e folder).</summary>
    <Fact>
    Public Sub Manifesto_ConfirmacaoDaOperacao()
        Dim lcChave As String = mFunNotaAutorizada(301)
        Dim lcPasta As String = mFunRegistroNFe(mnSeqEmp)
        Dim lcMsg As String = ""

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteManifesto(lcChave, 1, "", "35", "33444555000172", "4.00", lcMsg, mnSeqEmp)), lcMsg)

        Dim lcProc As New Xml.XmlDocument
        lcProc.Load(IO.Path.Combine(lcPasta, "Autorizados", lcChave & "01-procCCeNFe.xml"))
        Assert.Equal("210200", lcProc.GetElementsByTagName("tpEvento")(0).InnerText)
        Assert.Equal("135", lcProc.GetElementsByTagName("cStat")(0).InnerText)
    End Sub

    ''' <summary>
    ''' DF-e distribution for the company's CNPJ (a second company, the recipient of a note the
    ''' stand-in holds, which has confirmed the operation): the summary filed under Recebido\CNPJ_x,
    ''' it and the whole note imported as one purchase note with no error box, and the last NSU kept;
    ''' then the single download by access key gets the whole note.
    ''' </summary>
    <Fact>
    Public Sub DistribuicaoDFe_ArquivaNotasEBaixaPorChave()
        mBase.gSubGrava("IF NOT EXISTS (SELECT * FROM StCliente WHERE CodCli = '2') INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf) VALUES ('2', 'Loja Destino', 'Loja Destino Ltda', '55666777000108') " &
                        "IF NOT EXISTS (SELECT * FROM SysEmpresa WHERE DocCGC = '55666777000108') INSERT INTO SysEmpresa (CodEmp, SeqGrp, NomEmp, RazSoc, DocCGC, EndUFE) VALUES ('0002', 1, 'Loja Destino', 'Loja Destino Ltda', '55666777000108', 'SP')")
        Dim lnSeqDest As Integer = CInt(mBase.gFunLeValor("SELECT SeqReg FROM SysEmpresa WHERE DocCGC = '55666777000108'"))
        Dim lcChave As String = mFunNotaAutorizada(401, "2")
        Dim lcPasta As String = mFunRegistroNFe(lnSeqDest)
        Dim lcMsg As String = ""
        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunTransmiteManifesto(lcChave, 1, "", "35", "55666777000108", "4.00", lcMsg, lnSeqDest)), lcMsg)
        mBase.mMensagens.Clear()

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunDistribuicaoNFe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, "4.00", lcMsg, lnSeqDest)), lcMsg)
        Assert.Empty(mBase.mMensagens)
        Assert.True(IO.File.Exists(IO.Path.Combine(lcPasta, "Recebido", "CNPJ_55666777000108", lcChave & "-nfe-res.xml")))
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM stMovNotaCpa WHERE ChaveAcesso = '" & lcChave & "'")))
        Assert.NotNull(mBase.gFunLeValor("SELECT MAX(ultNSU) FROM StDisNFe_NSU WHERE SeqEmp = " & lnSeqDest))

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunSolNFe("35", "55666777000108", lcChave, "4.00", lcMsg, lnSeqDest)), lcMsg)
        Dim lcNFe As New Xml.XmlDocument
        lcNFe.Load(IO.Path.Combine(lcPasta, "Recebido", lcChave & "-nfe.xml"))
        Assert.Equal("100", lcNFe.GetElementsByTagName("cStat")(0).InnerText)
    End Sub

    ''' <summary>
    ''' DF-e distribution of a whole note (put at the stand-in) from a rural producer under a CPF, with a fantasy name
    ''' over 30 characters, an address over 60 and an item whose IPI carries a seal (cSelo, qSelo before cEnq), with
    ''' suppliers imported: the note with its item, the new supplier under the CPF and the item's IPI CST and rate.
    ''' </summary>
    <Fact>
    Public Sub DistribuicaoDFe_NotaDeProdutorCPF_NomeEnderecoLongosEIPIComSelo()
        mBase.gSubGrava("IF NOT EXISTS (SELECT * FROM SysEmpresa WHERE DocCGC = '66777888000130') INSERT INTO SysEmpresa (CodEmp, SeqGrp, NomEmp, RazSoc, DocCGC, EndUFE) VALUES ('0003', 1, 'Loja Compras', 'Loja Compras Ltda', '66777888000130', 'SP') " &
                        "DELETE SysParametro WHERE Parametro = 'gParNFeCpaImpForn' INSERT INTO SysParametro (Parametro, Valor, Descricao) VALUES ('gParNFeCpaImpForn', '1', '')")
        Dim lnSeqDest As Integer = CInt(mBase.gFunLeValor("SELECT SeqReg FROM SysEmpresa WHERE DocCGC = '66777888000130'"))
        mFunRegistroNFe(lnSeqDest)
        Dim lcMsg As String = ""
        Dim lcChave As String = "35" & Format(Now, "yyMM") & "00012345678909" & "55001000000421" & "112345678"
        lcChave &= New NorreRen.modEnvia().mFunDigVerMod11(lcChave)
        Dim lcXml As String = "<nfeProc xmlns='http://www.portalfiscal.inf.br/nfe' versao='4.00'><NFe><infNFe Id='NFe" & lcChave & "' versao='4.00'>" &
            "<ide><cUF>35</cUF><natOp>Venda de producao do estabelecimento</natOp><mod>55</mod><serie>1</serie><nNF>421</nNF><dhEmi>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & "-03:00</dhEmi><tpNF>1</tpNF></ide>" &
            "<emit><CPF>12345678909</CPF><xNome>Jose Aparecido da Silva</xNome><xFant>Sitio Boa Esperanca do Ribeirao Claro</xFant><enderEmit><xLgr>Estrada Municipal Vicinal Joaquim Ferreira de Souza</xLgr>" &
            "<nro>Km 12</nro><xCpl>Lote 4 Gleba Santa Maria</xCpl><xBairro>Zona Rural</xBairro><xMun>Campinas</xMun><UF>SP</UF><CEP>13100000</CEP><cPais>1058</cPais><fone>19999990000</fone></enderEmit><IE>123456789110</IE><CRT>3</CRT></emit>" &
            "<dest><CNPJ>66777888000130</CNPJ><xNome>Loja Compras Ltda</xNome><enderDest><UF>SP</UF><cPais>1058</cPais></enderDest></dest>" &
            "<det nItem='1'><prod><cProd>AG700</cProd><xProd>Aguardente de cana 700 ml</xProd><NCM>22084000</NCM><CFOP>5101</CFOP><uCom>CX</uCom><qCom>2.0000</qCom><vUnCom>50.00</vUnCom><vProd>100.00</vProd><uTrib>CX</uTrib><qTrib>2.0000</qTrib><vUnTrib>50.00</vUnTrib></prod>" &
            "<imposto><ICMS><ICMS00><orig>0</orig><CST>00</CST><vBC>100.00</vBC><pICMS>18.00</pICMS><vICMS>18.00</vICMS></ICMS00></ICMS>" &
            "<IPI><cSelo>9710-01</cSelo><qSelo>24</qSelo><cEnq>999</cEnq><IPITrib><CST>50</CST><vBC>100.00</vBC><pIPI>10.00</pIPI><vIPI>10.00</vIPI></IPITrib></IPI>" &
            "<PIS><PISNT><CST>07</CST></PISNT></PIS><COFINS><COFINSNT><CST>07</CST></COFINSNT></COFINS></imposto></det>" &
            "<total><ICMSTot><vBC>100.00</vBC><vICMS>18.00</vICMS><vProd>100.00</vProd><vIPI>10.00</vIPI><vNF>110.00</vNF></ICMSTot></total></infNFe></NFe>" &
            "<protNFe versao='4.00'><infProt><chNFe>" & lcChave & "</chNFe><nProt>135000000000421</nProt><cStat>100</cStat></infProt></protNFe></nfeProc>"
        ' The note held for the company's DF-e distribution, put in the stand-in's state (read again at its next request).
        Dim lcEstado As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SEFAZ_DATA"), "sefaz.json")
        Dim lcDoc As String = "{""NSU"": 900000000000001, ""CNPJ"": ""66777888000130"", ""Schema"": ""procNFe_v4.00.xsd"", ""Xml"": """ & lcXml & """}"
        IO.File.WriteAllText(lcEstado, If(IO.File.Exists(lcEstado), Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(lcEstado), """Documentos"":\s*\[(\s*\])?", Function(m) """Documentos"": [" & lcDoc & If(m.Groups(1).Success, "]", ",")), "{""Documentos"": [" & lcDoc & "]}"))

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().gFunDistribuicaoNFe(mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, "4.00", lcMsg, lnSeqDest)), lcMsg)
        mBase.gSubGrava("UPDATE SysParametro SET Valor = '0' WHERE Parametro = 'gParNFeCpaImpForn'")

        Dim lcNota As String = "FROM stMovNotaCpa N JOIN stMovItemVda I ON I.TipMov = 'COMP' AND I.SeqEmp = N.SeqEmp AND I.CodLoj = N.CodLoj AND I.CodMov = N.CodMov JOIN StFornec F ON F.SeqReg = N.SeqFor WHERE N.ChaveAcesso = '" & lcChave & "'"
        Assert.Equal("12345678909|12345678909|Sitio Boa Esperanca do Ribeira", mBase.gFunLeValor("SELECT RTRIM(N.CodCgcCpf) + '|' + F.CodCgcCpf + '|' + RTRIM(N.NomFor) " & lcNota))
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM stMovItemVda WHERE CodRef = 'AG700'")))
        Assert.Equal("50", mBase.gFunLeValor("SELECT I.CstIPI " & lcNota))
        Assert.Equal(10D, CDec(mBase.gFunLeValor("SELECT I.PerIPI " & lcNota)))
    End Sub

    ''' <summary>
    ''' The CC-e e-mail: for a note's correction (its StMovNotaVdaEvento row and the procCCeNFe file the
    ''' CC-e left under Autorizados, as test input) the message with that file reaches the e-mail server.
    ''' </summary>
    <Fact>
    Public Sub EnviaEmailCCe_ChegaComXmlDaCarta()
        Dim lcPasta As String = mFunRegistroNFe(mnSeqEmp)
        Dim lcChave As String = "3524031122233300018155001" & Format(mnNumero + 77, "000000000") & "112345678"
        lcChave &= New NorreRen.modEnvia().mFunDigVerMod11(lcChave)
        Dim lcCaixa As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SMTP_DIR"), "new")
        mBase.gSubGrava("INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, SeqAlt, CodNot, CodSerie, ChaveAcesso, FlaCanc, StatusNFE) VALUES (@p0, 0, 777, 0, '000000777', '1', @p1, 0, 99) " &
                        "INSERT INTO StMovNotaVdaEvento (SeqRegNFe, nSeqEvento, tpEvento, descEvento, xCorrecao, cStat, FlaOK) SELECT MAX(SeqReg), 1, '110110', 'Carta de Correcao', 'Peso bruto 12 kg', '135', 1 FROM stMovNotaVda",
                        mnSeqEmp, lcChave)
        IO.Directory.CreateDirectory(IO.Path.Combine(lcPasta, "Autorizados"))
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, "Autorizados", lcChave & "01-procCCeNFe.xml"), "<procEventoNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""1.00""><evento><infEvento><chNFe>" & lcChave & "</chNFe><tpEvento>110110</tpEvento></infEvento></evento></procEventoNFe>")
        Dim lnSeqEvento As Integer = CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM StMovNotaVdaEvento"))

        Assert.True(mBase.gFunExecuta(Function() New NorreRen.modEnvia().mSubEnviaEmailCCe("compras@cliente.teste", mServidor, mBase.mDatabase, "sa", mBase.mSenhaSa, lnSeqEvento, mnSeqEmp)), String.Join(vbLf, mBase.mMensagens))

        Dim lcMsg As String = IO.Directory.GetFiles(lcCaixa).Select(Function(f) IO.File.ReadAllText(f)).Single(Function(t) t.Contains(lcChave & "01-procCCeNFe.xml"))
        Assert.Contains("To: compras@cliente.teste", lcMsg)
        Assert.Contains("NFe. 000000777", lcMsg)
    End Sub

    ''' <summary>mSubAssinaECF: the two CNPJs signed (RSA-SHA256) with a PFX made by openssl; the signature verifies with its certificate.</summary>
    <Fact>
    Public Sub AssinaECF_ComPFX_AssinaturaConfereComCertificado()
        Dim lcDir As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-ecf")
        IO.Directory.CreateDirectory(lcDir)
        clsBaseTeste.gFunExecutaProcesso("openssl", "req -x509 -newkey rsa:2048 -nodes -days 30 -subj /CN=ECF -keyout " & lcDir & "/chave.pem -out " & lcDir & "/cert.pem")
        clsBaseTeste.gFunExecutaProcesso("openssl", "pkcs12 -export -legacy -inkey " & lcDir & "/chave.pem -in " & lcDir & "/cert.pem -out " & lcDir & "/ecf.pfx -passout pass:senha1")

        Dim lcAssinatura As String = New NorreRen.modEnvia().mSubAssinaECF("11222333000181", "33444555000172", lcDir & "/ecf.pfx", "senha1")

        Dim lcCert As New Security.Cryptography.X509Certificates.X509Certificate2(lcDir & "/cert.pem")
        Dim lcRsa As Security.Cryptography.RSACryptoServiceProvider = lcCert.PublicKey.Key
        Assert.True(lcRsa.VerifyData(Text.Encoding.UTF8.GetBytes("1122233300018133444555000172"), "SHA256", Convert.FromBase64String(lcAssinatura)))
        IO.Directory.Delete(lcDir, True)
    End Sub

End Class
