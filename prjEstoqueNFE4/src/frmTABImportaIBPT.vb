' Lets the user import an IBPT table from a CSV file. On load it reads the stored version
' parameter to show whether a table exists. OK opens a file picker, passes the chosen path to
' gSubCarregaArqIBPT and closes the form; cancelling the picker only shows a message.
Imports System.Windows.Forms


Public Class frmTABImportaIBPT

    Private vIndIBPT_VER As String

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' Hands the label's Tag text to the shell to open, so the target is held in Tag rather
        ' than in the link text.
        Process.Start(LinkLabel1.Tag.ToString)

    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked

        Process.Start(LinkLabel2.Tag.ToString)

    End Sub

    Private Sub frmTABImportaIBPT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.cmdCancela.Image = My.Resources.ico_sair_16
        Me.cmdOk.Image = My.Resources.btn_saveexit_16

        ' An empty default means no version parameter is stored, which is shown as no table yet.
        vIndIBPT_VER = gFunPegaParametroSQL("gParIBPT_versao", "")
        If vIndIBPT_VER = "" Then
            lblVersao.Text = "Ainda não tem uma tabela IBPT no sistema"
        Else
            lblVersao.Text = "Versão da sua tabela IBPT: " & vIndIBPT_VER
        End If

    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim vControle As Control = CType(sender, Control)
        Dim vRetangulo As New Rectangle(0, 0, vControle.Width, vControle.Height)
        ' Vertical gradient from light grey at the top to darker grey at the bottom; the brush is
        ' disposed right after filling.
        Dim vPincel As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(vRetangulo, Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(vPincel, vRetangulo)
        vPincel.Dispose()

    End Sub

    Private Sub cmdCancela_Click(sender As Object, e As EventArgs) Handles cmdCancela.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        Dim vCaminho As String

        Me.OpenFileDialog1.Filter = "Arquivo IBPT|*.CSV"
        Me.OpenFileDialog1.DefaultExt = "*.CSV"

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            'o arquivo foi escolhido e confirmado
            vCaminho = OpenFileDialog1.FileName

            Call gSubCarregaArqIBPT(vCaminho)
            ' The form closes once the import call returns, since no result from it is checked.
            Me.Close()

        Else
            MsgBox("Operação cancelada")
        End If


    End Sub
End Class
