' Button handlers for a customer registration form. They delete a contact or an event, delete the
' whole customer, open a larger note editor, cycle the date format of paired filter pickers, pick
' and print a report, list the customer's processes and show its operation log. The handlers that
' read or write through a local connection each open a new SqlConnection from gConnectSys. They
' run SQL text through gSubOpenDynaset for readers or gFunExeSQL for commands, and change a grid
' only when the command reports success. Most handlers use the form field mnCodCli as the current
' customer key, and a nonzero value means a customer is loaded. The print handler builds its WHERE
' text from the global filter strings gsFiltroCli, gsFiltroCon, gsFiltroOrc and gsFiltroVen.
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves both delete buttons, and the last character of the sender's name picks
    ''' the grid: 0 deletes the selected contact in sprContato and 1 deletes the selected event in
    ''' sprEvento. If the connection cannot open, the error is shown and neither grid is touched.
    ''' </summary>
    Private Sub cmdDelIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelIt_0.Click, cmdDelIt_1.Click


        Dim snSQL As String
        Dim rx As SqlDataReader = Nothing

        Dim cn As New SqlConnection

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' sender is an Object, so Name is resolved at run time; for example "cmdDelIt_1" gives
        ' Right = "1" and Val = 1.
        Select Case Val(Strings.Right(sender.name, 1))
            Case 0
                Dim lnCodCon As Integer

                ' Column 0 of the contact grid holds the contact key that the DELETE below matches
                ' as SeqCon; with no current cell lnCodCon stays 0 and the block is skipped.
                If sprContato.CurrentCell IsNot Nothing Then lnCodCon = Val(sprContato.Item(0, sprContato.CurrentCell.RowIndex).Value)

                ' The Integer is tested as a Boolean, so any nonzero key passes.
                If lnCodCon Then
                    If MsgBox("Confirma a exclusão deste contato ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        'Verifica se ha eventos relacionado com esse contado
                        snSQL = "SELECT COUNT(*) AS Qtde FROM EveEvento WHERE TipMov = '" & "CLI" & "' AND CodMov = " & Str(mnCodCli) & " AND CodSol = " & Str(lnCodCon) & " "
                        ' Counts this customer's events (TipMov 'CLI', CodMov = customer) whose
                        ' CodSol points at the contact, so they can be moved to another contact
                        ' before it is deleted.
                        If gSubOpenDynaset(cn, snSQL, rx, 0) Then
                            If rx.Read Then
                                If gFunMostra(rx, "Qtde", 0) > 0 Then
                                    ' Answering No closes the reader and the connection and leaves
                                    ' the contact and its events untouched.
                                    If MsgBox("Existe(m) " & Str(gFunMostra(rx, "Qtde", 0)) & " Eventos relacionados a ele, deseja excluir assim mesmo ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                        rx.Close()
                                        cn.Close()
                                        Exit Sub
                                    End If
                                    ' An open SqlDataReader keeps the connection busy, so it is
                                    ' closed before cn is reused for the UPDATE and DELETE.
                                    rx.Close()
                                    'Solicita q o contato seja substituido
                                    frmGENSubst.mnCodDest = 0
                                    ' The substitution dialog receives the old contact key and
                                    ' name. Its lookup box searches only this customer's StContato
                                    ' rows by Nome and returns SeqCon, so the replacement is
                                    ' always a contact of the same customer.
                                    frmGENSubst.mnCodOrig = lnCodCon
                                    frmGENSubst.txtPalOrig.Text = sprContato.Item(1, sprContato.CurrentCell.RowIndex).Value
                                    'Faz a pesquisa no banco
                                    frmGENSubst.txtPalDest.Connect = gConnectSys
                                    frmGENSubst.txtPalDest.SQL = "SELECT * FROM StContato WHERE SeqCli = " & Trim(mnCodCli) & " "
                                    frmGENSubst.txtPalDest.CampoPesquisa = "Nome"
                                    frmGENSubst.txtPalDest.CampoCodigo = "SeqCon"
                                    frmGENSubst.txtPalDest.FlaNoMatch = False
                                    frmGENSubst.ShowDialog()

                                    ' Cancelling the substitution stops the whole deletion; events
                                    ' keep their link and the contact row stays.
                                    If frmGENSubst.mnCancel Then
                                        cn.Close()
                                        Exit Sub
                                    Else
                                        'Muda o nome do contato destino no link do evento
                                        snSQL = "UPDATE EveEvento SET CodSol = " & Str(frmGENSubst.mnCodDest) & " WHERE TipMov = '" & "CLI" & "' AND CodMov = " & Str(mnCodCli) & " AND CodSol = " & Str(lnCodCon) & "  "
                                        ' Every event of this customer linked to the old contact
                                        ' is relinked to the contact chosen in the dialog.
                                        gFunExeSQL(cn, snSQL, False, "")
                                    End If

                                Else
                                    rx.Close()
                                End If
                            End If
                        End If


                        'Exclui o contato
                        snSQL = ""
                        ' This delete is reached when there were no linked events, when the reader
                        ' could not be opened, or after the relink. The grid row is removed only
                        ' when gFunExeSQL returns True, which keeps the grid and the table in
                        ' step.
                        snSQL = snSQL + "DELETE  "
                        snSQL = snSQL + "   StContato "
                        snSQL = snSQL + "WHERE "
                        snSQL = snSQL + "   SeqCli = " + Trim(mnCodCli) + " AND "
                        snSQL = snSQL + "   SeqCon = " + Trim(lnCodCon) + " "
                        If gFunExeSQL(cn, snSQL, False, "") Then
                            sprContato.Rows.RemoveAt(sprContato.CurrentCell.RowIndex)
                        End If

                    End If
                End If


            Case 1
                Dim lnSeqReg As Integer
                ' Event deletion needs a loaded customer and a nonzero SeqReg in column 6 of the
                ' current event row; rows holding 0 there are left alone.
                If mnCodCli Then
                    lnSeqReg = sprEvento.CurrentCell.RowIndex
                    If Val(sprEvento.Item(6, lnSeqReg).Value) <> 0 Then
                        If MsgBox("Deseja excluir este evento ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                            'Exclui o evento
                            snSQL = "DELETE EveEvento WHERE SeqReg = " & Str(Val(sprEvento.Item(6, lnSeqReg).Value)) & " "

                            ' lnSeqReg is the grid row index, while the key sent to the database
                            ' comes from column 6 of that row.
                            If gFunExeSQL(cn, snSQL, False, "") Then
                                sprEvento.Rows.RemoveAt(lnSeqReg)
                            End If

                        End If
                    End If
                End If
        End Select
        ' Both branches fall through to here, so the connection opened at the top is closed once
        ' for either button.
        cn.Close()

    End Sub

    Private Sub cmdDetCli_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetCli.Click

    End Sub

    ''' <summary>
    ''' Copies the note's text and ReadOnly state into the modal editor, with a white background
    ''' only when editing is allowed and the parent's colour otherwise. The text is copied back only
    ''' when the dialog was not cancelled.
    ''' </summary>
    Private Sub cmdDetObs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetObs.Click
        frmCLIObsCom.txtObsCom.BackColor = IIf(Not txtObsCom.ReadOnly, Color.White, frmCLIObsCom.txtObsCom.Parent.BackColor)
        frmCLIObsCom.txtObsCom.ReadOnly = txtObsCom.ReadOnly
        frmCLIObsCom.txtObsCom.Text = txtObsCom.Text
        frmCLIObsCom.ShowDialog()
        If frmCLIObsCom.mnCancel Then Exit Sub
        txtObsCom.Text = frmCLIObsCom.txtObsCom.Text
    End Sub

    ''' <summary>
    ''' Uses the same sender-name dispatch as the delete handler: index 0 reads the selected contact
    ''' key and index 1 does nothing.
    ''' </summary>
    Private Sub cmdEdtIt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdtIt_0.Click, cmdEdtIt_1.Click


        Dim lnCodCon As Integer
        Dim rx As SqlDataReader = Nothing

        Dim cn As New SqlConnection

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Select Case Val(Strings.Right(sender.name, 1))

            Case 0
                ' The empty check comes before CurrentCell is read on the next line, and the
                ' connection is closed on that early return.
                If sprContato.RowCount = 0 Then cn.Close() : Exit Sub
                lnCodCon = Val(sprContato.Item(0, sprContato.CurrentCell.RowIndex).Value)
                If lnCodCon Then

                End If

            Case 1

        End Select
        cn.Close()

    End Sub

    ''' <summary>
    ''' Runs only with a customer loaded and after confirmation. The address rows and the customer
    ''' row are removed in one batch through gFunExecutaSQL. On success the search and key fields
    ''' are cleared, the screen and grids are reset, and the contact and quote lists are refreshed.
    ''' </summary>
    Private Sub cmdExcluir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExcluir.Click

        If mnCodCli Then
            If MsgBox("Confirma a exclusão", vbQuestion Or vbYesNo) = vbYes Then

                Dim snSQL As String
                snSQL = ""


                ' The customer's stClienteEnd rows are deleted before its stCliente row, and both
                ' statements share one string separated by a space.
                snSQL = snSQL + "DELETE stClienteEnd WHERE SeqCli = " & Str(mnCodCli) & " "
                snSQL = snSQL + "DELETE stCliente WHERE stCliente.SeqReg = " & Str(mnCodCli) & " "
                If gFunExecutaSQL(snSQL, True, "") Then
                    txtPesquisa.Text = ""
                    txtCodCli.Text = ""
                    txtNomCli.Text = ""
                    'Limpa os campos
                    mSubLimpaTelaCliente(mnCodCli, mnSeqAtv, False)
                    'delete grid eventos
                    sprEvento.Rows.Clear()

                    sprItens.Rows.Clear()
                    sprMovFinanceiro.Rows.Clear()

                    'delete grid contato

                    mSubMostraContato()

                    'limpar combos das extractor

                    EXT_LimpaCampo()

                    mSubMostraOrcas("")

                    ' The key is zeroed only after the reset and refresh calls, so those calls
                    ' still receive the deleted customer's key. From here on the mnCodCli checks
                    ' in the other handlers stop them.
                    mnCodCli = 0

                    mSubRecount()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cycles the display format of a pair of DateTimePickers in pnlFixoExt: dd/MM/yyyy, then
    ''' dd/MM, then MM/yyyy, then back. Mid from character 13 drops a 12-character prefix from the
    ''' sender's name, so a name ending in "Dta1" uses Ext_Txt_Dta1 and Ext_Txt_ate_Dta1.
    ''' </summary>
    Private Sub cmdFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'PARA O FUNCIONAMENTO DESTA FUNCAO 2 COSAS O TAG DO TXT_INI E TXT_ATE DEVE SER "Ext_Txt_Dta1"
        Dim snCampo As String
        snCampo = Mid(sender.Name, 13)

        Dim lnTxt_ini As DateTimePicker
        Dim lnTxt_ate As DateTimePicker

        lnTxt_ini = pnlFixoExt.Controls("Ext_Txt_" & snCampo)
        lnTxt_ate = pnlFixoExt.Controls("Ext_Txt_ate_" & snCampo)

        'SO TRABALHA COM DATA
        If lnTxt_ini.Tag = "dd/MM/yyyy" Then
            ' Tag holds the current format, and any other Tag value, including an empty one, falls
            ' to the Else branch and restarts at dd/MM/yyyy.
            lnTxt_ini.Tag = "dd/MM"
            lnTxt_ate.Tag = "dd/MM"
            ' A picker whose CustomFormat is a single space keeps it, so a blank picker stays
            ' blank and only its Tag records the new format.
            If lnTxt_ini.CustomFormat <> " " Then
                lnTxt_ini.CustomFormat = "dd/MM"
            End If
            If lnTxt_ate.CustomFormat <> " " Then
                lnTxt_ate.CustomFormat = "dd/MM"
            End If
        ElseIf lnTxt_ini.Tag = "dd/MM" Then
            lnTxt_ini.Tag = "MM/yyyy"
            lnTxt_ate.Tag = "MM/yyyy"
            If lnTxt_ini.CustomFormat <> " " Then
                lnTxt_ini.CustomFormat = "MM/yyyy"
            End If
            If lnTxt_ate.CustomFormat <> " " Then
                lnTxt_ate.CustomFormat = "MM/yyyy"
            End If
        Else
            lnTxt_ini.Tag = "dd/MM/yyyy"
            lnTxt_ate.Tag = "dd/MM/yyyy"
            If lnTxt_ini.CustomFormat <> " " Then
                lnTxt_ini.CustomFormat = "dd/MM/yyyy"
            End If
            If lnTxt_ate.CustomFormat <> " " Then
                lnTxt_ate.CustomFormat = "dd/MM/yyyy"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the report chooser and keeps laRela parallel to its items. Each entry is "relCliente",
    ''' "P" plus the listing key, "C" plus the key, or the bare key, and the chosen entry decides
    ''' how the report is printed and which WHERE text it gets.
    ''' </summary>
    Private Sub cmdImprime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprime.Click


        Dim snSQL As String = ""
        Dim rx As SqlDataReader = Nothing
        Dim laRela() As String
        Dim lnAlt As Integer
        Dim lnLarg As Integer

        Dim cn As New SqlConnection

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' Controle de Relatoriom
        ReDim laRela(0)

        frmPRTSeleciona.lstListagem.Items.Clear()
        If Dir(My.Application.Info.DirectoryPath & "\relCliente.PRT") <> "" Then
            frmPRTSeleciona.lstListagem.Items.Add("Ficha Cadastral")
            ' The array starts with one slot and grows by one for each item added, so it is always
            ' one longer than the list; items are stored at Count - 1, which keeps each index
            ' aligned with its list item.
            ReDim Preserve laRela(UBound(laRela) + 1)
            laRela(frmPRTSeleciona.lstListagem.Items.Count - 1) = "relCliente"
        End If

        ' LIKE matches Hab containing CLI, CL1 or CLP anywhere, but the prefix is chosen by exact
        ' equality below, so other matching Hab values get the bare key.
        snSQL = "SELECT * FROM SysListagem WHERE Hab like '%CLI%' OR Hab like '%CL1%' OR Hab like '%CLP%' ORDER BY Seq "
        If gSubOpenDynaset(cn, snSQL, rx, 0) Then
            While rx.Read
                frmPRTSeleciona.lstListagem.Items.Add(gFunMostra(rx, "Descricao", ""))
                ReDim Preserve laRela(UBound(laRela) + 1)
                If gFunMostra(rx, "Hab", "") = "CLP" Then
                    ' Str puts a leading space before a positive number; SeqReg 12 becomes "P 12",
                    ' and Mid(…, 2) later yields " 12".
                    laRela(frmPRTSeleciona.lstListagem.Items.Count - 1) = "P" & Str(gFunMostra(rx, "SeqReg", 0))
                ElseIf gFunMostra(rx, "Hab", "") = "CL1" Then
                    laRela(frmPRTSeleciona.lstListagem.Items.Count - 1) = "C" & Str(gFunMostra(rx, "SeqReg", 0))
                Else
                    laRela(frmPRTSeleciona.lstListagem.Items.Count - 1) = Str(gFunMostra(rx, "SeqReg", 0))
                End If
            End While
            rx.Close()
        End If


        'Abre o Form Listagem CLI para solicitar o tipo de Relatorio
        Dim laRetang As Rectangle
        ' Converting an empty Rectangle gives the button's top-left corner in screen coordinates,
        ' so the chooser opens just below the button.
        laRetang = cmdImprime.RectangleToScreen(laRetang)
        lnAlt = laRetang.Top
        lnLarg = laRetang.Left

        'Calculo onde o Form vai ser posicionado
        frmPRTSeleciona.Left = lnLarg
        frmPRTSeleciona.Top = lnAlt + cmdImprime.Height
        frmPRTSeleciona.ShowDialog()

        If frmPRTSeleciona.mnCancel Then cn.Close() : Exit Sub

        If UCase(laRela(frmPRTSeleciona.lstListagem.SelectedIndex)) = UCase("relCliente") Then
            ' The file-based report receives "customer;contact", with the contact key taken from
            ' txtContatoPes.Tag.
            gSubImprimeConf(gdbsys, My.Application.Info.DirectoryPath & "\relCliente.PRT", Trim(mnCodCli) + ";" + Trim(Val(txtContatoPes.Tag)), "Printer")
        ElseIf Mid(laRela(frmPRTSeleciona.lstListagem.SelectedIndex), 1, 1) = "P" Then
            'o IF abaixo verifica se no campo de pesquisa do padrao GENERICO já não foi selecionado o cliente
            If Trim(gsFiltroCli) <> "" Or Trim(gsFiltroCon) <> "" Then
                ' Each optional piece ends in "AND ", and the cut below removes the last four
                ' characters. With no optional filters the text "WHERE    StMovPedVenda.FlaOrc = 1
                ' AND " becomes "WHERE    StMovPedVenda.FlaOrc = 1 ".
                snSQL = ""
                snSQL = snSQL + "WHERE "

                snSQL = snSQL + "   StMovPedVenda.FlaOrc = 1 AND "
                If gsFiltroOrc <> "" Then
                    snSQL = snSQL + "   " + gsFiltroOrc + " AND "
                End If

                If gsFiltroVen <> "" Then
                    snSQL = snSQL + "   " + gsFiltroVen + " AND "
                End If

                If gsFiltroCli <> "" Then
                    snSQL = snSQL + "   EXISTS "
                    snSQL = snSQL + "   ( "
                    snSQL = snSQL + "      SELECT "
                    snSQL = snSQL + "         * "
                    snSQL = snSQL + "      FROM "
                    snSQL = snSQL + "         StCliente A "
                    snSQL = snSQL + "      WHERE "
                    snSQL = snSQL + "         stMovPedVenda.SeqCli = A.SeqReg AND "
                    snSQL = snSQL + "         " + gsFiltroCli + " "
                    snSQL = snSQL + "   ) "
                    snSQL = snSQL + "   AND "
                End If

                snSQL = Mid(snSQL, 1, Len(snSQL) - 4)
                ' The "P" is stripped, so the printer gets the listing key and the quote filter.
                gSubImprimeConfDB(gdbsys, Mid(laRela(frmPRTSeleciona.lstListagem.SelectedIndex), 2), snSQL)
            Else
                ' não tem filtro
                snSQL = ""
                snSQL = snSQL + "WHERE "
                ' With no filters the WHERE still keeps only rows with FlaOrc = 1, and printing
                ' happens only after confirmation.
                snSQL = snSQL + "   StMovPedVenda.FlaOrc = 1 "

                If MsgBox("Nao tem nenhum filtro definido o sistema vai imprimir todos os clientes confirma ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    gSubImprimeConfDB(gdbsys, Mid(laRela(frmPRTSeleciona.lstListagem.SelectedIndex), 2), snSQL)
                End If
            End If
        ElseIf Mid(laRela(frmPRTSeleciona.lstListagem.SelectedIndex), 1, 1) = "C" Then
            ' The customer listing uses only gsFiltroCli; the cut turns "WHERE    f    AND " into
            ' "WHERE    f    ". With no filter and confirmation, an empty WHERE string is passed.
            If Trim(gsFiltroCli) <> "" Then
                snSQL = ""
                snSQL = snSQL + "WHERE "

                If gsFiltroCli <> "" Then
                    snSQL = snSQL + "   " + gsFiltroCli + " "
                    snSQL = snSQL + "   AND "
                End If

                snSQL = Mid(snSQL, 1, Len(snSQL) - 4)
                gSubImprimeConfDB(gdbsys, Mid(laRela(frmPRTSeleciona.lstListagem.SelectedIndex), 2), snSQL)
            Else
                If MsgBox("Nao tem nenhum filtro definido o sistema vai imprimir todos os clientes confirma ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    gSubImprimeConfDB(gdbsys, Mid(laRela(frmPRTSeleciona.lstListagem.SelectedIndex), 2), "")
                End If
            End If

        Else
            ' Contact listing: the contact filter and a customer EXISTS subquery joined on
            ' StContato.SeqCli. The bare-key entry is passed whole, leading space included.
            If Trim(gsFiltroCli) <> "" Or Trim(gsFiltroCon) <> "" Then
                snSQL = ""
                snSQL = snSQL + "WHERE "
                If gsFiltroCon <> "" Then
                    snSQL = snSQL + "   " + gsFiltroCon + " AND "
                End If

                If gsFiltroCli <> "" Then
                    snSQL = snSQL + "   EXISTS "
                    snSQL = snSQL + "   ( "
                    snSQL = snSQL + "      SELECT "
                    snSQL = snSQL + "         * "
                    snSQL = snSQL + "      FROM "
                    snSQL = snSQL + "         StCliente A "
                    snSQL = snSQL + "      WHERE "
                    snSQL = snSQL + "         StContato.SeqCli = A.SeqReg AND "
                    snSQL = snSQL + "         " + gsFiltroCli + " "
                    snSQL = snSQL + "   ) "
                    snSQL = snSQL + "   AND "
                End If

                ' gsFiltroCon is added with a trailing "AND ", so the cut removes only that
                ' "AND " when it is the last piece.
                snSQL = Mid(snSQL, 1, Len(snSQL) - 4)
                gSubImprimeConfDB(gdbsys, laRela(frmPRTSeleciona.lstListagem.SelectedIndex), snSQL)
            Else
                ' não tem filtro
                If MsgBox("Nao tem nenhum filtro definido o sistema vai imprimir todos os clientes confirma ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    gSubImprimeConfDB(gdbsys, laRela(frmPRTSeleciona.lstListagem.SelectedIndex), "")
                End If
            End If
        End If

        ' Closes the connection on every normal path after the chooser; a cancelled chooser has
        ' already closed it and returned.
        cn.Close()

    End Sub

    Private Sub cmdListaProc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdListaProc.Click
        Dim rx As SqlDataReader = Nothing
        Dim snSQL As String

        If sprProcesso.Visible Then
            sprProcesso.Visible = False
            Exit Sub
        End If

        Dim cn As New SqlConnection

        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try


        sprProcesso.Rows.Clear()
        sprProcesso.Rows.Add()
        sprProcesso.Item(0, 0).Value = ""
        sprProcesso.Item(1, 0).Value = ""
        sprProcesso.Item(2, 0).Value = ""
        sprProcesso.Item(3, 0).Value = "<<Todos Processos>>"

        snSQL = ""
        snSQL = snSQL & "SELECT "
        snSQL = snSQL & "   EveProcesso.SeqReg, "
        snSQL = snSQL & "   EveProcesso.DesPro, "
        snSQL = snSQL & "   EveProcesso.DtaAbe, "
        snSQL = snSQL & "   EveProcesso.DtaFec "
        snSQL = snSQL & "FROM "
        snSQL = snSQL & "   EveProcesso "
        snSQL = snSQL & "WHERE "
        snSQL = snSQL & "   EveProcesso.TipMov = '" & "CLI" & "' AND "
        snSQL = snSQL & "   EveProcesso.CodMov =  " & Str(mnCodCli) & " "
        snSQL = snSQL & "ORDER BY "
        ' Open processes (FlaFec null or 0) come before closed ones, and within each group rows
        ' are newest first by close date, or by open date when there is none.
        snSQL = snSQL & "   COALESCE(FlaFec, 0 ) , "
        snSQL = snSQL & "   COALESCE(DtaFec, DtaAbe ) DESC "

        If gSubOpenDynaset(cn, snSQL, rx, 0) Then
            While rx.Read
                Dim lnLinha As Integer

                sprProcesso.Rows.Add()
                lnLinha = sprProcesso.RowCount - 1
                sprProcesso.Item(0, lnLinha).Value = gFunMostra(rx, "SeqReg", 0)
                sprProcesso.Item(1, lnLinha).Value = Format(gFunMostra(rx, "DtaAbe", Now), "dd/MM/yy HH:mm")

                ' A null close date is tested directly so an open process shows an empty column
                ' instead of the result of gFunMostra with its Now default.
                If VarType(rx.Item("DtaFec")) = VariantType.Null Then
                    sprProcesso.Item(2, lnLinha).Value = ""
                Else
                    sprProcesso.Item(2, lnLinha).Value = Format(gFunMostra(rx, "DtaFec", Now), "dd/MM/yy HH:mm")
                End If
                sprProcesso.Item(3, lnLinha).Value = gFunMostra(rx, "DesPro", "")
                ' The row matching mnCodPro becomes the current cell, so the process already
                ' selected is highlighted when the list reopens.
                If gFunMostra(rx, "SeqReg", 0) = mnCodPro Then
                    sprProcesso.CurrentCell = sprProcesso.Item(1, lnLinha)
                End If

            End While
            rx.Close()
        End If

        sprProcesso.Visible = True

        cn.Close()

    End Sub

    ''' <summary>
    ''' Needs a loaded customer and lists LogOperacao rows for table StCliente with this key, newest
    ''' first.
    ''' </summary>
    Private Sub cmdLogOper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogOper.Click
        If mnCodCli Then
            Dim snSQLn As String = ""

            snSQLn = ""
            snSQLn = snSQLn + "SELECT "
            snSQLn = snSQLn + "   Data, "
            snSQLn = snSQLn + "   CodOpr, "
            snSQLn = snSQLn + "   Descricao, "
            snSQLn = snSQLn + "   IdeUsu AS IdeUsu "
            snSQLn = snSQLn + "FROM "
            snSQLn = snSQLn + "   LogOperacao "
            snSQLn = snSQLn + "WHERE "
            snSQLn = snSQLn + "   CodTab = 'StCliente' AND "
            snSQLn = snSQLn + "   SeqReg = " + Trim(mnCodCli) + " "
            snSQLn = snSQLn + "ORDER BY "
            snSQLn = snSQLn + "   Data DESC "

            Dim snGrade As String
            snGrade = ""
            ' Each column spec has four fields separated by semicolons: title, width, alignment
            ' code and format. They follow the SELECT order, so Data is shown as dd/MM/yy HH:mm.
            snGrade = snGrade & "Data/Hora;7;L;dd/MM/yy HH:mm;"
            snGrade = snGrade & "Oper;5;L;;"
            snGrade = snGrade & "Descricao;30;L*;;"
            snGrade = snGrade & "Usuário;4;L;;"
            gSubMostraQuery(snSQLn, False, "Log de Operações", snGrade)

        End If

    End Sub

End Class
