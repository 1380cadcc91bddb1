Partial Class frmMATCadPedVenda
	Inherits System.Windows.Forms.Form
#Region "Windows forms Designer"
#End Region
End Class
