''' <summary>
''' "Sobre" box: program title, version, copyright and description from the assembly.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdOK.Image = My.Resources.btn_ok_16
        Me.Text = "Sobre " & My.Application.Info.Title
        lblTitulo.Text = My.Application.Info.Title
        lblVersao.Text = "Versão: " & gsVersionExt
        lblCopyright.Text = My.Application.Info.Copyright
        lblDescricao.Text = My.Application.Info.Description
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub pnlHeader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHeader.Paint
        Dim ctl As Control = CType(sender, Control)
        ' The rectangle starts at 0,0 because the Paint graphics use the panel's own coordinates,
        ' so the gradient covers the whole panel at any size.
        Dim thisRect As Rectangle = New Rectangle(0, 0, ctl.Width, ctl.Height)
        Dim b As Brush = New Drawing2D.LinearGradientBrush(thisRect, Color.FromArgb(0, 103, 52), Color.FromArgb(0, 215, 107), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(b, thisRect)
        ' Each paint creates a new brush, so it is disposed after the fill.
        b.Dispose()
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim ctl As Control = CType(sender, Control)
        Dim thisRect As Rectangle = New Rectangle(0, 0, ctl.Width, ctl.Height)
        ' This gradient runs top to bottom, from light grey to a darker grey.
        Dim b As Brush = New Drawing2D.LinearGradientBrush(thisRect, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(b, thisRect)
        b.Dispose()
    End Sub
End Class
