''' <summary>
''' The customer screen frmCLICadastraMDI (Tabelas → Clientes) driven as a user does:
''' its buttons pressed, its fields filled, the address picked through the combos over the CEP
''' database (made by the SQL Server stand-in from stubs/Cep/CriaCep.sql), then the database read.
''' Finding by part of the name is in tstCombo.
''' </summary>
Public Class tstCliente
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste
    Private mCli As frmCLICadastraMDI

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
        mBase.mAoLogin = Nothing
    End Sub

    ''' <summary>Adiciona, name, CNPJ, IE, state → city → street picked in the combos (the CEP comes from the CEP database), Salvar.</summary>
    <Fact>
    Public Sub Adiciona_EnderecoPelosCombosDoCep_GravaOCliente()
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.cmdAdiciona.PerformClick()
                              Assert.True(mCli.cmdOk.Visible And Not mCli.txtNomCli.ReadOnly)
                              mCli.txtNomCli.Text = "ACME FERRAGENS LTDA"
                              mCli.txtCodCli.Text = "11222333000181"
                              mCli.txtCodReg.Text = "110042490114"
                          End Sub)

        mSubEscolhe(mCli.txtEndUF, "S")
        mSubEscolhe(mCli.txtEndCid, "CAMP")
        mSubEscolhe(mCli.txtEndNom, "BAR")
        mBase.gSubExecuta(Sub()
                              Assert.Equal("13010111", gFunGetValor_masked(mCli.txtEndCEP))
                              Assert.Equal("Centro", mCli.txtEndBai.Text)
                              mCli.txtEndNum.Text = "100"
                              mCli.cmdOk.PerformClick()
                              Assert.False(mCli.cmdOk.Visible Or mCli.mnModoEdt)
                          End Sub)

        Assert.Empty(mBase.mMensagens)
        Assert.Equal("11222333000181|110042490114|Rua|Barao de Jaguara|100|Centro|Campinas|SP|13010111", _
                     mBase.gFunLeValor("SELECT CodCgcCpf + '|' + CodReg + '|' + EndLog + '|' + EndNom + '|' + EndNum + '|' + EndBai + '|' + EndCid + '|' + EndUF + '|' + EndCEP FROM StCliente WHERE NomCli = 'ACME FERRAGENS LTDA'"))
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM LogOperacao WHERE CodTab = 'StCliente' AND CodOpr = 'INS' AND SeqReg = " & mCli.mnCodCli)))
    End Sub

    ''' <summary>Altera, a new phone, Salvar: the change is saved and logged, and the log button lists it.</summary>
    <Fact>
    Public Sub Altera_GravaARegistraNoLogQueOBotaoMostra()
        Dim lnCli As Integer = mFunGravaCliente("BETA COMERCIO", "Campinas")
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.gSubMostraTela(lnCli)
                              mCli.cmdAltera.PerformClick()
                              mCli.txtNumTel.Text = "1933334444"
                              mCli.cmdOk.PerformClick()
                              mCli.cmdLogOper.PerformClick()
                              Dim lcLog As DataGridView = prjEstoqueNFE4.My.MyProject.Forms.frmCarregaSpread.sprQuery
                              Assert.Contains(lcLog.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(1).Value) = "ALT")
                          End Sub)

        Assert.Empty(mBase.mMensagens)
        Assert.Equal("1933334444", mBase.gFunLeValor("SELECT NumTel FROM StCliente WHERE SeqReg = " & lnCli))
        Assert.Equal("1933334444", mBase.gFunLeValor("SELECT ValorNew FROM LogOperacao WHERE CodOpr = 'ALT' AND Campo = 'NumTel' AND SeqReg = " & lnCli))
    End Sub

    ''' <summary>Altera, a new phone and e-mail, Salvar, right after Adiciona (the code is the CPF) and after a Consulta: only those are logged, with the CPF as CodDoc as the INS row has.</summary>
    <Fact>
    Public Sub Altera_AposAdicionaEAposConsulta_LogaSoOAlteradoComODocumento()
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.cmdAdiciona.PerformClick()
                              mCli.txtNomCli.Text = "MU COMERCIO"
                              mCli.txtCodCli.Text = "52998224725"
                              mCli.cmdOk.PerformClick()
                              For Each lcTel As String In {"1933334444", "1933335555"}
                                  mCli.cmdAltera.PerformClick()
                                  mCli.txtNumTel.Text = lcTel
                                  mCli.txtEMail.Text = lcTel & "@mu.com.br"
                                  mCli.cmdOk.PerformClick()
                                  mCli.cmdConsulta.PerformClick()
                                  mCli.txtNomCli.Text = "MU COMERCIO"
                                  mCli.cmdOk.PerformClick()
                              Next
                          End Sub)

        Assert.Empty(mBase.mMensagens)
        Dim lcLog As String = "SELECT COUNT(*) FROM LogOperacao WHERE CodTab = 'StCliente' AND SeqReg = " & mCli.mnCodCli
        Assert.Equal(5, CInt(mBase.gFunLeValor(lcLog)))
        Assert.Equal(1, CInt(mBase.gFunLeValor(lcLog & " AND CodOpr = 'INS' AND CodDoc = '52998224725'")))
        Assert.Equal(4, CInt(mBase.gFunLeValor(lcLog & " AND CodOpr = 'ALT' AND CodDoc = '52998224725' AND Campo IN ('NumTel', 'Email')")))
    End Sub

    ''' <summary>Excluir, confirmed: the customer and its addresses are deleted and the screen is emptied.</summary>
    <Fact>
    Public Sub Exclui_ConfirmadoApagaOCliente()
        Dim lnCli As Integer = mFunGravaCliente("IOTA DISTRIBUIDORA", "Santos")
        mBase.gSubGrava("INSERT INTO StClienteEnd (SeqCli, TipEnd, EndCid) VALUES (@p0, 'EN', 'Santos')", lnCli)
        mSubAbreTela()
        mBase.mSim = True
        Try
            mBase.gSubExecuta(Sub()
                                  mCli.gSubMostraTela(lnCli)
                                  mCli.cmdExcluir.PerformClick()
                                  Assert.Equal(0, mCli.mnCodCli)
                                  Assert.Equal("", mCli.txtNomCli.Text)
                              End Sub)
        Finally
            mBase.mSim = False
        End Try
        Assert.Equal({"Confirma a exclusão"}, mBase.mMensagens)
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM StCliente WHERE SeqReg = " & lnCli)))
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM StClienteEnd WHERE SeqCli = " & lnCli)))
    End Sub

    ''' <summary>Cancel after Altera: edit mode ends, the typed name goes, nothing is saved.</summary>
    <Fact>
    Public Sub Cancela_SaiDaEdicaoSemGravar()
        Dim lnCli As Integer = mFunGravaCliente("GAMA SERVICOS", "Santos")
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.gSubMostraTela(lnCli)
                              mCli.cmdAltera.PerformClick()
                              mCli.txtNomCli.Text = "OUTRO NOME"
                              mCli.cmdCancela.PerformClick()
                              Assert.False(mCli.mnModoEdt Or mCli.cmdOk.Visible)
                              Assert.True(mCli.txtNomCli.ReadOnly And mCli.cmdAltera.Visible)
                              Assert.Equal("GAMA SERVICOS", mCli.txtNomCli.Text)
                          End Sub)
        Assert.Equal("GAMA SERVICOS", mBase.gFunLeValor("SELECT NomCli FROM StCliente WHERE SeqReg = " & lnCli))
    End Sub

    ''' <summary>Consulta by city: only that city's customers, in name order; the cursor buttons move through them; Lista lists them.</summary>
    <Fact>
    Public Sub Filtro_PorCidade_CursoresPercorremELista()
        mFunGravaCliente("ZETA MAQUINAS", "Niteroi")
        mFunGravaCliente("DELTA PAPEIS", "Niteroi")
        mFunGravaCliente("EPSILON TINTAS", "Santos")
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.cmdConsulta.PerformClick()
                              mCli.txtEndCid.Text = "Niteroi"
                              mCli.cmdOk.PerformClick()
                              Assert.Equal("2", mCli.lblRecSel.Text)
                              Assert.Equal("DELTA PAPEIS", mCli.txtNomCli.Text)
                              mCli.cmdCursor_1.PerformClick()
                              Assert.Equal("ZETA MAQUINAS", mCli.txtNomCli.Text)
                              mCli.cmdCursor_1.PerformClick()
                              Assert.Equal("ZETA MAQUINAS", mCli.txtNomCli.Text)
                              mCli.cmdCursor_0.PerformClick()
                              Assert.Equal("DELTA PAPEIS", mCli.txtNomCli.Text)

                              mCli.cmdSaidaMat.PerformClick()
                              Dim lcLista As frmCLIListaMDI = prjEstoqueNFE4.My.MyProject.Forms.frmCLIListaMDI
                              Assert.True(lcLista.Visible And Not mCli.mnModoEdt)
                              Assert.Equal({"DELTA PAPEIS", "ZETA MAQUINAS"}, lcLista.Grid1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)))

                              mCli.cmdCancProc.PerformClick()
                              Assert.Equal("", gsFiltroCli)
                          End Sub)
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>The NF-e tab's refresh reads the customer's invoices again.</summary>
    <Fact>
    Public Sub AbaNFe_AtualizarLeAsNotasNovas()
        Dim lnCli As Integer = mFunGravaCliente("TETA COMERCIAL", "Santos")
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.gSubMostraTela(lnCli)
                              mCli.TabExtend.SelectedTab = mCli.TabExt_4
                              Assert.Equal(0, mCli.sprItens.RowCount)
                          End Sub)
        mBase.gSubGrava("INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, CodNot, DtaEnt, SeqCli) VALUES (1, 1, 77, '000077', getdate(), @p0)", lnCli)
        mBase.gSubGrava("INSERT INTO StMovItemVda (TipMov, SeqEmp, CodLoj, CodMov, SeqOrdDoc, CodMat, Descricao, UN, Qtde, VlrUnit, VlrTotal) VALUES ('VEND', 1, 1, 77, 1, 'P1', 'PARAFUSO', 'UN', 2, 5, 10)")
        mBase.gSubExecuta(Sub()
                              mCli.cmdRefaz_0.PerformClick()
                              Assert.Equal("PARAFUSO", CStr(Assert.Single(mCli.sprItens.Rows.Cast(Of DataGridViewRow)).Cells(7).Value))
                          End Sub)
    End Sub

    ''' <summary>
    ''' Refused with the code's messages, nothing saved: an empty name, an invalid CNPJ or CPF in the
    ''' code box (the CNPJ/CPF is the customer's code by default) on Salvar, an IE that does not fit
    ''' the state on leaving its box.
    ''' </summary>
    <Fact>
    Public Sub Validacoes_NomeVazioCnpjCpfEIEInvalidosRecusados()
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.cmdAdiciona.PerformClick()
                              mCli.cmdOk.PerformClick()
                              mCli.txtNomCli.Text = "OMEGA LTDA"
                              For Each lcDoc As String In {"11222333000182", "12345678900"}
                                  mCli.txtCodCli.Text = lcDoc
                                  mCli.cmdOk.PerformClick()
                              Next
                              mCli.txtCodCli.Text = "11222333000181"
                              mCli.txtEndUF.Text = "RJ"
                              mCli.txtCodReg.Text = "110042490114"
                              mCli.txtCodReg.Focus()
                              mCli.txtNomCli.Focus()
                          End Sub)
        Assert.Equal({"Nome do cliente inválido", "CGC inválido!", "CPF inválido!"}, mBase.mMensagens.Take(3))
        Assert.Contains("RJ", Assert.Single(mBase.mMensagens.Skip(3)))
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM StCliente")))
    End Sub

    ''' <summary>With the code apart from the CNPJ/CPF (gParCodigoClienteCGC 0) the CNPJ/CPF box refuses an invalid one on leaving it, with cmdOk's messages.</summary>
    <Fact>
    Public Sub Validacoes_CaixaCnpjCpfRecusaAoSair()
        mBase.gSubGrava("DELETE SysParametro WHERE Parametro = 'gParCodigoClienteCGC' INSERT INTO SysParametro (Parametro, Valor, Descricao) VALUES ('gParCodigoClienteCGC', '0', '')")
        Try
            mSubAbreTela()
            mBase.gSubExecuta(Sub()
                                  mCli.cmdAdiciona.PerformClick()
                                  For Each lcDoc As String In {"11222333000182", "12345678900"}
                                      mCli.txtCodCgcCpf.Text = lcDoc
                                      mCli.txtCodCgcCpf.Focus()
                                      mCli.txtNomCli.Focus()
                                      Assert.True(mCli.txtCodCgcCpf.Focused)
                                  Next
                                  mCli.txtCodCgcCpf.Text = "12345678909"
                                  mCli.txtNomCli.Focus()
                                  Assert.True(mCli.txtNomCli.Focused)
                              End Sub)
        Finally
            mBase.gSubGrava("UPDATE SysParametro SET Valor = '-1' WHERE Parametro = 'gParCodigoClienteCGC'")
        End Try
        Assert.Equal({"CGC inválido!", "CPF inválido!"}, mBase.mMensagens)
    End Sub

    ''' <summary>
    ''' Imprimir lists the Ficha Cadastral (relCliente.PRT beside the exe) and the customer listings
    ''' of SysListagem; the Ficha prints the customer shown (its layout's recordset is that customer).
    ''' </summary>
    <Fact>
    Public Sub Imprimir_ListaEImprimeAFichaDoClienteMostrado()
        Dim lnCli As Integer = mFunGravaCliente("KAPA METAIS", "Santos")
        mFunGravaCliente("LAMBDA VIDROS", "Santos")
        mBase.gSubGrava("INSERT INTO SysListagem (Descricao, Hab, Seq) VALUES ('Clientes por cidade', 'CLI', '1')")
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              gPrtQuery = New DataTable
                              mCli.gSubMostraTela(lnCli)
                              mCli.BeginInvoke(New Action(Sub() mCli.cmdImprime.PerformClick()))
                          End Sub)
        Dim lcSel As frmPRTSeleciona = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         lcSel = prjEstoqueNFE4.My.MyProject.Forms.frmPRTSeleciona
                                         Return lcSel.Visible
                                     End Function))
        mBase.gSubExecuta(Sub()
                              Dim lcItens As List(Of String) = lcSel.lstListagem.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList
                              Assert.Equal("Ficha Cadastral", lcItens(0))
                              Assert.Contains("Clientes por cidade", lcItens)
                              lcSel.lstListagem.SelectedIndex = 0
                              lcSel.BotOK.PerformClick()
                          End Sub)
        Assert.True(mBase.gFunEspera(Function() gPrtQuery.Columns.Contains("NomCli") AndAlso Not prjEstoqueNFE4.My.MyProject.Forms.frmGENStatus.Visible))
        mBase.gSubExecuta(Sub() Assert.Equal("KAPA METAIS", CStr(Assert.Single(gPrtQuery.Rows.Cast(Of DataRow))("NomCli"))))
        mSubReabilita()
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>With the code apart from the CNPJ/CPF (gParCodigoClienteCGC 0), Salvar checks the CPF and the code for duplicates and saves the customer.</summary>
    <Fact>
    Public Sub Adiciona_CodigoAparteDoCpf_GravaOCliente()
        mBase.gSubGrava("DELETE SysParametro WHERE Parametro = 'gParCodigoClienteCGC' INSERT INTO SysParametro (Parametro, Valor, Descricao) VALUES ('gParCodigoClienteCGC', '0', '')")
        Try
            mSubAbreTela()
            mBase.gSubExecuta(Sub()
                                  mCli.cmdAdiciona.PerformClick()
                                  mCli.txtNomCli.Text = "RHO ACOS"
                                  mCli.txtCodCli.Text = "501"
                                  mCli.txtCodCgcCpf.Text = "12345678909"
                                  mCli.cmdOk.PerformClick()
                                  Assert.False(mCli.cmdOk.Visible Or mCli.mnModoEdt)
                              End Sub)
        Finally
            mBase.gSubGrava("UPDATE SysParametro SET Valor = '-1' WHERE Parametro = 'gParCodigoClienteCGC'")
        End Try
        Assert.Empty(mBase.mMensagens)
        Assert.Equal("501|12345678909", mBase.gFunLeValor("SELECT CodCli + '|' + CodCgcCpf FROM StCliente WHERE NomCli = 'RHO ACOS'"))
    End Sub

    ''' <summary>The statement of a customer with no movement before the month opens with the account's initial balance, and a negative balance after a debit shows one trailing minus.</summary>
    <Fact>
    Public Sub Extrato_SemMovimentoAnterior_AbreComOSaldoInicial()
        Dim lnCli As Integer = mFunGravaCliente("SIGMA TINTAS", "Santos")
        mBase.gSubGrava("INSERT INTO SysContas (CodCta, CodGrp, SaldoIni) VALUES (@p0, '09', 150)", lnCli)
        mBase.gSubGrava("INSERT INTO FinMovFinanceiro (CodGrpCta, CodCta, CodSeq, DtaEfet, FlaDC, VlrTotal) VALUES ('09', @p0, 1, getdate(), 'D', 200)", lnCli)
        mSubAbreTela()
        mBase.gSubExecuta(Sub()
                              mCli.gSubMostraTela(lnCli)
                              mCli.gSubCarregaExtrato()
                              Assert.Equal(Format(150D, "#,##0.00") & " ", CStr(mCli.sprExtrato.Item(5, 0).Value))
                              Assert.Equal(Format(50D, "#,##0.00") & "-", CStr(mCli.sprExtrato.Item(5, 1).Value))
                          End Sub)
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>A quote whose process row exists is approved later: the process row is closed (FlaFec 1) with the quote's closing date.</summary>
    <Fact>
    Public Sub Processo_OrcamentoAprovadoDepois_FechaOProcesso()
        Dim lnCli As Integer = mFunGravaCliente("TAU FERRAGENS", "Santos")
        mBase.gSubGrava("INSERT INTO StMovPedVenda (SeqCli, FlaOrc, CodOrc) VALUES (@p0, 1, 'ORC7')", lnCli)
        Dim lnOrc As Integer = CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM StMovPedVenda"))
        mSubAbreTela()
        mBase.gSubExecuta(Sub() mCli.mSubAdicionaProcesso(lnOrc))
        mBase.gSubGrava("UPDATE StMovPedVenda SET FlaOrcApro = 1, DtaFec = '20240305' WHERE SeqReg = @p0", lnOrc)
        mBase.gSubExecuta(Sub() mCli.mSubAdicionaProcesso(lnOrc))
        Assert.Equal("1|1|20240305", mBase.gFunLeValor("SELECT CONVERT(varchar, COUNT(*)) + '|' + CONVERT(varchar, MAX(FlaFec)) + '|' + CONVERT(varchar, MAX(DtaFec), 112) FROM EveProcesso WHERE TipDoc = 'ORCA' AND CodDoc = " & lnOrc))
        Assert.Empty(mBase.mMensagens)
    End Sub

    ' The customer screen opened from its menu (Tabelas → Clientes) of a fresh start.
    Private Sub mSubAbreTela()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.mMensagens.Clear()
        mBase.gSubExecuta(Sub()
                              lcMain.mnuTabCliente.PerformClick()
                              mCli = prjEstoqueNFE4.My.MyProject.Forms.frmCLICadastraMDI
                          End Sub)
        mSubReabilita()
    End Sub

    ' Mono leaves the forms disabled after a hidden dialog (the login, the print selection); the
    ' program's Application.Idle handler (My/ApplicationEvents.vb) enables them again, as here.
    Private Sub mSubReabilita()
        mBase.gSubExecuta(Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) Not f.Modal).ToList.ForEach(Sub(f) f.Enabled = True))
    End Sub

    ' A customer as the screen's save inserts it; returns its SeqReg.
    Private Function mFunGravaCliente(ByVal vNome As String, ByVal vCidade As String) As Integer
        mBase.gSubGrava("INSERT INTO stCliente (CodCgcCpf, NomCli, EndCid, EndUF, FlaRest, SeqVend, SeqVend1, SeqVend2, DtaAdt, UserIDAdd) VALUES ('', @p0, @p1, 'SP', 0, 0, 0, 0, getdate(), 'sa')", vNome, vCidade)
        Return CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stCliente"))
    End Function

    ' Types the start of a value into a lookup combo and takes the first row of its list with Enter.
    Private Sub mSubEscolhe(ByVal vCombo As ixdeZa.LansavanCombo30, ByVal vDigitado As String)
        Dim lcTexto As TextBox = vCombo.Controls.OfType(Of TextBox).Single
        mBase.gSubExecuta(Sub() lcTexto.Focus())
        For Each lcLetra As Char In vDigitado & ChrW(Keys.Enter)
            mBase.gSubTecla(lcTexto, CType(Asc(Char.ToUpper(lcLetra)), Keys))
        Next
    End Sub

End Class
