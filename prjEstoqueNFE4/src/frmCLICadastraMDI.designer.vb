Partial Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    'Observação: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.pnlPrincipal = New System.Windows.Forms.Panel
        Me.pnlExtend = New System.Windows.Forms.Panel
        Me.TabExtend = New System.Windows.Forms.TabControl
        Me.TabExt_1 = New System.Windows.Forms.TabPage
        Me.cmdAddIt_5 = New System.Windows.Forms.Button
        Me.cmdAddIt_4 = New System.Windows.Forms.Button
        Me.cmdDelIt_0 = New System.Windows.Forms.Button
        Me.cmdEdtIt_0 = New System.Windows.Forms.Button
        Me.cmdAddIt_0 = New System.Windows.Forms.Button
        Me.sprContato = New System.Windows.Forms.DataGridView
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitItens_0 = New System.Windows.Forms.Panel
        Me.lblFiltro_0 = New System.Windows.Forms.Label
        Me.BtnFiltro_0 = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabExt_2 = New System.Windows.Forms.TabPage
        Me.lblProcesso = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.sprEvento = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitItens_1 = New System.Windows.Forms.Panel
        Me.lblFiltro_1 = New System.Windows.Forms.Label
        Me.BtnFiltro_1 = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdEdtIt_1 = New System.Windows.Forms.Button
        Me.cmdAddIt_1 = New System.Windows.Forms.Button
        Me.cmdEdtProc = New System.Windows.Forms.Button
        Me.cmdListaProc = New System.Windows.Forms.Button
        Me.cmdDelIt_1 = New System.Windows.Forms.Button
        Me.pnlProcesso = New System.Windows.Forms.Panel
        Me.sprProcesso = New System.Windows.Forms.DataGridView
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabExt_3 = New System.Windows.Forms.TabPage
        Me.pnlScrollOrca = New System.Windows.Forms.Panel
        Me.cmdCursorOrc_1 = New System.Windows.Forms.Button
        Me.cmdCursorOrc_3 = New System.Windows.Forms.Button
        Me.cmdCursorOrc_2 = New System.Windows.Forms.Button
        Me.cmdCursorOrc_5 = New System.Windows.Forms.Button
        Me.cmdCursorOrc_0 = New System.Windows.Forms.Button
        Me.cmdCursorOrc_4 = New System.Windows.Forms.Button
        Me.cmdOrca = New System.Windows.Forms.Button
        Me.sprItensOrc = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitItens_2 = New System.Windows.Forms.Panel
        Me.lblFiltro_2 = New System.Windows.Forms.Label
        Me.BtnFiltro_2 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmdAddIt_3 = New System.Windows.Forms.Button
        Me.cmdAddIt_2 = New System.Windows.Forms.Button
        Me.cmdContato = New System.Windows.Forms.Button
        Me.cmdDetCli = New System.Windows.Forms.Button
        Me.cmdEdtOrc = New System.Windows.Forms.Button
        Me.TabExt_4 = New System.Windows.Forms.TabPage
        Me.txtVlrTotal = New System.Windows.Forms.NumericUpDown
        Me.lblGenerico_10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtDtaFimVda_0 = New System.Windows.Forms.DateTimePicker
        Me.txtDtaIniVda_0 = New System.Windows.Forms.DateTimePicker
        Me.sprItens = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitItens_3 = New System.Windows.Forms.Panel
        Me.lblFiltro_3 = New System.Windows.Forms.Label
        Me.BtnFiltro_3 = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdRefaz_0 = New System.Windows.Forms.Button
        Me.TabExt_5 = New System.Windows.Forms.TabPage
        Me.Label16 = New System.Windows.Forms.Label
        Me.cboTipoPagto = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtDtaFimVda_1 = New System.Windows.Forms.DateTimePicker
        Me.txtDtaIniVda_1 = New System.Windows.Forms.DateTimePicker
        Me.sprMovFinanceiro = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitItens_4 = New System.Windows.Forms.Panel
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmdRefaz_1 = New System.Windows.Forms.Button
        Me.TabExt_6 = New System.Windows.Forms.TabPage
        Me.pnlTitItens_5 = New System.Windows.Forms.Panel
        Me.Label17 = New System.Windows.Forms.Label
        Me.pnlFixoExt = New System.Windows.Forms.Panel
        Me.TabExt_7 = New System.Windows.Forms.TabPage
        Me.txtDtaRef = New System.Windows.Forms.DateTimePicker
        Me.cmdRefaz_2 = New System.Windows.Forms.Button
        Me.txtVlrDesCta = New System.Windows.Forms.NumericUpDown
        Me.lblSaldo = New System.Windows.Forms.Label
        Me.txtSaldoIni = New System.Windows.Forms.NumericUpDown
        Me.Label19 = New System.Windows.Forms.Label
        Me.sprExtrato = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlTitItens_6 = New System.Windows.Forms.Panel
        Me.Label18 = New System.Windows.Forms.Label
        Me.cmdRecalc = New System.Windows.Forms.Button
        Me.lblVlrDesCta = New System.Windows.Forms.Label
        Me.pnlEdicao = New System.Windows.Forms.Panel
        Me.txtColHisDesc = New ixdeZa.LansavanCombo30
        Me.txtColCodHis = New System.Windows.Forms.TextBox
        Me.lblHis = New System.Windows.Forms.Label
        Me.cboFilial = New ixdeZa.LansavanCombo30
        Me.lblGen_19 = New System.Windows.Forms.Label
        Me.txtVlrLimite = New System.Windows.Forms.NumericUpDown
        Me.lblLimite = New System.Windows.Forms.Label
        Me.lblVendedor_2 = New System.Windows.Forms.Label
        Me.txtNomVend_2 = New ixdeZa.LansavanCombo30
        Me.lblAtv = New System.Windows.Forms.Label
        Me.txtCodVend_2 = New System.Windows.Forms.TextBox
        Me.txtContatoPes = New ixdeZa.LansavanCombo30
        Me.lblVendedor_1 = New System.Windows.Forms.Label
        Me.txtNomVend_1 = New ixdeZa.LansavanCombo30
        Me.lblVendedor_0 = New System.Windows.Forms.Label
        Me.txtCodVend_1 = New System.Windows.Forms.TextBox
        Me.txtCodVend_0 = New System.Windows.Forms.TextBox
        Me.Tab_Endereco = New System.Windows.Forms.TabControl
        Me.Tab_end_fat = New System.Windows.Forms.TabPage
        Me.lblEMail = New System.Windows.Forms.Label
        Me.txtEMail = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.txtEndCEPFim = New System.Windows.Forms.MaskedTextBox
        Me.cmdDetObs = New System.Windows.Forms.Button
        Me.txtHomePage = New System.Windows.Forms.TextBox
        Me.txtObs = New System.Windows.Forms.TextBox
        Me.lblCepAte = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.lblRazSoc = New System.Windows.Forms.Label
        Me.txtNomCli = New System.Windows.Forms.TextBox
        Me.txtEndBai = New ixdeZa.LansavanCombo30
        Me.lblBairro = New System.Windows.Forms.Label
        Me.pnlGenerico_8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtEndNum = New System.Windows.Forms.TextBox
        Me.txtCodCli = New System.Windows.Forms.MaskedTextBox
        Me.txtCodReg = New System.Windows.Forms.TextBox
        Me.lblInscEst = New System.Windows.Forms.Label
        Me.txtRazSoc = New System.Windows.Forms.TextBox
        Me.txtEndUF = New ixdeZa.LansavanCombo30
        Me.lblUF = New System.Windows.Forms.Label
        Me.txtEndCEP = New System.Windows.Forms.MaskedTextBox
        Me.txtNumTel = New System.Windows.Forms.TextBox
        Me.lblCep = New System.Windows.Forms.Label
        Me.lblTelefone = New System.Windows.Forms.Label
        Me.lblFax = New System.Windows.Forms.Label
        Me.lblCGCCPF = New System.Windows.Forms.Label
        Me.txtEndNom = New ixdeZa.LansavanCombo30
        Me.txtCodCgcCpf = New System.Windows.Forms.MaskedTextBox
        Me.txtNumFax = New System.Windows.Forms.TextBox
        Me.txtEndLog = New System.Windows.Forms.TextBox
        Me.lblEndereco = New System.Windows.Forms.Label
        Me.lblCompl = New System.Windows.Forms.Label
        Me.txtEndCid = New ixdeZa.LansavanCombo30
        Me.lblCidade = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtCodPai = New System.Windows.Forms.TextBox
        Me.txtEndPai = New ixdeZa.LansavanCombo30
        Me.txtSuframa = New System.Windows.Forms.TextBox
        Me.Tab_end_ent = New System.Windows.Forms.TabPage
        Me.txtCodCgcCpf_ent = New System.Windows.Forms.MaskedTextBox
        Me.txtEMail_ent = New System.Windows.Forms.TextBox
        Me.lblRazSoc_ent = New System.Windows.Forms.Label
        Me.lblCidade_ent = New System.Windows.Forms.Label
        Me.lblBairro_ent = New System.Windows.Forms.Label
        Me.txtEndNum_ent = New System.Windows.Forms.TextBox
        Me.lblCGCCPF_ent = New System.Windows.Forms.Label
        Me.txtCodReg_ent = New System.Windows.Forms.TextBox
        Me.lblEMail_ent = New System.Windows.Forms.Label
        Me.lblInscEst_ent = New System.Windows.Forms.Label
        Me.txtRazSoc_ent = New System.Windows.Forms.TextBox
        Me.lblUF_ent = New System.Windows.Forms.Label
        Me.txtEndCEP_ent = New System.Windows.Forms.MaskedTextBox
        Me.txtNumTel_ent = New System.Windows.Forms.TextBox
        Me.lblCep_ent = New System.Windows.Forms.Label
        Me.lblTelefone_ent = New System.Windows.Forms.Label
        Me.lblCompl_ent = New System.Windows.Forms.Label
        Me.lblFax_ent = New System.Windows.Forms.Label
        Me.txtNumFax_ent = New System.Windows.Forms.TextBox
        Me.txtEndLog_ent = New System.Windows.Forms.TextBox
        Me.lblEndereco_ent = New System.Windows.Forms.Label
        Me.txtEndCid_ent = New ixdeZa.LansavanCombo30
        Me.txtEndBai_ent = New ixdeZa.LansavanCombo30
        Me.txtEndUF_ent = New ixdeZa.LansavanCombo30
        Me.txtEndNom_ent = New ixdeZa.LansavanCombo30
        Me.Tab_end_cob = New System.Windows.Forms.TabPage
        Me.txtCodCgcCpf_cob = New System.Windows.Forms.MaskedTextBox
        Me.txtEMail_cob = New System.Windows.Forms.TextBox
        Me.lblRazSoc_cob = New System.Windows.Forms.Label
        Me.lblCidade_cob = New System.Windows.Forms.Label
        Me.lblBairro_cob = New System.Windows.Forms.Label
        Me.txtEndNum_cob = New System.Windows.Forms.TextBox
        Me.lblCGCCPF_cob = New System.Windows.Forms.Label
        Me.txtCodReg_cob = New System.Windows.Forms.TextBox
        Me.lblEMail_cob = New System.Windows.Forms.Label
        Me.lblInscEst_cob = New System.Windows.Forms.Label
        Me.txtRazSoc_cob = New System.Windows.Forms.TextBox
        Me.lblUF_cob = New System.Windows.Forms.Label
        Me.txtEndCEP_cob = New System.Windows.Forms.MaskedTextBox
        Me.txtNumTel_cob = New System.Windows.Forms.TextBox
        Me.lblCep_cob = New System.Windows.Forms.Label
        Me.lblTelefone_cob = New System.Windows.Forms.Label
        Me.lblCompl_cob = New System.Windows.Forms.Label
        Me.lblFax_cob = New System.Windows.Forms.Label
        Me.txtNumFax_cob = New System.Windows.Forms.TextBox
        Me.txtEndLog_cob = New System.Windows.Forms.TextBox
        Me.lblEndereco_cob = New System.Windows.Forms.Label
        Me.txtEndCid_cob = New ixdeZa.LansavanCombo30
        Me.txtEndBai_cob = New ixdeZa.LansavanCombo30
        Me.txtEndUF_cob = New ixdeZa.LansavanCombo30
        Me.txtEndNom_cob = New ixdeZa.LansavanCombo30
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblContato = New System.Windows.Forms.Label
        Me.txtNomVend_0 = New ixdeZa.LansavanCombo30
        Me.lblGenerico_21 = New System.Windows.Forms.Label
        Me.txtDesOri = New ixdeZa.LansavanCombo30
        Me.cboRegTrib = New System.Windows.Forms.ComboBox
        Me.txtCodOri = New System.Windows.Forms.TextBox
        Me.txtCodAtv = New System.Windows.Forms.TextBox
        Me.txtNomAtv = New ixdeZa.LansavanCombo30
        Me.pnlGenericoOri = New System.Windows.Forms.Label
        Me.txtNomFreCli = New ixdeZa.LansavanCombo30
        Me.txtCodFreCli = New System.Windows.Forms.TextBox
        Me.lblGenerico_0 = New System.Windows.Forms.Label
        Me.cboTabPreco = New System.Windows.Forms.ComboBox
        Me.lblGenerico_3 = New System.Windows.Forms.Label
        Me.pnlInfEdic = New System.Windows.Forms.Panel
        Me.txtDtaEdt = New System.Windows.Forms.TextBox
        Me.txtDtaAdt = New System.Windows.Forms.TextBox
        Me.lblFlaRest = New System.Windows.Forms.Label
        Me.lblDtaEdt = New System.Windows.Forms.Label
        Me.lblDtaAdt = New System.Windows.Forms.Label
        Me.lblCol_29 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdLogOper = New System.Windows.Forms.Button
        Me.chkFlaRest = New System.Windows.Forms.CheckBox
        Me.pnlComando = New System.Windows.Forms.Panel
        Me.txtPesquisa = New ixdeZa.LansavanCombo30
        Me.pnlFiltro = New System.Windows.Forms.Label
        Me.cmdCancProc = New System.Windows.Forms.Button
        Me.cmdEditaFiltro = New System.Windows.Forms.Button
        Me.cmdConsulta = New System.Windows.Forms.Button
        Me.lblGen_26 = New System.Windows.Forms.Label
        Me.cmdSaidaMat = New System.Windows.Forms.Button
        Me.cmdCancela = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdExcluir = New System.Windows.Forms.Button
        Me.cmdAltera = New System.Windows.Forms.Button
        Me.cmdAdiciona = New System.Windows.Forms.Button
        Me.cmdSair = New System.Windows.Forms.Button
        Me.cmdImprime = New System.Windows.Forms.Button
        Me.pnlCursor = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lblGenerico_6 = New System.Windows.Forms.Label
        Me.lblGenerico_7 = New System.Windows.Forms.Label
        Me.SayRecCur = New System.Windows.Forms.Label
        Me.SayRecSel = New System.Windows.Forms.Label
        Me.lblTotal = New System.Windows.Forms.Label
        Me.lblRecCur = New System.Windows.Forms.Label
        Me.lblRecSel = New System.Windows.Forms.Label
        Me.lblRecSelCon = New System.Windows.Forms.Label
        Me.lblRecTot = New System.Windows.Forms.Label
        Me.lblRecTotCon = New System.Windows.Forms.Label
        Me.cmdCursor_1 = New System.Windows.Forms.Button
        Me.cmdCursor_3 = New System.Windows.Forms.Button
        Me.cmdCursor_0 = New System.Windows.Forms.Button
        Me.cmdCursor_2 = New System.Windows.Forms.Button
        Me.VScroll1 = New System.Windows.Forms.VScrollBar
        Me.pnlDataAdt = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkDtaAltFim = New System.Windows.Forms.CheckBox
        Me.chkDtaAltIni = New System.Windows.Forms.CheckBox
        Me.chkDtaCriFim = New System.Windows.Forms.CheckBox
        Me.chkDtaCriIni = New System.Windows.Forms.CheckBox
        Me.txtDtaAltFim = New System.Windows.Forms.DateTimePicker
        Me.txtDtaAltIni = New System.Windows.Forms.DateTimePicker
        Me.cboUsuEdt = New System.Windows.Forms.ComboBox
        Me.cboUsuAdt = New System.Windows.Forms.ComboBox
        Me.txtDtaCriFim = New System.Windows.Forms.DateTimePicker
        Me.txtDtaCriIni = New System.Windows.Forms.DateTimePicker
        Me.txtObsCom = New System.Windows.Forms.TextBox
        Me.tabHidden = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictDumm1 = New System.Windows.Forms.PictureBox
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.sayTotalGeral = New System.Windows.Forms.Label
        Me.pnlPrincipal.SuspendLayout()
        Me.pnlExtend.SuspendLayout()
        Me.TabExtend.SuspendLayout()
        Me.TabExt_1.SuspendLayout()
        CType(Me.sprContato, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitItens_0.SuspendLayout()
        Me.TabExt_2.SuspendLayout()
        CType(Me.sprEvento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitItens_1.SuspendLayout()
        Me.pnlProcesso.SuspendLayout()
        CType(Me.sprProcesso, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabExt_3.SuspendLayout()
        Me.pnlScrollOrca.SuspendLayout()
        CType(Me.sprItensOrc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitItens_2.SuspendLayout()
        Me.TabExt_4.SuspendLayout()
        CType(Me.txtVlrTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprItens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitItens_3.SuspendLayout()
        Me.TabExt_5.SuspendLayout()
        CType(Me.sprMovFinanceiro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitItens_4.SuspendLayout()
        Me.TabExt_6.SuspendLayout()
        Me.pnlTitItens_5.SuspendLayout()
        Me.TabExt_7.SuspendLayout()
        CType(Me.txtVlrDesCta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSaldoIni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprExtrato, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitItens_6.SuspendLayout()
        Me.pnlEdicao.SuspendLayout()
        CType(Me.txtVlrLimite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_Endereco.SuspendLayout()
        Me.Tab_end_fat.SuspendLayout()
        Me.Tab_end_ent.SuspendLayout()
        Me.Tab_end_cob.SuspendLayout()
        Me.pnlInfEdic.SuspendLayout()
        Me.pnlComando.SuspendLayout()
        Me.pnlCursor.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlDataAdt.SuspendLayout()
        Me.tabHidden.SuspendLayout()
        CType(Me.PictDumm1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(135, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.pnlPrincipal.Controls.Add(Me.pnlExtend)
        Me.pnlPrincipal.Controls.Add(Me.pnlEdicao)
        Me.pnlPrincipal.Controls.Add(Me.pnlInfEdic)
        Me.pnlPrincipal.Controls.Add(Me.pnlComando)
        Me.pnlPrincipal.Controls.Add(Me.pnlCursor)
        Me.pnlPrincipal.Controls.Add(Me.pnlDataAdt)
        Me.pnlPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrincipal.MaximumSize = New System.Drawing.Size(1080, 900)
        Me.pnlPrincipal.MinimumSize = New System.Drawing.Size(796, 669)
        Me.pnlPrincipal.Name = "pnlPrincipal"
        Me.pnlPrincipal.Size = New System.Drawing.Size(798, 673)
        Me.pnlPrincipal.TabIndex = 0
        '
        'pnlExtend
        '
        Me.pnlExtend.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.pnlExtend.Controls.Add(Me.TabExtend)
        Me.pnlExtend.Location = New System.Drawing.Point(1, 332)
        Me.pnlExtend.Name = "pnlExtend"
        Me.pnlExtend.Size = New System.Drawing.Size(794, 339)
        Me.pnlExtend.TabIndex = 4
        '
        'TabExtend
        '
        Me.TabExtend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabExtend.Controls.Add(Me.TabExt_1)
        Me.TabExtend.Controls.Add(Me.TabExt_2)
        Me.TabExtend.Controls.Add(Me.TabExt_3)
        Me.TabExtend.Controls.Add(Me.TabExt_4)
        Me.TabExtend.Controls.Add(Me.TabExt_5)
        Me.TabExtend.Controls.Add(Me.TabExt_6)
        Me.TabExtend.Controls.Add(Me.TabExt_7)
        Me.TabExtend.Location = New System.Drawing.Point(0, 0)
        Me.TabExtend.MinimumSize = New System.Drawing.Size(794, 337)
        Me.TabExtend.Name = "TabExtend"
        Me.TabExtend.SelectedIndex = 0
        Me.TabExtend.Size = New System.Drawing.Size(794, 340)
        Me.TabExtend.TabIndex = 123
        Me.TabExtend.TabStop = False
        '
        'TabExt_1
        '
        Me.TabExt_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_1.Controls.Add(Me.cmdAddIt_5)
        Me.TabExt_1.Controls.Add(Me.cmdAddIt_4)
        Me.TabExt_1.Controls.Add(Me.cmdDelIt_0)
        Me.TabExt_1.Controls.Add(Me.cmdEdtIt_0)
        Me.TabExt_1.Controls.Add(Me.cmdAddIt_0)
        Me.TabExt_1.Controls.Add(Me.sprContato)
        Me.TabExt_1.Controls.Add(Me.pnlTitItens_0)
        Me.TabExt_1.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_1.Name = "TabExt_1"
        Me.TabExt_1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_1.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_1.TabIndex = 0
        Me.TabExt_1.Text = "1 - Contatos"
        '
        'cmdAddIt_5
        '
        Me.cmdAddIt_5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddIt_5.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddIt_5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdAddIt_5.Location = New System.Drawing.Point(758, 243)
        Me.cmdAddIt_5.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddIt_5.Name = "cmdAddIt_5"
        Me.cmdAddIt_5.Size = New System.Drawing.Size(26, vAltCtrl)
        Me.cmdAddIt_5.TabIndex = 10
        Me.cmdAddIt_5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddIt_5.UseVisualStyleBackColor = True
        '
        'cmdAddIt_4
        '
        Me.cmdAddIt_4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddIt_4.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddIt_4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdAddIt_4.Location = New System.Drawing.Point(732, 243)
        Me.cmdAddIt_4.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddIt_4.Name = "cmdAddIt_4"
        Me.cmdAddIt_4.Size = New System.Drawing.Size(26, vAltCtrl)
        Me.cmdAddIt_4.TabIndex = 9
        Me.cmdAddIt_4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddIt_4.UseVisualStyleBackColor = True
        '
        'cmdDelIt_0
        '
        Me.cmdDelIt_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelIt_0.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdDelIt_0.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdDelIt_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDelIt_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdDelIt_0.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdDelIt_0.Location = New System.Drawing.Point(732, 135)
        Me.cmdDelIt_0.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDelIt_0.Name = "cmdDelIt_0"
        Me.cmdDelIt_0.Size = New System.Drawing.Size(53, 42)
        Me.cmdDelIt_0.TabIndex = 7
        Me.cmdDelIt_0.Text = "Excluir"
        Me.cmdDelIt_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDelIt_0.UseVisualStyleBackColor = True
        '
        'cmdEdtIt_0
        '
        Me.cmdEdtIt_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdtIt_0.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdEdtIt_0.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdEdtIt_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEdtIt_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdEdtIt_0.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEdtIt_0.Location = New System.Drawing.Point(732, 93)
        Me.cmdEdtIt_0.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdEdtIt_0.Name = "cmdEdtIt_0"
        Me.cmdEdtIt_0.Size = New System.Drawing.Size(53, 42)
        Me.cmdEdtIt_0.TabIndex = 6
        Me.cmdEdtIt_0.Text = "Altera"
        Me.cmdEdtIt_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEdtIt_0.UseVisualStyleBackColor = True
        '
        'cmdAddIt_0
        '
        Me.cmdAddIt_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddIt_0.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_0.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddIt_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdAddIt_0.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAddIt_0.Location = New System.Drawing.Point(732, 51)
        Me.cmdAddIt_0.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddIt_0.Name = "cmdAddIt_0"
        Me.cmdAddIt_0.Size = New System.Drawing.Size(52, 42)
        Me.cmdAddIt_0.TabIndex = 5
        Me.cmdAddIt_0.Text = "Adiciona"
        Me.cmdAddIt_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddIt_0.UseVisualStyleBackColor = True
        '
        'sprContato
        '
        Me.sprContato.AllowUserToAddRows = False
        Me.sprContato.AllowUserToDeleteRows = False
        Me.sprContato.AllowUserToResizeRows = False
        Me.sprContato.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.sprContato.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.sprContato.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sprContato.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprContato.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprContato.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column8, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(114, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprContato.DefaultCellStyle = DataGridViewCellStyle1
        Me.sprContato.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprContato.GridColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprContato.Location = New System.Drawing.Point(2, 20)
        Me.sprContato.MultiSelect = False
        Me.sprContato.Name = "sprContato"
        Me.sprContato.ReadOnly = True
        Me.sprContato.RowHeadersVisible = False
        Me.sprContato.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprContato.Size = New System.Drawing.Size(724, 291)
        Me.sprContato.TabIndex = 4
        Me.sprContato.TabStop = False
        '
        'Column8
        '
        Me.Column8.HeaderText = "Column8"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Visible = False
        Me.Column8.Width = 73
        '
        'Column1
        '
        Me.Column1.HeaderText = "Contato"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 120
        '
        'Column2
        '
        Me.Column2.HeaderText = "Telefone"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 80
        '
        'Column3
        '
        Me.Column3.HeaderText = "Fax"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 80
        '
        'Column4
        '
        Me.Column4.HeaderText = "Depto"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 80
        '
        'Column5
        '
        Me.Column5.HeaderText = "Cargo"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 80
        '
        'Column6
        '
        Me.Column6.HeaderText = "EMail"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 120
        '
        'Column7
        '
        Me.Column7.HeaderText = "Obs"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 120
        '
        'pnlTitItens_0
        '
        Me.pnlTitItens_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_0.Controls.Add(Me.lblFiltro_0)
        Me.pnlTitItens_0.Controls.Add(Me.BtnFiltro_0)
        Me.pnlTitItens_0.Controls.Add(Me.Label2)
        Me.pnlTitItens_0.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_0.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_0.Name = "pnlTitItens_0"
        Me.pnlTitItens_0.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_0.TabIndex = 3
        '
        'lblFiltro_0
        '
        Me.lblFiltro_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFiltro_0.AutoSize = True
        Me.lblFiltro_0.BackColor = System.Drawing.Color.Transparent
        Me.lblFiltro_0.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lblFiltro_0.Location = New System.Drawing.Point(732, 0)
        Me.lblFiltro_0.Name = "lblFiltro_0"
        Me.lblFiltro_0.Size = New System.Drawing.Size(30, 11)
        Me.lblFiltro_0.TabIndex = 5
        Me.lblFiltro_0.Text = "Filtro"
        Me.lblFiltro_0.Visible = False
        '
        'BtnFiltro_0
        '
        Me.BtnFiltro_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFiltro_0.AutoSize = True
        Me.BtnFiltro_0.BackColor = System.Drawing.Color.Transparent
        Me.BtnFiltro_0.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnFiltro_0.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.BtnFiltro_0.Location = New System.Drawing.Point(763, 2)
        Me.BtnFiltro_0.Name = "BtnFiltro_0"
        Me.BtnFiltro_0.Size = New System.Drawing.Size(15, 14)
        Me.BtnFiltro_0.TabIndex = 4
        Me.BtnFiltro_0.UseVisualStyleBackColor = False
        Me.BtnFiltro_0.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(3, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 14)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Contatos"
        '
        'TabExt_2
        '
        Me.TabExt_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_2.Controls.Add(Me.lblProcesso)
        Me.TabExt_2.Controls.Add(Me.Label6)
        Me.TabExt_2.Controls.Add(Me.sprEvento)
        Me.TabExt_2.Controls.Add(Me.pnlTitItens_1)
        Me.TabExt_2.Controls.Add(Me.cmdEdtIt_1)
        Me.TabExt_2.Controls.Add(Me.cmdAddIt_1)
        Me.TabExt_2.Controls.Add(Me.cmdEdtProc)
        Me.TabExt_2.Controls.Add(Me.cmdListaProc)
        Me.TabExt_2.Controls.Add(Me.cmdDelIt_1)
        Me.TabExt_2.Controls.Add(Me.pnlProcesso)
        Me.TabExt_2.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_2.Name = "TabExt_2"
        Me.TabExt_2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_2.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_2.TabIndex = 1
        Me.TabExt_2.Text = "2 - Eventos"
        '
        'lblProcesso
        '
        Me.lblProcesso.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProcesso.Location = New System.Drawing.Point(120, 20)
        Me.lblProcesso.Name = "lblProcesso"
        Me.lblProcesso.Size = New System.Drawing.Size(407, 20)
        Me.lblProcesso.TabIndex = 95
        Me.lblProcesso.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(32, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 20)
        Me.Label6.TabIndex = 94
        Me.Label6.Text = "Processo"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sprEvento
        '
        Me.sprEvento.AllowUserToAddRows = False
        Me.sprEvento.AllowUserToDeleteRows = False
        Me.sprEvento.AllowUserToResizeRows = False
        Me.sprEvento.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.sprEvento.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.sprEvento.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sprEvento.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprEvento.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprEvento.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(114, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprEvento.DefaultCellStyle = DataGridViewCellStyle2
        Me.sprEvento.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprEvento.GridColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprEvento.Location = New System.Drawing.Point(2, 41)
        Me.sprEvento.MultiSelect = False
        Me.sprEvento.Name = "sprEvento"
        Me.sprEvento.ReadOnly = True
        Me.sprEvento.RowHeadersVisible = False
        Me.sprEvento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprEvento.Size = New System.Drawing.Size(720, 270)
        Me.sprEvento.TabIndex = 17
        Me.sprEvento.TabStop = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = ""
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewTextBoxColumn2.Width = 55
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Docto"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewTextBoxColumn3.Width = 70
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn4.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 75
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridViewTextBoxColumn5.HeaderText = "Contato"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 200
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn6.HeaderText = "Descrição"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 300
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = ""
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 200
        '
        'pnlTitItens_1
        '
        Me.pnlTitItens_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_1.Controls.Add(Me.lblFiltro_1)
        Me.pnlTitItens_1.Controls.Add(Me.BtnFiltro_1)
        Me.pnlTitItens_1.Controls.Add(Me.Label5)
        Me.pnlTitItens_1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_1.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_1.Name = "pnlTitItens_1"
        Me.pnlTitItens_1.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_1.TabIndex = 4
        '
        'lblFiltro_1
        '
        Me.lblFiltro_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFiltro_1.AutoSize = True
        Me.lblFiltro_1.BackColor = System.Drawing.Color.Transparent
        Me.lblFiltro_1.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lblFiltro_1.Location = New System.Drawing.Point(732, 0)
        Me.lblFiltro_1.Name = "lblFiltro_1"
        Me.lblFiltro_1.Size = New System.Drawing.Size(30, 11)
        Me.lblFiltro_1.TabIndex = 6
        Me.lblFiltro_1.Text = "Filtro"
        Me.lblFiltro_1.Visible = False
        '
        'BtnFiltro_1
        '
        Me.BtnFiltro_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFiltro_1.AutoSize = True
        Me.BtnFiltro_1.BackColor = System.Drawing.Color.Transparent
        Me.BtnFiltro_1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnFiltro_1.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.BtnFiltro_1.Location = New System.Drawing.Point(763, 2)
        Me.BtnFiltro_1.Name = "BtnFiltro_1"
        Me.BtnFiltro_1.Size = New System.Drawing.Size(15, 14)
        Me.BtnFiltro_1.TabIndex = 5
        Me.BtnFiltro_1.UseVisualStyleBackColor = False
        Me.BtnFiltro_1.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(3, 1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 14)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Eventos"
        '
        'cmdEdtIt_1
        '
        Me.cmdEdtIt_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdtIt_1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdEdtIt_1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdEdtIt_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEdtIt_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdEdtIt_1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEdtIt_1.Location = New System.Drawing.Point(732, 93)
        Me.cmdEdtIt_1.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdEdtIt_1.Name = "cmdEdtIt_1"
        Me.cmdEdtIt_1.Size = New System.Drawing.Size(53, 42)
        Me.cmdEdtIt_1.TabIndex = 14
        Me.cmdEdtIt_1.Text = "Altera"
        Me.cmdEdtIt_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEdtIt_1.UseVisualStyleBackColor = True
        '
        'cmdAddIt_1
        '
        Me.cmdAddIt_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddIt_1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddIt_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdAddIt_1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAddIt_1.Location = New System.Drawing.Point(732, 51)
        Me.cmdAddIt_1.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddIt_1.Name = "cmdAddIt_1"
        Me.cmdAddIt_1.Size = New System.Drawing.Size(52, 42)
        Me.cmdAddIt_1.TabIndex = 13
        Me.cmdAddIt_1.Text = "Adiciona"
        Me.cmdAddIt_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddIt_1.UseVisualStyleBackColor = True
        '
        'cmdEdtProc
        '
        Me.cmdEdtProc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdtProc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdEdtProc.Location = New System.Drawing.Point(548, 20)
        Me.cmdEdtProc.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdEdtProc.Name = "cmdEdtProc"
        Me.cmdEdtProc.Size = New System.Drawing.Size(vAltCtrl, 20)
        Me.cmdEdtProc.TabIndex = 97
        Me.cmdEdtProc.TabStop = False
        Me.cmdEdtProc.Tag = "40"
        Me.cmdEdtProc.UseVisualStyleBackColor = False
        '
        'cmdListaProc
        '
        Me.cmdListaProc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdListaProc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdListaProc.Location = New System.Drawing.Point(527, 20)
        Me.cmdListaProc.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdListaProc.Name = "cmdListaProc"
        Me.cmdListaProc.Size = New System.Drawing.Size(vAltCtrl, 20)
        Me.cmdListaProc.TabIndex = 96
        Me.cmdListaProc.TabStop = False
        Me.cmdListaProc.Tag = "40"
        Me.cmdListaProc.UseVisualStyleBackColor = False
        '
        'cmdDelIt_1
        '
        Me.cmdDelIt_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelIt_1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdDelIt_1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdDelIt_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDelIt_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdDelIt_1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdDelIt_1.Location = New System.Drawing.Point(732, 135)
        Me.cmdDelIt_1.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDelIt_1.Name = "cmdDelIt_1"
        Me.cmdDelIt_1.Size = New System.Drawing.Size(53, 42)
        Me.cmdDelIt_1.TabIndex = 15
        Me.cmdDelIt_1.Text = "Excluir"
        Me.cmdDelIt_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDelIt_1.UseVisualStyleBackColor = True
        '
        'pnlProcesso
        '
        Me.pnlProcesso.Controls.Add(Me.sprProcesso)
        Me.pnlProcesso.Location = New System.Drawing.Point(3, 46)
        Me.pnlProcesso.Name = "pnlProcesso"
        Me.pnlProcesso.Size = New System.Drawing.Size(547, 150)
        Me.pnlProcesso.TabIndex = 98
        Me.pnlProcesso.Visible = False
        '
        'sprProcesso
        '
        Me.sprProcesso.AllowUserToAddRows = False
        Me.sprProcesso.AllowUserToDeleteRows = False
        Me.sprProcesso.AllowUserToOrderColumns = True
        Me.sprProcesso.AllowUserToResizeColumns = False
        Me.sprProcesso.BackgroundColor = System.Drawing.SystemColors.Control
        Me.sprProcesso.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprProcesso.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9, Me.Column10, Me.Column11})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprProcesso.DefaultCellStyle = DataGridViewCellStyle6
        Me.sprProcesso.Location = New System.Drawing.Point(0, 0)
        Me.sprProcesso.MultiSelect = False
        Me.sprProcesso.Name = "sprProcesso"
        Me.sprProcesso.ReadOnly = True
        Me.sprProcesso.RowHeadersVisible = False
        Me.sprProcesso.RowTemplate.Height = 18
        Me.sprProcesso.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.sprProcesso.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprProcesso.Size = New System.Drawing.Size(545, 150)
        Me.sprProcesso.TabIndex = 0
        Me.sprProcesso.TabStop = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "Aber"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 110
        '
        'Column10
        '
        Me.Column10.HeaderText = "Fec"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 110
        '
        'Column11
        '
        Me.Column11.HeaderText = "Processo"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 300
        '
        'TabExt_3
        '
        Me.TabExt_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_3.Controls.Add(Me.pnlScrollOrca)
        Me.TabExt_3.Controls.Add(Me.cmdOrca)
        Me.TabExt_3.Controls.Add(Me.sprItensOrc)
        Me.TabExt_3.Controls.Add(Me.pnlTitItens_2)
        Me.TabExt_3.Controls.Add(Me.cmdAddIt_3)
        Me.TabExt_3.Controls.Add(Me.cmdAddIt_2)
        Me.TabExt_3.Controls.Add(Me.cmdContato)
        Me.TabExt_3.Controls.Add(Me.cmdDetCli)
        Me.TabExt_3.Controls.Add(Me.cmdEdtOrc)
        Me.TabExt_3.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_3.Name = "TabExt_3"
        Me.TabExt_3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_3.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_3.TabIndex = 2
        Me.TabExt_3.Text = "3 - Oportunidade & Orçamentos"
        '
        'pnlScrollOrca
        '
        Me.pnlScrollOrca.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlScrollOrca.BackColor = System.Drawing.SystemColors.Control
        Me.pnlScrollOrca.Controls.Add(Me.cmdCursorOrc_1)
        Me.pnlScrollOrca.Controls.Add(Me.cmdCursorOrc_3)
        Me.pnlScrollOrca.Controls.Add(Me.cmdCursorOrc_2)
        Me.pnlScrollOrca.Controls.Add(Me.cmdCursorOrc_5)
        Me.pnlScrollOrca.Controls.Add(Me.cmdCursorOrc_0)
        Me.pnlScrollOrca.Controls.Add(Me.cmdCursorOrc_4)
        Me.pnlScrollOrca.Location = New System.Drawing.Point(766, 20)
        Me.pnlScrollOrca.Name = "pnlScrollOrca"
        Me.pnlScrollOrca.Size = New System.Drawing.Size(18, 251)
        Me.pnlScrollOrca.TabIndex = 20
        '
        'cmdCursorOrc_1
        '
        Me.cmdCursorOrc_1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursorOrc_1.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursorOrc_1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursorOrc_1.Location = New System.Drawing.Point(0, 36)
        Me.cmdCursorOrc_1.Name = "cmdCursorOrc_1"
        Me.cmdCursorOrc_1.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursorOrc_1.TabIndex = 4
        Me.cmdCursorOrc_1.TabStop = False
        Me.cmdCursorOrc_1.Tag = "38"
        Me.cmdCursorOrc_1.UseVisualStyleBackColor = False
        '
        'cmdCursorOrc_3
        '
        Me.cmdCursorOrc_3.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursorOrc_3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursorOrc_3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursorOrc_3.Location = New System.Drawing.Point(0, 197)
        Me.cmdCursorOrc_3.Name = "cmdCursorOrc_3"
        Me.cmdCursorOrc_3.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursorOrc_3.TabIndex = 1
        Me.cmdCursorOrc_3.TabStop = False
        Me.cmdCursorOrc_3.Tag = "40"
        Me.cmdCursorOrc_3.UseVisualStyleBackColor = False
        '
        'cmdCursorOrc_2
        '
        Me.cmdCursorOrc_2.BackColor = System.Drawing.SystemColors.Control
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
