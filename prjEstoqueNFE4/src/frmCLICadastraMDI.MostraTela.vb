' Switches the client form between editing and read-only, and loads one client record onto it.
' mSubHabilitaCadCliente takes a single flag, narrows it with permission checks
' (gFunPegaHabilitacao) and global parameters, and sets ReadOnly/Locked/Enabled, TabStop and
' BackColor on the three address tabs and on named fields. gSubMostraTela opens a connection and
' stores the client key in mnCodCli. For key 0 it clears the screen. Otherwise it syncs the scroll
' bar and calls mSubMostraTelaCliente, then runs one joined query for salespeople, history and
' branch, and finally refreshes contacts and the selected tab.
Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' vHab True makes the client fields editable; False turns them into read-only display fields.
    ''' </summary>
    Public Sub mSubHabilitaCadCliente(ByVal vHab As Boolean)
        Dim vCor As Color
        Dim vHabLimCre As Boolean

        ' The credit-limit permission is read once and narrows only txtVlrLimite. With vHab True
        ' and permission False, the field gets ReadOnly True, TabStop False and the pnlEdicao
        ' colour.
        vHabLimCre = gFunPegaHabilitacao("CLILIM", 0)
        ' The search box takes the opposite state. While editing it is locked and coloured like
        ' the command panel; otherwise it is editable and white.
        txtPesquisa.Locked = vHab
        txtPesquisa.BackColor = IIf(vHab = False, Color.White, pnlComando.BackColor)
        txtPesquisa.TabStop = Not vHab
        ' Read-only controls on the tabs take the background of Tab_end_fat so they blend in;
        ' editable ones turn white.
        If vHab = True Then
            vCor = Color.White
        Else
            vCor = Tab_end_fat.BackColor
        End If

        ' Controls lists only direct children, and only TextBox, MaskedTextBox and LansavanCombo30 are
        ' changed; other controls on the tabs keep their state.
        For Each mnControle As Control In Tab_end_fat.Controls
            ' MaskedTextBox needs its own branch because it does not derive from TextBox. The
            ' assignments rely on implicit narrowing, which compiles only with Option Strict Off.
            If TypeOf mnControle Is TextBox Then
                Dim txt As TextBox
                txt = mnControle
                txt.ReadOnly = Not vHab
                txt.TabStop = vHab
                txt.BackColor = vCor
            ElseIf TypeOf mnControle Is MaskedTextBox Then
                Dim txt As MaskedTextBox
                txt = mnControle
                txt.ReadOnly = Not vHab
                txt.TabStop = vHab
                txt.BackColor = vCor
            ElseIf TypeOf mnControle Is ixdeZa.LansavanCombo30 Then
                Dim cbo As ixdeZa.LansavanCombo30
                cbo = mnControle
                cbo.Locked = Not vHab
                cbo.TabStop = vHab
                cbo.BackColor = vCor
            End If
        Next

        ' Same pass over Tab_end_ent, still using the colour taken from Tab_end_fat.
        For Each mnControle As Control In Tab_end_ent.Controls
            If TypeOf mnControle Is TextBox Then
                Dim txt As TextBox
                txt = mnControle
                txt.ReadOnly = Not vHab
                txt.TabStop = vHab
                txt.BackColor = vCor
            ElseIf TypeOf mnControle Is MaskedTextBox Then
                Dim txt As MaskedTextBox
                txt = mnControle
                txt.ReadOnly = Not vHab
                txt.TabStop = vHab
                txt.BackColor = vCor
            ElseIf TypeOf mnControle Is ixdeZa.LansavanCombo30 Then
                Dim cbo As ixdeZa.LansavanCombo30
                cbo = mnControle
                cbo.Locked = Not vHab
                cbo.TabStop = vHab
                cbo.BackColor = vCor
            End If
        Next

        ' Same pass over Tab_end_cob.
        For Each mnControle As Control In Tab_end_cob.Controls
            If TypeOf mnControle Is TextBox Then
                Dim txt As TextBox
                txt = mnControle
                txt.ReadOnly = Not vHab
                txt.TabStop = vHab
                txt.BackColor = vCor
            ElseIf TypeOf mnControle Is MaskedTextBox Then
                Dim txt As MaskedTextBox
                txt = mnControle
                txt.ReadOnly = Not vHab
                txt.TabStop = vHab
                txt.BackColor = vCor
            ElseIf TypeOf mnControle Is ixdeZa.LansavanCombo30 Then
                Dim cbo As ixdeZa.LansavanCombo30
                cbo = mnControle
                cbo.Locked = Not vHab
                cbo.TabStop = vHab
                cbo.BackColor = vCor
            End If
        Next
        ' From here on, the read-only colour is the edit panel's, because the remaining fields sit
        ' on pnlEdicao.
        If vHab = True Then
            vCor = Color.White
        Else
            vCor = pnlEdicao.BackColor
        End If

        txtCodFreCli.ReadOnly = Not vHab
        txtNomFreCli.Locked = Not vHab
        cboRegTrib.Enabled = vHab
        txtVlrLimite.ReadOnly = Not (vHab And vHabLimCre)
        txtVlrDesCta.ReadOnly = Not vHab
        txtCodAtv.ReadOnly = Not vHab
        txtNomAtv.Locked = Not vHab
        txtCodOri.ReadOnly = Not vHab
        txtDesOri.Locked = Not vHab
        txtColCodHis.ReadOnly = Not vHab
        txtColHisDesc.Locked = Not vHab

        txtCodFreCli.BackColor = vCor
        txtNomFreCli.BackColor = vCor
        cboRegTrib.BackColor = vCor
        ' Without the permission, the credit limit keeps the panel colour even in edit mode. With
        ' it, the field follows vCor like its neighbours.
        txtVlrLimite.BackColor = IIf(vHabLimCre, vCor, pnlEdicao.BackColor)
        txtVlrDesCta.BackColor = vCor
        txtCodAtv.BackColor = vCor
        txtNomAtv.BackColor = vCor
        txtCodOri.BackColor = vCor
        txtDesOri.BackColor = vCor
        txtColCodHis.BackColor = vCor
        txtColHisDesc.BackColor = vCor

        txtCodFreCli.TabStop = vHab
        txtNomFreCli.TabStop = vHab
        cboRegTrib.TabStop = vHab
        txtVlrLimite.TabStop = vHab And vHabLimCre
        txtVlrDesCta.TabStop = vHab
        txtCodAtv.TabStop = vHab
        txtNomAtv.TabStop = vHab
        txtCodOri.TabStop = vHab
        txtDesOri.TabStop = vHab
        txtColCodHis.TabStop = vHab
        txtColHisDesc.TabStop = vHab

        ' The price table becomes editable only when editing and mnFlaTabPre are both true. Inside
        ' this branch the IIf always yields White.
        If vHab = True And mnFlaTabPre Then
            cboTabPreco.Enabled = vHab
            cboTabPreco.BackColor = IIf(vHab = True, Color.White, pnlEdicao.BackColor)
            cboTabPreco.TabStop = vHab
        Else
            cboTabPreco.Enabled = False
            cboTabPreco.BackColor = pnlEdicao.BackColor
            cboTabPreco.TabStop = False
        End If

        ' With gParFilialCentral = 2 and vHab True, the branch combo is skipped and keeps its
        ' previous state. With vHab False, it is always disabled.
        If gParFilialCentral <> 2 Or vHab = False Then
            cboFilial.Enabled = vHab
            cboFilial.BackColor = IIf(vHab = True, Color.White, pnlEdicao.BackColor)
            cboFilial.TabStop = vHab
        End If

        ' Each salesperson slot needs its own permission plus vHab; otherwise it is forced
        ' read-only. VB And does not short-circuit, so the permission is queried even when vHab is
        ' False.
        If gFunPegaHabilitacao("CLIVD0", 0) And vHab = True Then
            txtCodVend_0.ReadOnly = Not vHab
            txtNomVend_0.Locked = Not vHab
            txtCodVend_0.TabStop = vHab
            txtNomVend_0.TabStop = vHab
            txtCodVend_0.BackColor = IIf(vHab = True, Color.White, Tab_end_fat.BackColor)
            txtNomVend_0.BackColor = IIf(vHab = True, Color.White, Tab_end_fat.BackColor)
        Else
            txtCodVend_0.ReadOnly = True
            txtNomVend_0.Locked = True
            txtCodVend_0.TabStop = False
            txtNomVend_0.TabStop = False
            txtNomVend_0.BackColor = txtNomVend_0.Parent.BackColor
            txtCodVend_0.BackColor = txtNomVend_0.Parent.BackColor
        End If

        ' When gParQtdVendedor is 2, slot 1 is left exactly as it was. Slot 2 below is handled
        ' either way.
        If Not gParQtdVendedor = 2 Then
            If gFunPegaHabilitacao("CLIVD1", 0) And vHab = True Then
                txtCodVend_1.ReadOnly = Not vHab
                txtNomVend_1.Locked = Not vHab
                txtCodVend_1.TabStop = vHab
                txtNomVend_1.TabStop = vHab
                txtCodVend_1.BackColor = IIf(vHab = True, Color.White, pnlEdicao.BackColor)
                txtNomVend_1.BackColor = IIf(vHab = True, Color.White, pnlEdicao.BackColor)
            Else
                txtCodVend_1.ReadOnly = True
                txtNomVend_1.Locked = True
                txtCodVend_1.TabStop = False
                txtNomVend_1.TabStop = False
                txtCodVend_1.BackColor = pnlEdicao.BackColor
                txtNomVend_1.BackColor = pnlEdicao.BackColor
            End If
        End If

        If gFunPegaHabilitacao("CLIVD2", 0) And vHab = True Then
            txtCodVend_2.ReadOnly = Not vHab
            txtNomVend_2.Locked = Not vHab
            txtCodVend_2.TabStop = vHab
            txtNomVend_2.TabStop = vHab
            txtNomVend_2.BackColor = IIf(vHab = True, Color.White, pnlEdicao.BackColor)
            txtCodVend_2.BackColor = IIf(vHab = True, Color.White, pnlEdicao.BackColor)
        Else
            txtCodVend_2.ReadOnly = True
            txtNomVend_2.Locked = True
            txtCodVend_2.TabStop = False
            txtNomVend_2.TabStop = False
            txtNomVend_2.BackColor = pnlEdicao.BackColor
            txtCodVend_2.BackColor = pnlEdicao.BackColor
        End If

        txtSaldoIni.ReadOnly = IIf(vHab = True, False, True)
        txtSaldoIni.TabStop = vHab
        txtSaldoIni.BackColor = IIf(vHab = True, Color.White, txtSaldoIni.Parent.BackColor)

        txtObsCom.ReadOnly = Not vHab
        chkFlaRest.Enabled = vHab
        txtObsCom.TabStop = vHab
        chkFlaRest.TabStop = vHab
        ' The read-only colour comes from txtObsCom on frmCLIObsCom's default instance, not from a
        ' control of this form.
        txtObsCom.BackColor = IIf(vHab = True, Color.White, frmCLIObsCom.txtObsCom.Parent.BackColor)
        ' vCor is the pnlEdicao colour here, so the checkbox matches the panel when read-only.
        chkFlaRest.BackColor = vCor
    End Sub

#Region " EXTENSAO DE CLIENTE "


    ''' <summary>
    ''' vCodReg is the client key (stCliente.SeqReg). A value of 0 blanks the form instead of
    ''' loading a record.
    ''' </summary>
    Public Sub gSubMostraTela(ByVal vCodReg As Integer)
        Dim vConn As New SqlClient.SqlConnection
        Dim vSql As String
        Dim vRs As SqlClient.SqlDataReader = Nothing

        ' If the connection fails, the message is shown and the method returns before any form
        ' state changes, so mnCodCli keeps its previous client.
        Try
            vConn = New SqlClient.SqlConnection(gConnectSys)
            vConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' Loading a client resets the process filter to "all": mnCodPro 0 and mnTipPro empty.
        mnCodCli = vCodReg
        mnCodPro = 0
        mnTipPro = ""
        lblProcesso.Text = "<<Todos Processos>>"

        ' Trim(0) converts the number to the text "0" for the record counter.
        If vCodReg = 0 Then
            gSubLimpaTela()
            lblRecCur.Text = Trim(0)
            Cursor.Current = Cursors.Default
            vConn.Close()
            Exit Sub
        End If

        ' The scroll bar is synced only while a client filter is active. Its Tag holds
        ' "NaoProcura" only during this Value change and then returns to "Edita", so code reacting
        ' to the scroll bar can tell the two apart.
        If gsFiltroCli <> "" Then
            lblRecCur.Text = Trim(gsRecordCli_cur)
            VScroll1.Tag = "NaoProcura"
            VScroll1.Value = gsRecordCli_cur
            VScroll1.Refresh()
            VScroll1.Tag = "Edita"
        End If

        ' The main fields are filled first. The query below then overwrites the salesperson,
        ' discount and branch fields.
        mSubMostraTelaCliente(mnCodCli, mnSeqAtv, False, False)  'Rest120312

        'Dados Extras
        vSql = ""
        ' LEFT JOINs still return the client row when history, salespeople or branch are missing.
        ' SysFuncionario is joined three times under aliases, one per salesperson slot, and the
        ' aliased columns (CodFunc1, NomFunc2…) match the reads below.
        vSql = vSql & "SELECT "
        vSql = vSql & "   stCliente.*, "
        ' The trailing comma is needed because the fixed columns follow vSqlExt.
        If Trim(vSqlExt) <> "" Then
            vSql = vSql & "   " & vSqlExt & ","
        End If
        vSql = vSql & "   SysHistorico.CodHis,  "
        vSql = vSql & "   SysHistorico.DesHis, "
        vSql = vSql & "   StCliente.SeqVend, "
        vSql = vSql & "   SysFuncionario.CodFunc, "
        vSql = vSql & "   SysFuncionario.NomFunc, "
        vSql = vSql & "   StCliente.VlrDesCta, "
        vSql = vSql & "   StCliente.SeqVend1, "
        vSql = vSql & "   SysFuncionario1.CodFunc AS CodFunc1, "
        vSql = vSql & "   SysFuncionario1.NomFunc AS NomFunc1, "
        vSql = vSql & "   StCliente.SeqVend2, "
        vSql = vSql & "   SysFuncionario2.CodFunc AS CodFunc2, "
        vSql = vSql & "   SysFuncionario2.NomFunc AS NomFunc2, "
        vSql = vSql & "   SysContaContabil.nome AS nomLoj, "
        vSql = vSql & "   stCliente.CodLoj "
        vSql = vSql & "FROM "
        vSql = vSql & "   stCliente "
        vSql = vSql & "   LEFT JOIN SysHistorico "
        vSql = vSql & "     ON SysHistorico.SeqReg = stCliente.SeqHis "
        vSql = vSql & "   LEFT JOIN SysFuncionario  "
        vSql = vSql & "     ON SysFuncionario.SeqReg = StCliente.SeqVend  "
        vSql = vSql & "   LEFT JOIN SysFuncionario SysFuncionario1 "
        vSql = vSql & "     ON SysFuncionario1.SeqReg = StCliente.SeqVend1  "
        vSql = vSql & "   LEFT JOIN SysFuncionario SysFuncionario2 "
        vSql = vSql & "     ON SysFuncionario2.SeqReg = StCliente.SeqVend2  "
        vSql = vSql & "   LEFT JOIN SysContaContabil "
        vSql = vSql & "     ON SysContaContabil.SeqReg = stCliente.CodLoj "
        vSql = vSql & "WHERE "
        ' Str gives a leading space for positive keys, for example Str(152) yields " 152", which
        ' is harmless in SQL.
        vSql = vSql & "   stCliente.SeqReg = " & Str(mnCodCli) & " "
        ' If the query fails to open, the fields below keep whatever values they already had.
        If gSubOpenDynaset(vConn, vSql, vRs, 0) = True Then

            If vRs.Read Then
                cboFilial.Text = gFunMostra(vRs, "NomLoj", "")
                ' The branch key is kept in the Tag as text, next to the displayed name.
                cboFilial.Tag = Str(gFunMostra(vRs, "CodLoj", 0))
                ' The extension fields are filled from the same reader row.
                EXT_MostraCampo(vRs)

                ' History fields are filled only when gModoContaContabil is nonzero; otherwise
                ' they are left untouched.
                If gModoContaContabil <> 0 Then
                    txtColCodHis.Text = gFunMostra(vRs, "CodHis", "")
                    txtColHisDesc.Text = gFunMostra(vRs, "DesHis", "")
                    mnMovPagTemp.SeqHis = gFunMostra(vRs, "SeqHis", 0)
                End If

                txtCodVend_0.Text = gFunMostra(vRs, "CodFunc", "")
                txtNomVend_0.Text = gFunMostra(vRs, "NomFunc", "")

                txtCodVend_1.Text = gFunMostra(vRs, "CodFunc1", "")
                txtNomVend_1.Text = gFunMostra(vRs, "NomFunc1", "")

                txtCodVend_2.Text = gFunMostra(vRs, "CodFunc2", "")
                txtNomVend_2.Text = gFunMostra(vRs, "NomFunc2", "")

                ' The Tags keep each salesperson's SeqReg, while Text shows the code and name.
                txtCodVend_0.Tag = gFunMostra(vRs, "SeqVend", 0)
                txtCodVend_1.Tag = gFunMostra(vRs, "SeqVend1", 0)
                txtCodVend_2.Tag = gFunMostra(vRs, "SeqVend2", 0)

                txtVlrDesCta.Value = gFunMostra(vRs, "VlrDesCta", 0)
            Else
                txtCodVend_0.Text = ""
                txtNomVend_0.Text = ""
                txtCodVend_0.Tag = 0

                txtCodVend_1.Text = ""
                txtNomVend_1.Text = ""
                txtCodVend_1.Tag = 0

                txtCodVend_2.Text = ""
                txtNomVend_2.Text = ""
                txtCodVend_2.Tag = 0

                txtVlrDesCta.Value = 0

            End If
            vRs.Close()
        End If

        mSubMostraContato()


        ' The tab handler is called directly so the current tab reloads its content for the new
        ' client.
        TabExtend_SelectedIndexChanged(TabExtend, New System.EventArgs)


        ' The reference date is reset to the current date and time on every load.
        txtDtaRef.Value = Now

        vConn.Close()
    End Sub


#End Region

End Class
