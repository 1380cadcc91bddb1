' Resets the sale-invoice form to a blank state by clearing flags, arrays, running totals and
' input controls, reloading default combo and freight values, and finally re-running the
' collection check and total recalculation. Some flags and arrays are cleared before the form's
' Tag is tested, so they reset even when a Tag of "INVALIDO" ends the routine early. The rest of
' the state is reset only after that test. Around some combo index changes a marker Tag is set and
' then cleared, so code reading the Tag during the change sees the marker.
Imports PrjEstoqueNFE4.clsBD

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    Public Sub mSubLimpaTela()
        Dim mRsDev As SqlClient.SqlDataReader

        ' These flags and the arrays below are reset ahead of the Tag test, so they are cleared
        ' even when the routine exits early.
        vFlaNFeCanCFe = False
        vFlaNFeDevCFe = False
        vFlaNaoCalc = False
        mnNotFlaECf = False

        ' ReDim without Preserve discards the contents and leaves each array with upper bound 0,
        ' which is a single element.
        ReDim msCodCFOP(0)
        ReDim mnCodMovOrcArr(0)
        ReDim mNotaItem_Exp(0)

        ' Any nonzero gParCalFamilia checks the box, and only zero unchecks it.
        If gParCalFamilia <> 0 Then
            chkFlaImpFam.Checked = True
        Else
            chkFlaImpFam.Checked = False
        End If

        gSubSetValor_masked(txtCfoOpr, "", False)

        ' The DataSource is detached first because WinForms throws if Items is modified while a
        ' combo is data-bound.
        cboNatOper.DataSource = Nothing
        cboNatOper.Items.Clear()

        mnCFOFlaSrv = False
        mnCFOFlaImp = False
        mnCFOFlaEst = False
        mnCFOFlaOut = False
        mnCFOFlaExp = False
        mnCFOFlaRem = False
        mnCFOProRur = False
        mnCFOFlaComb = False

        vCodCfoOld = ""

        mnFlaML = False

        mFlaCanc = False
        mFlaPed = False
        mFlaFec = False
        mnFlaCtbFec = False
        mnCFOFlaCtb = False

        ' When the Tag is "INVALIDO", the field, control and total resets below are skipped, and
        ' so are the closing recalculation calls.
        If Me.Tag = "INVALIDO" Then
            Exit Sub
        End If

        mnCodRec = ""

        mnSeqReg = 0
        mnCodMovOrc = 0
        mnSeqRegNFRef = 0

        mnCodCli = 0
        mnCodVend = 0

        mnCodDoc = 0

        mnDescTotal = 0.0#
        mnVlrTotal = 0
        mnVlrTotalNFe = 0

        mnVlrFaturaItem = 0

        mnVlrProduto = 0

        mnVlrBaseICMSSub = 0
        mnVlrICMSSub = 0
        mnVlrBaseICMSSubCpa = 0
        mnVlrICMSSubCpa = 0

        mnVlrServico = 0
        mnVlrDescServ = 0
        mnVlrFatura = 0
        mnVlrIPIItem = 0
        mnVlrII = 0
        mnTotTrib = 0
        mnTotTrib_EST = 0

        ReDim msCodCFOP(0)

        mnPesoLiq = 0.0#

        mnVlrMenor = 0.0#

        mnModoVendaOrc = -1

        mnNotFlaCpl = False
        mnNotFlaAju = False
        mnNotFlaDev = False
        mnNotFlaECf = False
        mnNotFlaAjuICMS = False

        ' The Tag holds "NaoCalcula" only while the index changes and is restored to empty right
        ' after.
        cboModoVenda.Tag = "NaoCalcula"
        cboModoVenda.SelectedIndex = 0
        cboModoVenda.Tag = ""

        gSubPreencheCombo(cbotpEmis, 0)

        txtCodVend.Text = ""
        txtNomVend.Text = ""
        txtCodNotPes.Text = ""

        txtCodNot.Text = ""
        txtCodSerie.Text = ""
        txtCodPed.Text = ""
        txtNatOperacao.Text = ""

        ' Checked is set to True so the exit date is active again, and each date and time picker
        ' restarts at the current moment.
        txtDtaSai.Checked = True
        txtDtaSai.Value = Now()
        txtHraSai.Value = Now()
        txtDtaEnt.Value = Now()
        txtHraEnt.Value = Now()
        txtCodPedCli.Text = ""

        cboTipNot.SelectedIndex = 0
        cboTipNot.Enabled = True

        gSubPreencheCombo(cboindPres, 9) 'id:facil
        cboTipoEmissao.SelectedIndex = 0

        cboTipoEmissao.Enabled = True

        gSubSetValor_masked(txtCNPJ_interm, "", False)
        txtNomFan_Interm.Text = ""

        txtNFRef_3.Text = ""
        txtNFRef_4.Text = ""
        txtNFRef_5.Text = ""
        txtNFRef_7.Text = ""

        gSubSetValor_masked(txtCodCli, "", False)
        txtNomCli.Text = ""

        txtNomCli.Locked = False
        txtNomCli.BackColor = Color.White


        txtRazSoc.Text = ""
        txtEndNom.Text = ""

        txtEndNum.Text = ""
        txtEndLog.Text = ""
        txtEndBai.Text = ""
        txtEndCid.Text = ""
        txtEndPai.Text = ""
        txtCodPai.Text = ""
        txtEndUF.Text = ""

        txtNFRef_3.Text = ""
        txtNFRef_4.Text = ""
        txtNFRef_5.Text = ""
        txtNFRef_7.Text = ""


        txtImpNumDI.Text = ""
        txtImpDtaDI.Value = Now()
        txtImpLocDes_0.Text = ""
        txtFreEndUf_1.Text = ""
        txtFreEndUf_3.Text = ""

        txtImpLocDes_1.Text = ""
        txtFreEndUf_2.Text = ""
        txtImpDtaDes.Value = Now()
        txtImpCodExp_0.Text = ""
        txtImpCodExp_1.Text = ""
        gSubPreencheCombo(cboImporta_0, 0)
        gSubPreencheCombo(cboImporta_1, 0)
        txtFreEndUf_4.Text = ""


        mSubHabilitaPais(False)

        gSubSetValor_masked(txtEndCEP, "", False)
        txtDDD.Text = ""
        txtNumTel.Text = ""
        cboRegTrib.SelectedIndex = 0
        txtNumFax.Text = ""
        txtCodReg.Text = ""

        txtSuframa.Text = ""

        ' The CGC/CPF field is cleared only when gParCodigoClienteCGC is False.
        If Not gParCodigoClienteCGC Then
            gSubSetValor_masked(txtCodCgcCpf, "", True)
        End If

        ' This guard is needed because setting SelectedIndex to 0 on an empty combo throws. The
        ' "NaoProcura" Tag is held only during the change.
        If cboTabPreco.Items.Count > 0 Then
            cboTabPreco.Tag = "NaoProcura"
            cboTabPreco.SelectedIndex = 0
            cboTabPreco.Tag = ""
        End If

        txtVlrICMS.Value = 0.0#
        txtVlrICMSSub.Value = 0.0#
        txtVlrBaseICM.Value = 0.0#
        txtVlrBaseICMSSub.Value = 0.0#

        txtFCPUFDest.Value = 0.0#
        txtvICMSUFDest.Value = 0.0#
        txtvICMSUFOrig.Value = 0.0#

        txtVlrISS.Value = 0.0#
        txtVlrIPI.Value = 0.0#
        txtVlrSeguro.Value = 0.0#
        txtVlrOutros.Value = 0.0#

        txtVlrDesc.Value = 0.0#

        txtVlrFrete.Value = 0.0#

        mnFlaVlrTotAlt = False
        sayVlrTotal.Value = 0.0#
        txtPerDesFin.Value = 0.0#
        txtVlrOutros.Value = 0.0#

        txtQtdTotal.Value = 0
        mnCFOFlaImp = False
        mnCFOFlaEst = False

        ' Str(0) produces " 0", with a leading space reserved for the sign, and that string is
        ' assigned to the numeric fields.
        txtFreQtd.Value = Str(0)
        txtPesBru.Value = Str(0)
        txtPesLiq.Value = Str(0)

        txtCodFre.Text = ""

        ' The freight combo is refilled from gParCtaFrete, and the species text is then reset to
        ' the gParFreteEsp default.
        mSubPreencheFrete(gParCtaFrete)

        txtFreEsp.Text = gParFreteEsp

        txtFreNom.Text = ""
        txtFreRazSoc.Text = ""
        txtFreANTT.Text = ""
        txtFreTel.Text = ""
        gSubSetValor_masked(txtFrePlaca, "", False)
        txtFreUfPlaca.Text = ""
        gSubSetValor_masked(txtFreCGCCPF, "", True)

        txtFreEndNom.Text = ""

        txtFreEndMun.Text = ""
        txtFreEndUf_0.Text = ""
        txtFreIE.Text = ""
        txtFreMarca.Text = ""
        txtFreNum.Text = ""

        txtObsNota.Text = ""
        txtObsNatOpe.Text = ""
        txtObsCorpNota.Text = ""
        txtObsNatCorp.Text = ""
        mObsNatOper = ""
        mObsNatCorp = ""

        txtVlrCobrado.Value = Str(0)
        ' The installment count restarts at 1 rather than 0.
        txtQtdParc.Value = 1

        sayVlrBruto.Value = 0
        sayVlrServico.Value = 0

        mSubMostraDadosNFe(0)

        ' Unlike the other arrays, mNotaItem gets upper bound 1, so it holds two elements.
        ReDim mNotaItem(1)
        '***Fatura
        sprFatura.Rows.Clear()
        ' After clearing, the invoice grid holds exactly one row with four blank cells.
        sprFatura.Rows.Add("", "", "", "")

        txtTotalFat.Value = 0
        ' The Tag keeps the string " 0" alongside the numeric Value of 0.
        txtTotalFat.Tag = Str(0)

        '***Itens
        sprItens.Rows.Clear()

        ' These calls run after both grids and all totals are emptied, so they work from the blank
        ' state.
        mFunVerificaCobr()

        mSubRecalculoTotal()

        ' mNotaItemComp is cleared only after the recalculation has run.
        ReDim mNotaItemComp(0)

    End Sub

End Class
