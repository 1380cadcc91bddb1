''' <summary>
''' Checks a login by opening a SQL Server connection to gServerName and gDtabaseName with the typed
''' user ID and password, so a successful open is the credential check itself. The caller reads the
''' public fields after the form hides: mnCancel tells whether the login failed or was cancelled,
''' mnUserID holds the trimmed name, and mnSeqUsu holds the database user number. The other handlers
''' only set focus, select text, paint gradient panels and load button images.
''' </summary>
Public Class frmUSUValida
    Public mnUserID As String
    Public mnSeqUsu As Integer
    Public mnCancel As Boolean

    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim lcstring As String
        Dim lccnxBanco As SqlClient.SqlConnection
        Dim lcdtrUsuario As SqlClient.SqlDataReader = Nothing
        Dim lcquery As String
        Dim lcbuilder As New SqlClient.SqlConnectionStringBuilder()

        lcbuilder.DataSource = gServerName & ""
        lcbuilder.UserID = Trim(txtIdeUsu.Text)
        lcbuilder.Password = Trim(txtSenha.Text)
        lcbuilder.InitialCatalog = gDtabaseName & ""
        lcstring = lcbuilder.ConnectionString

        ' Any failure to open, SQL or otherwise, sets mnCancel and exits without hiding, so the
        ' form stays up for another try.
        Try
            lccnxBanco = New SqlClient.SqlConnection(lcstring)
            lccnxBanco.Open()


        Catch ex As SqlClient.SqlException
            mnCancel = True
            MsgBox("Usuário ou senha invalido")
            Exit Sub
        Catch ex As Exception
            mnCancel = True
            MsgBox("Usuário ou senha invalido")
            Exit Sub
        End Try
        ' This connection serves only as the password test; the user lookup below runs on gdbsys
        ' instead.
        lccnxBanco.Close()

        ' The name is trimmed and upper-cased before the comparison, so "sa" or " Sa " also gets
        ' number 0 without a query.
        If Trim(UCase(txtIdeUsu.Text)) = "SA" Then
            mnSeqUsu = 0
        Else
            ' Doubling single quotes keeps the name inside one string literal in the sp_helpuser
            ' call.
            lcquery = "sp_helpuser '" & Replace(Trim(txtIdeUsu.Text), "'", "''") & "'"
            mnSeqUsu = -1
            ' If gSubOpenDynaset returns False, the reader is never read and mnSeqUsu stays -1.
            If gSubOpenDynaset(gdbsys, lcquery, lcdtrUsuario, CommandBehavior.Default) Then
                ' With no row returned, mnSeqUsu stays -1: no user, no rights.
                If lcdtrUsuario.Read Then
                    ' Only the first row's UserID column is used.
                    mnSeqUsu = lcdtrUsuario.Item("UserID")
                End If
                lcdtrUsuario.Close()
            End If
        End If

        ' mnCancel is cleared only here, after the connection has opened and the lookup has run.
        mnCancel = False
        mnUserID = Trim(txtIdeUsu.Text)
        Me.Hide()
    End Sub

    Private Sub frmUSUValida_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtIdeUsu.Focus()
    End Sub

    Private Sub txtIdeUsu_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdeUsu.GotFocus
        txtIdeUsu.SelectAll()
    End Sub

    Private Sub txtSenha_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSenha.GotFocus
        txtSenha.SelectAll()
    End Sub

    Private Sub pnlHEader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHeader.Paint
        Dim lController As Control
        Dim lrect As Rectangle
        Dim lBrush As Brush
        lController = sender
        lrect = New Rectangle(0, 0, lController.Width, lController.Height)
        ' The brush spans the whole panel from the darker to the lighter colour and is disposed
        ' after each paint.
        lBrush = New Drawing2D.LinearGradientBrush(lrect, Color.FromArgb(147, 134, 19), Color.FromArgb(245, 239, 177), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(lBrush, lrect)
        lBrush.Dispose()
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim lController As Control
        Dim lrect As Rectangle
        Dim lBrush As Brush
        lController = sender
        lrect = New Rectangle(0, 0, lController.Width, lController.Height)
        lBrush = New Drawing2D.LinearGradientBrush(lrect, Color.FromArgb(245, 239, 177), Color.FromArgb(207, 194, 79), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(lBrush, lrect)
        lBrush.Dispose()

    End Sub

    Private Sub frmUSUValida_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOK.Image = My.Resources.btn_ok_16
    End Sub
End Class
