''' <summary>
''' Generic "select one" dialog. The caller binds cboEmpresa to an ArrayList of ListItem
''' (DisplayMember "Tipo", ValueMember "Codigo") and reads mnCodEmp after ShowDialog unless
''' mnCancel is True.
''' </summary>
Public Class frmGenSelGen

    Public mnCancel As Boolean
    ''' <summary>
    ''' Codigo of the chosen ListItem after OK.
    ''' </summary>
    Public mnCodEmp As Integer

    Private Sub frmGenSelGen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BotOK.Image = My.Resources.btn_ok_16
        BotCancela.Image = My.Resources.btn_cancel_16
    End Sub

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        ' Hide keeps the default instance and its list for the caller.
        Me.Hide()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click
        If cboEmpresa.SelectedIndex < 0 Then
            MsgBox("Nenhum item selecionado")
            Exit Sub
        End If
        mnCodEmp = Val(cboEmpresa.SelectedValue)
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
