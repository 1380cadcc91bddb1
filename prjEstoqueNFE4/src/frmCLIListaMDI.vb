Imports System.Data.SqlClient

''' <summary>
''' Customer list window (MDI child). It lists the customers of the current customer filter
''' (gsFiltroCli, all customers when empty) and opens the one double-clicked in
''' frmCLICadastraMDI, which closes this list when it closes.
''' </summary>
Public Class frmCLIListaMDI

    Private Sub frmCLIListaMDI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gSubMostraTela()
    End Sub

    ''' <summary>
    ''' (Re)loads the list; column 0 holds the StCliente SeqReg and is hidden.
    ''' </summary>
    Public Sub gSubMostraTela()
        Dim vSql As String
        Dim tbl As New DataTable

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   SeqReg, "
        vSql = vSql & "   CodCli AS Código, "
        vSql = vSql & "   NomCli AS Nome, "
        vSql = vSql & "   EndCid AS Cidade, "
        vSql = vSql & "   EndUF  AS UF, "
        vSql = vSql & "   NumTel AS Telefone "
        vSql = vSql & "FROM "
        vSql = vSql & "   StCliente "
        If Trim(gsFiltroCli) <> "" Then
            vSql = vSql & "WHERE " & gsFiltroCli & " "
        End If
        vSql = vSql & "ORDER BY "
        vSql = vSql & "   NomCli "

        Try
            Dim cn As New SqlConnection(gConnectSys)
            cn.Open()
            Dim da As New SqlDataAdapter(vSql, cn)
            da.Fill(tbl)
            cn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Grid1.DataSource = tbl
        Grid1.Columns(0).Visible = False
        Grid1.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    Private Sub Grid1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        mSubAbreCliente(e.RowIndex)
    End Sub

    Private Sub mSubAbreCliente(ByVal vRow As Integer)
        ' A customer being edited is not replaced by another one.
        If gFunIsLoad("frmCLICadastraMDI") AndAlso frmCLICadastraMDI.mnModoEdt Then
            MsgBox("O cadastro de clientes está em edição")
            Exit Sub
        End If

        frmCLICadastraMDI.MdiParent = Me.MdiParent
        frmCLICadastraMDI.Show()
        frmCLICadastraMDI.gSubMostraTela(Val(Grid1.Item(0, vRow).Value))
        frmCLICadastraMDI.BringToFront()
    End Sub
End Class
