' Sombra da lista do LansavanCombo30: janela escura semitransparente deslocada por baixo de frmGENlista
Public Class frmGENShadow

    ' Aparece sem tirar o foco do texto que está sendo digitado
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

End Class
