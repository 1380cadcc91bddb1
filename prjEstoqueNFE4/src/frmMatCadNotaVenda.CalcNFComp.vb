' Reconciles the per-item values of the invoice with the form-level totals, in one of two
' directions. With vFlaInv set, it sums the values of the items whose old total is nonzero and
' writes those sums into the total controls, leaving the items untouched. Otherwise it spreads
' each total control back over the items in proportion to their old values, and the last
' qualifying item takes whatever rounding leaves over, so the item shares add up exactly to the
' control. The recalculated base and tax values are then echoed into the sprItens grid, and both
' paths end with mFunVerificaCobr.
Imports System.Data.SqlClient
Imports BarcodeLib.Barcode
Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With vFlaInv left at its default of False, the form totals are taken as authoritative and
    ''' pushed down into the items.
    ''' </summary>
    Public Sub mSubCalcNFComp(Optional ByVal vFlaInv As Boolean = False)
        Dim vVlrTotalOld As Decimal
        Dim vVlrBaseOld As Decimal
        Dim vVlrIcmsOld As Decimal
        Dim vVlrIpiOld As Decimal
        Dim vVlrBaseSubOld As Decimal
        Dim vVlrIcmsSubOld As Decimal
        Dim vVlrFreteOld As Decimal
        Dim vVlrSeguroOld As Decimal
        Dim vVlrOutroOld As Decimal
        Dim vVlrDescontoOld As Decimal

        Dim i As Integer
        ' Ends up as the index of the last item with a nonzero old total, or stays 0 if there is
        ' none. Later it is both the upper bound of the redistribution loop and the item that
        ' absorbs the remainder.
        Dim vItemNotOver As Integer

        ' The bound is UBound - 1, so the top index of mNotaItem is not visited here. Items whose
        ' old total is zero add nothing to any sum.
        For i = 0 To UBound(mNotaItem) - 1
            If mNotaItem(i).VlrTotalOld <> 0 Then
                vItemNotOver = i
                vVlrTotalOld = vVlrTotalOld + mNotaItem(i).VlrTotalOld
                vVlrBaseOld = vVlrBaseOld + mNotaItem(i).VlrBaseOld
                vVlrIcmsOld = vVlrIcmsOld + mNotaItem(i).VlrIcmsOld
                vVlrIpiOld = vVlrIpiOld + mNotaItem(i).VlrIPIOld
                vVlrBaseSubOld = vVlrBaseSubOld + mNotaItem(i).VlrBaseSubOld
                vVlrIcmsSubOld = vVlrIcmsSubOld + mNotaItem(i).VlrIcmsSubOld
                ' Freight, insurance, other and discount are summed from the items' current
                ' fields, while the other six sums use the Old fields.
                vVlrFreteOld = vVlrFreteOld + mNotaItem(i).VlrFrete
                vVlrSeguroOld = vVlrSeguroOld + mNotaItem(i).VlrSeguro
                vVlrOutroOld = vVlrOutroOld + mNotaItem(i).VlrOutro
                vVlrDescontoOld = vVlrDescontoOld + mNotaItem(i).VlrDesconto
            End If
        Next
        ' The sums overwrite the totals as they stand. No item or grid cell changes in this
        ' branch.
        If vFlaInv = True Then
            sayVlrBruto.Value = vVlrTotalOld
            txtVlrBaseICM.Value = vVlrBaseOld
            txtVlrICMS.Value = vVlrIcmsOld
            txtVlrIPI.Value = vVlrIpiOld
            txtVlrBaseICMSSub.Value = vVlrBaseSubOld
            txtVlrICMSSub.Value = vVlrIcmsSubOld
            txtVlrFrete.Value = vVlrFreteOld
            txtVlrSeguro.Value = vVlrSeguroOld
            txtVlrOutros.Value = vVlrOutroOld
            txtVlrDesc.Value = vVlrDescontoOld
        Else
            ' These are running sums of the shares already handed to earlier items. The last item
            ' gets each control value minus its matching sum.
            Dim vVlrTotalOverOld As Decimal
            Dim vVlrBaseOverOld As Decimal
            Dim vVlrIcmsOverOld As Decimal
            Dim vVlrIpiOverOld As Decimal
            Dim vVlrBaseSubOverOld As Decimal
            Dim vVlrIcmsSubOverOld As Decimal
            Dim vVlrFreteOverOld As Decimal
            Dim vVlrSeguroOverOld As Decimal
            Dim vVlrOutroOverOld As Decimal
            Dim vVlrDescontoOverOld As Decimal

            ' The loop ascends, so vItemNotOver is always reached last, after every running sum is
            ' complete. Items in between whose old total is zero are still visited and get a zero
            ' proportional share. When no item has a nonzero old total, only item 0 is visited,
            ' and it takes every control value whole.
            For i = 0 To vItemNotOver
                If vItemNotOver = i Then
                    ' Remainder step, traced: with sayVlrBruto 100.00 and three items with old
                    ' totals 1, 1 and 1, items 0 and 1 get 33.33 each and this item gets 100.00 -
                    ' 66.66 = 33.34.
                    mNotaItem(i).VlrTotal = sayVlrBruto.Value - vVlrTotalOverOld
                    mNotaItem(i).VlrBase = txtVlrBaseICM.Value - vVlrBaseOverOld
                    mNotaItem(i).VlrICms = txtVlrICMS.Value - vVlrIcmsOverOld
                    mNotaItem(i).VlrIPI = txtVlrIPI.Value - vVlrIpiOverOld
                    mNotaItem(i).VlrBaseSub = txtVlrBaseICMSSub.Value - vVlrBaseSubOverOld
                    mNotaItem(i).VlrIcmsSub = txtVlrICMSSub.Value - vVlrIcmsSubOverOld
                    mNotaItem(i).VlrFrete = txtVlrFrete.Value - vVlrFreteOverOld
                    mNotaItem(i).VlrSeguro = txtVlrSeguro.Value - vVlrSeguroOverOld
                    mNotaItem(i).VlrOutro = txtVlrOutros.Value - vVlrOutroOverOld
                    mNotaItem(i).VlrDesconto = txtVlrDesc.Value - vVlrDescontoOverOld
                Else
                    If sayVlrBruto.Value <> 0 Then
                        ' The Decimal is converted implicitly to Boolean, so this is a nonzero
                        ' test that guards the division. When the old total sums to zero, the
                        ' control value is split evenly over the vItemNotOver + 1 visited items.
                        If vVlrTotalOld Then
                            ' The share is the control value times the item's fraction of the old
                            ' total. Math.Round on a Decimal with two digits rounds midpoints to
                            ' even.
                            mNotaItem(i).VlrTotal = Math.Round((sayVlrBruto.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrTotal = Math.Round((sayVlrBruto.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrTotal = 0
                    End If
                    ' The share is accumulated only after rounding, so the remainder on the last
                    ' item makes up exactly for the rounding drift.
                    vVlrTotalOverOld = vVlrTotalOverOld + mNotaItem(i).VlrTotal

                    ' Freight, insurance, discount and other are always weighted by the old
                    ' totals, never by their own old sums.
                    If txtVlrFrete.Value <> 0 Then
                        If vVlrTotalOld Then
                            mNotaItem(i).VlrFrete = Math.Round((txtVlrFrete.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrFrete = Math.Round((txtVlrFrete.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrFrete = 0
                    End If
                    vVlrFreteOverOld = vVlrFreteOverOld + mNotaItem(i).VlrFrete

                    If txtVlrSeguro.Value <> 0 Then
                        If vVlrTotalOld Then
                            mNotaItem(i).VlrSeguro = Math.Round((txtVlrSeguro.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrSeguro = Math.Round((txtVlrSeguro.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrSeguro = 0
                    End If
                    vVlrSeguroOverOld = vVlrSeguroOverOld + mNotaItem(i).VlrSeguro

                    If txtVlrDesc.Value <> 0 Then
                        If vVlrTotalOld Then
                            mNotaItem(i).VlrDesconto = Math.Round((txtVlrDesc.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrDesconto = Math.Round((txtVlrDesc.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrDesconto = 0
                    End If
                    vVlrDescontoOverOld = vVlrDescontoOverOld + mNotaItem(i).VlrDesconto

                    If txtVlrOutros.Value <> 0 Then
                        If vVlrTotalOld Then
                            mNotaItem(i).VlrOutro = Math.Round((txtVlrOutros.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrOutro = Math.Round((txtVlrOutros.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrOutro = 0
                    End If
                    vVlrOutroOverOld = vVlrOutroOverOld + mNotaItem(i).VlrOutro

                    ' The ICMS base and the tax values are weighted first by their own old sum,
                    ' then by the old total when that sum is zero, and only then split evenly.
                    If txtVlrBaseICM.Value <> 0 Then
                        If vVlrBaseOld Then
                            mNotaItem(i).VlrBase = Math.Round((txtVlrBaseICM.Value / vVlrBaseOld) * mNotaItem(i).VlrBaseOld, 2)
                        ElseIf vVlrTotalOld Then
                            mNotaItem(i).VlrBase = Math.Round((txtVlrBaseICM.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrBase = Math.Round((txtVlrBaseICM.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrBase = 0
                    End If
                    vVlrBaseOverOld = vVlrBaseOverOld + mNotaItem(i).VlrBase

                    ' Same three-level weighting as the base, applied to ICMS and driven by the
                    ' old ICMS values.
                    If txtVlrICMS.Value <> 0 Then
                        If vVlrIcmsOld Then
                            mNotaItem(i).VlrICms = Math.Round((txtVlrICMS.Value / vVlrIcmsOld) * mNotaItem(i).VlrIcmsOld, 2)
                        ElseIf vVlrTotalOld Then
                            mNotaItem(i).VlrICms = Math.Round((txtVlrICMS.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrICms = Math.Round((txtVlrICMS.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrICms = 0
                    End If
                    vVlrIcmsOverOld = vVlrIcmsOverOld + mNotaItem(i).VlrICms

                    ' Same three-level weighting, applied to IPI.
                    If txtVlrIPI.Value <> 0 Then
                        If vVlrIpiOld Then
                            mNotaItem(i).VlrIPI = Math.Round((txtVlrIPI.Value / vVlrIpiOld) * mNotaItem(i).VlrIPIOld, 2)
                        ElseIf vVlrTotalOld Then
                            mNotaItem(i).VlrIPI = Math.Round((txtVlrIPI.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrIPI = Math.Round((txtVlrIPI.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrIPI = 0
                    End If
                    vVlrIpiOverOld = vVlrIpiOverOld + mNotaItem(i).VlrIPI

                    ' Same three-level weighting, applied to the substitution base.
                    If txtVlrBaseICMSSub.Value <> 0 Then
                        If vVlrBaseSubOld Then
                            mNotaItem(i).VlrBaseSub = Math.Round((txtVlrBaseICMSSub.Value / vVlrBaseSubOld) * mNotaItem(i).VlrBaseSubOld, 2)
                        ElseIf vVlrTotalOld Then
                            mNotaItem(i).VlrBaseSub = Math.Round((txtVlrBaseICMSSub.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrBaseSub = Math.Round((txtVlrBaseICMSSub.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrBaseSub = 0
                    End If
                    vVlrBaseSubOverOld = vVlrBaseSubOverOld + mNotaItem(i).VlrBaseSub

                    ' Same three-level weighting, applied to substitution ICMS. The running sum
                    ' below is the last one the remainder step needs.
                    If txtVlrICMSSub.Value <> 0 Then
                        If vVlrIcmsSubOld Then
                            mNotaItem(i).VlrIcmsSub = Math.Round((txtVlrICMSSub.Value / vVlrIcmsSubOld) * mNotaItem(i).VlrIcmsSubOld, 2)
                        ElseIf vVlrTotalOld Then
                            mNotaItem(i).VlrIcmsSub = Math.Round((txtVlrICMSSub.Value / vVlrTotalOld) * mNotaItem(i).VlrTotalOld, 2)
                        Else
                            mNotaItem(i).VlrIcmsSub = Math.Round((txtVlrICMSSub.Value / (vItemNotOver + 1)), 2)
                        End If
                    Else
                        mNotaItem(i).VlrIcmsSub = 0
                    End If
                    vVlrIcmsSubOverOld = vVlrIcmsSubOverOld + mNotaItem(i).VlrIcmsSub
                End If

                ' Grid row i is rewritten for every visited item, including the remainder item.
                ' Only the base and tax columns are written; the total, freight, insurance, other
                ' and discount shares are not shown here.
                sprItens.Item(mColBAS, i).Value = Format(mNotaItem(i).VlrBase, "0.00")
                sprItens.Item(mColVlrICMS, i).Value = Format(mNotaItem(i).VlrICms, "0.00")
                ' VlrICMSDeson is not recalculated by this method. Its current value is only
                ' redisplayed in the grid.
                sprItens.Item(mColIDS, i).Value = Format(mNotaItem(i).VlrICMSDeson, "0.00")
                sprItens.Item(mColBasST, i).Value = Format(mNotaItem(i).VlrBaseSub, "0.00")
                sprItens.Item(mColICMST, i).Value = Format(mNotaItem(i).VlrIcmsSub, "0.00")
            Next
        End If
        ' Runs after either branch, once the items and totals have been brought in line.
        mFunVerificaCobr()
        Exit Sub
    End Sub
End Class
