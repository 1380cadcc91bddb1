' Janela sem borda onde o LansavanCombo30 mostra a lista (pnlLista) das linhas encontradas
Public Class frmGENlista

    ' A janela é criada já aqui: o pnlLista, que o combo muda para cá, tem a sua janela criada no combo,
    ' e o Mono só a leva para dentro desta quando esta já existe (senão a lista aparece vazia)
    Public Sub New()
        InitializeComponent()
        CreateHandle()
    End Sub

    ' Abre sem tirar o foco do texto que está sendo digitado
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

End Class
