Imports System.Reflection

''' <summary>
''' The sales invoice screen (Movimento → Nota Fiscal de venda) driven as a user does:
''' buttons pressed, fields typed (their Enter, GotFocus, Validating and Leave events raised as a
''' focus change raises them), the database read after the save.
''' </summary>
Public Class tstNotaVenda
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste
    Private Shared mSemeados As New HashSet(Of String)

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
    End Sub

    ''' <summary>
    ''' A customer on file: two products with quantity, price and discount typed in the grid, the
    ''' CFOP the products' CST gives, freight with a carrier, two instalments; saved, then found by
    ''' its number, changed and saved again.
    ''' </summary>
    <Fact>
    Public Sub NovaNota_ClienteCadastrado_GravaItensTotaisFreteParcelas_EAltera()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lcNumero As String = Trim(mBase.gFunLeValor("SELECT CodUltNot FROM SysEmpresa"))

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              Assert.True(f.mHabEdi)
                              Assert.Equal(1, f.sprItens.Rows.Count)
                              mSubDigita(f.txtCodCli, "11444777000161")
                              Assert.Equal("Cliente Cadastrado", f.txtNomCli.Text)
                              mSubItem(f, "000001", 2, 100, 10)
                              mSubItem(f, "000002", 3, 50, 0)
                              Assert.Equal(3, f.sprItens.Rows.Count)
                              mSubDigita(f.txtCodFre, "0001")
                              mSubDigita(f.txtVlrFrete, 20D)
                              mSubDigita(f.txtQtdParc, 2D)
                              Assert.Equal("2:350:175", f.sprFatura.Rows.Count & ":" & f.txtVlrCobrado.Value & ":" & f.sprFatura(4, 1).Value)
                              Assert.Equal("180.00", f.sprItens(9, 0).Value)
                              Assert.Equal(350D, f.txtVlrBaseICM.Value)
                              Assert.Equal(63D, f.txtVlrICMS.Value)
                              f.cmdOk.PerformClick()
                          End Sub)

        Assert.Empty(mBase.mMensagens)
        Dim lnSeq As Integer = mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
        Assert.Equal(lcNumero, Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal(CInt(mBase.gFunLeValor("SELECT SeqReg FROM StCliente WHERE CodCgcCpf = '11444777000161'")), CInt(mBase.gFunLeValor("SELECT SeqCli FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal("510201", Trim(mBase.gFunLeValor("SELECT CfoOpr FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal("0001", Trim(mBase.gFunLeValor("SELECT CodFre FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal(20D, CDec(mBase.gFunLeValor("SELECT VlrFrete FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal(63D, CDec(mBase.gFunLeValor("SELECT VlrICMS FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal(350D, CDec(mBase.gFunLeValor("SELECT VlrTotal FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal("000001:2:90:180|000002:3:50:150", mFunItens(lnSeq))
        Assert.Equal("", String.Join(vbLf, mBase.gFunErrosSQL().Where(Function(x) Not x.Contains("ERROR 3701"))))
        Assert.Equal("2:350", mBase.gFunLeValor("SELECT CAST(COUNT(*) AS varchar(5)) + ':' + CAST(CAST(SUM(Valor) AS int) AS varchar(10)) FROM StMovFatura WHERE SeqNot = " & lnSeq))
        Assert.Equal(Format(Val(lcNumero) + 1, "000000"), Trim(mBase.gFunLeValor("SELECT CodUltNot FROM SysEmpresa")))

        ' Found again by its number, changed (the second item's quantity) and saved.
        mBase.gSubExecuta(Sub()
                              mSubProcura(f, lcNumero)
                              Assert.Equal(2, f.sprItens.Rows.Count)
                              f.cmdAltera.PerformClick()
                              Assert.True(f.mHabEdi)
                              mSubClicaCelula(f, 6, 1)
                              mSubDigita(f.txtColQtd, 5D)
                              f.cmdOk.PerformClick()
                          End Sub)
        Assert.Empty(mBase.mMensagens)
        Assert.Equal("000001:2:90:180|000002:5:50:250", mFunItens(lnSeq))
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT SeqAlt FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM stMovNotaVda")) - CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM stMovNotaVda WHERE SeqReg <> " & lnSeq)))
    End Sub

    ''' <summary>A code not on file starts a new customer, saved with the invoice.</summary>
    <Fact>
    Public Sub NovaNota_ClienteNovo_GravaOCliente()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubDigita(f.txtCodCli, "11222333000181")
                              f.txtNomCli.Text = "Mercado Novo"
                              mSubDigita(f.txtRazSoc, "Mercado Novo Ltda")
                              f.txtEndUF.Text = "SP"
                              mSubDigita(f.txtEndNum, "12")
                              mSubItem(f, "000002", 1, 50, 0)
                              f.cmdOk.PerformClick()
                          End Sub)

        Assert.Empty(mBase.mMensagens)
        Assert.Equal("Mercado Novo Ltda", mBase.gFunLeValor("SELECT RazSoc FROM StCliente WHERE CodCgcCpf = '11222333000181'"))
        Assert.Equal(CInt(mBase.gFunLeValor("SELECT SeqReg FROM StCliente WHERE CodCgcCpf = '11222333000181'")), CInt(mBase.gFunLeValor("SELECT SeqCli FROM stMovNotaVda WHERE SeqReg = (SELECT MAX(SeqReg) FROM stMovNotaVda)")))
    End Sub

    ''' <summary>Procura lists the invoices; a double click shows one.</summary>
    <Fact>
    Public Sub Procura_ListaEAbreANota()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnSeq As Integer = mFunNotaGravada(f)

        mBase.gSubExecuta(Sub()
                              f.cmdConsulta.PerformClick()
                              Dim lcLista As frmMATListaNotaVenda = prjEstoqueNFE4.My.MyProject.Forms.frmMATListaNotaVenda
                              Dim lnRow As Integer = lcLista.Grid1.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells(0).Value) = lnSeq).Index
                              lcLista.Grid1.GetType.GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lcLista.Grid1, {New DataGridViewCellEventArgs(1, lnRow)})
                              Assert.Equal(Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & lnSeq)), f.txtCodNot.Text)
                              Assert.Equal(1, f.sprItens.Rows.Count)
                          End Sub)
    End Sub

    ''' <summary>
    ''' An item of a saved invoice deleted (Altera, delete on item 2, Salvar): the stored items, the
    ''' header's total and the instalments follow.
    ''' </summary>
    <Fact>
    Public Sub ExcluiItem_TotaisAcompanham()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubDigita(f.txtCodCli, "11444777000161")
                              mSubItem(f, "000001", 1, 100, 0)
                              mSubItem(f, "000002", 1, 50, 0)
                              mSubDigita(f.txtQtdParc, 2D)
                              f.cmdOk.PerformClick()
                              f.cmdAltera.PerformClick()
                              f.sprItens.CurrentCell = f.sprItens(0, 1)
                              f.cmd_delete_item.PerformClick()
                              Assert.Equal(100D, f.sayVlrTotal.Value)
                              f.cmdOk.PerformClick()
                          End Sub)
        Assert.Empty(mBase.mMensagens)
        Dim lnSeq As Integer = mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
        Assert.Equal("000001:1:100:100", mFunItens(lnSeq))
        Assert.Equal(100D, CDec(mBase.gFunLeValor("SELECT VlrTotal FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal("2:100", mBase.gFunLeValor("SELECT CAST(COUNT(*) AS varchar(5)) + ':' + CAST(CAST(SUM(Valor) AS int) AS varchar(10)) FROM StMovFatura WHERE SeqNot = " & lnSeq))
    End Sub

    ''' <summary>
    ''' A saved invoice found by its number: Altera, the window's close box (refused while editing),
    ''' OK, Cancela, Sair: the screen closes and the program goes on (no error reaches the loop).
    ''' </summary>
    <Fact>
    Public Sub FechaRecusado_Cancela_Sair_FechaATela()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lcNota As String = Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & mFunNotaGravada(f)))
        Dim lcErro As Exception = Nothing
        Dim lcTrata As New Threading.ThreadExceptionEventHandler(Sub(o, e) lcErro = e.Exception)
        f = mFunAbreTela()

        mBase.gSubExecuta(Sub()
                              AddHandler Application.ThreadException, lcTrata
                              mSubProcura(f, lcNota)
                              f.cmdAltera.PerformClick()
                              f.Close()
                              f.cmdCancela.PerformClick()
                              f.cmdSair.PerformClick()
                              RemoveHandler Application.ThreadException, lcTrata
                          End Sub)
        Assert.Null(lcErro)
        Assert.True(f.IsDisposed)
        Assert.Equal({"Esta tela não pode ser fechado enquanto está em edição"}, mBase.mMensagens)
    End Sub

    ''' <summary>
    ''' The Frete box entered, then Sair; Adiciona, the Qtde of the first row entered, X
    ''' (refused), the customer box entered, X (refused), Cancela, Sair. A close validates only the
    ''' box being left, not every box against the value of the one entered last: no error, the form closed.
    ''' </summary>
    <Fact>
    Public Sub Fecha_AposCaixaNumericaOuDeTexto_SemValidarAsOutras()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lcErro As Exception = Nothing
        Dim lcTrata As New Threading.ThreadExceptionEventHandler(Sub(o, e) lcErro = e.Exception)
        mBase.gSubExecuta(Sub()
                              AddHandler Application.ThreadException, lcTrata
                              mSubEvento(f.txtVlrFrete, "OnEnter", EventArgs.Empty)
                              mSubEvento(f.txtVlrFrete, "OnGotFocus", EventArgs.Empty)
                              f.cmdSair.PerformClick()
                          End Sub)
        Assert.True(f.IsDisposed)

        f = mFunAbreTela()
        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubEvento(f.txtColQtd, "OnEnter", EventArgs.Empty)
                              mSubEvento(f.txtColQtd, "OnGotFocus", EventArgs.Empty)
                              f.Close()
                              mSubEvento(f.txtCodCli, "OnEnter", EventArgs.Empty)
                              mSubEvento(f.txtCodCli, "OnGotFocus", EventArgs.Empty)
                              f.Close()
                              f.cmdCancela.PerformClick()
                              f.cmdSair.PerformClick()
                              RemoveHandler Application.ThreadException, lcTrata
                          End Sub)
        Assert.Null(lcErro)
        Assert.True(f.IsDisposed)
        Assert.Equal(Enumerable.Repeat("Esta tela não pode ser fechado enquanto está em edição", 2), mBase.mMensagens)
    End Sub

    ''' <summary>Copia: a new invoice with the items of the one shown; the source stays as it was.</summary>
    <Fact>
    Public Sub Copia_NovaNotaEOriginalIntacta()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnSeq As Integer = mFunNotaGravada(f)
        Dim lcAntes As String = mFunItens(lnSeq) & mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & lnSeq)

        mBase.gSubExecuta(Sub()
                              f.cmdAddCopy.PerformClick()
                              Assert.True(f.mHabEdi)
                              f.cmdOk.PerformClick()
                          End Sub)

        Assert.Empty(mBase.mMensagens)
        Dim lnCopia As Integer = mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
        Assert.NotEqual(lnSeq, lnCopia)
        Assert.Equal(lcAntes, mFunItens(lnSeq) & mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & lnSeq))
        Assert.Equal(mFunItens(lnSeq), mFunItens(lnCopia))
    End Sub

    ''' <summary>A complementary invoice of a saved one (Tipo de emissão Complementar, its number).</summary>
    <Fact>
    Public Sub NotaComplementar_DeUmaNotaGravada()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnSeq As Integer = mFunNotaGravada(f)
        Dim lcNota As String = Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & lnSeq))

        mBase.gSubExecuta(Sub()
                              mSubAdicionaReferida(f, 1, lcNota)
                              mSubDigita(f.txtVlrICMS, 7D)
                              f.cmdOk.PerformClick()
                          End Sub)

        Dim lnComp As Integer = mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
        Assert.NotEqual(lnSeq, lnComp)
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT FlaNFComp FROM stMovNotaVda WHERE SeqReg = " & lnComp)))
        Assert.Equal(7D, CDec(mBase.gFunLeValor("SELECT VlrICMS FROM stMovNotaVda WHERE SeqReg = " & lnComp)))
    End Sub

    ''' <summary>A sales order typed in the order box: its customer and items come into a new invoice.</summary>
    <Fact>
    Public Sub ImportaPedidoDeVenda()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnSeqEmp As Integer
        mBase.gSubExecuta(Sub() lnSeqEmp = gnSeqEmp)
        mBase.gSubGrava("INSERT INTO StMovPedVenda (SeqEmp, CodLoj, CodMov, CodPed, SeqCli, DtaEnt, FlaModoVenda) " &
                        "SELECT SeqReg, COALESCE(SeqCtaPri, 0), 55, 'P55', (SELECT SeqReg FROM StCliente WHERE CodCgcCpf = '11444777000161'), GETDATE(), 0 FROM SysEmpresa WHERE SeqReg = @p0 " &
                        "INSERT INTO StMovItemPed (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, SeqOrdDoc, CodMat, CodVar, CodSeqInc, Descricao, UN, Qtde, VlrUnit, VlrTotal, VlrTabela, SitTrib, CodCfo, PerDesc) " &
                        "SELECT 'VEND', SeqEmp, CodLoj, CodMov, 0, 1, '000002', '000', 1, 'Arruela lisa', 'UN', 4, 50, 200, 50, '000', '510201', 0 FROM StMovPedVenda WHERE CodMov = 55", lnSeqEmp)

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubDigita(f.txtCodPed, "55")
                              Assert.Equal("Cliente Cadastrado", f.txtNomCli.Text)
                              f.cmdOk.PerformClick()
                          End Sub)

        Dim lnSeq As Integer = mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
        Assert.Equal(55, CInt(mBase.gFunLeValor("SELECT CodMovOrc FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal("000002:4:50:200", mFunItens(lnSeq))
    End Sub

    ''' <summary>Cancela leaves edit mode and shows the invoice as saved; Sair closes the screen.</summary>
    <Fact>
    Public Sub Cancela_SaiDaEdicao_Sair_FechaATela()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnSeq As Integer = mFunNotaGravada(f)

        mBase.gSubExecuta(Sub()
                              f.cmdAltera.PerformClick()
                              mSubDigita(f.txtColCodigo, "000002")
                              Assert.Equal(3, f.sprItens.Rows.Count)
                              f.cmdCancela.PerformClick()
                              Assert.False(f.mHabEdi)
                              Assert.False(f.cmdOk.Visible)
                              Assert.Equal(1, f.sprItens.Rows.Count)
                              f.cmdSair.PerformClick()
                              Assert.True(f.IsDisposed)
                          End Sub)
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM stMovItemVda WHERE CodMov = (SELECT CodMov FROM stMovNotaVda WHERE SeqReg = " & lnSeq & ")")))
    End Sub

    ''' <summary>
    ''' The code's checks: no customer, an operation (CFOP) not on file; with its only item deleted
    ''' the invoice has no operation left either, and that check, which comes before the one of the
    ''' items, refuses it.
    ''' </summary>
    <Fact>
    Public Sub Recusas_SemCliente_CFOPDesconhecido_SemItens()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnAntes As Integer = mBase.gFunLeValor("SELECT COUNT(*) FROM stMovNotaVda")

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubItem(f, "000001", 1, 100, 0)
                              f.cmdOk.PerformClick()
                              Assert.True(f.mHabEdi)

                              mSubClicaCelula(f, 4, 0)
                              Dim lcCfo As String = f.sprItens(4, 0).Value
                              mSubDigita(f.txtColCFO, "5999")
                              Assert.Equal(lcCfo, f.sprItens(4, 0).Value)

                              f.cmd_delete_item.PerformClick()
                              mSubDigita(f.txtCodCli, "11444777000161")
                              f.cmdOk.PerformClick()
                              Assert.True(f.mHabEdi)
                          End Sub)

        Assert.Equal({"Informe o cliente da nota fiscal", "Codigo inválido", "Informe a natureza de operação (CFOP) da nota fiscal"}, mBase.mMensagens)
        Assert.Equal(lnAntes, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM stMovNotaVda")))
    End Sub

    ''' <summary>
    ''' The program started, the input rows of the jobs in its database (company state and next
    ''' invoice number, the operation 5102 for CST 00, two products, a customer, a carrier), and
    ''' Movimento → Nota Fiscal de venda.
    ''' </summary>
    Private Function mFunAbreTela() As frmMatCadNotaVenda
        ' Invoice numbers from the company's counter (SysEmpresa.CodUltNot), read at the login.
        If Not mSemeados.Contains(mBase.mDatabase) Then
            mBase.gSubGrava("IF NOT EXISTS (SELECT * FROM SysParametro WHERE Parametro = 'gParGeraNF') INSERT INTO SysParametro (Parametro, Valor) VALUES ('gParGeraNF', '1')")
        End If
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        ' Mono leaves the forms disabled after the hidden login dialog; the program's
        ' Application.Idle handler (My/ApplicationEvents.vb) enables them again, as here.
        mBase.gSubExecuta(Sub() Application.OpenForms.Cast(Of Form).Where(Function(lcForm) Not lcForm.Modal).ToList.ForEach(Sub(lcForm) lcForm.Enabled = True))
        If mSemeados.Add(mBase.mDatabase) Then
            mBase.gSubGrava("UPDATE SysEmpresa SET EndUFE = 'SP', CodUltNot = @p0, CodSerie = '1' " &
                            "INSERT INTO SysNatOperacao (CodCfo, NomCfo, ComNat, CST, AliICMS, FlaPadrao, FlaEnt, FlaOutUF, FlaSimRem, FlaDev, FlaServ, FlaImp) VALUES (@p1, 'Venda', 'de mercadoria', '00', 18, 1, 0, 0, 0, 0, 0, 0) " &
                            "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib, Preco_vend) VALUES ('000001', '000001', 'Parafuso sextavado', 'UN', '000', 100) " &
                            "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, SitTrib, Preco_vend) VALUES ('000002', '000002', 'Arruela lisa', 'UN', '000', 50) " &
                            "INSERT INTO StCliente (CodCli, NomCli, RazSoc, CodCgcCpf, EndLog, EndNom, EndNum, EndBai, EndCid, EndUF) " &
                            "VALUES ('1', 'Cliente Cadastrado', 'Cliente Cadastrado Ltda', '11444777000161', 'Rua', 'das Flores', '10', 'Centro', 'Campinas', 'SP') " &
                            "INSERT INTO SysFrete (CodFre, FreNom, FreRazSoc, FreEndUf) VALUES ('0001', 'Transporta', 'Transportadora Teste Ltda', 'SP')",
                            "000101", "510201")
        End If
        mBase.mMensagens.Clear()
        Return mBase.gFunExecuta(Function()
                                     lcMain.mnuMovNotVenda.PerformClick()
                                     Return prjEstoqueNFE4.My.MyProject.Forms.frmMatCadNotaVenda
                                 End Function)
    End Function

    ''' <summary>A saved invoice of one item (000001, 1 x 100) and, when vCod2 is given, a second (vCod2, 1 x vPreco2), shown on the screen; its SeqReg.</summary>
    Private Function mFunNotaGravada(ByVal f As frmMatCadNotaVenda, Optional ByVal vCod2 As String = "", Optional ByVal vPreco2 As Decimal = 0) As Integer
        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubDigita(f.txtCodCli, "11444777000161")
                              mSubItem(f, "000001", 1, 100, 0)
                              If vCod2 <> "" Then mSubItem(f, vCod2, 1, vPreco2, 0)
                              f.cmdOk.PerformClick()
                          End Sub)
        Assert.Empty(mBase.mMensagens)
        Return mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
    End Function

    ''' <summary>
    ''' An item typed on the entry row: its code, then quantity, price and discount; Tab past the
    ''' row's last box goes to the new entry row.
    ''' </summary>
    Private Sub mSubItem(ByVal f As frmMatCadNotaVenda, ByVal vCod As String, ByVal vQtd As Decimal, ByVal vPreco As Decimal, ByVal vDesc As Decimal)
        mSubDigita(f.txtColCodigo, vCod)
        mSubDigita(f.txtColQtd, vQtd)
        mSubDigita(f.txtColVlrUnitario, vPreco)
        mSubDigita(f.txtColPerDesc, vDesc)
        mSubEvento(f.txtColFim, "OnGotFocus", EventArgs.Empty)
    End Sub

    ''' <summary>Enter in the search box with an invoice number.</summary>
    Private Sub mSubProcura(ByVal f As frmMatCadNotaVenda, ByVal vNota As String)
        f.txtCodNotPes.Text = vNota
        mSubEvento(f.txtCodNotPes, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Types vValor in a field as focus moving in and out of it does: Enter, GotFocus, the value,
    ''' Validating, Validated, Leave, LostFocus.
    ''' </summary>
    Private Sub mSubDigita(ByVal vCtl As Control, ByVal vValor As Object)
        mSubEvento(vCtl, "OnEnter", EventArgs.Empty)
        mSubEvento(vCtl, "OnGotFocus", EventArgs.Empty)
        If TypeOf vCtl Is NumericUpDown Then
            CType(vCtl, NumericUpDown).Value = vValor
        Else
            vCtl.Text = vValor
        End If
        mSubEvento(vCtl, "OnValidating", New System.ComponentModel.CancelEventArgs)
        mSubEvento(vCtl, "OnValidated", EventArgs.Empty)
        mSubEvento(vCtl, "OnLeave", EventArgs.Empty)
        mSubEvento(vCtl, "OnLostFocus", EventArgs.Empty)
    End Sub

    Private Sub mSubClicaCelula(ByVal f As frmMatCadNotaVenda, ByVal vCol As Integer, ByVal vRow As Integer)
        f.sprItens.CurrentCell = f.sprItens(0, vRow)
        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.sprItens, {New DataGridViewCellEventArgs(vCol, vRow)})
    End Sub

    ''' <summary>Adiciona, the emission type vTipo chosen (1 complementar, 2 ajuste) and the invoice vNota referred to.</summary>
    Private Sub mSubAdicionaReferida(ByVal f As frmMatCadNotaVenda, ByVal vTipo As Integer, ByVal vNota As String)
        f.cmdAdiciona.PerformClick()
        f.cboTipoEmissao.SelectedIndex = vTipo
        f.cboTipoEmissao.GetType.GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.cboTipoEmissao, {EventArgs.Empty})
        mSubDigita(f.txtCodPedCli, vNota)
    End Sub

    Private Sub mSubEvento(ByVal vCtl As Control, ByVal vMetodo As String, ByVal vArgs As EventArgs)
        GetType(Control).GetMethod(vMetodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vCtl, {vArgs})
    End Sub

    ''' <summary>The stored items of an invoice: code:qty:unit:total, in order.</summary>
    Private Function mFunItens(ByVal vSeqReg As Integer) As String
        Dim lcItens As New List(Of String)
        Using lcCon As New SqlClient.SqlConnection("server=127.0.0.1," & mBase.mPorta & ";User ID=sa;Password=" & mBase.mSenhaSa & ";Initial Catalog=" & mBase.mDatabase)
            lcCon.Open()
            Dim lcCmd As New SqlClient.SqlCommand("SELECT I.CodMat, I.Qtde, I.VlrUnit, I.VlrTotal FROM stMovItemVda I JOIN stMovNotaVda N ON N.SeqEmp = I.SeqEmp AND N.CodLoj = I.CodLoj AND N.CodMov = I.CodMov " &
                                                  "WHERE N.SeqReg = @SeqReg AND I.TipMov = 'VEND' AND COALESCE(I.CodMovSeq, 0) = 0 ORDER BY I.SeqOrdDoc", lcCon)
            lcCmd.Parameters.AddWithValue("@SeqReg", vSeqReg)
            Using lcRs As SqlClient.SqlDataReader = lcCmd.ExecuteReader()
                Do While lcRs.Read()
                    lcItens.Add(Trim(lcRs(0)) & ":" & CDec(lcRs(1)).ToString("0.##") & ":" & CDec(lcRs(2)).ToString("0.##") & ":" & CDec(lcRs(3)).ToString("0.##"))
                Loop
            End Using
        End Using
        Return String.Join("|", lcItens)
    End Function

    ''' <summary>A new invoice is in the company's series (1) and stored with it; the company keeps it.</summary>
    <Fact>
    Public Sub NovaNota_SerieDaEmpresa()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        mBase.gSubGrava("UPDATE SysEmpresa SET CodSerie = '1'")
        Dim lnSeq As Integer = mFunNotaGravada(f)

        Assert.Equal("1", Trim(mBase.gFunLeValor("SELECT CodSerie FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
        Assert.Equal("1", Trim(mBase.gFunLeValor("SELECT CodSerie FROM SysEmpresa")))
    End Sub

    ''' <summary>
    ''' Adições: the import addition typed for an item is saved with it and shown again (read-only)
    ''' when the invoice is found again.
    ''' </summary>
    <Fact>
    Public Sub Adicoes_DoItem_GravadasEMostradas()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lnSeq As Integer

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubDigita(f.txtCodCli, "11444777000161")
                              mSubItem(f, "000001", 1, 100, 0)
                              mSubClicaCelula(f, 1, 0)
                              Assert.Equal("|||0", mFunAdicoes(f, {"001", "002", "Fabrica Exterior", "5.5"}))
                          End Sub)
        ' The screen is enabled again by the program's Idle handler after the dialog.
        Assert.True(mBase.gFunEspera(Function() f.cmdOk.CanSelect))
        mBase.gSubExecuta(Sub() f.cmdOk.PerformClick())
        Assert.Empty(mBase.mMensagens)
        lnSeq = mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stMovNotaVda")
        Assert.Equal("001|002|Fabrica Exterior|5.5", mBase.gFunLeValor("SELECT I.ImpNumAdi + '|' + I.ImpNumSeq + '|' + I.ImpCodFab + '|' + CAST(CAST(I.ImpDesDI AS float) AS varchar(10)) FROM stMovItemVda I JOIN stMovNotaVda N ON N.CodMov = I.CodMov WHERE N.SeqReg = " & lnSeq))

        mBase.gSubExecuta(Sub()
                              mSubProcura(f, Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & lnSeq)))
                              mSubClicaCelula(f, 1, 0)
                              Assert.Equal("001|002|Fabrica Exterior|5.5000 (somente leitura)", mFunAdicoes(f, Nothing))
                          End Sub)
    End Sub

    ''' <summary>
    ''' Fatura, after an instalment's value was typed by hand: the three instalments made again
    ''' from the amount billed, on the Faturamento tab, and saved so.
    ''' </summary>
    <Fact>
    Public Sub Fatura_RefazAsParcelas_EGrava()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()

        mBase.gSubExecuta(Sub()
                              f.cmdAdiciona.PerformClick()
                              mSubDigita(f.txtCodCli, "11444777000161")
                              mSubItem(f, "000001", 1, 100, 0)
                              mSubDigita(f.txtQtdParc, 3D)
                              mSubDigita(f.txtVlrChq, 50D)
                              f.cmdGerPag.PerformClick()
                              Assert.Same(f.tab_ext_pagto, f.tabExtNFe.SelectedTab)
                              Assert.Equal("33.34|33.33|33.33", String.Join("|", f.sprFatura.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDec(r.Cells(4).Value).ToString("0.00"))))
                              f.cmdOk.PerformClick()
                          End Sub)
        Assert.Empty(mBase.mMensagens)
        Assert.Equal("3:100", mBase.gFunLeValor("SELECT CAST(COUNT(*) AS varchar(5)) + ':' + CAST(CAST(SUM(Valor) AS float) AS varchar(10)) FROM StMovFatura WHERE SeqNot = (SELECT MAX(SeqReg) FROM stMovNotaVda)"))
    End Sub

    ''' <summary>
    ''' Adições pressed on the Importação tab: what its dialog shows (and whether read-only), vValores typed there when
    ''' given, then Sair.
    ''' </summary>
    Private Function mFunAdicoes(ByVal f As frmMatCadNotaVenda, ByVal vValores() As String) As String
        Dim lcLido As String = ""
        f.BeginInvoke(Sub()
                          Dim lcDet As frmMatCadNotaVenda_ItemDet = Application.OpenForms.OfType(Of frmMatCadNotaVenda_ItemDet).LastOrDefault()
                          If lcDet Is Nothing Then Return
                          Dim lcLinha As DataGridViewRow = lcDet.GridImp.Rows(0)
                          lcLido = String.Join("|", lcLinha.Cells.Cast(Of DataGridViewCell).Select(Function(c) Trim(c.Value & ""))) & If(lcDet.GridImp.ReadOnly, " (somente leitura)", "")
                          For lnI As Integer = 0 To If(vValores Is Nothing, -1, 3)
                              lcLinha.Cells(lnI).Value = vValores(lnI)
                          Next
                          lcDet.cmdSair.PerformClick()
                      End Sub)
        f.tabExtNFe.SelectedTab = f.tab_ext_importa
        f.CmdImpAdi.PerformClick()
        Return lcLido
    End Function

    ''' <summary>
    ''' The operation's note has a placeholder, the note box retyped by the user without
    ''' its markers: the save fills the placeholder at the end of the text (no error) and stores it.
    ''' </summary>
    <Fact>
    Public Sub Observacao_RedigitadaSemMarcas_GravaANota()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        mBase.gSubGrava("UPDATE SysNatOperacao SET Observacao = 'Pedido <<CodPed||Pedido:|1>>' WHERE CodCfo = '510201'")
        Try
            mBase.gSubExecuta(Sub()
                                  f.cmdAdiciona.PerformClick()
                                  mSubDigita(f.txtCodCli, "11444777000161")
                                  mSubItem(f, "000001", 1, 100, 0)
                                  Assert.True(f.txtObsNatOpe.Text.Contains(Chr(3)))
                                  f.txtObsNatOpe.Text = "Entrega urgente"
                                  f.cmdOk.PerformClick()
                              End Sub)
        Finally
            mBase.gSubGrava("UPDATE SysNatOperacao SET Observacao = NULL WHERE CodCfo = '510201'")
        End Try
        Assert.Empty(mBase.mMensagens)
        Assert.Equal("Entrega urgente" & Chr(3) & Chr(4), mBase.gFunLeValor("SELECT ObsNatOpe FROM stMovNotaVda WHERE SeqReg = (SELECT MAX(SeqReg) FROM stMovNotaVda)"))
    End Sub

    ''' <summary>
    ''' A complementary invoice of IPI only (the original items, 100 and 50, had none): the
    ''' IPI typed is shared by the items' original totals, 6 and 3, not evenly.
    ''' </summary>
    <Fact>
    Public Sub NotaComplementar_IPI_RateadoPelosTotaisDosItens()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lcNota As String = Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & mFunNotaGravada(f, "000002", 50)))

        mBase.gSubExecuta(Sub()
                              mSubAdicionaReferida(f, 1, lcNota)
                              mSubDigita(f.txtVlrIPI, 9D)
                              f.cmdOk.PerformClick()
                          End Sub)

        Dim lcSQL As String = "SELECT CAST(I.VlrIPI AS float) FROM stMovItemVda I JOIN stMovNotaVda N ON N.SeqEmp = I.SeqEmp AND N.CodLoj = I.CodLoj AND N.CodMov = I.CodMov " &
                              "WHERE N.SeqReg = (SELECT MAX(SeqReg) FROM stMovNotaVda) AND I.CodMat = "
        Assert.Equal("6|3", CDec(mBase.gFunLeValor(lcSQL & "'000001'")).ToString("0.##") & "|" & CDec(mBase.gFunLeValor(lcSQL & "'000002'")).ToString("0.##"))
    End Sub

    ''' <summary>
    ''' A complementary invoice of one with a service (code 9999S): the service row stays a service
    ''' (navy, no ICMS columns) and is stored so; an adjustment invoice shows it so too.
    ''' </summary>
    <Fact>
    Public Sub NotaComplementar_ItemDeServico_FicaServico()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lcNota As String = Trim(mBase.gFunLeValor("SELECT CodNot FROM stMovNotaVda WHERE SeqReg = " & mFunNotaGravada(f, "9999S", 200)))

        mBase.gSubExecuta(Sub()
                              mSubAdicionaReferida(f, 1, lcNota)
                              Assert.Equal("Navy", f.sprItens.Rows(1).DefaultCellStyle.ForeColor.Name)
                              mSubDigita(f.txtVlrICMS, 7D)
                              f.cmdOk.PerformClick()
                          End Sub)
        Dim lcSQL As String = "SELECT CAST(COALESCE(I.FlaServ, 0) AS int) FROM stMovItemVda I JOIN stMovNotaVda N ON N.SeqEmp = I.SeqEmp AND N.CodLoj = I.CodLoj AND N.CodMov = I.CodMov " &
                              "WHERE N.SeqReg = (SELECT MAX(SeqReg) FROM stMovNotaVda) AND I.CodMat = "
        Assert.Equal("0|1", mBase.gFunLeValor(lcSQL & "'000001'") & "|" & mBase.gFunLeValor(lcSQL & "'9999'"))

        ' The same for an adjustment invoice (Tipo de emissão Ajuste), on the screen opened again.
        f = mFunAbreTela()
        mBase.gSubExecuta(Sub()
                              mSubAdicionaReferida(f, 2, lcNota)
                              Assert.Equal("Navy", f.sprItens.Rows(1).DefaultCellStyle.ForeColor.Name)
                              f.cmdCancela.PerformClick()
                          End Sub)
    End Sub

    ''' <summary>
    ''' A service operation of a company with ISS at 5 percent (several companies, numbers typed):
    ''' 100.00 in goods, 100.00 in services and a 20.00 discount, saved without a number, shown
    ''' again and saved. The services carry half of the discount, so the ISS is 5 percent of 90.00.
    ''' </summary>
    <Fact>
    Public Sub Servico_ComDesconto_ISSSobreSuaParteDoDesconto()
        Dim f As frmMatCadNotaVenda = mFunAbreTela()
        Dim lcUltNot As String = mBase.gFunLeValor("SELECT CodUltNot FROM SysEmpresa")
        mBase.gSubGrava("UPDATE SysEmpresa SET AliISS = 5 UPDATE SysNatOperacao SET FlaServ = 1 WHERE CodCfo = '510201' " &
                        "UPDATE SysParametro SET Valor = '1' WHERE Parametro = 'gParMulEmpresaNFe' UPDATE SysParametro SET Valor = '0' WHERE Parametro = 'gParGeraNF'")
        Try
            f = mFunAbreTela()
            mBase.gSubExecuta(Sub()
                                  f.cmdAdiciona.PerformClick()
                                  mSubDigita(f.txtCodCli, "11444777000161")
                                  mSubItem(f, "000001", 1, 100, 0)
                                  mSubItem(f, "9999S", 1, 100, 0)
                                  mSubDigita(f.txtVlrDesc, 20D)
                                  f.cmdOk.PerformClick()
                                  f.cmdAltera.PerformClick()
                                  f.cmdCancela.PerformClick()
                                  f.cmdAltera.PerformClick()
                                  f.cmdOk.PerformClick()
                              End Sub)
            Assert.Empty(mBase.mMensagens)
            Assert.Equal(4.5D, CDec(mBase.gFunLeValor("SELECT VlrISS FROM stMovNotaVda WHERE SeqReg = (SELECT MAX(SeqReg) FROM stMovNotaVda)")))
        Finally
            mBase.gSubGrava("UPDATE SysEmpresa SET AliISS = NULL, CodUltNot = @p0 UPDATE SysNatOperacao SET FlaServ = 0 WHERE CodCfo = '510201' " &
                            "UPDATE SysParametro SET Valor = '0' WHERE Parametro = 'gParMulEmpresaNFe' UPDATE SysParametro SET Valor = '1' WHERE Parametro = 'gParGeraNF'", lcUltNot)
        End Try
    End Sub

End Class
