' Event handlers for the sales-invoice form. They lay out its panels on resize and refuse to close
' it while mHabEdi (edit mode) is on. They look up CFOP natures, sellers and invoices through SQL
' text sent on a connection to gConnectSys; each such handler opens its own connection and closes
' it at the end. They set the four emission-type flags (mnNotFlaCpl, mnNotFlaAju, mnNotFlaDev,
' mnNotFlaAjuICMS) that later handlers branch on. The Validating handlers work only when the box's
' value differs from mValorOld, or only when ActiveControl_name names that box, and then call the
' form's recalculation routines.
Imports prjEstoqueNFE4.modGeral
Imports prjEstoqueNFE4.modDBNew
Imports prjEstoqueNFE4.modGLNew
Imports prjEstoqueNFE4.modParametro
Imports prjEstoqueNFE4.modMatriz

Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Math
Imports NorreRen

Imports prjEstoqueNFE4.modNFEns


Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Above 1039 pixels wide, pnlPrincipal is centred and pnlDetalhe shares its left edge; for
    ''' example a client width of 1280 and a panel width of 1000 give Left = 140. A form whose Tag
    ''' is "NoResize" keeps its layout.
    ''' </summary>
    Private Sub frmMatCadNotaVenda_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Width > 1039 And Me.Tag <> "NoResize" Then
            pnlPrincipal.Left = (ClientSize.Width - pnlPrincipal.Width) / 2
            pnlDetalhe.Left = pnlPrincipal.Left
        End If

        If Me.Height > 646 And Me.Tag <> "NoResize" Then
            ' Above 800 pixels high, the main panel starts at the value held in mColICM and is 20
            ' pixels shorter than the client area; otherwise it fills the client area from the
            ' top.
            If Me.Height > 800 Then
                pnlPrincipal.Top = mColICM
                pnlPrincipal.Height = ClientSize.Height - 20
            Else
                pnlPrincipal.Top = 0
                pnlPrincipal.Height = ClientSize.Height
            End If

            ' Centres the detail panel vertically inside the main panel; for example a height of
            ' 700, a detail height of 300 and Top 0 give 200.
            pnlDetalhe.Top = ((pnlPrincipal.Height - pnlDetalhe.Height) / 2) + pnlPrincipal.Top
            ' Stacks the bottom panels upward: commands 3 pixels above the bottom, then NFe, then
            ' taxes, each 1 pixel apart. The grid panel takes whatever height is left, so each
            ' line depends on the one before it and the order cannot change.
            pnlComando.Top = pnlPrincipal.Height - pnlComando.Height - 3
            pnlNFe.Top = pnlComando.Top - pnlNFe.Height - 1
            pnlImposto.Top = pnlNFe.Top - pnlImposto.Height - 1
            pnlSpread_main.Height = pnlImposto.Top - pnlSpread_main.Top - 1
            pnlSpread.Height = pnlSpread_main.Height - pnlSpread.Top
            CmdScroolLeft.Top = pnlSpread_main.Height - CmdScroolLeft.Height
            CmdScroolRight.Top = pnlSpread_main.Height - CmdScroolRight.Height
        End If
    End Sub
    ''' <summary>
    ''' Runs after the height set by the form's resize and sizes the item grid to a whole number of
    ''' rows, so no row is shown cut off.
    ''' </summary>
    Private Sub pnlSpread_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSpread.Resize
        ' Example: a panel of 400, a header of 30, an mColIra value of 10 and rows of 22 give
        ' Int(360 / 22) = 16 rows, so the grid height is 30 + 16 × 22 = 382.
        gcQtdLin = Int(((pnlSpread.Height - sprItens.ColumnHeadersHeight) - mColIra) / sprItens.RowTemplate.Height)
        sprItens.Height = sprItens.ColumnHeadersHeight + (gcQtdLin * sprItens.RowTemplate.Height)
    End Sub
    Private Sub frmMatCadNotaVenda_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Cancelling here also skips closing the list form below, so both stay open while editing.
        If mHabEdi Then
            MsgBox("Esta tela não pode ser fechado enquanto está em edição")
            e.Cancel = True
            Exit Sub
        End If

        ' Closes the invoice list form only when gFunIsLoad reports it loaded.
        If gFunIsLoad("frmMATListaNotaVenda") Then
            frmMATListaNotaVenda.Close()
        End If

    End Sub
    ''' <summary>
    ''' A close validates only the box being left (the form's Validate), not every box: each box's
    ''' Validating compares its own value with mValorOld, which holds the value of the box entered last.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return Validate()
    End Function
    Private Sub frmMatCadNotaVenda_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Clears the entry value and the active-control name that the Validating handlers compare
        ' against.
        mValorOld = Nothing
        ActiveControl_name = ""


    End Sub
    Private Sub cboImporta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboImporta_1.SelectionChangeCommitted

        ' With no selection, SelectedValue has nothing to compare, so the fields keep their
        ' current visibility.
        If cboImporta_1.SelectedIndex < 0 Then Exit Sub

        ' Value 1 hides two label and box pairs (lblImp_20 with txtFreEndUf_4, lblImp_19 with
        ' txtFreEndUf_3); any other value shows them again.
        If cboImporta_1.SelectedValue = 1 Then
            lblImp_20.Visible = False
            txtFreEndUf_4.Visible = False

            lblImp_19.Visible = False
            txtFreEndUf_3.Visible = False

        Else
            lblImp_20.Visible = True
            txtFreEndUf_4.Visible = True

            lblImp_19.Visible = True
            txtFreEndUf_3.Visible = True

        End If
    End Sub
    Private Sub cboModoVenda_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboModoVenda.SelectionChangeCommitted

        ' A Tag of "NaoCalcula" turns the recalculation off for this change.
        If cboModoVenda.Tag <> "NaoCalcula" Then
            mSubRecalculo(False)
        End If


    End Sub
    Private Sub cboTipoEmissao_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTipoEmissao.SelectionChangeCommitted

        ' Also called directly from txtCodPed_Validating with cboTipoEmissao as sender. Indexes 1
        ' to 4 each set exactly one of the four flags; any other index clears all four.
        If sender.SelectedIndex = 1 Then
            mnNotFlaCpl = True
            mnNotFlaAju = False
            mnNotFlaDev = False
            mnNotFlaAjuICMS = False
        ElseIf sender.SelectedIndex = 2 Then
            mnNotFlaCpl = False
            mnNotFlaAju = True
            mnNotFlaDev = False
            mnNotFlaAjuICMS = False
        ElseIf sender.SelectedIndex = 3 Then
            mnNotFlaCpl = False
            mnNotFlaAju = False
            mnNotFlaDev = True
            mnNotFlaAjuICMS = False
        ElseIf sender.SelectedIndex = 4 Then
            mnNotFlaCpl = False
            mnNotFlaAju = False
            mnNotFlaDev = False
            mnNotFlaAjuICMS = True
        Else
            mnNotFlaCpl = False
            mnNotFlaAju = False
            mnNotFlaDev = False
            mnNotFlaAjuICMS = False
        End If

        ' Complement, adjustment and return ask for the referenced invoice in txtCodPedCli and
        ' relabel its caption; only complement shows the CFOP panel. Index 4 sets none of these
        ' three flags, so it falls through to the mnNotFlaECf test, a flag this handler never
        ' changes.
        If mnNotFlaCpl Then
            Dim lsmsg As String = "Digite o código da NFe que você quer fazer o complemento"
            lblNumPed.Text = "N.Fiscal Ref."
            pnlCFOP.Visible = True

            txtCodPedCli.Focus()
            mSubSetMessage(txtCodPedCli, lsmsg)
        ElseIf mnNotFlaAju Then
            Dim lsmsg As String = "Digite o código da NFe que você quer fazer o ajuste"
            lblNumPed.Text = "N.Fiscal Ref."
            pnlCFOP.Visible = False

            txtCodPedCli.Focus()
            mSubSetMessage(txtCodPedCli, lsmsg)
        ElseIf mnNotFlaDev Then
            Dim lsmsg As String = "Digite o código da NFe que você quer fazer a devolução"
            lblNumPed.Text = "N.Fiscal Ref."
            pnlCFOP.Visible = False

            txtCodPedCli.Focus()
            mSubSetMessage(txtCodPedCli, lsmsg)
        ElseIf mnNotFlaECf Then
            Dim lsmsg As String = "Digite o código da NFe referenciada"
            lblNumPed.Text = "N.Fiscal Ref."
            pnlCFOP.Visible = False

            txtCodPedCli.Focus()
            mSubSetMessage(txtCodPedCli, lsmsg)
        Else
            ' Plain sale: removes the prompt and gives the box back its customer-order caption.
            ToolTip_alert.Hide(txtCodPedCli)
            lblNumPed.Text = "Ped.Cliente"
            pnlCFOP.Visible = False

        End If
        sprItens.Visible = True

        ' In edit mode, the line-editing panel is brought over the now visible grid.
        If mHabEdi Then
            pnlLinha.Visible = True
            pnlLinha.BringToFront()
        End If

        mFunVerificaCobr()


        ' Tax editing is opened or closed according to whether the invoice is a complement.
        If mHabEdi Then mSubHabilitaEdicaoImposto(mnNotFlaCpl)

    End Sub
    Private Sub cboModoVenda_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboModoVenda.KeyDown

        ' Plain Tab jumps straight to the item code box instead of following the tab order;
        ' Shift+Tab keeps the default behaviour.
        If Not e.Shift And e.KeyCode = Keys.Tab Then
            txtColCodigo.Focus()
            e.Handled = True
        End If

    End Sub
    Private Sub txtCfoOpr_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCfoOpr.Validating

        Dim sqlCn As New SqlConnection
        Dim tbl As SqlDataReader = Nothing

        Dim cmdsql As String

        ' The connection is opened before anything else; if it fails, the message is shown and
        ' validation is not cancelled.
        Try
            sqlCn = New SqlConnection(gConnectSys)
            sqlCn.Open()
        Catch exp As Exception
            MsgBox(exp.Message)
            Exit Sub
        End Try

        ' Nothing is queried unless the CFOP differs from the value held on entry.
        If mValorOld <> gFunGetValor_masked(txtCfoOpr) Then

            If Trim(gFunGetValor_masked(txtCfoOpr)) = "" Then
                cboNatOper.DataSource = Nothing
                cboNatOper.Items.Clear()

            ElseIf Len(Trim(gFunGetValor_masked(txtCfoOpr))) = 4 Then
                cboNatOper.DataSource = Nothing
                cboNatOper.Items.Clear()


                If Trim(gFunGetValor_masked(txtCfoOpr)) <> "" Then

                    cmdsql = ""
                    cmdsql = cmdsql & "SELECT "
                    cmdsql = cmdsql & "   * "
                    cmdsql = cmdsql & "FROM "
                    cmdsql = cmdsql & "   SysNatOperacao "
                    cmdsql = cmdsql & "WHERE "
                    ' Matches every CodCfo that begins with the typed code; single quotes are
                    ' doubled so the text stays inside the SQL literal.
                    cmdsql = cmdsql & "   CodCfo like '" & Replace(gFunGetValor_masked(txtCfoOpr), "'", "''") & "%'"
                    cmdsql = cmdsql & "ORDER BY "
                    cmdsql = cmdsql & "   CodCfo "


                    If gSubOpenDynaset(sqlCn, cmdsql, tbl, 0) Then

                        ' A prefix with no rows clears the box and the nature selection. The
                        ' reader and the connection are closed here because Exit Sub skips the
                        ' Close at the end.
                        If tbl.Read Then

                            Dim arrItens As ArrayList = New ArrayList
                            Dim strvalor As String
                            Dim lnCodigo As Integer
                            Do
                                strvalor = Trim(gFunMostra(tbl, "NomCfo", "")) & " - " & Trim(gFunMostra(tbl, "ComNat", ""))
                                ' Each item's value is the number in characters 5 and 6 of CodCfo;
                                ' for example "510201" gives "01", which becomes 1. Its text is
                                ' NomCfo and ComNat joined by " - ".
                                lnCodigo = Val(Mid(gFunMostra(tbl, "CodCfo", ""), 5, 2))
                                arrItens.Add(New ListItem(strvalor, lnCodigo))
                            Loop Until Not tbl.Read

                            tbl.Close()

                            ' The list is bound only after it is complete; "Tipo" and "Codigo" are
                            ' the ListItem properties used for the text and the value.
                            cboNatOper.DataSource = arrItens
                            cboNatOper.DisplayMember = "Tipo"
                            cboNatOper.ValueMember = "Codigo"

                        Else
                            MsgBox("Codigo inválido")

                            gSubSetValor_masked(txtCfoOpr, "", False)
                            cboNatOper.SelectedIndex = -1
                            tbl.Close()
                            sqlCn.Close()

                            Exit Sub
                        End If

                    End If
                Else
                    cboNatOper.SelectedIndex = 0

                End If

            Else
                MsgBox("Codigo invalido")

                gSubSetValor_masked(txtCfoOpr, "", False)
                cboNatOper.DataSource = Nothing
                cboNatOper.Items.Clear()

            End If



        End If

        sqlCn.Close()
    End Sub
    Private Sub txtCodNot_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodNot.DoubleClick

        If mHabEdi Then
            ' The invoice code is read-only until the user confirms the change, and only in edit
            ' mode.
            If MsgBox("Deseja alterar o código da NFe?", vbYesNo) = MsgBoxResult.Yes Then
                txtCodNot.ReadOnly = False
                txtCodNot.BackColor = Color.White
                txtCodNot.TabStop = True
            End If
        End If

    End Sub
    Private Sub txtCodNot_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodNot.TextChanged
        ' Keeps the search box equal to the invoice code.
        txtCodNotPes.Text = txtCodNot.Text
    End Sub
    Private Sub txtCodNot_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodNot.Leave
        ' Pads a nonzero number to six digits, so "123" becomes "000123"; text whose Val is 0 is
        ' left as typed.
        If Val(txtCodNot.Text) <> 0 Then
            txtCodNot.Text = Format(Val(txtCodNot.Text), "000000")
        End If
    End Sub
    Private Sub txtCodNotPes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCodNotPes.KeyDown

        Dim sqlCn As New SqlConnection
        Dim tbl As SqlDataReader = Nothing

        Dim cmdsql As String

        Dim lnQtde As Integer
        Dim lnSeqReg As Integer

        ' The connection is opened on every key press, even those the handler ignores, and closed
        ' at the end.
        Try
            sqlCn = New SqlConnection(gConnectSys)
            sqlCn.Open()
        Catch exp As Exception
            MsgBox(exp.Message)
            Exit Sub
        End Try

        ' Search works only outside edit mode and when the form was not opened from the list, and
        ' only on Enter.
        If Not mHabEdi And Not mChamadoPelaLista Then

            If e.KeyCode = Keys.Enter Then

                ' Counts the invoices with this code in company mnSeqEmp and takes the highest
                ' SeqReg. With exactly one match, that SeqReg is the record to show.
                cmdsql = ""
                cmdsql = cmdsql & "SELECT "
                cmdsql = cmdsql & "   COUNT(*)                  AS Qtde,  "
                cmdsql = cmdsql & "   MAX(stMovNotaVda.SeqReg)  AS SeqReg "
                cmdsql = cmdsql & "FROM "
                cmdsql = cmdsql & "   stMovNotaVda "
                cmdsql = cmdsql & "   LEFT JOIN stCliente "
                cmdsql = cmdsql & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
                cmdsql = cmdsql & "WHERE "
                cmdsql = cmdsql & "   stMovNotaVda.CodNot = '" & Replace(txtCodNotPes.Text, "'", "''") & "' AND "
                cmdsql = cmdsql & "   stMovNotaVda.SeqEmp = " & Str(mnSeqEmp)
                If gSubOpenDynaset(sqlCn, cmdsql, tbl, 0) Then
                    If tbl.Read Then
                        lnQtde = gFunMostra(tbl, "Qtde", 0)
                        lnSeqReg = gFunMostra(tbl, "SeqReg", 0)
                    End If
                    tbl.Close()
                End If

                ' If the query does not open, lnQtde stays 0 and the code is reported as not
                ' existing.
                If lnQtde = 1 Then

                    mSubMostraTela(lnSeqReg, False)


                ElseIf lnQtde > 1 Then
                    cmdsql = ""
                    cmdsql = cmdsql & "SELECT "
                    cmdsql = cmdsql & "   stMovNotaVda.SeqReg, "
                    cmdsql = cmdsql & "   stMovNotaVda.DtaEnt, "
                    cmdsql = cmdsql & "   stCliente.NomCli "
                    cmdsql = cmdsql & "FROM "
                    cmdsql = cmdsql & "   stMovNotaVda "
                    cmdsql = cmdsql & "   LEFT JOIN stCliente "
                    cmdsql = cmdsql & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
                    cmdsql = cmdsql & "WHERE "
                    cmdsql = cmdsql & "   stMovNotaVda.CodNot = '" & Replace(txtCodNotPes.Text, "'", "''") & "' AND "
                    cmdsql = cmdsql & "   stMovNotaVda.SeqEmp = " & Str(mnSeqEmp)

                    If gSubOpenDynaset(sqlCn, cmdsql, tbl, 0) Then

                        cboFatura.DataSource = Nothing
                        cboFatura.Items.Clear()

                        Dim arrItens As ArrayList = New ArrayList

                        Do While tbl.Read
                            arrItens.Add(New ListItem(Format(gFunMostra(tbl, "DtaEnt", ""), "dd/MM/yyyy") + " - " + gFunMostra(tbl, "NomCli", ""), gFunMostra(tbl, "SeqReg", 0)))
                        Loop


                        cboFatura.DataSource = arrItens
                        cboFatura.DisplayMember = "Tipo"
                        cboFatura.ValueMember = "Codigo"

                        pnlCombo.BringToFront()
                        pnlCombo.Visible = True
                        cboFatura.Focus()
                        ' The count was above 1, so the list has a first item to select.
                        cboFatura.SelectedIndex = 0

                        tbl.Close()
                    End If

                Else
                    MsgBox("Código inexistente")
                    txtCodNotPes.Text = ""

                End If

            End If

        End If

        sqlCn.Close()

    End Sub
    Private Sub txtCodPed_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodPed.Validating
        ' Runs only in edit mode, with a non-blank order code that differs from its value on
        ' entry.
        If Not mHabEdi Or Trim(txtCodPed.Text) = "" Or txtCodPed.Text = mValorOld & "" Then Exit Sub
        If UCase(Mid(txtCodPed.Text, 1, 1)) = "N" Then
            ' N + invoice number: a complementary invoice of that invoice.
            cboTipoEmissao.SelectedIndex = 1
            ' The handler is called by hand because setting SelectedIndex in code does not raise
            ' SelectionChangeCommitted.
            cboTipoEmissao_SelectionChangeCommitted(cboTipoEmissao, EventArgs.Empty)
            ' Emptying mValorOld makes txtCodPedCli_Validating see a change; for example "N123"
            ' puts "123" in the box. A lone "N" leaves both values empty, so nothing is loaded.
            mValorOld = ""
            txtCodPedCli.Text = Mid(txtCodPed.Text, 2)
            txtCodPedCli_Validating(txtCodPedCli, e)
        Else
            ' The sales order (M + number: only its contents, as a model).
            mSubMostraTelaOrc(mnSeqEmp, mnCodLoj, UCase(Trim(txtCodPed.Text)))
        End If
    End Sub
    Private Sub txtCodPedCli_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodPedCli.GotFocus
        ' Saves the value on entry for the comparison in Validating.
        mValorOld = txtCodPedCli.Text
    End Sub
    Private Sub txtCodPedCli_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodPedCli.Validating

        If mValorOld <> txtCodPedCli.Text Then

            ' Complement, adjustment and return treat the box as a referenced invoice number; ICMS
            ' adjustment and plain sales treat it as the customer's order.
            If mnNotFlaCpl Or mnNotFlaAju Or mnNotFlaDev Then

                ' Exactly nine characters are looked up as a 9-digit number, anything else as a
                ' 6-digit one. Complement loads through mSubMostraTelaNFComp and keeps index 1;
                ' adjustment and return both load through mSubMostraTelaNFAju.
                If Len(txtCodPedCli.Text) = 9 Then
                    If mnNotFlaCpl Then

                        mSubMostraTelaNFComp(Format((Val(txtCodPedCli.Text)), New String("0", 9)), 1)
                        cboTipoEmissao.SelectedIndex = 1

                    Else

                        mSubMostraTelaNFAju(Format((Val(txtCodPedCli.Text)), New String("0", 9)), 1)

                    End If

                Else

                    If mnNotFlaCpl Then
                        mSubMostraTelaNFComp(Format((Val(txtCodPedCli.Text)), New String("0", 6)), 1)
                        cboTipoEmissao.SelectedIndex = 1

                    Else
                        mSubMostraTelaNFAju(Format((Val(txtCodPedCli.Text)), New String("0", 6)), 1)

                    End If

                End If
                mSubHabilitaEdicaoImposto(True)

                ' Formatting pads but never cuts digits; for example "000012345" is looked up as
                ' "000012345" and then shown as "012345".
                txtCodPedCli.Text = Format(Val(txtCodPedCli.Text), New String("0", 6))
                txtCodPed.Text = ""

                mFlaPed = False
            Else


                ' Each grid row whose order number is blank or equals the previous value takes the
                ' new one, and rows carrying another order keep theirs. mNotaItem needs an entry
                ' for every grid row.
                For liCont As Integer = 0 To sprItens.Rows.Count - 1

                    If mNotaItem(liCont).xPed = mValorOld _
                       Or Trim(mNotaItem(liCont).xPed) = "" Then

                        mNotaItem(liCont).xPed = txtCodPedCli.Text
                        sprItens.Item(mColPDN, liCont).Value = txtCodPedCli.Text

                        ' A blank item number defaults to the row index as text, so row 0 gets
                        ' "0".
                        If mNotaItem(liCont).nItemPed = "" Then
                            mNotaItem(liCont).nItemPed = Trim(liCont)
                            sprItens.Item(mColPDQ, liCont).Value = Trim(liCont)
                        End If

                        ' The current row's edit boxes are refreshed so they match the grid.
                        If liCont = sprItens.CurrentCell.RowIndex Then
                            txtColCodPed.Text = sprItens.Item(mColPDN, liCont).Value
                            txtColSeqPed.Text = sprItens.Item(mColPDQ, liCont).Value
                        End If

                    End If

                Next

            End If

        End If

        ' Removes the prompt set by the emission-type handler.
        ToolTip_alert.Hide(txtCodPedCli)

    End Sub
    Private Sub txtCodReg_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodReg.Validating

        ' The IE check runs on every exit, but the sale mode is rechecked only when the code
        ' changed, ignoring case.
        mFunVerificaIE()

        If UCase(txtCodReg.Text) <> UCase(mValorOld) Then
            mSubVerificaModoVenda()
        End If

    End Sub
    Private Sub txtFreUfPlaca_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFreUfPlaca.Leave
        txtFreUfPlaca.Text = UCase(txtFreUfPlaca.Text)
    End Sub
    Private Sub txtNFRef_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNFRef_1.KeyPress, txtNFRef_2.KeyPress, txtNFRef_5.KeyPress, txtNFRef_6.KeyPress, txtNFRef_7.KeyPress
        ' Accepts only characters 0 to 9 (codes 48 to 57); every other character, Backspace
        ' included, is dropped.
        If Asc(e.KeyChar) > 57 Or Asc(e.KeyChar) < 48 Then e.Handled = True
    End Sub
    Private Sub txtObsNatCorp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtObsNatCorp.TextChanged

        ' The preview label shows the nature text, then the note text on a new line, or a
        ' placeholder when both are empty. The twin handler below repeats this logic, so either
        ' box refreshes the label.
        If txtObsNatCorp.Text <> "" Then
            lblObsCorp.Text = txtObsNatCorp.Text & vbNewLine & txtObsCorpNota.Text
        Else
            If txtObsCorpNota.Text = "" Then
                lblObsCorp.Text = "(Entre para editar)"
            Else
                lblObsCorp.Text = txtObsCorpNota.Text
            End If
        End If


    End Sub
    Private Sub txtObsCorpNota_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtObsCorpNota.TextChanged

        ' Same logic as the handler above, so the label also follows changes to the note text.
        If txtObsNatCorp.Text <> "" Then
            lblObsCorp.Text = txtObsNatCorp.Text & vbNewLine & txtObsCorpNota.Text
        Else
            If txtObsCorpNota.Text = "" Then
                lblObsCorp.Text = "(Entre para editar)"
            Else
                lblObsCorp.Text = txtObsCorpNota.Text
            End If
        End If

    End Sub
    Private Sub txtObsNatOpe_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtObsNatOpe.TextChanged

        ' The additional-data label is built the same way from the nature text and the note text.
        If txtObsNatOpe.Text <> "" Then
            lblDadosAdic.Text = txtObsNatOpe.Text & vbNewLine & txtObsNota.Text
        Else
            If txtObsNota.Text = "" Then
                lblDadosAdic.Text = "(Entre para editar)"
            Else
                lblDadosAdic.Text = txtObsNota.Text
            End If
        End If

    End Sub
    Private Sub txtObsNota_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtObsNota.TextChanged

        ' Twin of the handler above, run when the note text changes.
        If txtObsNatOpe.Text <> "" Then
            lblDadosAdic.Text = txtObsNatOpe.Text & vbNewLine & txtObsNota.Text
        Else
            If txtObsNota.Text = "" Then
                lblDadosAdic.Text = "(Entre para editar)"
            Else
                lblDadosAdic.Text = txtObsNota.Text
            End If
        End If

    End Sub
    Private Sub cboFatura_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFatura.DoubleClick

        ' Loads the chosen invoice by its SeqReg, closes the chooser and returns focus to the
        ' invoice code.
        mSubMostraTela(cboFatura.SelectedValue, False)
        pnlCombo.Visible = False
        txtCodNot.Focus()


    End Sub
    Private Sub cboFatura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboFatura.KeyDown

        ' Space or Enter confirms the choice like a double click; Escape closes the chooser
        ' without loading anything.
        If e.KeyCode = Keys.Space Or e.KeyCode = Keys.Enter Then
            mSubMostraTela(cboFatura.SelectedValue, False)
            pnlCombo.Visible = False
            txtCodNot.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            pnlCombo.Visible = False
            txtCodNot.Focus()
        End If

    End Sub
    Private Sub cboFatura_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFatura.Leave

        ' Any loss of focus closes the chooser.
        pnlCombo.Visible = False
        txtCodNot.Focus()


    End Sub
    Private Sub txtCodVend_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodVend.Leave

        Dim sqlCn As New SqlConnection
        Dim tbl As SqlDataReader = Nothing
        Dim cmdsql As String

        Try
            sqlCn = New SqlConnection(gConnectSys)
            sqlCn.Open()
        Catch exp As Exception
            MsgBox(exp.Message)
            Exit Sub
        End Try

        ' A blank code clears the seller name and sets mnCodVend to 0.
        If Trim(txtCodVend.Text) <> "" Then

            ' Pads the number to four digits, so "7" becomes "0007".
            txtCodVend.Text = Format(Val(txtCodVend.Text), "0000")

            ' When gParVendUnico is 0, the seller must also belong to mnCodLoj through
            ' SeqContaCont.
            If gParVendUnico = 0 Then 'Por Vendedor
                cmdsql = "SELECT * FROM SysFuncionario WHERE CodFunc = " & "'" & txtCodVend.Text & "' AND SeqContaCont = " & Str(mnCodLoj)
            Else
                cmdsql = "SELECT * FROM SysFuncionario WHERE CodFunc = " & "'" & txtCodVend.Text & "' "
            End If

            If gSubOpenDynaset(sqlCn, cmdsql, tbl, 0) Then

                ' A match fills the name and keeps the seller's SeqReg in mnCodVend; no match
                ' clears the code, the name and mnCodVend.
                If tbl.Read Then
                    txtNomVend.Text = Trim(gFunMostra(tbl, "NomFunc", ""))
                    mnCodVend = gFunMostra(tbl, "SeqReg", 0)
                    tbl.Close()
                Else
                    tbl.Close()
                    MsgBox("Código inválido")
                    txtCodVend.Text = ""
                    txtNomVend.Text = ""
                    mnCodVend = 0
                End If

            End If
        Else
            txtNomVend.Text = ""
            mnCodVend = 0
        End If

        sqlCn.Close()


    End Sub
    Private Sub txtPerDesFin_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPerDesFin.Validating
        ' Recalculates only when ActiveControl_name holds this box's name.
        If ActiveControl_name = "txtPerDesFin" Then
            mSubRecalculoTotal()
        End If
    End Sub
    Private Sub cmd_edit_saytotal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_edit_saytotal.Click


        ' Toggles manual entry of the total, and only in edit mode. Turning it on asks for
        ' confirmation and makes the box editable; turning it off restores the read-only look
        ' copied from sayVlrServico.
        If mHabEdi Then
            If Not mnFlaVlrTotAlt Then
                If MsgBox("Deseja alterar o valor de venda ?", 4) = vbYes Then
                    cmd_edit_saytotal.ImageIndex = 1
                    sayVlrTotal.ReadOnly = False
                    sayVlrTotal.BackColor = Color.White
                    sayVlrTotal.TabStop = True
                    mnFlaVlrTotAlt = True
                End If
            Else
                cmd_edit_saytotal.ImageIndex = 0
                sayVlrTotal.ReadOnly = True
                sayVlrTotal.BackColor = sayVlrServico.BackColor
                sayVlrTotal.TabStop = False
                mnFlaVlrTotAlt = False
            End If
        End If

    End Sub
    Private Sub sayVlrTotal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles sayVlrTotal.Validating
        If ActiveControl_name = "sayVlrTotal" Then
            ' Only a complement that is neither an adjustment nor flagged by mnCFOFlaImp takes the
            ' typed total as the amount to bill. Billing is then rechecked and the installment
            ' grid adjusted.
            If Not mnCFOFlaImp And mnNotFlaCpl And Not mnNotFlaAju Then
                mnVlrFatura = sayVlrTotal.Value

                mFunVerificaCobr()
                FAT_mSubAcertaValorSpread()

                ' The first installment is selected only when one exists, since Item(0, 0) needs a
                ' row.
                If sprFatura.Rows.Count > 0 Then

                    sprFatura.CurrentCell = sprFatura.Item(0, 0)
                    FAT_SprMoveLinhaEditavelSpread()

                End If

            End If
        End If


    End Sub
    Private Sub sayVlrBruto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles sayVlrBruto.Validating
        If ActiveControl_name = "sayVlrBruto" Then
            mSubRecalculoTotal()
        End If
    End Sub
    Private Sub txtVlrBaseICM_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVlrBaseICM.Validating
        If ActiveControl_name = "txtVlrBaseICM" Then
            mSubRecalculoTotal()
        End If
    End Sub
    Private Sub txtVlrBaseICMSSub_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVlrBaseICMSSub.Validating
        If ActiveControl_name = "txtVlrBaseICMSSub" Then
            ' Complement and adjustment recalculate only the totals; other invoice types run the
            ' full recalculation.
            If mnNotFlaCpl Or mnNotFlaAju Then
                mSubRecalculoTotal()
            Else
                mSubRecalculo(False)
            End If
        End If
    End Sub


End Class
