Imports System.Data.SqlClient

''' <summary>
''' Detail of one mailing campaign (SysCampanha), opened from frmPRTCampanha's Detalhe button.
''' Salvar writes the description and date back; Cancela leaves the row as it was.
''' </summary>
Public Class frmPRTCampDet

    Public mnCancel As Boolean
    Private mnSeqReg As Long

    ''' <summary>
    ''' Sets mnSeqReg, which cmdOk_Click updates, so call this before showing the form. With no
    ''' matching row, the fields keep a blank description and today's date.
    ''' </summary>
    Public Sub mSubMostraTela(ByVal vSeqReg As Long)
        Dim rs As SqlDataReader = Nothing

        mnSeqReg = vSeqReg
        txtDescricao.Text = ""
        txtData.Value = Today

        If gSubOpenDynaset(gdbsys, "SELECT Descricao, DATA FROM SysCampanha WHERE SeqReg = " & Str(vSeqReg), rs, 0) Then
            If rs.Read Then
                txtDescricao.Text = gFunMostra(rs, "Descricao", "")
                ' A null or non-date DATA leaves today's date in place.
                If IsDate(gFunMostra(rs, "DATA", "")) Then txtData.Value = gFunMostra(rs, "DATA", Today)
            End If
            rs.Close()
        End If
    End Sub

    Private Sub frmPRTCampDet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub

    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        ' Hide rather than Close keeps the instance alive, so the caller can still read mnCancel
        ' after the modal call returns.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Trim(txtDescricao.Text) = "" Then
            MsgBox("Descrição inválida")
            txtDescricao.Focus()
            Exit Sub
        End If

        ' The key is mnSeqReg, so without an earlier mSubMostraTela call this updates SeqReg 0.
        Dim cmd As New SqlCommand("UPDATE SysCampanha SET Descricao = @Descricao, DATA = @Data WHERE SeqReg = @SeqReg", gdbsys)
        cmd.Parameters.AddWithValue("@Descricao", Trim(txtDescricao.Text))
        cmd.Parameters.AddWithValue("@Data", txtData.Value.Date)
        cmd.Parameters.AddWithValue("@SeqReg", mnSeqReg)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' On a failed update the dialog stays open and mnCancel keeps its previous value.
            Exit Sub
        End Try

        mnCancel = False
        Me.Hide()
    End Sub
End Class
