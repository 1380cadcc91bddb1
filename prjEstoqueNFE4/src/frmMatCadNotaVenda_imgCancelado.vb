''' <summary>
''' gSubPosition moves the form, converting both untyped arguments with CInt before setting Top and
''' Left.
''' </summary>
Public Class frmMatCadNotaVenda_imgCancelado

    Sub gSubPosition(ByVal vLeft, ByVal vTop)
        Me.Top = CInt(vTop)
        Me.Left = CInt(vLeft)
    End Sub


End Class
