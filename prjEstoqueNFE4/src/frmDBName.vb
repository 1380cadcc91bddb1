''' <summary>
''' Picks the SQL Server for the login. The caller fills txtServer, shows the dialog and takes
''' txtServer back unless mnCancel is True. The list offers the servers gFunAbreFechaBase keeps in
''' the INI file ([DataBase] Servers, ";"-separated).
''' </summary>
Public Class frmDBName
    ''' <summary>
    ''' The form hides instead of closing, so the caller can read mnCancel and txtServer after
    ''' ShowDialog returns.
    ''' </summary>
    Public mnCancel As Boolean = False

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Trim(txtServer.Text) = "" Then
            MsgBox("Nome do servidor inválido")
            Exit Sub
        End If
        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub frmDBName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ls_Buffer As String
        Dim li_Tamanho As Integer
        Dim ls_Server As String = txtServer.Text

        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOK.Image = My.Resources.btn_ok_16

        txtServer.Items.Clear()
        ls_Buffer = Space(255)
        li_Tamanho = GetPrivateProfileString("DataBase", "Servers", "", ls_Buffer, Len(ls_Buffer), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
        If li_Tamanho > 0 Then
            Dim ls_string As String = Mid(ls_Buffer, 1, li_Tamanho)
            Do While ls_string <> ""
                txtServer.Items.Add(gFunPegaPalDelimitado(ls_string, ";"))
            Loop
        End If
        ' The server the caller put in before the dialog opened stays the current text.
        txtServer.Text = ls_Server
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
End Class
