''' <summary>
''' Input for voiding a range of NF-e numbers (inutilização). frmMainNFE reads txtAno, txtModelo,
''' txtSerie, txtNFIni, txtNFFim and txtMotivo after ShowDialog unless mnCancel is True.
''' </summary>
Public Class frmMatCadNotaVdaInu

    ''' <summary>
    ''' Set True by Cancela and False only when every check in OK passes; both buttons hide the form
    ''' instead of closing it, so the caller can still read the fields.
    ''' </summary>
    Public mnCancel As Boolean

    Private Sub frmMatCadNotaVdaInu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Declared outside the Try so the Catch can close a reader that was opened before the
        ' failure.
        Dim lrsEmp As SqlClient.SqlDataReader = Nothing

        BotOK.Image = My.Resources.btn_ok_16
        BotCancela.Image = My.Resources.btn_cancel_16

        ' The year goes to SEFAZ with two digits; model 55 is the NF-e. The series starts as the
        ' company's current one.
        txtAno.Text = Format(Now, "yy")
        txtModelo.Text = "55"
        Try
            Dim lcCmd As New SqlClient.SqlCommand("SELECT CodSerie FROM SysEmpresa WHERE SeqReg = @SeqReg", gdbsys)
            lcCmd.Parameters.AddWithValue("@SeqReg", gnSeqEmp)
            lrsEmp = lcCmd.ExecuteReader()
            If lrsEmp.Read Then
                ' Val then Trim normalises the stored series, so "001" is shown as "1".
                txtSerie.Text = Trim(Val(gFunMostra(lrsEmp, "CodSerie", "")))
            End If
            lrsEmp.Close()
        Catch ex As Exception
            ' On any error the series box stays empty and the form still opens, with no message
            ' shown.
            If Not IsNothing(lrsEmp) Then lrsEmp.Close()
        End Try
    End Sub

    Private Sub BotCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub BotOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotOK.Click

        If Len(Trim(txtAno.Text)) <> 2 Or Not IsNumeric(txtAno.Text) Then
            MsgBox("Ano inválido, informe dois dígitos")
            txtAno.Focus()
            Exit Sub
        End If
        If Val(txtModelo.Text) = 0 Then
            MsgBox("Modelo inválido")
            txtModelo.Focus()
            Exit Sub
        End If
        If Not IsNumeric(txtSerie.Text) Then
            MsgBox("Série inválida")
            txtSerie.Focus()
            Exit Sub
        End If
        ' Val compares the numbers, not the text, so "9" to "10" passes; a single number is voided
        ' by giving it as both start and end, e.g. 120 to 120.
        If Val(txtNFIni.Text) <= 0 Or Val(txtNFFim.Text) < Val(txtNFIni.Text) Then
            MsgBox("Faixa de numeração inválida")
            txtNFIni.Focus()
            Exit Sub
        End If
        ' SEFAZ refuses a justification shorter than 15 characters.
        If Len(Trim(txtMotivo.Text)) < 15 Then
            MsgBox("A justificativa deve ter no mínimo 15 caracteres")
            txtMotivo.Focus()
            Exit Sub
        End If

        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub PnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlComando.Paint
        Dim p As Drawing.Rectangle
        With CType(sender, Control)
            p = New Drawing.Rectangle(0, 0, .Width, .Height)
        End With
        Dim f As Drawing.Brush
        ' Light grey at the top shading to dark grey at the bottom, over the whole panel; the
        ' brush is made and disposed on every paint.
        f = New Drawing.Drawing2D.LinearGradientBrush(p, _
            Color.FromArgb(245, 245, 245), Color.FromArgb(134, 134, 134), Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(f, p)
        f.Dispose()
    End Sub
End Class
