' Prepares the sales-invoice form the first time it is shown: it moves panels, assigns button
' images, fills the fixed-code combo boxes, points the lookup text boxes at their databases and
' reads the observation font settings from the program's INI file. One SqlConnection opened from
' gConnectSys is shared by every query here, and each reader is closed before the next query
' reuses cRs. The company row loaded from SysEmpresa sets module fields that decide the
' contingency option list and the CST/CSOSN header. vFormLoad is set only on the last line, so the
' two early exits (connection failure, no company) leave the routine free to run again on a later
' call.
Imports System.Security.Cryptography
Imports System.Math

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    Public Sub mSubFormLoad()
        ' Guard against a second run; because vFormLoad only becomes True at the very end, any
        ' early Exit Sub below does not count as a completed load.
        If vFormLoad Then Exit Sub

        ' Reparents the detail panel from pnlPrincipal onto the form itself, so its position and
        ' visibility no longer depend on the main panel.
        pnlPrincipal.Controls.Remove(pnlDetalhe)

        Me.Controls.Add(pnlDetalhe)

        sprItens.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font("Tahoma", 8.25!)
        sprItens.ColumnHeadersDefaultCellStyle.ForeColor = System.Drawing.Color.DimGray

        Dim cConn As New SqlClient.SqlConnection()
        Dim cSQL As String
        Dim cRs As SqlClient.SqlDataReader

        Try
            ' If the connection cannot open, the error text is shown and nothing after this point
            ' runs, including the lookup setup and the vFormLoad flag.
            cConn = New SqlClient.SqlConnection(gConnectSys)
            cConn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16

        cmdSair.Image = My.Resources.ico_sair_16
        cmdAltera.Image = My.Resources.ico_edit_16
        cmdAdiciona.Image = My.Resources.cmd_add_16
        cmdAddCopy.Image = My.Resources.cmd_copy_16
        cmdExcluir.Image = My.Resources.btn_delete_16
        cmd_delete_item.Image = My.Resources.BtnCancelar
        CmdScroolRight.Image = My.Resources.scroll_rigth
        CmdScroolLeft.Image = My.Resources.scroll_left
        cmdImpDet.Image = My.Resources.btn_print_16
        cmdFechaDet.Image = My.Resources.ico_sair_16
        cmdEditDet.Image = My.Resources.ico_edit_16
        cmdCloseObsCorp.Image = My.Resources.close_14x14
        cmdCloseDadosAdic.Image = My.Resources.close_14x14
        cmdDetObs.Image = My.Resources.btn_search_16
        cmdFechaObsCom.Image = My.Resources.close_14x14
        cmdCloseFrete.Image = My.Resources.close_14x14

        cmdTransmite.Image = My.Resources.btn_transmite_16
        cmdStatusNFe.Image = My.Resources.btn_info_16
        cmdCCe.Image = My.Resources.btn_carta_16

        cmdRecalc.Image = My.Resources.btn_recalc_16

        cmdGerPag.Image = My.Resources.Status_btnDepositoFatura

        cmdEntEst.Image = My.Resources.btn_estoque_16
        cmdConsulta.Image = My.Resources.btn_search_16
        cmdNFEmail.Image = My.Resources.btn_email_16
        cmdImprimeFatCodBar.Image = My.Resources.btn_print_16
        cmdImprimeDanfe.Image = My.Resources.btn_print_16
        cmdImprime.Image = My.Resources.btn_print_16
        cmdImprimeFat.Image = My.Resources.btn_print_16
        cmdOpenFolder.Image = My.Resources.ico_folder_16
        cmdOpenFolderPDF.Image = My.Resources.btn_pdf16
        cmdCopyChaveAcesso.Image = My.Resources.btn_copy_16
        cmdFormICMS.Image = My.Resources.btn_grid_16
        cmdFormICMSST.Image = My.Resources.btn_grid_16
        txtColBtnCST.Image = My.Resources.btn_dropDown_11
        txtColBtnClaFis.Image = My.Resources.btn_dropDown_11
        cmdAddPed.Image = My.Resources.btn_acre_16
        SayCancelado.Image = My.Resources.Cancelado
        cmdDetItem.Image = My.Resources.btn_detail_16
        col_13.Image = My.Resources.btn_detail_16

        cmdConsProd.Image = My.Resources.btn_caixa_16

        ' The shadow panel is added inside pnlPrincipal, so it moves and hides together with the
        ' main panel.
        pnlPrincipal.Controls.Add(pnlSombraMain)

        mSub_AddHandlerGotFocus(Me)
        mSubTrataPontoDec()

        Dim cResult As String
        Dim cRet As Integer

        cRs = Nothing

        ' Resets both module arrays to a single element, discarding whatever a previous use of the
        ' form left in them.
        ReDim mnCodMovOrcArr(0)
        ReDim msCodCFOP(0)

        ' Dir with a wildcard returns an empty string when no matching .PRT file exists in the
        ' program folder, and then the button is hidden and disabled. The unconditional hide
        ' further down sets Visible to False anyway, so in practice this check only decides
        ' Enabled.
        If Dir(My.Application.Info.DirectoryPath + "\RelFAT*.PRT", vbNormal) = "" Then

            cmdImprimeFat.Visible = False
            cmdImprimeFat.Enabled = False

        End If

        ' Same file test as above, for the bar-code invoice layout files.
        If Dir(My.Application.Info.DirectoryPath + "\RelCBA*.PRT", vbNormal) = "" Then

            cmdImprimeFatCodBar.Visible = False
            cmdImprimeFatCodBar.Enabled = False

        End If

        pnlNFe.Visible = True

        ' When the parameter is zero the checkbox is hidden and also unchecked, so an option the
        ' user cannot see is never left active.
        If gParCalFamilia <> 0 Then
            chkFlaImpFam.Visible = True
        Else
            chkFlaImpFam.Visible = False
            chkFlaImpFam.Checked = False
        End If

        Dim cTexto As String

        cTexto = ""
        cTexto = cTexto & "Digite o codigo do pedido de venda ou " & Environment.NewLine
        cTexto = cTexto & "M + numero do pedido, para pegar somente o modelo do pedido de venda ou " & Environment.NewLine
        cTexto = cTexto & "N + numero da nota fiscal, para gerar NF Complementar "

        ToolTip1.SetToolTip(txtCodPed, cTexto)

        ' Centres the main panel in the client area; the division yields a Double that VB rounds
        ' when it is assigned to the Integer property, e.g. width 1000 and panel 801 give 99.5,
        ' stored as 100.
        pnlPrincipal.Left = ((Me.ClientSize.Width - pnlPrincipal.Width) / 2)
        pnlPrincipal.Top = ((Me.ClientSize.Height - pnlPrincipal.Height) / 2)

        cSQL = ""
        ' COL_LENGTH is the SQL Server function that returns a column's declared length in bytes;
        ' copying it into the field limit keeps the screen in step with the schema.
        cSQL = cSQL + "SELECT COL_LENGTH ( 'StCliente' , 'endnom' ) AS Tamanho "

        ' The reader is closed inside each successful branch because a SqlConnection without MARS
        ' allows only one open reader, and cRs is reused by every later query.
        If gSubOpenDynaset(cConn, cSQL, cRs, 0) Then

            If cRs.Read Then txtEndNom.MaxLeght = gFunMostra(cRs, "Tamanho", 0)

            cRs.Close()

        End If

        cSQL = ""
        cSQL = cSQL + "SELECT COL_LENGTH ( 'stMovNotaVda' , 'CodPedCli' ) AS Tamanho "

        If gSubOpenDynaset(cConn, cSQL, cRs, 0) Then

            If cRs.Read Then txtCodPedCli.MaxLength = gFunMostra(cRs, "Tamanho", 0)

            cRs.Close()

        End If

        cboDesFin.Items.Clear()
        cboDesFin.Items.Add("(-)Desconto")
        cboDesFin.Items.Add("(+)Acrescimo")
        cboDesFin.SelectedIndex = 0


        ' Lookup text boxes receive a connection string, and some receive a SELECT whose first
        ' column is the key and whose second is the text shown.
        txtColDescGen.Connect = gConnectSys

        txtEndPai.Connect = gConnectSys

        txtNomCli.Connect = gConnectSys
        txtNomCli.SQL = "SELECT SeqReg, NomCli FROM StCliente ORDER BY NomCli"

        txtFreNom.Connect = gConnectSys
        txtFreNom.SQL = "SELECT CodFre, FreNom FROM SysFrete ORDER BY FreNom"

        txtColCFO.Connect = gConnectSys


        ' With gFlaCep set, every address part for the main, delivery (_ent) and billing (_cob)
        ' addresses looks up the separate CEP database. Otherwise only state and city use the main
        ' database, and the neighbourhood and street boxes get no connection in that branch.
        If gFlaCep Then

            txtEndUF.Connect = gConnectCep
            txtEndCid.Connect = gConnectCep
            txtEndBai.Connect = gConnectCep
            txtEndNom.Connect = gConnectCep
            txtEndUF_ent.Connect = gConnectCep
            txtEndCid_ent.Connect = gConnectCep
            txtEndBai_ent.Connect = gConnectCep
            txtEndNom_ent.Connect = gConnectCep
            txtEndUF_cob.Connect = gConnectCep
            txtEndCid_cob.Connect = gConnectCep
            txtEndBai_cob.Connect = gConnectCep
            txtEndNom_cob.Connect = gConnectCep


            ToolTip1.SetToolTip(txtEndCEP, "Caso o endereço não esteja preenchido o sistema procurará o endereço pelo CEP")
            ToolTip1.SetToolTip(txtEndCEP_ent, "Caso o endereço não esteja preenchido o sistema procurará o endereço pelo CEP")
            ToolTip1.SetToolTip(txtEndCEP_cob, "Caso o endereço não esteja preenchido o sistema procurará o endereço pelo CEP")

        Else

            ' States come from sysestado, with UF serving as both the stored code and the search
            ' field; the city boxes get field names but no SQL here.
            txtEndUF.Connect = gConnectSys
            txtEndUF.SQL = "SELECT UF FROM sysestado ORDER BY UF "
            txtEndUF.CampoCodigo = "UF"
            txtEndUF.CampoPesquisa = "UF"

            txtEndCid.Connect = gConnectSys
            txtEndCid.CampoCodigo = "nommun"
            txtEndCid.CampoPesquisa = "nommun"

            txtEndUF_ent.Connect = gConnectSys
            txtEndUF_ent.SQL = "SELECT UF FROM sysestado ORDER BY UF "
            txtEndUF_ent.CampoCodigo = "UF"
            txtEndUF_ent.CampoPesquisa = "UF"

            txtEndCid_ent.Connect = gConnectSys
            txtEndCid_ent.CampoCodigo = "nommun"
            txtEndCid_ent.CampoPesquisa = "nommun"

            txtEndUF_cob.Connect = gConnectSys
            txtEndUF_cob.SQL = "SELECT UF FROM sysestado ORDER BY UF "
            txtEndUF_cob.CampoCodigo = "UF"
            txtEndUF_cob.CampoPesquisa = "UF"

            txtEndCid_cob.Connect = gConnectSys
            txtEndCid_cob.CampoCodigo = "nommun"
            txtEndCid_cob.CampoPesquisa = "nommun"

        End If

        ' DataSource is cleared before Items.Clear because WinForms does not allow the Items
        ' collection of a bound ComboBox to be modified.
        cboFreConta.DataSource = Nothing
        cboFreConta.Items.Clear()

        Dim cArr = New ArrayList()

        ' Each ListItem pairs a caption with a numeric code. With DisplayMember "Tipo" and
        ' ValueMember "Codigo", SelectedValue returns the code, not the position: the sixth entry,
        ' index 5, yields 9.
        cArr.Add(New ListItem("CIF - Emitente", 0))
        cArr.Add(New ListItem("FOB - Destinatário", 1))

        'At. em 02/04/2018
        cArr.Add(New ListItem("Frete por conta de Terceiros", 2))

        'At. em 02/04/2018
        cArr.Add(New ListItem("Próprio por conta do Remetente", 3))

        'At. em 02/04/2018
        cArr.Add(New ListItem("Próprio por conta do Destinatário", 4))

        'At. em 02/04/2018
        cArr.Add(New ListItem("Sem ocorrência de Transporte", 9))

        cboFreConta.DataSource = cArr
        cboFreConta.DisplayMember = "Tipo"
        cboFreConta.ValueMember = "Codigo"

        cboindPres.DataSource = Nothing
        cboindPres.Items.Clear()

        Dim cArrTemp = New ArrayList()

        ' Each intermediary variant is its base code plus 100, e.g. "Presencial" 1 becomes 101 and
        ' "Outros" 9 becomes 109. Index and code therefore diverge after the fourth entry.
        cArrTemp.Add(New ListItem("Não se aplica", 0))
        cArrTemp.Add(New ListItem("Presencial", 1))
        cArrTemp.Add(New ListItem("Internet", 2))
        cArrTemp.Add(New ListItem("Teleatendimento", 3))
        cArrTemp.Add(New ListItem("Outros", 9))
        cArrTemp.Add(New ListItem("Presencial c/ Intermediador", 101))
        cArrTemp.Add(New ListItem("Internet c/ Intermediador", 102))
        cArrTemp.Add(New ListItem("Teleatendimento c/ Intermediador", 103))
        cArrTemp.Add(New ListItem("Outros c/ Intermediador", 109))

        cboindPres.DataSource = cArrTemp
        cboindPres.DisplayMember = "Tipo"
        cboindPres.ValueMember = "Codigo"


        cboImporta_0.DataSource = Nothing
        cboImporta_0.Items.Clear()

        Dim cArrImporta As New ArrayList

        ' A "(selecione)" entry with code 0 heads the list, so an untouched combo returns 0 rather
        ' than a real option.
        cArrImporta.Add(New ListItem("(selecione)", 0))
        cArrImporta.Add(New ListItem("Marítima", 1))
        cArrImporta.Add(New ListItem("Fluvial", 2))
        cArrImporta.Add(New ListItem("lacustre", 3))
        cArrImporta.Add(New ListItem("Aérea", 4))
        cArrImporta.Add(New ListItem("Postal", 5))
        cArrImporta.Add(New ListItem("Ferroviária", 6))
        cArrImporta.Add(New ListItem("Rodoviária", 7))
        cArrImporta.Add(New ListItem("Conduto / Rede Transm", 8))
        cArrImporta.Add(New ListItem("Meios Próprios", 9))
        cArrImporta.Add(New ListItem("Ent/Saída ficta", mColICM))
        cArrImporta.Add(New ListItem("Courier", mColIPI))
        cArrImporta.Add(New ListItem("HandCarry", mColBAS))


        cboImporta_0.DataSource = cArrImporta
        cboImporta_0.DisplayMember = "Tipo"
        cboImporta_0.ValueMember = "Codigo"

        cboImporta_1.DataSource = Nothing
        cboImporta_1.Items.Clear()

        Dim cArrImporta_1 As New ArrayList

        cArrImporta_1.Add(New ListItem("(selecione)", 0))
        cArrImporta_1.Add(New ListItem("por conta própria", 1))
        cArrImporta_1.Add(New ListItem("por conta e ordem", 2))
        cArrImporta_1.Add(New ListItem("por encomenda", 3))

        cboImporta_1.DataSource = cArrImporta_1
        cboImporta_1.DisplayMember = "Tipo"
        cboImporta_1.ValueMember = "Codigo"

        ' "NORMAL" with code 0 is always the first price table. The rows from StTipPreco follow in
        ' name order, each using SeqReg as its code, so selecting index 0 below picks NORMAL even
        ' when the table is empty.
        Dim cArr_2 As New ArrayList

        cArr_2.Add(New ListItem("NORMAL", 0))

        cSQL = "SELECT NomPre, SeqReg FROM StTipPreco ORDER BY NomPre"

        If gSubOpenDynaset(cConn, cSQL, cRs, 0) Then

            While cRs.Read
                cArr_2.Add(New ListItem(gFunMostra(cRs, "NomPre", ""), gFunMostra(cRs, "SeqReg", 0)))
            End While
            cRs.Close()

        End If

        cboTabPreco.DataSource() = cArr_2
        cboTabPreco.DisplayMember = "Tipo"
        cboTabPreco.ValueMember = "Codigo"

        cboTabPreco.SelectedIndex = 0

        cResult = cboTabPreco.SelectedValue
        ' A 255-space buffer receives the INI value. GetPrivateProfileString returns the number of
        ' characters copied, so Mid(cResult, 1, cRet) removes the unused padding, and the default
        ' is used when the key is missing.
        cResult = Space(255)

        cRet = GetPrivateProfileString("NFObs", "FontName", "Tahoma", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vFontObsName = Mid(cResult, 1, cRet)

        ' Writing the value straight back creates the key with its default on first run, so the
        ' INI file always lists every setting.
        cRet = WritePrivateProfileString("NFObs", "FontName", vFontObsName, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        cRet = GetPrivateProfileString("NFObs", "FontSize", "8", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        ' Val turns text that is not numeric into 0, and that 0 is what gets written back. A
        ' missing key gives the default "8", cRet 1, size 8, and "8" is stored.
        vFontObsSize = Val(Mid(cResult, 1, cRet))

        ' Trim applied to a number produces its string form for the write-back.
        cResult = Trim(vFontObsSize)

        cRet = WritePrivateProfileString("NFObs", "FontSize", cResult, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        ' Height and width default to "0" when absent; the same read, convert and rewrite cycle
        ' applies to each key.
        cRet = GetPrivateProfileString("NFObs", "Altura", "0", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vAltObs = Val(Mid(cResult, 1, cRet))

        cResult = Trim(vAltObs)

        cRet = WritePrivateProfileString("NFObs", "Altura", cResult, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        cRet = GetPrivateProfileString("NFObs", "Largura", "0", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vLarObs = Val(Mid(cResult, 1, cRet))

        cResult = Trim(vLarObs)

        cRet = WritePrivateProfileString("NFObs", "Largura", cResult, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        ' The second observation block, section NFObs2, repeats the same four keys with the same
        ' defaults and the same rewrite behaviour.
        cRet = GetPrivateProfileString("NFObs2", "FontName", "Tahoma", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vFontObs2Name = Mid(cResult, 1, cRet)

        cRet = WritePrivateProfileString("NFObs2", "FontName", vFontObs2Name, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        cRet = GetPrivateProfileString("NFObs2", "FontSize", "8", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vFontObs2Size = Val(Mid(cResult, 1, cRet))

        cResult = Trim(vFontObs2Size)

        cRet = WritePrivateProfileString("NFObs2", "FontSize", cResult, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        cRet = GetPrivateProfileString("NFObs2", "Altura", "0", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vAltObs2 = Val(Mid(cResult, 1, cRet))

        cResult = Trim(vAltObs2)

        cRet = WritePrivateProfileString("NFObs2", "Altura", cResult, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        cResult = Space(255)

        cRet = GetPrivateProfileString("NFObs2", "Largura", "0", cResult, Len(cResult), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        vLarObs2 = Val(Mid(cResult, 1, cRet))

        cResult = Trim(vLarObs2)

        cRet = WritePrivateProfileString("NFObs2", "Largura", cResult, My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")

        pnlLinha.Height = 22

        pnlLinhaFat.Height = 20

        ' This relies on cboTipFat already holding items; setting SelectedIndex 0 on an empty
        ' ComboBox throws.
        cboTipFat.SelectedIndex = 0

        txtQtdParc.Visible = True
        lblPagto.Text = "Parcelas"

        ' With no company selected, the form is tagged "INVALIDO", the shared connection is closed
        ' and loading stops before any company-dependent setup runs.
        If gnSeqEmp = 0 Then

            MsgBox("Não há empresa cadastrada")

            Me.Tag = "INVALIDO"

            cConn.Close()

            Exit Sub

        End If

        cSQL = ""
        ' The company key is concatenated into the SQL text; Trim converts the number to a string
        ' first.
        cSQL = cSQL & "SELECT "
        cSQL = cSQL & "   SeqReg, "
        cSQL = cSQL & "   SeqCtaPri, "
        cSQL = cSQL & "   NomEmp, "
        cSQL = cSQL & "   RazSoc, "
        cSQL = cSQL & "   EndUFE, "
        cSQL = cSQL & "   FlaIsentoICMS_PisCofins, "
        cSQL = cSQL & "   AliPIS, "
        cSQL = cSQL & "   AliCOFINS, "
        cSQL = cSQL & "   CodCRT "
        cSQL = cSQL & "FROM "
        cSQL = cSQL & "   SysEmpresa "
        cSQL = cSQL & "WHERE "
        cSQL = cSQL & "   SeqReg = " & Trim(gnSeqEmp) & " "
        cSQL = cSQL & "ORDER BY "
        cSQL = cSQL & "   SeqReg "

        If gSubOpenDynaset(cConn, cSQL, cRs, 0) Then

            ' If no row comes back, the module fields keep their earlier values; an empty msUF
            ' then falls into the SVC-RS branch below.
            If cRs.Read Then

                mnSeqEmp = gFunMostra(cRs, "SeqReg", 0)

                mnCodLoj = gFunMostra(cRs, "SeqCtaPri", 0)

                msUF = gFunMostra(cRs, "EndUFE", "")

                msRazSocEmissor = gFunMostra(cRs, "RazSoc", "")

                lblgen_15.Text = gFunMostra(cRs, "RazSoc", "")

                ' Only a stored value of exactly 1 turns the flag on; any other value, including
                ' the default 0, leaves it False.
                mnFlaIsentoICMS_PisCofins = IIf(gFunMostra(cRs, "FlaIsentoICMS_PisCofins", 0) = 1, True, False) ' 16/02/2015

                mnAliPIS = gFunMostra(cRs, "AliPIS", 0)

                mnAliCOFINS = gFunMostra(cRs, "AliCOFINS", 0)

                ' CodCRT 1 sets mnFlaSN, which further down switches the header of column 3 from
                ' "CST" to "CSOSN".
                If gFunMostra(cRs, "CodCRT", 0) = 1 Then
                    mnFlaSN = True

                Else
                    mnFlaSN = False

                End If

            End If

            cRs.Close()

        End If

        cbotpEmis.DataSource = Nothing
        cbotpEmis.Items.Clear()

        Dim cArrEmis = New ArrayList()
        cArrEmis.Add(New ListItem("Normal", 1))

        ' Emission type always offers "Normal" (1) plus one contingency entry chosen by the
        ' company's state: "SP" gets code 6 (SVC-AN) and any unlisted state such as "BA" gets code
        ' 7 (SVC-RS).
        If msUF = "AC" Or msUF = "AL" Or msUF = "AP" Or msUF = "DF" Or msUF = "ES" Or msUF = "MG" Or msUF = "PB" Or msUF = "RJ" Or msUF = "RN" Or msUF = "RO" Or msUF = "RR" Or msUF = "RS" Or msUF = "SC" Or msUF = "SE" Or msUF = "SP" Or msUF = "TO" Then
            cArrEmis.Add(New ListItem("Contingência (SVC-AN)", 6))
        Else
            cArrEmis.Add(New ListItem("Contingência (SVC-RS)", 7))
        End If

        cbotpEmis.DataSource = cArrEmis
        cbotpEmis.DisplayMember = "Tipo"
        cbotpEmis.ValueMember = "Codigo"

        If mnFlaSN Then
            sprItens.Columns(3).HeaderText = "CSOSN"
        Else
            sprItens.Columns(3).HeaderText = "CST"
        End If


        ' Multi-line headers use Environment.NewLine; the columns are addressed both by fixed
        ' indexes and by the mCol index fields.
        sprItens.Columns(7).HeaderText = "Valor" & Environment.NewLine & "Unitário (R$)"
        sprItens.Columns(8).HeaderText = "Desconto" & Environment.NewLine & "(%)"
        sprItens.Columns(9).HeaderText = "Valor" & Environment.NewLine & "Líquido (R$)"
        sprItens.Columns(mColICM).HeaderText = "ICMS" & Environment.NewLine & "(%)"
        sprItens.Columns(mColIPI).HeaderText = "IPI" & Environment.NewLine & "(%)"
        sprItens.Columns(mColBAS).HeaderText = "Base" & Environment.NewLine & "ICMS (R$)"
        sprItens.Columns(mColVlrICMS).HeaderText = "ICMS (R$)"
        sprItens.Columns(mColIDS).HeaderText = "ICMS" & Environment.NewLine & "Deson (R$)"
        sprItens.Columns(mColIVA).HeaderText = "MVA" & Environment.NewLine & "(%)"
        sprItens.Columns(16).HeaderText = "ICMS" & Environment.NewLine & "Inter"
        sprItens.Columns(mColIra).HeaderText = "ICMS" & Environment.NewLine & "Intra"
        sprItens.Columns(mColBasST).HeaderText = "Base ST"
        sprItens.Columns(mColICMST).HeaderText = "ICMS ST"
        sprItens.Columns(20).HeaderText = "FCP"
        sprItens.Columns(mColPDN).HeaderText = "Número" & Environment.NewLine & "Pedido"
        sprItens.Columns(22).HeaderText = "Seq" & Environment.NewLine & "Pedido"

        ' Entry date and time both start at the current moment.
        txtDtaEnt.Value = Now

        txtHraEnt.Value = Now

        ' 07/04/09
        If gParProcDinMatEnt = 0 Then

            ' When the parameter is 0, the item description fields become read-only and take the
            ' row panel's colour, so they look like labels rather than inputs.
            txtColDesc.ReadOnly = True

            txtColDesc.BackColor = pnlLinha.BackColor

            ' 29/06/09

            txtColDescGen.Locked = True

            txtColDescGen.BackColor = pnlLinha.BackColor

        End If

        ' When the parameter is set, the client code itself holds the 14-digit CNPJ/CPF and the
        ' label is reused for the Suframa field. Otherwise a separate 14-digit CNPJ/CPF box is
        ' shown and the client code takes the configured mask.
        If gParCodigoClienteCGC <> 0 Then

            lblCGCCPF.Text = "Suframa"

            lblCGCCPF.Visible = True
            txtSuframa.Visible = True
            txtCodCgcCpf.Visible = False

            txtCodCli.Mask = "99999999999999"
            txtCodCli.Width = 110

            ToolTip1.SetToolTip(txtCodCli, "Digite o CNPJ ou CPF do cliente")

        Else

            lblCGCCPF.Text = "CNPJ/CPF"
            lblCGCCPF.Visible = True
            txtSuframa.Visible = False
            txtCodCgcCpf.Visible = True

            txtCodCgcCpf.Mask = "99999999999999"
            txtCodCli.Mask = gParCodigoClienteFormato

            ToolTip1.SetToolTip(txtCodCli, "Digite o Código do Cliente")

        End If

        mSubHabilitaEdicao(False)

        ' Unit-price decimals follow the sales decimal-places parameter.
        txtColVlrUnitario.DecimalPlaces = gParMatCasaDecVend

        txtColCFO.CampoRet1 = "CST;45"
        txtColCFO.CampoRet2 = "NomCfo;200"

        ' Salesperson, price table, add-order and the three print buttons are hidden
        ' unconditionally, overriding the file checks made earlier.
        txtCodVend.Visible = False
        txtNomVend.Visible = False
        cboTabPreco.Visible = False
        txtEMail.Visible = True

        cmdAddPed.Visible = False

        cmdImprime.Visible = False

        cmdImprimeFat.Visible = False

        cmdImprimeFatCodBar.Visible = False

        ' The DANFE button takes the position of the now-hidden print button.
        cmdImprimeDanfe.Left = cmdImprime.Left

        ' With the area code hidden, the phone field moves left to fixed coordinates.
        txtDDD.Visible = False
        txtNumTel.Location = New Point(91, 67)
        txtNumTel.Size = New Size(160, mColVlrICMS)

        ' Each four-digit code is preceded by a dot, so searching for "." plus a four-digit code
        ' only matches whole codes, never part of another one.
        vStrDevo = ""
        vStrDevo = vStrDevo + ".1201.1202.1203.1204.1208.1209.1410.1411.1503.1504.1505.6201"
        vStrDevo = vStrDevo + ".1506.1553.1660.1661.1662.1918.1919.2201.2202.2203.2204.2208"
        vStrDevo = vStrDevo + ".2209.2410.2411.2503.2504.2505.2506.2553.2660.2661.2662.2918"
        vStrDevo = vStrDevo + ".2919.3201.3202.3211.3503.3553.5201.5202.5208.5209.5210.5410"
        vStrDevo = vStrDevo + ".5411.5412.5413.5503.5553.5555.5556.5660.5661.5662.5918.5919"
        vStrDevo = vStrDevo + ".6202.6208.6209.6210.6410.6411.6412.6413.6503.6553.6555.6556"
        vStrDevo = vStrDevo + ".6660.6661.6662.6918.6919.7201.7202.7210.7211.7501.7553.7556"
        vStrDevo = vStrDevo + ".5921.6921"

        ' Same dot-delimited format as the list above, for a separate group of four-digit codes.
        vStrComb = ""
        vStrComb = vStrComb + ".1652.1653.1658.1659.1660.1661.1662.1663.1664.2651.2652.2653"
        vStrComb = vStrComb + ".2658.2659.2660.2661.2662.2663.2664.3651.3652.3653.5651.5652"
        vStrComb = vStrComb + ".5653.5654.5655.5656.5657.5658.5659.5660.5661.5662.5663.5664"
        vStrComb = vStrComb + ".5665.5666.5667.6651.6652.6653.6654.6655.6656.6657.6658.6659"
        vStrComb = vStrComb + ".6660.6661.6662.6663.6664.6665.6666.6667.7651.7654.7667"

        ' Each entry here has three ChrW(&H2060) characters between the dot and the digits, so
        ' searching for "." plus "5929" alone does not find it.
        vStrRef = ""
        vStrRef = vStrRef & "." & ChrW(&H2060) & ChrW(&H2060) & ChrW(&H2060) & "5929"
        vStrRef = vStrRef & "." & ChrW(&H2060) & ChrW(&H2060) & ChrW(&H2060) & "6929"

        ' The CST list uses two-digit codes and the CSOSN list three-digit codes, in the same
        ' leading-dot format.
        vStrCST = ".00.10.20.30.40.41.50.51.60.70.90"
        vStrCSOSN = ".101.102.103.201.202.203.300.400.500.900"

        ' Both settings are read by parameter name, with an empty string passed as the default.
        msIndIBPT_CHV = gFunPegaParametroSQL("gParIBPT_chave", "")
        msIndIBPT_VER = gFunPegaParametroSQL("gParIBPT_versao", "")

        ' The shared connection is closed before the form is marked as loaded, so the flag is set
        ' only after every step above has run.
        cConn.Close()

        vFormLoad = True
    End Sub

End Class
