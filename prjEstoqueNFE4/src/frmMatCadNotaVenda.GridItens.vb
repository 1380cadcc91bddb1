' Makes the item grid sprItens work with an overlay of editor controls in pnlLinha. A cell click
' moves the editable line to that row and focuses the editor for the clicked column. Scrolling
' keeps the current row inside the visible window and shifts pnlLinhaScroll so the editors stay
' lined up with the columns. The scroll buttons set the grid's horizontal offset directly, and
' ITE_SprMoveLinha handles Up and Down keys coming from the editors. mSubRecalculaItem reads
' mNotaItem, indexed by grid row, to recompute the current row's net total.
Imports VB = Microsoft.VisualBasic
Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    Private Sub sprItens_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles sprItens.CellClick

        ' Header clicks have a row index of -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub

        ' The focus dispatch below only happens if pnlLinha is visible after this call.
        ITE_SprMoveLinhaEditavelSpread(False)
        If pnlLinha.Visible = True Then
            ' Literal column numbers and mCol variables are tested in sequence, and the first
            ' match wins. Column 9 has an empty branch, so clicking it focuses nothing.
            If e.ColumnIndex = 0 Then
                txtColCodigo.Focus()
            ElseIf e.ColumnIndex = 1 Then
                ' The description column has two alternative editors, and only the visible one
                ' gets focus. If neither is visible, nothing is focused.
                If txtColDesc.Visible = True Then
                    txtColDesc.Focus()
                ElseIf txtColDescGen.Visible = True Then
                    txtColDescGen.Focus()
                End If
            ElseIf e.ColumnIndex = 5 Then
                txtColUN.Focus()
            ElseIf e.ColumnIndex = 6 Then
                txtColQtd.Focus()
            ElseIf e.ColumnIndex = 7 Then
                txtColVlrUnitario.Focus()
            ElseIf e.ColumnIndex = 8 Then
                txtColPerDesc.Focus()
            ElseIf e.ColumnIndex = 9 Then
            ElseIf e.ColumnIndex = mColICM Then
                txtColPerICMS.Focus()
            ElseIf e.ColumnIndex = mColIPI Then
                txtColPerIPI.Focus()
            ElseIf e.ColumnIndex = 2 Then
                txtColClasFis.Focus()
            ElseIf e.ColumnIndex = 3 Then
                txtColST.Focus()
            ElseIf e.ColumnIndex = 4 Then
                txtColCFO.Focus()

            ElseIf e.ColumnIndex = mColBAS Then
                txtColBASIcms.Focus()
            ElseIf e.ColumnIndex = mColVlrICMS Then
                txtColVlrICMS.Focus()
            ElseIf e.ColumnIndex = mColIDS Then
                txtColICMSDeson.Focus()
            ElseIf e.ColumnIndex = mColIVA Then
                txtColIVA.Focus()
            ElseIf e.ColumnIndex = 16 Then
                txtColICMSOut.Focus()
            ElseIf e.ColumnIndex = mColIra Then
                txtColICMSEst.Focus()
            ElseIf e.ColumnIndex = mColBasST Then
                txtColBaseST.Focus()
            ElseIf e.ColumnIndex = mColICMST Then
                txtColVlrST.Focus()
            ElseIf e.ColumnIndex = 20 Then
                txtColFCP.Focus()

            ElseIf e.ColumnIndex = mColPDN Then
                txtColCodPed.Focus()
            ElseIf e.ColumnIndex = 22 Then
                txtColSeqPed.Focus()
            ElseIf e.ColumnIndex = mColDET Then
                ' The detail button is not opened for the grid's last row.
                Dim vIt As Integer = Me.sprItens.CurrentCell.RowIndex
                If vIt < Me.sprItens.RowCount - 1 Then
                    cmdDetItem_Click(cmdDetItem, New System.EventArgs)
                End If
            End If
        End If
    End Sub

    Private Sub sprItens_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles sprItens.Scroll

        If Me.sprItens.RowCount > 0 Then
            Try
                ' Clamps the current row to the visible window. For example, with
                ' FirstDisplayedScrollingRowIndex 10 and gcQtdLin 8, rows 10 to 17 are visible, so
                ' a current row of 25 becomes 17 and one of 3 becomes 10. Any exception is
                ' swallowed, and the horizontal sync below still runs.
                Dim LinAtu As Integer = Me.sprItens.CurrentCell.RowIndex
                If LinAtu < Me.sprItens.FirstDisplayedScrollingRowIndex Then
                    LinAtu = Me.sprItens.FirstDisplayedScrollingRowIndex
                ElseIf LinAtu > Me.sprItens.FirstDisplayedScrollingRowIndex + gcQtdLin - 1 Then
                    LinAtu = Me.sprItens.FirstDisplayedScrollingRowIndex + gcQtdLin - 1
                End If
                Me.sprItens.CurrentCell = Me.sprItens.Item(0, LinAtu)
                ITE_SprMoveLinhaEditavelSpread(False)
            Catch ex As Exception

            End Try
        End If
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            ' Moves the editor strip opposite to the scroll amount so each editor stays over its
            ' column.
            pnlLinhaScroll.Left = -e.NewValue
        End If
    End Sub

    Private Sub CmdScroolRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdScroolRight.Click
        ' The first of these editors whose right edge lies past pnlLinha's width becomes the
        ' target, and the offset brings its right edge to the panel's edge. For example, with
        ' pnlLinhaFixo.Left 0, txtColVlrICMS at Left 900 and Width 80, and pnlLinha.Width 800, the
        ' offset becomes 180. If pnlLinhaScroll.Left is then -180, the next click finds 800 not
        ' greater than 800 and moves on to the next editor.
        If pnlLinhaFixo.Left + pnlLinhaScroll.Left + txtColVlrICMS.Left + txtColVlrICMS.Width > Me.pnlLinha.Width Then
            Me.sprItens.HorizontalScrollingOffset = pnlLinhaFixo.Left + txtColVlrICMS.Left + txtColVlrICMS.Width - Me.pnlLinha.Width
        ElseIf pnlLinhaFixo.Left + pnlLinhaScroll.Left + txtColICMSDeson.Left + txtColICMSDeson.Width > Me.pnlLinha.Width Then
            Me.sprItens.HorizontalScrollingOffset = pnlLinhaFixo.Left + txtColICMSDeson.Left + txtColICMSDeson.Width - Me.pnlLinha.Width
        ElseIf pnlLinhaFixo.Left + pnlLinhaScroll.Left + txtColVlrST.Left + txtColVlrST.Width > Me.pnlLinha.Width Then
            Me.sprItens.HorizontalScrollingOffset = pnlLinhaFixo.Left + txtColVlrST.Left + txtColVlrST.Width - Me.pnlLinha.Width
        ElseIf pnlLinhaFixo.Left + pnlLinhaScroll.Left + txtColSeqPed.Left + txtColSeqPed.Width > Me.pnlLinha.Width Then
            Me.sprItens.HorizontalScrollingOffset = pnlLinhaFixo.Left + txtColSeqPed.Left + txtColSeqPed.Width - Me.pnlLinha.Width
        Else
            ' When no earlier editor overflows, the scroll goes to the detail button at the far
            ' right.
            Me.sprItens.HorizontalScrollingOffset = pnlLinhaFixo.Left + cmdDetItem.Left + cmdDetItem.Width - Me.pnlLinha.Width
        End If
    End Sub

    Private Sub CmdScroolLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdScroolLeft.Click
        Me.sprItens.HorizontalScrollingOffset = 0
    End Sub

    ''' <summary>
    ''' KeyCode 38 is Up and 40 is Down. The function returns True for either key even at the first
    ''' or last row, so the caller treats the key as handled; any other key returns False. After a
    ''' move, the editor's whole text is selected again. vText is Object, so Select and Text are
    ''' late-bound calls.
    ''' </summary>
    Function ITE_SprMoveLinha(ByVal vText As Object, ByVal KeyCode As Integer) As Boolean

        Dim vIt As Integer = Me.sprItens.CurrentCell.RowIndex
        If KeyCode = 38 Then
            If vIt > 0 Then
                Me.sprItens.CurrentCell = Me.sprItens.Item(0, vIt - 1)
                ITE_SprMoveLinhaEditavelSpread(False)
            End If
            ITE_SprMoveLinha = True
            If TypeOf vText Is NumericUpDown Then
                vText.Select(0, vText.Text.Length)
            ElseIf TypeOf vText Is TextBox Then
                modGLNew.gSubSelText(vText)
            End If
        ElseIf KeyCode = 40 Then
            If vIt < Me.sprItens.Rows.Count - 1 Then
                Me.sprItens.CurrentCell = Me.sprItens.Item(0, vIt + 1)
                ITE_SprMoveLinhaEditavelSpread(False)
            End If
            ITE_SprMoveLinha = True
            If TypeOf vText Is NumericUpDown Then
                vText.Select(0, vText.Text.Length)
            ElseIf TypeOf vText Is TextBox Then
                modGLNew.gSubSelText(vText)
            End If
        Else
            ITE_SprMoveLinha = False
        End If

    End Function

    ''' <summary>
    ''' mRecItem blocks re-entry: a nested call made while this runs does nothing. Only when
    ''' VlrTabela is 0 is PerDesc applied. For example, VlrVenda 12.50, quantity 4 and PerDesc 10
    ''' give 50 - 5 = 45. With gParVenCasaDec 2, the format "0.00" shows this as "45.00".
    ''' </summary>
    Sub mSubRecalculaItem()
        Dim vLin As Integer = Me.sprItens.CurrentCell.RowIndex
        Dim xVlrTot As Decimal
        Dim xPerDesc As Decimal
        If Not mRecItem Then
            mRecItem = True
            Dim xVlrVenda As Double = mNotaItem(vLin).VlrVenda
            If mNotaItem(vLin).VlrTabela = 0 Then
                xPerDesc = mNotaItem(vLin).PerDesc

                xVlrTot = xVlrVenda * CDbl(txtColQtd.Value)
                xVlrTot = xVlrTot - (xPerDesc * xVlrTot) / 100
                xVlrTot = Math.Round(xVlrTot, gParVenCasaDec)

                ' The same rounded total goes to the grid cell, mNotaItem(vLin).VlrTotal and
                ' txtColVlrLiq.
                Me.sprItens.Item(mColLiq, vLin).Value = Format(xVlrTot, "0." & New String("0", Val(gParVenCasaDec)))
                mNotaItem(vLin).VlrTotal = xVlrTot
                txtColVlrLiq.Text = Format(xVlrTot, "0." & New String("0", Val(gParVenCasaDec)))
            Else
                ' The else branch computes VlrVenda times quantity with no discount and rounds it
                ' to gParVenCasaDec places, repeating the same expression for all three targets.
                Me.sprItens.Item(mColLiq, vLin).Value = Format(Math.Round(xVlrVenda * CDbl(txtColQtd.Value), gParVenCasaDec), "0." & New String("0", Val(gParVenCasaDec)))
                mNotaItem(vLin).VlrTotal = Math.Round(xVlrVenda * CDbl(txtColQtd.Value), gParVenCasaDec)
                txtColVlrLiq.Text = Format(Math.Round(xVlrVenda * CDbl(txtColQtd.Value), gParVenCasaDec), "0." & New String("0", Val(gParVenCasaDec)))
            End If
            mRecItem = False

        End If
    End Sub

End Class
