Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imprime and Fatura print the invoice shown with a RelFAT*.PRT layout, Boleto with a
    ''' RelCBA*.PRT layout (the layouts beside the exe whose presence the screen's Load looks for),
    ''' through gSubImprimeConf as the customer screen prints relCliente.PRT; the layout's
    ''' #PARAMETRO gets the invoice's SeqReg. Among several layouts the user picks one.
    ''' </summary>
    Private Sub cmdImprime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprime.Click, cmdImprimeFat.Click, cmdImprimeFatCodBar.Click
        Dim lcLayouts As New List(Of String)
        Dim lcArq As String

        lcArq = Dir(My.Application.Info.DirectoryPath & If(sender Is cmdImprimeFatCodBar, "\RelCBA*.PRT", "\RelFAT*.PRT"), vbNormal)
        Do While lcArq <> ""
            lcLayouts.Add(lcArq)
            lcArq = Dir()
        Loop
        If lcLayouts.Count = 0 Then Exit Sub

        lcArq = lcLayouts(0)
        If lcLayouts.Count > 1 Then
            frmPRTSeleciona.lstListagem.Items.Clear()
            frmPRTSeleciona.lstListagem.Items.AddRange(lcLayouts.ToArray())
            frmPRTSeleciona.ShowDialog()
            If frmPRTSeleciona.mnCancel Then Exit Sub
            lcArq = lcLayouts(frmPRTSeleciona.lstListagem.SelectedIndex)
        End If

        gSubImprimeConf(gdbsys, My.Application.Info.DirectoryPath & "\" & lcArq, Trim(mnSeqReg), "Printer")
    End Sub

End Class
