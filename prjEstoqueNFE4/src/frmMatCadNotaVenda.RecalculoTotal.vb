Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'S> variaveis de classe com escopo dentro da tela incluido seu valor codigo_notaivenda
    'S> declarar na classe administrando escopo e portanto seu tempo de vida
    'S> variavel de classe controla situacao de calculo total da NF

    'v> subrotina para recalculo dos valores da tela
    Public Sub mSubRecalculoTotal()
        ' Complementary and adjustment invoices keep the tax values already in the fields instead
        ' of taking the accumulated item values.
        If Not (mnNotFlaCpl Or mnNotFlaAju) Then
            txtVlrBaseICM.Value = mnVlrBaseICM
            txtVlrICMS.Value = mnVlrICMS
            txtFCPUFDest.Value = mnFCPUFDest + mnVlrFCPST
            txtvICMSUFDest.Value = mnICMSUFDest
            txtvICMSUFOrig.Value = mnICMSUFRemet
            txtVlrBaseICMSSub.Value = mnVlrBaseICMSSub
            txtVlrICMSSub.Value = mnVlrICMSSub
            txtVlrII.Value = mnVlrII
            txtTotTrib.Value = mnTotTrib + mnTotTrib_EST
            If mnAliISS > 0 Then
                ' ISS is charged on services less their share of the discount (mSubRecalculo
                ' spreads it over the items): 1000.00 in services with a 100.00 discount at
                ' 5 percent gives 45.00.
                txtVlrISS.Value = CDec((mnVlrServico - mnVlrDescServ) * mnAliISS / 100)
            Else
                txtVlrISS.Value = 0
            End If
        End If
        If Not vFlaNaoCalc Then
            If Not (mnNotFlaCpl Or mnNotFlaAju) Then
                sayVlrBruto.Value = mnVlrTotalNFe
                sayVlrServico.Value = mnVlrServico
            End If
        End If
        If Not vFlaNaoCalc Then
            If Not mnFlaVlrTotAlt Then
                If mnCFOFlaImp Then
                    ' With this flag the total is the ICMS base as shown, not the sum of charges.
                    sayVlrTotal.Value = CDec(Val(txtVlrBaseICM.Value))
                Else
                    If Not (mnNotFlaCpl Or mnNotFlaAju) Then
                        sayVlrTotal.Value = CDec(Math.Round(mnVlrTotalNFe, 2) + Val(txtVlrFrete.Value) + Val(txtVlrSeguro.Value) + Val(txtVlrOutros.Value) + Val(txtVlrIPI.Value) + Val(txtVlrICMSSub.Value) - Val(txtVlrDesc.Value) + mnVlrFCPST - mnVlrICMSDeson)
                    Else
                        ' The gross amount comes from the field here, since mnVlrTotalNFe is not
                        ' copied into it for these invoices.
                        sayVlrTotal.Value = CDec(Math.Round(Val(sayVlrBruto.Value), 2) + Val(txtVlrFrete.Value) + Val(txtVlrSeguro.Value) + Val(txtVlrOutros.Value) + Val(txtVlrIPI.Value) + Val(txtVlrICMSSub.Value) - Val(txtVlrDesc.Value) + mnVlrFCPST - mnVlrICMSDeson)
                    End If
                End If
            End If
        End If
        If mnCFOFlaRem Then
            ' With this flag only the service value is billed, and freight, IPI and discount are
            ' ignored.
            mnVlrFatura = mnVlrServico
        Else
            ' Uses the item billing sum and runs even when the displayed total is left unchanged.
            mnVlrFatura = CDec(Math.Round(mnVlrFaturaItem, 2) + Val(txtVlrFrete.Value) + Val(txtVlrSeguro.Value) + Val(txtVlrOutros.Value) + Val(txtVlrIPI.Value) + Val(txtVlrICMSSub.Value) - Val(txtVlrDesc.Value) + mnVlrFCPST - mnVlrICMSDeson)
        End If
        ' Example: a billed amount of 1000.00 at 2.5 percent gives 25.00, rounded to cents.
        Dim e As Decimal = CDec(Math.Round(mnVlrFatura * Val(txtPerDesFin.Value) / 100, 2))
        ' Selection 0 turns the amount into a deduction, so txtVlrDesFin must allow negative
        ' values or the assignment throws.
        If cboDesFin.SelectedIndex = 0 Then e = -e
        txtVlrDesFin.Value = e
        ' The charged amount is reassigned and spread over the instalments only when it changes,
        ' so the existing instalments stay untouched otherwise.
        If txtVlrCobrado.Value <> mnVlrFatura + txtVlrDesFin.Value Then
            txtVlrCobrado.Value = mnVlrFatura + txtVlrDesFin.Value
            FAT_mSubAcertaValorSpread()
            ' Indexing cell (0, 0) on an empty grid would throw, hence the row check.
            If sprFatura.Rows.Count > 0 Then
                sprFatura.CurrentCell = sprFatura(0, 0)
                FAT_SprMoveLinhaEditavelSpread()
            End If
        End If
        If mnNotFlaCpl Or mnNotFlaAju Then
            mSubCalcNFComp(False)
            ITE_SprMoveLinhaEditavelSpread(False)
        End If
    End Sub

End Class
