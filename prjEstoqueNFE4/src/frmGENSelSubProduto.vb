''' <summary>
''' A pick-one-row dialog for sprItens. The user chooses with the arrow keys, Enter, a double-click
''' or OK, and the form hides rather than closes, so the grid's selection can still be read along
''' with mnCancel. The header panel, title label and icon share mouse handlers that let the window
''' be dragged, and the two panels paint mirrored vertical gradients.
''' </summary>
Public Class frmGENSelSubProduto
    ''' <summary>
    ''' True only between a mouse-down and a mouse-up on the header area.
    ''' </summary>
    Private drag As Boolean
    ''' <summary>
    ''' Cursor offset from the form's top-left corner, captured at mouse-down.
    ''' </summary>
    Private mousex As Integer
    Private mousey As Integer
    ''' <summary>
    ''' Result flag: True after Cancel, False after an accepted OK.
    ''' </summary>
    Public mnCancel As Boolean

    Private Sub BotCancela_Click(sender As Object, e As EventArgs) Handles BotCancela.Click
        Me.Hide()
        mnCancel = True
    End Sub

    Private Sub BotOK_Click(sender As Object, e As EventArgs) Handles BotOK.Click
        If sprItens.RowCount > 0 Then
            ' The first selected cell's row is the chosen item; the RowCount check above covers an
            ' empty grid.
            Dim mnIndex As Integer = sprItens.SelectedCells.Item(0).RowIndex
            ' Rejects a row index outside 0 to RowCount - 1.
            If mnIndex < 0 Or mnIndex > sprItens.RowCount - 1 Then
                MsgBox("Item invalido")
                Exit Sub
            End If
            Me.Hide()
            mnCancel = False
        Else
            MsgBox("Item invalido")
        End If
    End Sub

    Private Sub frmGENSelSubProduto_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        sprItens.Focus()
    End Sub

    Private Sub frmGENSelSubProduto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Up Then
            'para cima
            If sprItens.RowCount > 0 Then
                Dim mnIndex As Integer = sprItens.SelectedCells.Item(0).RowIndex
                If mnIndex > 0 Then
                    ' Moves the current cell to column 1 of the previous row, which also moves the
                    ' selection; from row 3 this goes to row 2, and at row 0 nothing moves.
                    sprItens.CurrentCell = sprItens.Item(1, mnIndex - 1)
                End If
                ' The key is consumed even at the top or bottom edge.
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.Down Then
            'para baixo
            If sprItens.RowCount > 0 Then
                Dim mnIndex As Integer = sprItens.SelectedCells.Item(0).RowIndex
                If mnIndex < sprItens.RowCount - 1 Then
                    sprItens.CurrentCell = sprItens.Item(1, mnIndex + 1)
                End If
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter goes through the same validation as the OK button.
            Call BotOK_Click(BotOK, New System.EventArgs())
        End If
    End Sub

    Private Sub sprItens_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles sprItens.CellDoubleClick
        Call BotOK_Click(BotOK, New System.EventArgs())
    End Sub

    Private Sub sprItens_KeyDown(sender As Object, e As KeyEventArgs) Handles sprItens.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call BotOK_Click(BotOK, New System.EventArgs())
            ' Stops the grid's default Enter move to the next row after the pick.
            e.Handled = True
        End If
    End Sub

    Private Sub pnlComando_Paint(sender As Object, e As PaintEventArgs) Handles pnlComando.Paint
        Dim mnPainel As Control = CType(sender, Control)
        Dim mnRetangulo As Rectangle = New Rectangle(0, 0, mnPainel.Width, mnPainel.Height)
        ' The gradient runs from light grey at the top to blue-grey at the bottom; the header
        ' reverses it.
        Dim mnTinta As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(mnRetangulo, Color.FromArgb(224, 224, 224), Color.FromArgb(136, 156, 182), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(mnTinta, mnRetangulo)
        ' A new brush is built on each paint, so each one is disposed here.
        mnTinta.Dispose()

    End Sub

    Private Sub pnlHeader_Paint(sender As Object, e As PaintEventArgs) Handles pnlHeader.Paint
        Dim mnPainel As Control = CType(sender, Control)
        Dim mnRetangulo As Rectangle = New Rectangle(0, 0, mnPainel.Width, mnPainel.Height)
        Dim mnTinta As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(mnRetangulo, Color.FromArgb(136, 156, 182), Color.FromArgb(224, 224, 224), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(mnTinta, mnRetangulo)
        mnTinta.Dispose()
    End Sub

    Private Sub frmGENSelSubProduto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PictureBox1.Image = My.Resources.ico_subproduto_32
        sprItens.ColumnHeadersDefaultCellStyle.ForeColor = Color.Blue
        BotCancela.Image = My.Resources.btn_cancel_16
        BotOK.Image = My.Resources.btn_ok_16
    End Sub

    Private Sub pnlHeader_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlHeader.MouseDown, lblTitulo.MouseDown, PictureBox1.MouseDown
        drag = True
        ' Screen coordinates are used because the three sources have different local origins. For
        ' example, with the cursor at X 500 and the form's Left at 420, mousex is 80; moving the
        ' cursor to 600 then sets Left to 520.
        mousex = Windows.Forms.Cursor.Position.X - Me.Left
        mousey = Windows.Forms.Cursor.Position.Y - Me.Top
    End Sub

    Private Sub pnlHeader_MouseMove(sender As Object, e As MouseEventArgs) Handles pnlHeader.MouseMove, lblTitulo.MouseMove, PictureBox1.MouseMove
        If drag Then
            Me.Top = Windows.Forms.Cursor.Position.Y - mousey
            Me.Left = Windows.Forms.Cursor.Position.X - mousex
        End If
    End Sub

    Private Sub pnlHeader_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlHeader.MouseUp, lblTitulo.MouseUp, PictureBox1.MouseUp
        ' Without this reset, any later mouse movement over the header would keep moving the form.
        drag = False
    End Sub
End Class
