''' <summary>
''' Changes the password of the logged-in SQL Server login with sp_password, then puts the new
''' password into the session (gsSenhaUsuario and the connection strings built from it).
''' </summary>
Public Class frmUSUAlteraSenha

    Private Sub frmUSUAlteraSenha_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Each opening starts empty and shows the user logged in now (it can change at logout).
        If Me.Visible Then
            txtIdeUsu.Text = gsUserId
            txtSenhaAtual.Text = ""
            txtSenhaNova.Text = ""
            txtConfirma.Text = ""
            txtSenhaAtual.Focus()
        End If
    End Sub

    Private Sub frmUSUAlteraSenha_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BotOK.Image = My.Resources.btn_ok_16
        BotCancela.Image = My.Resources.btn_cancel_16
    End Sub

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        Me.Close()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click
        Dim lcCmd As SqlClient.SqlCommand

        If txtSenhaAtual.Text <> gsSenhaUsuario Then
            MsgBox("Senha atual não confere")
            txtSenhaAtual.Focus()
            Exit Sub
        End If
        If txtSenhaNova.Text <> txtConfirma.Text Then
            MsgBox("A confirmação não confere com a nova senha")
            txtConfirma.Focus()
            Exit Sub
        End If

        ' Without @loginame sp_password changes the password of the current login.
        Try
            lcCmd = New SqlClient.SqlCommand("EXEC sp_password @old, @new", gdbsys)
            lcCmd.Parameters.AddWithValue("@old", txtSenhaAtual.Text)
            lcCmd.Parameters.AddWithValue("@new", txtSenhaNova.Text)
            lcCmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro:" & ex.Message)
            Exit Sub
        End Try

        ' New connections (gConnectSys etc.) must log in with the new password from now on.
        gConnectSys = Replace(gConnectSys, "Password=" & gsSenhaUsuario & ";", "Password=" & txtSenhaNova.Text & ";")
        gConnectAlt = Replace(gConnectAlt, "Password=" & gsSenhaUsuario & ";", "Password=" & txtSenhaNova.Text & ";")
        gConnectCep = Replace(gConnectCep, "Password=" & gsSenhaUsuario & ";", "Password=" & txtSenhaNova.Text & ";")
        gsSenhaUsuario = txtSenhaNova.Text

        MsgBox("Senha alterada com sucesso")
        Me.Close()
    End Sub

    Private Sub PnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlComando.Paint
        Dim p As Drawing.Rectangle
        With CType(sender, Control)
            p = New Drawing.Rectangle(0, 0, .Width, .Height)
        End With
        Dim f As Drawing.Brush
        f = New Drawing.Drawing2D.LinearGradientBrush(p, _
            Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(f, p)
        f.Dispose()
    End Sub
End Class
