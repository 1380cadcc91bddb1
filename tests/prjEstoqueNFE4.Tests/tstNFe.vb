Imports System.Threading.Tasks

''' <summary>
''' The invoice screen's NF-e buttons and the voiding of a number range, against the tax
''' authority's stand-in (SEFAZ_PORT), the test certificate (NFE_CERT) and the e-mail stand-in
''' (SMTP_PORT, SMTP_DIR) that .ci/test starts. An authorised note is a test input: the invoice's
''' row, the signed note in Path\Gerados and, at the stand-in, the note authorised by a signed
''' batch sent straight to it (the program's own transmission stays behind the licence).
''' </summary>
Public Class tstNFe
    Implements IClassFixture(Of clsBaseTeste), IDisposable

    Private Const mcCNPJ As String = "11222333000181"
    Private mBase As clsBaseTeste
    Private mMain As frmMainNFE
    Private mnSeqEmp As Integer
    Private mPasta As String
    Private Shared mnNumero As Integer = CInt(DateTime.Now.ToString("HHmmss")) * 100

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mMain = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' The program's start (My.Application) enables its windows again after each hidden dialog
        ' (the login); the fixture opens the main window without it.
        mBase.gSubExecuta(Sub()
                              mnSeqEmp = gnSeqEmp
                              GetType(prjEstoqueNFE4.My.MyApplication).GetMethod("mSubReabilitaForms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(prjEstoqueNFE4.My.MyProject.Application, {Nothing, EventArgs.Empty})
                          End Sub)
        mPasta = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase)
        ' The company's NF-e settings, as the NF-e parameters screen keeps them.
        Dim lcUrl As String = "http://127.0.0.1:" & Environment.GetEnvironmentVariable("SEFAZ_PORT") & "/"
        For Each lcPar As String In {"Path=" & mPasta, "TipAmb=2", "Versao=4.00", "UF=SP", "cert=" & Environment.GetEnvironmentVariable("NFE_CERT"),
                                     "NfeRecepcao=" & lcUrl & "NFeAutorizacao4", "NfeRetRecepcao=" & lcUrl & "NFeRetAutorizacao4", "NfeConsulta=" & lcUrl & "NFeConsultaProtocolo4",
                                     "NfeInutilizacao=" & lcUrl & "NFeInutilizacao4", "RecepcaoEvento=" & lcUrl & "NFeRecepcaoEvento4", "SMTP_SERVER=127.0.0.1",
                                     "SMTP_PORT=" & Environment.GetEnvironmentVariable("SMTP_PORT"), "SMTP_LOGIN=nfe", "SMTP_SENHA=nfe", "EMAIL_FROM=nfe@empresa.teste"}
            NorreRen.modGL.gFunGravaRegistro(Split(lcPar, "=")(0), Mid(lcPar, InStr(lcPar, "=") + 1), mnSeqEmp)
        Next
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = @p1, RazSoc = 'Comercio Teste Ltda', NomEmp = 'Comercio Teste', EndNom = 'Rua das Flores', EndNum = '100', " &
                        "EndBai = 'Centro', EndCid = 'Campinas', EndUFE = 'SP', EndCEP = '13010000', NumTelEmp = '1932320000', DocIES = '244000000111' WHERE SeqReg = @p0 " &
                        "IF NOT EXISTS (SELECT * FROM StCliente WHERE CodCli = '1') " &
                        "INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf, CodReg, EndLog, EndNom, EndNum, EndBai, EndCid, EndUF, EndCEP, NumTel, Email) " &
                        "VALUES ('1', 'Cliente Teste', 'Cliente Teste S/A', '33444555000172', '110042490114', 'Av.', 'Brasil', '500', 'Jardim', 'Sao Paulo', 'SP', '01430000', '1133330000', 'compras@cliente.teste') " &
                        "IF NOT EXISTS (SELECT * FROM StCadPro WHERE CodPrd = 'P1') INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib) VALUES ('P1', 'P1', 'Parafuso sextavado', 'UN', '000')",
                        mnSeqEmp, mcCNPJ)
        mBase.mMensagens.Clear()
        mBase.mSim = True
        mBase.mEntrada = Nothing
    End Sub

    ''' <summary>Transmite: the licence service refuses, the program says so and nothing is sent.</summary>
    <Fact>
    Public Sub Transmite_SemLicenca_RecusaENadaEnvia()
        Dim lcTela As frmMatCadNotaVenda = mFunAbreNota(mFunNota("", 0))

        mBase.gSubExecuta(Sub() lcTela.cmdTransmite.PerformClick())

        Assert.Contains(mBase.mMensagens, Function(m) m.Contains("Licença do Software vencida"))
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COALESCE(StatusNFE, 0) FROM stMovNotaVda")))
        Assert.Empty(IO.Directory.GetFiles(IO.Path.Combine(mPasta, "Temporario"), "*-env-lote.xml"))
    End Sub

    ''' <summary>Status of a note the authority holds as authorised: its protocol and nfeProc are kept.</summary>
    <Fact>
    Public Sub Status_NotaAutorizada_GravaProtocolo()
        Dim lcProt As Xml.XmlElement = Nothing
        Dim lcChave As String = mFunAutoriza(False, lcProt)
        Dim lcTela As frmMatCadNotaVenda = mFunAbreNota(mFunNota(lcChave, 10))

        mBase.gSubExecuta(Sub() lcTela.cmdStatusNFe.PerformClick())

        Dim lcNProt As String = lcProt.GetElementsByTagName("nProt")(0).InnerText
        Assert.Equal(99, CInt(mBase.gFunLeValor("SELECT StatusNFE FROM stMovNotaVda")))
        Assert.Equal(lcNProt, Trim(mBase.gFunLeValor("SELECT vnProt FROM stMovNotaVda")))
        mBase.gSubExecuta(Sub() Assert.Equal(lcNProt, lcTela.sayProt.Text))
        Dim lcProc As New Xml.XmlDocument
        lcProc.Load(IO.Path.Combine(mPasta, "Autorizados", lcChave & "-nfe.xml"))
        Assert.Equal("nfeProc", lcProc.DocumentElement.Name)
        Assert.Equal(lcNProt, lcProc.GetElementsByTagName("nProt")(0).InnerText)
    End Sub

    ''' <summary>
    ''' CC-e: a correction under 15 characters is refused by the schema; the next typed correction
    ''' is kept as the note's first event, accepted, its procCCeNFe written and e-mailed.
    ''' </summary>
    <Fact>
    Public Sub CCe_CorrecaoCurta_Aceita_GravaEventoEArquivo()
        Dim lcChave As String = mFunAutoriza(True)
        Dim lcTela As frmMatCadNotaVenda = mFunAbreNota(mFunNota(lcChave, 99))

        mBase.mEntrada = "Erro no peso"
        mBase.gSubExecuta(Sub() lcTela.cmdCCe.PerformClick())
        Assert.Contains(mBase.mMensagens, Function(m) m.Contains("Erro na validação do XML (schemas\CCe_v1.00a\envCCe_v1.00.xsd)"))

        mBase.mEntrada = "Peso bruto correto: 12,5 kg"
        mBase.gSubExecuta(Sub() lcTela.cmdCCe.PerformClick())

        Assert.Equal("135", Trim(mBase.gFunLeValor("SELECT cStat FROM StMovNotaVdaEvento WHERE tpEvento = '110110' AND nSeqEvento = 1 AND xCorrecao = 'Peso bruto correto: 12,5 kg'")))
        Assert.Matches("^\d{15}$", Trim(mBase.gFunLeValor("SELECT nProt FROM StMovNotaVdaEvento WHERE tpEvento = '110110'")))
        Dim lcProc As New Xml.XmlDocument
        lcProc.Load(IO.Path.Combine(mPasta, "Autorizados", lcChave & "01-procCCeNFe.xml"))
        Assert.Equal("Peso bruto correto: 12,5 kg", lcProc.GetElementsByTagName("xCorrecao")(0).InnerText)
        Assert.Equal("135", lcProc.GetElementsByTagName("cStat")(0).InnerText)
        ' and sent to the customer
        Assert.Contains(IO.Directory.GetFiles(IO.Path.Combine(Environment.GetEnvironmentVariable("SMTP_DIR"), "new")).Select(Function(f) IO.File.ReadAllText(f)),
                        Function(t) t.Contains("To: compras@cliente.teste") And t.Contains(lcChave & "01-procCCeNFe.xml"))
    End Sub

    ''' <summary>
    ''' Cancel: a reason under 15 characters is refused by the schema; with a good reason the
    ''' authority accepts it, the note shows cancelled and its event file is written; Cancela is
    ''' then off and the accepted cancellation stays as it is.
    ''' </summary>
    <Fact>
    Public Sub Cancela_MotivoCurto_Aceita_CancelaDesligado()
        Dim lcChave As String = mFunAutoriza(True)
        Dim lcTela As frmMatCadNotaVenda = mFunAbreNota(mFunNota(lcChave, 99))

        mBase.mEntrada = "Erro"
        mBase.gSubExecuta(Sub() lcTela.cmdExcluir.PerformClick())
        Assert.Contains(mBase.mMensagens, Function(m) m.Contains("Erro na validação do XML (schemas\Evento_Canc_PL\envEventoCancNFe_v1.00.xsd)"))
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COALESCE(FlaCanc, 0) FROM stMovNotaVda")))

        mBase.mMensagens.Clear()
        mBase.mEntrada = "Pedido cancelado pelo cliente"
        mBase.gSubExecuta(Sub() lcTela.cmdExcluir.PerformClick())
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT FlaCanc FROM stMovNotaVda")))
        Assert.Equal("135", Trim(mBase.gFunLeValor("SELECT cStat FROM StMovNotaVdaEvento WHERE tpEvento = '110111'")))
        Assert.True(IO.File.Exists(IO.Path.Combine(mPasta, "Autorizados", lcChave & "01-procEventoCancNFe.xml")))
        mBase.gSubExecuta(Sub() Assert.True(lcTela.SayCancelado.Visible))

        mBase.gSubExecuta(Sub() Assert.False(lcTela.cmdExcluir.Enabled))
        mBase.mEntrada = "Pedido cancelado pelo cliente"
        mBase.gSubExecuta(Sub() lcTela.cmdExcluir.PerformClick())
        Assert.Equal("135", Trim(mBase.gFunLeValor("SELECT cStat FROM StMovNotaVdaEvento WHERE tpEvento = '110111'")))
    End Sub

    ''' <summary>E-mail: the note's XML and DANFE PDF reach the e-mail server, to the customer's address.</summary>
    <Fact>
    Public Sub EMail_ChegaAoClienteComXmlEPdf()
        Dim lcChave As String = mFunAutoriza(True)
        Dim lcTela As frmMatCadNotaVenda = mFunAbreNota(mFunNota(lcChave, 99))
        Dim lcCaixa As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SMTP_DIR"), "new")
        Dim lcAntes As Integer = If(IO.Directory.Exists(lcCaixa), IO.Directory.GetFiles(lcCaixa).Length, 0)

        mBase.gSubExecuta(Sub() lcTela.cmdNFEmail.PerformClick())

        Assert.Empty(mBase.mMensagens)
        Dim lcMsg As String = IO.Directory.GetFiles(lcCaixa).Select(Function(f) IO.File.ReadAllText(f)).Single(Function(t) t.Contains(lcChave & "-nfe.xml"))
        Assert.Contains("To: compras@cliente.teste", lcMsg)
        Assert.Matches("name=""?" & lcChave & "-nfe.pdf", lcMsg)
        Assert.Equal(lcAntes + 1, IO.Directory.GetFiles(lcCaixa).Length)
    End Sub

    ''' <summary>The copy button puts the note's access key on the clipboard.</summary>
    <Fact>
    Public Sub CopiaChave_AreaDeTransferencia()
        Dim lcChave As String = mFunChave(mnNumero + 99, DateTime.Now)
        Dim lcTela As frmMatCadNotaVenda = mFunAbreNota(mFunNota(lcChave, 99))

        Dim lcTexto As String = mBase.gFunExecuta(Function()
                                                      Clipboard.Clear()
                                                      lcTela.cmdCopyChaveAcesso.PerformClick()
                                                      Return Clipboard.GetText()
                                                  End Function)
        Assert.Equal(lcChave, lcTexto)
    End Sub

    ''' <summary>The XML folder button's look-up (gFunPegaPath) of a note whose row holds only the cancellation XML: no file, no path, no error.</summary>
    <Fact>
    Public Sub PastaXml_SoComXmlDeCancelamento_SemArquivo()
        Dim lcChave As String = mFunChave(mnNumero + 97, DateTime.Now)
        mFunNota(lcChave, 99)
        mBase.gSubGrava("UPDATE StMovNotaVdaNFe SET ArqNFeAut = NULL, ArqNFeCan = '<procEventoNFe/>'")
        Dim lnSeqReg As Integer = CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda"))

        Dim lcArq As String = mBase.gFunExecuta(Function() CStr(New NorreRen.modEnvia().gFunPegaPath(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, lnSeqReg, mnSeqEmp, 0)))

        Assert.Equal("", lcArq)
        Assert.False(IO.File.Exists(IO.Path.Combine(mPasta, "Autorizados", lcChave & "-nfe.xml")))
    End Sub

    ''' <summary>
    ''' Inutilização (behind the menu's licence check): a range whose first number is above its
    ''' last is refused by the dialog; a good one is voided by the authority, kept in
    ''' StMovInutilizaNFe and its procInutNFe file.
    ''' </summary>
    <Fact>
    Public Sub Inutilizacao_FaixaInvertidaRecusada_FaixaVoidada()
        Dim lnIni As Integer = mnNumero + 50
        Dim lcMsg As String = ""
        Dim lcDlg As frmMatCadNotaVdaInu = mBase.gFunExecuta(Function() prjEstoqueNFE4.My.MyProject.Forms.frmMatCadNotaVdaInu)
        Dim lcMostra As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcDlg.ShowDialog()))
        Assert.True(mBase.gFunEspera(Function() lcDlg.Visible))
        Dim lcOk As Button = mBase.gFunExecuta(Function() lcDlg.Controls.OfType(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Button).Concat(If(TypeOf c Is Button, {DirectCast(c, Button)}, {}))).First(Function(b) b.Text.Replace("&", "") = "OK"))

        mBase.gSubExecuta(Sub()
                              lcDlg.txtAno.Text = DateTime.Now.ToString("yy")
                              lcDlg.txtModelo.Text = "55"
                              lcDlg.txtSerie.Text = "1"
                              lcDlg.txtNFIni.Text = CStr(lnIni + 2)
                              lcDlg.txtNFFim.Text = CStr(lnIni)
                              lcDlg.txtMotivo.Text = "Numeracao pulada por falha no sistema"
                              lcOk.PerformClick()
                          End Sub)
        Assert.True(mBase.gFunEspera(Function() mBase.mMensagens.Count > 0))
        Assert.Equal({"Faixa de numeração inválida"}, mBase.mMensagens)
        mBase.gSubExecuta(Sub()
                              lcDlg.txtNFIni.Text = CStr(lnIni)
                              lcDlg.txtNFFim.Text = CStr(lnIni + 2)
                              lcOk.PerformClick()
                          End Sub)
        Assert.True(lcMostra.Wait(10000))

        ' What the menu does after its licence check, with the dialog's values.
        Dim lfOk As Boolean = mBase.gFunExecuta(Function()
                                                    Dim lfRet As Boolean = New NorreRen.modEnvia().gFunInutilizaNFE(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, gVersaoApp, lcDlg.txtAno.Text,
                                                        Trim(Val(lcDlg.txtModelo.Text)), Trim(Val(lcDlg.txtSerie.Text)), Trim(Val(lcDlg.txtNFIni.Text)), Trim(Val(lcDlg.txtNFFim.Text)), lcDlg.txtMotivo.Text, lcMsg)
                                                    ' the hidden dialog is let go here (its finaliser would run on no UI thread)
                                                    lcDlg.Dispose()
                                                    Return lfRet
                                                End Function)

        Assert.True(lfOk, lcMsg)
        Assert.Contains("102-", lcMsg)
        Assert.Equal(CStr(lnIni) & "-" & CStr(lnIni + 2), mBase.gFunLeValor("SELECT nNFIni + '-' + nNFFin FROM StMovInutilizaNFe WHERE CNPJ = '" & mcCNPJ & "'"))
        Dim lcArq As String = IO.Directory.GetFiles(IO.Path.Combine(mPasta, "Autorizados"), "*-procInutNFe.xml").Single()
        Dim lcProc As New Xml.XmlDocument
        lcProc.Load(lcArq)
        Assert.Equal("102", lcProc.GetElementsByTagName("cStat")(0).InnerText)
    End Sub

    ''' <summary>
    ''' The dest group the transmission writes from the invoice's row: a CNPJ customer ISENTO is an
    ''' exempt contributor (2), one with no registration a non-contributor (9); a foreign buyer's
    ''' registration goes in idEstrangeiro.
    ''' </summary>
    <Fact>
    Public Sub Destinatario_IndIEDestEIdEstrangeiro()
        Dim lcSQL As String = "SELECT '{0}' AS EndUF, '{1}' AS CodCgcCpf, '{2}' AS CodReg, 'Cliente Teste S/A' AS RazSoc, 'Av.' AS EndLog, 'Brasil' AS EndNom, '500' AS EndNum, " &
                              "'Jardim' AS EndBai, 'Sao Paulo' AS EndCid, '3550308' AS CodMun, '01430000' AS EndCEP, '1058' AS CodPais, 'Brasil' AS NomPais, '11' AS DDD, " &
                              "'33330000' AS NumTel, '5102' AS CfoOpr, '' AS Suframa"
        NorreRen.modGL.mnVersao = "4.00"
        Dim lcGrava As Action(Of Xml.XmlWriter, SqlClient.SqlDataReader) = Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFE_dest(w, r)

        Assert.Contains("<indIEDest>2</indIEDest>", mFunGrupo(String.Format(lcSQL, "SP", "33444555000172", "ISENTO"), lcGrava))
        Assert.Contains("<indIEDest>9</indIEDest>", mFunGrupo(String.Format(lcSQL, "SP", "33444555000172", ""), lcGrava))
        Assert.Contains("<idEstrangeiro>AR20123456</idEstrangeiro>", mFunGrupo(String.Format(lcSQL, "EX", "", "AR20123456"), lcGrava))
    End Sub

    ''' <summary>An item with FCP (2%) and no FCP-ST: ICMS20 and ICMS51 carry vBCFCP, pFCP and vFCP.</summary>
    <Fact>
    Public Sub ICMS_ComFCPSemFCPST_GravaFCP()
        Dim lcSQL As String = "SELECT '020' AS SitTrib, 0 AS FlaNaoICMS, 0 AS pRedBC, 1000 AS vlrBase, 18 AS PerIcms, 180 AS VlrIcms, 0 AS pDif, 0 AS vICMSOp, 0 AS vICMSDif, " &
                              "1000 AS vBCFCP, 2 AS pFCP, 20 AS vFCP, 0 AS pFCPST"
        NorreRen.modGL.mnVersao = "4.00"

        Assert.Contains("<vBCFCP>1000.00</vBCFCP><pFCP>2.00</pFCP><vFCP>20.00</vFCP>", mFunGrupo(lcSQL, Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFE_ICMS20(w, r)))
        Assert.Contains("<vBCFCP>1000.00</vBCFCP><pFCP>2.00</pFCP><vFCP>20.00</vFCP>", mFunGrupo(lcSQL, Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFE_ICMS51(w, r)))
    End Sub

    ''' <summary>PIS and COFINS (NF-e and NFC-e) at the general rates of an item with a base of six figures: the values to the cent.</summary>
    <Fact>
    Public Sub PISCOFINS_BaseGrande_CentavosCertos()
        Dim lcSQL As String = "SELECT 100066.97 AS VlrTotal, 100066.97 AS VlrBasePIS, 123456.78 AS VlrBaseCOFINS"

        Assert.Contains("<vPIS>1651.11</vPIS>", mFunGrupo(lcSQL, Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFE_nItem_PIS(1.65F, 0, -1, -1, True, "1", False, True, w, r)))
        Assert.Contains("<vCOFINS>9382.72</vCOFINS>", mFunGrupo(lcSQL, Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFE_nItem_COFINS(7.6F, 0, -1, -1, True, "1", False, True, w, r)))
        Assert.Contains("<vPIS>1651.11</vPIS>", mFunGrupo(lcSQL, Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFCe_nItem_PIS(1.65F, 0, -1, True, "1", 100066.97D, w)))
        Assert.Contains("<vCOFINS>9382.72</vCOFINS>", mFunGrupo(lcSQL, Sub(w, r) Call New NorreRen.modEnvia().gFunTransmiteNFCe_nItem_COFINS(7.6F, 0, -1, True, "1", 123456.78D, w)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(mPasta) Then IO.Directory.Delete(mPasta, True)
    End Sub

    ' ---- test inputs ----

    ''' <summary>The 44-digit key of note vNumero, series 1, model 55, of the company, emitted in vData's month.</summary>
    Private Function mFunChave(ByVal vNumero As Integer, ByVal vData As Date) As String
        Dim lcChave As String = "35" & vData.ToString("yyMM") & mcCNPJ & "55" & "001" & vNumero.ToString("000000000") & "1" & "12345678"
        Return lcChave & New NorreRen.modEnvia().mFunDigVerMod11(lcChave)
    End Function

    ''' <summary>
    ''' A note the authority holds as authorised: signed with the test certificate, kept in
    ''' Path\Gerados as the transmission leaves it, sent to the stand-in in a batch and its receipt
    ''' queried; vfProc: its nfeProc kept in Autorizados too. Returns its key; vProt gets its protNFe.
    ''' </summary>
    Private Function mFunAutoriza(ByVal vfProc As Boolean, Optional ByRef vProt As Xml.XmlElement = Nothing) As String
        mnNumero += 1
        Dim lcData As Date = DateTime.Now
        Dim lcChave As String = mFunChave(mnNumero, lcData)
        Dim lcNFe As String = "<NFe xmlns=""http://www.portalfiscal.inf.br/nfe""><infNFe Id=""NFe" & lcChave & """ versao=""4.00""><ide><cUF>35</cUF><cNF>12345678</cNF>" &
            "<natOp>Venda</natOp><mod>55</mod><serie>1</serie><nNF>" & mnNumero & "</nNF><dhEmi>" & lcData.ToString("yyyy-MM-ddTHH:mm:sszzz") & "</dhEmi><tpNF>1</tpNF><idDest>1</idDest>" &
            "<cMunFG>3509502</cMunFG><tpImp>1</tpImp><tpEmis>1</tpEmis><cDV>" & Right(lcChave, 1) & "</cDV><tpAmb>2</tpAmb><finNFe>1</finNFe><indFinal>0</indFinal><indPres>1</indPres>" &
            "<procEmi>0</procEmi><verProc>4.00</verProc></ide><emit><CNPJ>" & mcCNPJ & "</CNPJ><xNome>Comercio Teste Ltda</xNome><IE>244000000111</IE><CRT>3</CRT></emit>" &
            "<dest><CNPJ>33444555000172</CNPJ><xNome>Cliente Teste S/A</xNome><indIEDest>1</indIEDest><IE>110042490114</IE></dest>" &
            "<det nItem=""1""><prod><cProd>P1</cProd><xProd>Parafuso sextavado</xProd><qCom>100</qCom><vUnCom>2.50</vUnCom><vProd>250.00</vProd></prod></det>" &
            "<total><ICMSTot><vBC>250.00</vBC><vICMS>45.00</vICMS><vProd>250.00</vProd><vNF>250.00</vNF></ICMSTot></total></infNFe></NFe>"
        Dim lcMsg As String = ""
        Dim lcCert = New NorreRen.AssinaXML.Certificado().BuscaNroSerie(Environment.GetEnvironmentVariable("NFE_CERT"), lcMsg)
        Assert.Equal("", lcMsg)
        Dim lcAssina As New NorreRen.AssinaXML.AssinaturaDigital
        Assert.Equal(0, lcAssina.Assinar(lcNFe, "infNFe", lcCert))
        IO.Directory.CreateDirectory(IO.Path.Combine(mPasta, "Gerados"))
        IO.File.WriteAllText(IO.Path.Combine(mPasta, "Gerados", lcChave & "-nfe.xml"), lcAssina.XMLStringAssinado)

        Dim lcUrl As String = "http://127.0.0.1:" & Environment.GetEnvironmentVariable("SEFAZ_PORT") & "/"
        Dim lcEnvi As New Xml.XmlDocument
        lcEnvi.LoadXml("<enviNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><idLote>1</idLote><indSinc>0</indSinc>" & lcAssina.XMLStringAssinado & "</enviNFe>")
        NorreRen.modGL.gURL_NfeRecepcao = lcUrl & "NFeAutorizacao4"
        NorreRen.modGL.gURL_NfeRetRecepcao = lcUrl & "NFeRetAutorizacao4"
        Dim lcRet As Xml.XmlNode = New NorreRen.NfeAutorizacao4().nfeAutorizacaoLote(lcEnvi.DocumentElement)
        Dim lcRec As String = DirectCast(lcRet, Xml.XmlElement).GetElementsByTagName("nRec")(0).InnerText
        Dim lcCons As New Xml.XmlDocument
        lcCons.LoadXml("<consReciNFe xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00""><tpAmb>2</tpAmb><nRec>" & lcRec & "</nRec></consReciNFe>")
        For lnI As Integer = 1 To 20
            lcRet = New NorreRen.NFeRetAutorizacao4().nfeRetAutorizacaoLote(lcCons.DocumentElement)
            If DirectCast(lcRet, Xml.XmlElement).GetElementsByTagName("protNFe").Count > 0 Then Exit For
            Threading.Thread.Sleep(200)
        Next
        vProt = DirectCast(DirectCast(lcRet, Xml.XmlElement).GetElementsByTagName("protNFe")(0), Xml.XmlElement)
        Assert.Equal("100", vProt.GetElementsByTagName("cStat")(0).InnerText)
        mnProt = vProt.GetElementsByTagName("nProt")(0).InnerText
        If vfProc Then
            ' As the transmission leaves an authorised note: its nfeProc in Autorizados.
            IO.Directory.CreateDirectory(IO.Path.Combine(mPasta, "Autorizados"))
            IO.File.WriteAllText(IO.Path.Combine(mPasta, "Autorizados", lcChave & "-nfe.xml"), "<?xml version=""1.0"" encoding=""UTF-8"" ?><nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe"" versao=""4.00"">" &
                                 lcAssina.XMLStringAssinado & vProt.OuterXml & "</nfeProc>")
        End If
        Return lcChave
    End Function
    Private mnProt As String = ""

    ''' <summary>
    ''' The invoice of the key as the invoice screen saves it (one item), with NF-e status
    ''' vStatus (99: authorised, with its protocol and nfeProc); returns its number.
    ''' </summary>
    Private Function mFunNota(ByVal vChave As String, ByVal vStatus As Integer) As String
        Dim lcNumero As String = If(vChave = "", (mnNumero + 98).ToString("000000000"), Mid(vChave, 26, 9))
        Dim lcProc As String = ""
        If vStatus = 99 AndAlso IO.File.Exists(IO.Path.Combine(mPasta, "Autorizados", vChave & "-nfe.xml")) Then lcProc = IO.File.ReadAllText(IO.Path.Combine(mPasta, "Autorizados", vChave & "-nfe.xml"))
        mBase.gSubGrava("DELETE FROM stMovItemVda DELETE FROM StMovNotaVdaNFe DELETE FROM StMovNotaVdaEvento DELETE FROM stMovNotaVda " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, SeqAlt, CodNot, CodSerie, SeqCli, DtaEnt, DtaSai, HorSai, TipNot, CfoOpr, NatOperacao, modFrete, FlaNFComp, EndNomPEnt, " &
                        "VlrProduto, VlrBruVenda, VlrBaseICM, VlrICMS, VlrTotal, VlrFatura, AliICMSNF, cNF, ChaveAcesso, tpEmis, StatusNFE, vnProt, dhRecbto, UserID, CodGrpDB, VersaoXML) " &
                        "SELECT SeqReg, COALESCE(SeqCtaPri, 0), 1, 0, @p1, '1', (SELECT MAX(SeqReg) FROM StCliente), GETDATE(), GETDATE(), '10:00', '0', '5102', 'Venda', 9, 0, '', " &
                        "250, 250, 250, 45, 250, 250, 18, '12345678', @p2, '1', @p3, @p4, CASE WHEN @p3 = 99 THEN GETDATE() END, 'sa', 'D8', '4.00' FROM SysEmpresa WHERE SeqReg = @p0 " &
                        "INSERT INTO stMovItemVda (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, SeqOrdDoc, CodMat, Descricao, UN, Qtde, VlrUnit, VlrTotal, SitTrib, CodCfo, VlrBase, PerIcms, VlrIcms, PerIPI) " &
                        "SELECT 'VEND', SeqEmp, CodLoj, CodMov, 0, 1, 'P1', 'Parafuso sextavado', 'UN', 100, 2.5, 250, '000', '5102', 250, 18, 45, 0 FROM stMovNotaVda " &
                        "IF @p3 = 99 INSERT INTO StMovNotaVdaNFe (SeqReg, ArqNFeAut) SELECT MAX(SeqReg), @p5 FROM stMovNotaVda",
                        mnSeqEmp, lcNumero, If(vChave = "", DBNull.Value, CObj(vChave)), vStatus, If(vStatus = 99, CObj(mnProt), DBNull.Value), lcProc)
        Return lcNumero
    End Function

    ''' <summary>A group of the NF-e as the transmission writes it: vGrava with a writer and the one row of vSQL.</summary>
    Private Function mFunGrupo(ByVal vSQL As String, ByVal vGrava As Action(Of Xml.XmlWriter, SqlClient.SqlDataReader)) As String
        Dim lcXml As New Text.StringBuilder
        Using lcCon As New SqlClient.SqlConnection("server=127.0.0.1," & mBase.mPorta & ";User ID=sa;Password=" & mBase.mSenhaSa & ";Initial Catalog=" & mBase.mDatabase)
            lcCon.Open()
            Using lcCmd As New SqlClient.SqlCommand(vSQL, lcCon)
                Using lcLeitor As SqlClient.SqlDataReader = lcCmd.ExecuteReader()
                    Assert.True(lcLeitor.Read())
                    Using lcW As Xml.XmlWriter = Xml.XmlWriter.Create(lcXml, New Xml.XmlWriterSettings With {.OmitXmlDeclaration = True})
                        vGrava(lcW, lcLeitor)
                    End Using
                End Using
            End Using
        End Using
        Return lcXml.ToString()
    End Function

    ''' <summary>Movimento → Nota Fiscal de venda, and the invoice by its number (Enter in the search box).</summary>
    Private Function mFunAbreNota(ByVal vNumero As String) As frmMatCadNotaVenda
        Return mBase.gFunExecuta(Function()
                                     mMain.mnuMovNotVenda.PerformClick()
                                     Dim f As frmMatCadNotaVenda = prjEstoqueNFE4.My.MyProject.Forms.frmMatCadNotaVenda
                                     f.txtCodNotPes.Text = vNumero
                                     GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtCodNotPes, {New KeyEventArgs(Keys.Enter)})
                                     Return f
                                 End Function)
    End Function

End Class
