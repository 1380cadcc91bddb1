Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves all four panels' Paint events and hands sender and e to the sales-invoice
    ''' form's routine, so both forms share one title painting.
    ''' </summary>
    Private Sub pnlTitulo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlEmpNome.Paint, pnlCodNota.Paint, pnlTitItens.Paint, pnlComando.Paint
        frmMatCadNotaVenda.mSubPintaTitulo(sender, e)
    End Sub

    ''' <summary>
    ''' Both tab pages are painted by the sales-invoice form's shared field-area routine.
    ''' </summary>
    Private Sub pnlCampos_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Tab_end_fat.Paint, Tab_end_ent.Paint
        frmMatCadNotaVenda.mSubPintaCampos(sender, e)
    End Sub

End Class
