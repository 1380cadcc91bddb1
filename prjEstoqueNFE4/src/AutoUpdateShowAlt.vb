''' <summary>
''' Dialog that records which button was pressed in mnCancel and hides itself instead of closing, so
''' the instance and the flag can still be read afterwards; the command panel fills itself with a
''' light-to-dark vertical gradient.
''' </summary>
Public Class AutoUpdateShowAlt
    ''' <summary>
    ''' Initialised to True; only the OK handler sets it False.
    ''' </summary>
    Public mnCancel As Boolean = True
    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click
        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim myRect As Control = CType(sender, Control)
        Dim myRectangle As New Rectangle(0, 0, myRect.Width, myRect.Height)
        Dim myLinearGradientBrush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(myRectangle, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(myLinearGradientBrush, myRectangle)
        myLinearGradientBrush.Dispose()
    End Sub

End Class
