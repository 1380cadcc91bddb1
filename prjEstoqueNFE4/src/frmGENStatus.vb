''' <summary>
''' Modeless progress window ("Gravando a Nota Fiscal", "Imprimindo...(Pag. n)"). The caller sets
''' mnCancel to False, writes lblStatus while it works and reads mnCancel between steps.
''' </summary>
Public Class frmGENStatus

    ''' <summary>
    ''' True after Cancela; the caller stops at its next check and hides the window.
    ''' </summary>
    Public mnCancel As Boolean

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        lblStatus.Text = "Cancelando..."
        lblStatus.Refresh()
    End Sub

    Private Sub frmGENStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BotCancela.Image = My.Resources.btn_cancel_16
    End Sub

    Private Sub PnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlComando.Paint
        Dim p As Drawing.Rectangle
        With CType(sender, Control)
            p = New Drawing.Rectangle(0, 0, .Width, .Height)
        End With
        Dim f As Drawing.Brush
        f = New Drawing.Drawing2D.LinearGradientBrush(p, _
            Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(f, p)
        f.Dispose()
    End Sub
End Class
