''' <summary>
''' The lookup combo (ixdeZa.LansavanCombo30) as the customer search of frmCLICadastraMDI
''' (Tabelas → Clientes) uses it, and on a form over StCliente: keys typed into its text box as a
''' user types them, the list it shows, the row that arrows and Enter pick, and its Change event.
''' </summary>
Public Class tstCombo
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
        mBase.mAoLogin = Nothing
    End Sub

    ''' <summary>"jos" lists the customer and the contact that have it; Down and Enter pick the contact: Change gives its customer's code and the contact (CampoRet1 SeqCon), and the screen shows that customer.</summary>
    <Fact>
    Public Sub PesquisaCliente_ParteDoNomeSetaEEnter_MostraOClienteEscolhido()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Dim lnJoao As Integer = mFunGravaCliente("JOAO DA SILVA", "CAMPINAS")
        Dim lcCli As frmCLICadastraMDI = Nothing
        Dim lcTexto As TextBox = Nothing
        Dim lcRetornos As New List(Of Object())

        mFunGravaCliente("JOSE DE SOUZA", "SANTOS")
        mFunGravaCliente("MARIA OLIVEIRA", "JUNDIAI")
        mBase.gSubGrava("INSERT INTO StContato (SeqCli, SeqCon, Nome) VALUES (@p0, 1, 'JOSIAS COMPRADOR')", lnJoao)

        mBase.gSubExecuta(Sub()
                              lcMain.mnuTabCliente.PerformClick()
                              lcCli = prjEstoqueNFE4.My.MyProject.Forms.frmCLICadastraMDI
                              AddHandler lcCli.txtPesquisa.Change, Sub(s, vRet, vCancel, vNoMatch, vRet1, vRet2, vRet3) lcRetornos.Add({vRet, vNoMatch, vRet1})
                              lcTexto = lcCli.txtPesquisa.Controls.OfType(Of TextBox).Single
                              lcTexto.Focus()
                          End Sub)

        mSubDigita(lcTexto, "jos")
        mBase.gSubExecuta(Sub()
                              Dim lcGrid As DataGridView = mFunLista()
                              Assert.Equal({"JOSE DE SOUZA", "JOSIAS COMPRADOR"}, lcGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
                              Assert.Equal(0, lcGrid.SelectedRows(0).Index)
                              ' The list's window is under the text box on the screen.
                              Dim lcNaTela As Drawing.Point = lcGrid.PointToScreen(Drawing.Point.Empty) - New Drawing.Size(lcTexto.PointToScreen(New Drawing.Point(0, lcTexto.Height)))
                              Assert.True(Math.Abs(lcNaTela.X) <= 2 And Math.Abs(lcNaTela.Y) <= 2, lcNaTela.ToString)
                          End Sub)

        mBase.gSubTecla(lcTexto, Keys.Down)
        mBase.gSubExecuta(Sub()
                              Dim lcGrid As DataGridView = mFunLista()
                              Dim lcImagem As New Drawing.Bitmap(lcGrid.Width, lcGrid.Height)
                              Assert.Equal(1, lcGrid.SelectedRows(0).Index)
                              ' The picked row is drawn in the selection colour, after the end of its name.
                              lcGrid.DrawToBitmap(lcImagem, New Drawing.Rectangle(0, 0, lcGrid.Width, lcGrid.Height))
                              Assert.Equal(lcGrid.RowTemplate.DefaultCellStyle.SelectionBackColor.ToArgb, lcImagem.GetPixel(lcGrid.Width - 20, lcGrid.GetRowDisplayRectangle(1, False).Top + 8).ToArgb)
                          End Sub)

        mBase.gSubTecla(lcTexto, Keys.Enter)
        Assert.Equal(CStr(lnJoao), CStr(Assert.Single(lcRetornos)(0)))
        Assert.False(lcRetornos(0)(1))
        Assert.Equal("1", CStr(lcRetornos(0)(2)))
        mBase.gSubExecuta(Sub()
                              Assert.Null(mFunLista())
                              Assert.Equal("JOSIAS COMPRADOR", lcTexto.Text)
                              Assert.Equal(lnJoao, lcCli.mnCodCli)
                              Assert.Equal("JOAO DA SILVA", lcCli.txtNomCli.Text)
                              Assert.Equal("JOSIAS COMPRADOR", lcCli.txtContatoPes.Text)
                          End Sub)
    End Sub

    ''' <summary>A name nobody has: Enter gives no Change (FlaNoMatch off), empties the text and leaves the screen as it was.</summary>
    <Fact>
    Public Sub PesquisaCliente_NomeQueNaoExiste_ApagaOTextoSemMostrarCliente()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Dim lcCli As frmCLICadastraMDI = Nothing
        Dim lcTexto As TextBox = Nothing
        Dim lnChange As Integer

        mFunGravaCliente("ANA PAULA", "SANTOS")
        mBase.gSubExecuta(Sub()
                              lcMain.mnuTabCliente.PerformClick()
                              lcCli = prjEstoqueNFE4.My.MyProject.Forms.frmCLICadastraMDI
                              AddHandler lcCli.txtPesquisa.Change, Sub(s, vRet, vCancel, vNoMatch, vRet1, vRet2, vRet3) lnChange += 1
                              lcTexto = lcCli.txtPesquisa.Controls.OfType(Of TextBox).Single
                              lcTexto.Focus()
                          End Sub)

        mSubDigita(lcTexto, "xyz")
        mBase.gSubExecuta(Sub() Assert.Equal(0, mFunLista().Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells(1).Value) <> "")))
        mBase.gSubTecla(lcTexto, Keys.Enter)

        Assert.Equal(0, lnChange)
        mBase.gSubExecuta(Sub()
                              Assert.Null(mFunLista())
                              Assert.Equal("", lcTexto.Text)
                              Assert.Equal(0, lcCli.mnCodCli)
                              Assert.Equal("", lcCli.txtNomCli.Text)
                          End Sub)
    End Sub

    ''' <summary>
    ''' The search from the start of the name (FlaPesqAvancada off) on a form over StCliente: "peri" is
    ''' completed to the name with the accent, Enter gives its code and CampoRet1; a name nobody has
    ''' gives Change with NoMatch (FlaNoMatch on).
    ''' </summary>
    <Fact>
    Public Sub ComboDoInicioDoNome_CompletaSemAcentoEAvisaNomeQueNaoExiste()
        Dim lcForm As Form = Nothing
        Dim lcCombo As ixdeZa.LansavanCombo30 = Nothing
        Dim lcTexto As TextBox = Nothing
        Dim lcRetornos As New List(Of Object())
        Dim lnPericles As Integer

        Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))
        mFunGravaCliente("PEDRO ALVES", "CAMPINAS")
        lnPericles = mFunGravaCliente("PÉRICLES SANTOS", "SOROCABA")
        mFunGravaCliente("RITA LIMA", "JUNDIAI")

        mBase.gSubExecuta(Sub()
                              lcForm = New Form
                              lcCombo = New ixdeZa.LansavanCombo30
                              lcCombo.SetBounds(12, 12, 320, 20)
                              lcCombo.Connect = gConnectSys
                              lcCombo.SQL = "SELECT SeqReg, NomCli, EndCid FROM stCliente ORDER BY NomCli"
                              lcCombo.CampoCodigo = "SeqReg"
                              lcCombo.CampoPesquisa = "NomCli"
                              lcCombo.CampoRet1 = "EndCid;100;L;"
                              lcCombo.FlaNoMatch = True
                              AddHandler lcCombo.Change, Sub(s, vRet, vCancel, vNoMatch, vRet1, vRet2, vRet3) lcRetornos.Add({vRet, vNoMatch, vRet1})
                              lcForm.Controls.Add(lcCombo)
                              lcForm.Show()
                              lcTexto = lcCombo.Controls.OfType(Of TextBox).Single
                              lcTexto.Focus()
                          End Sub)

        mSubDigita(lcTexto, "peri")
        mBase.gSubExecuta(Sub()
                              Assert.Equal("periCLES SANTOS", lcTexto.Text)
                              Assert.Equal("CLES SANTOS", lcTexto.SelectedText)
                          End Sub)
        mBase.gSubTecla(lcTexto, Keys.Enter)
        Assert.Equal(CStr(lnPericles), CStr(Assert.Single(lcRetornos)(0)))
        Assert.False(lcRetornos(0)(1))
        Assert.Equal("SOROCABA", CStr(lcRetornos(0)(2)))
        mBase.gSubExecuta(Sub() Assert.Equal("PÉRICLES SANTOS", lcTexto.Text))

        mBase.gSubExecuta(Sub() lcTexto.SelectAll())
        mSubDigita(lcTexto, "pex")
        mBase.gSubTecla(lcTexto, Keys.Enter)
        Assert.Equal(2, lcRetornos.Count)
        Assert.Equal("", CStr(lcRetornos(1)(0)))
        Assert.True(lcRetornos(1)(1))
        mBase.gSubExecuta(Sub() lcForm.Close())
    End Sub

    ' A customer as the customer screen's save (cmdOk_Click) inserts it; returns its SeqReg.
    Private Function mFunGravaCliente(ByVal vNome As String, ByVal vCidade As String) As Integer
        mBase.gSubGrava("INSERT INTO stCliente (CodCgcCpf, NomCli, EndCid, EndUF, FlaRest, SeqVend, SeqVend1, SeqVend2, DtaAdt, UserIDAdd) VALUES ('', @p0, @p1, 'SP', 0, 0, 0, 0, getdate(), 'sa')", vNome, vCidade)
        Return CInt(mBase.gFunLeValor("SELECT MAX(SeqReg) FROM stCliente"))
    End Function

    ' The grid of the list the combo shows (the list is a window of its own); Nothing when no list is shown.
    Private Function mFunLista() As DataGridView
        For Each lcLista As ixdeZa.frmGENlista In Application.OpenForms.OfType(Of ixdeZa.frmGENlista)()
            If lcLista.Visible Then Return lcLista.Controls(0).Controls.OfType(Of DataGridView).Single
        Next
        Return Nothing
    End Function

    Private Sub mSubDigita(ByVal vTexto As TextBox, ByVal vDigitado As String)
        For Each lcLetra As Char In vDigitado
            mBase.gSubTecla(vTexto, CType(Asc(Char.ToUpper(lcLetra)), Keys))
        Next
    End Sub

End Class
