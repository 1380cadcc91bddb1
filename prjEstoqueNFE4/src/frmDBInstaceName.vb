''' <summary>
''' Dialog that asks for a database name and reports whether the user confirmed or cancelled. Both
''' buttons only hide the form, so after ShowDialog returns the caller can still read the text box
''' and the flag. Invalid input resets the box to a fixed default name and keeps the dialog open.
''' </summary>
Public Class frmDBInstaceName
    ''' <summary>
    ''' Set to True by Cancel and to False by a valid OK; callers read it once the dialog is hidden.
    ''' </summary>
    Public mnCancel As Boolean = False
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Trimming first makes a name of only blanks count as empty and keeps outer spaces away
        ' from the check below.
        txtDatabase.Text = Trim(txtDatabase.Text)
        If txtDatabase.Text = "" Then
            MsgBox("Nome do Banco de dados inválido")
            txtDatabase.Text = "sydevikdb"
            Exit Sub
        End If

        ' The text is already trimmed, so any space found lies inside the name; e.g. "my db" gives
        ' position 3 and is rejected.
        If InStr(Trim(txtDatabase.Text), " ") > 1 Then
            MsgBox("Não pode haver espaço no nome do Banco de dados")
            txtDatabase.Text = "sydevikdb"
            Exit Sub
        End If
        mnCancel = False
        Me.Hide()


    End Sub
    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub pnlHEader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHeader.Paint
        Dim ctl As Control = CType(sender, Control)
        Dim thisRect As Rectangle = New Rectangle(0, 0, ctl.Width, ctl.Height)
        Dim b As Brush = New Drawing2D.LinearGradientBrush(thisRect, Color.FromArgb(134, 134, 134), Color.FromArgb(245, 245, 245), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(b, thisRect)
        b.Dispose()
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim ctl As Control = CType(sender, Control)
        Dim thisRect As Rectangle = New Rectangle(0, 0, ctl.Width, ctl.Height)
        Dim b As Brush = New Drawing2D.LinearGradientBrush(thisRect, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(b, thisRect)
        b.Dispose()

    End Sub

    Private Sub frmDBInstaceName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOK.Image = My.Resources.btn_ok_16
    End Sub
End Class
