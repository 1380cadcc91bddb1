''' <summary>
''' Hides rather than closes on exit, so the form instance can be shown again; after an edit in
''' column 3 of GridImp, that cell becomes Val of mFunStr of its value, which is 0 when no leading
''' number is found.
''' </summary>
Public Class frmMatCadNotaVenda_ItemDet

    Private Sub cmdSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSair.Click
        Me.Hide()
    End Sub

    Private Sub GridImp_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridImp.CellEndEdit

        If e.ColumnIndex = 3 Then
            GridImp.Item(3, e.RowIndex).Value = Val(mFunStr(GridImp.Item(3, e.RowIndex).Value))
        End If


    End Sub

End Class
