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

End Class
