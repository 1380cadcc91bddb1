Imports System.Threading.Tasks

''' <summary>
''' The DANFE of an authorised invoice (mSubPrintDanfe_PDF, what gSubPrintDanfe runs after
''' its licence check) opens as a PDF and its access-key bars read as Code 128 of the 44-digit key.
''' The invoice screen's DANFE button stops at the licence check (the licence service's
''' stand-in refuses), and so does the accountant ZIP, the other caller of mSubPrintDanfe_PDF.
''' Correction letters and notes that go on to a next page, in the PDF and as printed (mSubPrintDanfe).
''' </summary>
Public Class tstDanfe
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
    End Sub

    ''' <summary>The DANFE button: the licence service refuses (verificaCNPJ4 False), the code says so; no print dialog, no PDF.</summary>
    <Fact>
    Public Sub NotaFiscal_BotaoDanfe_RecusaDaLicenca()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase)
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Dim lcChave As String = mFunNotaAutorizada(lcPasta)

        ' Movimento → Nota Fiscal de venda; the invoice by its number (Enter in the search box); DANFE.
        Dim lcTela As frmMatCadNotaVenda = mBase.gFunExecuta(Function()
                                                                 lcMain.mnuMovNotVenda.PerformClick()
                                                                 Dim f As frmMatCadNotaVenda = prjEstoqueNFE4.My.MyProject.Forms.frmMatCadNotaVenda
                                                                 f.txtCodNotPes.Text = "000000123"
                                                                 GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtCodNotPes, {New KeyEventArgs(Keys.Enter)})
                                                                 Return f
                                                             End Function)
        mBase.gSubExecuta(Sub() Assert.True(lcTela.cmdImprimeDanfe.Enabled))
        mBase.mMensagens.Clear()
        Dim lcDanfe As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcTela.cmdImprimeDanfe.PerformClick()))
        Assert.True(lcDanfe.Wait(60000))

        Assert.Equal({"Licença do Software vencida, entre em contato com a Fornecedor Exemplo. www.fornecedor.example"}, mBase.mMensagens)
        mBase.gSubExecuta(Sub() Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Text = "Print"))
        Assert.False(IO.File.Exists(IO.Path.Combine(lcPasta, "PDF", lcChave & "-nfe.PDF")))
    End Sub

    ''' <summary>Behind the licence check: the DANFE PDF as gSubPrintDanfe makes it (Begin, Print while True, End, saved under Path\PDF).</summary>
    <Fact>
    Public Sub NotaFiscal_DanfePdf_ComCodigoDeBarrasDaChave()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase)
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Dim lcChave As String = mFunNotaAutorizada(lcPasta)
        Dim lcPdf As String = IO.Path.Combine(lcPasta, "PDF", lcChave & "-nfe.PDF")
        Dim lcTexto As String = mFunDanfePdf(IO.Path.Combine(lcPasta, "PDF"), lcChave & "-nfe.PDF")
        Assert.Empty(mBase.mMensagens)

        ' A PDF of one A4 page with the protocol (24-hour time) whose bars read as the key.
        Assert.Matches("Pages:\s+1\s", clsBaseTeste.gFunExecutaProcesso("pdfinfo", """" & lcPdf & """"))
        Assert.Matches("Page size:\s+595(\.\d+)? x 842(\.\d+)? pts \(A4\)", clsBaseTeste.gFunExecutaProcesso("pdfinfo", """" & lcPdf & """"))
        Assert.Contains("135240000000001 10/03/2024 15:05", lcTexto)
        clsBaseTeste.gFunExecutaProcesso("pdftoppm", "-r 300 -gray -png """ & lcPdf & """ """ & IO.Path.Combine(lcPasta, "danfe") & """")
        Assert.Equal("CODE-128:" & lcChave, clsBaseTeste.gFunExecutaProcesso("zbarimg", "-q -Sdisable -Scode128.enable """ & IO.Path.Combine(lcPasta, "danfe-1.png") & """").Trim())
        IO.Directory.Delete(lcPasta, True)
    End Sub

    ''' <summary>
    ''' Two correction letters of invoice 123 stored out of order (2 before 1), in the afternoon: the
    ''' DANFE, as PDF and on the printer, has a page for each letter, with 24-hour times.
    ''' </summary>
    <Fact>
    Public Sub NotaFiscal_Danfe_CartasDeCorrecaoForaDeOrdem()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase)
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mFunNotaAutorizada(lcPasta)
        Dim lcCCe As String = "INSERT INTO StMovNotaVdaEvento (SeqRegNFe, nSeqEvento, dhEvento, tpEvento, descEvento, xCorrecao, cStat, xMotivo, nProt, dhRegEvento, FlaOK) " &
                              "SELECT SeqReg, @p0, @p1, '110110', 'Carta de Correcao', @p2, '135', 'Evento registrado', '135240000000009', @p1, 1 FROM stMovNotaVda WHERE CodNot = '000000123'"
        mBase.gSubGrava(lcCCe, 2, "20240311 16:20:00", "Segunda correcao")
        mBase.gSubGrava(lcCCe, 1, "20240311 14:10:00", "Primeira correcao")
        Try
            For Each lcTexto As String In {mFunDanfePdf(lcPasta, "cce.pdf"), mFunDanfeImpressa()}
                Assert.Matches("110110-1 - Carta de Corre..o -\s+11/03/2024 14:10", lcTexto)
                Assert.Matches("110110-2 - Carta de Corre..o -\s+11/03/2024 16:20", lcTexto)
                Assert.Contains("135240000000009 - 11/03/2024 16:20.00", lcTexto)
            Next
        Finally
            mBase.gSubGrava("DELETE FROM StMovNotaVdaEvento")
        End Try
    End Sub

    ''' <summary>
    ''' Invoice 123 with its item grouped (the operation's FlaComp 1) and notes too long for the first
    ''' page: the notes go to the next page, and the grouped item is not printed again there.
    ''' </summary>
    <Fact>
    Public Sub NotaFiscal_Danfe_ObservacaoNaPaginaSeguinte_ItemAgrupadoUmaVez()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase)
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mFunNotaAutorizada(lcPasta)
        mBase.gSubGrava("INSERT INTO SysNatOperacao (CodCfo, FlaComp) VALUES ('5102', 1) UPDATE stMovItemVda SET CodMovSeq = 1 WHERE CodMat = 'P1' " &
                        "UPDATE stMovNotaVda SET ObsCorpNota = @p0 WHERE CodNot = '000000123'", String.Join(vbCrLf, Enumerable.Range(1, 30).Select(Function(n) "Observacao " & n)))
        Try
            For Each lcTexto As String In {mFunDanfePdf(lcPasta, "obs.pdf"), mFunDanfeImpressa()}
                Assert.Contains("Observacao 30", lcTexto)
                Assert.Equal(1, Text.RegularExpressions.Regex.Matches(lcTexto, "Parafuso sextavado").Count)
            Next
        Finally
            mBase.gSubGrava("DELETE FROM SysNatOperacao WHERE CodCfo = '5102' UPDATE stMovItemVda SET CodMovSeq = 0 UPDATE stMovNotaVda SET ObsCorpNota = NULL")
        End Try
    End Sub

    ''' <summary>Without a licence "Gera arquivo Contador" (the ZIP of XML and DANFE) refuses and opens nothing.</summary>
    <Fact>
    Public Sub GeraArquivoContador_SemLicenca_Recusa()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.mMensagens.Clear()

        mBase.gSubExecuta(Sub() lcMain.munMovGeraArqLote.PerformClick())

        Assert.Equal({"Operação não permitida, licença de uso vencida!"}, mBase.mMensagens)
        mBase.gSubExecuta(Sub() Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmGerRemessa))
    End Sub

    ''' <summary>
    ''' What gSubPrintDanfe sets before its licence check for invoice 123 (the invoice screen's
    ''' connection, its company, the print options' defaults): the modEnvia that prints its DANFE.
    ''' </summary>
    Private Function mFunEnvia() As NorreRen.modEnvia
        Dim lcNFe As New NorreRen.modEnvia
        NorreRen.modDB.gServerName = gServerName : NorreRen.modDB.gDtabaseName = gDtabaseName
        NorreRen.modDB.gsUserId = gsUserId : NorreRen.modDB.gsSenhaUsuario = gsSenhaUsuario
        NorreRen.modDB.gnSeqEmp = gnSeqEmp
        NorreRen.modGL.mnTipAmb = "2" : NorreRen.modGL.mnContig = False
        NorreRen.modGL.mnFlaImpFatura = 1 : NorreRen.modGL.mnFlaFaturaVista = 1 : NorreRen.modGL.mnFlaPrtDtaSai = 1 : NorreRen.modGL.mnFlaPrtSYDEVIK = 1
        GetType(NorreRen.modEnvia).GetField("mnSeqRegImp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(lcNFe, CInt(mBase.gFunLeValor("SELECT SeqReg FROM stMovNotaVda WHERE CodNot = '000000123'")))
        Return lcNFe
    End Function

    ''' <summary>The DANFE PDF of invoice 123 as gSubPrintDanfe makes it after its check (Begin, Print while True, End), saved in vPasta as vNome: its text.</summary>
    Private Function mFunDanfePdf(ByVal vPasta As String, ByVal vNome As String) As String
        mBase.gSubExecuta(Sub()
                              Dim lcNFe As NorreRen.modEnvia = mFunEnvia()
                              Dim lcDoc As New PdfSharp.Pdf.PdfDocument
                              IO.Directory.CreateDirectory(IO.Path.Combine(vPasta, "PDF"))
                              lcNFe.mSubBeginPrintDanfe_PDF()
                              Do While lcNFe.mSubPrintDanfe_PDF(lcDoc)
                              Loop
                              lcNFe.mSubEndPrintDanfe_PDF()
                              lcDoc.Save(IO.Path.Combine(vPasta, vNome))
                          End Sub)
        Return clsBaseTeste.gFunExecutaProcesso("pdftotext", """" & IO.Path.Combine(vPasta, vNome) & """ -")
    End Function

    ''' <summary>The DANFE of invoice 123 printed as DanfeEmailSys prints it (BeginPrint, PrintPage, EndPrint) on the CUPS PDF queue: the text of the PDF written.</summary>
    Private Function mFunDanfeImpressa() As String
        Dim lcPasta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        IO.Directory.CreateDirectory(lcPasta)
        Dim lcAntes As New HashSet(Of String)(IO.Directory.GetFiles(lcPasta, "*.pdf"))
        mBase.gSubExecuta(Sub()
                              Dim lcNFe As NorreRen.modEnvia = mFunEnvia()
                              Dim lcDoc As New Drawing.Printing.PrintDocument
                              AddHandler lcDoc.BeginPrint, AddressOf lcNFe.mSubBeginPrintDanfe
                              AddHandler lcDoc.PrintPage, AddressOf lcNFe.mSubPrintDanfe
                              AddHandler lcDoc.EndPrint, AddressOf lcNFe.mSubEndPrintDanfe
                              lcDoc.Print()
                          End Sub)
        ' cups-pdf names every job of Mono "Untitled": the new PDF with the invoice's protocol.
        For lnI As Integer = 1 To 300
            Threading.Thread.Sleep(100)
            For Each lcPdf As String In IO.Directory.GetFiles(lcPasta, "*.pdf").Where(Function(f) Not lcAntes.Contains(f))
                Threading.Thread.Sleep(300)
                Dim lcTexto As String = clsBaseTeste.gFunExecutaProcesso("pdftotext", """" & lcPdf & """ -")
                If lcTexto.Contains("135240000000001") Then Return lcTexto
                lcAntes.Add(lcPdf)
            Next
        Next
        Assert.True(False, "DANFE not printed")
        Return Nothing
    End Function

    ''' <summary>
    ''' The company's NF-e folder vPasta, as the NF-e parameters screen keeps it, and (once) invoice
    ''' 123 series 1 of 10/03/2024 as the invoice screen saves it, authorised as the transmission
    ''' records it (key, status 99, protocol, the nfeProc in StMovNotaVdaNFe). Returns its key.
    ''' </summary>
    Private Function mFunNotaAutorizada(ByVal vPasta As String) As String
        Dim lnSeqEmp As Integer
        Dim lcChave As String
        mBase.gSubExecuta(Sub() lnSeqEmp = gnSeqEmp)
        mBase.mMensagens.Clear()
        NorreRen.modGL.gFunGravaRegistro("Path", vPasta, lnSeqEmp)
        lcChave = "35" & "2403" & "11222333000181" & "55" & "001" & "000000123" & "1" & "12345678"
        lcChave &= New NorreRen.modEnvia().mFunDigVerMod11(lcChave)
        If mBase.gFunLeValor("SELECT COUNT(*) FROM stMovNotaVda WHERE CodNot = '000000123'") > 0 Then Return lcChave
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', RazSoc = 'Comercio Teste Ltda', NomEmp = 'Comercio Teste', EndNom = 'Rua das Flores', " &
                        "EndNum = '100', EndBai = 'Centro', EndCid = 'Campinas', EndUFE = 'SP', EndCEP = '13010000', NumTelEmp = '1932320000', DocIES = '244000000111' WHERE SeqReg = @p0 " &
                        "INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf, CodReg, EndLog, EndNom, EndNum, EndBai, EndCid, EndUF, EndCEP, NumTel) " &
                        "VALUES ('1', 'Cliente Teste', 'Cliente Teste S/A', '33444555000172', '110042490114', 'Av.', 'Brasil', '500', 'Jardim', 'Sao Paulo', 'SP', '01430000', '1133330000') " &
                        "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib) VALUES ('P1', 'P1', 'Parafuso sextavado', 'UN', '000') " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, SeqAlt, CodNot, CodSerie, SeqCli, DtaEnt, DtaSai, HorSai, TipNot, CfoOpr, NatOperacao, modFrete, FlaNFComp, EndNomPEnt, " &
                        "VlrProduto, VlrBruVenda, VlrBaseICM, VlrICMS, VlrTotal, VlrFatura, AliICMSNF, cNF, ChaveAcesso, tpEmis, StatusNFE, vnProt, dhRecbto, UserID, CodGrpDB) " &
                        "SELECT SeqReg, COALESCE(SeqCtaPri, 0), 1, 0, '000000123', '1', (SELECT MAX(SeqReg) FROM StCliente), '20240310 10:00', '20240310', '10:00', '0', '5102', 'Venda', 9, 0, '', " &
                        "250, 250, 250, 45, 250, 250, 18, '12345678', @p1, '1', 99, '135240000000001', '20240310 15:05:00', 'sa', 'D8' FROM SysEmpresa WHERE SeqReg = @p0 " &
                        "INSERT INTO stMovItemVda (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, SeqOrdDoc, CodMat, Descricao, UN, Qtde, VlrUnit, VlrTotal, SitTrib, CodCfo, VlrBase, PerIcms, VlrIcms, PerIPI) " &
                        "SELECT 'VEND', SeqEmp, CodLoj, CodMov, 0, 1, 'P1', 'Parafuso sextavado', 'UN', 100, 2.5, 250, '000', '5102', 250, 18, 45, 0 FROM stMovNotaVda " &
                        "INSERT INTO StMovNotaVdaNFe (SeqReg, ArqNFeAut) SELECT MAX(SeqReg), '<nfeProc versao=""4.00""><protNFe><infProt><chNFe>' + @p1 + '</chNFe></infProt></protNFe></nfeProc>' FROM stMovNotaVda",
                        lnSeqEmp, lcChave)
        Return lcChave
    End Function

End Class
