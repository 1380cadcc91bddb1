''' <summary>
''' Start-up splash. The start sequence writes each step into lblStatus (and calls Refresh, since
''' the message loop is busy); frmMainNFE's tmrEspera hides it when the start is over.
''' </summary>
Public Class frmEntra

    Private Sub frmEntra_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersao.Text = "Versão: " & gsVersionExt
    End Sub

    Private Sub frmEntra_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim thisRect As Rectangle = New Rectangle(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        Dim b As Brush = New Drawing2D.LinearGradientBrush(thisRect, Color.FromArgb(0, 103, 52), Color.FromArgb(0, 215, 107), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(b, thisRect)
        b.Dispose()
    End Sub
End Class
