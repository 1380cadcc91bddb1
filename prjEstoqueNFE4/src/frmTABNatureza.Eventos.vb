Partial Public Class frmTABNatureza

    ''' <summary>
    ''' Runs after gSubMostraTela (the list calls it before ShowDialog), so it fills nothing that
    ''' gSubMostraTela filled.
    ''' </summary>
    Private Sub frmTABNatureza_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = "Natureza de Operação"
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
        mSub_AddHandlerGotFocus(Me)
        mSubMostraCampos()
    End Sub

    Private Sub frmTABNatureza_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        mValorOld = Nothing
        ActiveControl_name = ""
    End Sub

    Private Sub cmdCancela_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancela.Click
        ' The caller reads mnCancel: -1 when closed without saving, 0 after a save.
        mnCancel = -1
        Close()
    End Sub

    ''' <summary>
    ''' Shows the fields that cmdOk_Click reads for the chosen operation type (cboTipoOpe index),
    ''' and the destination-state ICMS for a code of another state (2xxx / 6xxx), typed or loaded.
    ''' </summary>
    Private Sub mSubMostraCampos() Handles cboTipoOpe.SelectedIndexChanged, txtCodHis.TextChanged
        Dim n As Integer = cboTipoOpe.SelectedIndex

        mnFlaOutraUF = (Mid(txtCodHis.Text, 1, 1) = "2" Or Mid(txtCodHis.Text, 1, 1) = "6")
        chkICMSUFDest.Visible = mnFlaOutraUF
        chkNaoICMS.Visible = {2, 11, 14, 24}.Contains(n)
        txtRedICMS.Visible = {4, 6, 11, 13, 14, 24}.Contains(n)
        txtRedICMSST.Visible = {5, 7, 13, 14, 18, 19, 24}.Contains(n)
        txtAliICMSCreSN.Visible = {15, 18, 24}.Contains(n)
        txtpDIf.Visible = (n = 11)
        lblRedICMS.Visible = txtRedICMS.Visible
        lblRedICMSST.Visible = txtRedICMSST.Visible
        lblAliICMSCreSN.Visible = txtAliICMSCreSN.Visible
        lblpDif.Visible = txtpDIf.Visible
    End Sub

    ''' <summary>
    ''' The image column of a state's row opens that state's notes and MVA reduction (the hidden
    ''' columns 6, 7 and 8 that cmdOk_Click saves in SysNatEst); what is confirmed goes back into
    ''' the row. The first row (no UF) is the operation's own.
    ''' </summary>
    Private Sub sprCFO_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles sprCFO.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex <> Column5.Index OrElse Trim(sprCFO.Item(0, e.RowIndex).Value & "") = "" Then Exit Sub
        With frmTABNatUF
            .txtObsNota.Text = sprCFO.Item(6, e.RowIndex).Value & ""
            .txtObsCorp.Text = sprCFO.Item(7, e.RowIndex).Value & ""
            .txtRedMVA.Value = gFunVal(sprCFO.Item(8, e.RowIndex).Value)
            .ShowDialog()
            If Not .mnCancel Then
                sprCFO.Item(6, e.RowIndex).Value = .txtObsNota.Text
                sprCFO.Item(7, e.RowIndex).Value = .txtObsCorp.Text
                sprCFO.Item(8, e.RowIndex).Value = .txtRedMVA.Value
            End If
        End With
    End Sub

    ''' <summary>
    ''' Inserts a field placeholder &lt;&lt;table.field|format|label|show&gt;&gt; chosen in
    ''' frmGenSelCampo at the caret of txtObsNota (Tag 0) or txtObsCorp (Tag 1), as frmTABNatUF
    ''' does for its boxes.
    ''' </summary>
    Private Sub cmdInsField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsField_0.Click, cmdInsField_1.Click
        Dim vTxt As TextBox = IIf(Val(sender.Tag) = 0, txtObsNota, txtObsCorp)
        Dim sCampo As String

        frmGenSelCampo.ShowDialog()
        If frmGenSelCampo.mnCancel Or frmGenSelCampo.msCampo = "" Then Exit Sub
        With frmGenSelCampo
            sCampo = IIf(Trim(.msTabela) <> "", .msTabela & ".", "") & .msCampo
            If .msFormato <> "" Then
                sCampo = sCampo & "|" & .msFormato
            Else
                sCampo = sCampo & "|" & IIf(.msTipo = "$", "#,##0.00", IIf(.msTipo = "D", "dd/MM/yyyy", ""))
            End If
            sCampo = sCampo & "|" & IIf(.msLabel <> "", .msLabel, .msCampo & ":") & "|" & .msMostra
        End With
        ' Text before the caret is kept and the selection replaced, also at the start.
        If vTxt.SelectionStart > 0 Then
            vTxt.Text = Mid(vTxt.Text, 1, vTxt.SelectionStart) & "<<" & sCampo & ">>" & Mid(vTxt.Text, vTxt.SelectionStart + vTxt.SelectionLength + 1)
        Else
            vTxt.Text = "<<" & sCampo & ">>" & Mid(vTxt.Text, vTxt.SelectionLength + 1)
        End If
    End Sub

    ''' <summary>
    ''' Every input of vObj (searched through its panels) records its value in mValorOld and its
    ''' name in ActiveControl_name on entry, and selects its text.
    ''' </summary>
    Sub mSub_AddHandlerGotFocus(ByVal vObj As Control)
        For Each vCtl As Control In vObj.Controls
            If TypeOf vCtl Is TextBox Or TypeOf vCtl Is MaskedTextBox Or TypeOf vCtl Is NumericUpDown Or TypeOf vCtl Is ComboBox Then
                AddHandler vCtl.Enter, AddressOf mSubControlEnter
                If Not TypeOf vCtl Is ComboBox Then AddHandler vCtl.MouseUp, AddressOf mSubControlMouseUP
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
            ' Multi-line boxes keep the caret, where a field is inserted.
            If Not sender.Multiline Then sender.SelectAll()
            mValorOld = sender.Text
        ElseIf TypeOf sender Is NumericUpDown Then
            sender.Select(0, sender.Text.Length)
            mValorOld = sender.Value
        Else
            mValorOld = sender.Text
        End If
        ActiveControl_name = sender.Name
    End Sub

    ''' <summary>
    ''' Only the first click in a field selects its text (a typed code then starts at its first
    ''' digit); later clicks place the caret.
    ''' </summary>
    Private Sub mSubControlMouseUP(ByVal sender As Object, ByVal e As MouseEventArgs)
        If m_MenuOptionControl = sender.Name Then Exit Sub
        If TypeOf sender Is NumericUpDown Then
            sender.Select(0, sender.Text.Length)
        ElseIf TypeOf sender Is MaskedTextBox OrElse Not sender.Multiline Then
            sender.SelectAll()
        End If
        m_MenuOptionControl = sender.Name
    End Sub
    Dim m_MenuOptionControl As String

End Class
