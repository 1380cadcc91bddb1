Imports System.Data.SqlClient
Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
End Class
