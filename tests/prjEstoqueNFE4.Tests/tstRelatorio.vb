Imports System.Threading.Tasks

''' <summary>
''' The reports and files of the program — the shipped listing (Clientes.LST) on the
''' Listagens menu and the customer sheet (relCliente.PRT) printed to the CUPS PDF queue, the
''' Sintegra file, the NF-e XML import, the accountant ZIP behind the licence service and the
''' invoice screen's print buttons.
''' </summary>
Public Class tstRelatorio
    Implements IClassFixture(Of clsBaseTeste), IDisposable

    ''' <summary>
    ''' Fixture object shared by every test of the class. Through it the tests open the program's
    ''' windows, run code on the program's thread, write and read the test database, and read the
    ''' message boxes collected in mMensagens.
    ''' </summary>
    Private mBase As clsBaseTeste

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test but passes the same clsBaseTeste
    ''' every time. The messages of the previous test are therefore cleared here, before any step of
    ''' the new one runs.
    ''' </summary>
    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
    End Sub

    ''' <summary>Listagens → Listagem de Clientes, OK in the print dialog: a PDF (cups-pdf) listing every customer.</summary>
    <Fact>
    Public Sub Listagens_ListagemDeClientes_PdfComOsClientes()
        ' Every test logs in as sa first, so the menus, rights and database globals exist before
        ' data is inserted or a screen is opened.
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' Two customers in different cities and states. Each listing line must tie the masked CNPJ
        ' to the right city and UF, so a row mixing the two customers' columns would fail its
        ' match.
        mBase.gSubGrava("INSERT INTO StCliente (CodCli, NomCli, CodCgcCpf, EndCid, EndUF, NumTel) VALUES ('10', 'Padaria Aurora', '11222333000181', 'Campinas', 'SP', '1932320000') " &
                        "INSERT INTO StCliente (CodCli, NomCli, CodCgcCpf, EndCid, EndUF, NumTel) VALUES ('11', 'Mercado Boa Vista', '33444555000172', 'Recife', 'PE', '8133330000')")
        ' Messages from login and the inserts are dropped, so the final Assert.Empty sees only
        ' what the listing itself shows.
        mBase.mMensagens.Clear()

        ' The item is looked up by its caption on the program's thread. Single fails the test when
        ' the menu holds none, or more than one, entry with that caption.
        Dim lcItem As ToolStripItem = mBase.gFunExecuta(Function() lcMain.mnuLista.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Listagem de Clientes"))
        ' The menu and the item are both read on the program's thread. A hidden menu or a disabled
        ' item means the login lacks the right to the listing.
        mBase.gSubExecuta(Sub() Assert.True(lcMain.mnuLista.Visible And lcItem.Enabled))
        ' The item is clicked through mFunImprime, which presses OK in the print dialog and
        ' returns the text of the first new PDF that holds the word Listagem.
        Dim lcTexto As String = mFunImprime(Sub() lcItem.PerformClick(), "Listagem")

        ' The listing's right is an activity of its own, beside the program's (VDA stays).
        Assert.Equal("LISCLI|VDA", mBase.gFunLeValor("SELECT A.CodAtv + '|' + (SELECT CodAtv FROM SegAtividade WHERE SeqReg = 1) FROM SysListagem L JOIN SegAtividade A ON A.SeqReg = L.SeqReg"))
        ' The title and each customer row are matched on the PDF text. The \s+ absorbs the column
        ' spacing that pdftotext -layout keeps, and the CNPJ must come out masked: 33444555000172
        ' becomes 33.444.555/0001-72.
        Assert.Contains("Listagem de Clientes", lcTexto)
        Assert.Matches("Mercado Boa Vista\s+33\.444\.555/0001-72\s+Recife\s+PE", lcTexto)
        Assert.Matches("Padaria Aurora\s+11\.222\.333/0001-81\s+Campinas\s+SP", lcTexto)
        ' No message box may appear while the listing prints, whether an error or a warning.
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>The customer screen's Ficha Cadastral (relCliente.PRT through gSubImprimeConf, with the "customer;contact" its Imprimir passes): the shown customer's data.</summary>
    <Fact>
    Public Sub FichaCadastral_ClienteMostrado_PdfComSeusDados()
        ' The main window is opened only for its side effects: login and the database globals that
        ' gSubImprimeConf reads through gdbsys.
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' The contact row takes MAX(SeqReg) of StCliente, so it attaches to the customer just
        ' inserted, with contact number 3. A second customer follows; the sheet must not show it.
        mBase.gSubGrava("INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf, CodReg, EndLog, EndNom, EndNum, EndBai, EndCid, EndUF, EndCEP, NumTel, Email) " &
                        "VALUES ('21', 'Oficina Ze', 'Jose Reparos Ltda', '22333444000155', '110042490114', 'R.', 'Tiradentes', '45', 'Vila Nova', 'Santos', 'SP', '11010000', '1332220000', 'ze@oficina.example') " &
                        "INSERT INTO StContato (SeqCli, SeqCon, Nome, Telefone) SELECT MAX(SeqReg), 3, 'Maria Souza', '1332221111' FROM StCliente " &
                        "INSERT INTO StCliente (CodCli, NomCli) VALUES ('22', 'Outro Cliente')")
        ' The sequence number is read back because the print parameter is keyed on SeqReg, not on
        ' CodCli.
        Dim lnSeqCli As Integer = CInt(mBase.gFunLeValor("SELECT SeqReg FROM StCliente WHERE CodCli = '21'"))
        mBase.mMensagens.Clear()

        ' The print routine is called directly with the layout beside the executable, the
        ' destination "Printer" and a parameter built as sequence;contact, e.g. 57;3. Trim turns
        ' the integer into the string part.
        Dim lcTexto As String = mFunImprime(Sub() gSubImprimeConf(gdbsys, prjEstoqueNFE4.My.Application.Info.DirectoryPath & "\relCliente.PRT", Trim(lnSeqCli) & ";3", "Printer"), "Ficha Cadastral")

        ' Each label is matched against its value with whitespace between them, as the layout sets
        ' them in columns. The CNPJ again comes out masked, and the state registration comes out
        ' unmasked.
        Assert.Matches("Nome\s+Oficina Ze", lcTexto)
        Assert.Matches("CNPJ/CPF\s+22\.333\.444/0001-55\s+Insc\. Estadual\s+110042490114", lcTexto)
        Assert.Matches("R\.\s+Tiradentes\s+45", lcTexto)
        Assert.Matches("Contato\s+Maria Souza", lcTexto)
        ' The other customer's name must be absent, which shows that the layout filters on the
        ' sequence it is given rather than printing the whole table.
        Assert.DoesNotContain("Outro Cliente", lcTexto)
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>Administrador → Exporta Sintegra for July 2023 with one saved NF-e: one record a line (10, 11, 50, 54, 75, 90), 126 characters each, and the totals of record 90.</summary>
    <Fact>
    Public Sub Sintegra_PeriodoComNota_UmRegistroPorLinha()
        ' The export target is named after the test database, so runs on different databases never
        ' share a file. The file is deleted at the end.
        Dim lcArq As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-SINT.TXT")
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' Company data for the header records, then one customer, one product and one saved NF-e
        ' with a single item. That item is 100 units at 2.50, so its total is 250, with ICMS 45 at
        ' 18%.
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', DocIES = '244000000111', RazSoc = 'Comercio Teste Ltda', EndCid = 'Campinas', EndUFE = 'SP', " &
                        "EndNom = 'Rua das Flores', EndNum = '100', EndBai = 'Centro', EndCEP = '13010000', NumTelEmp = '1932320000' " &
                        "INSERT INTO StCliente (CodCli, NomCli, CodCgcCpf, CodReg, EndUF) VALUES ('31', 'Cliente Sintegra', '33444555000172', '110042490114', 'SP') " &
                        "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib) VALUES ('P1', 'P1', 'Parafuso sextavado', 'UN', '000') " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, CodNot, CodSerie, SeqCli, DtaEnt, CfoOpr, FlaNFe, FlaNFComp, VlrTotal, VlrBaseICM, VlrICMS, StatusNFE) " &
                        "SELECT MIN(SeqReg), 0, 1, '000123', '1', (SELECT MAX(SeqReg) FROM StCliente), '20230715', '5102', 1, 0, 250, 250, 45, 99 FROM SysEmpresa " &
                        "INSERT INTO stMovItemVda (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, SeqOrdDoc, CodMat, Descricao, UN, Qtde, VlrUnit, VlrTotal, SitTrib, CodCfo, PerIcms, VlrIcms) " &
                        "SELECT 'VEND', SeqEmp, 0, 1, 0, 1, 'P1', 'Parafuso sextavado', 'UN', 100, 2.5, 250, '000', '5102', 18, 45 FROM stMovNotaVda")
        mBase.mMensagens.Clear()

        ' The menu action shows modal dialogs and would block the test thread. It therefore runs
        ' on a task, while the test thread drives those dialogs from outside.
        Dim lcTarefa As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcMain.mnuAdmExpSint.PerformClick()))
        ' The test waits for the period dialog, a default form instance, before it touches its
        ' dates.
        Assert.True(mBase.gFunEspera(Function() prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo.Visible))
        ' The period is the month that holds the invoice's DtaEnt. OK then moves on to the save
        ' dialog.
        mBase.gSubExecuta(Sub()
                              Dim f As frmGENPeriodo = prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo
                              f.txtDtaInicial.Value = #7/1/2023#
                              f.txtDtaFinal.Value = #7/31/2023#
                              f.BotOK.PerformClick()
                          End Sub)
        ' The save dialog: the file name, then Save.
        Dim lcSalvar As Button = Nothing
        ' The save dialog is not one of the program's named forms. It is found by a visible Save
        ' button anywhere in the control tree of the open forms, with the mnemonic ampersand
        ' removed before the caption is compared.
        Assert.True(mBase.gFunEspera(Function()
                                         lcSalvar = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).SelectMany(Function(f) mFunControles(f)).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                                         Return lcSalvar IsNot Nothing
                                     End Function))
        mBase.gSubExecuta(Sub()
                              ' The file-name box is the ComboBox whose text is the proposed name,
                              ' which starts with SINT. Its text is replaced with the full temp
                              ' path, and then Save is clicked.
                              mFunControles(lcSalvar.FindForm()).OfType(Of ComboBox).First(Function(c) c.Text.StartsWith("SINT")).Text = lcArq
                              lcSalvar.PerformClick()
                          End Sub)
        ' The whole export has thirty seconds to end. A False result means the menu action is
        ' still waiting on some dialog.
        Assert.True(lcTarefa.Wait(30000))
        ' Exactly one message is expected: the success box, with no error before it.
        Assert.Equal({"Exportação efetuada com sucesso"}, mBase.mMensagens)

        ' Splitting on CRLF with StringSplitOptions.None keeps empty entries. A file whose last
        ' record ends in CRLF therefore yields a final empty string; for example, "A\r\nB\r\n"
        ' splits into A, B and "".
        Dim lcLinhas() As String = IO.File.ReadAllText(lcArq).Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal("", lcLinhas.Last())
        ' The empty tail is dropped so the checks below see only records.
        lcLinhas = lcLinhas.Take(lcLinhas.Length - 1).ToArray()
        ' The record types in file order, one per line, taken from each line's first two
        ' characters.
        Assert.Equal({"10", "11", "50", "51", "54", "75", "90"}, lcLinhas.Select(Function(l) l.Substring(0, 2)).ToArray())
        ' Every record is fixed width. A field written too long or too short shows up here as a
        ' line length other than 126.
        Assert.All(lcLinhas, Sub(l) Assert.Equal(126, l.Length))
        ' The header record carries the company's CNPJ directly after its type.
        Assert.StartsWith("10" & "11222333000181", lcLinhas(0))
        ' Invoice 123 of the customer: total 250,00, ICMS base 250,00, ICMS 45,00 at 18%, not cancelled.
        Assert.Equal("5033444555000172110042490114  20230715SP551  0001235102P" & "0000000025000" & "0000000025000" & "0000000004500" & New String("0"c, 26) & "1800N", lcLinhas(2))
        ' Totals: one record each of 50, 51, 54 and 75, seven in all.
        Assert.Equal("9011222333000181244000000111  " & "5000000001" & "5100000001" & "5400000001" & "7500000001" & "9900000007" & Space(45) & "1", lcLinhas(6))
        IO.File.Delete(lcArq)
    End Sub

    ''' <summary>Exporta Sintegra, Cancel in the save dialog: nothing is exported, the proposed file is not written.</summary>
    <Fact>
    Public Sub Sintegra_CancelaNoDialogo_NaoExporta()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' The proposed file name, resolved in the working directory: SINT, the program's current
        ' date as yyyyMMdd, then .TXT. After the cancel this file must not exist.
        Dim lcArq As String = IO.Path.GetFullPath("SINT" & Format(NorreRen.modDB.gDataCorrente, "yyyyMMdd") & ".TXT")
        mBase.mMensagens.Clear()

        Dim lcTarefa As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcMain.mnuAdmExpSint.PerformClick()))
        Assert.True(mBase.gFunEspera(Function() prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo.Visible))
        ' OK accepts the default period and goes straight on to the save dialog.
        mBase.gSubExecuta(Sub() prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo.BotOK.PerformClick())
        Dim lcCancela As Button = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         ' Cancel is looked for only in a form that also has a
                                         ' Save button. This keeps the test from pressing the
                                         ' Cancel of some other open window.
                                         lcCancela = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso mFunControles(f).OfType(Of Button).Any(Function(b) b.Text.Replace("&", "") = "Save")).SelectMany(Function(f) mFunControles(f)).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Cancel")
                                         Return lcCancela IsNot Nothing
                                     End Function))
        mBase.gSubExecuta(Sub() lcCancela.PerformClick())
        ' After the cancel, the menu action must end rather than wait on a further dialog.
        Assert.True(lcTarefa.Wait(30000))
        ' The only message is the cancellation notice, with no success box and no error.
        Assert.Equal({"Operação cancelada"}, mBase.mMensagens)
        Assert.False(IO.File.Exists(lcArq))
    End Sub

    ''' <summary>
    ''' Administrador → Importa NFe, a folder with two authorised NF-e (nfeProc): the company's is
    ''' offered and imported (invoice, item, customer, product, authorised XML); the other CNPJ's
    ''' is rejected.
    ''' </summary>
    <Fact>
    Public Sub ImportaNFe_PastaComDuasNotas_ImportaADaEmpresaERecusaAOutra()
        ' The folder is named after the test database and holds only this test's XML files. It is
        ' removed at the end.
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-xml")
        ' The same invoice number is used under two emitters, the company's CNPJ here and another
        ' below, so only the emitter's CNPJ tells the two files apart.
        Dim lcChave As String = mFunChave("11222333000181", "000000321")
        IO.Directory.CreateDirectory(lcPasta)
        ' The company's file is named with its key plus -procNFe.xml; the other file's name
        ' carries no key.
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, lcChave & "-procNFe.xml"), mFunNFe("11222333000181", lcChave))
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, "outra-procNFe.xml"), mFunNFe("99888777000166", mFunChave("99888777000166", "000000321")))
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' The screen compares each file's emit CNPJ with this DocCGC.
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', EndUFE = 'SP'")
        mBase.mMensagens.Clear()

        ' The screen, then Carrega XML: a file of the folder in the open dialog.
        Dim lcTela As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcMain.mnuAdmImp.PerformClick()))
        Dim lcForm As NorreRen.frmImportaXML = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         ' The import screen belongs to the NorreRen library. It
                                         ' is found by type among the open forms once it becomes
                                         ' visible.
                                         lcForm = Application.OpenForms.OfType(Of NorreRen.frmImportaXML).FirstOrDefault(Function(f) f.Visible)
                                         Return lcForm IsNot Nothing
                                     End Function))
        ' Carrega XML opens a file dialog, so the click runs on a task and the dialog is driven
        ' below.
        Dim lcCarrega As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() mFunCtl(Of Button)(lcForm, "cmdCarregaXML").PerformClick()))
        Dim lcAbrir As Button = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         ' The open dialog is recognised by its Open button, in
                                         ' the same way as the save dialog.
                                         lcAbrir = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).SelectMany(Function(f) mFunControles(f)).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                                         Return lcAbrir IsNot Nothing
                                     End Function))
        mBase.gSubExecuta(Sub()
                              ' The ComboBox that still shows the *.xml filter is the file-name
                              ' box. Only one file of the folder is chosen, yet the checks below
                              ' expect both files of that folder to be listed.
                              mFunControles(lcAbrir.FindForm()).OfType(Of ComboBox).First(Function(c) c.Text = "*.xml").Text = IO.Path.Combine(lcPasta, lcChave & "-procNFe.xml")
                              lcAbrir.PerformClick()
                          End Sub)
        Assert.True(lcCarrega.Wait(30000))
        ' After loading, the screen's prompt to select files is the only message.
        Assert.Equal({"Selecione as NFe's para efetuar a importação"}, mBase.mMensagens)
        mBase.gSubExecuta(Sub()
                              ' The valid list holds the company's file with the Inclusão status,
                              ' checked. An unchecked row would add |não marcado to its text and
                              ' fail the equality.
                              Assert.Equal({lcChave & "-procNFe.xml|Inclusão"}, mFunCtl(Of ListView)(lcForm, "lstArquivos").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text & If(i.Checked, "", "|não marcado")))
                              ' The invalid list holds the other emitter's file, with the
                              ' divergent-CNPJ reason in its second column.
                              Assert.Equal({"outra-procNFe.xml|CNPJ Divergente do CNPJ do Emissor"}, mFunCtl(Of ListView)(lcForm, "lstArquivosInv").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text))
                          End Sub)

        ' Importa para base.
        mBase.mMensagens.Clear()
        ' The SQL errors logged so far are counted, so that Skip at the end checks only the errors
        ' raised by this import.
        Dim lnErros As Integer = mBase.gFunErrosSQL().Count
        ' Importa para base is clicked without a task, because it opens no dialog that waits for
        ' the test.
        mBase.gSubExecuta(Sub() mFunCtl(Of Button)(lcForm, "cmdImpBase").PerformClick())
        Assert.Equal({"Importação efetuada com sucesso"}, mBase.mMensagens)
        ' The row's status column after the import.
        mBase.gSubExecuta(Sub() Assert.Equal("Incluido (OK)", mFunCtl(Of ListView)(lcForm, "lstArquivos").Items(0).SubItems(1).Text))
        ' One query covers the stored invoice. The nNF 321 is stored as 000321 and the serie 1 as
        ' 001, with status 99, protNFe's protocol number, total 250.00 and the customer created
        ' from dest.
        Assert.Equal("000321|001|99|135240000000001|250.00|Cliente Importado S/A", mBase.gFunLeValor("SELECT CodNot + '|' + CodSerie + '|' + CONVERT(varchar, StatusNFE) + '|' + vnProt + '|' + CONVERT(varchar, VlrTotal) + '|' + (SELECT RazSoc FROM StCliente WHERE StCliente.SeqReg = StMovNotaVda.SeqCli) FROM StMovNotaVda WHERE ChaveAcesso = '" & lcChave & "'"))
        ' The single stored item: its description, the quantity 100 converted to an integer, and
        ' the total 250.00.
        Assert.Equal("Arruela lisa|100|250.00", mBase.gFunLeValor("SELECT I.Descricao + '|' + CONVERT(varchar, CONVERT(int, I.Qtde)) + '|' + CONVERT(varchar, I.VlrTotal) FROM StMovItemVda I JOIN StMovNotaVda N ON N.SeqEmp = I.SeqEmp AND N.CodLoj = I.CodLoj AND N.CodMov = I.CodMov WHERE N.ChaveAcesso = '" & lcChave & "'"))
        ' The authorised XML stored for the invoice holds the invoice's key.
        Assert.Contains(lcChave, CStr(mBase.gFunLeValor("SELECT ArqNFeAut FROM StMovNotaVdaNFe A JOIN StMovNotaVda N ON N.SeqReg = A.SeqReg WHERE N.ChaveAcesso = '" & lcChave & "'")))
        ' Nothing from the other emitter was stored. Its key contains that emitter's CNPJ, which
        ' is what the LIKE looks for.
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM StMovNotaVda WHERE ChaveAcesso LIKE '%99888777000166%'")))
        ' Only SQL errors logged after the count taken before the import are checked here.
        Assert.Empty(mBase.gFunErrosSQL().Skip(lnErros))
        ' Sair closes the screen, and the task that opened it must then end.
        mSubFechaImportacao(lcForm, lcTela)
        IO.Directory.Delete(lcPasta, True)
    End Sub

    ''' <summary>
    ''' The sale event import (mSubEventoNFeVenda, the library pointed at the database as
    ''' mSubImportaNFe's screen does it) for a saved note: its CC-e (procEventoNFe, nSeqEvento 1) is
    ''' stored with the correction's text; its cancellation, also nSeqEvento 1, which the table's key
    ''' refuses, is reported as failed.
    ''' </summary>
    <Fact>
    Public Sub EventoNFeVenda_CartaDeCorrecaoECancelamento_GravaOTextoEAvisaARecusa()
        Dim lcArq As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-procEventoNFe.xml")
        ' Number 325 is also used by the 2.00 and pt-BR import tests, so this invoice and its
        ' events are deleted at the end.
        Dim lcChave As String = mFunChave("11222333000181", "000000325")
        ' The routine is reached by reflection on the module type of the assembly that holds
        ' modEnvia. The later Invoke with Nothing as its target calls it as a shared method.
        Dim lcMetodo As Reflection.MethodInfo = GetType(NorreRen.modEnvia).Assembly.GetType("NorreRen.modImpXML").GetMethod("mSubEventoNFeVenda")
        ' Writes the event file for event type vTp, description vDesc and detail vDet, then runs
        ' the routine on the program's thread. It returns the routine's Boolean result together
        ' with the message the routine handed back.
        Dim lcEvento As Func(Of String, String, String, Object()) = Function(vTp, vDesc, vDet)
                                                                         IO.File.WriteAllText(lcArq, "<procEventoNFe versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""><evento versao=""1.00""><infEvento Id=""ID" & vTp & lcChave & "01""><cOrgao>35</cOrgao><tpAmb>1</tpAmb><CNPJ>11222333000181</CNPJ>" &
                                                                             "<chNFe>" & lcChave & "</chNFe><dhEvento>2024-03-11T09:00:00-03:00</dhEvento><tpEvento>" & vTp & "</tpEvento><nSeqEvento>1</nSeqEvento><verEvento>1.00</verEvento><detEvento versao=""1.00""><descEvento>" & vDesc & "</descEvento>" & vDet & "</detEvento></infEvento></evento>" &
                                                                             "<retEvento versao=""1.00""><infEvento><tpAmb>1</tpAmb><verAplic>SP_EVENTOS_PL_100</verAplic><cOrgao>35</cOrgao><cStat>135</cStat><xMotivo>Evento registrado e vinculado a NF-e</xMotivo><chNFe>" & lcChave & "</chNFe>" &
                                                                             "<tpEvento>" & vTp & "</tpEvento><nSeqEvento>1</nSeqEvento><dhRegEvento>2024-03-11T09:00:05-03:00</dhRegEvento><nProt>135240000000002</nProt></infEvento></retEvento></procEventoNFe>")
                                                                         ' The second argument is ByRef. Reflection writes
                                                                         ' its new value back into lcArgs, so after Invoke
                                                                         ' lcArgs(1) holds the routine's message.
                                                                         Dim lcArgs() As Object = {lcArq, ""}
                                                                         Return {mBase.gFunExecuta(Function() lcMetodo.Invoke(Nothing, lcArgs)), lcArgs(1)}
                                                                     End Function
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' A bare invoice holding only the key the events refer to. @p0 is bound to the key passed
        ' after the SQL.
        mBase.gSubGrava("INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, CodNot, DtaEnt, ChaveAcesso) VALUES (1, 1, 9325, '000325', getdate(), @p0)", lcChave)
        ' The library keeps connection globals of its own. They are pointed at the test server,
        ' port and database here, then opened on the program's thread.
        NorreRen.modDB.gServerName = "127.0.0.1," & mBase.mPorta : NorreRen.modDB.gDtabaseName = mBase.mDatabase
        NorreRen.modDB.gsUserId = "sa" : NorreRen.modDB.gsSenhaUsuario = mBase.mSenhaSa
        mBase.gSubExecuta(Sub() NorreRen.modDB.gSubAbreDatabase())

        ' First event: a correction letter. Its Id, nSeqEvento and protocol are built in the same
        ' way as the cancellation's below.
        Dim lcRet() As Object = lcEvento("110110", "Carta de Correcao", "<xCorrecao>Peso bruto 12 kg</xCorrecao><xCondUso>A Carta de Correcao e disciplinada pelo Art. 7o do Convenio S/N</xCondUso>")
        ' The message argument is the routine's own text, shown by xUnit only when the result is
        ' False.
        Assert.True(CBool(lcRet(0)), CStr(lcRet(1)))
        ' The correction text is stored on the event row, which is joined to the invoice through
        ' its key and filtered on event type 110110.
        Assert.Equal("Peso bruto 12 kg", mBase.gFunLeValor("SELECT E.xCorrecao FROM StMovNotaVdaEvento E JOIN stMovNotaVda N ON N.SeqReg = E.SeqRegNFe WHERE N.ChaveAcesso = '" & lcChave & "' AND E.tpEvento = '110110'"))
        ' Second event with the same nSeqEvento of 1 but another type, and the original protocol
        ' in its detail.
        lcRet = lcEvento("110111", "Cancelamento", "<nProt>135240000000001</nProt><xJust>Pedido cancelado pelo cliente</xJust>")
        ' On refusal the routine returns False rather than throwing, so the test can read its
        ' message.
        Assert.False(CBool(lcRet(0)))
        ' The returned message starts by naming the routine and the events table.
        Assert.StartsWith("Importa XML (StMovNotaVdaEvento) ", CStr(lcRet(1)))
        IO.File.Delete(lcArq)
        ' The class's other tests read every invoice: the note and its event go.
        mBase.gSubGrava("DELETE FROM StMovNotaVdaEvento WHERE SeqRegNFe IN (SELECT SeqReg FROM stMovNotaVda WHERE ChaveAcesso = @p0) " &
                        "DELETE FROM stMovNotaVda WHERE ChaveAcesso = @p0", lcChave)
    End Sub

    ''' <summary>
    ''' The import screen as a caller opens it with a folder (mSubImportaNFe), two NF-e imported in
    ''' one go: no error box, and the one of 123.456,78 is listed and stored to the cent, the
    ''' product total as well as the invoice total.
    ''' </summary>
    <Fact>
    Public Sub ImportaNFe_TotalDeSeisDigitos_ListaEGravaOsCentavos()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-xml6")
        Dim lcChave As String = mFunChave("11222333000181", "000000322")
        Dim lcChave2 As String = mFunChave("11222333000181", "000000323")
        IO.Directory.CreateDirectory(lcPasta)
        ' The Replace changes every amount equal to the item total (vProd, both vBC, vNF and
        ' vPag), while the unit price 2.50 stays. Number 322 makes this file a distinct invoice
        ' from the next one.
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, lcChave & "-procNFe.xml"), mFunNFe("11222333000181", lcChave).Replace("250.00", "123456.78").Replace("<nNF>321</nNF>", "<nNF>322</nNF>"))
        ' The second note differs only in its number, so two files are imported in one go.
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, lcChave2 & "-procNFe.xml"), mFunNFe("11222333000181", lcChave2).Replace("<nNF>321</nNF>", "<nNF>323</nNF>"))
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' A parameter the library reads once a file and the program never writes: missing, as on a new database.
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', EndUFE = 'SP' DELETE FROM SysParametro WHERE Parametro = 'gParFlaTiara'")
        mBase.mMensagens.Clear()

        Dim lcTela As Task = Nothing
        ' The screen is opened through the library's own entry point with the folder. lcTela ends
        ' when the screen closes.
        Dim lcForm As NorreRen.frmImportaXML = mFunAbreImportacao(lcPasta, lcTela)
        mBase.gSubExecuta(Sub()
                              ' The row of the six-digit note, found by its file name starting
                              ' with its key.
                              Dim lcItem As ListViewItem = mFunCtl(Of ListView)(lcForm, "lstArquivos").Items.Cast(Of ListViewItem).Single(Function(i) i.Text.StartsWith(lcChave))
                              ' Columns 6 and 7 show the note's totals in the current culture's
                              ' number format. Both must equal the full amount, cents included.
                              Assert.Equal(Format(123456.78, "#,##0.00") & "|" & Format(123456.78, "#,##0.00"), lcItem.SubItems(6).Text & "|" & lcItem.SubItems(7).Text)
                              ' Messages are cleared inside the same call on the program's thread,
                              ' so only the import's message is kept.
                              mBase.mMensagens.Clear()
                              mFunCtl(Of Button)(lcForm, "cmdImpBase").PerformClick()
                          End Sub)
        Assert.Equal({"Importação efetuada com sucesso"}, mBase.mMensagens)
        ' Both notes were stored, the one with the plain total as well.
        Assert.Equal(2, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM StMovNotaVda WHERE ChaveAcesso IN ('" & lcChave & "', '" & lcChave2 & "')")))
        ' The product total and the invoice total are both stored with their cents.
        Assert.Equal("123456.78|123456.78", mBase.gFunLeValor("SELECT CONVERT(varchar, VlrProduto) + '|' + CONVERT(varchar, VlrTotal) FROM StMovNotaVda WHERE ChaveAcesso = '" & lcChave & "'"))
        mSubFechaImportacao(lcForm, lcTela)
        IO.Directory.Delete(lcPasta, True)
        ' Both notes are removed so that later tests reading every invoice see neither.
        mSubApagaImportada(lcChave)
        mSubApagaImportada(lcChave2)
    End Sub

    ''' <summary>
    ''' An NF-e of layout 2.00 (dEmi) with a bill (fat and a dup without dVenc) imported as the
    ''' import screen does it (mSubImportaNFeVenda, NorreRen's connection globals set as
    ''' mSubImportaNFe sets them): True, the note's DtaEnt and each bill row dated on the emission.
    ''' </summary>
    <Fact>
    Public Sub ImportaNFe_Layout200ComFatura_GravaCobrancaNaDataDeEmissao()
        Dim lcArquivo As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-200-procNFe.xml")
        Dim lcChave As String = mFunChave("11222333000181", "000000325")
        ' Every versao attribute becomes 2.00. The timestamped dhEmi and dhSaiEnt become date-only
        ' dEmi and dSaiEnt, and the payment group is replaced by a bill with one fat and one dup
        ' that has no due date.
        IO.File.WriteAllText(lcArquivo, mFunNFe("11222333000181", lcChave).Replace("versao=""4.00""", "versao=""2.00""").Replace("<nNF>321</nNF>", "<nNF>325</nNF>") _
            .Replace("<dhEmi>2024-03-10T10:00:00-03:00</dhEmi><dhSaiEnt>2024-03-10T10:00:00-03:00</dhSaiEnt>", "<dEmi>2024-03-10</dEmi><dSaiEnt>2024-03-10</dSaiEnt>") _
            .Replace("<pag><detPag><tPag>01</tPag><vPag>250.00</vPag></detPag></pag>", "<cobr><fat><nFat>325</nFat><vOrig>250.00</vOrig><vLiq>250.00</vLiq></fat><dup><nDup>325/1</nDup><vDup>250.00</vDup></dup></cobr>"))
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', EndUFE = 'SP'")

        ' The Finally removes the file and the rows even when an assertion in between fails.
        Try
            Dim lcArgs As Object() = {lcArquivo, ""}
            ' On the program's thread, the library's connection globals are set and opened, and
            ' then the import routine is invoked by reflection. The message in lcArgs(1) explains
            ' a False result.
            Assert.True(mBase.gFunExecuta(Function()
                                              NorreRen.modDB.gsUserId = "sa" : NorreRen.modDB.gServerName = "127.0.0.1," & mBase.mPorta
                                              NorreRen.modDB.gsSenhaUsuario = mBase.mSenhaSa : NorreRen.modDB.gDtabaseName = mBase.mDatabase
                                              NorreRen.modDB.gSubAbreDatabase()
                                              Return CBool(GetType(NorreRen.modEnvia).Assembly.GetType("NorreRen.modImpXML").GetMethod("mSubImportaNFeVenda").Invoke(Nothing, lcArgs))
                                          End Function), CStr(lcArgs(1)))
            ' The note's DtaEnt comes from dEmi, compared as yyyyMMdd (style 112).
            Assert.Equal("20240310", mBase.gFunLeValor("SELECT CONVERT(varchar, DtaEnt, 112) FROM StMovNotaVda WHERE ChaveAcesso = '" & lcChave & "'"))
            ' Sequence 0 is the fat row, with nFat as its number, and sequence 1 is the dup row,
            ' with nDup. Both are dated on the emission day and valued 250.00.
            For Each lcEsperado As String In {"0|325|20240310|250.00", "1|325/1|20240310|250.00"}
                ' The bill is keyed NF plus the note's SeqReg padded to eight digits: SeqReg 42
                ' gives NF00000042. The row is then picked by its CodSeq.
                Assert.Equal(lcEsperado, mBase.gFunLeValor("SELECT CONVERT(varchar, C.CodSeq) + '|' + C.SeuNum + '|' + CONVERT(varchar, C.Data, 112) + '|' + CONVERT(varchar, C.Valor) FROM FinOprRecCobr C JOIN StMovNotaVda N ON C.CodRec = 'NF' + RIGHT('0000000' + CONVERT(varchar, N.SeqReg), 8) WHERE N.ChaveAcesso = '" & lcChave & "' AND C.CodSeq = " & lcEsperado.Split("|"c)(0)))
            Next
        Finally
            IO.File.Delete(lcArquivo)
            ' The imported bill goes a row at a time, as its trigger wants.
            For Each lnSeq As Integer In {0, 1}
                ' One DELETE per sequence, with the key as @p0 and the sequence as @p1.
                mBase.gSubGrava("DELETE FROM FinOprRecCobr WHERE CodSeq = @p1 AND CodRec IN (SELECT 'NF' + RIGHT('0000000' + CONVERT(varchar, SeqReg), 8) FROM stMovNotaVda WHERE ChaveAcesso = @p0)", lcChave, lnSeq)
            Next
            ' The invoice, its items and its XML go after the bill rows that point to it.
            mSubApagaImportada(lcChave)
        End Try
    End Sub

    ''' <summary>
    ''' The import screen opened with a folder holding a 3.10 NF-e (the 3.10 schema the screen names:
    ''' the plain 4.00 one) for a customer whose name has an apostrophe, with a delivery place, an
    ''' afternoon authorisation, a carrier and two items, the first with IPI, MVA, discount and
    ''' freight, the second with none: each stored as the file has it.
    ''' </summary>
    <Fact>
    Public Sub ImportaNFe_Layout310ClienteComAspa_GravaEntregaEValoresDeCadaItem()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-xml310")
        ' The 3.10 schema folder beside the executable is created for this test and removed in the
        ' Finally.
        Dim lcSchema As String = IO.Path.Combine(prjEstoqueNFE4.My.Application.Info.DirectoryPath, "schemas", "v3.10")
        Dim lcChave As String = mFunChave("11222333000181", "000000324")
        ' The second item carries only ICMS00, with no IPI, freight or discount.
        Dim lcItem2 As String = "<det nItem=""2""><prod><cProd>P10</cProd><cEAN>SEM GTIN</cEAN><xProd>Porca sextavada</xProd><NCM>73181600</NCM><CFOP>5102</CFOP><uCom>UN</uCom><qCom>10.0000</qCom><vUnCom>1.00</vUnCom><vProd>10.00</vProd><cEANTrib>SEM GTIN</cEANTrib><uTrib>UN</uTrib><qTrib>10.0000</qTrib><vUnTrib>1.00</vUnTrib><indTot>1</indTot></prod>" &
            "<imposto><ICMS><ICMS00><orig>0</orig><CST>00</CST><modBC>3</modBC><vBC>10.00</vBC><pICMS>18.00</pICMS><vICMS>1.80</vICMS></ICMS00></ICMS></imposto></det>"
        IO.Directory.CreateDirectory(lcPasta)
        IO.Directory.CreateDirectory(lcSchema)
        ' The 4.00 procNFe schema is copied under the 3.10 file name the screen looks for.
        IO.File.Copy(IO.Path.Combine(lcSchema, "..", "v4.00", "procNFe_v4.00.xsd"), IO.Path.Combine(lcSchema, "procNFe_v3.10.xsd"), True)
        ' Order matters in this chain. The indTot, ICMS10 and IPI replacements run before the last
        ' Replace appends the second item, so only the first item gets freight 7.00, discount
        ' 5.00, MVA 40% and IPI 10%. Only dhRecbto changes its time, since nothing else in the
        ' file reads T10:05:00.
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, lcChave & "-procNFe.xml"), mFunNFe("11222333000181", lcChave).Replace("versao=""4.00""", "versao=""3.10""").Replace("<nNF>321</nNF>", "<nNF>324</nNF>").Replace("55666777000188</CNPJ><xNome>Cliente Importado S/A", "44555666000177</CNPJ><xNome>Padaria D'Oeste").Replace("T10:05:00", "T15:45:00") _
            .Replace("<modFrete>9</modFrete>", "<modFrete>9</modFrete><transporta><xNome>Transportes Sul</xNome><IE>110042490114</IE></transporta>") _
            .Replace("</dest>", "</dest><entrega><CNPJ>55666777000188</CNPJ><xLgr>Rua do Porto</xLgr><nro>12</nro><xBairro>Cais</xBairro><cMun>3548500</cMun><xMun>Santos</xMun><UF>SP</UF></entrega>") _
            .Replace("<indTot>", "<vFrete>7.00</vFrete><vDesc>5.00</vDesc><indTot>").Replace("<ICMS00><orig>0</orig><CST>00</CST><modBC>3</modBC><vBC>250.00</vBC><pICMS>18.00</pICMS><vICMS>45.00</vICMS></ICMS00>", "<ICMS10><orig>0</orig><CST>10</CST><modBC>3</modBC><vBC>250.00</vBC><pICMS>18.00</pICMS><vICMS>45.00</vICMS><modBCST>4</modBCST><pMVAST>40.00</pMVAST><vBCST>350.00</vBCST><pICMSST>18.00</pICMSST><vICMSST>18.00</vICMSST></ICMS10>") _
            .Replace("</ICMS></imposto></det>", "</ICMS><IPI><cEnq>999</cEnq><IPITrib><CST>50</CST><vBC>250.00</vBC><pIPI>10.00</pIPI><vIPI>25.00</vIPI></IPITrib></IPI></imposto></det>" & lcItem2))
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', EndUFE = 'SP'")
        mBase.mMensagens.Clear()

        Try
            Dim lcTela As Task = Nothing
            ' Opens the import screen with the folder, as a caller of the library does.
            Dim lcForm As NorreRen.frmImportaXML = mFunAbreImportacao(lcPasta, lcTela)
            mBase.gSubExecuta(Sub()
                                  mBase.mMensagens.Clear()
                                  mFunCtl(Of Button)(lcForm, "cmdImpBase").PerformClick()
                              End Sub)
            ' The import ends with the success message alone.
            Assert.Equal({"Importação efetuada com sucesso"}, mBase.mMensagens)
            mBase.gSubExecuta(Sub() Assert.Equal("Incluido (OK)", mFunCtl(Of ListView)(lcForm, "lstArquivos").Items(0).SubItems(1).Text))
            ' The expected time is the file's dhRecbto converted to local time, since
            ' DateTime.Parse applies its offset. The delivery street, number and city are joined
            ' with spaces, and the carrier's IE comes from transporta.
            Assert.Equal("Padaria D'Oeste|20240310|" & Format(DateTime.Parse("2024-03-10T15:45:00-03:00"), "HH:mm:ss") & "|Rua do Porto 12 Santos|110042490114",
                         mBase.gFunLeValor("SELECT C.RazSoc + '|' + CONVERT(varchar, N.DtaEnt, 112) + '|' + CONVERT(varchar, N.dhRecbto, 108) + '|' + N.EndNomPEnt + ' ' + N.EndNumPEnt + ' ' + N.EndCidPEnt + '|' + N.FreIE FROM StMovNotaVda N JOIN StCliente C ON C.SeqReg = N.SeqCli WHERE N.ChaveAcesso = '" & lcChave & "'"))
            ' The first item has IPI rate 10.00, discount 5.00 and freight 7.00. The second has
            ' zeros, where COALESCE turns a null IPI rate into 0.
            For Each lcEsperado As String In {"Arruela lisa|10.00|5.00|7.00", "Porca sextavada|0.00|0.00|0.00"}
                Assert.Equal(lcEsperado, mBase.gFunLeValor("SELECT I.Descricao + '|' + CONVERT(varchar, COALESCE(I.PerIPI, 0)) + '|' + CONVERT(varchar, I.VlrDesconto) + '|' + CONVERT(varchar, I.VlrFrete) FROM StMovItemVda I JOIN StMovNotaVda N ON N.SeqEmp = I.SeqEmp AND N.CodLoj = I.CodLoj AND N.CodMov = I.CodMov WHERE N.ChaveAcesso = '" & lcChave & "' AND I.Descricao = '" & lcEsperado.Split("|"c)(0) & "'"))
            Next
            ' The MVA of the first item's class only.
            Assert.Equal("1|40.00", mBase.gFunLeValor("SELECT CONVERT(varchar, COUNT(*)) + '|' + CONVERT(varchar, MAX(E.VlrMVA)) FROM SysClasEst E JOIN SysClasFiscal F ON F.CodClas = E.CodClas WHERE F.CodClasExt LIKE '7318.%'"))
            mSubFechaImportacao(lcForm, lcTela)
        Finally
            ' The folder and the schema copy go even when an assertion fails.
            IO.Directory.Delete(lcPasta, True)
            IO.Directory.Delete(lcSchema, True)
        End Try
        ' The imported note, its items and its XML are removed.
        mSubApagaImportada(lcChave)
    End Sub

    ''' <summary>
    ''' The import screen opened with a folder on a pt-BR machine, a 4.00 NF-e with a Simples
    ''' Nacional item (CSOSN 101, credit 2,56%), a CST 60 item with the ST retained before (base
    ''' 123.456,78) and a carrier who is a person (CPF): the note's credit rate, its retained ST
    ''' base and value to the cent, the item's retained base and the carrier's CPF stored.
    ''' </summary>
    <Fact>
    Public Sub ImportaNFe_MaquinaPtBRCreditoSNSTRetidoETransportadorCPF_GravaComoNoArquivo()
        Dim lcPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-xmlret")
        Dim lcChave As String = mFunChave("11222333000181", "000000325")
        ' The second item is CST 60, with a retained ST base of 123456.78 and a retained value of
        ' 22222.22.
        Dim lcItem2 As String = "<det nItem=""2""><prod><cProd>P11</cProd><cEAN>SEM GTIN</cEAN><xProd>Parafuso zincado</xProd><NCM>73181500</NCM><CFOP>5405</CFOP><uCom>UN</uCom><qCom>10.0000</qCom><vUnCom>1.00</vUnCom><vProd>10.00</vProd><cEANTrib>SEM GTIN</cEANTrib><uTrib>UN</uTrib><qTrib>10.0000</qTrib><vUnTrib>1.00</vUnTrib><indTot>1</indTot></prod>" &
            "<imposto><ICMS><ICMS60><orig>0</orig><CST>60</CST><vBCSTRet>123456.78</vBCSTRet><pST>18.00</pST><vICMSSTRet>22222.22</vICMSSTRet></ICMS60></ICMS></imposto></det>"
        IO.Directory.CreateDirectory(lcPasta)
        ' The first item's ICMS00 becomes Simples Nacional CSOSN 101 with credit 2.5600. Then the
        ' second item is appended, and then a carrier identified by CPF rather than CNPJ is added.
        IO.File.WriteAllText(IO.Path.Combine(lcPasta, lcChave & "-procNFe.xml"), mFunNFe("11222333000181", lcChave).Replace("<nNF>321</nNF>", "<nNF>325</nNF>") _
            .Replace("<ICMS00><orig>0</orig><CST>00</CST><modBC>3</modBC><vBC>250.00</vBC><pICMS>18.00</pICMS><vICMS>45.00</vICMS></ICMS00>", "<ICMSSN101><orig>0</orig><CSOSN>101</CSOSN><pCredSN>2.5600</pCredSN><vCredICMSSN>6.40</vCredICMSSN></ICMSSN101>") _
            .Replace("</ICMS></imposto></det>", "</ICMS></imposto></det>" & lcItem2) _
            .Replace("<modFrete>9</modFrete>", "<modFrete>9</modFrete><transporta><CPF>12345678909</CPF><xNome>Joao Carreteiro</xNome><xEnder>Rua A 1</xEnder><xMun>Campinas</xMun><UF>SP</UF></transporta>"))
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', EndUFE = 'SP'")
        mBase.mMensagens.Clear()

        Dim lcTela As Task = Nothing
        Dim lcForm As NorreRen.frmImportaXML = mFunAbreImportacao(lcPasta, lcTela)
        ' Importa para base as on the business's machines: pt-BR on the program's thread.
        mBase.gSubExecuta(Sub()
                              ' The thread's culture is saved so it can be restored after the
                              ' click, leaving later steps on the program's thread in their usual
                              ' culture.
                              Dim lcCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                              ' In pt-BR the comma is the decimal separator, while the file writes
                              ' amounts such as 2.5600 and 123456.78 with dots; the stored values
                              ' below must still match the file.
                              Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
                              Try
                                  mBase.mMensagens.Clear()
                                  mFunCtl(Of Button)(lcForm, "cmdImpBase").PerformClick()
                              Finally
                                  Threading.Thread.CurrentThread.CurrentCulture = lcCultura
                              End Try
                          End Sub)
        Assert.Equal({"Importação efetuada com sucesso"}, mBase.mMensagens)
        ' The credit rate 2.5600 reads as 2.56 after conversion to decimal(12,2). Alongside it
        ' come the retained base and value, and the carrier's CPF stored in the CNPJ/CPF field.
        Assert.Equal("2.56|123456.78|22222.22|12345678909", mBase.gFunLeValor("SELECT CONVERT(varchar, CONVERT(decimal(12,2), AliICMSCreSN)) + '|' + CONVERT(varchar, VlrBaseSubCpa) + '|' + CONVERT(varchar, VlrIcmsSubCpa) + '|' + FreCGCCPF FROM StMovNotaVda WHERE ChaveAcesso = '" & lcChave & "'"))
        ' The retained base is also stored on the CST 60 item's row, found by its description.
        Assert.Equal("123456.78", mBase.gFunLeValor("SELECT CONVERT(varchar, I.VlrBaseSubCpa) FROM StMovItemVda I JOIN StMovNotaVda N ON N.SeqEmp = I.SeqEmp AND N.CodLoj = I.CodLoj AND N.CodMov = I.CodMov WHERE N.ChaveAcesso = '" & lcChave & "' AND I.Descricao = 'Parafuso zincado'"))
        mSubFechaImportacao(lcForm, lcTela)
        IO.Directory.Delete(lcPasta, True)
        mSubApagaImportada(lcChave)
    End Sub

    ''' <summary>
    ''' Gera arquivo Contador behind the menu's licence check (the screen the menu opens), a period
    ''' and a ZIP name: mSubGeraLoteNFe asks the licence service, which refuses; no ZIP, the
    ''' screen stays.
    ''' </summary>
    <Fact>
    Public Sub GeraArquivoContador_ServicoDeLicencaRecusa()
        ' The ZIP must not exist at the end, because the licence refusal stops the export.
        Dim lcZip As String = IO.Path.Combine(IO.Path.GetTempPath(), mBase.mDatabase & "-LOTE.zip")
        ' The company is set before login. The licence call carries this CNPJ, as the log check
        ' below shows.
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = '11222333000181', RazSoc = 'Comercio Teste Ltda'")
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.mMensagens.Clear()

        ' The screen is shown modally through its default instance, on a task so that the test
        ' keeps running.
        Dim lcTela As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() prjEstoqueNFE4.My.MyProject.Forms.frmGerRemessa.ShowDialog()))
        Dim lcForm As frmGerRemessa = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         lcForm = Application.OpenForms.OfType(Of frmGerRemessa).FirstOrDefault(Function(f) f.Visible)
                                         Return lcForm IsNot Nothing
                                     End Function))
        ' The period and Salvar also run on a task, because Salvar opens a save dialog.
        Dim lcGera As Task = Task.Run(Sub() mBase.gSubExecuta(Sub()
                                                                   lcForm.txtDtaInicial.Value = #7/1/2023#
                                                                   lcForm.txtDtaFinal.Value = #7/31/2023#
                                                                   lcForm.cmdSalvar.PerformClick()
                                                               End Sub))
        Dim lcSalvar As Button = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         ' The save dialog is found by its Save button, as in the
                                         ' Sintegra test.
                                         lcSalvar = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).SelectMany(Function(f) mFunControles(f)).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                                         Return lcSalvar IsNot Nothing
                                     End Function))
        mBase.gSubExecuta(Sub()
                              ' The ComboBox holding the proposed ZIP name for the period set
                              ' above is given the temp path.
                              mFunControles(lcSalvar.FindForm()).OfType(Of ComboBox).First(Function(c) c.Text = "LOTE_0107_3107.zip").Text = lcZip
                              lcSalvar.PerformClick()
                          End Sub)
        ' The click must end once Save has been pressed and the licence answer has come back.
        Assert.True(lcGera.Wait(30000))

        ' A single message is expected: the licence refusal, with nothing about a written ZIP.
        Assert.Equal({"Licença do Software vencida, entre em contato com a Fornecedor Exemplo Ltda. www.fornecedor.example"}, mBase.mMensagens)
        ' The stub licence service logs each call it receives to the file named in LICSTUB_LOG.
        ' The call must carry the company's CNPJ.
        Assert.Contains("verificaCNPJ4 vCNPJ=11222333000181", IO.File.ReadAllText(Environment.GetEnvironmentVariable("LICSTUB_LOG")))
        Assert.False(IO.File.Exists(lcZip))
        ' The screen is still visible after the refusal. Cancela closes it so that ShowDialog
        ' returns and lcTela ends.
        mBase.gSubExecuta(Sub()
                              Assert.True(lcForm.Visible)
                              lcForm.BotCancela.PerformClick()
                          End Sub)
        Assert.True(lcTela.Wait(10000))
        ' The closed screen is disposed on the program's thread, as the other screens are.
        mBase.gSubExecuta(Sub() lcForm.Dispose())
    End Sub

    ''' <summary>
    ''' The invoice screen's Fatura button with a RelFAT layout beside the exe (test data; the
    ''' program ships none and its Load then hides the button): the shown invoice printed.
    ''' </summary>
    <Fact>
    Public Sub NotaFiscal_BotaoFatura_ImprimeANotaMostrada()
        ' RelFAT99.PRT is written beside the executable and deleted in the Finally.
        Dim lcLayout As String = IO.Path.Combine(prjEstoqueNFE4.My.Application.Info.DirectoryPath, "RelFAT99.PRT")
        ' The layout has three sections: a numeric parameter @SEQNOTA, a query joining the invoice
        ' to its customer on that parameter, and PRINT calls for the title, number, name and
        ' total, the total formatted #,##0.00.
        IO.File.WriteAllText(lcLayout, "#PARAMETRO" & vbLf & "{" & vbLf & "@SEQNOTA AS NUMERO" & vbLf & "}" & vbLf & "#RECORDSET" & vbLf & "{" & vbLf &
                             "SELECT CodNot, VlrTotal, StCliente.NomCli FROM StMovNotaVda LEFT JOIN StCliente ON StCliente.SeqReg = StMovNotaVda.SeqCli WHERE StMovNotaVda.SeqReg = @SEQNOTA " & vbLf & "}" & vbLf &
                             "#PRINT" & vbLf & "{" & vbLf & "PRINT(1, 1, 10, ""L"", ""Fatura da nota"")" & vbLf & "PRINT(1, 5, 5, ""L"", QUERY(""CodNot"", """"))" & vbLf &
                             "PRINT(2, 1, 10, ""L"", QUERY(""NomCli"", """"))" & vbLf & "PRINT(3, 1, 5, ""R"", FORMAT(QUERY(""VlrTotal"", """"), ""#,##0.00""))" & vbLf & "}" & vbLf)
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' One customer and two invoices for the first company: 456 with total 1234.5 and 457 with
        ' total 99. The search below asks for 456 only.
        mBase.gSubGrava("INSERT INTO StCliente (CodCli, NomCli) VALUES ('41', 'Cliente da Fatura') " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, SeqAlt, CodNot, CodSerie, SeqCli, DtaEnt, TipNot, CfoOpr, VlrTotal, StatusNFE) " &
                        "SELECT SeqReg, COALESCE(SeqCtaPri, 0), 7, 0, '000000456', '1', (SELECT MAX(SeqReg) FROM StCliente), '20240310', '0', '5102', 1234.5, 0 FROM SysEmpresa WHERE SeqReg = (SELECT MIN(SeqReg) FROM SysEmpresa) " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, SeqAlt, CodNot, CodSerie, SeqCli, DtaEnt, TipNot, CfoOpr, VlrTotal, StatusNFE) " &
                        "SELECT SeqReg, COALESCE(SeqCtaPri, 0), 8, 0, '000000457', '1', (SELECT MAX(SeqReg) FROM StCliente), '20240310', '0', '5102', 99, 0 FROM SysEmpresa WHERE SeqReg = (SELECT MIN(SeqReg) FROM SysEmpresa)")
        mBase.mMensagens.Clear()

        Try
            ' Opens the invoice screen from the menu and types the number. Enter is sent through
            ' the protected OnKeyDown, reached by reflection, which runs the screen's search.
            Dim lcTela As frmMatCadNotaVenda = mBase.gFunExecuta(Function()
                                                                     lcMain.mnuMovNotVenda.PerformClick()
                                                                     Dim f As frmMatCadNotaVenda = prjEstoqueNFE4.My.MyProject.Forms.frmMatCadNotaVenda
                                                                     f.txtCodNotPes.Text = "000000456"
                                                                     GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtCodNotPes, {New KeyEventArgs(Keys.Enter)})
                                                                     Return f
                                                                 End Function)
            ' The button as a Load that found the layout leaves it; the windows enabled again after
            ' the hidden login dialog, as the program's Idle handler (ApplicationEvents) does.
            Dim lcTexto As String = mFunImprime(Sub()
                                                    lcMain.Enabled = True
                                                    lcTela.cmdImprimeFat.Visible = True
                                                    lcTela.cmdImprimeFat.Enabled = True
                                                    lcTela.cmdImprimeFat.PerformClick()
                                                End Sub, "Fatura da nota")

            ' The title is followed by the stored number 000000456.
            Assert.Matches("Fatura da nota\s+000000456", lcTexto)
            Assert.Contains("Cliente da Fatura", lcTexto)
            ' 1234.5 formatted as #,##0.00 gives 1,234.50 or 1.234,50 depending on the culture;
            ' the pattern accepts either separator.
            Assert.Matches("1[.,]234[.,]50", lcTexto)
            Assert.Empty(mBase.mMensagens)
        Finally
            ' The layout must not be left beside the executable.
            IO.File.Delete(lcLayout)
        End Try
    End Sub

    ''' <summary>
    ''' The modal windows a test left open when a step failed (a file dialog, the screen that showed
    ''' it): closed here, the innermost first, until each has ended its loop; then they and the
    ''' period dialog (a default instance that ends hidden) are let go while their owners live, not
    ''' later by Mono's finalizer.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms closed by the loop are gathered so that each is disposed once afterwards.
        Dim lcFechados As New List(Of Form)
        mBase.gFunEspera(Function()
                             ' The last modal form in OpenForms is taken as the innermost one.
                             Dim lcForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                             ' Returning True ends the wait once no modal form is left.
                             If lcForm Is Nothing Then Return True
                             ' Close may not remove the form from OpenForms at once, so the same
                             ' form can come back on the next poll; hence the Contains check.
                             lcForm.Close()
                             If Not lcFechados.Contains(lcForm) Then lcFechados.Add(lcForm)
                             Return False
                         End Function)
        mBase.gSubExecuta(Sub()
                              ' Disposal runs on the program's thread and covers the closed modal
                              ' forms and the period dialog's default instance.
                              lcFechados.ForEach(Sub(f) f.Dispose())
                              prjEstoqueNFE4.My.MyProject.Forms.frmGENPeriodo.Dispose()
                          End Sub)
    End Sub

    ''' <summary>
    ''' The key is built from fixed leading digits, the 14-digit CNPJ, fixed digits, the nine-digit
    ''' number and fixed trailing digits: 2+4+14+2+3+9+1+8 makes 43. mFunDigVerMod11 then adds one
    ''' check digit, for 44.
    ''' </summary>
    Private Function mFunChave(ByVal vCNPJ As String, ByVal vNumero As String) As String
        Dim lcChave As String = "35" & "2403" & vCNPJ & "55" & "001" & vNumero & "1" & "12345678"
        Return lcChave & New NorreRen.modEnvia().mFunDigVerMod11(lcChave)
    End Function

    ''' <summary>An authorised NF-e 4.00 (nfeProc with protNFe) of the emitter vCNPJ: one item, 250,00 with 18% ICMS.</summary>
    Private Function mFunNFe(ByVal vCNPJ As String, ByVal vChave As String) As String
        ' cDV repeats the key's last character, and both Reference URI and chNFe repeat the key
        ' itself, so the content matches the file name. The tests reshape this text with Replace
        ' on exact fragments, so any change here breaks those replacements.
        Return "<?xml version=""1.0"" encoding=""UTF-8""?><nfeProc versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""><NFe><infNFe Id=""NFe" & vChave & """ versao=""4.00"">" &
            "<ide><cUF>35</cUF><cNF>12345678</cNF><natOp>Venda</natOp><mod>55</mod><serie>1</serie><nNF>321</nNF><dhEmi>2024-03-10T10:00:00-03:00</dhEmi><dhSaiEnt>2024-03-10T10:00:00-03:00</dhSaiEnt>" &
            "<tpNF>1</tpNF><idDest>1</idDest><cMunFG>3509502</cMunFG><tpImp>1</tpImp><tpEmis>1</tpEmis><cDV>" & Right(vChave, 1) & "</cDV><tpAmb>1</tpAmb><finNFe>1</finNFe><indFinal>0</indFinal><indPres>1</indPres><procEmi>0</procEmi><verProc>1.0</verProc></ide>" &
            "<emit><CNPJ>" & vCNPJ & "</CNPJ><xNome>Emitente</xNome><enderEmit><xLgr>Rua das Flores</xLgr><nro>100</nro><xBairro>Centro</xBairro><cMun>3509502</cMun><xMun>Campinas</xMun><UF>SP</UF><CEP>13010000</CEP><cPais>1058</cPais><xPais>Brasil</xPais></enderEmit><IE>244000000111</IE><CRT>3</CRT></emit>" &
            "<dest><CNPJ>55666777000188</CNPJ><xNome>Cliente Importado S/A</xNome><enderDest><xLgr>Av. Brasil</xLgr><nro>500</nro><xBairro>Jardim</xBairro><cMun>3550308</cMun><xMun>Sao Paulo</xMun><UF>SP</UF><CEP>01430000</CEP><cPais>1058</cPais><xPais>Brasil</xPais><fone>1133330000</fone></enderDest><indIEDest>1</indIEDest><IE>110042490114</IE></dest>" &
            "<det nItem=""1""><prod><cProd>P9</cProd><cEAN>SEM GTIN</cEAN><xProd>Arruela lisa</xProd><NCM>73182200</NCM><CFOP>5102</CFOP><uCom>UN</uCom><qCom>100.0000</qCom><vUnCom>2.50</vUnCom><vProd>250.00</vProd><cEANTrib>SEM GTIN</cEANTrib><uTrib>UN</uTrib><qTrib>100.0000</qTrib><vUnTrib>2.50</vUnTrib><indTot>1</indTot></prod>" &
            "<imposto><ICMS><ICMS00><orig>0</orig><CST>00</CST><modBC>3</modBC><vBC>250.00</vBC><pICMS>18.00</pICMS><vICMS>45.00</vICMS></ICMS00></ICMS></imposto></det>" &
            "<total><ICMSTot><vBC>250.00</vBC><vICMS>45.00</vICMS><vBCST>0.00</vBCST><vST>0.00</vST><vProd>250.00</vProd><vFrete>0.00</vFrete><vSeg>0.00</vSeg><vDesc>0.00</vDesc><vIPI>0.00</vIPI><vOutro>0.00</vOutro><vNF>250.00</vNF></ICMSTot></total>" &
            "<transp><modFrete>9</modFrete></transp><pag><detPag><tPag>01</tPag><vPag>250.00</vPag></detPag></pag></infNFe>" &
            "<Signature xmlns=""http://www.w3.org/2000/09/xmldsig#""><SignedInfo><Reference URI=""#NFe" & vChave & """><DigestValue>AAAA</DigestValue></Reference></SignedInfo><SignatureValue>AAAA</SignatureValue></Signature></NFe>" &
            "<protNFe versao=""4.00""><infProt><tpAmb>1</tpAmb><verAplic>SP_NFE_PL009_V4</verAplic><chNFe>" & vChave & "</chNFe><dhRecbto>2024-03-10T10:05:00-03:00</dhRecbto><nProt>135240000000001</nProt><digVal>AAAA</digVal><cStat>100</cStat><xMotivo>Autorizado o uso da NF-e</xMotivo></infProt></protNFe></nfeProc>"
    End Function

    ''' <summary>The import screen as a caller opens it with a folder (mSubImportaNFe), once shown; vTela ends when it closes.</summary>
    Private Function mFunAbreImportacao(ByVal vPasta As String, ByRef vTela As Task) As NorreRen.frmImportaXML
        ' The form is captured inside the wait so the first visible import screen is returned.
        Dim lcForm As NorreRen.frmImportaXML = Nothing
        ' The library's entry point receives the server and port, database, user, password and
        ' folder. It blocks while the screen is shown, hence the task.
        vTela = Task.Run(Sub() mBase.gSubExecuta(Sub() Call New NorreRen.modEnvia().mSubImportaNFe("127.0.0.1," & mBase.mPorta, mBase.mDatabase, "sa", mBase.mSenhaSa, vPasta)))
        Assert.True(mBase.gFunEspera(Function()
                                         lcForm = Application.OpenForms.OfType(Of NorreRen.frmImportaXML).FirstOrDefault(Function(f) f.Visible)
                                         Return lcForm IsNot Nothing
                                     End Function))
        Return lcForm
    End Function

    ''' <summary>Sair on the import screen, and the screen closed.</summary>
    Private Sub mSubFechaImportacao(ByVal vForm As Form, ByVal vTela As Task)
        ' On this screen the Sair button is named Button1.
        mBase.gSubExecuta(Sub() mFunCtl(Of Button)(vForm, "Button1").PerformClick())
        ' The opening task ends only once the screen has closed.
        Assert.True(vTela.Wait(10000))
        mBase.gSubExecuta(Sub() vForm.Dispose())
    End Sub

    ''' <summary>The class's other tests read every invoice: the imported one of key vChave goes, with its items and XML.</summary>
    Private Sub mSubApagaImportada(ByVal vChave As String)
        ' Items go first, then the stored XML, then the invoice, each found through the key. Items
        ' are matched to the invoice on SeqEmp, CodLoj and CodMov.
        mBase.gSubGrava("DELETE FROM stMovItemVda WHERE EXISTS (SELECT * FROM stMovNotaVda N WHERE N.SeqEmp = stMovItemVda.SeqEmp AND N.CodLoj = stMovItemVda.CodLoj AND N.CodMov = stMovItemVda.CodMov AND N.ChaveAcesso = @p0) " &
                        "DELETE FROM StMovNotaVdaNFe WHERE SeqReg IN (SELECT SeqReg FROM stMovNotaVda WHERE ChaveAcesso = @p0) " &
                        "DELETE FROM stMovNotaVda WHERE ChaveAcesso = @p0", vChave)
    End Sub

    Private Function mFunCtl(Of T As Control)(ByVal vForm As Form, ByVal vNome As String) As T
        ' Searches all nested controls. Index 0 throws when no control has the name, and
        ' DirectCast throws when the control found is not a T.
        Return DirectCast(vForm.Controls.Find(vNome, True)(0), T)
    End Function

    Private Function mFunControles(ByVal vPai As Control) As IEnumerable(Of Control)
        ' Depth first: each child is followed by all of its descendants. The sequence is lazy, so
        ' the tree is read only when it is enumerated.
        Return vPai.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(mFunControles(c)))
    End Function

    ''' <summary>Runs vAcao on the program's thread, presses OK in the print dialog when one shows, and returns the text of the PDF that the CUPS queue wrote.</summary>
    Private Function mFunImprime(ByVal vAcao As Action, ByVal vNome As String) As String
        ' The folder under HOME where the PDF queue writes. It is created so that listing the
        ' existing files works on a fresh machine.
        Dim lcPasta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        IO.Directory.CreateDirectory(lcPasta)
        ' PDFs already present are remembered, so only new ones are read.
        Dim lcAntes As New HashSet(Of String)(IO.Directory.GetFiles(lcPasta, "*.pdf"))
        ' The action runs on a task, as printing shows a modal dialog.
        Dim lcTarefa As Task = Task.Run(Sub() mBase.gSubExecuta(vAcao))
        Dim lcTexto As String = Nothing

        ' Up to 600 rounds of 50 ms, about 30 seconds, each pressing OK in any visible Print
        ' dialog, until the action ends.
        For lnI As Integer = 1 To 600
            If lcTarefa.IsCompleted Then Exit For
            mBase.gSubExecuta(Sub()
                                  Dim lcDialogo As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Print" AndAlso f.Visible)
                                  ' Only the dialog's direct child buttons are searched for OK.
                                  If lcDialogo IsNot Nothing Then lcDialogo.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                              End Sub)
            Threading.Thread.Sleep(50)
        Next
        ' The action must have ended, whether or not a dialog appeared.
        Assert.True(lcTarefa.Wait(30000))
        ' cups-pdf names every job of Mono "Untitled": the new PDF that holds vNome.
        For lnI As Integer = 1 To 300
            ' Up to 300 rounds of at least 100 ms each, waiting for the queue to write the job's
            ' file.
            Threading.Thread.Sleep(100)
            For Each lcPdf As String In IO.Directory.GetFiles(lcPasta, "*.pdf").Where(Function(f) Not lcAntes.Contains(f))
                ' A further pause before each new file is read, giving the queue time to finish
                ' writing it.
                Threading.Thread.Sleep(300)
                ' pdftotext with -layout keeps the columns as spaces and, given - as its output,
                ' writes the text to standard output.
                lcTexto = clsBaseTeste.gFunExecutaProcesso("pdftotext", "-layout """ & lcPdf & """ -")
                If lcTexto.Contains(vNome) Then Return lcTexto
                ' A new PDF without vNome belongs to another job and is not read again.
                lcAntes.Add(lcPdf)
            Next
        Next
        ' The test fails with the name when no new PDF held it within the rounds.
        Assert.True(False, "PDF not printed: " & vNome)
        Return Nothing
    End Function

End Class
