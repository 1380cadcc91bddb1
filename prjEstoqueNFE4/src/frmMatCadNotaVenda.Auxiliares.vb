Imports System.Data.SqlClient

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NF-e status of the invoice shown (stMovNotaVda.StatusNFE): 99 authorised, 10 waiting for
    ''' the receipt, 5 rejected, 0 not sent.
    ''' </summary>
    Private mnStatusNFe As Integer

#Region " Cliente "

    ''' <summary>
    ''' Shows customer vCodCli on the customer tabs (modCliTela), then checks the mode of sale for
    ''' it unless mnNaoVerModoVenda holds that check back.
    ''' </summary>
    Private Sub mSubMostraTelaCliente(ByRef vCodCli As Integer, ByRef vSeqAtv As Integer, ByVal vFlaHabilita As Boolean, ByVal vFlaNovo As Boolean)
        If vCodCli > 0 Then
            gSubMostraTelaCliente(Me, vCodCli, vSeqAtv)
        Else
            gSubLimpaTelaCliente(Me, vCodCli, vSeqAtv, True)
        End If
        ' A new customer (vFlaNovo) is typed in on the tabs, so they are unlocked for it.
        If vFlaNovo Then vCodCli = -1
        mSubHabilitaCadCliente(vFlaHabilita Or vFlaNovo)
        mSubVerificaModoVenda()
    End Sub

    Private Sub mSubGravaLogCliente(ByVal vCodCli As Integer, ByRef vFlaAlt As Boolean)
        gSubGravaLogCliente(Me, vCodCli, vFlaAlt)
    End Sub

    ''' <summary>
    ''' Finds the customer whose code (or CNPJ/CPF, with gParCodigoClienteCGC) is vCodigo, or the
    ''' text of txtCodCli when vCodigo is empty, and shows it. An empty code clears the customer.
    ''' A code not found starts a new customer (vCodCli = -1, saved with the invoice) when codes are
    ''' typed in and vFlaNaoCria is False; otherwise False is returned with the reason in vMsg.
    ''' </summary>
    Private Function txtCodCli_LostFocus(ByRef vCodCli As Integer, ByRef vSeqAtv As Integer, ByRef vMsg As String, ByVal vCodigo As String, ByVal vFlaNaoCria As Boolean) As Boolean
        Dim vTexto As String
        Dim vSeqReg As Integer = 0
        Dim cn As SqlConnection

        vTexto = Trim(IIf(vCodigo <> "", vCodigo, gFunGetValor_masked(txtCodCli)))
        If vTexto = "" Then
            If vCodCli <> 0 Then mSubMostraTelaCliente(0, vSeqAtv, False, False)
            vCodCli = 0
            Return True
        End If

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            vMsg = ex.Message
            Return False
        End Try
        Dim cmd As New SqlCommand("SELECT SeqReg FROM StCliente WHERE " & IIf(gParCodigoClienteCGC, "CodCgcCpf", "CodCli") & " = @Codigo", cn)
        cmd.Parameters.AddWithValue("@Codigo", vTexto)
        Dim rs As SqlDataReader = cmd.ExecuteReader()
        If rs.Read Then vSeqReg = gFunMostra(rs, "SeqReg", 0)
        rs.Close()
        cn.Close()

        If vSeqReg > 0 Then
            ' The customer already shown keeps what was typed on its tabs.
            If vSeqReg <> vCodCli Then
                vCodCli = vSeqReg
                mSubMostraTelaCliente(vCodCli, vSeqAtv, False, False)
            End If
            Return True
        End If

        If vFlaNaoCria Or (gParCodigoClienteAutoInc And Not gParCodigoClienteCGC) Then
            vMsg = "Cliente não cadastrado"
            Return False
        End If
        If gParCodigoClienteCGC Then
            If IIf(Len(vTexto) <= 11, Not gFunCheckCPF(vTexto, 0), Not gFunCheckCGCext(vTexto, 0)) Then
                vMsg = IIf(Len(vTexto) <= 11, "CPF inválido!", "CGC inválido!")
                Return False
            End If
        End If
        ' New customer: its data is typed on the tabs and saved with the invoice.
        ' A new customer already being typed keeps what is on its tabs.
        If vCodCli = -1 Then Return True
        mSubMostraTelaCliente(0, vSeqAtv, False, True)
        vCodCli = -1
        cmdAltCad.Tag = 1
        Return True
    End Function

    ''' <summary>
    ''' Locks (vHab False) or unlocks the customer tabs of the invoice. Locked fields keep their
    ''' tab's colour and are skipped by Tab.
    ''' </summary>
    Public Sub mSubHabilitaCadCliente(ByVal vHab As Boolean)
        For Each vTab As Control In New Control() {Tab_end_fat, Tab_end_ent, Tab_end_cob, Tab_end_out}
            For Each vCtl As Control In vTab.Controls
                If TypeOf vCtl Is TextBox Then
                    CType(vCtl, TextBox).ReadOnly = Not vHab
                ElseIf TypeOf vCtl Is MaskedTextBox Then
                    CType(vCtl, MaskedTextBox).ReadOnly = Not vHab
                ElseIf TypeOf vCtl Is ixdeZa.LansavanCombo30 Then
                    CType(vCtl, ixdeZa.LansavanCombo30).Locked = Not vHab
                Else
                    Continue For
                End If
                vCtl.TabStop = vHab
                vCtl.BackColor = IIf(vHab, Color.White, vTab.BackColor)
            Next
        Next
        cboRegTrib.Enabled = vHab
    End Sub

    ''' <summary>
    ''' Checks the state registration of a company customer (document longer than 11 digits)
    ''' against its UF; a wrong one is shown and False returned.
    ''' </summary>
    Public Function mFunVerificaIE() As Boolean
        Dim vMsg As String = ""
        Dim vDoc As String = Trim(gFunGetValor_masked(IIf(gParCodigoClienteCGC, txtCodCli, txtCodCgcCpf)))

        If Len(vDoc) > 11 Then
            If Not gFunCheckIE(txtEndUF.Text, txtCodReg.Text, vMsg) Then
                MsgBox(vMsg, MsgBoxStyle.Exclamation, "Nota Fiscal Eletrônica")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Customer abroad (UF "EX"): the country fields are shown only for it.
    ''' </summary>
    Private Sub mSubHabilitaPais(ByVal vHab As Boolean)
        lblPais.Visible = vHab
        txtEndPai.Visible = vHab
        txtCodPai.Visible = vHab
    End Sub

#End Region

#Region " Foco "

    ''' <summary>
    ''' Every input of vObj (searched through its panels) selects its text on entry and records
    ''' its value in mValorOld and its name in ActiveControl_name, which the Validating handlers
    ''' compare against.
    ''' </summary>
    Public Sub mSub_AddHandlerGotFocus(ByVal vObj As Object)
        For Each vCtl As Control In vObj.Controls
            If TypeOf vCtl Is TextBox Or TypeOf vCtl Is MaskedTextBox Or TypeOf vCtl Is NumericUpDown Then
                AddHandler vCtl.Enter, AddressOf mSubControlEnter
                AddHandler vCtl.MouseUp, AddressOf mSubControlMouseUP
            ElseIf TypeOf vCtl Is ComboBox Or TypeOf vCtl Is DateTimePicker Or TypeOf vCtl Is CheckBox Or TypeOf vCtl Is ixdeZa.LansavanCombo30 Then
                AddHandler vCtl.Enter, AddressOf mSubControlEnter
            Else
                mSub_AddHandlerGotFocus(vCtl)
            End If
        Next
    End Sub

    Private Sub mSubControlEnter(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is MaskedTextBox Then
            sender.SelectAll()
            mValorOld = gFunGetValor_masked(sender)
        ElseIf TypeOf sender Is TextBox Then
            ' Multi-line boxes keep the caret where it is.
            If Not sender.Multiline Then sender.SelectAll()
            mValorOld = sender.Text
        ElseIf TypeOf sender Is NumericUpDown Then
            sender.Select(0, sender.Text.Length)
            mValorOld = sender.Value
        End If
        ActiveControl_name = sender.Name
    End Sub

    ''' <summary>
    ''' Only the first click in a field selects its text; later clicks place the caret.
    ''' </summary>
    Private Sub mSubControlMouseUP(ByVal sender As Object, ByVal e As MouseEventArgs)
        If mmUltimoClique = sender.Name Then Exit Sub
        If TypeOf sender Is NumericUpDown Then
            sender.Select(0, sender.Text.Length)
        ElseIf TypeOf sender Is MaskedTextBox OrElse Not sender.Multiline Then
            sender.SelectAll()
        End If
        mmUltimoClique = sender.Name
        ActiveControl_name = sender.Name
    End Sub
    Private mmUltimoClique As String = ""

    ''' <summary>
    ''' A point typed in a number field is taken as the decimal separator of the system (the
    ''' comma in Brazil), so both keys work on the numeric keypad.
    ''' </summary>
    Private Sub mSubTrataPontoDec(Optional ByVal vObj As Control = Nothing)
        For Each vCtl As Control In IIf(vObj Is Nothing, Me, vObj).Controls
            If TypeOf vCtl Is NumericUpDown Then
                AddHandler vCtl.KeyPress, AddressOf mSubPontoDec_KeyPress
            ElseIf Not TypeOf vCtl Is ixdeZa.LansavanCombo30 Then
                mSubTrataPontoDec(vCtl)
            End If
        Next
    End Sub

    Private Sub mSubPontoDec_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar = "."c Or e.KeyChar = ","c Then
            e.KeyChar = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator.Chars(0)
        End If
    End Sub

    ''' <summary>
    ''' Shows vMsg as an alert beside vCtl; ToolTip_alert.Hide(vCtl) takes it away.
    ''' </summary>
    Private Sub mSubSetMessage(ByVal vCtl As Control, ByVal vMsg As String)
        ToolTip_alert.Show(vMsg, vCtl, 0, vCtl.Height)
    End Sub

#End Region

#Region " Edição "

    ''' <summary>
    ''' Switches the invoice between browsing (vHab False) and editing. While editing the inputs
    ''' are open, OK and Cancela are shown and the other commands are off, the line editors follow
    ''' the grids and the search box is locked. The customer tabs (cmdAltCad), the tax totals
    ''' (complementary invoices), the total (cmd_edit_saytotal) and the invoice number
    ''' (double click) keep their own switches; the NF-e commands (Cancela too) follow the note's state.
    ''' </summary>
    Private Sub mSubHabilitaEdicao(ByVal vHab As Boolean)
        mHabEdi = vHab

        cmdOk.Visible = vHab
        cmdCancela.Visible = vHab
        ' Salvar and Cancela take the places of Altera and Sair.
        cmdAltera.Visible = Not vHab
        cmdSair.Visible = Not vHab
        For Each vCmd As Control In New Control() {cmdAddPed, cmd_delete_item, cmdRecalc, cmdConsProd, cmdAltCad, cmdGerPag}
            vCmd.Enabled = vHab
        Next
        For Each vCmd As Control In New Control() {cmdAdiciona, cmdAltera, cmdSair, cmdConsulta, cmdAddCopy, cmdImprime, cmdImprimeFat, cmdImprimeFatCodBar, cmdEntEst}
            vCmd.Enabled = Not vHab
        Next

        mSubHabilitaEntradas(pnlPrincipal, vHab)

        txtCodNotPes.ReadOnly = vHab
        txtCodNotPes.TabStop = Not vHab
        If Not vHab Then
            txtCodNot.ReadOnly = True
            txtCodNot.TabStop = False
            mSubHabilitaCadCliente(False)
        End If
        mSubHabilitaEdicaoImposto(vHab And mnNotFlaCpl)

        If sprItens.Rows.Count > 0 And sprItens.CurrentCell IsNot Nothing Then ITE_SprMoveLinhaEditavelSpread(False)
        If sprFatura.Rows.Count > 0 And sprFatura.CurrentCell IsNot Nothing Then FAT_SprMoveLinhaEditavelSpread()
        pnlLinha.Visible = vHab And sprItens.Rows.Count > 0
        pnlLinhaFat.Visible = pnlLinhaFat.Visible And vHab
        mSubHabilitaBotaoNFE()
    End Sub

    ''' <summary>
    ''' Opens or locks the inputs under vPai, skipping the ones with a switch of their own.
    ''' </summary>
    Private Sub mSubHabilitaEntradas(ByVal vPai As Control, ByVal vHab As Boolean)
        For Each vCtl As Control In vPai.Controls
            If vCtl Is pnlComando Or vCtl Is pnlCodNota Or vCtl Is tabCliente Or vCtl Is pnlLinha Or vCtl Is pnlLinhaFat _
               Or vCtl Is pnlDetalhe Or vCtl Is txtCodNot Or vCtl Is sayVlrTotal Or vCtl Is pnlSpread Then
                Continue For
            End If
            If TypeOf vCtl Is ixdeZa.LansavanCombo30 Then
                CType(vCtl, ixdeZa.LansavanCombo30).Locked = Not vHab
            ElseIf TypeOf vCtl Is TextBoxBase Then
                ' Text boxes named lbl* are captions and stay read-only.
                If vCtl.Name.StartsWith("lbl") Then Continue For
                CType(vCtl, TextBoxBase).ReadOnly = Not vHab
            ElseIf TypeOf vCtl Is NumericUpDown Then
                If mFunEhTotalImposto(vCtl) Then Continue For
                CType(vCtl, NumericUpDown).ReadOnly = Not vHab
                CType(vCtl, NumericUpDown).InterceptArrowKeys = vHab
            ElseIf TypeOf vCtl Is ComboBox Or TypeOf vCtl Is DateTimePicker Or TypeOf vCtl Is CheckBox Then
                vCtl.Enabled = vHab
            Else
                mSubHabilitaEntradas(vCtl, vHab)
                Continue For
            End If
            vCtl.TabStop = vHab
        Next
    End Sub

    Private Function mFunEhTotalImposto(ByVal vCtl As Control) As Boolean
        Return Array.IndexOf(mFunTotaisImposto(), vCtl) >= 0
    End Function

    Private Function mFunTotaisImposto() As NumericUpDown()
        Return New NumericUpDown() {txtVlrBaseICM, txtVlrICMS, txtVlrBaseICMSSub, txtVlrICMSSub, txtVlrIPI, txtVlrII, txtFCPUFDest, txtvICMSUFDest, txtvICMSUFOrig, txtTotTrib, txtVlrISS, sayVlrBruto, sayVlrServico}
    End Function

    ''' <summary>
    ''' The tax totals are computed from the items; they are typed in (vHab True) only on
    ''' complementary and adjustment invoices, which have no items to compute them from.
    ''' </summary>
    Private Sub mSubHabilitaEdicaoImposto(ByVal vHab As Boolean)
        For Each vCtl As NumericUpDown In mFunTotaisImposto()
            vCtl.ReadOnly = Not vHab
            vCtl.InterceptArrowKeys = vHab
            vCtl.TabStop = vHab
            vCtl.BackColor = IIf(vHab, Color.White, pnlImposto.BackColor)
        Next
    End Sub

    ''' <summary>
    ''' An invoice made from one sales order keeps the order's customer and instalments (they are
    ''' already in FinOprRecCobr), so those fields are locked.
    ''' </summary>
    Private Sub mSubDesabilitaPed()
        txtCodPed.ReadOnly = True
        txtCodCli.ReadOnly = True
        txtNomCli.Locked = True
        cmdAltCad.Enabled = False
        pnlMeio_0.Enabled = False
        pnlLinhaFat.Visible = False
        txtQtdParc.Enabled = False
        txtPerDesFin.ReadOnly = True
        cboDesFin.Enabled = False
    End Sub

#End Region

#Region " NF-e "

    ''' <summary>
    ''' Shows the NF-e data of invoice vSeqReg (key, protocol, receipt time, status message,
    ''' layout version, digest, emission type); 0 clears them.
    ''' </summary>
    Private Sub mSubMostraDadosNFe(ByVal vSeqReg As Integer)
        Dim cn As SqlConnection

        mnStatusNFe = 0
        sayChaveAcesso.Text = ""
        sayProt.Text = ""
        saydhRecbto.Text = ""
        SayStatus.Text = ""
        SayVersaoXML.Text = ""
        SayDigValue.Text = ""
        If vSeqReg = 0 Then Exit Sub

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim cmd As New SqlCommand("SELECT * FROM stMovNotaVda WHERE SeqReg = @SeqReg", cn)
        cmd.Parameters.AddWithValue("@SeqReg", vSeqReg)
        Dim rs As SqlDataReader = cmd.ExecuteReader()
        If rs.Read Then
            mnStatusNFe = Val(mFunCampo(rs, "StatusNFE") & "")
            sayChaveAcesso.Text = mFunCampo(rs, "ChaveAcesso") & ""
            sayProt.Text = mFunCampo(rs, "vnProt") & ""
            If IsDate(mFunCampo(rs, "dhRecbto")) Then saydhRecbto.Text = Format(CDate(mFunCampo(rs, "dhRecbto")), "dd/MM/yyyy HH:mm:ss")
            SayStatus.Text = mFunCampo(rs, "MotivoNFe") & ""
            SayVersaoXML.Text = mFunCampo(rs, "VersaoXML") & ""
            SayDigValue.Text = mFunCampo(rs, "DigVal") & ""
            If mFunCampo(rs, "tpEmis") IsNot Nothing Then gSubPreencheCombo(cbotpEmis, Val(mFunCampo(rs, "tpEmis") & ""))
        End If
        rs.Close()
        cn.Close()
    End Sub

    ''' <summary>
    ''' A column of the reader, trimmed, or Nothing when it is NULL or not in the table.
    ''' </summary>
    Private Function mFunCampo(ByVal rs As SqlDataReader, ByVal vCampo As String) As Object
        For i As Integer = 0 To rs.FieldCount - 1
            If String.Compare(rs.GetName(i), vCampo, True) = 0 Then
                If rs.IsDBNull(i) Then Return Nothing
                If TypeOf rs.GetValue(i) Is String Then Return Trim(rs.GetValue(i))
                Return rs.GetValue(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' NF-e commands by the state of the invoice shown: a saved invoice not yet authorised (or
    ''' cancelled) can be transmitted; its status can always be queried; an authorised one can be
    ''' printed (DANFE), e-mailed, corrected (CC-e), cancelled and its key copied. Nothing while editing.
    ''' </summary>
    Private Sub mSubHabilitaBotaoNFE()
        Dim vGravada As Boolean = mnSeqReg > 0 And Not mHabEdi
        Dim vAutorizada As Boolean = vGravada And mnStatusNFe = 99 And Not mFlaCanc

        cmdTransmite.Enabled = vGravada And mnStatusNFe <> 99 And Not mFlaCanc
        cmdStatusNFe.Enabled = vGravada
        cmdImprimeDanfe.Enabled = vAutorizada
        cmdNFEmail.Enabled = vAutorizada
        cmdCCe.Enabled = vAutorizada
        cmdExcluir.Enabled = vAutorizada
        cmdCopyChaveAcesso.Enabled = vGravada And sayChaveAcesso.Text <> ""
        cmdOpenFolder.Enabled = vGravada
        cmdOpenFolderPDF.Enabled = vAutorizada
    End Sub

#End Region

#Region " Itens "

    ''' <summary>
    ''' Puts a value in a number editor within its limits.
    ''' </summary>
    Private Sub mSubPoeNum(ByVal vCtl As NumericUpDown, ByVal vValor As Decimal)
        vCtl.Value = Math.Max(vCtl.Minimum, Math.Min(vCtl.Maximum, vValor))
    End Sub

    ''' <summary>
    ''' Moves the item line editor (pnlLinha) over the current row of sprItens and loads the row
    ''' into its fields. vFlaTopo scrolls the grid so that the row is the first one shown. The
    ''' editor is shown only while editing.
    ''' </summary>
    Private Sub ITE_SprMoveLinhaEditavelSpread(ByVal vFlaTopo As Boolean)
        If sprItens.Rows.Count = 0 OrElse sprItens.CurrentCell Is Nothing Then
            pnlLinha.Visible = False
            Exit Sub
        End If

        Dim vLin As Integer = sprItens.CurrentCell.RowIndex
        Try
            If vFlaTopo Or vLin < sprItens.FirstDisplayedScrollingRowIndex Then
                sprItens.FirstDisplayedScrollingRowIndex = vLin
            ElseIf vLin > sprItens.FirstDisplayedScrollingRowIndex + gcQtdLin - 1 Then
                sprItens.FirstDisplayedScrollingRowIndex = vLin - gcQtdLin + 1
            End If
        Catch ex As InvalidOperationException
            ' The grid is not laid out yet (hidden); the editor stays at the top.
        End Try
        pnlLinha.Top = gcTopoSpread + (vLin - Math.Max(0, sprItens.FirstDisplayedScrollingRowIndex)) * sprItens.RowTemplate.Height

        If vLin <= UBound(mNotaItem) Then
            With mNotaItem(vLin)
                txtColSeq.Text = Trim(vLin + 1)
                txtColCodigo.Tag = "NaoProcura" : txtColCodigo.Text = sprItens.Item(mColCod, vLin).Value & "" : txtColCodigo.Tag = ""
                txtColDesc.Tag = "NaoProcura" : txtColDesc.Text = sprItens.Item(mColDes, vLin).Value & "" : txtColDesc.Tag = ""
                txtColDescGen.Text = sprItens.Item(mColDes, vLin).Value & ""
                txtColClasFis.Text = sprItens.Item(mColCLA, vLin).Value & ""
                txtColST.Text = sprItens.Item(mColST, vLin).Value & ""
                txtColCFO.Text = sprItens.Item(mColCFO, vLin).Value & ""
                txtColUN.Text = sprItens.Item(mColUN, vLin).Value & ""
                mSubPoeNum(txtColQtd, .Qtde)
                mSubPoeNum(txtColVlrUnitario, .VlrVenda)
                txtColPerDesc.Tag = "" : mSubPoeNum(txtColPerDesc, .PerDesc) : txtColPerDesc.Tag = "Recalcula"
                txtColVlrLiq.Text = sprItens.Item(mColLiq, vLin).Value & ""
                mSubPoeNum(txtColPerICMS, .AliICMS)
                mSubPoeNum(txtColPerIPI, .AliIPI)
                mSubPoeNum(txtColBASIcms, .VlrBase)
                mSubPoeNum(txtColVlrICMS, .VlrICms)
                mSubPoeNum(txtColICMSDeson, .VlrICMSDeson)
                If .VlrMVA = -1 Then
                    mSubPoeNum(txtColIVA, 0) : txtColIVA.ForeColor = SystemColors.Control
                Else
                    mSubPoeNum(txtColIVA, .VlrMVA) : txtColIVA.ForeColor = SystemColors.WindowText
                End If
                mSubPoeNum(txtColICMSOut, .AliICMSOut)
                mSubPoeNum(txtColICMSEst, .AliICMSEst)
                mSubPoeNum(txtColBaseST, .VlrBaseSub)
                mSubPoeNum(txtColVlrST, .VlrIcmsSub)
                mSubPoeNum(txtColFCP, .pFCP)
                txtColCodPed.Text = .xPed
                txtColSeqPed.Text = .nItemPed
                txtColFlaBasAlt.Checked = .FlaBasAlt <> 0
                txtColFlaICMSAlt.Checked = .FlaICMSAlt <> 0
                txtColFlaBasSTAlt.Checked = .FlaBasSTAlt <> 0
                txtColFlaICMSSTAlt.Checked = .FlaICMSSTAlt <> 0
                txtColFlaAliICMSEstAlt.Checked = .FlaAliICMSEstAlt <> 0
                txtColFlaAliICMSOutAlt.Checked = .FlaAliICMSOutAlt <> 0
            End With
        End If

        pnlLinha.Visible = mHabEdi And sprItens.Visible
        If pnlLinha.Visible Then pnlLinha.BringToFront()
    End Sub

    ''' <summary>
    ''' Prepares the entry row just added at the end of sprItens: its computed tax cells are
    ''' shaded like the other rows' and the line editor is shown over the grid while editing.
    ''' </summary>
    Private Sub ITE_SprHabilitaLinha()
        Dim vLin As Integer = sprItens.Rows.Count - 1
        If vLin < 0 Then Exit Sub

        For Each vCol As Integer In New Integer() {mColBAS, mColVlrICMS, mColIDS, mColIVA, mColBasST, mColICMST}
            sprItens.Item(vCol, vLin).Style.BackColor = SystemColors.Control
        Next
        If vLin <= UBound(mNotaItem) Then mNotaItem(vLin).VlrMVA = -1
        pnlLinha.Visible = mHabEdi
        If mHabEdi Then pnlLinha.BringToFront()
    End Sub

    ''' <summary>
    ''' Opens the export data of the current item (drawback, export registration, key of the
    ''' export NF-e, quantity) in frmMatCadNotaVenda_ItemDet; while editing, what is typed there
    ''' replaces the item's previous export lines.
    ''' </summary>
    Private Sub cmdDetItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetItem.Click
        If sprItens.CurrentCell Is Nothing Then Exit Sub
        Dim vLin As Integer = sprItens.CurrentCell.RowIndex
        Dim vGrid As DataGridView = frmMatCadNotaVenda_ItemDet.GridImp
        Dim f As Integer

        vGrid.Rows.Clear()
        For f = 0 To UBound(mNotaItem_Exp) - 1
            If mNotaItem_Exp(f).vRow = vLin And Not mNotaItem_Exp(f).FlaDel Then
                vGrid.Rows.Add(mNotaItem_Exp(f).nDraw, mNotaItem_Exp(f).nRE, mNotaItem_Exp(f).chNFe, mNotaItem_Exp(f).qExport)
            End If
        Next
        vGrid.ReadOnly = Not mHabEdi
        vGrid.AllowUserToAddRows = mHabEdi
        vGrid.AllowUserToDeleteRows = mHabEdi
        frmMatCadNotaVenda_ItemDet.Text = "Item " & Trim(vLin + 1) & " - " & sprItens.Item(1, vLin).Value
        frmMatCadNotaVenda_ItemDet.ShowDialog()

        If Not mHabEdi Then Exit Sub
        vGrid.EndEdit()
        For f = 0 To UBound(mNotaItem_Exp) - 1
            If mNotaItem_Exp(f).vRow = vLin Then mNotaItem_Exp(f).FlaDel = True
        Next
        ' The spare last slot of mNotaItem_Exp takes each new line, as its readers expect.
        For Each vRow As DataGridViewRow In vGrid.Rows
            If Not vRow.IsNewRow AndAlso (vRow.Cells(0).Value & vRow.Cells(1).Value & vRow.Cells(2).Value & "") <> "" Then
                f = UBound(mNotaItem_Exp)
                mNotaItem_Exp(f).vRow = vLin
                mNotaItem_Exp(f).nDraw = vRow.Cells(0).Value & ""
                mNotaItem_Exp(f).nRE = vRow.Cells(1).Value & ""
                mNotaItem_Exp(f).chNFe = vRow.Cells(2).Value & ""
                mNotaItem_Exp(f).qExport = Val(vRow.Cells(3).Value & "")
                mNotaItem_Exp(f).FlaDel = False
                ReDim Preserve mNotaItem_Exp(f + 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adições: the import addition of the current item (number, sequence, manufacturer and DI
    ''' discount) on one row of frmMatCadNotaVenda_ItemDet, its columns named for them; typed
    ''' there while editing, read-only otherwise.
    ''' </summary>
    Private Sub CmdImpAdi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdImpAdi.Click
        Dim tLinha As Integer = ITE_Linha()
        If tLinha < 0 OrElse tLinha > UBound(mNotaItem) OrElse Not mFunItemValido(tLinha) Then Exit Sub
        Dim vDet As New frmMatCadNotaVenda_ItemDet
        Dim vGrid As DataGridView = vDet.GridImp

        vDet.TabPage1.Text = CmdImpAdi.Text
        vDet.Text = "Item " & Trim(tLinha + 1) & " - " & sprItens.Item(1, tLinha).Value
        vDet.Column1.HeaderText = "Adição" : vDet.Column1.MaxInputLength = 3
        vDet.Column2.HeaderText = "Sequência" : vDet.Column2.MaxInputLength = 3
        vDet.Column3.HeaderText = "Fabricante" : vDet.Column3.MaxInputLength = 60
        vDet.Column4.HeaderText = "Desconto"
        vGrid.Rows.Add(mNotaItem(tLinha).ImpNumAdi, mNotaItem(tLinha).ImpNumSeq, mNotaItem(tLinha).ImpCodFab, mNotaItem(tLinha).ImpDesDI)
        vGrid.ReadOnly = Not mHabEdi
        vGrid.AllowUserToAddRows = False
        vDet.ShowDialog()

        vGrid.EndEdit()
        If mHabEdi Then
            mNotaItem(tLinha).ImpNumAdi = Trim(vGrid(0, 0).Value & "")
            mNotaItem(tLinha).ImpNumSeq = Trim(vGrid(1, 0).Value & "")
            mNotaItem(tLinha).ImpCodFab = Trim(vGrid(2, 0).Value & "")
            mNotaItem(tLinha).ImpDesDI = mFunNum(vGrid(3, 0).Value)
        End If
        vDet.Dispose()
    End Sub

    ''' <summary>
    ''' Recalculates the taxes of every item from its value and its operation (msCodCFOP), then the
    ''' invoice totals (mSubRecalculoTotal). The invoice's freight, insurance, other charges and
    ''' discount are shared among the items in proportion to their values (the last item takes the
    ''' cents left over), as the NF-e requires per item. Values typed by hand (the Fla*Alt flags)
    ''' are kept. An invoice loaded as saved (mnFlaNaoCalcula), or a complementary or adjustment
    ''' invoice, keeps its item taxes and only sums them. vFlaTodos also rewrites each row's value
    ''' cells, after items were loaded or added.
    ''' </summary>
    Public Sub mSubRecalculo(ByVal vFlaTodos As Boolean)
        Dim i As Integer
        Dim vUlt As Integer = -1
        Dim vSoma As Decimal = 0
        Dim vIPI As Decimal = 0
        Dim vResto(3) As Decimal
        Dim vCabec() As Decimal = {txtVlrFrete.Value, txtVlrSeguro.Value, txtVlrOutros.Value, txtVlrDesc.Value}
        Dim vCalcula As Boolean = Not (mnFlaNaoCalcula Or mnNotFlaCpl Or mnNotFlaAju)

        mnVlrTotal = 0 : mnVlrTotalNFe = 0 : mnVlrProduto = 0 : mnVlrServico = 0 : mnVlrDescServ = 0
        mnVlrBaseICM = 0 : mnVlrICMS = 0 : mnVlrBaseICMSSub = 0 : mnVlrICMSSub = 0
        mnVlrICMSDeson = 0 : mnVlrIcmsCreSN = 0 : mnVlrII = 0 : mnVlrFCP = 0 : mnVlrFCPST = 0
        mnFCPUFDest = 0 : mnICMSUFDest = 0 : mnICMSUFRemet = 0
        mnTotTrib = 0 : mnTotTrib_EST = 0 : mnVlrFaturaItem = 0 : mnVlrIPIItem = 0

        ' Items that count: a code or a value; the empty entry row does not.
        For i = 0 To Math.Min(sprItens.Rows.Count - 1, UBound(mNotaItem))
            If mFunItemValido(i) Then
                vSoma = vSoma + mNotaItem(i).VlrTotal
                vUlt = i
            End If
        Next
        vCabec.CopyTo(vResto, 0)

        For i = 0 To vUlt
            If Not mFunItemValido(i) Then Continue For
            With mNotaItem(i)
                Dim vProd As Decimal = .VlrTotal
                Dim lInd As Integer = CFO_mFunSeek(CStr(mFunGetCST(.SitTrib)), .CodCfo)

                If vCalcula Then
                    ' Share of the header charges.
                    If i = vUlt Or vSoma = 0 Then
                        .VlrFrete = vResto(0) : .VlrSeguro = vResto(1) : .VlrOutro = vResto(2) : .VlrDesconto = vResto(3)
                    Else
                        .VlrFrete = Math.Round(vCabec(0) * vProd / vSoma, 2)
                        .VlrSeguro = Math.Round(vCabec(1) * vProd / vSoma, 2)
                        .VlrOutro = Math.Round(vCabec(2) * vProd / vSoma, 2)
                        .VlrDesconto = Math.Round(vCabec(3) * vProd / vSoma, 2)
                    End If
                    vResto(0) -= .VlrFrete : vResto(1) -= .VlrSeguro : vResto(2) -= .VlrOutro : vResto(3) -= .VlrDesconto

                    Dim vAcess As Decimal = .VlrFrete + .VlrSeguro + .VlrOutro - .VlrDesconto

                    If .FlaServ <> 0 Then
                        ' Services carry no ICMS or IPI.
                        .VlrIPI = 0 : .VlrFreteIPI = 0 : .VlrBase = 0 : .VlrICms = 0 : .VlrBaseSub = 0 : .VlrIcmsSub = 0
                        .vBCFCP = 0 : .vFCP = 0 : .vBCFCPST = 0 : .vFCPST = 0 : .vBCUFDest = 0 : .vFCPUFDest = 0 : .vICMSUFDest = 0 : .vICMSUFRemet = 0
                    Else
                        ' IPI, on the freight too when the operation says so.
                        Dim vRedICM As Decimal = 0
                        Dim vIPINaBase As Decimal = 0
                        .VlrFreteIPI = 0
                        If lInd >= 0 Then
                            vRedICM = msCodCFOP(lInd).RedICM
                            If msCodCFOP(lInd).FlaFreteIPI Then .VlrFreteIPI = .VlrFrete
                        End If
                        .VlrIPI = Math.Round((vProd + .VlrFreteIPI) * .AliIPI / 100, 2)

                        ' ICMS: value plus charges (and IPI for final consumers), less the base
                        ' reduction of the operation; deferral (CST 51) keeps part of it back.
                        If mFunTemIcms(i) Then
                            If mFunIncIPI(i) Then vIPINaBase = .VlrIPI
                            If .FlaBasAlt = 0 Then
                                .VlrBase = Math.Round((vProd + vAcess + vIPINaBase) * (1 - vRedICM / 100), 2)
                            End If
                            If .FlaICMSAlt = 0 Then
                                .vICMSOp = Math.Round(.VlrBase * .AliICMS / 100, 2)
                                .vICMSDif = Math.Round(.vICMSOp * .pDif / 100, 2)
                                .VlrICms = .vICMSOp - .vICMSDif
                            End If
                            .vBCFCP = 0
                            If .pFCP > 0 Then .vBCFCP = .VlrBase
                            .vFCP = Math.Round(.vBCFCP * .pFCP / 100, 2)
                        ElseIf .FlaBasAlt = 0 And .FlaICMSAlt = 0 Then
                            .VlrBase = 0 : .VlrICms = 0 : .vICMSOp = 0 : .vICMSDif = 0 : .vBCFCP = 0 : .vFCP = 0
                        End If

                        ' ICMS-ST: base with the margin (MVA) and the ST reduction, at the internal
                        ' rate of the destination, less the ICMS of the operation.
                        If mFunTemST(i) Then
                            .AliICMSST = .AliICMSEst
                            If .FlaBasSTAlt = 0 Then
                                Dim vMVA As Decimal = 0
                                If mFunTemMVA(i) And .VlrMVA > 0 Then vMVA = .VlrMVA
                                .VlrBaseSub = Math.Round((vProd + vAcess + .VlrIPI) * (1 + vMVA / 100) * (1 - msCodCFOP(lInd).RedICMST / 100), 2)
                            End If
                            If .FlaICMSSTAlt = 0 Then
                                .VlrIcmsSub = Math.Max(0, Math.Round(.VlrBaseSub * .AliICMSEst / 100, 2) - .VlrICms)
                            End If
                            .vBCFCPST = 0
                            If .pFCPST > 0 Then .vBCFCPST = .VlrBaseSub
                            .vFCPST = Math.Max(0, Math.Round(.vBCFCPST * .pFCPST / 100, 2) - .vFCP)
                        ElseIf .FlaBasSTAlt = 0 And .FlaICMSSTAlt = 0 Then
                            .VlrBaseSub = 0 : .VlrIcmsSub = 0 : .vBCFCPST = 0 : .vFCPST = 0
                        End If

                        ' ICMS of the destination state (final consumer in another state): the
                        ' difference between its internal rate and the interstate one, with its
                        ' poverty fund, all of it to the destination.
                        If mFunTemICMSUFDest(i) Then
                            .vBCUFDest = .VlrBase
                            If .VlrBase = 0 Then .vBCUFDest = vProd + vAcess + .VlrIPI
                            .pICMSUFDest = .AliICMSEst
                            .pICMSInter = .AliICMS
                            .pICMSInterPart = 100
                            .pFCPUFDest = .pFCP
                            .vBCFCPUFDest = .vBCUFDest
                            .vFCPUFDest = Math.Round(.vBCUFDest * .pFCPUFDest / 100, 2)
                            .vICMSUFDest = Math.Max(0, Math.Round(.vBCUFDest * (.pICMSUFDest - .pICMSInter) / 100, 2))
                            .vICMSUFRemet = 0
                            .vBCFCP = 0 : .vFCP = 0
                        Else
                            .vBCUFDest = 0 : .vFCPUFDest = 0 : .vICMSUFDest = 0 : .vICMSUFRemet = 0
                        End If
                    End If

                    ' Simples Nacional credit on the item value.
                    .VlrIcmsCreSN = 0
                    If mFunTemCreSN(i) Then .VlrIcmsCreSN = Math.Round(vProd * .AliICMSCreSN / 100, 2)

                    ' Approximate taxes (IBPT): national rate for origins 0, 3, 4, 5 and 8,
                    ' import rate for the others, plus the state rate.
                    If InStr("03458", Mid(.SitTrib & "0", 1, 1)) > 0 Then
                        .TotTrib = Math.Round(vProd * .IndIBPT_NAC / 100, 2)
                    Else
                        .TotTrib = Math.Round(vProd * .IndIBPT_IMP / 100, 2)
                    End If
                    .TotTrib_EST = Math.Round(vProd * .IndIBPT_EST / 100, 2)
                End If

                ' Totals.
                mnVlrTotal = mnVlrTotal + vProd
                If .FlaServ <> 0 Then
                    mnVlrServico = mnVlrServico + vProd
                    mnVlrDescServ = mnVlrDescServ + .VlrDesconto
                Else
                    mnVlrProduto = mnVlrProduto + vProd
                End If
                If Not (.FlaNaoTot <> 0 Or (lInd >= 0 AndAlso msCodCFOP(lInd).FlaNaoTot)) Then mnVlrTotalNFe = mnVlrTotalNFe + vProd
                If Not (lInd >= 0 AndAlso msCodCFOP(lInd).FlaNaoFat) Then mnVlrFaturaItem = mnVlrFaturaItem + vProd
                mnVlrBaseICM = mnVlrBaseICM + .VlrBase
                mnVlrICMS = mnVlrICMS + .VlrICms
                mnVlrBaseICMSSub = mnVlrBaseICMSSub + .VlrBaseSub
                mnVlrICMSSub = mnVlrICMSSub + .VlrIcmsSub
                mnVlrICMSDeson = mnVlrICMSDeson + .VlrICMSDeson
                mnVlrIcmsCreSN = mnVlrIcmsCreSN + .VlrIcmsCreSN
                mnVlrII = mnVlrII + .VlrII
                mnVlrFCP = mnVlrFCP + .vFCP
                mnVlrFCPST = mnVlrFCPST + .vFCPST
                mnFCPUFDest = mnFCPUFDest + .vFCPUFDest
                mnICMSUFDest = mnICMSUFDest + .vICMSUFDest
                mnICMSUFRemet = mnICMSUFRemet + .vICMSUFRemet
                mnTotTrib = mnTotTrib + .TotTrib
                mnTotTrib_EST = mnTotTrib_EST + .TotTrib_EST
                vIPI = vIPI + .VlrIPI
                mnVlrIPIItem = mnVlrIPIItem + .VlrIPI

                ' Computed cells of the row.
                sprItens.Item(mColBAS, i).Value = Format(.VlrBase, "0.00")
                sprItens.Item(mColVlrICMS, i).Value = Format(.VlrICms, "0.00")
                sprItens.Item(mColIDS, i).Value = Format(.VlrICMSDeson, "0.00")
                sprItens.Item(mColBasST, i).Value = Format(.VlrBaseSub, "0.00")
                sprItens.Item(mColICMST, i).Value = Format(.VlrIcmsSub, "0.00")
                If vFlaTodos Then
                    sprItens.Item(mColLiq, i).Value = Format(vProd, "0." & New String("0", Val(gParVenCasaDec)))
                    sprItens.Item(mColIPI, i).Value = Format(.AliIPI, "0.00")
                End If
            End With
        Next

        If vCalcula Then txtVlrIPI.Value = vIPI
        mSubRecalculoTotal()
    End Sub

    Private Function mFunItemValido(ByVal i As Integer) As Boolean
        Return Trim(mNotaItem(i).CodPrd) <> "" Or mNotaItem(i).VlrTotal <> 0
    End Function

#End Region

#Region " Fatura "

    ''' <summary>
    ''' Decides whether the invoice is billed (has instalments): not for adjustments and returns,
    ''' nor when every operation of its items is marked as not billed. The instalment panel is
    ''' opened or closed to match.
    ''' </summary>
    Private Function mFunVerificaCobr() As Boolean
        Dim vCobr As Boolean = Not (mnNotFlaAju Or mnNotFlaDev Or mnNotFlaAjuICMS)
        Dim i As Integer

        If vCobr And UBound(msCodCFOP) > 0 Then
            vCobr = False
            For i = 0 To UBound(msCodCFOP) - 1
                If Not msCodCFOP(i).FlaNaoFat Then vCobr = True
            Next
        End If

        pnlMeio_0.Enabled = vCobr
        txtQtdParc.Enabled = vCobr
        If Not vCobr Then pnlLinhaFat.Visible = False
        Return vCobr
    End Function

    ''' <summary>
    ''' Spreads the amount charged (billed value plus financial discount or addition) over the
    ''' instalments of sprFatura and shows it in txtVlrCobrado. Instalments already paid (column 8
    ''' = 1) keep their value; the others keep their proportions (equal parts when they have no
    ''' value yet), the first of them taking the cents left over. An instalment with no days gets
    ''' 30 days per place, its due date follows the billing date (exit date when set and
    ''' gParFatDtaEmi = 0, else issue date) and an empty type becomes the bank or wallet type.
    ''' </summary>
    Private Sub FAT_mSubAcertaValorSpread()
        Dim i As Integer
        Dim vTotal As Decimal = mnVlrFatura + txtVlrDesFin.Value
        Dim vPago As Decimal = 0
        Dim vSomaLivre As Decimal = 0
        Dim vLivres As Integer = 0
        Dim vDistribuido As Decimal = 0
        Dim vPrimeiro As Integer = -1
        Dim vDtaBase As Date

        If sprFatura.Rows.Count = 0 Then sprFatura.Rows.Add()
        txtVlrCobrado.Value = vTotal
        vDtaBase = IIf(gParFatDtaEmi = 0 And txtDtaSai.Checked, txtDtaSai.Value, txtDtaEnt.Value)

        For i = 0 To sprFatura.Rows.Count - 1
            If Val(sprFatura(8, i).Value & "") = 1 Then
                vPago = vPago + mFunNum(sprFatura(4, i).Value)
            Else
                vSomaLivre = vSomaLivre + mFunNum(sprFatura(4, i).Value)
                vLivres = vLivres + 1
            End If
        Next

        For i = 0 To sprFatura.Rows.Count - 1
            If Val(sprFatura(8, i).Value & "") <> 1 Then
                If Trim(sprFatura(0, i).Value & "") = "" Then sprFatura(0, i).Value = 30 * (i + 1)
                sprFatura(1, i).Value = Format(DateAdd("d", Val(sprFatura(0, i).Value & ""), vDtaBase), "dd/MM/yyyy")
                If Trim(sprFatura(3, i).Value & "") = "" Then sprFatura(3, i).Value = cboTipFat.Items(IIf(gParFatBanco <> 0, 2, 1)).ToString
                Dim vValor As Decimal
                If vSomaLivre > 0 Then
                    vValor = Math.Floor(mFunNum(sprFatura(4, i).Value) * (vTotal - vPago) / vSomaLivre * 100) / 100
                Else
                    vValor = Math.Floor((vTotal - vPago) * 100 / vLivres) / 100
                End If
                If vPrimeiro < 0 Then vPrimeiro = i
                sprFatura(4, i).Value = vValor
                vDistribuido = vDistribuido + vValor
            End If
        Next
        ' The cents the rounding left go to the first open instalment.
        If vPrimeiro >= 0 Then sprFatura(4, vPrimeiro).Value = mFunNum(sprFatura(4, vPrimeiro).Value) + (vTotal - vPago - vDistribuido)
        For i = 0 To sprFatura.Rows.Count - 1
            sprFatura(2, i).Value = Format(mFunNum(sprFatura(4, i).Value), "#,##0.00")
        Next

        txtTotalFat.Value = vTotal
        txtTotalFat.Tag = Str(vTotal)
    End Sub

    ''' <summary>
    ''' Moves the instalment line editor (pnlLinhaFat) over the current row of sprFatura and loads
    ''' its days, due date, value and type. Paid instalments are not edited, and the editor is
    ''' shown only while editing.
    ''' </summary>
    Private Sub FAT_SprMoveLinhaEditavelSpread()
        If sprFatura.Rows.Count = 0 OrElse sprFatura.CurrentCell Is Nothing Then
            pnlLinhaFat.Visible = False
            Exit Sub
        End If

        Dim vLin As Integer = sprFatura.CurrentCell.RowIndex
        pnlLinhaFat.Top = sprFatura.Top + sprFatura.ColumnHeadersHeight + (vLin - Math.Max(0, sprFatura.FirstDisplayedScrollingRowIndex)) * sprFatura.RowTemplate.Height

        mSubPoeNum(txtQtdDia, Val(sprFatura(0, vLin).Value & ""))
        If IsDate(sprFatura(1, vLin).Value) Then txtDtaChq.Value = CDate(sprFatura(1, vLin).Value)
        mSubPoeNum(txtVlrChq, mFunNum(sprFatura(4, vLin).Value))
        cboTipFat.SelectedIndex = Math.Max(0, cboTipFat.Items.IndexOf(sprFatura(3, vLin).Value & ""))

        pnlLinhaFat.Visible = mHabEdi And pnlMeio_0.Enabled And Val(sprFatura(8, vLin).Value & "") <> 1
        If pnlLinhaFat.Visible Then pnlLinhaFat.BringToFront()
    End Sub

#End Region

    ''' <summary>
    ''' A grid cell as a number: numbers as they are, text read with Val, empty as 0.
    ''' </summary>
    Private Function mFunNum(ByVal vValor As Object) As Decimal
        If vValor Is Nothing OrElse IsDBNull(vValor) Then Return 0
        If IsNumeric(vValor) And Not TypeOf vValor Is String Then Return CDec(vValor)
        Return CDec(Val(CStr(vValor)))
    End Function

#Region " Frete "

    ''' <summary>
    ''' Fills the freight modality combo with the NF-e codes (0 sender, 1 recipient, 2 third
    ''' party, 3 own vehicle of the sender, 4 own vehicle of the recipient, 9 no transport) and
    ''' selects the one of freight account vCta: 2 (recipient) gives 1, anything else 0.
    ''' </summary>
    Private Sub mSubPreencheFrete(ByVal vCta As String)
        Dim vLista As New ArrayList
        Dim vCodigos() As Integer = {0, 1, 2, 3, 4, 9}
        Dim vTextos() As String = {"CIF - Emitente", "FOB - Destinatário", "Frete por conta de Terceiros", "Próprio por conta do Remetente", "Próprio por conta do Destinatário", "Sem ocorrência de Transporte"}
        Dim i As Integer

        cboFreConta.DataSource = Nothing
        cboFreConta.Items.Clear()
        For i = 0 To vCodigos.Length - 1
            vLista.Add(New ListItem(vTextos(i), vCodigos(i)))
        Next
        cboFreConta.DataSource = vLista
        cboFreConta.DisplayMember = "Tipo"
        cboFreConta.ValueMember = "Codigo"
        cboFreConta.SelectedValue = IIf(Val(vCta) = 2, 1, 0)
    End Sub

#End Region

End Class
