Imports System.Threading.Tasks

''' <summary>
''' Issue 17: the reports and files of the program — the shipped listing (Clientes.LST) on the
''' Listagens menu and the customer sheet (relCliente.PRT) printed to the CUPS PDF queue, the
''' Sintegra file, the NF-e XML import, the accountant ZIP behind the licence service and the
''' invoice screen's print buttons.
''' </summary>
Public Class tstRelatorio
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
    End Sub

    ''' <summary>Listagens → Listagem de Clientes, OK in the print dialog: a PDF (cups-pdf) listing every customer.</summary>
    <Fact>
    Public Sub Listagens_ListagemDeClientes_PdfComOsClientes()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.gSubGrava("INSERT INTO StCliente (CodCli, NomCli, CodCgcCpf, EndCid, EndUF, NumTel) VALUES ('10', 'Padaria Aurora', '11222333000181', 'Campinas', 'SP', '1932320000') " &
                        "INSERT INTO StCliente (CodCli, NomCli, CodCgcCpf, EndCid, EndUF, NumTel) VALUES ('11', 'Mercado Boa Vista', '33444555000172', 'Recife', 'PE', '8133330000')")
        mBase.mMensagens.Clear()

        Dim lcItem As ToolStripItem = mBase.gFunExecuta(Function() lcMain.mnuLista.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Listagem de Clientes"))
        mBase.gSubExecuta(Sub() Assert.True(lcMain.mnuLista.Visible And lcItem.Enabled))
        Dim lcTexto As String = mFunImprime(Sub() lcItem.PerformClick(), "Listagem")

        Assert.Contains("Listagem de Clientes", lcTexto)
        Assert.Matches("Mercado Boa Vista\s+33\.444\.555/0001-72\s+Recife\s+PE", lcTexto)
        Assert.Matches("Padaria Aurora\s+11\.222\.333/0001-81\s+Campinas\s+SP", lcTexto)
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>The customer screen's Ficha Cadastral (relCliente.PRT through gSubImprimeConf, with the "customer;contact" its Imprimir passes): the shown customer's data.</summary>
    <Fact>
    Public Sub FichaCadastral_ClienteMostrado_PdfComSeusDados()
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.gSubGrava("INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf, CodReg, EndLog, EndNom, EndNum, EndBai, EndCid, EndUF, EndCEP, NumTel, Email) " &
                        "VALUES ('21', 'Oficina Ze', 'Jose Reparos Ltda', '22333444000155', '110042490114', 'R.', 'Tiradentes', '45', 'Vila Nova', 'Santos', 'SP', '11010000', '1332220000', 'ze@oficina.example') " &
                        "INSERT INTO StContato (SeqCli, SeqCon, Nome, Telefone) SELECT MAX(SeqReg), 3, 'Maria Souza', '1332221111' FROM StCliente " &
                        "INSERT INTO StCliente (CodCli, NomCli) VALUES ('22', 'Outro Cliente')")
        Dim lnSeqCli As Integer = CInt(mBase.gFunLeValor("SELECT SeqReg FROM StCliente WHERE CodCli = '21'"))
        mBase.mMensagens.Clear()

        Dim lcTexto As String = mFunImprime(Sub() gSubImprimeConf(gdbsys, prjEstoqueNFE4.My.Application.Info.DirectoryPath & "\relCliente.PRT", Trim(lnSeqCli) & ";3", "Printer"), "Ficha Cadastral")

        Assert.Matches("Nome\s+Oficina Ze", lcTexto)
        Assert.Matches("CNPJ/CPF\s+22\.333\.444/0001-55\s+Insc\. Estadual\s+110042490114", lcTexto)
        Assert.Matches("R\.\s+Tiradentes\s+45", lcTexto)
        Assert.Matches("Contato\s+Maria Souza", lcTexto)
        Assert.DoesNotContain("Outro Cliente", lcTexto)
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>Administrador → Exporta Sintegra for March 2024 with one saved NF-e: one record a line (10, 11, 50, 54, 75, 90), 126 characters each, and the totals of record 90.</summary>
    <Fact>
    Public Sub Sintegra_PeriodoComNota_UmRegistroPorLinha()
        Dim lcArq As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-SINT.TXT")
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', DocIES = '244000000111', RazSoc = 'Comercio Teste Ltda', EndCid = 'Campinas', EndUFE = 'SP', " &
                        "EndNom = 'Rua das Flores', EndNum = '100', EndBai = 'Centro', EndCEP = '13010000', NumTelEmp = '1932320000' " &
                        "INSERT INTO StCliente (CodCli, NomCli, CodCgcCpf, CodReg, EndUF) VALUES ('31', 'Cliente Sintegra', '33444555000172', '110042490114', 'SP') " &
                        "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib) VALUES ('P1', 'P1', 'Parafuso sextavado', 'UN', '000') " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, CodNot, CodSerie, SeqCli, DtaEnt, CfoOpr, FlaNFe, FlaNFComp, VlrTotal, VlrBaseICM, VlrICMS, StatusNFE) " &
                        "SELECT MIN(SeqReg), 0, 1, '000123', '1', (SELECT MAX(SeqReg) FROM StCliente), '20240310', '5102', 1, 0, 250, 250, 45, 99 FROM SysEmpresa " &
                        "INSERT INTO stMovItemVda (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, SeqOrdDoc, CodMat, Descricao, UN, Qtde, VlrUnit, VlrTotal, SitTrib, CodCfo, PerIcms, VlrIcms) " &
                        "SELECT 'VEND', SeqEmp, 0, 1, 0, 1, 'P1', 'Parafuso sextavado', 'UN', 100, 2.5, 250, '000', '5102', 18, 45 FROM stMovNotaVda")
        mBase.mMensagens.Clear()

        Dim lcTarefa As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcMain.mnuAdmExpSint.PerformClick()))
        Assert.True(mBase.gFunEspera(Function() prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo.Visible))
        mBase.gSubExecuta(Sub()
                              Dim f As frmGENPeriodo = prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo
                              f.txtDtaInicial.Value = #3/1/2024#
                              f.txtDtaFinal.Value = #3/31/2024#
                              f.BotOK.PerformClick()
                          End Sub)
        ' The save dialog: the file name, then Save.
        Dim lcSalvar As Button = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         lcSalvar = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).SelectMany(Function(f) mFunControles(f)).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                                         Return lcSalvar IsNot Nothing
                                     End Function))
        mBase.gSubExecuta(Sub()
                              mFunControles(lcSalvar.FindForm()).OfType(Of ComboBox).First(Function(c) c.Text.StartsWith("SINT")).Text = lcArq
                              lcSalvar.PerformClick()
                          End Sub)
        Assert.True(lcTarefa.Wait(30000))
        Assert.Equal({"Exportação efetuada com sucesso"}, mBase.mMensagens)

        Dim lcLinhas() As String = IO.File.ReadAllText(lcArq).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal("", lcLinhas.Last())
        lcLinhas = lcLinhas.Take(lcLinhas.Length - 1).ToArray()
        Assert.Equal({"10", "11", "50", "51", "54", "75", "90"}, lcLinhas.Select(Function(l) l.Substring(0, 2)).ToArray())
        Assert.All(lcLinhas, Sub(l) Assert.Equal(126, l.Length))
        Assert.StartsWith("10" & "11222333000181", lcLinhas(0))
        ' Invoice 123 of the customer: total 250,00, ICMS base 250,00, ICMS 45,00 at 18%, not cancelled.
        Assert.Equal("5033444555000172110042490114  20240310SP551  0001235102P" & "0000000025000" & "0000000025000" & "0000000004500" & New String("0"c, 26) & "1800N", lcLinhas(2))
        ' Totals: one record each of 50, 51, 54 and 75, seven in all.
        Assert.Equal("9011222333000181244000000111  " & "5000000001" & "5100000001" & "5400000001" & "7500000001" & "9900000007" & Space(45) & "1", lcLinhas(6))
        IO.File.Delete(lcArq)
    End Sub

    Private Function mFunControles(ByVal vPai As Control) As IEnumerable(Of Control)
        Return vPai.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(mFunControles(c)))
    End Function

    ''' <summary>Runs vAcao on the program's thread, presses OK in the print dialog when one shows, and returns the text of the PDF that the CUPS queue wrote.</summary>
    Private Function mFunImprime(ByVal vAcao As Action, ByVal vNome As String) As String
        Dim lcPasta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        IO.Directory.CreateDirectory(lcPasta)
        Dim lcAntes As New HashSet(Of String)(IO.Directory.GetFiles(lcPasta, "*.pdf"))
        Dim lcTarefa As Task = Task.Run(Sub() mBase.gSubExecuta(vAcao))
        Dim lcTexto As String = Nothing

        For lnI As Integer = 1 To 600
            If lcTarefa.IsCompleted Then Exit For
            mBase.gSubExecuta(Sub()
                                  Dim lcDialogo As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Print" AndAlso f.Visible)
                                  If lcDialogo IsNot Nothing Then lcDialogo.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                              End Sub)
            Threading.Thread.Sleep(50)
        Next
        Assert.True(lcTarefa.Wait(30000))
        ' cups-pdf names every job of Mono "Untitled": the new PDF that holds vNome.
        For lnI As Integer = 1 To 300
            Threading.Thread.Sleep(100)
            For Each lcPdf As String In IO.Directory.GetFiles(lcPasta, "*.pdf").Where(Function(f) Not lcAntes.Contains(f))
                Threading.Thread.Sleep(300)
                lcTexto = mFunExecuta("pdftotext", "-layout """ & lcPdf & """ -")
                If lcTexto.Contains(vNome) Then Return lcTexto
                lcAntes.Add(lcPdf)
            Next
        Next
        Assert.True(False, "PDF not printed: " & vNome)
        Return Nothing
    End Function

    Private Function mFunExecuta(ByVal vPrograma As String, ByVal vArgs As String) As String
        Using lcProc As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(vPrograma, vArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim lcSaida As String = lcProc.StandardOutput.ReadToEnd()
            lcProc.StandardError.ReadToEnd()
            lcProc.WaitForExit()
            Return lcSaida
        End Using
    End Function

End Class
