Imports System.Threading.Tasks
Imports prjEstoqueNFE4.My

''' <summary>
''' The CFOP editor (frmTABNatureza) as the program opens it: Tabelas → Natureza de
''' operação (frmTALGenerico) → Adiciona / Altera, with its per-state rows (frmTABNatUF) and the
''' field picker (frmGenSelCampo).
''' </summary>
Public Class tstNatureza
    Implements IClassFixture(Of clsBaseTeste), IDisposable

    Private mBase As clsBaseTeste

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test while the fixture is shared, so
    ''' these lines reset fixture settings that an earlier test may have changed. ListaAlteraEExclui
    ''' is the one test here that sets mSim to True, just before its delete.
    ''' </summary>
    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mAoLogin = Nothing
        mBase.mSim = False
    End Sub

    ''' <summary>A 6xxx code typed in, CST 51 with its hidden fields, SP's row and a field in the notes: all saved and listed.</summary>
    <Fact>
    Public Sub Adiciona_CamposDeImpostoLinhaDaUFECampoNaObs_GravaEMostraNaLista()
        ' The list is open and enabled before the editor is started from its Adiciona button.
        Dim lcLista As frmTALGenerico = mFunAbreLista()
        Dim lcNat As frmTABNatureza = Nothing
        ' The task stays running for as long as the editor is open as a dialog. It ends only when
        ' the editor closes by Ok or Cancela, which is awaited at the end of the test.
        Dim lcEditor As Task = mFunAbreDialogo(Sub() lcLista.cmdAdic.PerformClick(), Function() MyProject.Forms.frmTABNatureza)
        Dim lnSP As Integer

        ' Every touch of a form goes through gSubExecuta, so it runs on the program's thread and
        ' not on the test's.
        mBase.gSubExecuta(Sub()
                              lcNat = MyProject.Forms.frmTABNatureza
                              Assert.Equal("Natureza de Operação", lcNat.Text)
                              ' Until a CST is picked, the ICMS fields for the destination state
                              ' and for the reduction stay hidden.
                              Assert.False(lcNat.chkICMSUFDest.Visible Or lcNat.txtRedICMS.Visible)
                              lcNat.txtCodHis.Focus()
                              ' The code is typed as displayed, with its dot and dash. It is
                              ' stored without them, so "6.108-99" becomes '610899' in the queries
                              ' below.
                              lcNat.txtCodHis.Text = "6.108-99"
                              lcNat.txtDesHis.Text = "Venda diferida"
                              ' Index 11 is the CST stored as 51, as the first query at the end
                              ' shows.
                              lcNat.cboTipoOpe.SelectedIndex = 11
                              ' 51 - Diferimento reads these; a 6xxx code is another state's.
                              Assert.True(lcNat.chkICMSUFDest.Visible And lcNat.chkNaoICMS.Visible And lcNat.txtRedICMS.Visible And lcNat.txtpDIf.Visible And lcNat.lblpDif.Visible)
                              Assert.False(lcNat.txtRedICMSST.Visible Or lcNat.txtAliICMSCreSN.Visible)
                              lcNat.chkICMSUFDest.Checked = True
                              lcNat.chkNaoICMS.Checked = True
                              lcNat.txtRedICMS.Value = 33.33D
                              lcNat.txtpDIf.Value = 40
                              ' First throws if the state grid has no row whose first cell is
                              ' "SP", which fails the test at this point.
                              lnSP = lcNat.sprCFO.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "SP").Index
                          End Sub)

        ' The click goes to Column5 of SP's row, which opens the per-state dialog. The event is
        ' raised by reflection because OnCellClick is not public.
        Dim lcUF As Task = mFunAbreDialogo(Sub() mSubEvento(lcNat.sprCFO, "OnCellClick", lcNat.Column5.Index, lnSP), Function() MyProject.Forms.frmTABNatUF)
        mBase.gSubExecuta(Sub()
                              MyProject.Forms.frmTABNatUF.txtObsNota.Text = "Diferimento parcial SP"
                              MyProject.Forms.frmTABNatUF.txtObsCorp.Text = "Corpo SP"
                              MyProject.Forms.frmTABNatUF.txtRedMVA.Value = 12.5D
                              ' Ok closes the state dialog and puts its values into the editor's
                              ' SP row. They reach the database only when the editor itself is
                              ' saved.
                              MyProject.Forms.frmTABNatUF.cmdOk.PerformClick()
                          End Sub)
        ' The dialog ends hidden, which leaves the editor disabled until the program's Idle handler enables it (as before a user's next click).
        Assert.True(lcUF.Wait(10000) AndAlso mBase.gFunEspera(Function() lcNat.cmdOk.CanSelect))

        ' The field picker: a click on a field (one in view: Mono's X11 driver can hang scrolling to one), then a double-click picks it.
        mBase.gSubGrava("IF NOT EXISTS (SELECT * FROM SysNatOperacao) INSERT INTO SysNatOperacao (CodCfo, NomCfo) VALUES ('510201', 'Venda')")
        ' The picker writes into txtObsNota, as the assertion after it closes shows. The insert
        ' above makes sure SysNatOperacao has at least one row whenever the picker runs.
        Dim lcSel As Task = mFunAbreDialogo(Sub() lcNat.cmdInsField_0.PerformClick(), Function() MyProject.Forms.frmGenSelCampo)
        mBase.gSubExecuta(Sub()
                              Dim lcGrade As DataGridView = MyProject.Forms.frmGenSelCampo.sprCampos
                              ' The row is matched on both the table and the field column. First
                              ' throws if the picker does not list SysNatOperacao.CodCfo.
                              Dim lnLin As Integer = lcGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "SysNatOperacao" And CStr(r.Cells(1).Value) = "CodCfo").Index
                              ' Setting CurrentCell selects the row the same way a user's click
                              ' would, before the click events are raised.
                              lcGrade.CurrentCell = lcGrade.Item(1, lnLin)
                              mSubEvento(lcGrade, "OnCellClick", 1, lnLin)
                              ' The double-click is what picks the field and closes the picker,
                              ' which ends lcSel.
                              mSubEvento(lcGrade, "OnCellDoubleClick", 1, lnLin)
                          End Sub)
        ' The picker also ends hidden, so the editor is again waited on until it is enabled.
        Assert.True(lcSel.Wait(10000) AndAlso mBase.gFunEspera(Function() lcNat.cmdOk.CanSelect))
        mBase.gSubExecuta(Sub()
                              Assert.Equal("<<SysNatOperacao.CodCfo||CodCfo:|1>>", lcNat.txtObsNota.Text)
                              lcNat.cmdOk.PerformClick()
                          End Sub)
        ' The editor's Ok saved and closed it, so its task ends here.
        Assert.True(lcEditor.Wait(10000))

        ' Each part traces a value set above: CST 51, reduction 33.33, pDif 40, then the two check
        ' boxes as 1. FlaOutUF is 1 without being set in the form, because it follows the 6xxx
        ' code.
        Assert.Equal("51|33.33|40|1|1|1|<<SysNatOperacao.CodCfo||CodCfo:|1>>", mBase.gFunLeValor("SELECT RTRIM(CST) + '|' + CONVERT(varchar, CONVERT(decimal(9,2), RedICMS)) + '|' + CONVERT(varchar, CONVERT(int, pDif)) + '|' + CONVERT(varchar, FlaNaoICMS) + '|' + CONVERT(varchar, FlaICMSUFDest) + '|' + CONVERT(varchar, FlaOutUF) + '|' + Observacao FROM SysNatOperacao WHERE CodCfo = '610899'"))
        ' The 12.5D typed in the state dialog comes back as 12.50 through decimal(9,2).
        Assert.Equal("Diferimento parcial SP|Corpo SP|12.50", mBase.gFunLeValor("SELECT Observacao + '|' + ObsCorNot + '|' + CONVERT(varchar, CONVERT(decimal(9,2), RedMVA)) FROM SysNatEst WHERE CodCfo = '610899' AND UF = 'SP'"))
        ' Of all the states in the grid, SP is the only one that was given values, and it is the
        ' only row saved.
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM SysNatEst WHERE CodCfo = '610899'")))
        ' The list shows the description with a trailing "-" in its third column.
        mBase.gSubExecuta(Sub() Assert.Contains(lcLista.Grid1.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(0).Value) = "610899" And CStr(r.Cells(2).Value) = "Venda diferida-"))
        ' Nothing in the whole flow raised a message box.
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>Found in the list, shown with its fields and state row, edited and saved, then deleted.</summary>
    <Fact>
    Public Sub ListaAlteraEExclui_MostraGravaEApaga()
        ' The row and its RJ state row are written straight to the database, before the list opens
        ' and reads them.
        mBase.gSubGrava("INSERT INTO SysNatOperacao (CodCfo, NomCfo, CST, RedICMS, FlaModoVenda, FlaRegTrib) VALUES ('510299', 'Venda reduzida', '20', 10, 0, 0)")
        mBase.gSubGrava("INSERT INTO SysNatEst (CodCfo, UF, AliICMS, AliICMSIntra, AliFCP, Observacao, RedMVA) VALUES ('510299', 'RJ', 12, 0, 0, 'Obs RJ', 5)")
        Dim lcLista As frmTALGenerico = mFunAbreLista()
        Dim lcNat As frmTABNatureza = Nothing
        ' gFunExecuta returns the value computed on the program's thread. Here that is the list
        ' row of code 510299.
        Dim lnLin As Integer = mBase.gFunExecuta(Function() lcLista.Grid1.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "510299").Index)
        Dim lnRJ As Integer

        mBase.gSubExecuta(Sub()
                              Assert.Equal("Venda reduzida-", lcLista.Grid1.Item(2, lnLin).Value)
                              ' Alterar acts on the current row, so the row is selected first.
                              lcLista.Grid1.CurrentCell = lcLista.Grid1.Item(1, lnLin)
                          End Sub)
        Dim lcEditor As Task = mFunAbreDialogo(Sub() lcLista.cmdEdita.PerformClick(), Function() MyProject.Forms.frmTABNatureza)
        mBase.gSubExecuta(Sub()
                              lcNat = MyProject.Forms.frmTABNatureza
                              ' When editing, the code is read-only and only the other fields can
                              ' change.
                              Assert.True(lcNat.txtCodHis.ReadOnly)
                              Assert.Equal("Venda reduzida", lcNat.txtDesHis.Text)
                              ' CST 20 from the seeded row loads as index 6.
                              Assert.Equal(6, lcNat.cboTipoOpe.SelectedIndex)
                              Assert.True(lcNat.txtRedICMS.Visible)
                              Assert.Equal(10D, lcNat.txtRedICMS.Value)
                              ' With CST 20 the reduction is shown, but the deferral and
                              ' destination-state fields are not.
                              Assert.False(lcNat.chkICMSUFDest.Visible Or lcNat.txtpDIf.Visible)
                              lnRJ = lcNat.sprCFO.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "RJ").Index
                          End Sub)

        ' The state's dialog shows the row; Cancela leaves the row as it was.
        Dim lcUF As Task = mFunAbreDialogo(Sub() mSubEvento(lcNat.sprCFO, "OnCellClick", lcNat.Column5.Index, lnRJ), Function() MyProject.Forms.frmTABNatUF)
        mBase.gSubExecuta(Sub()
                              Assert.Equal("Obs RJ", MyProject.Forms.frmTABNatUF.txtObsNota.Text)
                              Assert.Equal(5D, MyProject.Forms.frmTABNatUF.txtRedMVA.Value)
                              MyProject.Forms.frmTABNatUF.txtObsNota.Text = "descartada"
                              ' Cancela should close the state dialog without copying its edited
                              ' text back into the grid.
                              MyProject.Forms.frmTABNatUF.cmdCancela.PerformClick()
                          End Sub)
        ' The dialog ends hidden, which leaves the editor disabled until the program's Idle handler enables it (as before a user's next click).
        Assert.True(lcUF.Wait(10000) AndAlso mBase.gFunEspera(Function() lcNat.cmdOk.CanSelect))

        mBase.gSubExecuta(Sub()
                              ' Column 6 of the state grid holds the row's note, still "Obs RJ"
                              ' after Cancela.
                              Assert.Equal("Obs RJ", lcNat.sprCFO.Item(6, lnRJ).Value)
                              lcNat.txtDesHis.Text = "Venda com redução"
                              lcNat.txtRedICMS.Value = 20
                              lcNat.cmdOk.PerformClick()
                          End Sub)
        Assert.True(lcEditor.Wait(10000))
        ' Both the new description and the reduction of 20 are saved, under the same code.
        Assert.Equal("Venda com redução|20.00", mBase.gFunLeValor("SELECT NomCfo + '|' + CONVERT(varchar, CONVERT(decimal(9,2), RedICMS)) FROM SysNatOperacao WHERE CodCfo = '510299'"))
        ' The RJ row, untouched after Cancela, keeps its seeded values.
        Assert.Equal("Obs RJ|5.00", mBase.gFunLeValor("SELECT Observacao + '|' + CONVERT(varchar, CONVERT(decimal(9,2), RedMVA)) FROM SysNatEst WHERE CodCfo = '510299' AND UF = 'RJ'"))

        ' This is set before Apagar, whose confirmation is the only message expected below.
        mBase.mSim = True
        mBase.gSubExecuta(Sub()
                              Assert.Equal("Venda com redução-", lcLista.Grid1.Item(2, lnLin).Value)
                              lcLista.Grid1.CurrentCell = lcLista.Grid1.Item(1, lnLin)
                              lcLista.cmdApaga.PerformClick()
                              ' The row is gone from the list as soon as the click returns, inside
                              ' the same run on the program's thread.
                              Assert.DoesNotContain(lcLista.Grid1.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(0).Value) = "510299")
                          End Sub)
        ' The confirmation was the one and only message.
        Assert.Equal({"Confirma a exclusão ?"}, mBase.mMensagens)
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM SysNatOperacao WHERE CodCfo = '510299'")))
    End Sub

    ''' <summary>A state's row with only a reduction of MVA (BA, 5) is saved.</summary>
    <Fact>
    Public Sub Adiciona_LinhaDaUFSoComRedMVA_Grava()
        Dim lcLista As frmTALGenerico = mFunAbreLista()
        Dim lcNat As frmTABNatureza = Nothing
        Dim lcEditor As Task = mFunAbreDialogo(Sub() lcLista.cmdAdic.PerformClick(), Function() MyProject.Forms.frmTABNatureza)
        Dim lnBA As Integer

        mBase.gSubExecuta(Sub()
                              lcNat = MyProject.Forms.frmTABNatureza
                              lcNat.txtCodHis.Focus()
                              ' The code is stored as '640398'. No CST is chosen in this test.
                              lcNat.txtCodHis.Text = "6.403-98"
                              lcNat.txtDesHis.Text = "Venda ST BA"
                              lnBA = lcNat.sprCFO.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "BA").Index
                          End Sub)
        Dim lcUF As Task = mFunAbreDialogo(Sub() mSubEvento(lcNat.sprCFO, "OnCellClick", lcNat.Column5.Index, lnBA), Function() MyProject.Forms.frmTABNatUF)
        mBase.gSubExecuta(Sub()
                              ' Only the MVA reduction is filled in, so the row holds nothing but
                              ' this value.
                              MyProject.Forms.frmTABNatUF.txtRedMVA.Value = 5
                              MyProject.Forms.frmTABNatUF.cmdOk.PerformClick()
                          End Sub)
        Assert.True(lcUF.Wait(10000) AndAlso mBase.gFunEspera(Function() lcNat.cmdOk.CanSelect))
        mBase.gSubExecuta(Sub() lcNat.cmdOk.PerformClick())
        Assert.True(lcEditor.Wait(10000))

        ' The state row is saved even with every other field left empty.
        Assert.Equal("5.00", mBase.gFunLeValor("SELECT CONVERT(varchar, CONVERT(decimal(9,2), RedMVA)) FROM SysNatEst WHERE CodCfo = '640398' AND UF = 'BA'"))
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>A CST 70 default refused as a duplicate code leaves the old default; saved under a new code it replaces it.</summary>
    <Fact>
    Public Sub Adiciona_PadraoCST70_DuplicadoMantemOPadraoEGravadoOTroca()
        ' The existing default has CST 70 and code 540170.
        mBase.gSubGrava("INSERT INTO SysNatOperacao (CodCfo, NomCfo, CST, FlaSubTrib, FlaPadrao, FlaOutUF, FlaModoVenda, FlaRegTrib) VALUES ('540170', 'ST antiga', '70', 1, 1, 0, 0, 0)")
        Dim lcLista As frmTALGenerico = mFunAbreLista()
        Dim lcNat As frmTABNatureza = Nothing
        Dim lcEditor As Task = mFunAbreDialogo(Sub() lcLista.cmdAdic.PerformClick(), Function() MyProject.Forms.frmTABNatureza)

        mBase.gSubExecuta(Sub()
                              lcNat = MyProject.Forms.frmTABNatureza
                              lcNat.txtCodHis.Focus()
                              ' "5.401-70" is stored as 540170, the same code as the seeded row,
                              ' so the save is refused.
                              lcNat.txtCodHis.Text = "5.401-70"
                              lcNat.txtDesHis.Text = "ST nova"
                              ' Index 13 is the CST 70 named in the summary.
                              lcNat.cboTipoOpe.SelectedIndex = 13
                              lcNat.cboModoVenda.SelectedIndex = 0
                              lcNat.CboRegTrib.SelectedIndex = 0
                              lcNat.chkPadrao.Checked = True
                              ' The refused Ok leaves the editor open, so lcEditor keeps running
                              ' into the next step.
                              lcNat.cmdOk.PerformClick()
                          End Sub)
        Assert.Equal({"Código já existente"}, mBase.mMensagens)
        ' The refusal did not clear the old row's default flag.
        Assert.Equal(1, CInt(mBase.gFunLeValor("SELECT FlaPadrao FROM SysNatOperacao WHERE CodCfo = '540170'")))

        mBase.gSubExecuta(Sub()
                              ' Changing only the code to the unused 540171 lets the same form be
                              ' saved.
                              lcNat.txtCodHis.Text = "5.401-71"
                              lcNat.cmdOk.PerformClick()
                          End Sub)
        Assert.True(lcEditor.Wait(10000))
        ' The query joins the two rows: the old one loses its default (0) and the new one holds it
        ' (1).
        Assert.Equal("0|1", mBase.gFunLeValor("SELECT CONVERT(varchar, O.FlaPadrao) + '|' + CONVERT(varchar, N.FlaPadrao) FROM SysNatOperacao O, SysNatOperacao N WHERE O.CodCfo = '540170' AND N.CodCfo = '540171'"))
    End Sub

    ''' <summary>An empty code is refused with the code's message; Cancela then closes without saving.</summary>
    <Fact>
    Public Sub CodigoVazio_Recusado_CancelaFechaSemGravar()
        Dim lcLista As frmTALGenerico = mFunAbreLista()
        Dim lcNat As frmTABNatureza = Nothing
        Dim lcEditor As Task = mFunAbreDialogo(Sub() lcLista.cmdAdic.PerformClick(), Function() MyProject.Forms.frmTABNatureza)

        mBase.gSubExecuta(Sub()
                              lcNat = MyProject.Forms.frmTABNatureza
                              ' The code is left empty while the description is filled.
                              lcNat.txtDesHis.Text = "Sem código"
                              lcNat.cmdOk.PerformClick()
                              ' The refusal keeps the editor open, and the test's task goes on
                              ' running.
                              Assert.True(lcNat.Visible)
                          End Sub)
        Assert.Equal({"Código da CFOP incorreta"}, mBase.mMensagens)

        mBase.gSubExecuta(Sub()
                              ' A valid code is typed before Cancela, so the count below checks
                              ' that Cancela saves nothing even when a save would now be allowed.
                              lcNat.txtCodHis.Text = "5.999-01"
                              lcNat.cmdCancela.PerformClick()
                          End Sub)
        Assert.True(lcEditor.Wait(10000))
        mBase.gSubExecuta(Sub()
                              Assert.False(lcNat.Visible)
                              ' After Cancela, mnCancel is -1.
                              Assert.Equal(-1, lcNat.mnCancel)
                          End Sub)
        ' The count checks both the typed code and the description, so neither attempt was saved.
        Assert.Equal(0, CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM SysNatOperacao WHERE CodCfo = '599901' OR NomCfo = 'Sem código'")))
    End Sub

    ''' <summary>
    ''' The editor and its dialogs end hidden (default instances, owned by the form that showed
    ''' them): disposed here while their owners live, not later by Mono's finalizer.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' This runs on the program's thread once per test. Reading a default instance that the
        ' test never opened creates one through My.Forms, which is then disposed at once.
        mBase.gSubExecuta(Sub()
                              MyProject.Forms.frmTABNatUF.Dispose()
                              MyProject.Forms.frmGenSelCampo.Dispose()
                              MyProject.Forms.frmTABNatureza.Dispose()
                          End Sub)
    End Sub

    ''' <summary>The main window as the program starts it (sa), then Tabelas → Natureza de operação.</summary>
    Private Function mFunAbreLista() As frmTALGenerico
        ' Each test logs in as sa with the fixture's password before opening the menu.
        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Dim lcLista As frmTALGenerico = mBase.gFunExecuta(Function()
                                                              MyProject.Forms.frmMainNFE.mnuTabNatOpr.PerformClick()
                                                              ' Single throws unless exactly one frmTALGenerico is
                                                              ' open after the menu click.
                                                              Return Application.OpenForms.OfType(Of frmTALGenerico).Single()
                                                          End Function)
        ' Clearing here drops messages from the login, so each test sees only its own.
        mBase.mMensagens.Clear()
        ' The login's hidden dialog left the windows disabled until the program's Idle handler enables them.
        Assert.True(mBase.gFunEspera(Function() lcLista.cmdAdic.CanSelect))
        Return lcLista
    End Function

    ''' <summary>
    ''' Runs vAcao (which opens a modal dialog) on the program's thread without waiting for it, and
    ''' waits until vTela shows; the task ends when the dialog closes.
    ''' </summary>
    Private Function mFunAbreDialogo(ByVal vAcao As Action, ByVal vTela As Func(Of Form)) As Task
        ' gSubExecuta returns only when vAcao does, which for a modal dialog is when it closes.
        ' Task.Run keeps the test thread free to drive the dialog meanwhile.
        Dim lcTarefa As Task = Task.Run(Sub() mBase.gSubExecuta(vAcao))
        ' If vAcao throws before the dialog shows, the wait fails, and the task's exception
        ' becomes the assertion message.
        Assert.True(mBase.gFunEspera(Function() vTela().Visible), If(lcTarefa.Exception Is Nothing, "", lcTarefa.Exception.ToString()))
        Return lcTarefa
    End Function

    ''' <summary>A click on a grid cell as the grid raises it.</summary>
    Private Shared Sub mSubEvento(ByVal vGrade As DataGridView, ByVal vEvento As String, ByVal vCol As Integer, ByVal vLin As Integer)
        ' OnCellClick and OnCellDoubleClick are protected on DataGridView, so the method is found
        ' by name with its one DataGridViewCellEventArgs parameter. The arguments go column first,
        ' then row, so handlers run as for a real click.
        GetType(DataGridView).GetMethod(vEvento, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(DataGridViewCellEventArgs)}, Nothing).Invoke(vGrade, {New DataGridViewCellEventArgs(vCol, vLin)})
    End Sub

End Class
