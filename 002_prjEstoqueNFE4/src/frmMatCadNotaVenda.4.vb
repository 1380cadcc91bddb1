Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Friend vFormLoad As Boolean = False     'Verifica se o formulário já foi carregado | Isso por causa do código para carregar o primeiro lançamento, evitando com isso, carregar esse código várias vezes
    Friend mnFlaAltCadCli As Boolean = False    'Esse flag permite gravar as alterações feitas no cadastro do cliente que esta na aba Cliente.

    Private gcQtdLin As Integer = 8
    Dim vFlaNFeCanCFe As Boolean = False   'Serve para se a nota for cancelada
    Dim vFlaNFeDevCFe As Boolean = False   'Serve para se a nota for devolvida

    Private Sub frmMatCadNotaVenda_Activated(sender As System.Object, e As System.EventArgs) Handles MyBase.Activated
        Cursor.Current = Cursors.Default    'Volta o cursor do mouse ao normal

        ' Activated fires every time the form regains focus, so the Tag works as a one-shot
        ' signal: "INVALIDO" closes the form on its first activation, before any focus handling.
        If Me.Tag = "INVALIDO" Then Me.Close() : Exit Sub     'Não passsou na validação | Fecha o formulário

        ' Any other non-empty Tag is cleared after focusing, so later activations, such as
        ' restoring from minimized, leave the focus where the user left it. "Carga", set in
        ' FormClosing, also lands here.
        If Me.Tag <> "" Then
            If txtCodNot.Enabled = False Then txtCodCli.Focus() Else txtCodNot.Focus()      'Da foco no código da tela | Passei o código por linha de comando, então
            Me.Tag = "" 'Comentei porque ele estava recarreando o form depois de um minimizar | Descomentei para flag a ativação da tala
        End If
    End Sub
    Private Sub frmMatCadNotaVenda_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        mSubFormLoad()
    End Sub

    Private Sub frmMatCadNotaVenda_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Setting Width or Height inside Resize raises Resize again, but the second pass finds the
        ' size at the minimum and changes nothing. Shrinking the form to 700 x 400 snaps it back
        ' to 768 x 460.
        If Me.Size.Width < 768 Then Me.Width = 768     'Para que o formulário não reduza abaixo do tamanho 768, caso contrário, o formulário fica bagunçado visualmente
        If Me.Size.Height < 460 Then Me.Height = 460    'Para que o formulário não reduza abaixo do tamanho 460, caso contrário, o formulário fica bagunçado visualmente
    End Sub
    Private Sub frmMatCadNotaVenda_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Tenho que disparar o Leave dessa caixa de texto, para 
        'Caso o usuário aperte o X (Fechar) do formulário com o foco da transportadora, essa gabiteira dispara e causa erro no programa
        txtRazSoc.Focus()

        If Me.Tag = "Cadastro de Produtos" Then
            ' The Tag changes before the call, so the next close is no longer intercepted and goes
            ' through. Until then the form stays open.
            Me.Tag = "Carga" : Call mConsultarLancamento("ZERO", 0)
            ' The form stays open after mConsultarLancamento("ZERO", 0) runs.
            e.Cancel = True     'Cancela a ação de fechar o formulário
        End If
    End Sub
    Private Sub frmMatCadNotaVenda_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Fecha a mãe, se existir    -->    Quando existir a mãe ja vai ter sido fechado os dois | Meu sistema foi programado desse jeito

        If Not IsNothing(frmMsgAddMatVen) Then
            ' The Tag is set before Close so the closing handlers of frmMsgAddMatVen can see that
            ' this form started the close.
            frmMsgAddMatVen.Tag = "Nota Fiscal"
            frmMsgAddMatVen.Close()
        End If
    End Sub
End Class
