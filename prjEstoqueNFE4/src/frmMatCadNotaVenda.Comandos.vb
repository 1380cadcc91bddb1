Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

#Region " Comandos "

    ''' <summary>
    ''' New invoice: a blank screen in edit mode with an entry row for the first item, in the
    ''' company's series (the save stores it with the invoice and in SysEmpresa again).
    ''' </summary>
    Private Sub cmdAdiciona_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdiciona.Click
        mSubLimpaTela()
        Dim cmd As New SqlCommand("SELECT CodSerie FROM SysEmpresa WHERE SeqReg = @SeqReg", gdbsys)
        cmd.Parameters.AddWithValue("@SeqReg", mnSeqEmp)
        ' Concatenating with "" turns a Nothing or DBNull result into an empty string, so a
        ' company row with no series, or no row at all, leaves the series blank instead of raising
        ' an error.
        txtCodSerie.Text = Trim(cmd.ExecuteScalar() & "")
        ' mAddRec = True marks the coming save as an insert of a new invoice rather than an update
        ' of mnSeqReg.
        mAddRec = True
        mSubHabilitaEdicao(True)
        ' The emission type is enabled here and when copying, but not in cmdAltera, so it can only
        ' be chosen on an invoice that has not been saved yet.
        cboTipoEmissao.Enabled = True
        ' The entry row is added after edit mode is on, so the line editor placed on it can be
        ' typed into at once.
        ITE_SprNovaLinha()
        txtCodCli.Focus()
    End Sub

    ''' <summary>
    ''' Edits the invoice shown, unless its period is closed, it is cancelled or the tax authority
    ''' has authorised it.
    ''' </summary>
    Private Sub cmdAltera_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAltera.Click
        ' mnSeqReg = 0 means no saved invoice is on screen, so there is nothing to edit.
        If mnSeqReg = 0 Then Exit Sub
        ' The checks run in this order, so a closed-period invoice reports the period even if it
        ' is also cancelled or transmitted. Status 99 and 10 are the values the message below
        ' treats as already transmitted.
        If mFlaFec Or mnFlaCtbFec Then
            MsgBox("Nota fiscal de período fechado, não pode ser alterada", MsgBoxStyle.Exclamation, gcsTitSistema)
        ElseIf mFlaCanc Then
            MsgBox("Nota fiscal cancelada, não pode ser alterada", MsgBoxStyle.Exclamation, gcsTitSistema)
        ElseIf mnStatusNFe = 99 Or mnStatusNFe = 10 Then
            MsgBox("NF-e já transmitida, não pode ser alterada", MsgBoxStyle.Exclamation, gcsTitSistema)
        Else
            ' mAddRec = False makes the save update the invoice identified by mnSeqReg instead of
            ' inserting a new one.
            mAddRec = False
            mSubHabilitaEdicao(True)
            ' A fresh entry row is appended so new items can be typed after the stored ones.
            ITE_SprNovaLinha()
        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode: a saved invoice is shown again as stored, a new one is cleared.
    ''' </summary>
    Private Sub cmdCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        ' The item line editor is hidden first so it does not stay over the grid while the screen
        ' is reloaded or cleared.
        pnlLinha.Visible = False
        mSubHabilitaEdicao(False)
        mAddRec = False
        ' A positive mnSeqReg means the invoice came from the database, so it is reloaded and any
        ' unsaved edits are dropped; otherwise the unsaved new invoice is simply cleared.
        If mnSeqReg > 0 Then
            mSubMostraTela(mnSeqReg)
        Else
            mSubLimpaTela()
        End If
        ' Edit mode is switched off again after the reload, so the screen ends read-only whatever
        ' state the load left the controls in.
        mSubHabilitaEdicao(False)
    End Sub

    Private Sub cmdSair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Procura: the list of invoices; a double click there shows one here.
    ''' </summary>
    Private Sub cmdConsulta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConsulta.Click
        ' Giving the list the same MDI parent opens it inside the main window beside this form.
        frmMATListaNotaVenda.MdiParent = Me.MdiParent
        frmMATListaNotaVenda.Show()
        frmMATListaNotaVenda.gSubMostraTela()
        frmMATListaNotaVenda.BringToFront()
    End Sub

    ''' <summary>
    ''' Copies the invoice shown into a new one: its data without number, NF-e data or keys, so
    ''' saving inserts a new invoice and leaves the source as it is.
    ''' </summary>
    Private Sub cmdAddCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddCopy.Click
        If mnSeqReg = 0 Then Exit Sub
        ' The source invoice is reloaded from the database, with the extra True argument, before
        ' its identifiers are removed below.
        mSubMostraTela(mnSeqReg, True)
        ' Zeroing mnSeqReg and mnCodDoc and blanking the number make the save treat the screen as
        ' a new invoice, so the source record is never updated.
        mnSeqReg = 0
        mnCodDoc = 0
        txtCodNot.Text = ""
        ' Showing NF-e data for 0 clears the source invoice's transmission data from the panel.
        mSubMostraDadosNFe(0)
        mAddRec = True
        mSubHabilitaEdicao(True)
        cboTipoEmissao.Enabled = True
        ITE_SprNovaLinha()
        ' The totals are recalculated for the copied items before the user starts editing.
        mSubRecalculo(False)
    End Sub

    ''' <summary>
    ''' Adds another sales order to the invoice made from an order (mnCodMovOrcArr) and loads them
    ''' all again.
    ''' </summary>
    Private Sub cmdAddPed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddPed.Click
        ' Only an invoice built from a sales order (mnCodMovOrc not 0) can take more orders.
        If mnCodMovOrc = 0 Then Exit Sub
        ' Val gives 0 for a cancelled box or text that does not start with a number, so those end
        ' the command below; "152" gives 152.
        Dim vCodPed As Integer = Val(InputBox("Código do pedido de venda", gcsTitSistema))
        If vCodPed = 0 Then Exit Sub
        ' The last element of mnCodMovOrcArr is used as the free slot: the new order fills it and
        ' the array grows by one, so it again ends with an empty slot. Example: {101, 0} with
        ' order 205 typed becomes {101, 205, 0}.
        mnCodMovOrcArr(UBound(mnCodMovOrcArr)) = vCodPed
        ReDim Preserve mnCodMovOrcArr(UBound(mnCodMovOrcArr) + 1)
        ' All orders in the array are loaded again, so the grid and totals are rebuilt from the
        ' orders rather than patched.
        mSubMostraTelaOrc(mnSeqEmpOrc, mnCodLojOrc, Trim(mnCodMovOrc))
    End Sub

    ''' <summary>
    ''' Removes the current item (not the entry row) with its components and export lines; the
    ''' save deletes it from the database.
    ''' </summary>
    Private Sub cmd_delete_item_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_delete_item.Click
        If sprItens.CurrentCell Is Nothing Then Exit Sub
        Dim vLin As Integer = sprItens.CurrentCell.RowIndex
        Dim i As Integer
        ' The last grid row is the entry row, which has no stored item and cannot be deleted.
        If vLin >= sprItens.Rows.Count - 1 Then Exit Sub

        ' The item's CodSeqInc is read before the array is shifted, because it is the key that
        ' links the item's components below.
        Dim vSeqInc As Integer = mNotaItem(vLin).CodSeqInc
        ' Later items move down one slot and the array shrinks by one, keeping mNotaItem aligned
        ' with the grid rows. Example: with UBound 5, deleting index 2 moves 3, 4 and 5 into 2, 3
        ' and 4, then ReDim makes UBound 4.
        For i = vLin To UBound(mNotaItem) - 1
            mNotaItem(i) = mNotaItem(i + 1)
        Next
        ReDim Preserve mNotaItem(UBound(mNotaItem) - 1)

        Dim vComp As New List(Of tyMatItemVda)
        ' The loop stops before the last element, which is treated as the trailing blank;
        ' components whose CodMovSeq equals the deleted item's CodSeqInc are left out, and a new
        ' blank is appended so the array still ends with one.
        For i = 0 To UBound(mNotaItemComp) - 1
            If mNotaItemComp(i).CodMovSeq <> vSeqInc Then vComp.Add(mNotaItemComp(i))
        Next
        vComp.Add(New tyMatItemVda)
        mNotaItemComp = vComp.ToArray()

        ' Export lines point at grid rows by vRow, so the deleted row's lines are only flagged
        ' FlaDel for the save to delete, and lines on later rows move up one to keep pointing at
        ' the same item. Example: deleting row 2 flags vRow 2 and turns vRow 5 into 4.
        For i = 0 To UBound(mNotaItem_Exp) - 1
            If mNotaItem_Exp(i).vRow = vLin Then
                mNotaItem_Exp(i).FlaDel = True
            ElseIf mNotaItem_Exp(i).vRow > vLin Then
                mNotaItem_Exp(i).vRow = mNotaItem_Exp(i).vRow - 1
            End If
        Next

        sprItens.Rows.RemoveAt(vLin)
        ' Row headers are renumbered from 1, since the removal leaves a gap in the numbers.
        For i = 0 To sprItens.Rows.Count - 1
            sprItens.Rows(i).HeaderCell.Value = Trim(i + 1)
        Next
        CFO_mFunApaga()
        ' The same index now holds the item that followed the deleted one; Math.Min keeps the
        ' selection inside the grid.
        sprItens.CurrentCell = sprItens.Item(0, Math.Min(vLin, sprItens.Rows.Count - 1))
        ITE_SprMoveLinhaEditavelSpread(False)
        ' The invoice totals are recalculated without the removed item.
        mSubRecalculo(True)
    End Sub

    Private Sub cmdRecalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRecalc.Click
        ' Items are redone only when there is at least one row besides the entry row.
        If sprItens.Rows.Count > 1 Then CFO_mFunRefazItens(1)
        mSubRecalculo(True)
    End Sub

    ''' <summary>
    ''' Opens the customer tabs for editing; the save then writes the customer too.
    ''' </summary>
    Private Sub cmdAltCad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAltCad.Click
        mSubHabilitaCadCliente(True)
        ' Tag 1 is the flag that tells the save to write the customer record as well.
        cmdAltCad.Tag = 1
    End Sub

    Private Sub cmdDetObs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetObs.Click, cmdFechaObsCom.Click
        ' One handler serves both buttons: the panel is visible only when the sender is the open
        ' button, and the close button hides it.
        pnlObsCom.Visible = sender Is cmdDetObs
        If pnlObsCom.Visible Then
            ' Top is clamped at 0 so a panel moved above the form is brought back into view.
            pnlObsCom.Top = Math.Max(0, pnlObsCom.Top)
            pnlObsCom.BringToFront()
            txtObsCom.Focus()
        End If
    End Sub

    Private Sub cmdClosePainel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCloseDadosAdic.Click, cmdCloseObsCorp.Click, cmdCloseFrete.Click
        ' Each close button sits directly on the panel it closes, so hiding the sender's parent
        ' closes that panel.
        sender.Parent.Visible = False
    End Sub

    ''' <summary>
    ''' The detail sheet of the items (tax calculation of ICMS and ICMS ST); cmdEditDet opens its
    ''' quantity, price and discount cells while editing.
    ''' </summary>
    Private Sub cmdFormICMS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFormICMS.Click, cmdFormICMSST.Click, cmdEditDet.Click
        Dim i As Integer, j As Integer
        ' The detail sheet is rebuilt from the item grid each time it opens, so it always shows
        ' the current items.
        sprDetalhe.Rows.Clear()
        For i = 0 To sprItens.Rows.Count - 1
            ' Rows that mFunItemValido rejects are not copied.
            If Not mFunItemValido(i) Then Continue For
            sprDetalhe.Rows.Add()
            ' Cells are copied by column index up to the smaller column count, so both grids must
            ' keep their shared columns in the same order.
            For j = 0 To Math.Min(sprDetalhe.Columns.Count, sprItens.Columns.Count) - 1
                sprDetalhe(j, sprDetalhe.Rows.Count - 1).Value = sprItens(j, i).Value
            Next
            ' The row's Tag keeps the index of its source row in sprItens, which
            ' sprDetalhe_CellEndEdit uses to write an edit back to the right item.
            sprDetalhe.Rows(sprDetalhe.Rows.Count - 1).Tag = i
        Next
        ' The sheet is editable only when opened by cmdEditDet while the invoice is in edit mode;
        ' the other two buttons always open it read-only.
        sprDetalhe.ReadOnly = Not (sender Is cmdEditDet And mHabEdi)
        mSubHabilitaDetalhe(True)
    End Sub

    Private Sub cmdFechaDet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFechaDet.Click
        mSubHabilitaDetalhe(False)
        ITE_SprMoveLinhaEditavelSpread(False)
    End Sub

    Private Sub sprDetalhe_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles sprDetalhe.CellEndEdit
        Dim vEditor As NumericUpDown = Nothing
        ' Only the quantity, price and discount columns map to an editor; an edit in any other
        ' column, or on a row without a source Tag, is ignored.
        If e.ColumnIndex = mColQtd Then vEditor = txtColQtd
        If e.ColumnIndex = mColVlr Then vEditor = txtColVlrUnitario
        If e.ColumnIndex = mColDsc Then vEditor = txtColPerDesc
        If vEditor Is Nothing Or sprDetalhe.Rows(e.RowIndex).Tag Is Nothing Then Exit Sub

        ' The item grid is moved to the source row and the line editor placed on it, so the shared
        ' write path in txtColNum_Grava acts on that item.
        sprItens.CurrentCell = sprItens.Item(0, sprDetalhe.Rows(e.RowIndex).Tag)
        ITE_SprMoveLinhaEditavelSpread(False)
        ' mValorOld is set to the editor's current value before the new value goes in, so
        ' txtColNum_Grava sees a change and does not exit early. A discount still applies only
        ' when txtColPerDesc.Tag is "Recalcula", as that method requires.
        mValorOld = vEditor.Value
        mSubPoeNum(vEditor, mFunNum(sprDetalhe(e.ColumnIndex, e.RowIndex).Value))
        txtColNum_Grava(vEditor)
        ' The net line value recalculated in the item grid is copied back so the sheet shows the
        ' new total.
        sprDetalhe(mColLiq, e.RowIndex).Value = sprItens(mColLiq, sprItens.CurrentCell.RowIndex).Value
    End Sub

    Private Sub cmdConsProd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConsProd.Click
        frmMATLista.MdiParent = Me.MdiParent
        frmMATLista.Show()
        frmMATLista.BringToFront()
    End Sub

    ''' <summary>
    ''' Stock of the current item (quantities and reservations).
    ''' </summary>
    Private Sub cmdEntEst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEntEst.Click, txtColCodigo.DoubleClick
        ' A current row beyond mNotaItem, such as an empty entry row, has no item to look up.
        If sprItens.CurrentCell Is Nothing OrElse sprItens.CurrentCell.RowIndex > UBound(mNotaItem) Then Exit Sub
        If Trim(mNotaItem(sprItens.CurrentCell.RowIndex).CodPrd) = "" Then Exit Sub
        MsgBox(gFunDetalheMaterialEst(mNotaItem(sprItens.CurrentCell.RowIndex).CodPrd), MsgBoxStyle.Information, gcsTitSistema)
    End Sub

    ''' <summary>
    ''' How the price of the current item was set (price table, limits, taxes).
    ''' </summary>
    Private Sub txtColVlrUnitario_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColVlrUnitario.DoubleClick
        Dim tLinha As Integer = ITE_Linha()
        ' Nothing is shown when there is no current row, the row is past the array, or no price
        ' explanation was stored for the item.
        If tLinha < 0 OrElse tLinha > UBound(mNotaItem) OrElse Trim(mNotaItem(tLinha).HelpNeg & "") = "" Then Exit Sub
        MsgBox(mNotaItem(tLinha).HelpNeg, MsgBoxStyle.Information, gcsTitSistema)
    End Sub

#End Region

#Region " Itens "

    ''' <summary>
    ''' Adds the empty entry row at the end of the items and puts the line editor on it.
    ''' </summary>
    Private Sub ITE_SprNovaLinha()
        ' The new row is the entry row, and its header gets its 1-based number.
        sprItens.Rows.Add()
        sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
        ' ReDim Preserve to Rows.Count gives the array one slot more than the grid has rows, so
        ' every row, the entry row included, has an item slot. Example: 3 rows give indices 0 to
        ' 3.
        ReDim Preserve mNotaItem(sprItens.Rows.Count)
        ITE_SprHabilitaLinha()
        sprItens.CurrentCell = sprItens.Item(0, sprItens.Rows.Count - 1)
        ITE_SprMoveLinhaEditavelSpread(False)
    End Sub

    ''' <summary>
    ''' Returns -1 when the grid is empty or has no current cell; callers treat -1 as "no item".
    ''' </summary>
    Private Function ITE_Linha() As Integer
        If sprItens.Rows.Count = 0 OrElse sprItens.CurrentCell Is Nothing Then Return -1
        Return sprItens.CurrentCell.RowIndex
    End Function

    ''' <summary>
    ''' Scrolls the grid so that the editor that gets focus is seen, and keeps its value.
    ''' </summary>
    Private Sub txtColEditor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColQtd.GotFocus, txtColVlrUnitario.GotFocus, txtColPerDesc.GotFocus, txtColPerICMS.GotFocus, txtColPerIPI.GotFocus, txtColBASIcms.GotFocus, txtColVlrICMS.GotFocus, txtColICMSOut.GotFocus, txtColICMSEst.GotFocus, txtColFCP.GotFocus, txtColCodigo.GotFocus, txtColDesc.GotFocus, txtColClasFis.GotFocus, txtColST.GotFocus, txtColUN.GotFocus, txtColCFO.GotFocus, txtColDescGen.GotFocus
        ' An editor inside the scrolling part whose right edge, plus an 8-pixel margin, passes the
        ' visible width makes the grid scroll horizontally so the column being edited is seen.
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width + 8 > pnlLinha.Width And sender.Parent Is pnlLinhaScroll Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        ' The value at focus time is kept in mValorOld; the Validating handlers compare against it
        ' to skip values that were not changed.
        If TypeOf sender Is NumericUpDown Then
            mValorOld = sender.Value
        Else
            mValorOld = sender.Text
        End If
        ' ActiveControl_name records the focused editor, so change handlers react only to the
        ' user's typing and not to values set by code while a row is loaded.
        ActiveControl_name = sender.Name
        ' The lookup's query and fields are set the first time the box gets focus and kept
        ' afterwards.
        If sender Is txtColDescGen And txtColDescGen.SQL = "" Then
            txtColDescGen.SQL = "SELECT CodPrd, Descricao FROM StCadPro ORDER BY Descricao"
            txtColDescGen.CampoCodigo = "CodPrd"
            txtColDescGen.CampoPesquisa = "Descricao"
        End If
    End Sub

    Private Sub txtColFla_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColFlaBasAlt.GotFocus, txtColFlaICMSAlt.GotFocus, txtColFlaBasSTAlt.GotFocus, txtColFlaAliICMSEstAlt.GotFocus, txtColFlaAliICMSOutAlt.GotFocus
        ' Recording the focused flag lets txtColFla_CheckedChanged tell a user click from a value
        ' set by code.
        ActiveControl_name = sender.Name
    End Sub

    ''' <summary>
    ''' A value typed by hand in base, ICMS or a rate is kept by the recalculation while its flag is
    ''' on (italic cell); clearing the flag lets the recalculation set it again.
    ''' </summary>
    Private Sub txtColFla_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColFlaBasAlt.CheckedChanged, txtColFlaICMSAlt.CheckedChanged, txtColFlaAliICMSEstAlt.CheckedChanged, txtColFlaAliICMSOutAlt.CheckedChanged
        If sprItens.Rows.Count = 0 Or sprItens.CurrentCell Is Nothing Then Exit Sub
        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
        Dim vEditor As NumericUpDown, vCol As Integer
        ' The checkbox state becomes 1 or 0, the form in which the item keeps its flags.
        Dim vFla As Integer = IIf(sender.Checked, 1, 0)

        If sender Is txtColFlaBasAlt Then
            vEditor = txtColBASIcms : vCol = mColBAS
        ElseIf sender Is txtColFlaICMSAlt Then
            vEditor = txtColVlrICMS : vCol = mColVlrICMS
        ElseIf sender Is txtColFlaAliICMSEstAlt Then
            vEditor = txtColICMSEst : vCol = mColIra
        Else
            ' The remaining sender is txtColFlaAliICMSOutAlt, whose value sits in grid column 16.
            vEditor = txtColICMSOut : vCol = 16
        End If
        ' The editor is writeable only while its flag is on and the invoice is in edit mode; this
        ' runs even when code sets the checkbox while loading a row.
        vEditor.ReadOnly = Not (sender.Checked And mHabEdi)

        ' The item and the cell style change only when the user clicked this checkbox and the row
        ' has an item slot.
        If ActiveControl_name = sender.Name And tLinha <= UBound(mNotaItem) Then
            If sender Is txtColFlaBasAlt Then mNotaItem(tLinha).FlaBasAlt = vFla
            If sender Is txtColFlaICMSAlt Then mNotaItem(tLinha).FlaICMSAlt = vFla
            If sender Is txtColFlaAliICMSEstAlt Then mNotaItem(tLinha).FlaAliICMSEstAlt = vFla
            If sender Is txtColFlaAliICMSOutAlt Then mNotaItem(tLinha).FlaAliICMSOutAlt = vFla
            ' An italic cell with the normal background marks a value typed by hand; clearing the
            ' flag shows the control colour and recalculates so the value is computed again.
            If vFla = 1 Then
                sprItens.Item(vCol, tLinha).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens.Item(vCol, tLinha).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens.Item(vCol, tLinha).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens.Item(vCol, tLinha).Style.BackColor = SystemColors.Control
                mSubRecalculo(False)
            End If
            ' The editor takes the cell's font, so it also shows italic while the value is kept by
            ' hand.
            vEditor.Font = sprItens.Item(vCol, tLinha).Style.Font
        End If
    End Sub

    Private Sub txtColNum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColQtd.Validating, txtColVlrUnitario.Validating, txtColPerDesc.Validating, txtColPerICMS.Validating, txtColPerIPI.Validating, txtColBASIcms.Validating, txtColVlrICMS.Validating, txtColICMSOut.Validating, txtColICMSEst.Validating, txtColFCP.Validating
        ' Leaving a number editor writes its value into the current item.
        txtColNum_Grava(sender)
    End Sub

    ''' <summary>
    ''' Writes a changed number editor into the current item (mNotaItem) and its cell, then
    ''' recalculates the item and the invoice. The price typed is the price the discount applies to.
    ''' </summary>
    Private Sub txtColNum_Grava(ByVal vEditor As NumericUpDown)
        Dim tLinha As Integer = ITE_Linha()
        If tLinha < 0 OrElse tLinha > UBound(mNotaItem) Then Exit Sub
        ' A discount is written only while txtColPerDesc.Tag is "Recalcula"; otherwise a discount
        ' change is ignored here.
        If vEditor Is txtColPerDesc And txtColPerDesc.Tag <> "Recalcula" Then Exit Sub
        ' IsNumeric guards the comparison, since mValorOld may still hold the text of a
        ' non-numeric editor; an unchanged number does nothing.
        If IsNumeric(mValorOld) AndAlso mValorOld = vEditor.Value Then Exit Sub

        With mNotaItem(tLinha)
            If vEditor Is txtColQtd Then
                .Qtde = txtColQtd.Value
                ' The cell shows as many decimals as gParQtdCasaDec: with 2 the format is "0.00",
                ' so 3 shows "3.00"; TrimEnd removes a point left over with no decimals.
                sprItens.Item(mColQtd, tLinha).Value = Format(txtColQtd.Value, "0." & New String("0", Val(gParQtdCasaDec))).TrimEnd(".")
            ElseIf vEditor Is txtColVlrUnitario Then
                ' The typed price is both the table price and the price without discount; the sale
                ' price is that price less the item's discount, rounded to gParMatCasaDecVend
                ' places. Example: 33.33 with 7.5% gives 33.33 × 92.5 / 100 = 30.83025, shown as
                ' 30.83 with 2 places.
                .VlrTabela = txtColVlrUnitario.Value
                .VlrSemDesc = txtColVlrUnitario.Value
                .VlrVenda = Math.Round(txtColVlrUnitario.Value * (100 - .PerDesc) / 100, gParMatCasaDecVend)
                sprItens.Item(mColVlr, tLinha).Value = Format(txtColVlrUnitario.Value, "0." & New String("0", Val(gParMatCasaDecVend)))
            ElseIf vEditor Is txtColPerDesc Then
                .PerDesc = txtColPerDesc.Value
                ' With a zero table price the sale price is left as it is, since there is no base
                ' for the discount.
                If .VlrTabela <> 0 Then .VlrVenda = Math.Round(.VlrTabela * (100 - .PerDesc) / 100, gParMatCasaDecVend)
                sprItens.Item(mColDsc, tLinha).Value = Format(.PerDesc, "0.00")
            ElseIf vEditor Is txtColPerICMS Then
                .AliICMS = txtColPerICMS.Value
                sprItens.Item(mColICM, tLinha).Value = Format(.AliICMS, "0.00")
            ElseIf vEditor Is txtColPerIPI Then
                .AliIPI = txtColPerIPI.Value
                sprItens.Item(mColIPI, tLinha).Value = Format(.AliIPI, "0.00")
            ElseIf vEditor Is txtColBASIcms Then
                .VlrBase = txtColBASIcms.Value
                sprItens.Item(mColBAS, tLinha).Value = Format(.VlrBase, "0.00")
            ElseIf vEditor Is txtColVlrICMS Then
                .VlrICms = txtColVlrICMS.Value
                sprItens.Item(mColVlrICMS, tLinha).Value = Format(.VlrICms, "0.00")
            ElseIf vEditor Is txtColICMSOut Then
                .AliICMSOut = txtColICMSOut.Value
                sprItens.Item(16, tLinha).Value = Format(.AliICMSOut, "0.00")
            ElseIf vEditor Is txtColICMSEst Then
                .AliICMSEst = txtColICMSEst.Value
                sprItens.Item(mColIra, tLinha).Value = Format(.AliICMSEst, "0.00")
            ElseIf vEditor Is txtColFCP Then
                .pFCP = txtColFCP.Value
                sprItens.Item(mColFCP, tLinha).Value = Format(.pFCP, "0.00")
            End If
        End With
        ' mValorOld is updated so a second Validating on the same value does nothing.
        mValorOld = vEditor.Value
        ' Only quantity, price and discount change the line total, so only they recalculate the
        ' item; every change recalculates the invoice.
        If vEditor Is txtColQtd Or vEditor Is txtColVlrUnitario Or vEditor Is txtColPerDesc Then mSubRecalculaItem()
        mSubRecalculo(False)
    End Sub

    ''' <summary>
    ''' Quantity and price as they are typed: the line total follows at once.
    ''' </summary>
    Private Sub txtColQtd_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColQtd.ValueChanged, txtColVlrUnitario.ValueChanged
        Dim tLinha As Integer = ITE_Linha()
        ' ValueChanged also fires when code fills the editor, so only the focused editor in edit
        ' mode and a row with an item slot are handled.
        If Not mHabEdi Or ActiveControl_name <> sender.Name Or tLinha < 0 OrElse tLinha > UBound(mNotaItem) Then Exit Sub
        If sender Is txtColQtd Then
            mNotaItem(tLinha).Qtde = txtColQtd.Value
        Else
            ' While typing, only the item is recalculated; the invoice totals follow when the
            ' editor is validated.
            mNotaItem(tLinha).VlrVenda = Math.Round(txtColVlrUnitario.Value * (100 - mNotaItem(tLinha).PerDesc) / 100, gParMatCasaDecVend)
        End If
        mSubRecalculaItem()
    End Sub

    Private Sub txtColEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColQtd.KeyDown, txtColVlrUnitario.KeyDown, txtColPerDesc.KeyDown, txtColPerICMS.KeyDown, txtColPerIPI.KeyDown, txtColBASIcms.KeyDown, txtColVlrICMS.KeyDown, txtColICMSOut.KeyDown, txtColICMSEst.KeyDown, txtColCodigo.KeyDown, txtColDesc.KeyDown, txtColClasFis.KeyDown, txtColST.KeyDown, txtColUN.KeyDown, txtColCFO.KeyDown, txtColDescGen.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub
        ' Up and Down first store the current editor's value, then move the editor to the
        ' neighbouring row.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            If TypeOf sender Is NumericUpDown Then
                txtColNum_Grava(sender)
            ElseIf sender Is txtColClasFis Or sender Is txtColST Or sender Is txtColUN Then
                txtColTexto_Validating(sender, New System.ComponentModel.CancelEventArgs)
            End If
            ' Handled follows ITE_SprMoveLinha's result, so when the row changes the key does not
            ' also step the NumericUpDown's value.
            e.Handled = ITE_SprMoveLinha(sender, e.KeyCode)
            ' mValorOld takes the value now in the editor, so the next validation compares against
            ' the row just reached.
            If TypeOf sender Is NumericUpDown Then mValorOld = sender.Value Else mValorOld = sender.Text
        End If
    End Sub

    ''' <summary>
    ''' A product code typed on a row (on the entry row it adds the item and a new entry row).
    ''' </summary>
    Private Sub txtColCodigo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColCodigo.Validating
        Dim vMsg As String = ""
        ' Tag "NaoProcura" turns the lookup off while code fills the box; an empty or unchanged
        ' code is not looked up.
        If Not mHabEdi Or txtColCodigo.Tag = "NaoProcura" Or Trim(txtColCodigo.Text) = "" Then Exit Sub
        If txtColCodigo.Text = mValorOld & "" Then Exit Sub
        ToolTip_alert.Hide(txtColCodigo)
        ' ITE_SprIncluiNovoItem returns a message in vMsg when it refuses the code, which is then
        ' shown beside the box.
        If ITE_SprIncluiNovoItem(txtColCodigo, vMsg) Then
            mValorOld = txtColCodigo.Text
        ElseIf vMsg <> "" Then
            mSubSetMessage(txtColCodigo, vMsg)
        End If
    End Sub

    ''' <summary>
    ''' Description of the item: kept for an item typed in (the "new material" code); a description
    ''' typed on an empty row looks the product up by it.
    ''' </summary>
    Private Sub txtColDesc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColDesc.TextChanged
        Dim tLinha As Integer = ITE_Linha()
        If txtColDesc.Tag = "NaoProcura" Or Not mHabEdi Or tLinha < 0 OrElse tLinha > UBound(mNotaItem) Then Exit Sub
        ' Only a row that already has a product keeps the typed description; on an empty row the
        ' text is kept for the lookup on Leave.
        If Trim(mNotaItem(tLinha).CodPrd) <> "" Then
            mNotaItem(tLinha).Descricao = txtColDesc.Text
            sprItens.Item(mColDes, tLinha).Value = txtColDesc.Text
        End If
    End Sub

    Private Sub txtColDesc_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColDesc.Leave
        Dim tLinha As Integer = ITE_Linha()
        If txtColDesc.Tag = "NaoProcura" Or Not mHabEdi Or tLinha < 0 OrElse tLinha > UBound(mNotaItem) Then Exit Sub
        ' The lookup runs only for an empty row with some description typed.
        If Trim(mNotaItem(tLinha).CodPrd) <> "" Or Trim(txtColDesc.Text) = "" Then Exit Sub

        Dim cn As New SqlConnection(gConnectSys)
        cn.Open()
        Dim cmd As New SqlCommand("SELECT CodPrd FROM StCadPro WHERE Descricao LIKE @Descricao ORDER BY Descricao", cn)
        ' The description is matched as a prefix, and ExecuteScalar returns the first code in
        ' description order. Example: "PAR" picks the alphabetically first product whose
        ' description starts with PAR.
        cmd.Parameters.AddWithValue("@Descricao", Trim(txtColDesc.Text) & "%")
        Dim vCodPrd As Object = cmd.ExecuteScalar()
        cn.Close()
        If vCodPrd Is Nothing OrElse IsDBNull(vCodPrd) Then
            mSubSetMessage(txtColDesc, "Produto não encontrado")
        Else
            txtColCodigo.Text = Trim(vCodPrd)
            ' mValorOld is cleared so the code validation does not see the new code as unchanged.
            mValorOld = ""
            txtColCodigo_Validating(txtColCodigo, New System.ComponentModel.CancelEventArgs)
        End If
    End Sub

    Private Sub txtColDescGen_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtColDescGen.Change
        ' Retorno is the product code picked in the lookup; cancel, no match or a blank code does
        ' nothing.
        If Cancel Or NoMatch Or Not mHabEdi Or Trim(Retorno & "") = "" Then Exit Sub
        txtColCodigo.Text = Trim(Retorno)
        mValorOld = ""
        txtColCodigo_Validating(txtColCodigo, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Classification, CST and unit typed on a row. A new CST takes the operation (CFOP) that goes
    ''' with it.
    ''' </summary>
    Private Sub txtColTexto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColClasFis.Validating, txtColST.Validating, txtColUN.Validating
        Dim tLinha As Integer = ITE_Linha()
        If Not mHabEdi Or tLinha < 0 OrElse tLinha > UBound(mNotaItem) Then Exit Sub
        ' An unchanged text, or a row that mFunItemValido rejects, is not stored.
        If sender.Text = mValorOld & "" Or Not mFunItemValido(tLinha) Then Exit Sub

        If sender Is txtColClasFis Then
            mNotaItem(tLinha).ClasFis = txtColClasFis.Text
            sprItens.Item(mColCLA, tLinha).Value = txtColClasFis.Text
        ElseIf sender Is txtColUN Then
            mNotaItem(tLinha).Un = txtColUN.Text
            sprItens.Item(mColUN, tLinha).Value = txtColUN.Text
        Else
            mNotaItem(tLinha).SitTrib = txtColST.Text
            sprItens.Item(mColST, tLinha).Value = txtColST.Text
            ' A new CST fills the item's CFOP again; it is shown in the cell and the editor, and
            ' the CFOP items are then redone from that row.
            CFO_mFunPreencheItem(tLinha)
            sprItens.Item(mColCFO, tLinha).Value = mNotaItem(tLinha).CodCfo
            txtColCFO.Text = mNotaItem(tLinha).CodCfo
            CFO_mFunApaga()
            CFO_mFunRefazItens(1, tLinha, mNotaItem(tLinha).CodCfo)
        End If
        mValorOld = sender.Text
        mSubRecalculo(False)
    End Sub

    Private Sub txtColMaiuscula_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtColUN.KeyPress, txtFreEndUf_0.KeyPress, txtFreEndUf_1.KeyPress, txtFreEndUf_2.KeyPress, txtFreEndUf_3.KeyPress, txtFreEndUf_4.KeyPress
        ' Letters are turned into capitals as they are typed.
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub txtColNumero_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtColClasFis.KeyPress, txtCodFre.KeyPress
        ' Only digits, control keys such as Backspace, and the point are accepted.
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = "."c) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Picks the CST (CSOSN for Simples Nacional) or the fiscal classification of the item from
    ''' a list.
    ''' </summary>
    Private Sub txtColBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColBtnCST.Click, txtColBtnClaFis.Click
        Dim tLinha As Integer = ITE_Linha()
        Dim vLista As New ArrayList
        Dim vCodigos As New List(Of String)
        If Not mHabEdi Or tLinha < 0 Then Exit Sub

        If sender Is txtColBtnCST Then
            ' The code list drops its first character with Mid and is split on points; the CSOSN
            ' list is used for Simples Nacional companies (mnFlaSN).
            For Each vCod As String In Split(Mid(IIf(mnFlaSN, vStrCSOSN, vStrCST), 2), ".")
                ' Each entry's value is its index in vCodigos, so the index picked in the dialog
                ' maps back to the code.
                vLista.Add(New ListItem(vCod, vCodigos.Count))
                vCodigos.Add(vCod)
            Next
        Else
            Dim cn As New SqlConnection(gConnectSys)
            cn.Open()
            Dim rs As SqlDataReader = New SqlCommand("SELECT CodClas FROM SysClasFiscal ORDER BY CodClas", cn).ExecuteReader()
            Do While rs.Read
                vLista.Add(New ListItem(Trim(rs("CodClas") & ""), vCodigos.Count))
                vCodigos.Add(Trim(rs("CodClas") & ""))
            Loop
            rs.Close()
            cn.Close()
        End If
        ' An empty list opens no dialog.
        If vLista.Count = 0 Then Exit Sub

        frmGenSelGen.Text = IIf(sender Is txtColBtnCST, "Selecione o CST", "Selecione a Classificação Fiscal")
        ' The combo's Tag is "NaoProcura" while the list is rebound and is cleared afterwards.
        frmGenSelGen.cboEmpresa.Tag = "NaoProcura"
        frmGenSelGen.cboEmpresa.DataSource = Nothing
        frmGenSelGen.cboEmpresa.Items.Clear()
        frmGenSelGen.cboEmpresa.DataSource = vLista
        frmGenSelGen.cboEmpresa.DisplayMember = "Tipo"
        frmGenSelGen.cboEmpresa.ValueMember = "Codigo"
        frmGenSelGen.cboEmpresa.Tag = ""
        frmGenSelGen.ShowDialog()
        If frmGenSelGen.mnCancel Then Exit Sub

        Dim vEditor As TextBox = IIf(sender Is txtColBtnCST, txtColST, txtColClasFis)
        ' mValorOld takes the text before the pick, so the forced validation below sees the
        ' change.
        mValorOld = vEditor.Text
        If sender Is txtColBtnCST Then
            ' The CST keeps the item's current first character, or "0" when the item has none, and
            ' appends the code picked. Example: SitTrib "260" with "00" picked gives "200".
            vEditor.Text = Mid(mNotaItem(tLinha).SitTrib & "0", 1, 1) & vCodigos(frmGenSelGen.mnCodEmp)
        Else
            vEditor.Text = vCodigos(frmGenSelGen.mnCodEmp)
        End If
        txtColTexto_Validating(vEditor, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' The operation (CFOP) of the item, picked from the list or typed; a code not in the table of
    ''' operations is refused and the item keeps its own.
    ''' </summary>
    Private Sub txtColCFO_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtColCFO.Change
        If Cancel Or Not mHabEdi Then Exit Sub
        ' A code typed with no match in the list is checked against the table the same way as when
        ' the box loses focus.
        If NoMatch Then
            txtColCFO_LostFocus(txtColCFO, EventArgs.Empty)
        Else
            mSubMudaCFOItem(Trim(Retorno & ""))
        End If
    End Sub

    Private Sub txtColCFO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColCFO.LostFocus
        Dim tLinha As Integer = ITE_Linha()
        If Not mHabEdi Or tLinha < 0 OrElse tLinha > UBound(mNotaItem) Then Exit Sub
        ' An unchanged code, or a row that mFunItemValido rejects, is not checked.
        If Trim(txtColCFO.Text) = Trim(mNotaItem(tLinha).CodCfo) Or Not mFunItemValido(tLinha) Then Exit Sub

        Dim cn As New SqlConnection(gConnectSys)
        cn.Open()
        Dim cmd As New SqlCommand("SELECT COUNT(*) FROM SysNatOperacao WHERE CodCfo = @CodCfo", cn)
        cmd.Parameters.AddWithValue("@CodCfo", Trim(txtColCFO.Text))
        Dim vQtd As Integer = cmd.ExecuteScalar()
        cn.Close()
        ' A code not found in SysNatOperacao is refused and the item's own code is put back in the
        ' box.
        If vQtd = 0 Then
            MsgBox("Codigo inválido")
            txtColCFO.Text = mNotaItem(tLinha).CodCfo
        Else
            mSubMudaCFOItem(Trim(txtColCFO.Text))
        End If
    End Sub

    Private Sub mSubMudaCFOItem(ByVal vCodCfo As String)
        Dim tLinha As Integer = ITE_Linha()
        Dim vMsg As String = ""
        ' A code equal to the item's current one changes nothing.
        If tLinha < 0 OrElse tLinha > UBound(mNotaItem) OrElse vCodCfo = Trim(mNotaItem(tLinha).CodCfo) Then Exit Sub
        ' CFO_mFunValida may refuse the code with or without a message; either way the item keeps
        ' its code.
        If Not CFO_mFunValida(vCodCfo, vMsg) Then
            If vMsg <> "" Then mSubSetMessage(txtColCFO, vMsg)
            txtColCFO.Text = mNotaItem(tLinha).CodCfo
            Exit Sub
        End If
        mNotaItem(tLinha).CodCfo = vCodCfo
        sprItens.Item(mColCFO, tLinha).Value = vCodCfo
        txtColCFO.Text = vCodCfo
        ' After the item takes the code, the CFOP data are sought for its CST and the items are
        ' redone from this row before the invoice is recalculated.
        CFO_mFunSeek(mFunGetCST(mNotaItem(tLinha).SitTrib), vCodCfo)
        CFO_mFunApaga()
        CFO_mFunRefazItens(1, tLinha, vCodCfo)
        mSubRecalculo(False)
    End Sub

    ''' <summary>
    ''' Tab order of the item editor past its last box: the next row, from the product code.
    ''' </summary>
    Private Sub txtColIniFat_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColIniFat.GotFocus, txtColFimFat.GotFocus, txtIni.GotFocus
        ' These boxes act as tab stops around the instalment editor; with no instalment row there
        ' is nothing to move to.
        If sprFatura.Rows.Count = 0 Or sprFatura.CurrentCell Is Nothing Then Exit Sub
        ' The stop before the editor moves back one row and the others move forward one row.
        Dim vLin As Integer = sprFatura.CurrentCell.RowIndex + IIf(sender Is txtColIniFat, -1, 1)
        If vLin >= 0 And vLin < sprFatura.Rows.Count Then
            sprFatura.CurrentCell = sprFatura.Item(0, vLin)
            FAT_SprMoveLinhaEditavelSpread()
            ' Going back lands on the last box of the previous row (type); going forward lands on
            ' the first box of the next row (days).
            If sender Is txtColIniFat Then cboTipFat.Focus() Else txtQtdDia.Focus()
        Else
            ' At the first or last row focus leaves the editor panel, forward or backward in tab
            ' order.
            pnlMeio_0.SelectNextControl(pnlLinhaFat, sender IsNot txtColIniFat, True, True, True)
        End If
    End Sub

#End Region

#Region " Totais e fatura "

    ''' <summary>
    ''' Freight, insurance, other charges and discount are shared over the items; the tax totals
    ''' typed on a complementary invoice only make the totals again.
    ''' </summary>
    Private Sub txtVlrCabec_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVlrFrete.Validating, txtVlrSeguro.Validating, txtVlrOutros.Validating, txtVlrDesc.Validating, txtVlrICMS.Validating, txtVlrICMSSub.Validating, txtVlrIPI.Validating
        ' Only a value the user typed in the focused box while editing is handled.
        If ActiveControl_name <> sender.Name Or Not mHabEdi Then Exit Sub
        ' A complementary or adjustment invoice only recalculates the totals; other invoices share
        ' the values over the items and recalculate everything.
        If mnNotFlaCpl Or mnNotFlaAju Then
            mSubRecalculoTotal()
        Else
            mSubRecalculo(False)
        End If
        ' The instalments are adjusted to the new total.
        FAT_mSubAcertaValorSpread()
    End Sub

    Private Sub cboDesFin_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDesFin.SelectedIndexChanged, cboDesFin.SelectionChangeCommitted
        If mHabEdi Then mSubRecalculoTotal()
    End Sub

    ''' <summary>
    ''' The number of instalments, or Fatura: that many rows, the amount billed spread over them,
    ''' on the Faturamento tab.
    ''' </summary>
    Private Sub txtQtdParc_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQtdParc.ValueChanged, cmdGerPag.Click
        ' Tag "NaoProcura" suppresses the rebuild; a count below 1 leaves the instalments as they
        ' are.
        If Not mHabEdi Or txtQtdParc.Tag = "NaoProcura" Or txtQtdParc.Value < 1 Then Exit Sub
        tabExtNFe.SelectedTab = tab_ext_pagto
        ' The instalment rows are rebuilt from nothing, so values typed on the old rows are lost.
        sprFatura.Rows.Clear()
        For i As Integer = 1 To txtQtdParc.Value
            sprFatura.Rows.Add("", "", "", "")
        Next
        ' Values and the editor are set only when mFunVerificaCobr accepts the invoice for
        ' billing.
        If mFunVerificaCobr() Then
            FAT_mSubAcertaValorSpread()
            sprFatura.CurrentCell = sprFatura.Item(0, 0)
            FAT_SprMoveLinhaEditavelSpread()
        End If
    End Sub

    Private Sub sprFatura_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles sprFatura.CellClick
        ' A click on the header row (index -1) is ignored.
        If e.RowIndex < 0 Then Exit Sub
        FAT_SprMoveLinhaEditavelSpread()
        If pnlLinhaFat.Visible Then
            ' Column 1 is the due date, 2 and 4 the value, 3 the type, and any other column the
            ' days.
            If e.ColumnIndex = 1 Then
                txtDtaChq.Focus()
            ElseIf e.ColumnIndex = 2 Or e.ColumnIndex = 4 Then
                txtVlrChq.Focus()
            ElseIf e.ColumnIndex = 3 Then
                cboTipFat.Focus()
            Else
                txtQtdDia.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Days, due date, value and type typed on the current instalment.
    ''' </summary>
    Private Sub txtFat_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtQtdDia.Validating, txtDtaChq.Validating, txtVlrChq.Validating
        If Not mHabEdi Or sprFatura.CurrentCell Is Nothing Then Exit Sub
        Dim vLin As Integer = sprFatura.CurrentCell.RowIndex
        ' The base date is the departure date when gParFatDtaEmi is 0 and a departure date is
        ' checked; otherwise it is the entry date.
        Dim vDtaBase As Date = IIf(gParFatDtaEmi = 0 And txtDtaSai.Checked, txtDtaSai.Value, txtDtaEnt.Value)

        If sender Is txtQtdDia Then
            ' Days set the due date: 30 days gives a due date 30 days after the base date.
            sprFatura(0, vLin).Value = txtQtdDia.Value
            sprFatura(1, vLin).Value = Format(DateAdd("d", txtQtdDia.Value, vDtaBase), "dd/MM/yyyy")
            txtDtaChq.Value = DateAdd("d", txtQtdDia.Value, vDtaBase)
        ElseIf sender Is txtDtaChq Then
            sprFatura(1, vLin).Value = Format(txtDtaChq.Value, "dd/MM/yyyy")
            ' A typed due date sets the days back, counting dates only; a date 45 days after the
            ' base sets the days to 45.
            sprFatura(0, vLin).Value = DateDiff("d", vDtaBase.Date, txtDtaChq.Value.Date)
            mSubPoeNum(txtQtdDia, Val(sprFatura(0, vLin).Value & ""))
        Else
            ' Column 4 keeps the raw value and column 2 its formatted text.
            sprFatura(4, vLin).Value = txtVlrChq.Value
            sprFatura(2, vLin).Value = Format(txtVlrChq.Value, "#,##0.00")
        End If
    End Sub

    Private Sub cboTipFat_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTipFat.SelectionChangeCommitted
        If Not mHabEdi Or sprFatura.CurrentCell Is Nothing Then Exit Sub
        sprFatura(3, sprFatura.CurrentCell.RowIndex).Value = cboTipFat.Text
    End Sub

    Private Sub txtFat_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtQtdDia.KeyDown, txtDtaChq.KeyDown, txtVlrChq.KeyDown
        ' Only Up and Down are handled here.
        If sprFatura.CurrentCell Is Nothing Or Not (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then Exit Sub
        Dim vLin As Integer = sprFatura.CurrentCell.RowIndex + IIf(e.KeyCode = Keys.Up, -1, 1)
        ' The current box is stored before the row changes, so the value typed is not lost.
        txtFat_Validating(sender, New System.ComponentModel.CancelEventArgs)
        If vLin >= 0 And vLin < sprFatura.Rows.Count Then
            sprFatura.CurrentCell = sprFatura.Item(0, vLin)
            FAT_SprMoveLinhaEditavelSpread()
        End If
        ' The key is always marked handled, so the arrows never step the date or number box
        ' itself; at the first or last row the editor stays where it is.
        e.Handled = True
    End Sub

#End Region

#Region " Transporte "

    Private Sub txtCodFre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodFre.GotFocus, txtFreNom.GotFocus
        mValorOld = sender.Text
        ActiveControl_name = sender.Name
    End Sub

    ''' <summary>
    ''' The carrier by its code: its data is filled in from SysFrete; a code not on file is saved
    ''' with the invoice (mFunGravaFrete) with what is typed.
    ''' </summary>
    Private Sub txtCodFre_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodFre.Validating
        ' An empty or unchanged code is not looked up; a code not found leaves the carrier fields
        ' as typed.
        If Trim(txtCodFre.Text) = "" Or txtCodFre.Text = mValorOld & "" Then Exit Sub
        Dim cn As New SqlConnection(gConnectSys)
        cn.Open()
        Dim cmd As New SqlCommand("SELECT * FROM SysFrete WHERE CodFre = @CodFre", cn)
        cmd.Parameters.AddWithValue("@CodFre", Trim(txtCodFre.Text))
        Dim rs As SqlDataReader = cmd.ExecuteReader()
        If rs.Read Then
            txtFreNom.Text = gFunMostra(rs, "FreNom", "")
            txtFreRazSoc.Text = gFunMostra(rs, "FreRazSoc", "")
            txtFreANTT.Text = gFunMostra(rs, "FreCodANTT", "")
            txtFreTel.Text = gFunMostra(rs, "FreTel", "")
            gSubSetValor_masked(txtFreCGCCPF, gFunMostra(rs, "FreCGCCPF", ""), True)
            txtFreEndNom.Text = gFunMostra(rs, "FreEndNom", "")
            txtFreEndMun.Text = gFunMostra(rs, "FreEndMun", "")
            txtFreEndUf_0.Text = gFunMostra(rs, "FreEndUf", "")
            txtFreIE.Text = gFunMostra(rs, "FreIE", "")
        End If
        rs.Close()
        cn.Close()
        ' mValorOld takes the code, so leaving the box again does not repeat the lookup.
        mValorOld = txtCodFre.Text
    End Sub

    Private Sub txtFreNom_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtFreNom.Change
        ' Retorno is the carrier code picked by name; it goes through the same validation as a
        ' typed code.
        If Cancel Or NoMatch Or Trim(Retorno & "") = "" Then Exit Sub
        txtCodFre.Text = Trim(Retorno)
        mValorOld = ""
        txtCodFre_Validating(txtCodFre, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Tabbing past the carrier code opens the carrier's details; past them they close again.
    ''' </summary>
    Private Sub txttra_Fim_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txttra_Fim.GotFocus, txttra2_Fim.GotFocus
        ' The box after the carrier code opens the details panel and moves into it; the box after
        ' the details closes the panel and goes on to the insurance value.
        If sender Is txttra_Fim Then
            pnlTransporte_0.Visible = True
            pnlTransporte_0.BringToFront()
            txtFreNom.Focus()
        Else
            pnlTransporte_0.Visible = False
            txtVlrSeguro.Focus()
        End If
    End Sub

    Private Sub txtFreEndUf_0_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFreEndUf_0.Leave
        ' The UF is stored in capitals with no spaces.
        txtFreEndUf_0.Text = UCase(Trim(txtFreEndUf_0.Text))
    End Sub

#End Region

#Region " Cliente "

    Private Sub txtCliente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomCli.GotFocus, txtEndNom.GotFocus, txtEndNom_cob.GotFocus, txtEndNom_ent.GotFocus, txtEndBai.GotFocus, txtEndBai_cob.GotFocus, txtEndBai_ent.GotFocus, txtEndCid.GotFocus, txtEndCid_cob.GotFocus, txtEndCid_ent.GotFocus, txtEndUF.GotFocus, txtEndUF_cob.GotFocus, txtEndUF_ent.GotFocus
        ' The text at focus time and the focused control are kept to detect a change when the box
        ' is left.
        mValorOld = sender.Text
        ActiveControl_name = sender.Name
    End Sub

    ''' <summary>
    ''' A customer picked by name is shown as one picked by code; a name not on file is the name of
    ''' a new customer.
    ''' </summary>
    Private Sub txtNomCli_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtNomCli.Change
        ' Retorno is the customer code; a cancel, no match, code 0 or the customer already shown
        ' changes nothing.
        If Cancel Or NoMatch Or Not mHabEdi Or Val(Retorno & "") = 0 Then Exit Sub
        ' The UF is read before loading the customer, so the CFOP items are redone only when the
        ' new customer's UF differs.
        Dim vUF As String = txtEndUF.Text
        If Val(Retorno) <> mnCodCli Then
            mnCodCli = Val(Retorno)
            mSubMostraTelaCliente(mnCodCli, mnSeqAtv, False, False)
            If vUF <> txtEndUF.Text Then CFO_mFunRefazItens(1)
        End If
    End Sub

    Private Sub txtNomCli_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomCli.LostFocus
        ' A new customer (code 0 or less) with no corporate name takes the name typed.
        If mHabEdi And mnCodCli <= 0 And Trim(txtRazSoc.Text) = "" Then txtRazSoc.Text = txtNomCli.Text
    End Sub

    ''' <summary>
    ''' A change on the customer tabs is saved with the invoice (cmdAltCad.Tag 1).
    ''' </summary>
    Private Sub txtCliente_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRazSoc.Leave, txtRazSoc_cob.Leave, txtRazSoc_ent.Leave, txtEndLog.Leave, txtEndLog_cob.Leave, txtEndLog_ent.Leave, txtEndNum.Leave, txtEndNum_cob.Leave, txtEndNum_ent.Leave, txtNumTel.Leave, txtNumFax.Leave, txtNumFax_cob.Leave, txtNumFax_ent.Leave, txtDDD.Leave, txtEMail.Leave, txtEMail_cob.Leave, txtEMail_ent.Leave, txtCodReg.Leave, txtCodReg_cob.Leave, txtCodReg_ent.Leave, txtCodPai.Leave, txtObs.Leave, txtObsCom.Leave, txtCodCgcCpf.Leave, txtCodCgcCpf_cob.Leave, txtCodCgcCpf_ent.Leave, txtEndUF.Leave
        ' Any changed text in edit mode flags the customer to be saved with the invoice.
        If mHabEdi And sender.Text <> mValorOld & "" Then cmdAltCad.Tag = 1
        ' A changed UF switches the country fields on for "EX", then, while editing, checks the
        ' state registration, redoes the CFOP items and recalculates.
        If sender Is txtEndUF And sender.Text <> mValorOld & "" Then
            mSubHabilitaPais(UCase(txtEndUF.Text) = "EX")
            If mHabEdi Then
                mFunVerificaIE()
                CFO_mFunRefazItens(1)
                mSubRecalculo(False)
            End If
        End If
    End Sub

    Private Sub txtEndCombo_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtEndNom.Change, txtEndNom_cob.Change, txtEndNom_ent.Change, txtEndBai.Change, txtEndBai_cob.Change, txtEndBai_ent.Change, txtEndCid.Change, txtEndCid_cob.Change, txtEndCid_ent.Change, txtEndPai.Change
        ' A pick in any address combo flags the customer as changed; a country pick also fills in
        ' the country code.
        If Cancel Or Not mHabEdi Then Exit Sub
        cmdAltCad.Tag = 1
        If sender Is txtEndPai And Not NoMatch Then txtCodPai.Text = Trim(Retorno & "")
    End Sub

    Private Sub txtNomVend_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtNomVend.Change
        If Cancel Or NoMatch Then Exit Sub
        ' The seller picked by name fills in the code and runs the same handling as leaving the
        ' code box.
        txtCodVend.Text = Trim(Retorno & "")
        txtCodVend_Leave(txtCodVend, EventArgs.Empty)
    End Sub

    Private Sub txtCGCCPF_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodCgcCpf.TextChanged, txtCodCgcCpf_cob.TextChanged, txtCodCgcCpf_ent.TextChanged, txtFreCGCCPF.TextChanged, txtCNPJ_interm.TextChanged
        ' The document is formatted as typed only in the focused box, not when code fills it.
        If ActiveControl_name = sender.Name Then gSubFormataCGCCPFDinamicoGen(sender)
    End Sub

    ''' <summary>
    ''' A CPF (11 digits) or CNPJ typed must be valid; the document decides the mode of sale.
    ''' </summary>
    Private Sub txtCGCCPF_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodCgcCpf.Validating, txtCodCgcCpf_cob.Validating, txtCodCgcCpf_ent.Validating, txtCNPJ_interm.Validating
        ' The document is read without its mask; an empty or unchanged one, or a screen not in
        ' edit mode, is not checked.
        Dim vDoc As String = Trim(gFunGetValor_masked(sender))
        If vDoc = "" Or vDoc = mValorOld & "" Or Not mHabEdi Then Exit Sub
        ' Up to 11 digits is checked as a CPF; longer documents, and any document in the
        ' intermediary box, are checked as a CNPJ.
        If Len(vDoc) <= 11 And sender IsNot txtCNPJ_interm Then
            If Not gFunCheckCPF(vDoc, 0) Then mSubSetMessage(sender, "CPF inválido!") : Exit Sub
        ElseIf Not gFunCheckCGCext(vDoc, 0) Then
            mSubSetMessage(sender, "CGC inválido!") : Exit Sub
        End If
        ToolTip_alert.Hide(sender)
        ' Only the customer's main document decides the mode of sale.
        If sender Is txtCodCgcCpf Then mSubVerificaModoVenda()
    End Sub

    ''' <summary>
    ''' With the CEP database the address of a CEP typed is filled in on the tab.
    ''' </summary>
    Private Sub txtEndCEP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEndCEP.Validating, txtEndCEP_cob.Validating, txtEndCEP_ent.Validating
        Dim vCep As String = Trim(gFunGetValor_masked(sender))
        If vCep = mValorOld & "" Then Exit Sub
        ' A changed CEP flags the customer as changed even when the address is not looked up.
        If mHabEdi Then cmdAltCad.Tag = 1
        ' The lookup needs the CEP database (gFlaCep) and exactly 8 digits.
        If Not gFlaCep Or Len(vCep) <> 8 Then Exit Sub

        ' The suffix of the box name picks the matching fields on the same tab: "txtEndCEP_cob"
        ' gives "_cob", so the search fills "txtEndUF_cob" and the others.
        Dim vSufixo As String = Mid(sender.Name, Len("txtEndCEP") + 1)
        Dim vTab As Control = sender.Parent
        Dim cmd As New SqlCommand("SELECT CEP_LOG.UF_LOG, CEP_LOC.NOME_LOCAL, CEP_BAI.EXTENSO_BAI, CEP_TIT.ABREV_TIPO, CEP_LOG.NOME_LOG FROM CEP_LOG " &
                                  "LEFT JOIN CEP_TIT ON CEP_TIT.CHAVE_TIPO = CEP_LOG.CHVTIPO_LOG " &
                                  "LEFT JOIN CEP_BAI ON CEP_BAI.UF_BAI = CEP_LOG.UF_LOG AND CEP_BAI.CHVLOC_BAI = CEP_LOG.CHVLOCAL_LOG AND CEP_BAI.CHAVE_BAI = CEP_LOG.CHVBAI1_LOG " &
                                  "LEFT JOIN CEP_LOC ON CEP_LOC.UF_LOCAL = CEP_LOG.UF_LOG AND CEP_LOC.CHAVE_LOCAL = CEP_LOG.CHVLOCAL_LOG " &
                                  "WHERE CEP_LOG.CEP8_LOG = @Cep", gDBCep)
        cmd.Parameters.AddWithValue("@Cep", vCep)
        Dim rs As SqlDataReader = cmd.ExecuteReader()
        If rs.Read Then
            vTab.Controls("txtEndUF" & vSufixo).Text = gFunMostra(rs, "UF_LOG", "")
            vTab.Controls("txtEndCid" & vSufixo).Text = gFunMostra(rs, "NOME_LOCAL", "")
            vTab.Controls("txtEndBai" & vSufixo).Text = gFunMostra(rs, "EXTENSO_BAI", "")
            vTab.Controls("txtEndLog" & vSufixo).Text = gFunMostra(rs, "ABREV_TIPO", "")
            vTab.Controls("txtEndNom" & vSufixo).Text = gFunMostra(rs, "NOME_LOG", "")
        End If
        rs.Close()
    End Sub

#End Region

#Region " Painéis "

    Private Sub pnlTitulo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTitItens.Paint, pnlCodNota.Paint, pnlEmpNome.Paint, pnlHeaderMain.Paint, pnlComando.Paint, pnlCFOP.Paint, pnlCFOP_txt.Paint, pnlNFe.Paint
        mSubPintaTitulo(sender, e)
    End Sub

    Private Sub pnlCampos_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Tab_end_fat.Paint, Tab_end_ent.Paint, Tab_end_cob.Paint, Tab_end_out.Paint, pnlImposto.Paint, pnlTransporte_0.Paint, pnlTransporte_1.Paint, pnt_total01.Paint, pnt_total02.Paint, pnt_total03.Paint, pnt_total04.Paint, pnt_total05.Paint, pnt_total06.Paint, pnt_total07.Paint, pnt_total08.Paint, pnt_total09.Paint, pnt_total10.Paint, pnt_total11.Paint, pnt_total12.Paint
        mSubPintaCampos(sender, e)
    End Sub

    ''' <summary>
    ''' Title and command bars: a light horizontal gradient, as the customer screen's titles.
    ''' </summary>
    Friend Shared Sub mSubPintaTitulo(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim pnl As Control = sender
        ' LinearGradientBrush cannot be built on an empty rectangle, so a panel with no width or
        ' height is not painted.
        If pnl.Width = 0 Or pnl.Height = 0 Then Exit Sub
        Dim rec As New Rectangle(0, 0, pnl.Width, pnl.Height)
        ' The gradient runs from the top, in a very light shade of the panel colour, down to the
        ' panel colour itself.
        Using fill As Brush = New LinearGradientBrush(rec, ControlPaint.LightLight(pnl.BackColor), pnl.BackColor, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(fill, rec)
        End Using
    End Sub

    ''' <summary>
    ''' Panels and tabs of input fields: a border around each field, as the customer screen's.
    ''' </summary>
    Friend Shared Sub mSubPintaCampos(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The pen is disposed by Using after each paint.
        Using myPen As New Pen(Color.FromArgb(220, 223, 164), 2)
            For Each obj As Control In sender.Controls
                ' Only visible input controls get a border, drawn at the control's bounds on the
                ' parent's surface.
                If obj.Visible And (TypeOf obj Is TextBoxBase Or TypeOf obj Is ixdeZa.LansavanCombo30 Or TypeOf obj Is ComboBox Or TypeOf obj Is NumericUpDown) Then
                    e.Graphics.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))
                End If
            Next
        End Using
    End Sub

#End Region

End Class
