Imports System.Data.SqlClient

Partial Public Class frmTABNatureza
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Operation types of cboTipoOpe, in the order cmdOk_Click reads SelectedIndex: the first five
    ''' are CST 00 (normal, service, remittance, return, import), then one per CST/CSOSN.
    ''' </summary>
    Private Shared ReadOnly mCSTTipoOpe() As String = {"", "", "", "", "", "10", "20", "30", "40", "41", "50", "51", "60", "70", "90", "101", "102", "103", "201", "202", "203", "300", "400", "500", "900"}

    ''' <summary>
    ''' Shows operation vCodigo (SysNatOperacao.CodCfo) with its per-state rates, or an empty one
    ''' to be added when vCodigo is empty. Called by the list (frmTALGenerico) before it opens
    ''' the form.
    ''' </summary>
    Public Sub gSubMostraTela(ByVal vCodigo As String)
        Dim cn As SqlConnection
        Dim rs As SqlDataReader
        Dim vAliICMS As Decimal = 0
        ' Both rates stay 0 unless a stored operation is read, so a new operation, or a code with
        ' no row in SysNatOperacao, shows 0.00 in the first grid row.
        Dim vAliFCP As Decimal = 0

        ' The lists are filled only on the first call, when cboTipoOpe is still empty.
        ' mSubPreencheCombos does not clear them, so later calls reuse what is already there.
        If cboTipoOpe.Items.Count = 0 Then mSubPreencheCombos()

        ' If the connection fails, the message is shown and the form keeps whatever it showed
        ' before. None of the mn fields are changed.
        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        mnCancel = -1
        ' Appending "" turns Nothing into an empty string, so a null code takes the new-record
        ' branch.
        vCodigo = Trim(vCodigo & "")
        If vCodigo = "" Then
            ' The code can be typed only for a new operation. An existing one keeps its key
            ' read-only.
            gSubSetValor_masked(txtCodHis, "", False)
            txtCodHis.ReadOnly = False
            txtDesHis.Text = "" : txtComNat.Text = ""
            cboTipoOpe.SelectedIndex = 0 : cboModoVenda.SelectedIndex = 0 : CboRegTrib.SelectedIndex = 0
            cboTipoIPI.SelectedIndex = 0 : cboTipoPIS.SelectedIndex = 0 : cboTipoCOFINS.SelectedIndex = 0
            ' The framework code is the only list left with nothing chosen. The other lists start
            ' on their first item.
            cboEnqIPI.SelectedIndex = -1 : cboComponente.SelectedIndex = 0
            txtAliPIS.Text = "" : txtAliCofins.Text = ""
            txtRedICMS.Value = 0 : txtRedICMSST.Value = 0 : txtAliICMSCreSN.Value = 0 : txtpDIf.Value = 0
            For Each vChk As CheckBox In New CheckBox() {chkPadrao, chkNaoICMS, chkICMSSub, chkDifAliq, chkFlaDifDup, chkICMS52, chkICMSUFDest, chkFlaNaoTot, chkFlaNaoFat, chkFlaIncIPI, chkFlaFreteIPI, chkFlaCtb, ChkFlaECF}
                vChk.Checked = False
            Next
            ' Stock movement is the only flag a new operation starts with checked.
            chkFlaMovEst.Checked = True
            txtObsNota.Text = "" : txtObsCorp.Text = ""
            mnFlaOutraUF = False
            ' The branches differ here: a new operation gets mnAddRec -1 and an empty mnCodCfo,
            ' while an existing one gets mnAddRec 0 and its code. mnEdtRec is -1 in both.
            mnAddRec = -1
            mnEdtRec = -1
            mnCodCfo = ""
        Else
            Dim cmd As New SqlCommand("SELECT * FROM SysNatOperacao WHERE CodCfo = @CodCfo", cn)
            cmd.Parameters.AddWithValue("@CodCfo", vCodigo)
            rs = cmd.ExecuteReader()
            If rs.Read Then
                gSubSetValor_masked(txtCodHis, gFunMostra(rs, "CodCfo", ""), False)
                txtCodHis.ReadOnly = True
                txtDesHis.Text = gFunMostra(rs, "NomCfo", "")
                txtComNat.Text = gFunMostra(rs, "ComNat", "")
                ' The stored CST and flags become a list index. For example, an empty CST with
                ' FlaImp set gives 4 (import), and CST "60" gives 12.
                cboTipoOpe.SelectedIndex = mFunTipoOpe(gFunMostra(rs, "CST", ""), gFunMostra(rs, "FlaServ", 0), gFunMostra(rs, "FlaSimRem", 0), gFunMostra(rs, "FlaDev", 0), gFunMostra(rs, "FlaImp", 0))
                ' Math.Min caps a stored number above the list at its last item. For example, 7 on
                ' a three-item list selects index 2. Negative numbers are not capped.
                cboModoVenda.SelectedIndex = Math.Min(gFunMostra(rs, "FlaModoVenda", 0), cboModoVenda.Items.Count - 1)
                CboRegTrib.SelectedIndex = Math.Min(gFunMostra(rs, "FlaRegTrib", 0), CboRegTrib.Items.Count - 1)
                cboComponente.SelectedIndex = Math.Min(gFunMostra(rs, "FlaComp", 0), cboComponente.Items.Count - 1)

                ' IPI: an empty CST is "none" (0), an empty framework code leaves none chosen.
                cboTipoIPI.SelectedValue = CDec(Val(gFunMostra(rs, "CSTIPI", "0")))
                ' A CSTIPI that is not in the list leaves no item selected. The list then falls
                ' back to "Sem IPI". For example, "50" selects "50 - Saída tributada", while "7"
                ' ends on "Sem IPI".
                If cboTipoIPI.SelectedIndex < 0 Then cboTipoIPI.SelectedIndex = 0
                If Trim(gFunMostra(rs, "cEnqIPI", "") & "") = "" Then
                    cboEnqIPI.SelectedIndex = -1
                Else
                    ' A framework code that is not yet listed is added by mSubMostraEnqIPI before
                    ' it is selected.
                    mSubMostraEnqIPI(Val(gFunMostra(rs, "cEnqIPI", "")))
                End If
                ' The default passed here is Nothing rather than 0, so a missing rate can be told
                ' apart from a zero rate, which selects "Isento".
                mSubMostraAliquota(cboTipoPIS, txtAliPIS, gFunMostra(rs, "AliPIS", Nothing))
                mSubMostraAliquota(cboTipoCOFINS, txtAliCofins, gFunMostra(rs, "AliCofins", Nothing))

                txtRedICMS.Value = gFunMostra(rs, "RedICMS", 0)
                txtRedICMSST.Value = gFunMostra(rs, "RedICMSST", 0)
                txtAliICMSCreSN.Value = gFunMostra(rs, "AliICMSCreSN", 0)
                txtpDIf.Value = gFunMostra(rs, "pDif", 0)
                ' Each flag column is checked when its stored number is non-zero.
                chkPadrao.Checked = gFunMostra(rs, "FlaPadrao", 0) <> 0
                chkNaoICMS.Checked = gFunMostra(rs, "FlaNaoICMS", 0) <> 0
                chkICMSSub.Checked = gFunMostra(rs, "FlaSubTrib", 0) <> 0
                chkDifAliq.Checked = gFunMostra(rs, "FlaDifAliq", 0) <> 0
                chkFlaDifDup.Checked = gFunMostra(rs, "FlaDifDup", 0) <> 0
                chkICMS52.Checked = gFunMostra(rs, "FlaICMS52", 0) <> 0
                chkICMSUFDest.Checked = gFunMostra(rs, "FlaICMSUFDest", 0) <> 0
                chkFlaNaoTot.Checked = gFunMostra(rs, "FlaNaoTot", 0) <> 0
                chkFlaNaoFat.Checked = gFunMostra(rs, "FlaNaoFat", 0) <> 0
                chkFlaIncIPI.Checked = gFunMostra(rs, "FlaIncIPI", 0) <> 0
                chkFlaFreteIPI.Checked = gFunMostra(rs, "FlaFreteIPI", 0) <> 0
                chkFlaCtb.Checked = gFunMostra(rs, "FlaCtb", 0) <> 0
                ChkFlaECF.Checked = gFunMostra(rs, "FlaECF", 0) <> 0
                chkFlaMovEst.Checked = gFunMostra(rs, "FlaMovEst", 0) <> 0
                txtObsNota.Text = gFunMostra(rs, "Observacao", "")
                txtObsCorp.Text = gFunMostra(rs, "ObsCorNot", "")
                ' The operation's own ICMS and FCP rates are kept in locals for the first grid
                ' row, which is built after this reader is closed.
                vAliICMS = gFunMostra(rs, "AliICMS", 0)
                vAliFCP = gFunMostra(rs, "AliFCP", 0)
                ' Operations to another state (CFOP 2xxx / 6xxx) may carry the destination ICMS.
                mnFlaOutraUF = (Mid(vCodigo, 1, 1) = "2" Or Mid(vCodigo, 1, 1) = "6")
            End If
            ' The reader must be closed before cmdUF runs on the same connection, since a
            ' SqlConnection allows one open reader unless MARS is enabled.
            rs.Close()
            mnAddRec = 0
            mnEdtRec = -1
            mnCodCfo = vCodigo
        End If

        ' Rates: first the operation's own (no UF), then one row per state, with what SysNatEst
        ' holds for this operation. cmdOk_Click saves the first row on SysNatOperacao.
        sprCFO.Rows.Clear()
        ' The first row carries empty UF cells and the operation's own rates. Its nine cells
        ' follow the same column order as the state rows.
        sprCFO.Rows.Add("", "", Format(vAliICMS, "0.00"), "", Format(vAliFCP, "0.00"), Nothing, "", "", "")
        ' The LEFT JOIN gives every state in SysEstado a row even when SysNatEst holds nothing for
        ' this operation. Those rows show 0.00 rates and empty observations. For a new operation
        ' the parameter is the empty code, yet every state still gets a row.
        Dim cmdUF As New SqlCommand("SELECT SysEstado.UF, NE.AliICMS, NE.AliICMSIntra, NE.AliFCP, NE.Observacao, NE.ObsCorNot, NE.RedMVA FROM SysEstado LEFT JOIN SysNatEst NE ON NE.UF = SysEstado.UF AND NE.CodCfo = @CodCfo ORDER BY SysEstado.UF", cn)
        cmdUF.Parameters.AddWithValue("@CodCfo", vCodigo)
        rs = cmdUF.ExecuteReader()
        Do While rs.Read
            ' The UF fills both of the first two columns.
            sprCFO.Rows.Add(gFunMostra(rs, "UF", ""), gFunMostra(rs, "UF", ""), _
                            Format(gFunMostra(rs, "AliICMS", 0), "0.00"), _
                            Format(gFunMostra(rs, "AliICMSIntra", 0), "0.00"), _
                            Format(gFunMostra(rs, "AliFCP", 0), "0.00"), Nothing, _
                            gFunMostra(rs, "Observacao", ""), gFunMostra(rs, "ObsCorNot", ""), _
                            Format(gFunMostra(rs, "RedMVA", 0), "0.00"))
        Loop
        rs.Close()
        cn.Close()
    End Sub

    ''' <summary>
    ''' Index of cboTipoOpe for a stored operation: by its CST, and for CST 00 (or none) by its
    ''' service / remittance / return / import flags.
    ''' </summary>
    Private Function mFunTipoOpe(ByVal vCST As String, ByVal vFlaServ As Integer, ByVal vFlaSimRem As Integer, ByVal vFlaDev As Integer, ByVal vFlaImp As Integer) As Integer
        ' Appending "" before Trim makes a null CST behave like an empty one.
        vCST = Trim(vCST & "")
        If vCST = "" Or vCST = "00" Then
            ' The flags are tested in the order service, import, remittance, return. This order
            ' differs from the index order, so an operation with both FlaServ and FlaImp set shows
            ' as service (1).
            If vFlaServ <> 0 Then Return 1
            If vFlaImp <> 0 Then Return 4
            If vFlaSimRem <> 0 Then Return 2
            If vFlaDev <> 0 Then Return 3
            Return 0
        End If
        ' The first five entries of mCSTTipoOpe are empty and cannot match here, since vCST is not
        ' empty. An unknown CST gives -1, which Math.Max turns into 0 (fully taxed).
        Return Math.Max(0, Array.IndexOf(mCSTTipoOpe, vCST))
    End Function

    ''' <summary>
    ''' PIS / COFINS combo from the stored rate: NULL is "not informed" (-1), 0 exempt (-7), a rate
    ''' of the list selects it, any other rate is "other rate" (0) typed in vTxt.
    ''' </summary>
    Private Sub mSubMostraAliquota(ByVal vCbo As ComboBox, ByVal vTxt As TextBox, ByVal vAliq As Object)
        ' The text box is cleared first, so only the "other rate" case leaves a value in it.
        vTxt.Text = ""
        If vAliq Is Nothing OrElse IsDBNull(vAliq) Then
            ' The values are Decimal literals so they match the Decimal Codigo column that
            ' mSubListaCombo builds.
            vCbo.SelectedValue = -1D
        ElseIf CDec(vAliq) = 0 Then
            vCbo.SelectedValue = -7D
        Else
            vCbo.SelectedValue = CDec(vAliq)
            ' A rate that is not in the list either leaves no item selected or does not match. In
            ' both cases it falls to "Outra alíquota" with the rate typed out. For example, PIS
            ' 0.65 selects "Cumulativo", while 2.1 shows as "Outra alíquota" with 2.10 formatted
            ' in the current culture.
            If vCbo.SelectedIndex < 0 OrElse CDec(vCbo.SelectedValue) <> CDec(vAliq) Then
                vCbo.SelectedValue = 0D
                vTxt.Text = Format(CDec(vAliq), "0.00")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects IPI framework code vCodigo, adding it to the list when it is not there.
    ''' </summary>
    Private Sub mSubMostraEnqIPI(ByVal vCodigo As Integer)
        Dim vTab As DataTable = cboEnqIPI.DataSource
        ' The filter compares the Integer Codigo column with the code as text, for example "Codigo
        ' = 5".
        If vTab.Select("Codigo = " & Trim(vCodigo)).Length = 0 Then
            ' The displayed text is the code padded to three digits, so 5 shows as "005".
            vTab.Rows.Add(Format(vCodigo, "000"), vCodigo)
        End If
        cboEnqIPI.SelectedValue = vCodigo
    End Sub

    ''' <summary>
    ''' Lists of the operation type, IPI CST and framework, and PIS / COFINS rates, with the
    ''' values cmdOk_Click saves.
    ''' </summary>
    Private Sub mSubPreencheCombos()
        ' These 25 plain strings must stay in the same order as mCSTTipoOpe. The SelectedIndex is
        ' the only link between the text and the CST that is saved.
        cboTipoOpe.Items.AddRange(New Object() { _
            "00  - Tributada integralmente", "00  - Serviço", "00  - Simples remessa", "00  - Devolução", "00  - Importação", _
            "10  - Tributada e com ICMS ST", "20  - Com redução de base", "30  - Isenta e com ICMS ST", "40  - Isenta", _
            "41  - Não tributada", "50  - Suspensão", "51  - Diferimento", "60  - ICMS cobrado por ST", _
            "70  - Redução de base e ICMS ST", "90  - Outras", "101 - SN com crédito", "102 - SN sem crédito", _
            "103 - SN isenta por faixa", "201 - SN com crédito e ST", "202 - SN sem crédito e ST", "203 - SN isenta e ST", _
            "300 - SN imune", "400 - SN não tributada", "500 - SN ICMS cobrado por ST", "900 - SN outras"})

        ' The values are the IPI CST numbers, with 0 for "Sem IPI". mSubListaCombo stores them as
        ' Decimal.
        mSubListaCombo(cboTipoIPI, New Object(,) { _
            {"Sem IPI", 0}, {"01 - Entrada tributada com alíquota zero", 1}, {"02 - Entrada isenta", 2}, _
            {"03 - Entrada não-tributada", 3}, {"04 - Entrada imune", 4}, {"05 - Entrada com suspensão", 5}, _
            {"49 - Outras entradas", 49}, {"50 - Saída tributada", 50}, {"51 - Saída tributável com alíquota zero", 51}, _
            {"52 - Saída isenta", 52}, {"53 - Saída não-tributada", 53}, {"54 - Saída imune", 54}, _
            {"55 - Saída com suspensão", 55}, {"99 - Outras saídas", 99}})
        ' -1 and -7 are markers, not rates. 0 means a rate typed into the text box.
        ' mSubMostraAliquota relies on these three values.
        mSubListaCombo(cboTipoPIS, New Object(,) { _
            {"Não informado", -1}, {"Isento", -7}, {"0,65 % - Cumulativo", 0.65D}, {"1,65 % - Não cumulativo", 1.65D}, {"Outra alíquota", 0}})
        mSubListaCombo(cboTipoCOFINS, New Object(,) { _
            {"Não informado", -1}, {"Isento", -7}, {"3,00 % - Cumulativo", 3}, {"7,60 % - Não cumulativo", 7.6D}, {"Outra alíquota", 0}})

        Dim vEnq As New DataTable
        vEnq.Columns.Add("Tipo", GetType(String))
        ' Unlike the tables built by mSubListaCombo, this Codigo column is Integer, which is why
        ' mSubMostraEnqIPI selects with an Integer.
        vEnq.Columns.Add("Codigo", GetType(Integer))
        ' The list starts with 999 only. Any other framework code is added when a stored operation
        ' uses it.
        vEnq.Rows.Add("999 - Tributação normal", 999)
        cboEnqIPI.DataSource = vEnq
        cboEnqIPI.DisplayMember = "Tipo"
        cboEnqIPI.ValueMember = "Codigo"
    End Sub

    ''' <summary>
    ''' A two-column table is built from rows of (display text, value). Each value is converted to
    ''' Decimal, so SelectedValue comparisons must use Decimal values. UBound on dimension 1 is the
    ''' index of the last row.
    ''' </summary>
    Private Sub mSubListaCombo(ByVal vCbo As ComboBox, ByVal vItens(,) As Object)
        Dim vTab As New DataTable
        vTab.Columns.Add("Tipo", GetType(String))
        vTab.Columns.Add("Codigo", GetType(Decimal))
        For i As Integer = 0 To UBound(vItens, 1)
            vTab.Rows.Add(vItens(i, 0), CDec(vItens(i, 1)))
        Next
        vCbo.DataSource = vTab
        vCbo.DisplayMember = "Tipo"
        vCbo.ValueMember = "Codigo"
    End Sub

End Class
