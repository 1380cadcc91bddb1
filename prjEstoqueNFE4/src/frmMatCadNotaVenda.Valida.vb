Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the invoice before cmdOk_Click writes it: a customer (chosen or typed), the operation
    ''' (the CFOP the header is saved with, msCodCFOP(0)) and at least one item line; says what is
    ''' missing and puts the cursor there.
    ''' </summary>
    Private Function gFunValida01() As Boolean
        Dim i As Integer
        Dim lnItens As Integer = 0

        If mnCodCli = 0 And Trim(txtNomCli.Text) = "" Then
            MsgBox("Informe o cliente da nota fiscal", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
            txtNomCli.Focus()
            Return False
        End If

        If msCodCFOP Is Nothing OrElse Trim(msCodCFOP(0).CodCFOP & "") = "" Then
            MsgBox("Informe a natureza de operação (CFOP) da nota fiscal", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
            txtCfoOpr.Focus()
            Return False
        End If

        For i = 0 To sprItens.Rows.Count - 2
            If mFunItemValido(i) Then lnItens = lnItens + 1
        Next
        If lnItens = 0 Then
            MsgBox("A nota fiscal não tem itens", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
            sprItens.Focus()
            Return False
        End If

        Return True
    End Function

End Class
