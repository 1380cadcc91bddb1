''' <summary>
''' Form that assigns the cancel and OK button icons on load.
''' </summary>
Public Class frmTABEnquete
    Private Sub frmTABEnquete_Load(sender As Object, e As EventArgs) Handles Me.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub
End Class
