Imports System.Data.SqlClient

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows customer vCodCli on the registration panel (modCliTela) and returns its activity in
    ''' vSeqAtv.
    ''' </summary>
    Private Sub mSubMostraTelaCliente(ByRef vCodCli As Integer, ByRef vSeqAtv As Integer, ByVal vFlaHabilita As Boolean, ByVal vFlaNovo As Boolean)
        If vCodCli > 0 Then
            gSubMostraTelaCliente(Me, vCodCli, vSeqAtv)
        Else
            gSubLimpaTelaCliente(Me, vCodCli, vSeqAtv, True)
        End If
        If vFlaHabilita Or vFlaNovo Then mSubHabilitaCadCliente(True)
    End Sub

    ''' <summary>
    ''' Clears the registration panel; vFlaMantemCodigo keeps the code typed in txtCodCli.
    ''' </summary>
    Private Sub mSubLimpaTelaCliente(ByRef vCodCli As Integer, ByRef vSeqAtv As Integer, ByVal vFlaMantemCodigo As Boolean)
        gSubLimpaTelaCliente(Me, vCodCli, vSeqAtv, vFlaMantemCodigo)
        txtPesquisa.Text = ""
        For Each vCtl As Control In New Control() {txtCodVend_0, txtCodVend_1, txtCodVend_2}
            vCtl.Text = ""
            vCtl.Tag = 0
        Next
        txtNomVend_0.Text = ""
        txtNomVend_1.Text = ""
        txtNomVend_2.Text = ""
        txtVlrDesCta.Value = 0
        txtSaldoIni.Value = 0
    End Sub

    Private Sub mSubGravaLogCliente(ByVal vCodCli As Integer, ByRef vFlaAlt As Boolean)
        gSubGravaLogCliente(Me, vCodCli, vFlaAlt)
    End Sub

    ''' <summary>
    ''' Empties the screen (no customer shown): panel, grids and custom fields.
    ''' </summary>
    Public Sub gSubLimpaTela()
        mSubLimpaTelaCliente(mnCodCli, mnSeqAtv, False)
        sprEvento.Rows.Clear()
        sprItens.Rows.Clear()
        sprMovFinanceiro.Rows.Clear()
        sprItensOrc.Rows.Clear()
        sprExtrato.Rows.Clear()
        mSubMostraContato()
        EXT_LimpaCampo()
    End Sub

    ''' <summary>
    ''' Loads the customers of the current filter (gsFiltroCli, ordered by gsOrderCli) into
    ''' gsRecordCli and sets the record counter and the scroll bar that browse them.
    ''' </summary>
    Public Sub gSubAbreRecordSet()
        Dim vSql As String

        gsRecordCli = New DataTable
        gsRecordCli_cur = 0

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   SeqReg, "
        vSql = vSql & "   CodCli, "
        vSql = vSql & "   NomCli "
        vSql = vSql & "FROM "
        vSql = vSql & "   StCliente "
        If Trim(gsFiltroCli) <> "" Then vSql = vSql & "WHERE " & gsFiltroCli & " "
        vSql = vSql & gsOrderCli

        Try
            Dim cn As New SqlConnection(gConnectSys)
            cn.Open()
            Dim da As New SqlDataAdapter(vSql, cn)
            da.Fill(gsRecordCli)
            cn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        lblRecSel.Text = Trim(gsRecordCli.Rows.Count)
        VScroll1.Tag = "NaoProcura"
        VScroll1.Minimum = 0
        VScroll1.Maximum = Math.Max(0, gsRecordCli.Rows.Count - 1)
        VScroll1.SmallChange = 1
        VScroll1.LargeChange = 1
        VScroll1.Value = 0
        VScroll1.Tag = "Edita"

        SayRecCur.Visible = True
        SayRecSel.Visible = True
        lblRecCur.Visible = True
        lblRecSel.Visible = True
        VScroll1.Visible = gsRecordCli.Rows.Count > 1
    End Sub

    ''' <summary>
    ''' Index in vCpoContato of the contact column named vNome ("ConCpo": the contact grid's
    ''' column list); a name not found gives the spare empty slot at the end.
    ''' </summary>
    Private Function mFunBuscaCampo(ByVal vNome As String, ByVal vTabela As String) As Integer
        For i As Integer = 0 To UBound(vCpoContato) - 1
            If UCase(Trim(vCpoContato(i).Campo)) = UCase(Trim(vNome)) Then Return i
        Next
        Return UBound(vCpoContato)
    End Function

    ''' <summary>
    ''' The customer's carrier code: its name is looked up in SysFrete; an unknown code is refused
    ''' and cleared.
    ''' </summary>
    Private Sub txtCodFreCli_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodFreCli.Validating
        If Trim(txtCodFreCli.Text) = "" Then
            txtNomFreCli.Text = ""
            Exit Sub
        End If

        Try
            Dim cn As New SqlConnection(gConnectSys)
            cn.Open()
            Dim cmd As New SqlCommand("SELECT FreNom FROM SysFrete WHERE CodFre = @CodFre", cn)
            cmd.Parameters.AddWithValue("@CodFre", Trim(txtCodFreCli.Text))
            Dim vNome As Object = cmd.ExecuteScalar()
            cn.Close()
            If vNome Is Nothing OrElse IsDBNull(vNome) Then
                MsgBox("Código inválido")
                txtCodFreCli.Text = ""
                txtNomFreCli.Text = ""
            Else
                txtNomFreCli.Text = Trim(vNome)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the tab now selected for the customer shown: contacts, events, quotations, invoices
    ''' issued in the period, or the account statement.
    ''' </summary>
    Private Sub TabExtend_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabExtend.SelectedIndexChanged
        Dim vTab As TabPage = TabExtend.SelectedTab

        If vTab Is TabExt_1 Then
            mSubMostraContato()
        ElseIf vTab Is TabExt_2 Then
            mSubMostraEvento("")
        ElseIf vTab Is TabExt_3 Then
            mSubMostraOrcas("")
        ElseIf vTab Is TabExt_4 Then
            mSubMostraNFeEmitidas()
        ElseIf vTab Is TabExt_7 Then
            gSubCarregaExtrato()
        End If
    End Sub

    ''' <summary>
    ''' Items of the invoices issued to the customer between txtDtaIniVda_0 and txtDtaFimVda_0,
    ''' newest first, with their total in txtVlrTotal.
    ''' </summary>
    Private Sub mSubMostraNFeEmitidas()
        Dim vSql As String
        Dim vTotal As Decimal = 0

        sprItens.Rows.Clear()
        txtVlrTotal.Value = 0
        If mnCodCli <= 0 Then Exit Sub

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   NF.SeqReg, NF.DtaEnt, NF.CodPed, NF.CodNot, "
        vSql = vSql & "   ITE.CodMat, ITE.Descricao, ITE.UN, ITE.Qtde, ITE.VlrUnit, ITE.VlrTotal "
        vSql = vSql & "FROM "
        vSql = vSql & "   stMovNotaVda NF "
        vSql = vSql & "   INNER JOIN StMovItemVda ITE "
        vSql = vSql & "      ON ITE.TipMov = 'VEND' AND ITE.SeqEmp = NF.SeqEmp AND ITE.CodLoj = NF.CodLoj AND ITE.CodMov = NF.CodMov "
        vSql = vSql & "WHERE "
        vSql = vSql & "   NF.SeqCli = @SeqCli AND "
        vSql = vSql & "   NF.DtaEnt >= @DtaIni AND NF.DtaEnt < @DtaFim "
        vSql = vSql & "ORDER BY "
        vSql = vSql & "   NF.DtaEnt DESC, NF.CodNot DESC, ITE.SeqOrdDoc "

        Try
            Dim cn As New SqlConnection(gConnectSys)
            cn.Open()
            Dim cmd As New SqlCommand(vSql, cn)
            cmd.Parameters.AddWithValue("@SeqCli", mnCodCli)
            cmd.Parameters.AddWithValue("@DtaIni", txtDtaIniVda_0.Value.Date)
            cmd.Parameters.AddWithValue("@DtaFim", txtDtaFimVda_0.Value.Date.AddDays(1))
            Dim rs As SqlDataReader = cmd.ExecuteReader()
            Do While rs.Read
                sprItens.Rows.Add(gFunMostra(rs, "SeqReg", 0), _
                                  Format(gFunMostra(rs, "DtaEnt", Now), "dd/MM/yy"), _
                                  "NFe", "", _
                                  gFunMostra(rs, "CodPed", ""), _
                                  gFunMostra(rs, "CodNot", ""), _
                                  gFunMostra(rs, "CodMat", ""), _
                                  gFunMostra(rs, "Descricao", ""), _
                                  gFunMostra(rs, "UN", ""), _
                                  Format(gFunMostra(rs, "Qtde", 0), "0.00"), _
                                  Format(gFunMostra(rs, "VlrUnit", 0), "#,##0.00"), _
                                  Format(gFunMostra(rs, "VlrTotal", 0), "#,##0.00"))
                vTotal = vTotal + gFunMostra(rs, "VlrTotal", 0)
            Loop
            rs.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        txtVlrTotal.Value = Math.Min(txtVlrTotal.Maximum, vTotal)
    End Sub

End Class
