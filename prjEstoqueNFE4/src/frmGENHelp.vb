''' <summary>
''' A window whose close button only hides it, leaving the instance and its fields in place so the
''' same window can be shown again; its command panel paints itself with a vertical gradient from
''' light to darker gray.
''' </summary>
Public Class frmGENHelp

    Public mnAutoriza As Boolean

    '##############################################################################
    '################################################## BOTÃO OK
    '##############################################################################
    Private Sub CmdFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFechar.Click

        Me.Hide()

    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim p As Drawing.Rectangle

        With CType(sender, Control)
            p = New Drawing.Rectangle(0, 0, .Width, .Height)
        End With

        Dim f As Drawing.Brush
        f = New Drawing.Drawing2D.LinearGradientBrush(p, _
            Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)

        e.Graphics.FillRectangle(f, p)
        ' A new gradient brush is built on every repaint, so it is disposed right after the fill
        ' to release its GDI+ resources.
        f.Dispose()

    End Sub

End Class
