''' <summary>
''' A dialog that reports how it was dismissed through mnCancel: OK stores 0 and Cancel stores -1,
''' and both buttons hide the form so the caller can read the field afterwards.
''' </summary>
Public Class frmGENPeriodo

    ''' <summary>
    ''' Until a button is clicked this keeps the Integer default of 0, which reads the same as OK.
    ''' </summary>
    Public mnCancel As Integer

    '##############################################################################
    '################################################## BOTAO CANCELA
    '##############################################################################
    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click

        mnCancel = -1

        Me.Hide()

    End Sub

    '##############################################################################
    '################################################## BOTAO OK
    '##############################################################################
    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click

        mnCancel = 0

        Me.Hide()

    End Sub

    Private Sub PnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlComando.Paint

        Dim p As Drawing.Rectangle

        ' The rectangle covers the whole panel from its own origin, so the gradient spans its full
        ' height.
        With CType(sender, Control)
            p = New Drawing.Rectangle(0, 0, .Width, .Height)
        End With

        Dim f As Drawing.Brush
        f = New Drawing.Drawing2D.LinearGradientBrush(p, _
            Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)

        e.Graphics.FillRectangle(f, p)
        ' The brush is created on each repaint and disposed here so its GDI+ resources are freed.
        f.Dispose()

    End Sub
End Class
