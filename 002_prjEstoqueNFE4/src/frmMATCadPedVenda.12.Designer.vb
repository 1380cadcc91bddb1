Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

End Class
