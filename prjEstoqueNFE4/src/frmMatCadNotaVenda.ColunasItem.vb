' Edits the tax and order fields of the current row of the item grid sprItens through editor
' controls laid over that row, plus two boundary controls that move editing to the previous or
' next row. For each numeric editor, GotFocus scrolls the grid so the editor is visible and stores
' the starting value in mValorOld. Validating, or an Up/Down key, calls the commit routine, which
' compares against mValorOld and, on a change, writes the value to the grid cell and to mNotaItem
' at the same row index before calling mSubRecalculo(False). The check boxes set their editor's
' ReadOnly and, only when ActiveControl_name names them, store the override flag in mNotaItem and
' mark the cell. mNotaItem is indexed by grid row, so the two must stay aligned.
Imports System.Windows.Forms.DataGridView.HitTestInfo
Imports System.Windows.Forms

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    '*******************************************************************************************
    'CADASTRO NOTA CÓDIGOS VARIAVEIS ATUALIZADO
    '*******************************************************************************************

    Private Sub txtColFlaBasSTAlt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtColFlaBasSTAlt.CheckedChanged
        ' With no rows, CurrentCell has no row and RowIndex could not be read, so the handler
        ' exits first.
        If sprItens.Rows.Count = 0 Then Exit Sub
        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex

        ' The ST base editor is writable only when the override box is checked and mHabEdi is
        ' True; unchecking locks it whatever mHabEdi holds.
        If txtColFlaBasSTAlt.Checked = True Then
            If mHabEdi = True Then
                txtColBaseST.ReadOnly = False
            End If
        Else
            txtColBaseST.ReadOnly = True
        End If

        ' Flag and cell style change only while ActiveControl_name names this box; any other
        ' Checked change only toggles ReadOnly above.
        If ActiveControl_name = "txtColFlaBasSTAlt" Then
            If txtColFlaBasSTAlt.Checked = True Then
                mNotaItem(tLinha).FlaBasSTAlt = 1
                ' An overridden cell is shown in italic Arial 8.25 on the grid's default back
                ' color; clearing the flag restores the default font on SystemColors.Control.
                sprItens.Item(mColBasST, tLinha).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens.Item(mColBasST, tLinha).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                mNotaItem(tLinha).FlaBasSTAlt = 0
                sprItens.Item(mColBasST, tLinha).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens.Item(mColBasST, tLinha).Style.BackColor = SystemColors.Control
            End If
            ' The editor takes the cell's font, so the italic override mark also shows inside the
            ' overlay.
            txtColBaseST.Font = sprItens.Item(mColBasST, tLinha).Style.Font
        End If
    End Sub

    Private Sub txtColBaseST_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColBaseST.GotFocus
        ' Scrolls when the editor's right edge plus an 8-pixel margin passes the visible width.
        ' Example: pnlLinhaFixo.Left 10, pnlLinhaScroll.Left 0, Left 700, Width 80 and
        ' pnlLinha.Width 600 give 798 > 600, so the offset becomes 10 + 700 + 80 - 600 = 190.
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width + 8 > pnlLinha.Width Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        ' Snapshot read by txtColBaseST_LostFocus to decide whether anything changed.
        mValorOld = txtColBaseST.Value
    End Sub

    Private Sub txtColBaseST_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColBaseST.Validating
        ' The commit routine is Public and is also called from KeyDown, so the commit step is the
        ' same on both paths.
        Call txtColBaseST_LostFocus()
    End Sub

    Public Sub txtColBaseST_LostFocus()
        If sprItens.Rows.Count = 0 Then Exit Sub
        ' Appending "" and applying Val turns an empty or unset mValorOld into 0. An unchanged
        ' value therefore writes nothing and skips the recalculation.
        If Val(mValorOld & "") <> txtColBaseST.Value Then
            Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
            ' The grid cell gets the value as text with two decimals, while mNotaItem keeps the
            ' number itself, which mSubRecalculo then uses.
            sprItens.Item(mColBasST, tLinha).Value = Format(txtColBaseST.Value, "0.00")
            mNotaItem(tLinha).VlrBaseSub = txtColBaseST.Value
            Call mSubRecalculo(False)
        End If
    End Sub

    Private Sub txtColBaseST_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColBaseST.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub

        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
        ' The commit must run before ITE_SprMoveLinha, because it writes to CurrentCell's row.
        ' After the move, the edit would land on the new row. The handler takes e.Handled from the
        ' move's result, and the full-text selection lets typing replace the value.
        If e.KeyCode = Keys.Up Then
            Call txtColBaseST_LostFocus()
            e.Handled = ITE_SprMoveLinha(txtColBaseST, e.KeyCode)
            txtColBaseST.Select(0, txtColBaseST.Text.Length)
        ElseIf e.KeyCode = Keys.Down Then
            Call txtColBaseST_LostFocus()
            e.Handled = ITE_SprMoveLinha(txtColBaseST, e.KeyCode)
            txtColBaseST.Select(0, txtColBaseST.Text.Length)
        End If
    End Sub

    Private Sub txtColFlaICMSSTAlt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColFlaICMSSTAlt.GotFocus
        ' Records the name that opens the gate in txtColFlaICMSSTAlt_CheckedChanged.
        ActiveControl_name = "txtColFlaICMSSTAlt"
    End Sub

    Private Sub txtColFlaICMSSTAlt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtColFlaICMSSTAlt.CheckedChanged
        If sprItens.Rows.Count = 0 Then Exit Sub
        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex

        ' Same rule as the ST base box: the ICMS ST value editor is writable only when checked and
        ' mHabEdi is True.
        If txtColFlaICMSSTAlt.Checked = True Then
            If mHabEdi = True Then
                txtColVlrST.ReadOnly = False
            End If
        Else
            txtColVlrST.ReadOnly = True
        End If

        If ActiveControl_name = "txtColFlaICMSSTAlt" Then
            If txtColFlaICMSSTAlt.Checked = True Then
                mNotaItem(tLinha).FlaICMSSTAlt = 1
                ' Italic text on the default back color marks the ICMS ST cell as manually
                ' overridden.
                sprItens.Item(mColICMST, tLinha).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens.Item(mColICMST, tLinha).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                mNotaItem(tLinha).FlaICMSSTAlt = 0
                sprItens.Item(mColICMST, tLinha).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens.Item(mColICMST, tLinha).Style.BackColor = SystemColors.Control
            End If
            txtColVlrST.Font = sprItens.Item(mColICMST, tLinha).Style.Font
        End If
    End Sub

    Private Sub txtColVlrST_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColVlrST.GotFocus
        ' Same scroll rule as txtColBaseST_GotFocus, with the 8-pixel margin.
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width + 8 > pnlLinha.Width Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        mValorOld = txtColVlrST.Value
    End Sub

    Private Sub txtColVlrST_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColVlrST.Validating
        Call txtColVlrST_LostFocus()
    End Sub

    Public Sub txtColVlrST_LostFocus()
        If sprItens.Rows.Count = 0 Then Exit Sub
        ' A change goes to mColICMST and mNotaItem.VlrIcmsSub of the current row, followed by a
        ' recalculation.
        If Val(mValorOld & "") <> txtColVlrST.Value Then
            Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
            sprItens.Item(mColICMST, tLinha).Value = Format(txtColVlrST.Value, "0.00")
            mNotaItem(tLinha).VlrIcmsSub = txtColVlrST.Value
            Call mSubRecalculo(False)
        End If
    End Sub

    Private Sub txtColVlrST_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColVlrST.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub

        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
        ' Commits to the current row first, then moves, as in the ST base editor.
        If e.KeyCode = Keys.Up Then
            Call txtColVlrST_LostFocus()
            e.Handled = ITE_SprMoveLinha(txtColVlrST, e.KeyCode)
            txtColVlrST.Select(0, txtColVlrST.Text.Length)
        ElseIf e.KeyCode = Keys.Down Then
            Call txtColVlrST_LostFocus()
            e.Handled = ITE_SprMoveLinha(txtColVlrST, e.KeyCode)
            txtColVlrST.Select(0, txtColVlrST.Text.Length)
        End If
    End Sub

    Private Sub txtColICMSDeson_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColICMSDeson.GotFocus
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width + 8 > pnlLinha.Width Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        mValorOld = txtColICMSDeson.Value
    End Sub

    Private Sub txtColICMSDeson_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColICMSDeson.Validating
        Call txtColICMSDeson_LostFocus()
    End Sub
    Public Sub txtColICMSDeson_LostFocus()
        If sprItens.Rows.Count = 0 Then Exit Sub

        ' A changed value is stored in mColIDS and in VlrICMSDeson, then the totals are
        ' recalculated.
        If Val(mValorOld & "") <> txtColICMSDeson.Value Then
            Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
            sprItens.Item(mColIDS, tLinha).Value = Format(txtColICMSDeson.Value, "0.00")
            mNotaItem(tLinha).VlrICMSDeson = txtColICMSDeson.Value
            Call mSubRecalculo(False)
        End If
    End Sub

    Private Sub txtColICMSDeson_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColICMSDeson.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub

        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
        ' Commit before the move so the value stays on the row it was typed for.
        If e.KeyCode = Keys.Up Then
            Call txtColICMSDeson_LostFocus()
            e.Handled = ITE_SprMoveLinha(txtColICMSDeson, e.KeyCode)
            txtColICMSDeson.Select(0, txtColICMSDeson.Text.Length)
        ElseIf e.KeyCode = Keys.Down Then
            Call txtColICMSDeson_LostFocus()
            e.Handled = ITE_SprMoveLinha(txtColICMSDeson, e.KeyCode)
            txtColICMSDeson.Select(0, txtColICMSDeson.Text.Length)
        End If
    End Sub

    Private Sub txtColIVA_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColIVA.GotFocus
        ' This test has no 8-pixel margin, unlike the other numeric editors.
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width > pnlLinha.Width Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        mValorOld = txtColIVA.Value
    End Sub

    Private Sub txtColIVA_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColIVA.Validating
        ' Acts only while ActiveControl_name is "txtColIVA" and the editor is writable. Unlike the
        ' other editors, mValorOld is compared directly, without Val.
        If ActiveControl_name = "txtColIVA" Then
            If sprItens.Rows.Count = 0 Or txtColIVA.ReadOnly = True Then Exit Sub

            If mValorOld <> txtColIVA.Value Then
                Dim tmLinha As Integer
                tmLinha = CInt(sprItens.CurrentCell.RowIndex)
                sprItens.Item(mColIVA, tmLinha).Value = Format(txtColIVA.Value, "0.00")
                mNotaItem(tmLinha).VlrMVA = txtColIVA.Value

                Dim tmCodClas As String
                Dim tmCtrCol As Integer

                tmCodClas = mNotaItem(tmLinha).ClasFis
                ' Copies the new MVA to every row sharing the current row's ClasFis, including the
                ' current row, so all items of one classification carry the same MVA. mNotaItem
                ' must have at least RowCount entries.
                For tmCtrCol = 0 To sprItens.RowCount - 1
                    If mNotaItem(tmCtrCol).ClasFis = tmCodClas Then
                        sprItens.Item(mColIVA, tmCtrCol).Value = Format(txtColIVA.Value, "0.00")
                        mNotaItem(tmCtrCol).VlrMVA = txtColIVA.Value
                    End If
                Next tmCtrCol

                Call mSubRecalculo(False)

                ' Saves the MVA only when a UF is set and is not "EX", the item has a ClasFis, and
                ' the MVA is above zero. A zero or negative MVA updates the grid but is not
                ' stored.
                If txtEndUF.Text <> "" And txtEndUF.Text <> "EX" _
                And mNotaItem(tmLinha).ClasFis <> "" _
                And txtColIVA.Value > 0 Then

                    'Abre conexão com banco
                    Dim tmConnect As New SqlClient.SqlConnection()
                    Dim tmSqlStr As String = ""
                    Try
                        ' If the connection fails, the message is shown and only the save is
                        ' skipped; the grid, mNotaItem and the recalculation already hold the new
                        ' value.
                        tmConnect = New SqlClient.SqlConnection(gConnectSys)
                        tmConnect.Open()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        Exit Sub
                    End Try

                    ' Single quotes are doubled so the values fit inside SQL string literals, and
                    ' UF is upper-cased before use.
                    Dim tmUF As String = Replace(UCase(txtEndUF.Text), "'", "''")
                    Dim tmClas As String = Replace(mNotaItem(tmLinha).ClasFis, "'", "''")

                    'Insere ou atualiza classificação!
                    tmSqlStr = tmSqlStr & "IF NOT EXISTS (SELECT * FROM SysClasEst WHERE UF = '" & tmUF & "' AND CodClas = '" & tmClas & "' ) "
                    ' The IF NOT EXISTS / INSERT / ELSE UPDATE batch keeps one SysClasEst row per
                    ' UF and CodClas. Str writes the number with a period as decimal separator
                    ' whatever the regional settings.
                    tmSqlStr = tmSqlStr & "   INSERT INTO SysClasEst (UF, CodClas, VlrMVA) VALUES ('" & tmUF & "', '" & tmClas & "', " & Str(mNotaItem(tmLinha).VlrMVA) & " ) "
                    tmSqlStr = tmSqlStr & "ELSE "
                    tmSqlStr = tmSqlStr & "   UPDATE SysClasEst SET VlrMVA = " & Str(mNotaItem(tmLinha).VlrMVA) & " WHERE UF = '" & tmUF & "' AND CodClas= '" & tmClas & "' "
                    gFunExeSQL(tmConnect, tmSqlStr, False, "")

                    tmConnect.Close()
                End If
            End If
        End If
    End Sub

    Private Sub txtColIVA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColIVA.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub

        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
        If e.KeyCode = Keys.Up Then
            ' Calls the Validating handler directly to commit before moving. mValorOld is then
            ' reset to the editor's current value, so the next comparison starts from it.
            Call txtColIVA_Validating(txtColIVA, New System.ComponentModel.CancelEventArgs())
            e.Handled = ITE_SprMoveLinha(txtColIVA, e.KeyCode)
            txtColIVA.Select(0, txtColIVA.Text.Length)
            mValorOld = txtColIVA.Value
        ElseIf e.KeyCode = Keys.Down Then
            Call txtColIVA_Validating(txtColIVA, New System.ComponentModel.CancelEventArgs())
            e.Handled = ITE_SprMoveLinha(txtColIVA, e.KeyCode)
            txtColIVA.Select(0, txtColIVA.Text.Length)
            mValorOld = txtColIVA.Value
        End If
    End Sub

    Private Sub txtColCodPed_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColCodPed.GotFocus
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width + 8 > sprItens.Width Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        ' The order number is compared as text, so mValorOld holds the string here.
        mValorOld = txtColCodPed.Text
    End Sub

    Private Sub txtColCodPed_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColCodPed.Validating
        Call txtColCodPed_LostFocus()
    End Sub

    ''' <summary>
    ''' A new order number for the current row makes it item 1. Each later row that held the old
    ''' number takes the new one, numbered 2, 3, and so on. Example: rows 3, 5 and 6 hold "A", and
    ''' row 3 is changed to "B"; the rows become B/1, B/2, B/3. Earlier rows are not scanned.
    ''' </summary>
    Public Sub txtColCodPed_LostFocus()
        If sprItens.Rows.Count = 0 Then Exit Sub

        Dim tmNxtItem As Integer = 1
        Dim tmItemNota As Integer

        ' Both sides are trimmed, so a change in surrounding spaces alone does not renumber.
        If Trim(mValorOld) <> Trim(txtColCodPed.Text) Then
            tmItemNota = sprItens.CurrentCell.RowIndex
            mNotaItem(tmItemNota).xPed = txtColCodPed.Text
            mNotaItem(tmItemNota).nItemPed = Trim(Str(tmNxtItem))
            txtColSeqPed.Text = Trim(Str(tmNxtItem))
            sprItens.Item(mColPDN, tmItemNota).Value = txtColCodPed.Text
            ' mColPDQ holds the order item number, next to the order number in mColPDN.
            sprItens.Item(mColPDQ, tmItemNota).Value = Trim(Str(tmNxtItem))

            ' The loop stops at Rows.Count - 2, so the last grid row is never scanned.
            For tmItem As Integer = tmItemNota + 1 To sprItens.Rows.Count - 2
                ' This match uses the untrimmed mValorOld, so a row counts only if its xPed equals
                ' the old text exactly.
                If mNotaItem(tmItem).xPed = mValorOld Then
                    tmNxtItem = tmNxtItem + 1
                    mNotaItem(tmItem).xPed = txtColCodPed.Text
                    mNotaItem(tmItem).nItemPed = Trim(Str(tmNxtItem))
                    sprItens.Item(mColPDN, tmItem).Value = txtColCodPed.Text
                    sprItens.Item(mColPDQ, tmItem).Value = Trim(Str(tmNxtItem))
                End If
            Next
        End If
    End Sub

    Private Sub txtColCodPed_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColCodPed.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub

        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex
        If e.KeyCode = Keys.Up Then
            Call txtColCodPed_LostFocus()

            ' Commits the order number to the current row before leaving it, then selects the text
            ' and resets mValorOld for the row now shown.
            e.Handled = ITE_SprMoveLinha(txtColCodPed, e.KeyCode)
            txtColCodPed.SelectAll()
            mValorOld = txtColCodPed.Text
        ElseIf e.KeyCode = Keys.Down Then
            Call txtColCodPed_LostFocus()

            e.Handled = ITE_SprMoveLinha(txtColCodPed, e.KeyCode)
            txtColCodPed.SelectAll()
            mValorOld = txtColCodPed.Text
        End If
    End Sub

    Private Sub txtColSeqPed_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColSeqPed.GotFocus
        If (pnlLinhaFixo.Left + pnlLinhaScroll.Left) + sender.Left + sender.Width + 8 > sprItens.Width Then
            sprItens.HorizontalScrollingOffset = (pnlLinhaFixo.Left + sender.Left + sender.Width) - pnlLinha.Width
        End If
        ' Stores the normalized number as text: "05" becomes "5" and non-numeric text becomes "0".
        ' Editing "5" to "005" then counts as no change.
        mValorOld = Trim(Val(txtColSeqPed.Text))
    End Sub

    Private Sub txtColSeqPed_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtColSeqPed.Validating
        Call txtColSeqPed_LostFocus()
    End Sub

    Public Sub txtColSeqPed_LostFocus()
        If sprItens.Rows.Count = 0 Then Exit Sub

        If Trim(mValorOld) <> Trim(Val(txtColSeqPed.Text)) Then
            Dim tmItemNota As Integer

            tmItemNota = sprItens.CurrentCell.RowIndex
            ' The grid and mNotaItem both get the normalized number. No recalculation follows,
            ' since only the order item number changes.
            sprItens.Item(mColPDQ, tmItemNota).Value = Trim(Val(txtColSeqPed.Text))
            mNotaItem(tmItemNota).nItemPed = Trim(Val(txtColSeqPed.Text))
        End If
    End Sub

    Private Sub txtColSeqPed_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColSeqPed.KeyDown
        If sprItens.Rows.Count = 0 Then Exit Sub
        Dim tLinha As Integer = sprItens.CurrentCell.RowIndex

        If e.KeyCode = Keys.Up Then
            ' Commit before the move, then reset mValorOld for the next row.
            Call txtColSeqPed_LostFocus()

            e.Handled = ITE_SprMoveLinha(txtColSeqPed, e.KeyCode)
            txtColSeqPed.SelectAll()
            mValorOld = Trim(Val(txtColSeqPed.Text))
        ElseIf e.KeyCode = Keys.Down Then
            Call txtColSeqPed_LostFocus()


            e.Handled = ITE_SprMoveLinha(txtColSeqPed, e.KeyCode)
            txtColSeqPed.SelectAll()
            mValorOld = Trim(Val(txtColSeqPed.Text))
        End If
    End Sub

    Private Sub txtColIni_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtColIni.GotFocus
        ' An empty grid leaves focus where it landed.
        If sprItens.Rows.Count = 0 Then
        Else
            Dim tmLinAtu As Integer = Me.sprItens.CurrentCell.RowIndex
            ' On row 0 nothing happens. Otherwise column 0 of the current row is copied to
            ' txtColCodigo before editing moves to the previous row.
            If tmLinAtu > 0 Then
                Me.txtColCodigo.Text = CStr(Me.sprItens.Item(0, tmLinAtu).Value)
                Me.sprItens.CurrentCell = Me.sprItens.Item(0, tmLinAtu - 1)
                Call ITE_SprMoveLinhaEditavelSpread(False)
                ' If focusing txtColPerIPI raises an error, Err.Number is set and focus goes to
                ' txtColPerDesc instead.
                On Error Resume Next
                Me.txtColPerIPI.Focus()
                If Err.Number <> 0 Then
                    Me.txtColPerDesc.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub txtColFim_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtColFim.GotFocus
        If sprItens.Rows.Count = 0 Then Exit Sub
        Dim tmLinAtu As Integer = Me.sprItens.CurrentCell.RowIndex
        ' Only when a row follows the current one does editing move down and focus return to
        ' txtColCodigo. On the last row the focus stays on this control.
        If (Me.sprItens.Rows.Count - 1) > tmLinAtu Then
            Me.sprItens.CurrentCell = Me.sprItens.Item(0, tmLinAtu + 1)
            Call ITE_SprMoveLinhaEditavelSpread(False)
            Me.txtColCodigo.Focus()
        End If
    End Sub
End Class
