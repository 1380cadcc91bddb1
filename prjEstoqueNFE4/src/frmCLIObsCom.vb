''' <summary>
''' A confirmation form whose OK and Cancel buttons record the choice in mnCancel (False for OK,
''' True for Cancel) and then only hide the form, so the instance and its fields stay readable by
''' the caller afterwards. On load the buttons get their 16-pixel icons from resources, and Panel1
''' paints a vertical lavender gradient over its full size, disposing the brush after each paint.
''' </summary>
Public Class frmCLIObsCom
    Public mnCancel As Boolean

    Private Sub cmdOk_Click(sender As System.Object, e As System.EventArgs) Handles cmdOk.Click
        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub cmdCancela_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub Panel1_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim obj As Control = CType(sender, Control)
        Dim rect As New Rectangle(0, 0, obj.Width, obj.Height)
        Dim br As New System.Drawing.Drawing2D.LinearGradientBrush _
            (rect, Color.FromArgb(247, 244, 253), Color.FromArgb(220, 195, 255), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(br, rect)
        br.Dispose()
    End Sub

    Private Sub frmCLIObsCom_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.cmdCancela.Image = My.Resources.btn_cancel_16
        Me.cmdOk.Image = My.Resources.btn_ok_16
    End Sub
End Class
