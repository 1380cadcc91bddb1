' Janela sem borda onde o LansavanCombo30 mostra a lista (pnlLista) das linhas encontradas
Public Class frmGENlista

    ' Abre sem tirar o foco do texto que está sendo digitado
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

End Class
