Namespace My

    ' The program's dialogs end with Me.Hide (frmUSULogin, frmLicenca, frmGENPeriodo, ...). On
    ' Windows the forms that ShowDialog disabled are enabled again when the dialog's loop ends; Mono
    ' enables them again only when the dialog closes, so after a hidden dialog the main window and
    ' its children stayed disabled. When no modal dialog is shown, the open forms are enabled again;
    ' when a dialog hidden over another left every shown dialog disabled (frmDBName over the login),
    ' the last shown one is enabled again.
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            AddHandler System.Windows.Forms.Application.Idle, AddressOf mSubReabilitaForms
        End Sub

        Private Sub mSubReabilitaForms(ByVal sender As Object, ByVal e As EventArgs)
            Dim lcForms() As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToArray()
            Dim lcModais() As Form = lcForms.Where(Function(f) f.Visible And f.Modal).ToArray()
            If lcModais.Length > 0 Then
                If Not lcModais.Any(Function(f) f.Enabled) Then lcModais.Last().Enabled = True
                Exit Sub
            End If
            For Each lcForm As Form In lcForms
                If Not lcForm.Enabled Then lcForm.Enabled = True
            Next
        End Sub

    End Class

End Namespace
