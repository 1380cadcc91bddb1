' Form that takes a date range and passes it to NorreRen.modEnvia to build a batch, closing only
' when that routine reports success.
Imports System.Data.SqlClient

Public Class frmGerRemessa

    Private Sub cmdSalvar_Click(sender As Object, e As EventArgs) Handles cmdSalvar.Click

        ' Equal start and end dates pass this check; only an end before the start is refused.
        If txtDtaFinal.Value < txtDtaInicial.Value Then
            MsgBox("Data final não pode ser menor que a data inicial")
            Exit Sub
        End If

        Dim Remessa As New NorreRen.modEnvia

        ' Uses the global connection and user settings, lets the routine write progress to
        ' lblStatus, and on a False result keeps the form open for another try.
        If Remessa.mSubGeraLoteNFe(gServerName, _
                gDtabaseName, gsUserId, gsSenhaUsuario, _
                Me.txtDtaInicial.Value, Me.txtDtaFinal.Value, Me.lblStatus, gnSeqEmp, 0, _
                False) Then

            Remessa = Nothing

            Me.Close()

        Else
            Remessa = Nothing
        End If

    End Sub

    Private Sub BotCancela_Click(sender As Object, e As EventArgs) Handles BotCancela.Click
        Me.Close()
    End Sub

    Private Sub frmGerRemessa_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim cmbReader As SqlDataReader = Nothing
        Dim lcConn As New SqlConnection

        Try
            ' Opens the system connection only to prove it is reachable; on failure the message
            ' shows and the controls below stay visible.
            lcConn = New SqlClient.SqlConnection(gConnectSys)
            lcConn.Open()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' The connection is only needed for the test above, so it is released at once.
        lcConn.Dispose()

        Me.cboConta.Visible = False
        Me.lblLoja.Visible = False

    End Sub

End Class
