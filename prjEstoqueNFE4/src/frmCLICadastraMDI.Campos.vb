' Event handlers for a client registration form, covering postal-code lookup, carrier and seller
' lookup boxes, client search, and form layout. A postal code typed in an address tab is queried
' against the CEP tables in gDBCep, and the chosen street fills the state, city, district, type
' and name boxes of that same tab. Search-box Change events pass their result in Retorno and vRet1
' to vRet3, then call the matching Validating handler so that names and Tag values are filled the
' same way as when a code is typed. Each database handler opens its own connection from
' gConnectSys and closes it before returning.
Option Explicit On
Imports System.Math
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Printing

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the set of address boxes by the sender's name, so the same code serves more than one
    ''' address tab. Fields are overwritten only when a lookup returns at least one street.
    ''' </summary>
    Private Sub txtEndCEP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEndCEP.Validating, txtEndCEP_ent.Validating

        ' When gFlaCep is False, the postal-code lookup is switched off entirely and the address
        ' boxes are left as typed.
        If gFlaCep = False Then Exit Sub

        Dim vControl_Log As TextBox
        Dim vControl_Uf As ixdeZa.LansavanCombo30
        Dim vControl_Cid As ixdeZa.LansavanCombo30
        Dim vControl_Bai As ixdeZa.LansavanCombo30
        Dim vControl_End As ixdeZa.LansavanCombo30

        ' Each branch maps one postal-code box to the controls of its own tab page. A sender that
        ' matches no branch leaves all five references unset, so the method must exit before using
        ' them.
        If sender.name = "txtEndCEP" Then
            vControl_Log = Tab_end_fat.Controls("txtEndLog")
            vControl_Uf = Tab_end_fat.Controls("txtEndUF")
            vControl_Cid = Tab_end_fat.Controls("txtEndCid")
            vControl_Bai = Tab_end_fat.Controls("txtEndBai")
            vControl_End = Tab_end_fat.Controls("txtEndNom")
        ElseIf sender.name = "txtEndCEP_cob" Then
            vControl_Log = Tab_end_cob.Controls("txtEndLog_cob")
            vControl_Uf = Tab_end_cob.Controls("txtEndUF_cob")
            vControl_Cid = Tab_end_cob.Controls("txtEndCid_cob")
            vControl_Bai = Tab_end_cob.Controls("txtEndBai_cob")
            vControl_End = Tab_end_cob.Controls("txtEndNom_cob")
        ElseIf sender.name = "txtEndCEP_ent" Then
            vControl_Log = Tab_end_ent.Controls("txtEndLog_ent")
            vControl_Uf = Tab_end_ent.Controls("txtEndUF_ent")
            vControl_Cid = Tab_end_ent.Controls("txtEndCid_ent")
            vControl_Bai = Tab_end_ent.Controls("txtEndBai_ent")
            vControl_End = Tab_end_ent.Controls("txtEndNom_ent")
        Else
            Exit Sub
        End If

        Dim sSql As String
        Dim RdoCad As SqlDataReader = Nothing
        Dim sVlrCodEnd As String
        Dim vTelaDeEsolha As Integer
        Dim sDesTelaCep As String = "" +
                                    ""
        Dim sDesNumCep As String = "" +
                                   ""

        Dim frmPesquisa As New frmPRTSeleciona
        Dim strArgPRT() As String
        Dim strRetPRT() As String
        Dim strMatPRT() As String
        Dim strOrdPRT() As String
        Dim strCmpORD() As String
        Dim strCmpRet() As String

        ' Each array starts with one empty slot. On every read row the array grows by one and the
        ' row is written to index UBound - 1. After the first row UBound is 1 and the row lands at
        ' 0, so row i always sits at index i, matching the list item index, and the last slot
        ' stays empty.
        ReDim strArgPRT(0)
        ReDim strRetPRT(0)
        ReDim strMatPRT(0)
        ReDim strOrdPRT(0)
        ReDim strCmpORD(0)
        ReDim strCmpRet(0)

        ' The query runs only when the text differs from mValorOld and the unmasked value has at
        ' least five characters. Leaving the box unchanged, or typing "1234", does nothing.
        If mValorOld <> sender.text And Len(Trim(gFunGetValor_masked(sender))) >= 5 Then

            ' Marks the record as altered as soon as a lookup is attempted, even if the user later
            ' cancels the picker.
            vFlaAlt = True
            sSql = ""
            sSql = sSql + "SELECT "
            sSql = sSql + "   CEP_LOG.UF_LOG, "
            sSql = sSql + "   CEP_LOC.NOME_LOCAL, "
            sSql = sSql + "   CEP_BAI.EXTENSO_BAI , "
            sSql = sSql + "   CEP_TIT.ABREV_TIPO, "
            sSql = sSql + "   CEP_LOG.NOME_LOG , "
            sSql = sSql + "   CEP_LOG.CEP8_LOG  "
            sSql = sSql + "FROM "
            sSql = sSql + "   CEP_LOG "
            sSql = sSql + "   LEFT JOIN CEP_TIT "
            sSql = sSql + "     ON CEP_TIT.CHAVE_TIPO = CEP_LOG.CHVTIPO_LOG "
            sSql = sSql + "   LEFT JOIN CEP_BAI "
            sSql = sSql + "     ON CEP_BAI.UF_BAI     = CEP_LOG.UF_LOG AND  "
            sSql = sSql + "        CEP_BAI.CHVLOC_BAI = CEP_LOG.CHVLOCAL_LOG AND  "
            sSql = sSql + "        CEP_BAI.CHAVE_BAI  = CEP_LOG.CHVBAI1_LOG "
            sSql = sSql + "   LEFT JOIN CEP_LOC "
            sSql = sSql + "     ON CEP_LOC.UF_LOCAL    = CEP_LOG.UF_LOG AND  "
            sSql = sSql + "        CEP_LOC.CHAVE_LOCAL = CEP_LOG.CHVLOCAL_LOG "
            sSql = sSql + "WHERE "

            ' A full eight-character code is matched exactly. A shorter one is used as a prefix,
            ' so "12345" returns every street whose code starts with those five digits, ordered by
            ' street name.
            If Len(Trim(gFunGetValor_masked(sender))) = 8 Then
                sSql = sSql + "   CEP_LOG.CEP8_LOG = '" + gFunTrataAspa(gFunGetValor_masked(sender)) + "' "
            Else
                sSql = sSql + "   CEP_LOG.CEP8_LOG like '" + gFunTrataAspa(gFunGetValor_masked(sender)) + "%' "
            End If

            sSql = sSql + "ORDER BY "
            sSql = sSql + "   CEP_LOG.NOME_LOG "

            ' If the query cannot be opened, the list stays empty and the block below fills
            ' nothing.
            If gSubOpenDynaset(gDBCep, sSql, RdoCad, 0) Then

                frmPesquisa.lstListagem.Items.Clear()

                ' Each row adds one display line, "type.street", plus six parallel values: state,
                ' city, district, type, street name and eight-digit code. All are read back later
                ' by the same index.
                Do While RdoCad.Read()
                    frmPesquisa.lstListagem.Items.Add(gFunMostra(RdoCad, "ABREV_TIPO", "") + "." + gFunMostra(RdoCad, "NOME_LOG", ""))
                    ReDim Preserve strArgPRT(UBound(strArgPRT) + 1)
                    strArgPRT(UBound(strArgPRT) - 1) = gFunMostra(RdoCad, "UF_LOG", "")
                    ReDim Preserve strRetPRT(UBound(strRetPRT) + 1)
                    strRetPRT(UBound(strRetPRT) - 1) = gFunMostra(RdoCad, "NOME_LOCAL", "")
                    ReDim Preserve strMatPRT(UBound(strMatPRT) + 1)
                    strMatPRT(UBound(strMatPRT) - 1) = gFunMostra(RdoCad, "EXTENSO_BAI", "")
                    ReDim Preserve strOrdPRT(UBound(strOrdPRT) + 1)
                    strOrdPRT(UBound(strOrdPRT) - 1) = gFunMostra(RdoCad, "ABREV_TIPO", "")
                    ReDim Preserve strCmpORD(UBound(strCmpORD) + 1)
                    strCmpORD(UBound(strCmpORD) - 1) = gFunMostra(RdoCad, "NOME_LOG", "")
                    ReDim Preserve strCmpRet(UBound(strCmpRet) + 1)
                    strCmpRet(UBound(strCmpRet) - 1) = gFunMostra(RdoCad, "CEP8_LOG", "")
                Loop

                RdoCad.Close()

            End If

            ' With exactly one match, the fields are filled straight away without showing the
            ' picker. The box keeps the text the user typed, because only the multi-match path
            ' rewrites it.
            If frmPesquisa.lstListagem.Items.Count > 0 Then
                If frmPesquisa.lstListagem.Items.Count = 1 Then
                    vControl_Uf.Text = strArgPRT(0)
                    vControl_Cid.Text = gFunAbrevEnd(strRetPRT(0), 1)
                    vControl_Bai.Text = gFunAbrevEnd(strMatPRT(0), 1)
                    vControl_Log.Text = gFunAbrevEnd(strOrdPRT(0), 1)
                    sVlrCodEnd = strCmpORD(0)
                    ' Street names are cut at the first hyphen, keeping only the text before it.
                    ' For "Rua A - lado par", the name box gets "Rua A " before gFunAbrevEnd is
                    ' applied.
                    If InStr(sVlrCodEnd, "-") > 0 Then
                        sVlrCodEnd = Mid(sVlrCodEnd, 1, InStr(sVlrCodEnd, "-") - 1)
                    End If
                    vControl_End.Text = gFunAbrevEnd(sVlrCodEnd, 0)
                Else
                    ' With several matches, a fixed-size picker is centred and shown modally. Its
                    ' SelectedIndex is then used to index the parallel arrays.
                    frmPesquisa.Width = 600
                    frmPesquisa.Height = 240
                    gSubCenterForm(frmPesquisa)
                    frmPesquisa.ShowDialog()
                    ' Cancelling leaves every address box untouched, but vFlaAlt has already been
                    ' set.
                    If frmPesquisa.mnCancel Then Exit Sub
                    vControl_Uf.Text = strArgPRT(frmPesquisa.lstListagem.SelectedIndex)
                    vControl_Cid.Text = gFunAbrevEnd(strRetPRT(frmPesquisa.lstListagem.SelectedIndex), 1)
                    vControl_Bai.Text = gFunAbrevEnd(strMatPRT(frmPesquisa.lstListagem.SelectedIndex), 1)
                    vControl_Log.Text = gFunAbrevEnd(strOrdPRT(frmPesquisa.lstListagem.SelectedIndex), 1)
                    sVlrCodEnd = strCmpORD(frmPesquisa.lstListagem.SelectedIndex)
                    If InStr(sVlrCodEnd, "-") > 0 Then
                        sVlrCodEnd = Mid(sVlrCodEnd, 1, InStr(sVlrCodEnd, "-") - 1)
                    End If
                    vControl_End.Text = gFunAbrevEnd(sVlrCodEnd, 0)
                    sVlrCodEnd = strCmpRet(frmPesquisa.lstListagem.SelectedIndex)
                    ' Rewrites the box with the chosen street's full code in 5-3 form, so
                    ' "12345678" becomes "12345-678". This lets a prefix search such as "12345"
                    ' end with a complete code.
                    gSubSetValor_masked(sender, Mid(sVlrCodEnd, 1, 5) + "-" + Mid(sVlrCodEnd, 6, 3), False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the result of the carrier search. A match copies its code from vRet1. A typed name
    ''' with no match can create a new SysFrete row, but only with the TABTRA permission and after
    ''' the user confirms.
    ''' </summary>
    Private Sub txtNomFreCli_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtNomFreCli.Change

        Dim RdoTrans As New SqlClient.SqlConnection
        Dim MsgRetorno As String = ""
        Dim RdoTra As SqlDataReader = Nothing
        Dim SQL As String

        ' If the connection cannot be opened, the error is shown and the search result is ignored.
        Try
            RdoTrans = New SqlClient.SqlConnection(gConnectSys)
            RdoTrans.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' When Cancel is True the search was abandoned, so neither code box is touched.
        If Cancel = False Then
            If NoMatch = True And gFunPegaHabilitacao("TABTRA", 0) Then
                If Retorno <> "" Then
                    If MsgBox("Frete não encontrado, deseja incluir ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        SQL = ""
                        SQL = SQL & "SELECT "
                        SQL = SQL & "   MAX(CodFre) AS CodFre "
                        SQL = SQL & "FROM "
                        SQL = SQL & "   SysFrete "
                        gSubOpenDynaset(RdoTrans, SQL, RdoTra, 0)
                        RdoTra.Read()
                        ' The new code is the current maximum plus one, formatted with
                        ' gParCodTraFormato. An empty table falls back to "0000", giving 1. A
                        ' maximum of 12 gives 13 before formatting.
                        txtCodFreCli.Text = Format(Val(gFunMostra(RdoTra, "CodFre", "0000")) + 1, gParCodTraFormato)
                        RdoTra.Close()

                        SQL = ""
                        SQL = SQL & "INSERT INTO SysFrete "
                        SQL = SQL & "("
                        SQL = SQL & "   CodFre, "
                        SQL = SQL & "   FreNom "
                        SQL = SQL & ") VALUES ("
                        SQL = SQL & "   '" & txtCodFreCli.Text & "', "
                        SQL = SQL & "   '" & gFunTrataAspa(Retorno) & "'  "
                        SQL = SQL & ")"
                        ' After a successful insert, the code box is validated as if typed, which
                        ' loads the new carrier back into the form. A failed insert clears both
                        ' boxes, so no code is left pointing at a missing row.
                        If gFunExeSQL(RdoTrans, SQL, False, MsgRetorno) = True Then
                            Call txtCodFreCli_Validating(txtCodFreCli, New CancelEventArgs)
                        Else
                            txtCodFreCli.Text = ""
                            txtNomFreCli.Text = ""
                        End If
                    End If
                End If
            Else
                ' For a found carrier, only the code is set here from vRet1. The name is already
                ' in the search box.
                txtCodFreCli.Text = vRet1
            End If
        End If
        ' Every path that gets past the connection attempt ends here, so the connection opened
        ' above is released.
        RdoTrans.Close()
    End Sub

    ''' <summary>
    ''' Each seller name search copies the chosen code into its own code box, then runs the shared
    ''' validation so that the name and Tag are refreshed from SysFuncionario.
    ''' </summary>
    Private Sub txtNomVend_0_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtNomVend_0.Change
        txtCodVend_0.Text = Retorno
        Call txtCodVend_Validating(txtCodVend_0, New CancelEventArgs)
    End Sub

    Private Sub txtNomVend_1_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtNomVend_1.Change
        txtCodVend_1.Text = Retorno
        Call txtCodVend_Validating(txtCodVend_1, New CancelEventArgs)
    End Sub

    Private Sub txtNomVend_2_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtNomVend_2.Change
        txtCodVend_2.Text = Retorno
        Call txtCodVend_Validating(txtCodVend_2, New CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Serves all three seller slots. The slot is told apart only by the last character of the
    ''' sender's name, which selects which name box to fill.
    ''' </summary>
    Private Sub txtCodVend_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodVend_2.Validating

        Dim RdoCon As New SqlClient.SqlConnection
        Dim nIndVend As Integer
        Dim RdoCad As SqlDataReader = Nothing
        Dim sSql As String

        ' For example, "txtCodVend_1" gives slot 1. A name ending in anything other than 0, 1 or 2
        ' updates no name box, though Tag is still set.
        nIndVend = Val(Microsoft.VisualBasic.Right(sender.name, 1))

        Try
            RdoCon = New SqlClient.SqlConnection(gConnectSys)
            RdoCon.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' Read-only code boxes are skipped, so a locked seller is not looked up again or cleared.
        If sender.ReadOnly = False Then
            If Trim(sender.Text) <> "" Then

                ' The code is padded to four digits before the query, so "12" is searched and
                ' shown as "0012".
                sender.Text = Format(Val(sender.Text), "0000")
                sSql = ""
                sSql = sSql + "SELECT "
                sSql = sSql + "   * "
                sSql = sSql + "FROM "
                sSql = sSql + "   SysFuncionario "
                sSql = sSql + "WHERE "
                sSql = sSql + "   CodFunc      = '" + sender.Text + "' "

                If gSubOpenDynaset(RdoCon, sSql, RdoCad, 0) Then
                    If RdoCad.Read() Then
                        If nIndVend = 0 Then
                            txtNomVend_0.Text = Trim(gFunMostra(RdoCad, "NomFunc", ""))
                        ElseIf nIndVend = 1 Then
                            txtNomVend_1.Text = Trim(gFunMostra(RdoCad, "NomFunc", ""))
                        ElseIf nIndVend = 2 Then
                            txtNomVend_2.Text = Trim(gFunMostra(RdoCad, "NomFunc", ""))
                        End If
                        ' Tag receives the seller's SeqReg through Str, which adds a leading space
                        ' for positive numbers. An unknown or empty code resets Tag to 0 instead.
                        sender.TAG = Str(gFunMostra(RdoCad, "SeqReg", 0))
                    Else
                        ' An unknown code is reported, then the code box, its name box and Tag are
                        ' all cleared together.
                        MsgBox("Código inválido")
                        sender.Text = ""
                        If nIndVend = 0 Then
                            txtNomVend_0.Text = ""
                        ElseIf nIndVend = 1 Then
                            txtNomVend_1.Text = ""
                        ElseIf nIndVend = 2 Then
                            txtNomVend_2.Text = ""
                        End If
                        sender.TAG = 0
                    End If
                    RdoCad.Close()
                End If
            Else
                ' An empty code box clears the matching name and resets Tag without querying.
                If nIndVend = 0 Then
                    txtNomVend_0.Text = ""
                ElseIf nIndVend = 1 Then
                    txtNomVend_1.Text = ""
                ElseIf nIndVend = 2 Then
                    txtNomVend_2.Text = ""
                End If
                sender.TAG = 0
            End If
        End If
        RdoCon.Close()
    End Sub

    ''' <summary>
    ''' Activity code validation is handed to a shared routine, together with this form and
    ''' mnSeqAtv.
    ''' </summary>
    Private Sub txtCodAtv_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodAtv.Validating
        Call gSubtxtCodAtv_LostFocus(Me, mnSeqAtv)
    End Sub

    ''' <summary>
    ''' Reformats the CPF or CNPJ box on every change, but only when ActiveControl_name is one of
    ''' the three document boxes.
    ''' </summary>
    Private Sub txtCodCgcCpf_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodCgcCpf.TextChanged, txtCodCgcCpf_ent.TextChanged
        If ActiveControl_name = "txtCodCgcCpf" Or ActiveControl_name = "txtCodCgcCpf_ent" Or ActiveControl_name = "txtCodCgcCpf_cob" Then
            Call gSubFormataCGCCPFDinamicoGen(sender)
        End If
    End Sub

    ''' <summary>
    ''' Handles the client search result. Retorno carries the client's sequence, vRet1 a contact
    ''' sequence, and vRet2 a contact name. After filling the contact, the seller restriction is
    ''' checked before the client is shown.
    ''' </summary>
    Private Sub txtPesquisa_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtPesquisa.Change

        Dim RdoCon As New SqlClient.SqlConnection
        Dim RdoCad As SqlDataReader = Nothing
        Dim SQL As String

        Try
            RdoCon = New SqlClient.SqlConnection(gConnectSys)
            RdoCon.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' A non-zero contact sequence is looked up in StContato for this client. The contact box's
        ' Tag keeps that sequence, or 0 when no row is found.
        If Val(vRet1) <> 0 Then
            SQL = ""
            SQL = SQL & "SELECT "
            SQL = SQL & "   Nome "
            SQL = SQL & "FROM "
            SQL = SQL & "   StContato "
            SQL = SQL & "WHERE "
            SQL = SQL & "   SeqCli = " & Str(Val(Retorno)) & " AND "
            SQL = SQL & "   SeqCon = " & Str(Val(vRet1)) & " "

            If gSubOpenDynaset(RdoCon, SQL, RdoCad, 0) Then
                If RdoCad.Read() Then
                    txtContatoPes.Text = gFunMostra(RdoCad, "Nome", "")
                    txtContatoPes.Tag = Val(vRet1)

                Else
                    txtContatoPes.Text = ""
                    txtContatoPes.Tag = 0
                End If
                RdoCad.Close()
            End If
        Else
            ' Without a contact sequence, the name comes from vRet2 and Tag stays 0.
            txtContatoPes.Text = vRet2
            txtContatoPes.Tag = 0
        End If

        ' The restriction applies only when gParLockClienteVend is non-zero and the user lacks the
        ' CLIALL permission. If either condition is true, every client may be opened.
        If (gParLockClienteVend = 0 Or gFunPegaHabilitacao("CLIALL", 0)) = False Then
            SQL = "SELECT "
            SQL = SQL & "  SeqVend, "
            SQL = SQL & "  SeqVend1, "
            SQL = SQL & "  SeqVend2 "
            SQL = SQL & "FROM "
            SQL = SQL & "  StCliente "
            SQL = SQL & "WHERE "
            SQL = SQL & "  SeqReg = " & Trim(Val(Retorno)) & " "
            If gSubOpenDynaset(RdoCon, SQL, RdoCad, 0) Then
                If RdoCad.Read() Then
                    ' The client is refused when none of its three seller fields equals gnUserID.
                    ' The contact is cleared and the method returns before gSubMostraTela, so the
                    ' screen keeps its previous record. A client row that is not found passes
                    ' through.
                    If (gFunMostra(RdoCad, "SeqVend", 0) <> gnUserID And gFunMostra(RdoCad, "SeqVend1", 0) <> gnUserID And gFunMostra(RdoCad, "SeqVend2", 0) <> gnUserID) Then
                        RdoCad.Close()
                        MsgBox("Este cliente não pertence a sua área de atuação")
                        txtContatoPes.Text = ""
                        txtContatoPes.Tag = 0
                        RdoCon.Close()
                        Exit Sub
                    End If
                    RdoCad.Close()
                Else
                    RdoCad.Close()
                End If
            End If
        End If

        ' Loads the chosen client into the form, then returns focus to the search box for the next
        ' search.
        Call gSubMostraTela(Val(Retorno))
        txtPesquisa.Focus()
        RdoCon.Close()
    End Sub

    ''' <summary>
    ''' Closing this form also closes frmCLIListaMDI when gFunIsLoad reports it as loaded.
    ''' </summary>
    Private Sub frmCLICadastraMDI_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If gFunIsLoad("frmCLIListaMDI") Then
            frmCLIListaMDI.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps pnlPrincipal centred in the client area on every resize. For example, a 1024-wide area
    ''' with an 800-wide panel gives Left = 112, and a smaller area gives a negative offset.
    ''' </summary>
    Private Sub frmCLICadastraMDI_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        pnlPrincipal.Left = (Me.ClientSize.Width - pnlPrincipal.Width) / 2
        pnlPrincipal.Top = (Me.ClientSize.Height - pnlPrincipal.Height) / 2
    End Sub
End Class
