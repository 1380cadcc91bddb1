Imports System.Data.SqlClient

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DANFE of the invoice shown (enabled when authorised): NorreRen saves it to
    ''' Path\PDF\&lt;chave&gt;-nfe.PDF and prints it, as after the transmission.
    ''' </summary>
    Private Sub cmdImprimeDanfe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimeDanfe.Click
        Dim objNFe As New NorreRen.modEnvia
        objNFe.gSubPrintDanfe(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, False, mnSeqEmp, 0)
        objNFe = Nothing
    End Sub

    ' Texto legal da condição de uso da CC-e (xCondUso), que acompanha cada correção.
    Private Const mcCondUsoCCe As String = "A Carta de Correcao e disciplinada pelo paragrafo 1o-A do art. 7o do Convenio S/N, de 15 de dezembro de 1970 e pode ser utilizada para regularizacao de erro ocorrido na emissao de documento fiscal, desde que o erro nao esteja relacionado com: I - as variaveis que determinam o valor do imposto tais como: base de calculo, aliquota, diferenca de preco, quantidade, valor da operacao ou da prestacao; II - a correcao de dados cadastrais que implique mudanca do remetente ou do destinatario; III - a data de emissao ou de saida."

    ''' <summary>
    ''' NF-e commands of the invoice shown, through NorreRen: transmit, status query, cancel
    ''' (reason asked), CC-e (correction asked, kept as the note's next event when accepted, e-mailed); the message of
    ''' the library is shown, then the note again with its buttons.
    ''' </summary>
    Private Sub cmdTransmite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTransmite.Click, cmdStatusNFe.Click, cmdExcluir.Click, cmdCCe.Click
        Dim objNFe As New NorreRen.modEnvia
        Dim vMsg As String = ""
        Dim vTexto As String
        Dim vtpEmis As String = CStr(cbotpEmis.SelectedValue)

        If mnSeqReg = 0 Then Exit Sub
        If sender Is cmdTransmite Then
            objNFe.gFunTransmiteNFE(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, gVersaoApp, vtpEmis, vMsg, False, mnSeqEmp, 0)
        ElseIf sender Is cmdStatusNFe Then
            objNFe.gFunConsultaNFE(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, gVersaoApp, vtpEmis, vMsg, mnSeqEmp, 0)
        ElseIf sender Is cmdExcluir Then
            vTexto = InputBox("Motivo do cancelamento (mínimo 15 caracteres)", "Cancelamento da NF-e " & txtCodNot.Text)
            If Trim(vTexto) = "" Then Exit Sub
            objNFe.gFunCancelaNFeEve(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, Trim(vTexto), gVersaoApp, vMsg, mnSeqEmp, 0)
        Else
            vTexto = InputBox("Texto da correção (mínimo 15 caracteres)", "Carta de Correção da NF-e " & txtCodNot.Text)
            If Trim(vTexto) = "" Then Exit Sub
            Dim cn As New SqlConnection(gConnectSys)
            Dim cmd As New SqlCommand("INSERT INTO StMovNotaVdaEvento (SeqRegNFe, nSeqEvento, dhEvento, tpEvento, descEvento, xCorrecao, xCondUso) " &
                                      "SELECT @SeqRegNFe, COALESCE(MAX(nSeqEvento), 0) + 1, GETDATE(), '110110', 'Carta de Correcao', @xCorrecao, @xCondUso FROM StMovNotaVdaEvento WHERE SeqRegNFe = @SeqRegNFe " &
                                      "SELECT MAX(SeqReg) FROM StMovNotaVdaEvento WHERE SeqRegNFe = @SeqRegNFe", cn)
            cmd.Parameters.AddWithValue("@SeqRegNFe", mnSeqReg)
            cmd.Parameters.AddWithValue("@xCorrecao", Trim(vTexto))
            cmd.Parameters.AddWithValue("@xCondUso", mcCondUsoCCe)
            cn.Open()
            Dim vSeqEvento As Integer = CInt(cmd.ExecuteScalar())
            cn.Close()
            ' An accepted correction goes to the customer by e-mail (its procCCeNFe file).
            If objNFe.gFunTransmiteCCe(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, vSeqEvento, gVersaoApp, vMsg, mnSeqEmp, 0) Then
                objNFe.mSubEnviaEmailCCe(txtEMail.Text, gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, vSeqEvento, mnSeqEmp, 0)
            Else
                ' A correction not accepted leaves no row to move the next one's sequence (a
                ' duplicate, 573, is kept by the library as registered: FlaOK 1).
                cmd = New SqlCommand("DELETE FROM StMovNotaVdaEvento WHERE SeqReg = @SeqReg AND FlaOK IS NULL", cn)
                cmd.Parameters.AddWithValue("@SeqReg", vSeqEvento)
                cn.Open()
                cmd.ExecuteNonQuery()
                cn.Close()
            End If
        End If
        objNFe = Nothing
        If vMsg <> "" Then MsgBox(vMsg)
        mSubMostraTela(mnSeqReg)
    End Sub

    ''' <summary>E-mail of the authorised note (XML and DANFE) to the customer's address.</summary>
    Private Sub cmdNFEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNFEmail.Click
        Dim objNFe As New NorreRen.modEnvia
        objNFe.mSubEnviaEmail(txtEMail.Text, gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, mnSeqEmp, 0)
        objNFe = Nothing
        mSubMostraTela(mnSeqReg)
    End Sub

    ''' <summary>Opens the folder of the note's XML (Autorizados) or of its DANFE PDF.</summary>
    Private Sub cmdOpenFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenFolder.Click, cmdOpenFolderPDF.Click
        Dim objNFe As New NorreRen.modEnvia
        Dim vArq As String
        If sender Is cmdOpenFolder Then
            vArq = objNFe.gFunPegaPath(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, mnSeqEmp, 0)
        Else
            vArq = objNFe.gFunPegaPathPDF(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, mnSeqReg, mnSeqEmp, 0)
        End If
        objNFe = Nothing
        If vArq = "" Then Exit Sub
        ' The library's paths are built with "\"; the folder is handed on in this system's form, to
        ' its file manager (Mono's shell execute opens no folder: xdg-open does it on Linux).
        vArq = IO.Path.GetDirectoryName(Replace(vArq, "\", IO.Path.DirectorySeparatorChar))
        If IO.Path.DirectorySeparatorChar = "\"c Then Process.Start(vArq) Else Process.Start("xdg-open", """" & vArq & """")
    End Sub

    ''' <summary>
    ''' The small buttons beside the access key (copy, XML and PDF folders) start hidden; they are
    ''' shown while mSubHabilitaBotaoNFE enables them for the note shown.
    ''' </summary>
    Private Sub cmdCopyChaveAcesso_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopyChaveAcesso.EnabledChanged, cmdOpenFolder.EnabledChanged, cmdOpenFolderPDF.EnabledChanged
        CType(sender, Control).Visible = CType(sender, Control).Enabled
    End Sub

    ''' <summary>The access key of the note to the clipboard.</summary>
    Private Sub cmdCopyChaveAcesso_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopyChaveAcesso.Click
        If sayChaveAcesso.Text <> "" Then Clipboard.SetText(sayChaveAcesso.Text)
    End Sub

End Class
