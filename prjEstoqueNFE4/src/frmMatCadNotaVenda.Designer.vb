Partial Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.pnlPrincipal = New System.Windows.Forms.Panel
        Me.pnlDetalhe = New System.Windows.Forms.Panel
        Me.pnlDetalhe_content = New System.Windows.Forms.Panel
        Me.sprDetalhe = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitulo = New System.Windows.Forms.Panel
        Me.cmdFechaDet = New System.Windows.Forms.Button
        Me.cmdImpDet = New System.Windows.Forms.Button
        Me.cmdEditDet = New System.Windows.Forms.Button
        Me.lblTitulo = New System.Windows.Forms.Label
        Me.pnlObsCorpoNota = New System.Windows.Forms.Panel
        Me.cmdCloseObsCorp = New System.Windows.Forms.Button
        Me.txtObsNatCorp = New System.Windows.Forms.TextBox
        Me.lblgen_8 = New System.Windows.Forms.Label
        Me.txtObsCorpNota = New System.Windows.Forms.TextBox
        Me.sayDadosAdic_3 = New System.Windows.Forms.Label
        Me.pnlDadosAdic = New System.Windows.Forms.Panel
        Me.cmdCloseDadosAdic = New System.Windows.Forms.Button
        Me.txtObsNota = New System.Windows.Forms.TextBox
        Me.sayDadosAdic_2 = New System.Windows.Forms.Label
        Me.txtObsNatOpe = New System.Windows.Forms.TextBox
        Me.sayDadosAdic_11 = New System.Windows.Forms.Label
        Me.pnlHeaderMain = New System.Windows.Forms.Panel
        Me.tabCliente = New System.Windows.Forms.TabControl
        Me.Tab_end_fat = New System.Windows.Forms.TabPage
        Me.txtDDD = New System.Windows.Forms.TextBox
        Me.lblRazSoc = New System.Windows.Forms.Label
        Me.txtObs = New System.Windows.Forms.TextBox
        Me.cmdDetObs = New System.Windows.Forms.Button
        Me.cboTabPreco = New System.Windows.Forms.ComboBox
        Me.txtCodVend = New System.Windows.Forms.TextBox
        Me.lblCidade = New System.Windows.Forms.Label
        Me.txtNomVend = New ixdeZa.LansavanCombo30
        Me.txtEndBai = New ixdeZa.LansavanCombo30
        Me.lblBairro = New System.Windows.Forms.Label
        Me.txtEndNum = New System.Windows.Forms.TextBox
        Me.lblCGCCPF = New System.Windows.Forms.Label
        Me.cboModoVenda = New System.Windows.Forms.ComboBox
        Me.txtCodReg = New System.Windows.Forms.TextBox
        Me.lblEMail = New System.Windows.Forms.Label
        Me.lblInscEst = New System.Windows.Forms.Label
        Me.lblVenda = New System.Windows.Forms.Label
        Me.txtRazSoc = New System.Windows.Forms.TextBox
        Me.lblRegTrib = New System.Windows.Forms.Label
        Me.txtEndUF = New ixdeZa.LansavanCombo30
        Me.cboRegTrib = New System.Windows.Forms.ComboBox
        Me.lblUF = New System.Windows.Forms.Label
        Me.lblObs = New System.Windows.Forms.Label
        Me.txtEndCEP = New System.Windows.Forms.MaskedTextBox
        Me.txtNumTel = New System.Windows.Forms.TextBox
        Me.lblCep = New System.Windows.Forms.Label
        Me.lblTelefone = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblFax = New System.Windows.Forms.Label
        Me.txtEndNom = New ixdeZa.LansavanCombo30
        Me.txtNumFax = New System.Windows.Forms.TextBox
        Me.txtEndLog = New System.Windows.Forms.TextBox
        Me.lblEndereco = New System.Windows.Forms.Label
        Me.txtCodPai = New System.Windows.Forms.TextBox
        Me.txtEndPai = New ixdeZa.LansavanCombo30
        Me.lblPais = New System.Windows.Forms.Label
        Me.txtSuframa = New System.Windows.Forms.TextBox
        Me.txtEMail = New System.Windows.Forms.TextBox
        Me.txtCodCgcCpf = New System.Windows.Forms.MaskedTextBox
        Me.txtEndCid = New ixdeZa.LansavanCombo30
        Me.Tab_end_ent = New System.Windows.Forms.TabPage
        Me.txtCodCgcCpf_ent = New System.Windows.Forms.MaskedTextBox
        Me.txtEMail_ent = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtEndNum_ent = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtCodReg_ent = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtRazSoc_ent = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtEndCEP_ent = New System.Windows.Forms.MaskedTextBox
        Me.txtNumTel_ent = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtNumFax_ent = New System.Windows.Forms.TextBox
        Me.txtEndLog_ent = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtEndCid_ent = New ixdeZa.LansavanCombo30
        Me.txtEndBai_ent = New ixdeZa.LansavanCombo30
        Me.txtEndUF_ent = New ixdeZa.LansavanCombo30
        Me.txtEndNom_ent = New ixdeZa.LansavanCombo30
        Me.Tab_end_cob = New System.Windows.Forms.TabPage
        Me.txtCodCgcCpf_cob = New System.Windows.Forms.MaskedTextBox
        Me.txtEMail_cob = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtEndNum_cob = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtCodReg_cob = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtRazSoc_cob = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtEndCEP_cob = New System.Windows.Forms.MaskedTextBox
        Me.txtNumTel_cob = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtNumFax_cob = New System.Windows.Forms.TextBox
        Me.txtEndLog_cob = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtEndCid_cob = New ixdeZa.LansavanCombo30
        Me.txtEndBai_cob = New ixdeZa.LansavanCombo30
        Me.txtEndUF_cob = New ixdeZa.LansavanCombo30
        Me.txtEndNom_cob = New ixdeZa.LansavanCombo30
        Me.Tab_end_out = New System.Windows.Forms.TabPage
        Me.txtNomFan_Interm = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtCNPJ_interm = New System.Windows.Forms.MaskedTextBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblFornecedor = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbl_tipoNota = New System.Windows.Forms.Label
        Me.txtCodCli = New System.Windows.Forms.MaskedTextBox
        Me.cboTipNot = New System.Windows.Forms.ComboBox
        Me.cmdAltCad = New System.Windows.Forms.Button
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlCodNota = New System.Windows.Forms.Panel
        Me.txtCodNotPes = New System.Windows.Forms.TextBox
        Me.lblCodigo = New System.Windows.Forms.Label
        Me.txtNomCli = New ixdeZa.LansavanCombo30
        Me.cmdAddPed = New System.Windows.Forms.Button
        Me.lbl_TipEmi = New System.Windows.Forms.Label
        Me.cboindPres = New System.Windows.Forms.ComboBox
        Me.txtCodPed = New System.Windows.Forms.TextBox
        Me.lbl_presencial = New System.Windows.Forms.Label
        Me.txtCodNot = New System.Windows.Forms.TextBox
        Me.lbl_serie = New System.Windows.Forms.Label
        Me.lbl_operacao = New System.Windows.Forms.Label
        Me.lbl_CodPed = New System.Windows.Forms.Label
        Me.txtCodSerie = New System.Windows.Forms.TextBox
        Me.txtCodPedCli = New System.Windows.Forms.TextBox
        Me.txtHraSai = New System.Windows.Forms.DateTimePicker
        Me.cboTipoEmissao = New System.Windows.Forms.ComboBox
        Me.txtHraEnt = New System.Windows.Forms.DateTimePicker
        Me.lbl_DtaEmi = New System.Windows.Forms.Label
        Me.txtDtaSai = New System.Windows.Forms.DateTimePicker
        Me.lbl_DtaSai = New System.Windows.Forms.Label
        Me.txtDtaEnt = New System.Windows.Forms.DateTimePicker
        Me.lblNumPed = New System.Windows.Forms.Label
        Me.pnlCFOP = New System.Windows.Forms.Panel
        Me.cboNatOper = New System.Windows.Forms.ComboBox
        Me.txtCfoOpr = New System.Windows.Forms.MaskedTextBox
        Me.pnlCFOP_txt = New System.Windows.Forms.Panel
        Me.txtNatOperacao = New System.Windows.Forms.TextBox
        Me.pnlHeaderExt = New System.Windows.Forms.Panel
        Me.tabExtNFe = New System.Windows.Forms.TabControl
        Me.tab_ext_nferef = New System.Windows.Forms.TabPage
        Me.lblImp_9 = New System.Windows.Forms.Label
        Me.lblImp_10 = New System.Windows.Forms.Label
        Me.lblImp_11 = New System.Windows.Forms.Label
        Me.lblImp_12 = New System.Windows.Forms.Label
        Me.lblImp_13 = New System.Windows.Forms.Label
        Me.lblImp_14 = New System.Windows.Forms.Label
        Me.lblImp_15 = New System.Windows.Forms.Label
        Me.lblImp_16 = New System.Windows.Forms.Label
        Me.txtNFRef_0 = New System.Windows.Forms.TextBox
        Me.txtNFRef_1 = New System.Windows.Forms.TextBox
        Me.txtNFRef_2 = New System.Windows.Forms.TextBox
        Me.txtNFRef_3 = New System.Windows.Forms.TextBox
        Me.txtNFRef_4 = New System.Windows.Forms.TextBox
        Me.txtNFRef_5 = New System.Windows.Forms.TextBox
        Me.txtNFRef_6 = New System.Windows.Forms.TextBox
        Me.txtNFRef_7 = New System.Windows.Forms.TextBox
        Me.tab_ext_pagto = New System.Windows.Forms.TabPage
        Me.lblTipDesc = New System.Windows.Forms.Label
        Me.pnlMeio_0 = New System.Windows.Forms.Panel
        Me.pnlLinhaFat = New System.Windows.Forms.Panel
        Me.txtIni = New System.Windows.Forms.TextBox
        Me.txtColFimFat = New System.Windows.Forms.TextBox
        Me.txtColIniFat = New System.Windows.Forms.TextBox
        Me.cboTipFat = New System.Windows.Forms.ComboBox
        Me.txtVlrChq = New System.Windows.Forms.NumericUpDown
        Me.txtDtaChq = New System.Windows.Forms.DateTimePicker
        Me.txtQtdDia = New System.Windows.Forms.NumericUpDown
        Me.sprFatura = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblPagto = New System.Windows.Forms.Label
        Me.txtQtdParc = New System.Windows.Forms.NumericUpDown
        Me.cboDesFin = New System.Windows.Forms.ComboBox
        Me.txtPerDesFin = New System.Windows.Forms.NumericUpDown
        Me.txtVlrDesFin = New System.Windows.Forms.NumericUpDown
        Me.lblVlrAPagar = New System.Windows.Forms.Label
        Me.lblValorpago = New System.Windows.Forms.Label
        Me.txtVlrCobrado = New System.Windows.Forms.NumericUpDown
        Me.txtTotalFat = New System.Windows.Forms.NumericUpDown
        Me.sayPerc_0 = New System.Windows.Forms.Label
        Me.tab_ext_importa = New System.Windows.Forms.TabPage
        Me.lblImp_0 = New System.Windows.Forms.Label
        Me.lblImp_2 = New System.Windows.Forms.Label
        Me.lblImp_3 = New System.Windows.Forms.Label
        Me.lblImp_17 = New System.Windows.Forms.Label
        Me.lblImp_18 = New System.Windows.Forms.Label
        Me.lblImp_20 = New System.Windows.Forms.Label
        Me.lblImp_4 = New System.Windows.Forms.Label
        Me.txtFreEndUf_1 = New System.Windows.Forms.TextBox
        Me.txtImpNumDI = New System.Windows.Forms.TextBox
        Me.txtImpCodExp_0 = New System.Windows.Forms.TextBox
        Me.lblImp_1 = New System.Windows.Forms.Label
        Me.lblImp_5 = New System.Windows.Forms.Label
        Me.txtImpLocDes_0 = New System.Windows.Forms.TextBox
        Me.cboImporta_0 = New System.Windows.Forms.ComboBox
        Me.cboImporta_1 = New System.Windows.Forms.ComboBox
        Me.txtFreEndUf_4 = New System.Windows.Forms.TextBox
        Me.lblImp_6 = New System.Windows.Forms.Label
        Me.txtImpCodExp_1 = New System.Windows.Forms.TextBox
        Me.txtImpDtaDI = New System.Windows.Forms.DateTimePicker
        Me.txtImpDtaDes = New System.Windows.Forms.DateTimePicker
        Me.txtFreEndUf_3 = New System.Windows.Forms.TextBox
        Me.lblImp_19 = New System.Windows.Forms.Label
        Me.CmdImpAdi = New System.Windows.Forms.Button
        Me.tab_ext_exporta = New System.Windows.Forms.TabPage
        Me.lblImp_8 = New System.Windows.Forms.Label
        Me.lblImp_7 = New System.Windows.Forms.Label
        Me.txtFreEndUf_2 = New System.Windows.Forms.TextBox
        Me.txtImpLocDes_1 = New System.Windows.Forms.TextBox
        Me.pnlEmpNome = New System.Windows.Forms.Panel
        Me.lblgen_15 = New System.Windows.Forms.Label
        Me.pnlObsCom = New System.Windows.Forms.Panel
        Me.cmdFechaObsCom = New System.Windows.Forms.Button
        Me.txtObsCom = New System.Windows.Forms.TextBox
        Me.pnlComando = New System.Windows.Forms.Panel
        Me.cmdAddCopy = New System.Windows.Forms.Button
        Me.cmdGerPag = New System.Windows.Forms.Button
        Me.cmdRecalc = New System.Windows.Forms.Button
        Me.cmdImprime = New System.Windows.Forms.Button
        Me.cmdImprimeDanfe = New System.Windows.Forms.Button
        Me.cmdImprimeFatCodBar = New System.Windows.Forms.Button
        Me.cmdNFEmail = New System.Windows.Forms.Button
        Me.cmdConsulta = New System.Windows.Forms.Button
        Me.cmdEntEst = New System.Windows.Forms.Button
        Me.cmdExcluir = New System.Windows.Forms.Button
        Me.cmdSair = New System.Windows.Forms.Button
        Me.cmdAltera = New System.Windows.Forms.Button
        Me.cmdAdiciona = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancela = New System.Windows.Forms.Button
        Me.cmdConsProd = New System.Windows.Forms.Button
        Me.cmdStatusNFe = New System.Windows.Forms.Button
        Me.cmdTransmite = New System.Windows.Forms.Button
        Me.cmdCCe = New System.Windows.Forms.Button
        Me.cmdImprimeFat = New System.Windows.Forms.Button
        Me.pnlNFe = New System.Windows.Forms.Panel
        Me.cmdOpenFolderPDF = New System.Windows.Forms.Button
        Me.cmdOpenFolder = New System.Windows.Forms.Button
        Me.lblgen_2 = New System.Windows.Forms.Label
        Me.lblgen_0 = New System.Windows.Forms.Label
        Me.SayStatus = New System.Windows.Forms.Label
        Me.lblgen_1 = New System.Windows.Forms.Label
        Me.cbotpEmis = New System.Windows.Forms.ComboBox
        Me.lblgen_3 = New System.Windows.Forms.Label
        Me.SayVersaoXML = New System.Windows.Forms.Label
        Me.lblgen_4 = New System.Windows.Forms.Label
        Me.SayDigValue = New System.Windows.Forms.Label
        Me.lblgen_5 = New System.Windows.Forms.Label
        Me.cmdCopyChaveAcesso = New System.Windows.Forms.Button
        Me.lblgen_14 = New System.Windows.Forms.Label
        Me.sayChaveAcesso = New System.Windows.Forms.Label
        Me.sayProt = New System.Windows.Forms.Label
        Me.saydhRecbto = New System.Windows.Forms.Label
        Me.pnlImposto = New System.Windows.Forms.Panel
        Me.txtFCPUFDest = New System.Windows.Forms.NumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.txtvICMSUFOrig = New System.Windows.Forms.NumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.pnt_total10 = New System.Windows.Forms.Panel
        Me.sayImposto_6 = New System.Windows.Forms.Label
        Me.pnt_total12 = New System.Windows.Forms.Panel
        Me.sayImposto_2 = New System.Windows.Forms.Label
        Me.pnt_total11 = New System.Windows.Forms.Panel
        Me.sayImposto_0 = New System.Windows.Forms.Label
        Me.lblImp_21 = New System.Windows.Forms.Label
        Me.cmdFormICMSST = New System.Windows.Forms.Button
        Me.cmdFormICMS = New System.Windows.Forms.Button
        Me.txtVlrBaseICM = New System.Windows.Forms.NumericUpDown
        Me.sayVlrBruto = New System.Windows.Forms.NumericUpDown
        Me.txtVlrICMS = New System.Windows.Forms.NumericUpDown
        Me.sayVlrServico = New System.Windows.Forms.NumericUpDown
        Me.txtQtdTotal = New System.Windows.Forms.NumericUpDown
        Me.lblgen_9 = New System.Windows.Forms.Label
        Me.txtvICMSUFDest = New System.Windows.Forms.NumericUpDown
        Me.sayImposto_8 = New System.Windows.Forms.Label
        Me.txtVlrICMSSub = New System.Windows.Forms.NumericUpDown
        Me.sayImposto_7 = New System.Windows.Forms.Label
        Me.txtVlrBaseICMSSub = New System.Windows.Forms.NumericUpDown
        Me.sayImposto_29 = New System.Windows.Forms.Label
        Me.cmd_edit_saytotal = New System.Windows.Forms.Button
        Me.pnt_total09 = New System.Windows.Forms.Panel
        Me.sayImposto_3 = New System.Windows.Forms.Label
        Me.pnt_total08 = New System.Windows.Forms.Panel
        Me.lblVlrISS = New System.Windows.Forms.Label
        Me.pnt_total07 = New System.Windows.Forms.Panel
        Me.lblgen_12 = New System.Windows.Forms.Label
        Me.pnt_total06 = New System.Windows.Forms.Panel
        Me.sayVlrDesconto = New System.Windows.Forms.Label
        Me.pnt_total05 = New System.Windows.Forms.Panel
        Me.sayImposto_28 = New System.Windows.Forms.Label
        Me.pnt_total04 = New System.Windows.Forms.Panel
        Me.sayImposto_27 = New System.Windows.Forms.Label
        Me.pnt_total03 = New System.Windows.Forms.Panel
        Me.sayImposto_26 = New System.Windows.Forms.Label
        Me.pnt_total02 = New System.Windows.Forms.Panel
        Me.sayImposto_1 = New System.Windows.Forms.Label
        Me.pnt_total01 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblObsCorp = New System.Windows.Forms.TextBox
        Me.lblgen_11 = New System.Windows.Forms.Label
        Me.lblDadosAdic = New System.Windows.Forms.TextBox
        Me.sayDadosAdic_0 = New System.Windows.Forms.Label
        Me.pnlTransporte_1 = New System.Windows.Forms.Panel
        Me.txttra_Fim = New System.Windows.Forms.TextBox
        Me.txtFreNom = New ixdeZa.LansavanCombo30
        Me.txtCodFre = New System.Windows.Forms.TextBox
        Me.sayImposto_10 = New System.Windows.Forms.Label
        Me.sayImposto_9 = New System.Windows.Forms.Label
        Me.txtTotTrib = New System.Windows.Forms.NumericUpDown
        Me.txtVlrII = New System.Windows.Forms.NumericUpDown
        Me.txtVlrFrete = New System.Windows.Forms.NumericUpDown
        Me.txtVlrSeguro = New System.Windows.Forms.NumericUpDown
        Me.txtVlrOutros = New System.Windows.Forms.NumericUpDown
        Me.txtVlrDesc = New System.Windows.Forms.NumericUpDown
        Me.txtVlrIPI = New System.Windows.Forms.NumericUpDown
        Me.txtVlrISS = New System.Windows.Forms.NumericUpDown
        Me.sayVlrTotal = New System.Windows.Forms.NumericUpDown
        Me.pnlSpread_main = New System.Windows.Forms.Panel
        Me.CmdScroolLeft = New System.Windows.Forms.Button
        Me.CmdScroolRight = New System.Windows.Forms.Button
        Me.pnlTitItens = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.pnlSpread = New System.Windows.Forms.Panel
        Me.pnlLinha = New System.Windows.Forms.Panel
        Me.pnlLinhaFixo = New System.Windows.Forms.Panel
        Me.pnlLinhaScroll = New System.Windows.Forms.Panel
        Me.txtColFlaAliICMSEstAlt = New System.Windows.Forms.CheckBox
        Me.txtColFlaAliICMSOutAlt = New System.Windows.Forms.CheckBox
        Me.txtColFlaICMSSTAlt = New System.Windows.Forms.CheckBox
        Me.txtColFlaBasSTAlt = New System.Windows.Forms.CheckBox
        Me.txtColBaseST = New System.Windows.Forms.NumericUpDown
        Me.txtColFlaICMSAlt = New System.Windows.Forms.CheckBox
        Me.txtColVlrICMS = New System.Windows.Forms.NumericUpDown
        Me.txtColICMSDeson = New System.Windows.Forms.NumericUpDown
        Me.txtColFCP = New System.Windows.Forms.NumericUpDown
        Me.cmdDetItem = New System.Windows.Forms.Button
        Me.txtColICMSEst = New System.Windows.Forms.NumericUpDown
        Me.txtColICMSOut = New System.Windows.Forms.NumericUpDown
        Me.txtColBtnClaFis = New System.Windows.Forms.Button
        Me.txtColBtnCST = New System.Windows.Forms.Button
        Me.txtColFlaBasAlt = New System.Windows.Forms.CheckBox
        Me.txtColFim = New System.Windows.Forms.TextBox
        Me.txtColSeqPed = New System.Windows.Forms.TextBox
        Me.txtColCodPed = New System.Windows.Forms.TextBox
        Me.txtColIVA = New System.Windows.Forms.NumericUpDown
        Me.txtColBASIcms = New System.Windows.Forms.NumericUpDown
        Me.txtColClasFis = New System.Windows.Forms.TextBox
        Me.txtColST = New System.Windows.Forms.TextBox
        Me.txtColCFO = New ixdeZa.LansavanCombo30
        Me.txtColUN = New System.Windows.Forms.TextBox
        Me.txtColQtd = New System.Windows.Forms.NumericUpDown
        Me.txtColPerIPI = New System.Windows.Forms.NumericUpDown
        Me.txtColVlrUnitario = New System.Windows.Forms.NumericUpDown
        Me.txtColPerICMS = New System.Windows.Forms.NumericUpDown
        Me.txtColPerDesc = New System.Windows.Forms.NumericUpDown
        Me.txtColVlrLiq = New System.Windows.Forms.TextBox
        Me.txtColVlrST = New System.Windows.Forms.NumericUpDown
        Me.txtColCodigo = New System.Windows.Forms.TextBox
        Me.txtColSeq = New System.Windows.Forms.Label
        Me.cmd_delete_item = New System.Windows.Forms.Button
        Me.txtColIni = New System.Windows.Forms.TextBox
        Me.txtColDesc = New System.Windows.Forms.TextBox
        Me.txtColDescGen = New ixdeZa.LansavanCombo30
        Me.chkFlaImpFam = New System.Windows.Forms.CheckBox
        Me.sprItens = New System.Windows.Forms.DataGridView
        Me.col_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_13 = New System.Windows.Forms.DataGridViewImageColumn
        Me.col_14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tabHidden = New System.Windows.Forms.TabControl
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.pnlSombra = New System.Windows.Forms.PictureBox
        Me.pnlCombo = New System.Windows.Forms.Panel
        Me.cboFatura = New System.Windows.Forms.ListBox
        Me.pnlTransporte_0 = New System.Windows.Forms.Panel
        Me.cmdCloseFrete = New System.Windows.Forms.Button
        Me.txttra2_Fim = New System.Windows.Forms.TextBox
        Me.cboFreConta = New System.Windows.Forms.ComboBox
        Me.txtFreQtd = New System.Windows.Forms.NumericUpDown
        Me.txtFreRazSoc = New System.Windows.Forms.TextBox
        Me.sayImposto_11 = New System.Windows.Forms.Label
        Me.sayImposto_12 = New System.Windows.Forms.Label
        Me.sayImposto_18 = New System.Windows.Forms.Label
        Me.sayImposto_19 = New System.Windows.Forms.Label
        Me.sayImposto_20 = New System.Windows.Forms.Label
        Me.sayImposto_4 = New System.Windows.Forms.Label
        Me.sayImposto_22 = New System.Windows.Forms.Label
        Me.sayImposto_14 = New System.Windows.Forms.Label
        Me.sayImposto_21 = New System.Windows.Forms.Label
        Me.sayImposto_15 = New System.Windows.Forms.Label
        Me.sayImposto_16 = New System.Windows.Forms.Label
        Me.sayImposto_23 = New System.Windows.Forms.Label
        Me.sayImposto_17 = New System.Windows.Forms.Label
        Me.sayImposto_5 = New System.Windows.Forms.Label
        Me.sayImposto_24 = New System.Windows.Forms.Label
        Me.sayImposto_13 = New System.Windows.Forms.Label
        Me.sayImposto_25 = New System.Windows.Forms.Label
        Me.txtFreCGCCPF = New System.Windows.Forms.MaskedTextBox
        Me.txtFreEndNom = New System.Windows.Forms.TextBox
        Me.txtFreEndUf_0 = New System.Windows.Forms.TextBox
        Me.txtFreIE = New System.Windows.Forms.TextBox
        Me.txtFreTel = New System.Windows.Forms.TextBox
        Me.txtFreUfPlaca = New System.Windows.Forms.TextBox
        Me.txtFreANTT = New System.Windows.Forms.TextBox
        Me.txtFreEsp = New System.Windows.Forms.TextBox
        Me.txtFreMarca = New System.Windows.Forms.TextBox
        Me.txtFreNum = New System.Windows.Forms.TextBox
        Me.txtPesBru = New System.Windows.Forms.NumericUpDown
        Me.txtPesLiq = New System.Windows.Forms.NumericUpDown
        Me.txtFreEndMun = New System.Windows.Forms.TextBox
        Me.txtFrePlaca = New System.Windows.Forms.MaskedTextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip_alert = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlSombraMain = New System.Windows.Forms.PictureBox
        Me.SayCancelado = New System.Windows.Forms.PictureBox
        Me.pnlPrincipal.SuspendLayout()
        Me.pnlDetalhe.SuspendLayout()
        Me.pnlDetalhe_content.SuspendLayout()
        CType(Me.sprDetalhe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitulo.SuspendLayout()
        Me.pnlObsCorpoNota.SuspendLayout()
        Me.pnlDadosAdic.SuspendLayout()
        Me.pnlHeaderMain.SuspendLayout()
        Me.tabCliente.SuspendLayout()
        Me.Tab_end_fat.SuspendLayout()
        Me.Tab_end_ent.SuspendLayout()
        Me.Tab_end_cob.SuspendLayout()
        Me.Tab_end_out.SuspendLayout()
        Me.pnlCodNota.SuspendLayout()
        Me.pnlCFOP.SuspendLayout()
        Me.pnlCFOP_txt.SuspendLayout()
        Me.pnlHeaderExt.SuspendLayout()
        Me.tabExtNFe.SuspendLayout()
        Me.tab_ext_nferef.SuspendLayout()
        Me.tab_ext_pagto.SuspendLayout()
        Me.pnlMeio_0.SuspendLayout()
        Me.pnlLinhaFat.SuspendLayout()
        CType(Me.txtVlrChq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdDia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprFatura, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdParc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPerDesFin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrDesFin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrCobrado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTotalFat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tab_ext_importa.SuspendLayout()
        Me.tab_ext_exporta.SuspendLayout()
        Me.pnlEmpNome.SuspendLayout()
        Me.pnlObsCom.SuspendLayout()
        Me.pnlComando.SuspendLayout()
        Me.pnlNFe.SuspendLayout()
        Me.pnlImposto.SuspendLayout()
        CType(Me.txtFCPUFDest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtvICMSUFOrig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnt_total10.SuspendLayout()
        Me.pnt_total12.SuspendLayout()
        Me.pnt_total11.SuspendLayout()
        CType(Me.txtVlrBaseICM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sayVlrBruto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrICMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sayVlrServico, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtvICMSUFDest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrICMSSub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrBaseICMSSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnt_total09.SuspendLayout()
        Me.pnt_total08.SuspendLayout()
        Me.pnt_total07.SuspendLayout()
        Me.pnt_total06.SuspendLayout()
        Me.pnt_total05.SuspendLayout()
        Me.pnt_total04.SuspendLayout()
        Me.pnt_total03.SuspendLayout()
        Me.pnt_total02.SuspendLayout()
        Me.pnt_total01.SuspendLayout()
        Me.pnlTransporte_1.SuspendLayout()
        CType(Me.txtTotTrib, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrII, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrFrete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrSeguro, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrOutros, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrIPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrISS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sayVlrTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSpread_main.SuspendLayout()
        Me.pnlTitItens.SuspendLayout()
        Me.pnlSpread.SuspendLayout()
        Me.pnlLinha.SuspendLayout()
        Me.pnlLinhaFixo.SuspendLayout()
        Me.pnlLinhaScroll.SuspendLayout()
        CType(Me.txtColBaseST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColVlrICMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColICMSDeson, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColFCP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColICMSEst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColICMSOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColIVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColBASIcms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColQtd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColPerIPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColVlrUnitario, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColPerICMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColPerDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColVlrST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprItens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHidden.SuspendLayout()
        CType(Me.pnlSombra, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCombo.SuspendLayout()
        Me.pnlTransporte_0.SuspendLayout()
        CType(Me.txtFreQtd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPesBru, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPesLiq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlSombraMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SayCancelado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.pnlPrincipal.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.pnlPrincipal.Controls.Add(Me.pnlDetalhe)
        Me.pnlPrincipal.Controls.Add(Me.pnlObsCorpoNota)
        Me.pnlPrincipal.Controls.Add(Me.pnlDadosAdic)
        Me.pnlPrincipal.Controls.Add(Me.pnlHeaderMain)
        Me.pnlPrincipal.Controls.Add(Me.pnlHeaderExt)
        Me.pnlPrincipal.Controls.Add(Me.pnlEmpNome)
        Me.pnlPrincipal.Controls.Add(Me.pnlObsCom)
        Me.pnlPrincipal.Controls.Add(Me.pnlComando)
        Me.pnlPrincipal.Controls.Add(Me.pnlNFe)
        Me.pnlPrincipal.Controls.Add(Me.pnlImposto)
        Me.pnlPrincipal.Controls.Add(Me.pnlSpread_main)
        Me.pnlPrincipal.Controls.Add(Me.pnlSombra)
        Me.pnlPrincipal.Controls.Add(Me.pnlCombo)
        Me.pnlPrincipal.Controls.Add(Me.pnlTransporte_0)
        Me.pnlPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrincipal.MinimumSize = New System.Drawing.Size(0, 646)
        Me.pnlPrincipal.Name = "pnlPrincipal"
        Me.pnlPrincipal.Size = New System.Drawing.Size(1024, 781)
        Me.pnlPrincipal.TabIndex = 0
        '
        'pnlDetalhe
        '
        Me.pnlDetalhe.BackColor = System.Drawing.Color.PeachPuff
        Me.pnlDetalhe.Controls.Add(Me.pnlDetalhe_content)
        Me.pnlDetalhe.Controls.Add(Me.pnlTitulo)
        Me.pnlDetalhe.Location = New System.Drawing.Point(0, 1000)
        Me.pnlDetalhe.Name = "pnlDetalhe"
        Me.pnlDetalhe.Size = New System.Drawing.Size(1018, 520)
        Me.pnlDetalhe.TabIndex = 1
        Me.pnlDetalhe.Visible = False
        '
        'pnlDetalhe_content
        '
        Me.pnlDetalhe_content.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDetalhe_content.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlDetalhe_content.Controls.Add(Me.sprDetalhe)
        Me.pnlDetalhe_content.Location = New System.Drawing.Point(3, 32)
        Me.pnlDetalhe_content.Name = "pnlDetalhe_content"
        Me.pnlDetalhe_content.Size = New System.Drawing.Size(1011, 485)
        Me.pnlDetalhe_content.TabIndex = 1
        '
        'sprDetalhe
        '
        Me.sprDetalhe.AllowUserToAddRows = False
        Me.sprDetalhe.AllowUserToDeleteRows = False
        Me.sprDetalhe.AllowUserToResizeColumns = False
        Me.sprDetalhe.AllowUserToResizeRows = False
        Me.sprDetalhe.BackgroundColor = System.Drawing.Color.WhiteSmoke
        Me.sprDetalhe.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprDetalhe.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.sprDetalhe.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.sprDetalhe.ColumnHeadersHeight = 34
        Me.sprDetalhe.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.sprDetalhe.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprDetalhe.DefaultCellStyle = DataGridViewCellStyle2
        Me.sprDetalhe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprDetalhe.GridColor = System.Drawing.Color.Silver
        Me.sprDetalhe.Location = New System.Drawing.Point(0, 0)
        Me.sprDetalhe.Margin = New System.Windows.Forms.Padding(0)
        Me.sprDetalhe.MultiSelect = False
        Me.sprDetalhe.Name = "sprDetalhe"
        Me.sprDetalhe.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.sprDetalhe.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.sprDetalhe.RowHeadersWidth = 45
        Me.sprDetalhe.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprDetalhe.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.sprDetalhe.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.sprDetalhe.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.sprDetalhe.ShowCellToolTips = False
        Me.sprDetalhe.ShowEditingIcon = False
        Me.sprDetalhe.ShowRowErrors = False
        Me.sprDetalhe.Size = New System.Drawing.Size(1011, 485)
        Me.sprDetalhe.TabIndex = 2
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Código"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Descrição"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 280
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn3.HeaderText = "Class Fiscal"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 40
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "CST CSOSN"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 45
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "CFOP"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 80
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "UN"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Width = 36
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn7.HeaderText = "Qtde"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Width = 75
        '
        'DataGridViewTextBoxColumn8
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn8.HeaderText = "Valor Unit"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 90
        '
        'DataGridViewTextBoxColumn9
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridViewTextBoxColumn9.HeaderText = "% Desc"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn9.Width = 52
        '
        'DataGridViewTextBoxColumn10
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridViewTextBoxColumn10.HeaderText = "Valor Liq."
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn10.Width = 90
        '
        'DataGridViewTextBoxColumn11
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn11.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn11.HeaderText = "ICMS"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn11.Width = 53
        '
        'DataGridViewTextBoxColumn12
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridViewTextBoxColumn12.HeaderText = "IPI"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Width = 53
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = ""
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Visible = False
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = ""
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Visible = False
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = ""
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Visible = False
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = ""
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Visible = False
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = ""
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.Visible = False
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = ""
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Visible = False
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = ""
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Visible = False
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = ""
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Visible = False
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = ""
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Visible = False
        '
        'pnlTitulo
        '
        Me.pnlTitulo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTitulo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlTitulo.Controls.Add(Me.cmdFechaDet)
        Me.pnlTitulo.Controls.Add(Me.cmdImpDet)
        Me.pnlTitulo.Controls.Add(Me.cmdEditDet)
        Me.pnlTitulo.Controls.Add(Me.lblTitulo)
        Me.pnlTitulo.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitulo.Name = "pnlTitulo"
        Me.pnlTitulo.Size = New System.Drawing.Size(1011, 26)
        Me.pnlTitulo.TabIndex = 0
        '
        'cmdFechaDet
        '
        Me.cmdFechaDet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFechaDet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdFechaDet.FlatAppearance.BorderSize = 0
        Me.cmdFechaDet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFechaDet.Location = New System.Drawing.Point(987, 1)
        Me.cmdFechaDet.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdFechaDet.Name = "cmdFechaDet"
        Me.cmdFechaDet.Size = New System.Drawing.Size(20, 22)
        Me.cmdFechaDet.TabIndex = 3
        Me.cmdFechaDet.UseVisualStyleBackColor = True
        '
        'cmdImpDet
        '
        Me.cmdImpDet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImpDet.Enabled = False
        Me.cmdImpDet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdImpDet.FlatAppearance.BorderSize = 0
        Me.cmdImpDet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImpDet.Location = New System.Drawing.Point(967, 1)
        Me.cmdImpDet.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdImpDet.Name = "cmdImpDet"
        Me.cmdImpDet.Size = New System.Drawing.Size(20, 22)
        Me.cmdImpDet.TabIndex = 2
        Me.cmdImpDet.UseVisualStyleBackColor = True
        '
        'cmdEditDet
        '
        Me.cmdEditDet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditDet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdEditDet.FlatAppearance.BorderSize = 0
        Me.cmdEditDet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEditDet.Location = New System.Drawing.Point(947, 1)
        Me.cmdEditDet.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdEditDet.Name = "cmdEditDet"
        Me.cmdEditDet.Size = New System.Drawing.Size(20, 22)
        Me.cmdEditDet.TabIndex = 1
        Me.cmdEditDet.UseVisualStyleBackColor = True
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.Location = New System.Drawing.Point(6, 5)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(38, mColVlrICMS)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "Label5"
        '
        'pnlObsCorpoNota
        '
        Me.pnlObsCorpoNota.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlObsCorpoNota.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlObsCorpoNota.Controls.Add(Me.cmdCloseObsCorp)
        Me.pnlObsCorpoNota.Controls.Add(Me.txtObsNatCorp)
        Me.pnlObsCorpoNota.Controls.Add(Me.lblgen_8)
        Me.pnlObsCorpoNota.Controls.Add(Me.txtObsCorpNota)
        Me.pnlObsCorpoNota.Controls.Add(Me.sayDadosAdic_3)
        Me.pnlObsCorpoNota.Location = New System.Drawing.Point(640, -500)
        Me.pnlObsCorpoNota.Name = "pnlObsCorpoNota"
        Me.pnlObsCorpoNota.Size = New System.Drawing.Size(334, 184)
        Me.pnlObsCorpoNota.TabIndex = 110
        Me.pnlObsCorpoNota.Visible = False
        '
        'cmdCloseObsCorp
        '
        Me.cmdCloseObsCorp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCloseObsCorp.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseObsCorp.FlatAppearance.BorderSize = 0
        Me.cmdCloseObsCorp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCloseObsCorp.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCloseObsCorp.Location = New System.Drawing.Point(317, -1)
        Me.cmdCloseObsCorp.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdCloseObsCorp.Name = "cmdCloseObsCorp"
        Me.cmdCloseObsCorp.Size = New System.Drawing.Size(mColIDS, mColIDS)
        Me.cmdCloseObsCorp.TabIndex = 108
        Me.cmdCloseObsCorp.TabStop = False
        Me.cmdCloseObsCorp.UseVisualStyleBackColor = False
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
    End Sub

End Class
