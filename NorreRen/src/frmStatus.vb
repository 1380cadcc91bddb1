''' <summary>
''' A status window that shows its close button's image from resources once loaded, closes when that
''' button is clicked, and fills its command panel with a vertical two-colour gradient on every
''' repaint.
''' </summary>
Public Class frmStatus

    Private Sub cmdSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando_gold.Paint
        Dim pnl As Control = CType(sender, Control)
        ' The rectangle is in the panel's own client coordinates, so the gradient covers the whole
        ' panel at its current size.
        Dim rect As Rectangle = New Rectangle(0, 0, pnl.Width, pnl.Height)
        Dim b As System.Drawing.Brush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.FromArgb(233, 238, 245), Color.FromArgb(201, 214, 231), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(b, rect)
        ' A new brush is made on every paint, so it is disposed here to release its GDI resources.
        b.Dispose()
    End Sub

    Private Sub frmStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdSair.Image = My.Resources.ico_sair_48
    End Sub


End Class
