''' <summary>
''' Picks one entry of lstListagem (a report to print, an address among several CEP results).
''' The caller fills the list, may place the window (Left/Top, Width/Height) and reads
''' lstListagem.SelectedIndex after ShowDialog unless mnCancel is True.
''' </summary>
Public Class frmPRTSeleciona

    Public mnCancel As Boolean

    Private Sub frmPRTSeleciona_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BotOK.Image = My.Resources.btn_ok_16
        BotCancela.Image = My.Resources.btn_cancel_16
    End Sub

    Private Sub frmPRTSeleciona_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Each opening starts on the first entry, so OK always returns a valid index.
        If Me.Visible And lstListagem.Items.Count > 0 Then
            lstListagem.SelectedIndex = 0
            lstListagem.Focus()
        End If
    End Sub

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click, lstListagem.DoubleClick
        If lstListagem.SelectedIndex < 0 Then
            MsgBox("Nenhum item selecionado")
            Exit Sub
        End If
        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub PnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlComando.Paint
        Dim p As New Drawing.Rectangle(0, 0, CType(sender, Control).Width, CType(sender, Control).Height)
        Using br As Brush = New Drawing.Drawing2D.LinearGradientBrush(p, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, p)
        End Using
    End Sub
End Class
