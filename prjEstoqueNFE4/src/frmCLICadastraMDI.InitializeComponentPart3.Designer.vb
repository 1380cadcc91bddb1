Partial Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Me.txtColHisDesc.CampoRet7 = Nothing
        Me.txtColHisDesc.CampoRet8 = Nothing
        Me.txtColHisDesc.CampoRet9 = Nothing
        Me.txtColHisDesc.ComboWidth = 0
        Me.txtColHisDesc.Connect = Nothing
        Me.txtColHisDesc.FlaDesprezaHifen = False
        Me.txtColHisDesc.FlaNoCursor = False
        Me.txtColHisDesc.FlaNoMatch = False
        Me.txtColHisDesc.FlaPesqAvancada = False
        Me.txtColHisDesc.Location = New System.Drawing.Point(657, 209)
        Me.txtColHisDesc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColHisDesc.MaxLeght = 32767
        Me.txtColHisDesc.Name = "txtColHisDesc"
        Me.txtColHisDesc.Size = New System.Drawing.Size(130, vAltCtrl)
        Me.txtColHisDesc.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtColHisDesc.TabIndex = 13
        '
        'txtColCodHis
        '
        Me.txtColCodHis.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtColCodHis.Location = New System.Drawing.Point(611, 209)
        Me.txtColCodHis.Name = "txtColCodHis"
        Me.txtColCodHis.Size = New System.Drawing.Size(45, 14)
        Me.txtColCodHis.TabIndex = 12
        '
        'lblHis
        '
        Me.lblHis.BackColor = System.Drawing.Color.Transparent
        Me.lblHis.Location = New System.Drawing.Point(540, 209)
        Me.lblHis.Name = "lblHis"
        Me.lblHis.Size = New System.Drawing.Size(66, vAltCtrl)
        Me.lblHis.TabIndex = 147
        Me.lblHis.Text = "C.Contabil"
        Me.lblHis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboFilial
        '
        Me.cboFilial.BackColor = System.Drawing.SystemColors.Window
        Me.cboFilial.CampoCodigo = "SeqReg"
        Me.cboFilial.CampoPesquisa = "Nome"
        Me.cboFilial.CampoRet1 = ""
        Me.cboFilial.CampoRet2 = Nothing
        Me.cboFilial.CampoRet3 = Nothing
        Me.cboFilial.CampoRet4 = Nothing
        Me.cboFilial.CampoRet5 = Nothing
        Me.cboFilial.CampoRet6 = Nothing
        Me.cboFilial.CampoRet7 = Nothing
        Me.cboFilial.CampoRet8 = Nothing
        Me.cboFilial.CampoRet9 = Nothing
        Me.cboFilial.ComboWidth = 0
        Me.cboFilial.Connect = Nothing
        Me.cboFilial.FlaDesprezaHifen = False
        Me.cboFilial.FlaNoCursor = False
        Me.cboFilial.FlaNoMatch = True
        Me.cboFilial.FlaPesqAvancada = False
        Me.cboFilial.Location = New System.Drawing.Point(361, 188)
        Me.cboFilial.Margin = New System.Windows.Forms.Padding(0)
        Me.cboFilial.MaxLeght = 32767
        Me.cboFilial.Name = "cboFilial"
        Me.cboFilial.Size = New System.Drawing.Size(176, vAltCtrl)
        Me.cboFilial.SQL = "SELECT * FROM SysContaContabil ORDER BY Nome"
        Me.cboFilial.TabIndex = 6
        '
        'lblGen_19
        '
        Me.lblGen_19.BackColor = System.Drawing.Color.Transparent
        Me.lblGen_19.Location = New System.Drawing.Point(293, 188)
        Me.lblGen_19.Name = "lblGen_19"
        Me.lblGen_19.Size = New System.Drawing.Size(63, vAltCtrl)
        Me.lblGen_19.TabIndex = 145
        Me.lblGen_19.Text = "Filial"
        Me.lblGen_19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVlrLimite
        '
        Me.txtVlrLimite.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrLimite.CausesValidation = False
        Me.txtVlrLimite.DecimalPlaces = 2
        Me.txtVlrLimite.Location = New System.Drawing.Point(657, 188)
        Me.txtVlrLimite.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtVlrLimite.Minimum = New Decimal(New Integer() {999999999, 0, 0, -2147483648})
        Me.txtVlrLimite.Name = "txtVlrLimite"
        Me.txtVlrLimite.Size = New System.Drawing.Size(130, 17)
        Me.txtVlrLimite.TabIndex = 7
        Me.txtVlrLimite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLimite
        '
        Me.lblLimite.BackColor = System.Drawing.Color.Transparent
        Me.lblLimite.Location = New System.Drawing.Point(543, 188)
        Me.lblLimite.Name = "lblLimite"
        Me.lblLimite.Size = New System.Drawing.Size(113, vAltCtrl)
        Me.lblLimite.TabIndex = 140
        Me.lblLimite.Text = "Limite de Venda"
        Me.lblLimite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVendedor_2
        '
        Me.lblVendedor_2.BackColor = System.Drawing.Color.Transparent
        Me.lblVendedor_2.Location = New System.Drawing.Point(540, 230)
        Me.lblVendedor_2.Name = "lblVendedor_2"
        Me.lblVendedor_2.Size = New System.Drawing.Size(66, vAltCtrl)
        Me.lblVendedor_2.TabIndex = 139
        Me.lblVendedor_2.Text = "Vendedor 3"
        Me.lblVendedor_2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomVend_2
        '
        Me.txtNomVend_2.BackColor = System.Drawing.SystemColors.Window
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
        Me.txtNomVend_2.Location = New System.Drawing.Point(657, 230)
        Me.txtNomVend_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomVend_2.MaxLeght = 32767
        Me.txtNomVend_2.Name = "txtNomVend_2"
        Me.txtNomVend_2.Size = New System.Drawing.Size(130, vAltCtrl)
        Me.txtNomVend_2.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtNomVend_2.TabIndex = 19
        '
        'lblAtv
        '
        Me.lblAtv.BackColor = System.Drawing.Color.Transparent
        Me.lblAtv.Location = New System.Drawing.Point(29, 209)
        Me.lblAtv.Name = "lblAtv"
        Me.lblAtv.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.lblAtv.TabIndex = 130
        Me.lblAtv.Text = "Atividade"
        Me.lblAtv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodVend_2
        '
        Me.txtCodVend_2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodVend_2.Location = New System.Drawing.Point(611, 230)
        Me.txtCodVend_2.Name = "txtCodVend_2"
        Me.txtCodVend_2.Size = New System.Drawing.Size(45, 14)
        Me.txtCodVend_2.TabIndex = 18
        '
        'txtContatoPes
        '
        Me.txtContatoPes.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.txtContatoPes.CampoCodigo = "SeqCon"
        Me.txtContatoPes.CampoPesquisa = "Nome"
        Me.txtContatoPes.CampoRet1 = Nothing
        Me.txtContatoPes.CampoRet2 = Nothing
        Me.txtContatoPes.CampoRet3 = Nothing
        Me.txtContatoPes.CampoRet4 = Nothing
        Me.txtContatoPes.CampoRet5 = Nothing
        Me.txtContatoPes.CampoRet6 = Nothing
        Me.txtContatoPes.CampoRet7 = Nothing
        Me.txtContatoPes.CampoRet8 = Nothing
        Me.txtContatoPes.CampoRet9 = Nothing
        Me.txtContatoPes.ComboWidth = 0
        Me.txtContatoPes.Connect = Nothing
        Me.txtContatoPes.FlaDesprezaHifen = False
        Me.txtContatoPes.FlaNoCursor = False
        Me.txtContatoPes.FlaNoMatch = True
        Me.txtContatoPes.FlaPesqAvancada = False
        Me.txtContatoPes.Location = New System.Drawing.Point(114, 188)
        Me.txtContatoPes.Margin = New System.Windows.Forms.Padding(0)
        Me.txtContatoPes.MaxLeght = 32767
        Me.txtContatoPes.Name = "txtContatoPes"
        Me.txtContatoPes.Size = New System.Drawing.Size(173, vAltCtrl)
        Me.txtContatoPes.SQL = "SELECT SeqCon, Nome FROM StContato "
        Me.txtContatoPes.TabIndex = 5
        '
        'lblVendedor_1
        '
        Me.lblVendedor_1.BackColor = System.Drawing.Color.Transparent
        Me.lblVendedor_1.Location = New System.Drawing.Point(290, 230)
        Me.lblVendedor_1.Name = "lblVendedor_1"
        Me.lblVendedor_1.Size = New System.Drawing.Size(66, vAltCtrl)
        Me.lblVendedor_1.TabIndex = 136
        Me.lblVendedor_1.Text = "Vendedor 2"
        Me.lblVendedor_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomVend_1
        '
        Me.txtNomVend_1.BackColor = System.Drawing.SystemColors.Window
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
        Me.txtNomVend_1.Location = New System.Drawing.Point(407, 230)
        Me.txtNomVend_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomVend_1.MaxLeght = 32767
        Me.txtNomVend_1.Name = "txtNomVend_1"
        Me.txtNomVend_1.Size = New System.Drawing.Size(130, vAltCtrl)
        Me.txtNomVend_1.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtNomVend_1.TabIndex = 17
        '
        'lblVendedor_0
        '
        Me.lblVendedor_0.BackColor = System.Drawing.Color.Transparent
        Me.lblVendedor_0.Location = New System.Drawing.Point(29, 230)
        Me.lblVendedor_0.Name = "lblVendedor_0"
        Me.lblVendedor_0.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.lblVendedor_0.TabIndex = 133
        Me.lblVendedor_0.Text = "Vendedor"
        Me.lblVendedor_0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodVend_1
        '
        Me.txtCodVend_1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodVend_1.Location = New System.Drawing.Point(361, 230)
        Me.txtCodVend_1.Name = "txtCodVend_1"
        Me.txtCodVend_1.Size = New System.Drawing.Size(45, 14)
        Me.txtCodVend_1.TabIndex = 16
        '
        'txtCodVend_0
        '
        Me.txtCodVend_0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodVend_0.Location = New System.Drawing.Point(114, 230)
        Me.txtCodVend_0.Name = "txtCodVend_0"
        Me.txtCodVend_0.Size = New System.Drawing.Size(45, 14)
        Me.txtCodVend_0.TabIndex = 14
        '
        'Tab_Endereco
        '
        Me.Tab_Endereco.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.Tab_Endereco.Controls.Add(Me.Tab_end_fat)
        Me.Tab_Endereco.Controls.Add(Me.Tab_end_ent)
        Me.Tab_Endereco.Controls.Add(Me.Tab_end_cob)
        Me.Tab_Endereco.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tab_Endereco.ImageList = Me.ImageList1
        Me.Tab_Endereco.Location = New System.Drawing.Point(2, 1)
        Me.Tab_Endereco.Margin = New System.Windows.Forms.Padding(0)
        Me.Tab_Endereco.Multiline = True
        Me.Tab_Endereco.Name = "Tab_Endereco"
        Me.Tab_Endereco.SelectedIndex = 0
        Me.Tab_Endereco.Size = New System.Drawing.Size(790, 162)
        Me.Tab_Endereco.TabIndex = 0
        Me.Tab_Endereco.TabStop = False
        '
        'Tab_end_fat
        '
        Me.Tab_end_fat.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Tab_end_fat.Controls.Add(Me.lblEMail)
        Me.Tab_end_fat.Controls.Add(Me.txtEMail)
        Me.Tab_end_fat.Controls.Add(Me.Label31)
        Me.Tab_end_fat.Controls.Add(Me.txtEndCEPFim)
        Me.Tab_end_fat.Controls.Add(Me.cmdDetObs)
        Me.Tab_end_fat.Controls.Add(Me.txtHomePage)
        Me.Tab_end_fat.Controls.Add(Me.txtObs)
        Me.Tab_end_fat.Controls.Add(Me.lblCepAte)
        Me.Tab_end_fat.Controls.Add(Me.Label30)
        Me.Tab_end_fat.Controls.Add(Me.lblRazSoc)
        Me.Tab_end_fat.Controls.Add(Me.txtNomCli)
        Me.Tab_end_fat.Controls.Add(Me.txtEndBai)
        Me.Tab_end_fat.Controls.Add(Me.lblBairro)
        Me.Tab_end_fat.Controls.Add(Me.pnlGenerico_8)
        Me.Tab_end_fat.Controls.Add(Me.Label1)
        Me.Tab_end_fat.Controls.Add(Me.txtEndNum)
        Me.Tab_end_fat.Controls.Add(Me.txtCodCli)
        Me.Tab_end_fat.Controls.Add(Me.txtCodReg)
        Me.Tab_end_fat.Controls.Add(Me.lblInscEst)
        Me.Tab_end_fat.Controls.Add(Me.txtRazSoc)
        Me.Tab_end_fat.Controls.Add(Me.txtEndUF)
        Me.Tab_end_fat.Controls.Add(Me.lblUF)
        Me.Tab_end_fat.Controls.Add(Me.txtEndCEP)
        Me.Tab_end_fat.Controls.Add(Me.txtNumTel)
        Me.Tab_end_fat.Controls.Add(Me.lblCep)
        Me.Tab_end_fat.Controls.Add(Me.lblTelefone)
        Me.Tab_end_fat.Controls.Add(Me.lblFax)
        Me.Tab_end_fat.Controls.Add(Me.lblCGCCPF)
        Me.Tab_end_fat.Controls.Add(Me.txtEndNom)
        Me.Tab_end_fat.Controls.Add(Me.txtCodCgcCpf)
        Me.Tab_end_fat.Controls.Add(Me.txtNumFax)
        Me.Tab_end_fat.Controls.Add(Me.txtEndLog)
        Me.Tab_end_fat.Controls.Add(Me.lblEndereco)
        Me.Tab_end_fat.Controls.Add(Me.lblCompl)
        Me.Tab_end_fat.Controls.Add(Me.txtEndCid)
        Me.Tab_end_fat.Controls.Add(Me.lblCidade)
        Me.Tab_end_fat.Controls.Add(Me.Label29)
        Me.Tab_end_fat.Controls.Add(Me.Label7)
        Me.Tab_end_fat.Controls.Add(Me.txtCodPai)
        Me.Tab_end_fat.Controls.Add(Me.txtEndPai)
        Me.Tab_end_fat.Controls.Add(Me.txtSuframa)
        Me.Tab_end_fat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tab_end_fat.ImageIndex = 0
        Me.Tab_end_fat.Location = New System.Drawing.Point(23, 4)
        Me.Tab_end_fat.Name = "Tab_end_fat"
        Me.Tab_end_fat.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_end_fat.Size = New System.Drawing.Size(763, 154)
        Me.Tab_end_fat.TabIndex = 0
        Me.Tab_end_fat.ToolTipText = "Endereço de Faturamento"
        '
        'lblEMail
        '
        Me.lblEMail.BackColor = System.Drawing.Color.Transparent
        Me.lblEMail.Location = New System.Drawing.Point(7, 129)
        Me.lblEMail.Name = "lblEMail"
        Me.lblEMail.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.lblEMail.TabIndex = 119
        Me.lblEMail.Text = "E-Mail"
        Me.lblEMail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEMail
        '
        Me.txtEMail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEMail.Location = New System.Drawing.Point(93, 130)
        Me.txtEMail.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEMail.MaxLength = gcAltLinha
        Me.txtEMail.Name = "txtEMail"
        Me.txtEMail.Size = New System.Drawing.Size(311, 13)
        Me.txtEMail.TabIndex = 19
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Location = New System.Drawing.Point(408, 88)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(43, 61)
        Me.Label31.TabIndex = 132
        Me.Label31.Text = "Obs"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCEPFim
        '
        Me.txtEndCEPFim.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndCEPFim.Location = New System.Drawing.Point(695, 67)
        Me.txtEndCEPFim.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEPFim.Mask = "00000-999"
        Me.txtEndCEPFim.Name = "txtEndCEPFim"
        Me.txtEndCEPFim.Size = New System.Drawing.Size(65, 13)
        Me.txtEndCEPFim.TabIndex = 15
        Me.txtEndCEPFim.Visible = False
        '
        'cmdDetObs
        '
        Me.cmdDetObs.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.cmdDetObs.FlatAppearance.BorderColor = System.Drawing.Color.Wheat
        Me.cmdDetObs.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control
        Me.cmdDetObs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDetObs.Location = New System.Drawing.Point(741, 128)
        Me.cmdDetObs.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDetObs.Name = "cmdDetObs"
        Me.cmdDetObs.Size = New System.Drawing.Size(20, 20)
        Me.cmdDetObs.TabIndex = 35
        Me.cmdDetObs.TabStop = False
        Me.cmdDetObs.UseVisualStyleBackColor = False
        '
        'txtHomePage
        '
        Me.txtHomePage.AccessibleName = "HomePage"
        Me.txtHomePage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHomePage.Location = New System.Drawing.Point(93, 109)
        Me.txtHomePage.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHomePage.MaxLength = gcAltLinha
        Me.txtHomePage.Name = "txtHomePage"
        Me.txtHomePage.Size = New System.Drawing.Size(311, 13)
        Me.txtHomePage.TabIndex = 18
        '
        'txtObs
        '
        Me.txtObs.AccessibleName = "Obs"
        Me.txtObs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtObs.Location = New System.Drawing.Point(454, 88)
        Me.txtObs.Margin = New System.Windows.Forms.Padding(0)
        Me.txtObs.Multiline = True
        Me.txtObs.Name = "txtObs"
        Me.txtObs.Size = New System.Drawing.Size(306, 59)
        Me.txtObs.TabIndex = 20
        '
        'lblCepAte
        '
        Me.lblCepAte.BackColor = System.Drawing.Color.Transparent
        Me.lblCepAte.Location = New System.Drawing.Point(656, 66)
        Me.lblCepAte.Name = "lblCepAte"
        Me.lblCepAte.Size = New System.Drawing.Size(35, 20)
        Me.lblCepAte.TabIndex = 130
        Me.lblCepAte.Text = "até"
        Me.lblCepAte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCepAte.Visible = False
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Location = New System.Drawing.Point(7, 108)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.Label30.TabIndex = 122
        Me.Label30.Text = " Web Site"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRazSoc
        '
        Me.lblRazSoc.BackColor = System.Drawing.Color.Transparent
        Me.lblRazSoc.Location = New System.Drawing.Point(7, 24)
        Me.lblRazSoc.Name = "lblRazSoc"
        Me.lblRazSoc.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.lblRazSoc.TabIndex = 89
        Me.lblRazSoc.Text = " Raz. Social"
        Me.lblRazSoc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomCli
        '
        Me.txtNomCli.AccessibleName = "NomCli"
        Me.txtNomCli.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNomCli.Location = New System.Drawing.Point(290, 4)
        Me.txtNomCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomCli.MaxLength = 30
        Me.txtNomCli.Name = "txtNomCli"
        Me.txtNomCli.Size = New System.Drawing.Size(268, 13)
        Me.txtNomCli.TabIndex = 1
        '
        'txtEndBai
        '
        Me.txtEndBai.AccessibleName = "EndBai"
        Me.txtEndBai.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndBai.CampoCodigo = "EXTENSO_BAI"
        Me.txtEndBai.CampoPesquisa = "EXTENSO_BAI"
        Me.txtEndBai.CampoRet1 = Nothing
        Me.txtEndBai.CampoRet2 = Nothing
        Me.txtEndBai.CampoRet3 = Nothing
        Me.txtEndBai.CampoRet4 = Nothing
        Me.txtEndBai.CampoRet5 = Nothing
        Me.txtEndBai.CampoRet6 = Nothing
        Me.txtEndBai.CampoRet7 = Nothing
        Me.txtEndBai.CampoRet8 = Nothing
        Me.txtEndBai.CampoRet9 = Nothing
        Me.txtEndBai.ComboWidth = 0
        Me.txtEndBai.Connect = Nothing
        Me.txtEndBai.FlaDesprezaHifen = False
        Me.txtEndBai.FlaNoCursor = False
        Me.txtEndBai.FlaNoMatch = True
        Me.txtEndBai.FlaPesqAvancada = False
        Me.txtEndBai.Location = New System.Drawing.Point(585, 46)
        Me.txtEndBai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndBai.MaxLeght = 35
        Me.txtEndBai.Name = "txtEndBai"
        Me.txtEndBai.Size = New System.Drawing.Size(175, 13)
        Me.txtEndBai.SQL = Nothing
        Me.txtEndBai.TabIndex = 10
        '
        'lblBairro
        '
        Me.lblBairro.BackColor = System.Drawing.Color.Transparent
        Me.lblBairro.Location = New System.Drawing.Point(540, 45)
        Me.lblBairro.Name = "lblBairro"
        Me.lblBairro.Size = New System.Drawing.Size(41, vAltCtrl)
        Me.lblBairro.TabIndex = 96
        Me.lblBairro.Text = "Bairro"
        Me.lblBairro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlGenerico_8
        '
        Me.pnlGenerico_8.BackColor = System.Drawing.Color.Transparent
        Me.pnlGenerico_8.Location = New System.Drawing.Point(7, 3)
        Me.pnlGenerico_8.Name = "pnlGenerico_8"
        Me.pnlGenerico_8.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.pnlGenerico_8.TabIndex = 100
        Me.pnlGenerico_8.Text = "Cliente"
        Me.pnlGenerico_8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(206, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, vAltCtrl)
        Me.Label1.TabIndex = 98
        Me.Label1.Text = "Nome Fantasia"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum
        '
        Me.txtEndNum.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndNum.Location = New System.Drawing.Point(455, 67)
        Me.txtEndNum.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNum.MaxLength = 30
        Me.txtEndNum.Name = "txtEndNum"
        Me.txtEndNum.Size = New System.Drawing.Size(81, 13)
        Me.txtEndNum.TabIndex = 13
        '
        'txtCodCli
        '
        Me.txtCodCli.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodCli.Location = New System.Drawing.Point(93, 4)
        Me.txtCodCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCli.Mask = "99\.999\.999/9999-99"
        Me.txtCodCli.Name = "txtCodCli"
        Me.txtCodCli.Size = New System.Drawing.Size(111, 13)
        Me.txtCodCli.TabIndex = 0
        '
        'txtCodReg
        '
        Me.txtCodReg.AccessibleName = "CodReg"
        Me.txtCodReg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodReg.Location = New System.Drawing.Point(448, 25)
        Me.txtCodReg.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodReg.MaxLength = 20
        Me.txtCodReg.Name = "txtCodReg"
        Me.txtCodReg.Size = New System.Drawing.Size(110, 13)
        Me.txtCodReg.TabIndex = 4
        '
        'lblInscEst
        '
        Me.lblInscEst.BackColor = System.Drawing.Color.Transparent
        Me.lblInscEst.Location = New System.Drawing.Point(383, 24)
        Me.lblInscEst.Name = "lblInscEst"
        Me.lblInscEst.Size = New System.Drawing.Size(62, 20)
        Me.lblInscEst.TabIndex = 91
        Me.lblInscEst.Text = "Inscr. Est."
        Me.lblInscEst.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc
        '
        Me.txtRazSoc.AccessibleName = "RazSoc"
        Me.txtRazSoc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtRazSoc.Location = New System.Drawing.Point(93, 25)
        Me.txtRazSoc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRazSoc.MaxLength = 60
        Me.txtRazSoc.Name = "txtRazSoc"
        Me.txtRazSoc.Size = New System.Drawing.Size(286, 13)
        Me.txtRazSoc.TabIndex = 3
        '
        'txtEndUF
        '
        Me.txtEndUF.AccessibleName = "EndUF"
        Me.txtEndUF.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndUF.CampoCodigo = "UF_LOCAL"
        Me.txtEndUF.CampoPesquisa = "UF_LOCAL"
        Me.txtEndUF.CampoRet1 = Nothing
        Me.txtEndUF.CampoRet2 = Nothing
        Me.txtEndUF.CampoRet3 = Nothing
        Me.txtEndUF.CampoRet4 = Nothing
        Me.txtEndUF.CampoRet5 = Nothing
        Me.txtEndUF.CampoRet6 = Nothing
        Me.txtEndUF.CampoRet7 = Nothing
        Me.txtEndUF.CampoRet8 = Nothing
        Me.txtEndUF.CampoRet9 = Nothing
        Me.txtEndUF.ComboWidth = 0
        Me.txtEndUF.Connect = Nothing
        Me.txtEndUF.FlaDesprezaHifen = False
        Me.txtEndUF.FlaNoCursor = False
        Me.txtEndUF.FlaNoMatch = True
        Me.txtEndUF.FlaPesqAvancada = False
        Me.txtEndUF.Location = New System.Drawing.Point(287, 46)
        Me.txtEndUF.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndUF.MaxLeght = 2
        Me.txtEndUF.Name = "txtEndUF"
        Me.txtEndUF.Size = New System.Drawing.Size(55, 13)
        Me.txtEndUF.SQL = Nothing
        Me.txtEndUF.TabIndex = 8
        '
        'lblUF
        '
        Me.lblUF.BackColor = System.Drawing.Color.Transparent
        Me.lblUF.Location = New System.Drawing.Point(244, 45)
        Me.lblUF.Name = "lblUF"
        Me.lblUF.Size = New System.Drawing.Size(44, vAltCtrl)
        Me.lblUF.TabIndex = 93
        Me.lblUF.Text = "Estado"
        Me.lblUF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCEP
        '
        Me.txtEndCEP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndCEP.Location = New System.Drawing.Point(585, 67)
        Me.txtEndCEP.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEP.Mask = "00000-999"
        Me.txtEndCEP.Name = "txtEndCEP"
        Me.txtEndCEP.Size = New System.Drawing.Size(68, 13)
        Me.txtEndCEP.TabIndex = 14
        '
        'txtNumTel
        '
        Me.txtNumTel.AccessibleName = "NumTel"
        Me.txtNumTel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumTel.Location = New System.Drawing.Point(93, 88)
        Me.txtNumTel.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumTel.MaxLength = 50
        Me.txtNumTel.Name = "txtNumTel"
        Me.txtNumTel.Size = New System.Drawing.Size(108, 13)
        Me.txtNumTel.TabIndex = 16
        '
        'lblCep
        '
        Me.lblCep.BackColor = System.Drawing.Color.Transparent
        Me.lblCep.Location = New System.Drawing.Point(540, 67)
        Me.lblCep.Name = "lblCep"
        Me.lblCep.Size = New System.Drawing.Size(41, 20)
        Me.lblCep.TabIndex = 106
        Me.lblCep.Text = "CEP"
        Me.lblCep.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTelefone
        '
        Me.lblTelefone.BackColor = System.Drawing.Color.Transparent
        Me.lblTelefone.Location = New System.Drawing.Point(7, 87)
        Me.lblTelefone.Name = "lblTelefone"
        Me.lblTelefone.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.lblTelefone.TabIndex = 108
        Me.lblTelefone.Text = "Telefone"
        Me.lblTelefone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFax
        '
        Me.lblFax.BackColor = System.Drawing.Color.Transparent
        Me.lblFax.Location = New System.Drawing.Point(206, 87)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(49, 20)
        Me.lblFax.TabIndex = 110
        Me.lblFax.Text = "Fax"
        Me.lblFax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCGCCPF
        '
        Me.lblCGCCPF.BackColor = System.Drawing.Color.Transparent
        Me.lblCGCCPF.Location = New System.Drawing.Point(562, 3)
        Me.lblCGCCPF.Name = "lblCGCCPF"
        Me.lblCGCCPF.Size = New System.Drawing.Size(70, 20)
        Me.lblCGCCPF.TabIndex = 84
        Me.lblCGCCPF.Text = "CNPJ / CPF"
        Me.lblCGCCPF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNom
        '
        Me.txtEndNom.AccessibleName = "EndNom"
        Me.txtEndNom.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndNom.CampoCodigo = "CEP8_LOG"
        Me.txtEndNom.CampoPesquisa = "NOME_LOG"
        Me.txtEndNom.CampoRet1 = Nothing
        Me.txtEndNom.CampoRet2 = Nothing
        Me.txtEndNom.CampoRet3 = Nothing
        Me.txtEndNom.CampoRet4 = Nothing
        Me.txtEndNom.CampoRet5 = Nothing
        Me.txtEndNom.CampoRet6 = Nothing
        Me.txtEndNom.CampoRet7 = Nothing
        Me.txtEndNom.CampoRet8 = Nothing
        Me.txtEndNom.CampoRet9 = Nothing
        Me.txtEndNom.ComboWidth = 0
        Me.txtEndNom.Connect = Nothing
        Me.txtEndNom.FlaDesprezaHifen = False
        Me.txtEndNom.FlaNoCursor = False
        Me.txtEndNom.FlaNoMatch = True
        Me.txtEndNom.FlaPesqAvancada = False
        Me.txtEndNom.Location = New System.Drawing.Point(140, 67)
        Me.txtEndNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNom.MaxLeght = 90
        Me.txtEndNom.Name = "txtEndNom"
        Me.txtEndNom.Size = New System.Drawing.Size(264, 13)
        Me.txtEndNom.SQL = Nothing
        Me.txtEndNom.TabIndex = 12
        '
        'txtCodCgcCpf
        '
        Me.txtCodCgcCpf.AccessibleName = "CodCgcCpf"
        Me.txtCodCgcCpf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodCgcCpf.Location = New System.Drawing.Point(642, 4)
        Me.txtCodCgcCpf.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCgcCpf.Mask = "99\.999\.999/9999-99"
        Me.txtCodCgcCpf.Name = "txtCodCgcCpf"
        Me.txtCodCgcCpf.Size = New System.Drawing.Size(118, 13)
        Me.txtCodCgcCpf.TabIndex = 2
        '
        'txtNumFax
        '
        Me.txtNumFax.AccessibleName = "NumFax"
        Me.txtNumFax.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumFax.Location = New System.Drawing.Point(261, 88)
        Me.txtNumFax.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumFax.MaxLength = 50
        Me.txtNumFax.Name = "txtNumFax"
        Me.txtNumFax.Size = New System.Drawing.Size(143, 13)
        Me.txtNumFax.TabIndex = 17
        '
        'txtEndLog
        '
        Me.txtEndLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndLog.Location = New System.Drawing.Point(93, 67)
        Me.txtEndLog.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndLog.MaxLength = 50
        Me.txtEndLog.Name = "txtEndLog"
        Me.txtEndLog.Size = New System.Drawing.Size(44, 13)
        Me.txtEndLog.TabIndex = 11
        '
        'lblEndereco
        '
        Me.lblEndereco.BackColor = System.Drawing.Color.Transparent
        Me.lblEndereco.Location = New System.Drawing.Point(7, 66)
        Me.lblEndereco.Name = "lblEndereco"
        Me.lblEndereco.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.lblEndereco.TabIndex = 101
        Me.lblEndereco.Text = "Endereço"
        Me.lblEndereco.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCompl
        '
        Me.lblCompl.BackColor = System.Drawing.Color.Transparent
        Me.lblCompl.Location = New System.Drawing.Point(408, 66)
        Me.lblCompl.Name = "lblCompl"
        Me.lblCompl.Size = New System.Drawing.Size(43, 20)
        Me.lblCompl.TabIndex = 104
        Me.lblCompl.Text = "N°/Cpl"
        Me.lblCompl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCid
        '
        Me.txtEndCid.AccessibleName = "EndCid"
        Me.txtEndCid.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndCid.CampoCodigo = "NOME_LOCAL"
        Me.txtEndCid.CampoPesquisa = "NOME_LOCAL"
        Me.txtEndCid.CampoRet1 = Nothing
        Me.txtEndCid.CampoRet2 = Nothing
        Me.txtEndCid.CampoRet3 = Nothing
        Me.txtEndCid.CampoRet4 = Nothing
        Me.txtEndCid.CampoRet5 = Nothing
        Me.txtEndCid.CampoRet6 = Nothing
        Me.txtEndCid.CampoRet7 = Nothing
        Me.txtEndCid.CampoRet8 = Nothing
        Me.txtEndCid.CampoRet9 = Nothing
        Me.txtEndCid.ComboWidth = 0
        Me.txtEndCid.Connect = Nothing
        Me.txtEndCid.FlaDesprezaHifen = False
        Me.txtEndCid.FlaNoCursor = False
        Me.txtEndCid.FlaNoMatch = True
        Me.txtEndCid.FlaPesqAvancada = False
        Me.txtEndCid.Location = New System.Drawing.Point(385, 46)
        Me.txtEndCid.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCid.MaxLeght = 35
        Me.txtEndCid.Name = "txtEndCid"
        Me.txtEndCid.Size = New System.Drawing.Size(151, 13)
        Me.txtEndCid.SQL = Nothing
        Me.txtEndCid.TabIndex = 9
        '
        'lblCidade
        '
        Me.lblCidade.BackColor = System.Drawing.Color.Transparent
        Me.lblCidade.Location = New System.Drawing.Point(338, 45)
        Me.lblCidade.Name = "lblCidade"
        Me.lblCidade.Size = New System.Drawing.Size(45, 20)
        Me.lblCidade.TabIndex = 95
        Me.lblCidade.Text = "Cidade"
        Me.lblCidade.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Location = New System.Drawing.Point(7, 45)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(84, vAltCtrl)
        Me.Label29.TabIndex = 129
        Me.Label29.Text = "País"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(562, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(70, 20)
        Me.Label7.TabIndex = 128
        Me.Label7.Text = "Suframa"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodPai
        '
        Me.txtCodPai.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodPai.Location = New System.Drawing.Point(93, 46)
        Me.txtCodPai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodPai.MaxLength = 10
        Me.txtCodPai.Name = "txtCodPai"
        Me.txtCodPai.Size = New System.Drawing.Size(38, 13)
        Me.txtCodPai.TabIndex = 6
        '
        'txtEndPai
        '
        Me.txtEndPai.AccessibleName = "EndPai"
        Me.txtEndPai.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndPai.CampoCodigo = "CodPais"
        Me.txtEndPai.CampoPesquisa = "NomPais"
        Me.txtEndPai.CampoRet1 = Nothing
        Me.txtEndPai.CampoRet2 = Nothing
        Me.txtEndPai.CampoRet3 = Nothing
        Me.txtEndPai.CampoRet4 = Nothing
        Me.txtEndPai.CampoRet5 = Nothing
        Me.txtEndPai.CampoRet6 = Nothing
        Me.txtEndPai.CampoRet7 = Nothing
        Me.txtEndPai.CampoRet8 = Nothing
        Me.txtEndPai.CampoRet9 = Nothing
        Me.txtEndPai.ComboWidth = 0
        Me.txtEndPai.Connect = Nothing
        Me.txtEndPai.FlaDesprezaHifen = False
        Me.txtEndPai.FlaNoCursor = False
        Me.txtEndPai.FlaNoMatch = True
        Me.txtEndPai.FlaPesqAvancada = False
        Me.txtEndPai.Location = New System.Drawing.Point(133, 46)
        Me.txtEndPai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndPai.MaxLeght = 32767
        Me.txtEndPai.Name = "txtEndPai"
        Me.txtEndPai.Size = New System.Drawing.Size(107, 13)
        Me.txtEndPai.SQL = "SELECT * FROM SysPais ORDER BY NomPais"
        Me.txtEndPai.TabIndex = 7
        '
        'txtSuframa
        '
        Me.txtSuframa.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSuframa.Location = New System.Drawing.Point(642, 25)
        Me.txtSuframa.Margin = New System.Windows.Forms.Padding(0)
        Me.txtSuframa.MaxLength = 50
        Me.txtSuframa.Name = "txtSuframa"
        Me.txtSuframa.Size = New System.Drawing.Size(118, 13)
        Me.txtSuframa.TabIndex = 5
        '
        'Tab_end_ent
        '
        Me.Tab_end_ent.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Tab_end_ent.Controls.Add(Me.txtCodCgcCpf_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEMail_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblRazSoc_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblCidade_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblBairro_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndNum_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblCGCCPF_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtCodReg_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblEMail_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblInscEst_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtRazSoc_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblUF_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndCEP_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtNumTel_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblCep_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblTelefone_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblCompl_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblFax_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtNumFax_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndLog_ent)
        Me.Tab_end_ent.Controls.Add(Me.lblEndereco_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndCid_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndBai_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndUF_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndNom_ent)
        Me.Tab_end_ent.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Tab_end_ent.ImageIndex = 1
        Me.Tab_end_ent.Location = New System.Drawing.Point(23, 4)
        Me.Tab_end_ent.Name = "Tab_end_ent"
        Me.Tab_end_ent.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_end_ent.Size = New System.Drawing.Size(763, 154)
        Me.Tab_end_ent.TabIndex = 1
        Me.Tab_end_ent.ToolTipText = "Endereço de entrega"
        '
        'txtCodCgcCpf_ent
        '
        Me.txtCodCgcCpf_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodCgcCpf_ent.Location = New System.Drawing.Point(642, 4)
        Me.txtCodCgcCpf_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCgcCpf_ent.Mask = "99\.999\.999/9999-99"
        Me.txtCodCgcCpf_ent.Name = "txtCodCgcCpf_ent"
        Me.txtCodCgcCpf_ent.Size = New System.Drawing.Size(118, 13)
        Me.txtCodCgcCpf_ent.TabIndex = 1
        '
        'txtEMail_ent
        '
        Me.txtEMail_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEMail_ent.Location = New System.Drawing.Point(93, 130)
        Me.txtEMail_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEMail_ent.MaxLength = 50
        Me.txtEMail_ent.Name = "txtEMail_ent"
        Me.txtEMail_ent.Size = New System.Drawing.Size(458, 13)
        Me.txtEMail_ent.TabIndex = 13
        '
        'lblRazSoc_ent
        '
        Me.lblRazSoc_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblRazSoc_ent.Location = New System.Drawing.Point(7, 24)
        Me.lblRazSoc_ent.Name = "lblRazSoc_ent"
        Me.lblRazSoc_ent.Size = New System.Drawing.Size(84, 20)
        Me.lblRazSoc_ent.TabIndex = 134
        Me.lblRazSoc_ent.Text = " Raz. Social"
        Me.lblRazSoc_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCidade_ent
        '
        Me.lblCidade_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblCidade_ent.Location = New System.Drawing.Point(153, 44)
        Me.lblCidade_ent.Name = "lblCidade_ent"
        Me.lblCidade_ent.Size = New System.Drawing.Size(41, 20)
        Me.lblCidade_ent.TabIndex = 137
        Me.lblCidade_ent.Text = "Cidade"
        Me.lblCidade_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBairro_ent
        '
        Me.lblBairro_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblBairro_ent.Location = New System.Drawing.Point(360, 44)
        Me.lblBairro_ent.Name = "lblBairro_ent"
        Me.lblBairro_ent.Size = New System.Drawing.Size(41, 20)
        Me.lblBairro_ent.TabIndex = 138
        Me.lblBairro_ent.Text = "Bairro"
        Me.lblBairro_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum_ent
        '
        Me.txtEndNum_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndNum_ent.Location = New System.Drawing.Point(455, 67)
        Me.txtEndNum_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNum_ent.MaxLength = 30
        Me.txtEndNum_ent.Name = "txtEndNum_ent"
        Me.txtEndNum_ent.Size = New System.Drawing.Size(95, 13)
        Me.txtEndNum_ent.TabIndex = 9
        '
        'lblCGCCPF_ent
        '
        Me.lblCGCCPF_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblCGCCPF_ent.Location = New System.Drawing.Point(562, 3)
        Me.lblCGCCPF_ent.Name = "lblCGCCPF_ent"
        Me.lblCGCCPF_ent.Size = New System.Drawing.Size(70, 20)
        Me.lblCGCCPF_ent.TabIndex = 133
        Me.lblCGCCPF_ent.Text = "CNPJ / CPF"
        Me.lblCGCCPF_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodReg_ent
        '
        Me.txtCodReg_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodReg_ent.Location = New System.Drawing.Point(642, 25)
        Me.txtCodReg_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodReg_ent.MaxLength = 20
        Me.txtCodReg_ent.Name = "txtCodReg_ent"
        Me.txtCodReg_ent.Size = New System.Drawing.Size(118, 13)
        Me.txtCodReg_ent.TabIndex = 3
        '
        'lblEMail_ent
        '
        Me.lblEMail_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblEMail_ent.Location = New System.Drawing.Point(7, 129)
        Me.lblEMail_ent.Name = "lblEMail_ent"
        Me.lblEMail_ent.Size = New System.Drawing.Size(84, 20)
        Me.lblEMail_ent.TabIndex = 144
        Me.lblEMail_ent.Text = "E-Mail"
        Me.lblEMail_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInscEst_ent
        '
        Me.lblInscEst_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblInscEst_ent.Location = New System.Drawing.Point(562, 25)
        Me.lblInscEst_ent.Name = "lblInscEst_ent"
        Me.lblInscEst_ent.Size = New System.Drawing.Size(70, 20)
        Me.lblInscEst_ent.TabIndex = 135
        Me.lblInscEst_ent.Text = "Inscr. Est."
        Me.lblInscEst_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc_ent
        '
        Me.txtRazSoc_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtRazSoc_ent.Location = New System.Drawing.Point(93, 25)
        Me.txtRazSoc_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRazSoc_ent.MaxLength = 60
        Me.txtRazSoc_ent.Name = "txtRazSoc_ent"
        Me.txtRazSoc_ent.Size = New System.Drawing.Size(456, 13)
        Me.txtRazSoc_ent.TabIndex = 2
        '
        'lblUF_ent
        '
        Me.lblUF_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblUF_ent.Location = New System.Drawing.Point(47, 44)
        Me.lblUF_ent.Name = "lblUF_ent"
        Me.lblUF_ent.Size = New System.Drawing.Size(44, 20)
        Me.lblUF_ent.TabIndex = 136
        Me.lblUF_ent.Text = "Estado"
        Me.lblUF_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCEP_ent
        '
        Me.txtEndCEP_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndCEP_ent.Location = New System.Drawing.Point(601, 67)
        Me.txtEndCEP_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEP_ent.Mask = "00000-999"
        Me.txtEndCEP_ent.Name = "txtEndCEP_ent"
        Me.txtEndCEP_ent.Size = New System.Drawing.Size(68, 13)
        Me.txtEndCEP_ent.TabIndex = 10
        '
        'txtNumTel_ent
        '
        Me.txtNumTel_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumTel_ent.Location = New System.Drawing.Point(94, 88)
        Me.txtNumTel_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumTel_ent.MaxLength = 50
        Me.txtNumTel_ent.Name = "txtNumTel_ent"
        Me.txtNumTel_ent.Size = New System.Drawing.Size(108, 13)
        Me.txtNumTel_ent.TabIndex = 11
        '
        'lblCep_ent
        '
        Me.lblCep_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblCep_ent.Location = New System.Drawing.Point(557, 66)
        Me.lblCep_ent.Name = "lblCep_ent"
        Me.lblCep_ent.Size = New System.Drawing.Size(41, 20)
        Me.lblCep_ent.TabIndex = 141
        Me.lblCep_ent.Text = "CEP"
        Me.lblCep_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTelefone_ent
        '
        Me.lblTelefone_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblTelefone_ent.Location = New System.Drawing.Point(7, 87)
        Me.lblTelefone_ent.Name = "lblTelefone_ent"
        Me.lblTelefone_ent.Size = New System.Drawing.Size(84, 20)
        Me.lblTelefone_ent.TabIndex = 142
        Me.lblTelefone_ent.Text = "Telefone"
        Me.lblTelefone_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCompl_ent
        '
        Me.lblCompl_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblCompl_ent.Location = New System.Drawing.Point(408, 66)
        Me.lblCompl_ent.Name = "lblCompl_ent"
        Me.lblCompl_ent.Size = New System.Drawing.Size(43, 20)
        Me.lblCompl_ent.TabIndex = 140
        Me.lblCompl_ent.Text = "N°/Cpl"
        Me.lblCompl_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFax_ent
        '
        Me.lblFax_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblFax_ent.Location = New System.Drawing.Point(206, 87)
        Me.lblFax_ent.Name = "lblFax_ent"
        Me.lblFax_ent.Size = New System.Drawing.Size(49, 20)
        Me.lblFax_ent.TabIndex = 143
        Me.lblFax_ent.Text = "Fax"
        Me.lblFax_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumFax_ent
        '
        Me.txtNumFax_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumFax_ent.Location = New System.Drawing.Point(261, 88)
        Me.txtNumFax_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumFax_ent.MaxLength = 50
        Me.txtNumFax_ent.Name = "txtNumFax_ent"
        Me.txtNumFax_ent.Size = New System.Drawing.Size(143, 13)
        Me.txtNumFax_ent.TabIndex = 12
        '
        'txtEndLog_ent
        '
        Me.txtEndLog_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndLog_ent.Location = New System.Drawing.Point(93, 66)
        Me.txtEndLog_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndLog_ent.MaxLength = 10
        Me.txtEndLog_ent.Name = "txtEndLog_ent"
        Me.txtEndLog_ent.Size = New System.Drawing.Size(44, 13)
        Me.txtEndLog_ent.TabIndex = 7
        '
        'lblEndereco_ent
        '
        Me.lblEndereco_ent.BackColor = System.Drawing.Color.Transparent
        Me.lblEndereco_ent.Location = New System.Drawing.Point(7, 66)
        Me.lblEndereco_ent.Name = "lblEndereco_ent"
        Me.lblEndereco_ent.Size = New System.Drawing.Size(84, 20)
        Me.lblEndereco_ent.TabIndex = 139
        Me.lblEndereco_ent.Text = "Endereço"
        Me.lblEndereco_ent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCid_ent
        '
        Me.txtEndCid_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndCid_ent.CampoCodigo = "NOME_LOCAL"
        Me.txtEndCid_ent.CampoPesquisa = "NOME_LOCAL"
        Me.txtEndCid_ent.CampoRet1 = Nothing
        Me.txtEndCid_ent.CampoRet2 = Nothing
        Me.txtEndCid_ent.CampoRet3 = Nothing
        Me.txtEndCid_ent.CampoRet4 = Nothing
        Me.txtEndCid_ent.CampoRet5 = Nothing
        Me.txtEndCid_ent.CampoRet6 = Nothing
        Me.txtEndCid_ent.CampoRet7 = Nothing
        Me.txtEndCid_ent.CampoRet8 = Nothing
        Me.txtEndCid_ent.CampoRet9 = Nothing
        Me.txtEndCid_ent.ComboWidth = 0
        Me.txtEndCid_ent.Connect = Nothing
        Me.txtEndCid_ent.FlaDesprezaHifen = False
        Me.txtEndCid_ent.FlaNoCursor = False
        Me.txtEndCid_ent.FlaNoMatch = True
        Me.txtEndCid_ent.FlaPesqAvancada = False
        Me.txtEndCid_ent.Location = New System.Drawing.Point(199, 46)
        Me.txtEndCid_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCid_ent.MaxLeght = 32767
        Me.txtEndCid_ent.Name = "txtEndCid_ent"
        Me.txtEndCid_ent.Size = New System.Drawing.Size(156, 13)
        Me.txtEndCid_ent.SQL = Nothing
        Me.txtEndCid_ent.TabIndex = 5
        '
        'txtEndBai_ent
        '
        Me.txtEndBai_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndBai_ent.CampoCodigo = "EXTENSO_BAI"
        Me.txtEndBai_ent.CampoPesquisa = "EXTENSO_BAI"
        Me.txtEndBai_ent.CampoRet1 = Nothing
        Me.txtEndBai_ent.CampoRet2 = Nothing
        Me.txtEndBai_ent.CampoRet3 = Nothing
        Me.txtEndBai_ent.CampoRet4 = Nothing
        Me.txtEndBai_ent.CampoRet5 = Nothing
        Me.txtEndBai_ent.CampoRet6 = Nothing
        Me.txtEndBai_ent.CampoRet7 = Nothing
        Me.txtEndBai_ent.CampoRet8 = Nothing
        Me.txtEndBai_ent.CampoRet9 = Nothing
        Me.txtEndBai_ent.ComboWidth = 0
        Me.txtEndBai_ent.Connect = Nothing
        Me.txtEndBai_ent.FlaDesprezaHifen = False
        Me.txtEndBai_ent.FlaNoCursor = False
        Me.txtEndBai_ent.FlaNoMatch = True
        Me.txtEndBai_ent.FlaPesqAvancada = False
        Me.txtEndBai_ent.Location = New System.Drawing.Point(406, 46)
        Me.txtEndBai_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndBai_ent.MaxLeght = 32767
        Me.txtEndBai_ent.Name = "txtEndBai_ent"
        Me.txtEndBai_ent.Size = New System.Drawing.Size(143, 13)
        Me.txtEndBai_ent.SQL = Nothing
        Me.txtEndBai_ent.TabIndex = 6
        '
        'txtEndUF_ent
        '
        Me.txtEndUF_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndUF_ent.CampoCodigo = "UF_LOCAL"
        Me.txtEndUF_ent.CampoPesquisa = "UF_LOCAL"
        Me.txtEndUF_ent.CampoRet1 = Nothing
        Me.txtEndUF_ent.CampoRet2 = Nothing
        Me.txtEndUF_ent.CampoRet3 = Nothing
        Me.txtEndUF_ent.CampoRet4 = Nothing
        Me.txtEndUF_ent.CampoRet5 = Nothing
        Me.txtEndUF_ent.CampoRet6 = Nothing
        Me.txtEndUF_ent.CampoRet7 = Nothing
        Me.txtEndUF_ent.CampoRet8 = Nothing
        Me.txtEndUF_ent.CampoRet9 = Nothing
        Me.txtEndUF_ent.ComboWidth = 0
        Me.txtEndUF_ent.Connect = Nothing
        Me.txtEndUF_ent.FlaDesprezaHifen = False
        Me.txtEndUF_ent.FlaNoCursor = False
        Me.txtEndUF_ent.FlaNoMatch = True
        Me.txtEndUF_ent.FlaPesqAvancada = False
        Me.txtEndUF_ent.Location = New System.Drawing.Point(93, 46)
        Me.txtEndUF_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndUF_ent.MaxLeght = 32767
        Me.txtEndUF_ent.Name = "txtEndUF_ent"
        Me.txtEndUF_ent.Size = New System.Drawing.Size(55, 13)
        Me.txtEndUF_ent.SQL = Nothing
        Me.txtEndUF_ent.TabIndex = 4
        '
        'txtEndNom_ent
        '
        Me.txtEndNom_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndNom_ent.CampoCodigo = "CEP8_LOG"
        Me.txtEndNom_ent.CampoPesquisa = "NOME_LOG"
        Me.txtEndNom_ent.CampoRet1 = Nothing
        Me.txtEndNom_ent.CampoRet2 = Nothing
        Me.txtEndNom_ent.CampoRet3 = Nothing
        Me.txtEndNom_ent.CampoRet4 = Nothing
        Me.txtEndNom_ent.CampoRet5 = Nothing
        Me.txtEndNom_ent.CampoRet6 = Nothing
        Me.txtEndNom_ent.CampoRet7 = Nothing
        Me.txtEndNom_ent.CampoRet8 = Nothing
        Me.txtEndNom_ent.CampoRet9 = Nothing
        Me.txtEndNom_ent.ComboWidth = 0
        Me.txtEndNom_ent.Connect = Nothing
        Me.txtEndNom_ent.FlaDesprezaHifen = False
        Me.txtEndNom_ent.FlaNoCursor = False
        Me.txtEndNom_ent.FlaNoMatch = True
        Me.txtEndNom_ent.FlaPesqAvancada = False
        Me.txtEndNom_ent.Location = New System.Drawing.Point(140, 67)
        Me.txtEndNom_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNom_ent.MaxLeght = 32767
        Me.txtEndNom_ent.Name = "txtEndNom_ent"
        Me.txtEndNom_ent.Size = New System.Drawing.Size(264, 13)
        Me.txtEndNom_ent.SQL = Nothing
        Me.txtEndNom_ent.TabIndex = 8
        '
        'Tab_end_cob
        '
        Me.Tab_end_cob.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Tab_end_cob.Controls.Add(Me.txtCodCgcCpf_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEMail_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblRazSoc_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblCidade_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblBairro_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndNum_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblCGCCPF_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtCodReg_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblEMail_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblInscEst_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtRazSoc_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblUF_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndCEP_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtNumTel_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblCep_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblTelefone_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblCompl_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblFax_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtNumFax_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndLog_cob)
        Me.Tab_end_cob.Controls.Add(Me.lblEndereco_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndCid_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndBai_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndUF_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndNom_cob)
        Me.Tab_end_cob.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Tab_end_cob.ImageIndex = 2
        Me.Tab_end_cob.Location = New System.Drawing.Point(23, 4)
        Me.Tab_end_cob.Name = "Tab_end_cob"
        Me.Tab_end_cob.Size = New System.Drawing.Size(763, 154)
        Me.Tab_end_cob.TabIndex = 2
        Me.Tab_end_cob.ToolTipText = "Endereço de Cobrança"
        '
        'txtCodCgcCpf_cob
        '
        Me.txtCodCgcCpf_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodCgcCpf_cob.Location = New System.Drawing.Point(642, 4)
        Me.txtCodCgcCpf_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCgcCpf_cob.Mask = "99\.999\.999/9999-99"
        Me.txtCodCgcCpf_cob.Name = "txtCodCgcCpf_cob"
    End Sub
End Class
