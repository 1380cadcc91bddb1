''' <summary>
''' Form whose load handler puts the ico_sair_16 image from the project resources on the cmdSair
''' button, and whose cmdSair click handler closes the form.
''' </summary>
Public Class frmRELDetalhe

    Public mTitulo As String
    Public mFlaNoResize As Boolean

    Private Sub cmdSair_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub


    Private Sub sprDetalhe_Click(ByVal Col As Long, ByVal Row As Long)

    End Sub

    Private Sub frmRELDetalhe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdSair.Image = My.Resources.ico_sair_16
    End Sub
End Class
