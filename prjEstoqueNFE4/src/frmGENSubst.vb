''' <summary>
''' Asks for the record that replaces mnCodOrig (shown in txtPalOrig). The caller sets the lookup
''' of txtPalDest (Connect, SQL, CampoPesquisa, CampoCodigo) and reads mnCodDest after ShowDialog
''' unless mnCancel is True.
''' </summary>
Public Class frmGENSubst

    Public mnCancel As Boolean
    Public mnCodOrig As Integer
    ''' <summary>
    ''' Code picked in txtPalDest; 0 while nothing has been picked.
    ''' </summary>
    Public mnCodDest As Integer

    Private Sub frmGENSubst_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BotOK.Image = My.Resources.btn_ok_16
        BotCancela.Image = My.Resources.btn_cancel_16
    End Sub

    Private Sub frmGENSubst_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The default instance is reused, so the previous choice is cleared each time it opens.
        If Me.Visible Then
            txtPalDest.Text = ""
            txtPalDest.Focus()
        End If
    End Sub

    Private Sub txtPalDest_Change(ByVal sender As Object, ByVal Retorno As Object, ByVal Cancel As Boolean, ByVal NoMatch As Boolean, ByVal vRet1 As Object, ByVal vRet2 As Object, ByVal vRet3 As Object) Handles txtPalDest.Change
        If Cancel Or NoMatch Then
            mnCodDest = 0
        Else
            mnCodDest = Val(Retorno & "")
        End If
    End Sub

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click
        ' The replacement must be another record than the one being replaced.
        If mnCodDest = 0 Or mnCodDest = mnCodOrig Then
            MsgBox("Selecione o destino da substituição")
            txtPalDest.Focus()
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
