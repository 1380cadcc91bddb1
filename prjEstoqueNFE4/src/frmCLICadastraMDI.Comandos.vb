Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adiciona: edit mode on an empty screen, so that cmdOk inserts (mnCodCli 0). Altera: edit
    ''' mode on the customer shown, keeping its code and its CNPJ/CPF as it was (vCodCgcCpfOld).
    ''' </summary>
    Private Sub cmdAdiciona_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdiciona.Click, cmdAltera.Click
        If sender Is cmdAltera And mnCodCli = 0 Then Exit Sub
        mnModoEdt = True
        mnProcura = False
        vFlaAlt = False
        If sender Is cmdAdiciona Then
            gSubLimpaTela()
            vCodCgcCpfOld = ""
        Else
            vCodCgcCpfOld = gFunGetValor_masked(IIf(gParCodigoClienteCGC, txtCodCli, txtCodCgcCpf))
        End If
        mSubHabTela(True)
        txtNomCli.Focus()
    End Sub

    ''' <summary>
    ''' Consulta (quick search) and Edita Filtro: search mode. The fields take the values searched
    ''' for, with the CEP range and the creation/edition filter shown; cmdOk's search branch then
    ''' builds gsFiltroCli. Only an edited filter is offered to be saved (vCodFiltro 0, new).
    ''' </summary>
    Private Sub cmdConsulta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConsulta.Click, cmdEditaFiltro.Click
        mnProcura = True
        vCodFiltro = IIf(sender Is cmdEditaFiltro, 0, -1)
        gSubLimpaTela()
        ' The dates that the search branch treats as empty, and no user.
        For Each vChk As CheckBox In New CheckBox() {chkDtaCriIni, chkDtaCriFim, chkDtaAltIni, chkDtaAltFim}
            vChk.Checked = False
            CType(vChk.Parent.Controls(vChk.AccessibleName), DateTimePicker).Value = Date.FromOADate(0)
        Next
        cboUsuAdt.SelectedIndex = 0
        cboUsuEdt.SelectedIndex = 0
        mSubFormaTxtFiltro_Data()
        mSubHabTela(True)
        EXT_HabFiltro(True)
        mSubMostraCamposFiltro(True)
        txtNomCli.Focus()
    End Sub

    ''' <summary>Shows or hides the fields only a search has: the CEP range and the date filter.</summary>
    Private Sub mSubMostraCamposFiltro(ByVal vHab As Boolean)
        lblCepAte.Text = IIf(vHab, "até", "")
        lblCepAte.Visible = vHab
        txtEndCEPFim.Visible = vHab
        txtDtaAdt.Visible = vHab
        txtDtaEdt.Visible = vHab
        If Not vHab Then pnlDataAdt.Visible = False
    End Sub

    ''' <summary>Cancel: leaves edit or search mode and shows the customer again.</summary>
    Private Sub cmdCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        If mnProcura Then
            EXT_HabFiltro(False)
            mSubMostraCamposFiltro(False)
        End If
        mnProcura = False
        mnModoEdt = False
        vFlaAlt = False
        mSubHabTela(False)
        gSubMostraTela(mnCodCli)
    End Sub

    Private Sub cmdSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub

    ''' <summary>Clears the search filters and counts the customers again.</summary>
    Private Sub cmdCancProc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancProc.Click
        gsFiltroCli = ""
        gsFiltroOrc = ""
        gsFiltroVen = ""
        gsFiltroCon = ""
        gsFiltroEve = ""
        SayRecCur.Visible = False
        SayRecSel.Visible = False
        lblRecCur.Visible = False
        lblRecSel.Visible = False
        lblRecSelCon.Visible = False
        VScroll1.Visible = False
        mSubRecount()
    End Sub

    ''' <summary>The cursor buttons move through the filtered customers; their Tags are key codes.</summary>
    Private Sub cmdCursor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCursor_0.Click, cmdCursor_1.Click, cmdCursor_2.Click, cmdCursor_3.Click
        Dim vValor As Integer = VScroll1.Value
        If gsRecordCli Is Nothing OrElse gsFiltroCli = "" Then Exit Sub
        Select Case Val(sender.Tag)
            Case 38 : vValor = vValor - VScroll1.SmallChange
            Case 40 : vValor = vValor + VScroll1.SmallChange
            Case 33 : vValor = vValor - VScroll1.LargeChange
            Case 34 : vValor = vValor + VScroll1.LargeChange
        End Select
        VScroll1.Value = Math.Max(VScroll1.Minimum, Math.Min(VScroll1.Maximum, vValor))
    End Sub

    ''' <summary>Lista: the list of the customers of the current filter.</summary>
    Private Sub cmdSaidaMat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaidaMat.Click
        If gFunIsLoad("frmCLIListaMDI") Then frmCLIListaMDI.gSubMostraTela()
        frmCLIListaMDI.MdiParent = Me.MdiParent
        frmCLIListaMDI.Show()
        frmCLIListaMDI.BringToFront()
    End Sub

    ''' <summary>CNPJ/CPF as typed: refused with cmdOk's messages (edit mode only).</summary>
    Private Sub txtCodCgcCpf_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtCodCgcCpf.Validating, txtCodCgcCpf_ent.Validating
        Dim vDoc As String = Trim(gFunGetValor_masked(sender))
        If Not mnModoEdt Or mnProcura Or vDoc = "" Then Exit Sub
        If Len(vDoc) <= 11 Then
            If Not gFunCheckCPF(vDoc, 0) Then
                MsgBox("CPF inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
                e.Cancel = True
            End If
        ElseIf Not gFunCheckCGCext(vDoc, 0) Then
            MsgBox("CGC inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>State registration (IE) checked against the state on leaving it, as the invoice screen does.</summary>
    Private Sub txtCodReg_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtCodReg.Validating
        If mnModoEdt And Not mnProcura Then mFunVerificaIE()
    End Sub

    ''' <summary>
    ''' Address combos of the billing and delivery tabs. With the CEP database each pick narrows
    ''' the next: state → its cities, city → its districts and streets, district → its streets; a
    ''' street (Retorno = its CEP) fills the CEP box and the address as the CEP look-up does. Without
    ''' it the state lists its cities of SysMunicipio. Typed values no list has are kept.
    ''' </summary>
    Private Sub txtEnd_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) _
        Handles txtEndUF.Change, txtEndCid.Change, txtEndBai.Change, txtEndNom.Change, txtEndPai.Change, txtEndUF_ent.Change, txtEndCid_ent.Change, txtEndBai_ent.Change, txtEndNom_ent.Change
        Dim vSufixo As String = IIf(InStr(sender.Name, "_ent") > 0, "_ent", "")
        Dim vTab As Control = sender.Parent
        Dim vUF As String = gFunTrataAspa(Trim(vTab.Controls("txtEndUF" & vSufixo).Text))
        Dim vCid As String = gFunTrataAspa(Trim(vTab.Controls("txtEndCid" & vSufixo).Text))
        Dim vLoc As String = " INNER JOIN CEP_LOC ON CEP_LOC.UF_LOCAL = {0}.{1} AND CEP_LOC.CHAVE_LOCAL = {0}.{2} WHERE CEP_LOC.UF_LOCAL = '" & vUF & "' AND CEP_LOC.NOME_LOCAL = '" & vCid & "' "

        vFlaAlt = True
        If Cancel Or NoMatch Then Exit Sub
        Select Case Replace(sender.Name, vSufixo, "")
            Case "txtEndUF"
                If gFlaCep Then
                    CType(vTab.Controls("txtEndCid" & vSufixo), ixdeZa.LansavanCombo30).SQL = "SELECT NOME_LOCAL FROM CEP_LOC WHERE UF_LOCAL = '" & vUF & "' ORDER BY NOME_LOCAL"
                Else
                    CType(vTab.Controls("txtEndCid" & vSufixo), ixdeZa.LansavanCombo30).SQL = "SELECT SysMunicipio.NomMun AS nommun FROM SysMunicipio INNER JOIN SysEstado ON SysEstado.CodIBGE = SysMunicipio.CodUF WHERE SysEstado.UF = '" & vUF & "' ORDER BY SysMunicipio.NomMun"
                End If
            Case "txtEndCid"
                If Not gFlaCep Then Exit Sub
                CType(vTab.Controls("txtEndBai" & vSufixo), ixdeZa.LansavanCombo30).SQL = "SELECT CEP_BAI.EXTENSO_BAI FROM CEP_BAI" & String.Format(vLoc, "CEP_BAI", "UF_BAI", "CHVLOC_BAI") & "ORDER BY EXTENSO_BAI"
                CType(vTab.Controls("txtEndNom" & vSufixo), ixdeZa.LansavanCombo30).SQL = "SELECT CEP_LOG.CEP8_LOG, CEP_LOG.NOME_LOG FROM CEP_LOG" & String.Format(vLoc, "CEP_LOG", "UF_LOG", "CHVLOCAL_LOG") & "ORDER BY NOME_LOG"
            Case "txtEndBai"
                If Not gFlaCep Then Exit Sub
                CType(vTab.Controls("txtEndNom" & vSufixo), ixdeZa.LansavanCombo30).SQL = "SELECT CEP_LOG.CEP8_LOG, CEP_LOG.NOME_LOG FROM CEP_LOG INNER JOIN CEP_BAI ON CEP_BAI.UF_BAI = CEP_LOG.UF_LOG AND CEP_BAI.CHVLOC_BAI = CEP_LOG.CHVLOCAL_LOG AND CEP_BAI.CHAVE_BAI = CEP_LOG.CHVBAI1_LOG" & _
                    String.Format(vLoc, "CEP_LOG", "UF_LOG", "CHVLOCAL_LOG") & "AND CEP_BAI.EXTENSO_BAI = '" & gFunTrataAspa(Retorno) & "' ORDER BY NOME_LOG"
            Case "txtEndNom"
                If Not gFlaCep Or Len(Trim(Retorno)) <> 8 Then Exit Sub
                gSubSetValor_masked(vTab.Controls("txtEndCEP" & vSufixo), Mid(Retorno, 1, 5) & "-" & Mid(Retorno, 6, 3), False)
                mValorOld = ""
                txtEndCEP_Validating(vTab.Controls("txtEndCEP" & vSufixo), New CancelEventArgs)
        End Select
    End Sub

    ''' <summary>Branch (filial) picked: its code is kept in the Tag that the save and the search read.</summary>
    Private Sub cboFilial_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles cboFilial.Change
        If Cancel Then Exit Sub
        If NoMatch Then
            cboFilial.Text = ""
            cboFilial.Tag = Str(0)
        Else
            cboFilial.Tag = Str(Val(Retorno))
        End If
        vFlaAlt = True
    End Sub

    ''' <summary>Accounting history picked: its SeqReg for the save, its code in the code box.</summary>
    Private Sub txtColHisDesc_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtColHisDesc.Change
        If Cancel Then Exit Sub
        mnMovPagTemp.SeqHis = IIf(NoMatch, 0, Val(Retorno))
        txtColCodHis.Text = IIf(NoMatch, "", vRet1)
        vFlaAlt = True
    End Sub

    ''' <summary>The refresh buttons of the tabs reload the tab shown.</summary>
    Private Sub cmdRefaz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefaz_0.Click, cmdRefaz_1.Click
        TabExtend_SelectedIndexChanged(TabExtend, e)
    End Sub

    ''' <summary>A contact picked in the grid (row 0: all) filters the events and quotations.</summary>
    Private Sub sprContato_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles sprContato.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        txtContatoPes.Tag = Val(sprContato.Item(0, e.RowIndex).Value)
        txtContatoPes.Text = IIf(e.RowIndex = 0, "", sprContato.Item(1, e.RowIndex).Value)
    End Sub

    ''' <summary>The last row "Carregar mais" of the events loads the next ones, from its INDICE.</summary>
    Private Sub sprEvento_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles sprEvento.CellDoubleClick
        If e.RowIndex < 0 Or e.RowIndex <> sprEvento.RowCount - 1 Then Exit Sub
        If sprEvento.Item(4, e.RowIndex).Value & "" = "Carregar mais......" Then mSubMostraEvento(sprEvento.Item(0, e.RowIndex).Value)
    End Sub

    ''' <summary>
    ''' The quotation cursors (Tags are key codes), as mSubMostraOrcas lists from an INDICE down:
    ''' Home the newest, Down from the next row, PgDn from the last row shown.
    ''' </summary>
    Private Sub cmdCursorOrc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCursorOrc_0.Click, cmdCursorOrc_1.Click, cmdCursorOrc_2.Click, cmdCursorOrc_3.Click, cmdCursorOrc_4.Click, cmdCursorOrc_5.Click
        Dim vLinha As Integer = -1
        Select Case Val(sender.Tag)
            Case 36 : mSubMostraOrcas("")
            Case 40 : vLinha = 1
            Case 34 : vLinha = sprItensOrc.RowCount - 1
        End Select
        If vLinha > 0 AndAlso vLinha < sprItensOrc.RowCount AndAlso sprItensOrc.Item(14, vLinha).Value & "" <> "" Then
            mSubMostraOrcas(sprItensOrc.Item(14, vLinha).Value)
        End If
    End Sub

    ''' <summary>
    ''' Add buttons of the tabs: the contact ones (_0, _5 and cmdContato, with the contact image) add a
    ''' contact to the customer shown (name asked), listed at once. Events, opportunities, quotations
    ''' and e-mail have no editor form.
    ''' </summary>
    Private Sub cmdAddIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddIt_0.Click, cmdAddIt_1.Click, cmdAddIt_2.Click, cmdAddIt_3.Click, cmdAddIt_4.Click, cmdAddIt_5.Click, cmdContato.Click
        Select Case IIf(sender Is cmdContato, 0, Val(Strings.Right(sender.name, 1)))
            Case 0, 5
                If mnCodCli = 0 Then Exit Sub
                Dim vNome As String = Trim(InputBox("Nome do contato", "Contato"))
                If vNome = "" Then Exit Sub
                Using cn As New SqlConnection(gConnectSys)
                    cn.Open()
                    Dim cmd As New SqlCommand("INSERT INTO StContato (SeqCli, SeqCon, Nome) SELECT @SeqCli, COALESCE(MAX(SeqCon), 0) + 1, @Nome FROM StContato WHERE SeqCli = @SeqCli", cn)
                    cmd.Parameters.AddWithValue("@SeqCli", mnCodCli)
                    cmd.Parameters.AddWithValue("@Nome", vNome)
                    cmd.ExecuteNonQuery()
                End Using
                mSubMostraContato()
                mSubRecount()
        End Select
    End Sub

End Class
