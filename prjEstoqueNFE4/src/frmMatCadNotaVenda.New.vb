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
        ' restoring from minimized, leave the focus where the user left it.
        If Me.Tag <> "" Then
            If txtCodNot.Enabled = False Then txtCodCli.Focus() Else txtCodNot.Focus()      'Da foco no código da tela | Passei o código por linha de comando, então
            Me.Tag = "" 'Comentei porque ele estava recarreando o form depois de um minimizar | Descomentei para flag a ativação da tala
        End If
    End Sub
    Private Sub frmMatCadNotaVenda_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        mSubFormLoad()
    End Sub

End Class
