Imports System.Data.SqlClient

''' <summary>
''' Sales invoice list window (MDI child): the invoices of the current company, newest first. The
''' one double-clicked is shown in frmMatCadNotaVenda, which closes this list when it closes.
''' </summary>
Public Class frmMATListaNotaVenda

    Private Sub frmMATListaNotaVenda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gSubMostraTela()
    End Sub

    ''' <summary>
    ''' (Re)loads the list; column 0 holds the stMovNotaVda SeqReg and is hidden.
    ''' </summary>
    Public Sub gSubMostraTela()
        Dim vSql As String
        Dim tbl As New DataTable

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   stMovNotaVda.SeqReg, "
        vSql = vSql & "   stMovNotaVda.CodNot   AS Nota, "
        vSql = vSql & "   stMovNotaVda.CodSerie AS Série, "
        vSql = vSql & "   stMovNotaVda.DtaEnt   AS Emissão, "
        vSql = vSql & "   stCliente.NomCli      AS Cliente, "
        vSql = vSql & "   stMovNotaVda.StatusNFE AS Status "
        vSql = vSql & "FROM "
        vSql = vSql & "   stMovNotaVda "
        vSql = vSql & "   LEFT JOIN stCliente "
        vSql = vSql & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
        vSql = vSql & "WHERE "
        vSql = vSql & "   stMovNotaVda.SeqEmp = @SeqEmp "
        vSql = vSql & "ORDER BY "
        vSql = vSql & "   stMovNotaVda.DtaEnt DESC, "
        vSql = vSql & "   stMovNotaVda.CodNot DESC "

        Try
            Dim cn As New SqlConnection(gConnectSys)
            cn.Open()
            Dim da As New SqlDataAdapter(vSql, cn)
            da.SelectCommand.Parameters.AddWithValue("@SeqEmp", gnSeqEmp)
            da.Fill(tbl)
            cn.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Grid1.DataSource = tbl
        Grid1.Columns(0).Visible = False
        Grid1.Columns(3).DefaultCellStyle.Format = "dd/MM/yyyy"
        Grid1.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    Private Sub Grid1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        mSubAbreNota(e.RowIndex)
    End Sub

    Private Sub mSubAbreNota(ByVal vRow As Integer)
        ' An invoice being edited is not replaced by another one.
        If gFunIsLoad("frmMATCadNotaVenda") AndAlso frmMatCadNotaVenda.mHabEdi Then
            MsgBox("A nota fiscal está em edição")
            Exit Sub
        End If

        frmMatCadNotaVenda.MdiParent = Me.MdiParent
        frmMatCadNotaVenda.Show()
        frmMatCadNotaVenda.mSubMostraTela(Val(Grid1.Item(0, vRow).Value), False)
        frmMatCadNotaVenda.BringToFront()
    End Sub
End Class
