' Generic list form that shows records in Grid1, with each row's key in the first column, and
' drives a separate detail form for adding and editing. The caller must set the four public fields
' before showing it. vForm is late-bound and receives this list plus a key through gSubMostraTela,
' then opens modally. Deletion builds a DELETE statement from vTabela and vCampKey and removes the
' grid row only when the statement succeeds.
Imports System.Data.SqlClient

Imports System
Imports Microsoft.VisualBasic

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Imports BarcodeLib


Imports prjEstoqueNFE4.modDBNew

Public Class frmTALGenerico
    ''' <summary>
    ''' A value of 8 makes the key text: it is quoted in SQL and passed as-is. Any other value
    ''' treats the key as a number through Val.
    ''' </summary>
    Public vTypeKey As Integer  'se o campo chave é numerico ou string
    Public vCampKey As String   'campo chave
    ''' <summary>
    ''' Late-bound, so it must expose mnFormLista, mnChamadoPelaLista, gSubMostraTela and ShowDialog
    ''' at run time.
    ''' </summary>
    Public vForm As Object      'formulario destino
    Public vTabela As String    'tabela para o delete


    Private Sub cmdAdic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdic.Click
        vForm.mnFormLista = Me
        vForm.mnChamadoPelaLista = True

        ' Add passes an empty key ("" or 0) to the detail form instead of a grid value.
        If vTypeKey = 8 Then
            vForm.gSubMostraTela("")
        Else
            vForm.gSubMostraTela(0)
        End If
        vForm.showdialog()

    End Sub

    Private Sub cmdApaga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApaga.Click
        Grid1_Delete()
    End Sub

    Private Sub cmdEdita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdita.Click
        ' Edit reuses the double-click path, using the current cell's position.
        If Grid1.CurrentCell IsNot Nothing Then Grid1_CellDoubleClick(Grid1, New DataGridViewCellEventArgs(Grid1.CurrentCell.ColumnIndex, Grid1.CurrentCell.RowIndex))
    End Sub

    Private Sub cmdFim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFim.Click
        Me.Close()
    End Sub

    Private Sub frmTALGenerico_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdApaga.Image = My.Resources.Resources.btn_delete_16
        Me.cmdEdita.Image = My.Resources.Resources.ico_edit_16
        Me.cmdAdic.Image = My.Resources.Resources.cmd_add_16
        Me.cmdFim.Image = My.Resources.Resources.ico_sair_16
    End Sub


    Private Sub frmTALGenerico_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The panel is hidden while it moves, then centered. With a client width of 800 and a
        ' panel width of 600, Left becomes 100.
        Me.pnlPrincipal.Visible = False
        pnlPrincipal.Left = ((Me.ClientSize.Width) - pnlPrincipal.Width) / 2
        pnlPrincipal.Top = ((Me.ClientSize.Height) - pnlPrincipal.Height) / 2
        pnlPrincipal.Visible = True
    End Sub

    Private Sub Grid1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid1.CellDoubleClick
        If Grid1.RowCount = 0 Then Exit Sub

        vForm.mnFormLista = Me

        ' From here on, run-time errors are skipped silently, for example an empty selection or a
        ' missing member on vForm.
        On Error Resume Next

        vForm.mnChamadoPelaLista = True

        If vTypeKey = 8 Then
            ' The key comes from column 0 of the first selected cell's row, not from the cell
            ' given in e.
            vForm.gSubMostraTela(Grid1.Item(0, Grid1.SelectedCells.Item(0).RowIndex).Value)
        Else
            ' Val keeps the leading digits and ignores the rest, so "12abc" gives 12 and "abc"
            ' gives 0.
            vForm.gSubMostraTela(Val(Grid1.Item(0, Grid1.SelectedCells.Item(0).RowIndex).Value))
        End If

        vForm.showdialog()
    End Sub

    Private Sub Grid1_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Grid1.CurrentCell IsNot Nothing Then Grid1_CellDoubleClick(Grid1, New DataGridViewCellEventArgs(Grid1.CurrentCell.ColumnIndex, Grid1.CurrentCell.RowIndex))
        ElseIf e.KeyCode = Keys.Delete Then
            Grid1_Delete()
        End If
    End Sub

    Sub Grid1_Delete()
        Dim vSql As String
        Dim vResp As Integer

        If Grid1.RowCount = 0 Then Exit Sub
        ' A blank key in column 0 ends the delete without prompting.
        If Trim(Grid1.Item(0, Grid1.SelectedCells.Item(0).RowIndex).Value) = "" Then Exit Sub

        vResp = MsgBox("Confirma a exclusão ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)

        If vResp = MsgBoxResult.Yes Then
            If vTypeKey = 8 Then    'deletar com apostrofe se for string
                ' Quotes are doubled, so the key O'Neil is sent as 'O''Neil'.
                vSql = "Delete FROM " & vTabela & " WHERE " & vCampKey & " = '" & CStr(Grid1.Item(0, Grid1.SelectedCells.Item(0).RowIndex).Value).Replace("'", "''") & "' "
            Else
                ' Str puts a leading space before positive numbers, so 15 becomes " 15".
                vSql = "Delete FROM " & vTabela & " WHERE " & vCampKey & " = " & Str(Val(Grid1.Item(0, Grid1.SelectedCells.Item(0).RowIndex).Value)) & " "
            End If

            ' The row is removed only when gFunExecutaSQL returns True, which keeps the grid
            ' matching the table.
            If modDBNew.gFunExecutaSQL(vSql, True, "") Then
                Grid1.Rows.RemoveAt(Grid1.SelectedCells.Item(0).RowIndex)
            End If
        End If
    End Sub


    Private Sub pnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim objSender As Control = CType(sender, Control)
        Dim rBrush As Rectangle = New Rectangle(0, 0, objSender.Width, objSender.Height)
        ' Fills the whole panel with a vertical gradient from pale to deeper orange. The brush is
        ' disposed after the fill.
        Dim orangeBrush As Brush = New LinearGradientBrush(rBrush, Color.FromArgb(255, 232, 187), Color.FromArgb(253, 202, 64), LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(orangeBrush, rBrush)
        orangeBrush.Dispose()
    End Sub
End Class
