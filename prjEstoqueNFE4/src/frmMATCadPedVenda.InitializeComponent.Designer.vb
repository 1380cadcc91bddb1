Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlEmpNome = New System.Windows.Forms.Panel()
        Me.lblgen_15 = New System.Windows.Forms.Label()
        Me.pnlCodNota = New System.Windows.Forms.Panel()
        Me.lblDepto = New System.Windows.Forms.Label()
        Me.sayIdConPed = New System.Windows.Forms.Label()
        Me.sayIdAdiPed = New System.Windows.Forms.Label()
        Me.sayIdEdtPed = New System.Windows.Forms.Label()
        Me.sayDtaConPed = New System.Windows.Forms.Label()
        Me.sayDtaAdiPed = New System.Windows.Forms.Label()
        Me.sayDtaEdtPed = New System.Windows.Forms.Label()
        Me.lblGen_14 = New System.Windows.Forms.Label()
        Me.lblGen_6 = New System.Windows.Forms.Label()
        Me.lblGen_19 = New System.Windows.Forms.Label()
        Me.lblGen_20 = New System.Windows.Forms.Label()
        Me.txtCodDoc = New System.Windows.Forms.TextBox()
        Me.pnlDadosGerais = New System.Windows.Forms.Panel()
        Me.cboTabPreco = New System.Windows.Forms.ComboBox()
        Me.lblGen_0 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtVlrComissVend_2 = New System.Windows.Forms.NumericUpDown()
        Me.sayPercCom_2 = New System.Windows.Forms.Label()
        Me.txtComissVend_2 = New System.Windows.Forms.NumericUpDown()
        Me.txtNomVend_2 = New ixdeZa.LansavanCombo30()
        Me.txtCodVend_2 = New System.Windows.Forms.TextBox()
        Me.lblVendedor_2 = New System.Windows.Forms.Label()
        Me.txtVlrComissVend_1 = New System.Windows.Forms.NumericUpDown()
        Me.sayPercCom_1 = New System.Windows.Forms.Label()
        Me.txtComissVend_1 = New System.Windows.Forms.NumericUpDown()
        Me.txtNomVend_1 = New ixdeZa.LansavanCombo30()
        Me.txtCodVend_1 = New System.Windows.Forms.TextBox()
        Me.lblVendedor_1 = New System.Windows.Forms.Label()
        Me.txtVlrComissVend_0 = New System.Windows.Forms.NumericUpDown()
        Me.sayPercCom_0 = New System.Windows.Forms.Label()
        Me.txtComissVend_0 = New System.Windows.Forms.NumericUpDown()
        Me.txtNomVend_0 = New ixdeZa.LansavanCombo30()
        Me.txtCodVend_0 = New System.Windows.Forms.TextBox()
        Me.lblVendedor_0 = New System.Windows.Forms.Label()
        Me.PicDadoAdic = New System.Windows.Forms.TextBox()
        Me.cmdDivCom = New System.Windows.Forms.Button()
        Me.pnlClienteNome = New System.Windows.Forms.Panel()
        Me.txtSaldo = New System.Windows.Forms.TextBox()
        Me.lblSaldo = New System.Windows.Forms.Label()
        Me.SayAutoriza = New System.Windows.Forms.Label()
        Me.chkAltCad = New System.Windows.Forms.CheckBox()
        Me.cmdAddCli = New System.Windows.Forms.Button()
        Me.lblGenerico_5 = New System.Windows.Forms.Label()
        Me.txtCodCli = New System.Windows.Forms.MaskedTextBox()
        Me.txtNomCli = New ixdeZa.LansavanCombo30()
        Me.txtCotacao = New System.Windows.Forms.NumericUpDown()
        Me.cboMoeda = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_10 = New System.Windows.Forms.Label()
        Me.txtDtaEntrega = New System.Windows.Forms.DateTimePicker()
        Me.lblGenerico_2 = New System.Windows.Forms.Label()
        Me.txtDtaEnt = New System.Windows.Forms.DateTimePicker()
        Me.lblGenerico_3 = New System.Windows.Forms.Label()
        Me.lblGenerico_0 = New System.Windows.Forms.Label()
        Me.txtCodPedCli = New System.Windows.Forms.TextBox()
        Me.SayRestricao = New System.Windows.Forms.Panel()
        Me.cboStatus = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_16 = New System.Windows.Forms.Label()
        Me.lblGenerico_18 = New System.Windows.Forms.TextBox()
        Me.cboModoVenda = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_9 = New System.Windows.Forms.Label()
        Me.lblGenerico_21 = New System.Windows.Forms.TextBox()
        Me.lblGenerico_4 = New System.Windows.Forms.Label()
        Me.txtCodOrc = New System.Windows.Forms.TextBox()
        Me.lblGenerico_1 = New System.Windows.Forms.Label()
        Me.lblGenerico_23 = New System.Windows.Forms.Label()
        Me.pnlModo_0 = New System.Windows.Forms.Panel()
        Me.txtDesStatus = New ixdeZa.LansavanCombo30()
        Me.txtDtaFec = New System.Windows.Forms.DateTimePicker()
        Me.lblGen_17 = New System.Windows.Forms.Label()
        Me.chkFechado = New System.Windows.Forms.CheckBox()
        Me.txtPerProp = New System.Windows.Forms.NumericUpDown()
        Me.lblGenerico_7 = New System.Windows.Forms.Label()
        Me.txtDtaValidade = New System.Windows.Forms.DateTimePicker()
        Me.cboAproRecu = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_19 = New System.Windows.Forms.Label()
        Me.lblGenerico_14 = New System.Windows.Forms.Label()
        Me.pnlPrincipal = New System.Windows.Forms.Panel()
        Me.pnlComando = New System.Windows.Forms.Panel()
        Me.cmdGeraNF = New System.Windows.Forms.Button()
        Me.cmdListaEvento = New System.Windows.Forms.Button()
        Me.cmdEMail = New System.Windows.Forms.Button()
        Me.cmdWord = New System.Windows.Forms.Button()
        Me.cmdImprime = New System.Windows.Forms.Button()
        Me.cmdGeraCF = New System.Windows.Forms.Button()
        Me.cmdConsulta = New System.Windows.Forms.Button()
        Me.cmdConsProd = New System.Windows.Forms.Button()
        Me.cmdEvento = New System.Windows.Forms.Button()
        Me.cmdLogOper = New System.Windows.Forms.Button()
        Me.cmdAutoriza = New System.Windows.Forms.Button()
        Me.cmdAdiciona = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.cmdAltera = New System.Windows.Forms.Button()
        Me.cmdExcluir = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.pnlRodape = New System.Windows.Forms.Panel()
        Me.pnlPagto = New System.Windows.Forms.Panel()
        Me.txtVlrCtaCli = New System.Windows.Forms.NumericUpDown()
        Me.lblGenerico_8 = New System.Windows.Forms.Label()
        Me.txtVlrDesFin = New System.Windows.Forms.NumericUpDown()
        Me.lblGen_29 = New System.Windows.Forms.Label()
        Me.txtPerDesFin = New System.Windows.Forms.NumericUpDown()
        Me.cboDesFin = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_20 = New System.Windows.Forms.Label()
        Me.txtVlrFinAD = New System.Windows.Forms.NumericUpDown()
        Me.lblGenerico_22 = New System.Windows.Forms.Label()
        Me.txtVlrFinTAC = New System.Windows.Forms.NumericUpDown()
        Me.lblGenerico_13 = New System.Windows.Forms.Label()
        Me.txtQtdParc_0 = New System.Windows.Forms.NumericUpDown()
        Me.cboCondPagto_0 = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_15 = New System.Windows.Forms.Label()
        Me.pnlTotal = New System.Windows.Forms.Panel()
        Me.saySaldo = New System.Windows.Forms.NumericUpDown()
        Me.sayVlrTotal = New System.Windows.Forms.NumericUpDown()
        Me.txtVlrIPI = New System.Windows.Forms.NumericUpDown()
        Me.txtICMSSub = New System.Windows.Forms.NumericUpDown()
        Me.txtVlrOutros = New System.Windows.Forms.NumericUpDown()
        Me.txtVlrSeguro = New System.Windows.Forms.NumericUpDown()
        Me.txtVlrFrete = New System.Windows.Forms.NumericUpDown()
        Me.lblSaldoRec = New System.Windows.Forms.Label()
        Me.sayImposto_3 = New System.Windows.Forms.Label()
        Me.sayImposto_6 = New System.Windows.Forms.Label()
        Me.sayImposto_1 = New System.Windows.Forms.Label()
        Me.sayImposto_12 = New System.Windows.Forms.Label()
        Me.sayImposto_11 = New System.Windows.Forms.Label()
        Me.sayImposto_26 = New System.Windows.Forms.Label()
        Me.SayValorLiq = New System.Windows.Forms.Label()
        Me.txtQtdTotal = New System.Windows.Forms.NumericUpDown()
        Me.txtFreNom = New ixdeZa.LansavanCombo30()
        Me.txtCodFre = New System.Windows.Forms.TextBox()
        Me.txtVlrDesc = New System.Windows.Forms.NumericUpDown()
        Me.lblGen_22 = New System.Windows.Forms.Label()
        Me.txtPerDescCorp = New System.Windows.Forms.NumericUpDown()
        Me.sayVlrBruto = New System.Windows.Forms.Label()
        Me.sayImposto_8 = New System.Windows.Forms.Label()
        Me.sayImposto_0 = New System.Windows.Forms.Label()
        Me.sayImposto_10 = New System.Windows.Forms.Label()
        Me.sayVlrDesconto = New System.Windows.Forms.Label()
        Me.sayImposto_2 = New System.Windows.Forms.Label()
        Me.pnlObservacao = New System.Windows.Forms.Panel()
        Me.txtRef = New System.Windows.Forms.TextBox()
        Me.sayImposto_18 = New System.Windows.Forms.Label()
        Me.txtObservacao = New System.Windows.Forms.TextBox()
        Me.lblGen_28 = New System.Windows.Forms.Label()
        Me.pnlSpread_main = New System.Windows.Forms.Panel()
        Me.txtPerDesc = New System.Windows.Forms.NumericUpDown()
        Me.lblGen_30 = New System.Windows.Forms.Label()
        Me.pnlLinha1 = New System.Windows.Forms.Panel()
        Me.txtColHisDescIt = New ixdeZa.LansavanCombo30()
        Me.txtColCodHisIt = New System.Windows.Forms.TextBox()
        Me.LansavanCombo301 = New ixdeZa.LansavanCombo30()
        Me.txtColCodBud = New System.Windows.Forms.TextBox()
        Me.lblGen_8 = New System.Windows.Forms.Label()
        Me.CmdScroolLeft = New System.Windows.Forms.Button()
        Me.CmdScroolRight = New System.Windows.Forms.Button()
        Me.pnlTitItens = New System.Windows.Forms.Panel()
        Me.lblTitItens = New System.Windows.Forms.Label()
        Me.pnlSpread = New System.Windows.Forms.Panel()
        Me.pnlLinha = New System.Windows.Forms.Panel()
        Me.cmdDetMaterial = New System.Windows.Forms.Button()
        Me.cmdComp = New System.Windows.Forms.Button()
        Me.pnlLinhaFixo = New System.Windows.Forms.Panel()
        Me.pnlLinhaScroll = New System.Windows.Forms.Panel()
        Me.txtColDtaEnt = New System.Windows.Forms.DateTimePicker()
        Me.txtColQtdDia = New System.Windows.Forms.NumericUpDown()
        Me.txtColVlrSub = New System.Windows.Forms.Label()
        Me.txtColVlrMVA = New System.Windows.Forms.Label()
        Me.txtColVlrTot = New System.Windows.Forms.TextBox()
        Me.txtColClasFis = New System.Windows.Forms.TextBox()
        Me.txtColVlrLiq = New System.Windows.Forms.NumericUpDown()
        Me.cmdDetItem = New System.Windows.Forms.Button()
        Me.txtColFim = New System.Windows.Forms.TextBox()
        Me.txtColUN = New System.Windows.Forms.TextBox()
        Me.txtColQtd = New System.Windows.Forms.NumericUpDown()
        Me.txtColPerIPI = New System.Windows.Forms.NumericUpDown()
        Me.txtColVlrUnitario = New System.Windows.Forms.NumericUpDown()
        Me.txtColPerDesc = New System.Windows.Forms.NumericUpDown()
        Me.txtColCodigo = New System.Windows.Forms.TextBox()
        Me.txtColSeq = New System.Windows.Forms.Label()
        Me.cmd_delete_item = New System.Windows.Forms.Button()
        Me.txtColIni = New System.Windows.Forms.TextBox()
        Me.txtColDescGen = New ixdeZa.LansavanCombo30()
        Me.txtColDesc = New System.Windows.Forms.TextBox()
        Me.sprItens = New System.Windows.Forms.DataGridView()
        Me.col_1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_13 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.col_14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabHidden = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.tabExtNFe = New System.Windows.Forms.TabControl()
        Me.pnlFolder_2 = New System.Windows.Forms.TabPage()
        Me.txtVlrPago_1 = New System.Windows.Forms.NumericUpDown()
        Me.pnlMeio_1 = New System.Windows.Forms.Panel()
        Me.pnlLinhaFat_1 = New System.Windows.Forms.Panel()
        Me.txtConChqAlt = New System.Windows.Forms.TextBox()
        Me.txtIni = New System.Windows.Forms.TextBox()
        Me.txtColFimFat = New System.Windows.Forms.TextBox()
        Me.txtColIniFat = New System.Windows.Forms.TextBox()
        Me.txtVlrChq_1 = New System.Windows.Forms.NumericUpDown()
        Me.txtDtaChq_1 = New System.Windows.Forms.DateTimePicker()
        Me.txtQtdDia_1 = New System.Windows.Forms.NumericUpDown()
        Me.sprFatura_1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblGenerico_12 = New System.Windows.Forms.Label()
        Me.txtQtdParc_1 = New System.Windows.Forms.NumericUpDown()
        Me.cboCondPagto_1 = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_17 = New System.Windows.Forms.Label()
        Me.pnlFolder_1 = New System.Windows.Forms.TabPage()
        Me.lstCondic = New System.Windows.Forms.CheckedListBox()
        Me.pnlFolder_3 = New System.Windows.Forms.TabPage()
        Me.lstCheckList = New System.Windows.Forms.CheckedListBox()
        Me.cboClaVenda = New System.Windows.Forms.ComboBox()
        Me.lblGenerico_11 = New System.Windows.Forms.Label()
        Me.SayCancelado = New System.Windows.Forms.PictureBox()
        Me.pnlPagto_1 = New System.Windows.Forms.Panel()
        Me.txtObsPagto = New System.Windows.Forms.TextBox()
        Me.lblGen_3 = New System.Windows.Forms.Label()
        Me.txtVlrPago = New System.Windows.Forms.NumericUpDown()
        Me.lblGen_31 = New System.Windows.Forms.Label()
        Me.chkPreencheAuto = New System.Windows.Forms.CheckBox()
        Me.pnlMeio_0 = New System.Windows.Forms.Panel()
        Me.cmdHabPnlExt = New System.Windows.Forms.Button()
        Me.pnlLinhaFat_0 = New System.Windows.Forms.Panel()
        Me.cboQtdParc = New System.Windows.Forms.ComboBox()
        Me.cboCtaCedente = New System.Windows.Forms.ComboBox()
        Me.cboCadCtaBanco = New System.Windows.Forms.ComboBox()
        Me.cboOperCard = New System.Windows.Forms.ComboBox()
        Me.txtCodChq = New System.Windows.Forms.TextBox()
        Me.txtDtaRec_0 = New System.Windows.Forms.DateTimePicker()
        Me.txtColFimFat_0 = New System.Windows.Forms.TextBox()
        Me.txtColIniFat_0 = New System.Windows.Forms.TextBox()
        Me.cboTipFat = New System.Windows.Forms.ComboBox()
        Me.txtVlrChq_0 = New System.Windows.Forms.NumericUpDown()
        Me.txtDtaChq_0 = New System.Windows.Forms.DateTimePicker()
        Me.txtQtdDia_0 = New System.Windows.Forms.NumericUpDown()
        Me.sprFatura_0 = New System.Windows.Forms.DataGridView()
        Me.pnlLinhaFatComp = New System.Windows.Forms.Panel()
        Me.pnlLinhaFatCompModo_1 = New System.Windows.Forms.Panel()
        Me.txtCVNome = New System.Windows.Forms.TextBox()
        Me.txtCVNumCart = New System.Windows.Forms.TextBox()
        Me.txtCVAutoriz = New System.Windows.Forms.TextBox()
        Me.txtCVDtaVal = New System.Windows.Forms.TextBox()
        Me.lblColFat_13 = New System.Windows.Forms.Label()
        Me.lblColFat_12 = New System.Windows.Forms.Label()
        Me.lblColFat_11 = New System.Windows.Forms.Label()
        Me.lblColFat_10 = New System.Windows.Forms.Label()
        Me.pnlLinhaFatCompModo_0 = New System.Windows.Forms.Panel()
        Me.txtChqNome = New System.Windows.Forms.TextBox()
        Me.txtChqCodBco = New System.Windows.Forms.TextBox()
        Me.txtChqCodConta = New System.Windows.Forms.TextBox()
        Me.txtChqCodAge = New System.Windows.Forms.TextBox()
        Me.lblColFat17 = New System.Windows.Forms.Label()
        Me.lblColFat_16 = New System.Windows.Forms.Label()
        Me.lblColFat_15 = New System.Windows.Forms.Label()
        Me.lblColFat_14 = New System.Windows.Forms.Label()
        Me.pnlTransporte_0 = New System.Windows.Forms.Panel()
        Me.cmdCloseFrete = New System.Windows.Forms.Button()
        Me.txttra2_Fim = New System.Windows.Forms.TextBox()
        Me.cboFreConta = New System.Windows.Forms.ComboBox()
        Me.txtFreQtd = New System.Windows.Forms.NumericUpDown()
        Me.txtFreRazSoc = New System.Windows.Forms.TextBox()
        Me.sayImposto_19 = New System.Windows.Forms.Label()
        Me.sayImposto_14 = New System.Windows.Forms.Label()
        Me.sayImposto_20 = New System.Windows.Forms.Label()
        Me.sayImposto_15 = New System.Windows.Forms.Label()
        Me.sayImposto_16 = New System.Windows.Forms.Label()
        Me.sayImposto_17 = New System.Windows.Forms.Label()
        Me.sayImposto_5 = New System.Windows.Forms.Label()
        Me.sayImposto_24 = New System.Windows.Forms.Label()
        Me.sayImposto_4 = New System.Windows.Forms.Label()
        Me.sayImposto_13 = New System.Windows.Forms.Label()
        Me.txtFreCGCCPF = New System.Windows.Forms.MaskedTextBox()
        Me.txtFreEndNom = New System.Windows.Forms.TextBox()
        Me.txtFreEndUf_0 = New System.Windows.Forms.TextBox()
        Me.txtFreIE = New System.Windows.Forms.TextBox()
        Me.txtFreTel = New System.Windows.Forms.TextBox()
        Me.txtCodColeta = New System.Windows.Forms.TextBox()
        Me.txtFreEndMun = New System.Windows.Forms.TextBox()
        Me.pnlExtend = New System.Windows.Forms.Panel()
        Me.pnlMovelExt = New System.Windows.Forms.Panel()
        Me.pnlTitDadoAdic = New System.Windows.Forms.Panel()
        Me.SayDadosAdic = New System.Windows.Forms.Label()
        Me.pnlM2 = New System.Windows.Forms.Panel()
        Me.txtDimQtde = New System.Windows.Forms.NumericUpDown()
        Me.lblGen_26 = New System.Windows.Forms.Label()
        Me.txtDimensao = New System.Windows.Forms.TextBox()
        Me.lblGen_25 = New System.Windows.Forms.Label()
        Me.txtVlrMoeda = New System.Windows.Forms.NumericUpDown()
        Me.lblGen_24 = New System.Windows.Forms.Label()
        Me.pnlModo_1 = New System.Windows.Forms.Panel()
        Me.txtEMailNew = New System.Windows.Forms.TextBox()
        Me.lblEMail = New System.Windows.Forms.Label()
        Me.tabCliente = New System.Windows.Forms.TabControl()
        Me.Tab_end_cob = New System.Windows.Forms.TabPage()
        Me.txtEndNom_cob = New ixdeZa.LansavanCombo30()
        Me.txtEndUF_cob = New ixdeZa.LansavanCombo30()
        Me.txtEndBai_cob = New ixdeZa.LansavanCombo30()
        Me.txtEndCid_cob = New ixdeZa.LansavanCombo30()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtEndLog_cob = New System.Windows.Forms.TextBox()
        Me.txtNumFax_cob = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtNumTel_cob = New System.Windows.Forms.TextBox()
        Me.txtEndCEP_cob = New System.Windows.Forms.MaskedTextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtRazSoc_cob = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtCodReg_cob = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtEndNum_cob = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtCodCgcCpf_cob = New System.Windows.Forms.MaskedTextBox()
        Me.Tab_end_ent = New System.Windows.Forms.TabPage()
        Me.txtEndNom_ent = New ixdeZa.LansavanCombo30()
        Me.txtEndUF_ent = New ixdeZa.LansavanCombo30()
        Me.txtEndBai_ent = New ixdeZa.LansavanCombo30()
        Me.txtEndCid_ent = New ixdeZa.LansavanCombo30()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtEndLog_ent = New System.Windows.Forms.TextBox()
        Me.txtNumFax_ent = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtNumTel_ent = New System.Windows.Forms.TextBox()
        Me.txtEndCEP_ent = New System.Windows.Forms.MaskedTextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtRazSoc_ent = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtCodReg_ent = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtEndNum_ent = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCodCgcCpf_ent = New System.Windows.Forms.MaskedTextBox()
        Me.Tab_end_fat = New System.Windows.Forms.TabPage()
        Me.txtEndPai = New ixdeZa.LansavanCombo30()
        Me.txtCodPai = New System.Windows.Forms.TextBox()
        Me.txtEndCid = New ixdeZa.LansavanCombo30()
        Me.txtCodCgcCpf = New System.Windows.Forms.MaskedTextBox()
        Me.txtSuframa = New System.Windows.Forms.TextBox()
        Me.lblPais = New System.Windows.Forms.Label()
        Me.lblEndereco = New System.Windows.Forms.Label()
        Me.txtEndLog = New System.Windows.Forms.TextBox()
        Me.txtNumFax = New System.Windows.Forms.TextBox()
        Me.txtEndNom = New ixdeZa.LansavanCombo30()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTelefone = New System.Windows.Forms.Label()
        Me.lblCep = New System.Windows.Forms.Label()
        Me.txtNumTel = New System.Windows.Forms.TextBox()
        Me.txtEndCEP = New System.Windows.Forms.MaskedTextBox()
        Me.lblObs = New System.Windows.Forms.Label()
        Me.lblUF = New System.Windows.Forms.Label()
        Me.cboRegTrib = New System.Windows.Forms.ComboBox()
        Me.txtEndUF = New ixdeZa.LansavanCombo30()
        Me.lblRegTrib = New System.Windows.Forms.Label()
        Me.txtRazSoc = New System.Windows.Forms.TextBox()
        Me.lblInscEst = New System.Windows.Forms.Label()
        Me.txtCodReg = New System.Windows.Forms.TextBox()
        Me.lblCGCCPF = New System.Windows.Forms.Label()
        Me.txtEndNum = New System.Windows.Forms.TextBox()
        Me.lblBairro = New System.Windows.Forms.Label()
        Me.txtEndBai = New ixdeZa.LansavanCombo30()
        Me.txtNomVend = New ixdeZa.LansavanCombo30()
        Me.lblCidade = New System.Windows.Forms.Label()
        Me.txtCodVend = New System.Windows.Forms.TextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.cmdDetObs = New System.Windows.Forms.Button()
        Me.txtObs = New System.Windows.Forms.TextBox()
        Me.lblRazSoc = New System.Windows.Forms.Label()
        Me.txtDDD = New System.Windows.Forms.TextBox()
        Me.lblGen_1 = New System.Windows.Forms.Label()
        Me.txtCodAtv = New System.Windows.Forms.TextBox()
        Me.txtNomAtv = New ixdeZa.LansavanCombo30()
        Me.lblGen_27 = New System.Windows.Forms.Label()
        Me.txtContatoNew = New ixdeZa.LansavanCombo30()
        Me.cmdContato = New System.Windows.Forms.Button()
        Me.lblGen_4 = New System.Windows.Forms.Label()
        Me.txtColCodDest = New System.Windows.Forms.TextBox()
        Me.txtColNomDestino = New ixdeZa.LansavanCombo30()
        Me.txtColCodSubDest = New System.Windows.Forms.TextBox()
        Me.txtColNomSubDestino = New ixdeZa.LansavanCombo30()
        Me.chkContabil = New System.Windows.Forms.CheckBox()
        Me.txtObsCom = New System.Windows.Forms.TextBox()
        Me.txtContato = New System.Windows.Forms.TextBox()
        Me.pnlCliente = New System.Windows.Forms.Panel()
        Me.pnlModo = New System.Windows.Forms.Panel()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlEmpNome.SuspendLayout()
        Me.pnlCodNota.SuspendLayout()
        Me.pnlDadosGerais.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.txtVlrComissVend_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComissVend_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrComissVend_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComissVend_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrComissVend_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComissVend_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClienteNome.SuspendLayout()
        CType(Me.txtCotacao, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlModo_0.SuspendLayout()
        CType(Me.txtPerProp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPrincipal.SuspendLayout()
        Me.pnlComando.SuspendLayout()
        Me.pnlRodape.SuspendLayout()
        Me.pnlPagto.SuspendLayout()
        CType(Me.txtVlrCtaCli, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrDesFin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPerDesFin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrFinAD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrFinTAC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdParc_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTotal.SuspendLayout()
        CType(Me.saySaldo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sayVlrTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrIPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtICMSSub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrOutros, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrSeguro, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrFrete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPerDescCorp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlObservacao.SuspendLayout()
        Me.pnlSpread_main.SuspendLayout()
        CType(Me.txtPerDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinha1.SuspendLayout()
        Me.pnlTitItens.SuspendLayout()
        Me.pnlSpread.SuspendLayout()
        Me.pnlLinha.SuspendLayout()
        Me.pnlLinhaFixo.SuspendLayout()
        Me.pnlLinhaScroll.SuspendLayout()
        CType(Me.txtColQtdDia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColVlrLiq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColQtd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColPerIPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColVlrUnitario, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColPerDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprItens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabHidden.SuspendLayout()
        Me.tabExtNFe.SuspendLayout()
        Me.pnlFolder_2.SuspendLayout()
        CType(Me.txtVlrPago_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMeio_1.SuspendLayout()
        Me.pnlLinhaFat_1.SuspendLayout()
        CType(Me.txtVlrChq_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdDia_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprFatura_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdParc_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFolder_1.SuspendLayout()
        Me.pnlFolder_3.SuspendLayout()
        CType(Me.SayCancelado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPagto_1.SuspendLayout()
        CType(Me.txtVlrPago, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMeio_0.SuspendLayout()
        Me.pnlLinhaFat_0.SuspendLayout()
        CType(Me.txtVlrChq_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQtdDia_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprFatura_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinhaFatComp.SuspendLayout()
        Me.pnlLinhaFatCompModo_1.SuspendLayout()
        Me.pnlLinhaFatCompModo_0.SuspendLayout()
        Me.pnlTransporte_0.SuspendLayout()
        CType(Me.txtFreQtd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExtend.SuspendLayout()
        Me.pnlTitDadoAdic.SuspendLayout()
        Me.pnlM2.SuspendLayout()
        CType(Me.txtDimQtde, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrMoeda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlModo_1.SuspendLayout()
        Me.tabCliente.SuspendLayout()
        Me.Tab_end_cob.SuspendLayout()
        Me.Tab_end_ent.SuspendLayout()
        Me.Tab_end_fat.SuspendLayout()
        Me.pnlCliente.SuspendLayout()
        Me.pnlModo.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEmpNome
        '
        Me.pnlEmpNome.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.pnlEmpNome.Controls.Add(Me.lblgen_15)
        Me.pnlEmpNome.Controls.Add(Me.sayIdConPed)
        Me.pnlEmpNome.Controls.Add(Me.lblGen_6)
        Me.pnlEmpNome.Controls.Add(Me.sayDtaConPed)
        Me.pnlEmpNome.Controls.Add(Me.sayIdEdtPed)
        Me.pnlEmpNome.Controls.Add(Me.lblGen_14)
        Me.pnlEmpNome.Controls.Add(Me.sayIdAdiPed)
        Me.pnlEmpNome.Controls.Add(Me.sayDtaAdiPed)
        Me.pnlEmpNome.Controls.Add(Me.sayDtaEdtPed)
        Me.pnlEmpNome.Controls.Add(Me.lblGen_19)
        Me.pnlEmpNome.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEmpNome.Location = New System.Drawing.Point(2, 2)
        Me.pnlEmpNome.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlEmpNome.Name = "pnlEmpNome"
        Me.pnlEmpNome.Size = New System.Drawing.Size(1020, 34)
        Me.pnlEmpNome.TabIndex = 14
        '
        'lblgen_15
        '
        Me.lblgen_15.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_15.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblgen_15.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_15.ForeColor = System.Drawing.Color.Gray
        Me.lblgen_15.Location = New System.Drawing.Point(0, 0)
        Me.lblgen_15.Margin = New System.Windows.Forms.Padding(3)
        Me.lblgen_15.Name = "lblgen_15"
        Me.lblgen_15.Size = New System.Drawing.Size(1020, 14)
        Me.lblgen_15.TabIndex = 0
        Me.lblgen_15.Text = "Contoso Sistemas S.A."
        Me.lblgen_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlCodNota
        '
        Me.pnlCodNota.BackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.pnlCodNota.Controls.Add(Me.txtCotacao)
        Me.pnlCodNota.Controls.Add(Me.lblDepto)
        Me.pnlCodNota.Controls.Add(Me.cboMoeda)
        Me.pnlCodNota.Controls.Add(Me.lblGen_20)
        Me.pnlCodNota.Controls.Add(Me.lblGenerico_10)
        Me.pnlCodNota.Controls.Add(Me.txtCodDoc)
        Me.pnlCodNota.Controls.Add(Me.txtDtaEntrega)
        Me.pnlCodNota.Controls.Add(Me.txtCodPedCli)
        Me.pnlCodNota.Controls.Add(Me.lblGenerico_2)
        Me.pnlCodNota.Controls.Add(Me.lblGenerico_0)
        Me.pnlCodNota.Controls.Add(Me.txtDtaEnt)
        Me.pnlCodNota.Controls.Add(Me.lblGenerico_3)
        Me.pnlCodNota.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCodNota.ForeColor = System.Drawing.Color.Blue
        Me.pnlCodNota.Location = New System.Drawing.Point(2, 36)
        Me.pnlCodNota.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCodNota.Name = "pnlCodNota"
        Me.pnlCodNota.Size = New System.Drawing.Size(1020, 24)
        Me.pnlCodNota.TabIndex = 1001
        '
        'lblDepto
        '
        Me.lblDepto.AutoSize = True
        Me.lblDepto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDepto.ForeColor = System.Drawing.Color.White
        Me.lblDepto.Location = New System.Drawing.Point(95, 27)
        Me.lblDepto.Name = "lblDepto"
        Me.lblDepto.Size = New System.Drawing.Size(0, 14)
        Me.lblDepto.TabIndex = 1003
        '
        'sayIdConPed
        '
        Me.sayIdConPed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayIdConPed.ForeColor = System.Drawing.Color.MediumPurple
        Me.sayIdConPed.Location = New System.Drawing.Point(674, 16)
        Me.sayIdConPed.Name = "sayIdConPed"
        Me.sayIdConPed.Size = New System.Drawing.Size(86, 14)
        Me.sayIdConPed.TabIndex = 1002
        Me.sayIdConPed.Text = "sa"
        '
        'sayIdAdiPed
        '
        Me.sayIdAdiPed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayIdAdiPed.ForeColor = System.Drawing.Color.MediumPurple
        Me.sayIdAdiPed.Location = New System.Drawing.Point(180, 17)
        Me.sayIdAdiPed.Name = "sayIdAdiPed"
        Me.sayIdAdiPed.Size = New System.Drawing.Size(86, 14)
        Me.sayIdAdiPed.TabIndex = 9
        Me.sayIdAdiPed.Text = "sa"
        '
        'sayIdEdtPed
        '
        Me.sayIdEdtPed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayIdEdtPed.ForeColor = System.Drawing.Color.MediumPurple
        Me.sayIdEdtPed.Location = New System.Drawing.Point(441, 17)
        Me.sayIdEdtPed.Name = "sayIdEdtPed"
        Me.sayIdEdtPed.Size = New System.Drawing.Size(86, 13)
        Me.sayIdEdtPed.TabIndex = 8
        Me.sayIdEdtPed.Text = "sa"
        '
        'sayDtaConPed
        '
        Me.sayDtaConPed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayDtaConPed.ForeColor = System.Drawing.Color.MediumPurple
        Me.sayDtaConPed.Location = New System.Drawing.Point(595, 16)
        Me.sayDtaConPed.Name = "sayDtaConPed"
        Me.sayDtaConPed.Size = New System.Drawing.Size(79, 14)
        Me.sayDtaConPed.TabIndex = 7
        Me.sayDtaConPed.Text = "00/00/00 00:00"
        '
        'sayDtaAdiPed
        '
        Me.sayDtaAdiPed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayDtaAdiPed.ForeColor = System.Drawing.Color.MediumPurple
        Me.sayDtaAdiPed.Location = New System.Drawing.Point(101, 17)
        Me.sayDtaAdiPed.Name = "sayDtaAdiPed"
        Me.sayDtaAdiPed.Size = New System.Drawing.Size(79, 14)
        Me.sayDtaAdiPed.TabIndex = 6
        Me.sayDtaAdiPed.Text = "00/00/00 00:00"
        '
        'sayDtaEdtPed
        '
        Me.sayDtaEdtPed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayDtaEdtPed.ForeColor = System.Drawing.Color.MediumPurple
        Me.sayDtaEdtPed.Location = New System.Drawing.Point(362, 17)
        Me.sayDtaEdtPed.Name = "sayDtaEdtPed"
        Me.sayDtaEdtPed.Size = New System.Drawing.Size(79, 13)
        Me.sayDtaEdtPed.TabIndex = 5
        Me.sayDtaEdtPed.Text = "00/00/00 00:00"
        '
        'lblGen_14
        '
        Me.lblGen_14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen_14.ForeColor = System.Drawing.Color.MediumPurple
        Me.lblGen_14.Location = New System.Drawing.Point(527, 16)
        Me.lblGen_14.Name = "lblGen_14"
        Me.lblGen_14.Size = New System.Drawing.Size(68, 14)
        Me.lblGen_14.TabIndex = 4
        Me.lblGen_14.Text = "Conferido:"
        '
        'lblGen_6
        '
        Me.lblGen_6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen_6.ForeColor = System.Drawing.Color.MediumPurple
        Me.lblGen_6.Location = New System.Drawing.Point(5, 17)
        Me.lblGen_6.Name = "lblGen_6"
        Me.lblGen_6.Size = New System.Drawing.Size(96, 14)
        Me.lblGen_6.TabIndex = 3
        Me.lblGen_6.Text = "Incluido"
        Me.lblGen_6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGen_19
        '
        Me.lblGen_19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen_19.ForeColor = System.Drawing.Color.MediumPurple
        Me.lblGen_19.Location = New System.Drawing.Point(266, 17)
        Me.lblGen_19.Name = "lblGen_19"
        Me.lblGen_19.Size = New System.Drawing.Size(96, 13)
        Me.lblGen_19.TabIndex = 2
        Me.lblGen_19.Text = "Alterado"
        Me.lblGen_19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGen_20
        '
        Me.lblGen_20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGen_20.ForeColor = System.Drawing.Color.White
        Me.lblGen_20.Location = New System.Drawing.Point(0, 4)
        Me.lblGen_20.Name = "lblGen_20"
        Me.lblGen_20.Size = New System.Drawing.Size(92, 16)
        Me.lblGen_20.TabIndex = 1
        Me.lblGen_20.Text = "Orçamento"
        Me.lblGen_20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCodDoc
        '
        Me.txtCodDoc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.txtCodDoc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodDoc.Location = New System.Drawing.Point(95, 1)
        Me.txtCodDoc.MaxLength = 10
        Me.txtCodDoc.Name = "txtCodDoc"
        Me.txtCodDoc.Size = New System.Drawing.Size(82, 20)
        Me.txtCodDoc.TabIndex = 0
        Me.txtCodDoc.TabStop = False
        Me.txtCodDoc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlDadosGerais
        '
        Me.pnlDadosGerais.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlDadosGerais.Controls.Add(Me.cboTabPreco)
        Me.pnlDadosGerais.Controls.Add(Me.lblGen_0)
        Me.pnlDadosGerais.Controls.Add(Me.Panel1)
        Me.pnlDadosGerais.Controls.Add(Me.cboModoVenda)
        Me.pnlDadosGerais.Controls.Add(Me.PicDadoAdic)
        Me.pnlDadosGerais.Controls.Add(Me.cmdDivCom)
        Me.pnlDadosGerais.Controls.Add(Me.pnlClienteNome)
        Me.pnlDadosGerais.Controls.Add(Me.lblGenerico_23)
        Me.pnlDadosGerais.Location = New System.Drawing.Point(2, 84)
        Me.pnlDadosGerais.Name = "pnlDadosGerais"
        Me.pnlDadosGerais.Size = New System.Drawing.Size(673, 152)
        Me.pnlDadosGerais.TabIndex = 1002
        '
        'cboTabPreco
        '
        Me.cboTabPreco.BackColor = System.Drawing.SystemColors.Window
        Me.cboTabPreco.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboTabPreco.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTabPreco.FormattingEnabled = True
        Me.cboTabPreco.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        Me.cboTabPreco.Location = New System.Drawing.Point(510, 93)
        Me.cboTabPreco.Margin = New System.Windows.Forms.Padding(0)
        Me.cboTabPreco.Name = "cboTabPreco"
        Me.cboTabPreco.Size = New System.Drawing.Size(131, 20)
        Me.cboTabPreco.TabIndex = 109
        Me.cboTabPreco.Visible = False
        '
        'lblGen_0
        '
        Me.lblGen_0.AutoSize = True
        Me.lblGen_0.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_0.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_0.Location = New System.Drawing.Point(472, 95)
        Me.lblGen_0.Name = "lblGen_0"
        Me.lblGen_0.Size = New System.Drawing.Size(35, 14)
        Me.lblGen_0.TabIndex = 108
        Me.lblGen_0.Text = "Preço"
        Me.lblGen_0.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Panel1.Controls.Add(Me.txtVlrComissVend_2)
        Me.Panel1.Controls.Add(Me.sayPercCom_2)
        Me.Panel1.Controls.Add(Me.txtComissVend_2)
        Me.Panel1.Controls.Add(Me.txtNomVend_2)
        Me.Panel1.Controls.Add(Me.txtCodVend_2)
        Me.Panel1.Controls.Add(Me.lblVendedor_2)
        Me.Panel1.Controls.Add(Me.txtVlrComissVend_1)
        Me.Panel1.Controls.Add(Me.sayPercCom_1)
        Me.Panel1.Controls.Add(Me.txtComissVend_1)
        Me.Panel1.Controls.Add(Me.txtNomVend_1)
        Me.Panel1.Controls.Add(Me.txtCodVend_1)
        Me.Panel1.Controls.Add(Me.lblVendedor_1)
        Me.Panel1.Controls.Add(Me.txtVlrComissVend_0)
        Me.Panel1.Controls.Add(Me.sayPercCom_0)
        Me.Panel1.Controls.Add(Me.txtComissVend_0)
        Me.Panel1.Controls.Add(Me.txtNomVend_0)
        Me.Panel1.Controls.Add(Me.txtCodVend_0)
        Me.Panel1.Controls.Add(Me.lblVendedor_0)
        Me.Panel1.Location = New System.Drawing.Point(0, 115)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(372, 24)
        Me.Panel1.TabIndex = 1003
        '
        'txtVlrComissVend_2
        '
        Me.txtVlrComissVend_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrComissVend_2.DecimalPlaces = 2
        Me.txtVlrComissVend_2.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrComissVend_2.InterceptArrowKeys = False
        Me.txtVlrComissVend_2.Location = New System.Drawing.Point(316, 47)
        Me.txtVlrComissVend_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrComissVend_2.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrComissVend_2.Name = "txtVlrComissVend_2"
        Me.txtVlrComissVend_2.ReadOnly = True
        Me.txtVlrComissVend_2.Size = New System.Drawing.Size(53, 20)
        Me.txtVlrComissVend_2.TabIndex = 122
        Me.txtVlrComissVend_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrComissVend_2.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrComissVend_2.Visible = False
        '
        'sayPercCom_2
        '
        Me.sayPercCom_2.AutoSize = True
        Me.sayPercCom_2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.sayPercCom_2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.sayPercCom_2.Location = New System.Drawing.Point(299, 49)
        Me.sayPercCom_2.Name = "sayPercCom_2"
        Me.sayPercCom_2.Size = New System.Drawing.Size(17, 14)
        Me.sayPercCom_2.TabIndex = 121
        Me.sayPercCom_2.Text = "%"
        '
        'txtComissVend_2
        '
        Me.txtComissVend_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtComissVend_2.DecimalPlaces = 2
        Me.txtComissVend_2.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtComissVend_2.InterceptArrowKeys = False
        Me.txtComissVend_2.Location = New System.Drawing.Point(246, 47)
        Me.txtComissVend_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtComissVend_2.Name = "txtComissVend_2"
        Me.txtComissVend_2.ReadOnly = True
        Me.txtComissVend_2.Size = New System.Drawing.Size(53, 20)
        Me.txtComissVend_2.TabIndex = 120
        Me.txtComissVend_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtComissVend_2.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtComissVend_2.Visible = False
        '
        'txtNomVend_2
        '
        Me.txtNomVend_2.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomVend_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomVend_2.CampoCodigo = "CodFunc"
        Me.txtNomVend_2.CampoPesquisa = "NomFunc"
        Me.txtNomVend_2.CampoRet1 = Nothing
        Me.txtNomVend_2.CampoRet2 = Nothing
        Me.txtNomVend_2.CampoRet3 = Nothing
        Me.txtNomVend_2.CampoRet4 = Nothing
        Me.txtNomVend_2.CampoRet5 = Nothing
        Me.txtNomVend_2.CampoRet6 = Nothing
        Me.txtNomVend_2.CampoRet7 = Nothing
        Me.txtNomVend_2.CampoRet8 = Nothing
        Me.txtNomVend_2.CampoRet9 = Nothing
        Me.txtNomVend_2.ComboWidth = 0
        Me.txtNomVend_2.Connect = Nothing
        Me.txtNomVend_2.FlaDesprezaHifen = False
        Me.txtNomVend_2.FlaNoCursor = False
        Me.txtNomVend_2.FlaNoMatch = False
        Me.txtNomVend_2.FlaPesqAvancada = False
        Me.txtNomVend_2.Location = New System.Drawing.Point(138, 47)
        Me.txtNomVend_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomVend_2.MaxLeght = 32767
        Me.txtNomVend_2.Name = "txtNomVend_2"
        Me.txtNomVend_2.Size = New System.Drawing.Size(108, 20)
        Me.txtNomVend_2.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtNomVend_2.TabIndex = 119
        '
        'txtCodVend_2
        '
        Me.txtCodVend_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodVend_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodVend_2.Location = New System.Drawing.Point(95, 47)
        Me.txtCodVend_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodVend_2.MaxLength = 5
        Me.txtCodVend_2.Name = "txtCodVend_2"
        Me.txtCodVend_2.Size = New System.Drawing.Size(43, 20)
        Me.txtCodVend_2.TabIndex = 118
        Me.txtCodVend_2.TabStop = False
        Me.txtCodVend_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblVendedor_2
        '
        Me.lblVendedor_2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblVendedor_2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblVendedor_2.Location = New System.Drawing.Point(0, 49)
        Me.lblVendedor_2.Name = "lblVendedor_2"
        Me.lblVendedor_2.Size = New System.Drawing.Size(92, 14)
        Me.lblVendedor_2.TabIndex = 117
        Me.lblVendedor_2.Text = "Vendedor 2"
        Me.lblVendedor_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtVlrComissVend_1
        '
        Me.txtVlrComissVend_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrComissVend_1.DecimalPlaces = 2
        Me.txtVlrComissVend_1.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrComissVend_1.InterceptArrowKeys = False
        Me.txtVlrComissVend_1.Location = New System.Drawing.Point(316, 25)
        Me.txtVlrComissVend_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrComissVend_1.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrComissVend_1.Name = "txtVlrComissVend_1"
        Me.txtVlrComissVend_1.ReadOnly = True
        Me.txtVlrComissVend_1.Size = New System.Drawing.Size(53, 20)
        Me.txtVlrComissVend_1.TabIndex = 116
        Me.txtVlrComissVend_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrComissVend_1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrComissVend_1.Visible = False
        '
        'sayPercCom_1
        '
        Me.sayPercCom_1.AutoSize = True
        Me.sayPercCom_1.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.sayPercCom_1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.sayPercCom_1.Location = New System.Drawing.Point(299, 27)
        Me.sayPercCom_1.Name = "sayPercCom_1"
        Me.sayPercCom_1.Size = New System.Drawing.Size(17, 14)
        Me.sayPercCom_1.TabIndex = 115
        Me.sayPercCom_1.Text = "%"
        '
        'txtComissVend_1
        '
        Me.txtComissVend_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtComissVend_1.DecimalPlaces = 2
        Me.txtComissVend_1.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtComissVend_1.InterceptArrowKeys = False
        Me.txtComissVend_1.Location = New System.Drawing.Point(246, 25)
        Me.txtComissVend_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtComissVend_1.Name = "txtComissVend_1"
        Me.txtComissVend_1.ReadOnly = True
        Me.txtComissVend_1.Size = New System.Drawing.Size(53, 20)
        Me.txtComissVend_1.TabIndex = 114
        Me.txtComissVend_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtComissVend_1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtComissVend_1.Visible = False
        '
        'txtNomVend_1
        '
        Me.txtNomVend_1.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomVend_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomVend_1.CampoCodigo = "CodFunc"
        Me.txtNomVend_1.CampoPesquisa = "NomFunc"
        Me.txtNomVend_1.CampoRet1 = Nothing
        Me.txtNomVend_1.CampoRet2 = Nothing
        Me.txtNomVend_1.CampoRet3 = Nothing
        Me.txtNomVend_1.CampoRet4 = Nothing
        Me.txtNomVend_1.CampoRet5 = Nothing
        Me.txtNomVend_1.CampoRet6 = Nothing
        Me.txtNomVend_1.CampoRet7 = Nothing
        Me.txtNomVend_1.CampoRet8 = Nothing
        Me.txtNomVend_1.CampoRet9 = Nothing
        Me.txtNomVend_1.ComboWidth = 0
        Me.txtNomVend_1.Connect = Nothing
        Me.txtNomVend_1.FlaDesprezaHifen = False
        Me.txtNomVend_1.FlaNoCursor = False
        Me.txtNomVend_1.FlaNoMatch = False
        Me.txtNomVend_1.FlaPesqAvancada = False
        Me.txtNomVend_1.Location = New System.Drawing.Point(138, 25)
        Me.txtNomVend_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomVend_1.MaxLeght = 32767
        Me.txtNomVend_1.Name = "txtNomVend_1"
        Me.txtNomVend_1.Size = New System.Drawing.Size(108, 20)
        Me.txtNomVend_1.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtNomVend_1.TabIndex = 113
        '
        'txtCodVend_1
        '
        Me.txtCodVend_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodVend_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodVend_1.Location = New System.Drawing.Point(95, 25)
        Me.txtCodVend_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodVend_1.MaxLength = 5
        Me.txtCodVend_1.Name = "txtCodVend_1"
        Me.txtCodVend_1.Size = New System.Drawing.Size(43, 20)
        Me.txtCodVend_1.TabIndex = 112
        Me.txtCodVend_1.TabStop = False
        Me.txtCodVend_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblVendedor_1
        '
        Me.lblVendedor_1.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblVendedor_1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblVendedor_1.Location = New System.Drawing.Point(0, 27)
        Me.lblVendedor_1.Name = "lblVendedor_1"
        Me.lblVendedor_1.Size = New System.Drawing.Size(92, 14)
        Me.lblVendedor_1.TabIndex = 111
        Me.lblVendedor_1.Text = "Vendedor 1"
        Me.lblVendedor_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtVlrComissVend_0
        '
        Me.txtVlrComissVend_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrComissVend_0.DecimalPlaces = 2
        Me.txtVlrComissVend_0.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrComissVend_0.InterceptArrowKeys = False
        Me.txtVlrComissVend_0.Location = New System.Drawing.Point(316, 3)
        Me.txtVlrComissVend_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrComissVend_0.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrComissVend_0.Name = "txtVlrComissVend_0"
        Me.txtVlrComissVend_0.ReadOnly = True
        Me.txtVlrComissVend_0.Size = New System.Drawing.Size(53, 20)
        Me.txtVlrComissVend_0.TabIndex = 110
        Me.txtVlrComissVend_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrComissVend_0.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrComissVend_0.Visible = False
        '
        'sayPercCom_0
        '
        Me.sayPercCom_0.AutoSize = True
        Me.sayPercCom_0.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.sayPercCom_0.ForeColor = System.Drawing.Color.MidnightBlue
        Me.sayPercCom_0.Location = New System.Drawing.Point(299, 6)
        Me.sayPercCom_0.Name = "sayPercCom_0"
        Me.sayPercCom_0.Size = New System.Drawing.Size(17, 14)
        Me.sayPercCom_0.TabIndex = 109
        Me.sayPercCom_0.Text = "%"
        '
        'txtComissVend_0
        '
        Me.txtComissVend_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtComissVend_0.DecimalPlaces = 2
        Me.txtComissVend_0.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtComissVend_0.InterceptArrowKeys = False
        Me.txtComissVend_0.Location = New System.Drawing.Point(246, 3)
        Me.txtComissVend_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtComissVend_0.Name = "txtComissVend_0"
        Me.txtComissVend_0.ReadOnly = True
        Me.txtComissVend_0.Size = New System.Drawing.Size(53, 20)
        Me.txtComissVend_0.TabIndex = 108
        Me.txtComissVend_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtComissVend_0.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtComissVend_0.Visible = False
        '
        'txtNomVend_0
        '
        Me.txtNomVend_0.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomVend_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomVend_0.CampoCodigo = "CodFunc"
        Me.txtNomVend_0.CampoPesquisa = "NomFunc"
        Me.txtNomVend_0.CampoRet1 = Nothing
        Me.txtNomVend_0.CampoRet2 = Nothing
        Me.txtNomVend_0.CampoRet3 = Nothing
        Me.txtNomVend_0.CampoRet4 = Nothing
        Me.txtNomVend_0.CampoRet5 = Nothing
        Me.txtNomVend_0.CampoRet6 = Nothing
        Me.txtNomVend_0.CampoRet7 = Nothing
        Me.txtNomVend_0.CampoRet8 = Nothing
        Me.txtNomVend_0.CampoRet9 = Nothing
        Me.txtNomVend_0.ComboWidth = 0
        Me.txtNomVend_0.Connect = Nothing
        Me.txtNomVend_0.FlaDesprezaHifen = False
        Me.txtNomVend_0.FlaNoCursor = False
        Me.txtNomVend_0.FlaNoMatch = False
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
    End Sub
End Class
