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
