Partial Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMatCadNotaVenda))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.txtEndNum_cob.TabIndex = 58
        Me.ToolTip1.SetToolTip(Me.txtEndNum_cob, "Digite o Número do endereço do Cliente e ")
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(471, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(84, 20)
        Me.Label20.TabIndex = 158
        Me.Label20.Text = "CNPJ / CPF"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtCodReg_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodReg_cob.Location = New System.Drawing.Point(547, 4)
        Me.txtCodReg_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodReg_cob.MaxLength = 20
        Me.txtCodReg_cob.Name = "txtCodReg_cob"
        Me.txtCodReg_cob.Size = New System.Drawing.Size(128, mColVlrICMS)
        Me.txtCodReg_cob.TabIndex = 52
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Location = New System.Drawing.Point(6, 108)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(84, 22)
        Me.Label21.TabIndex = 169
        Me.Label21.Text = "E-Mail"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Location = New System.Drawing.Point(472, 3)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 20)
        Me.Label22.TabIndex = 160
        Me.Label22.Text = "Inscr. Est."
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtRazSoc_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtRazSoc_cob.Location = New System.Drawing.Point(91, 4)
        Me.txtRazSoc_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRazSoc_cob.MaxLength = 60
        Me.txtRazSoc_cob.Name = "txtRazSoc_cob"
        Me.txtRazSoc_cob.Size = New System.Drawing.Size(380, mColVlrICMS)
        Me.txtRazSoc_cob.TabIndex = 51
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(6, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(84, mColPDN)
        Me.Label23.TabIndex = 161
        Me.Label23.Text = "Estado"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtEndCEP_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndCEP_cob.Location = New System.Drawing.Point(605, 46)
        Me.txtEndCEP_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEP_cob.Mask = "00000-999"
        Me.txtEndCEP_cob.Name = "txtEndCEP_cob"
        Me.txtEndCEP_cob.Size = New System.Drawing.Size(70, mColVlrICMS)
        Me.txtEndCEP_cob.TabIndex = 59
        Me.txtNumTel_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumTel_cob.Location = New System.Drawing.Point(91, 67)
        Me.txtNumTel_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumTel_cob.MaxLength = 50
        Me.txtNumTel_cob.Name = "txtNumTel_cob"
        Me.txtNumTel_cob.Size = New System.Drawing.Size(110, mColVlrICMS)
        Me.txtNumTel_cob.TabIndex = 60
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(555, 45)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(49, 20)
        Me.Label24.TabIndex = 166
        Me.Label24.Text = "CEP"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Location = New System.Drawing.Point(6, 66)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(84, mColPDN)
        Me.Label25.TabIndex = 167
        Me.Label25.Text = "Telefone"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(431, 45)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(39, 20)
        Me.Label26.TabIndex = 165
        Me.Label26.Text = "N°"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Location = New System.Drawing.Point(202, 66)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(82, 20)
        Me.Label27.TabIndex = 168
        Me.Label27.Text = "Fax"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.txtNumFax_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumFax_cob.Location = New System.Drawing.Point(285, 67)
        Me.txtNumFax_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumFax_cob.MaxLength = 50
        Me.txtNumFax_cob.Name = "txtNumFax_cob"
        Me.txtNumFax_cob.Size = New System.Drawing.Size(185, mColVlrICMS)
        Me.txtNumFax_cob.TabIndex = 61
        Me.txtEndLog_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEndLog_cob.Location = New System.Drawing.Point(91, 46)
        Me.txtEndLog_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndLog_cob.MaxLength = mColICM
        Me.txtEndLog_cob.Name = "txtEndLog_cob"
        Me.txtEndLog_cob.Size = New System.Drawing.Size(44, mColVlrICMS)
        Me.txtEndLog_cob.TabIndex = 56
        Me.ToolTip1.SetToolTip(Me.txtEndLog_cob, "Digite o logradouro do endereço do Cliente")
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Location = New System.Drawing.Point(6, 45)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(84, mColPDN)
        Me.Label28.TabIndex = 164
        Me.Label28.Text = "Endereço"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCid_cob
        '
        Me.txtEndCid_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndCid_cob.CampoCodigo = "NOME_LOCAL"
        Me.txtEndCid_cob.CampoPesquisa = "NOME_LOCAL"
        Me.txtEndCid_cob.CampoRet1 = Nothing
        Me.txtEndCid_cob.CampoRet2 = Nothing
        Me.txtEndCid_cob.CampoRet3 = Nothing
        Me.txtEndCid_cob.CampoRet4 = Nothing
        Me.txtEndCid_cob.CampoRet5 = Nothing
        Me.txtEndCid_cob.CampoRet6 = Nothing
        Me.txtEndCid_cob.CampoRet7 = Nothing
        Me.txtEndCid_cob.CampoRet8 = Nothing
        Me.txtEndCid_cob.CampoRet9 = Nothing
        Me.txtEndCid_cob.ComboWidth = 0
        Me.txtEndCid_cob.Connect = Nothing
        Me.txtEndCid_cob.FlaDesprezaHifen = False
        Me.txtEndCid_cob.FlaNoCursor = False
        Me.txtEndCid_cob.FlaNoMatch = True
        Me.txtEndCid_cob.FlaPesqAvancada = False
        Me.txtEndCid_cob.Location = New System.Drawing.Point(213, 25)
        Me.txtEndCid_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCid_cob.MaxLeght = 32767
        Me.txtEndCid_cob.Name = "txtEndCid_cob"
        Me.txtEndCid_cob.Size = New System.Drawing.Size(218, 20)
        Me.txtEndCid_cob.SQL = Nothing
        Me.txtEndCid_cob.TabIndex = 54
        '
        'txtEndBai_cob
        '
        Me.txtEndBai_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndBai_cob.CampoCodigo = "EXTENSO_BAI"
        Me.txtEndBai_cob.CampoPesquisa = "EXTENSO_BAI"
        Me.txtEndBai_cob.CampoRet1 = Nothing
        Me.txtEndBai_cob.CampoRet2 = Nothing
        Me.txtEndBai_cob.CampoRet3 = Nothing
        Me.txtEndBai_cob.CampoRet4 = Nothing
        Me.txtEndBai_cob.CampoRet5 = Nothing
        Me.txtEndBai_cob.CampoRet6 = Nothing
        Me.txtEndBai_cob.CampoRet7 = Nothing
        Me.txtEndBai_cob.CampoRet8 = Nothing
        Me.txtEndBai_cob.CampoRet9 = Nothing
        Me.txtEndBai_cob.ComboWidth = 0
        Me.txtEndBai_cob.Connect = Nothing
        Me.txtEndBai_cob.FlaDesprezaHifen = False
        Me.txtEndBai_cob.FlaNoCursor = False
        Me.txtEndBai_cob.FlaNoMatch = True
        Me.txtEndBai_cob.FlaPesqAvancada = False
        Me.txtEndBai_cob.Location = New System.Drawing.Point(471, 25)
        Me.txtEndBai_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndBai_cob.MaxLeght = 32767
        Me.txtEndBai_cob.Name = "txtEndBai_cob"
        Me.txtEndBai_cob.Size = New System.Drawing.Size(204, mColBasST)
        Me.txtEndBai_cob.SQL = Nothing
        Me.txtEndBai_cob.TabIndex = 55
        '
        'txtEndUF_cob
        '
        Me.txtEndUF_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndUF_cob.CampoCodigo = "UF_LOCAL"
        Me.txtEndUF_cob.CampoPesquisa = "UF_LOCAL"
        Me.txtEndUF_cob.CampoRet1 = Nothing
        Me.txtEndUF_cob.CampoRet2 = Nothing
        Me.txtEndUF_cob.CampoRet3 = Nothing
        Me.txtEndUF_cob.CampoRet4 = Nothing
        Me.txtEndUF_cob.CampoRet5 = Nothing
        Me.txtEndUF_cob.CampoRet6 = Nothing
        Me.txtEndUF_cob.CampoRet7 = Nothing
        Me.txtEndUF_cob.CampoRet8 = Nothing
        Me.txtEndUF_cob.CampoRet9 = Nothing
        Me.txtEndUF_cob.ComboWidth = 0
        Me.txtEndUF_cob.Connect = Nothing
        Me.txtEndUF_cob.FlaDesprezaHifen = False
        Me.txtEndUF_cob.FlaNoCursor = False
        Me.txtEndUF_cob.FlaNoMatch = True
        Me.txtEndUF_cob.FlaPesqAvancada = False
        Me.txtEndUF_cob.Location = New System.Drawing.Point(91, 25)
        Me.txtEndUF_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndUF_cob.MaxLeght = 32767
        Me.txtEndUF_cob.Name = "txtEndUF_cob"
        Me.txtEndUF_cob.Size = New System.Drawing.Size(44, 20)
        Me.txtEndUF_cob.SQL = Nothing
        Me.txtEndUF_cob.TabIndex = 53
        '
        'txtEndNom_cob
        '
        Me.txtEndNom_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndNom_cob.CampoCodigo = "CEP8_LOG"
        Me.txtEndNom_cob.CampoPesquisa = "NOME_LOG"
        Me.txtEndNom_cob.CampoRet1 = Nothing
        Me.txtEndNom_cob.CampoRet2 = Nothing
        Me.txtEndNom_cob.CampoRet3 = Nothing
        Me.txtEndNom_cob.CampoRet4 = Nothing
        Me.txtEndNom_cob.CampoRet5 = Nothing
        Me.txtEndNom_cob.CampoRet6 = Nothing
        Me.txtEndNom_cob.CampoRet7 = Nothing
        Me.txtEndNom_cob.CampoRet8 = Nothing
        Me.txtEndNom_cob.CampoRet9 = Nothing
        Me.txtEndNom_cob.ComboWidth = 0
        Me.txtEndNom_cob.Connect = Nothing
        Me.txtEndNom_cob.FlaDesprezaHifen = False
        Me.txtEndNom_cob.FlaNoCursor = False
        Me.txtEndNom_cob.FlaNoMatch = True
        Me.txtEndNom_cob.FlaPesqAvancada = False
        Me.txtEndNom_cob.Location = New System.Drawing.Point(136, 46)
        Me.txtEndNom_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNom_cob.MaxLeght = 32767
        Me.txtEndNom_cob.Name = "txtEndNom_cob"
        Me.txtEndNom_cob.Size = New System.Drawing.Size(294, 20)
        Me.txtEndNom_cob.SQL = Nothing
        Me.txtEndNom_cob.TabIndex = 57
        '
        'Tab_end_out
        '
        Me.Tab_end_out.Controls.Add(Me.txtNomFan_Interm)
        Me.Tab_end_out.Controls.Add(Me.Label31)
        Me.Tab_end_out.Controls.Add(Me.Label32)
        Me.Tab_end_out.Controls.Add(Me.txtCNPJ_interm)
        Me.Tab_end_out.ImageIndex = 3
        Me.Tab_end_out.Location = New System.Drawing.Point(28, 4)
        Me.Tab_end_out.Name = "Tab_end_out"
        Me.Tab_end_out.Size = New System.Drawing.Size(680, 134)
        Me.Tab_end_out.TabIndex = 3
        Me.Tab_end_out.ToolTipText = "Informação do Intermediador de venda"
        '
        'txtNomFan_Interm
        '
        Me.txtNomFan_Interm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNomFan_Interm.Location = New System.Drawing.Point(285, 9)
        Me.txtNomFan_Interm.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomFan_Interm.MaxLength = 60
        Me.txtNomFan_Interm.Name = "txtNomFan_Interm"
        Me.txtNomFan_Interm.Size = New System.Drawing.Size(380, mColVlrICMS)
        Me.txtNomFan_Interm.TabIndex = 105
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Location = New System.Drawing.Point(6, 6)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(84, mColPDN)
        Me.Label31.TabIndex = 104
        Me.Label31.Text = "Intermediador"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Location = New System.Drawing.Point(199, 6)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(82, mColPDN)
        Me.Label32.TabIndex = 103
        Me.Label32.Text = "Nome Fantasia"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCNPJ_interm
        '
        Me.txtCNPJ_interm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCNPJ_interm.Location = New System.Drawing.Point(91, 9)
        Me.txtCNPJ_interm.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCNPJ_interm.Mask = "99\.999\.999/9999-99"
        Me.txtCNPJ_interm.Name = "txtCNPJ_interm"
        Me.txtCNPJ_interm.Size = New System.Drawing.Size(110, mColVlrICMS)
        Me.txtCNPJ_interm.TabIndex = 101
        Me.ToolTip1.SetToolTip(Me.txtCNPJ_interm, "CNPJ do intermediador de Vendas")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "tab_home_16.png")
        Me.ImageList1.Images.SetKeyName(1, "tab_truck_16.png")
        Me.ImageList1.Images.SetKeyName(2, "tab_barcode_16.png")
        Me.ImageList1.Images.SetKeyName(3, "btn_all_16.png")
        '
        'lblFornecedor
        '
        Me.lblFornecedor.BackColor = System.Drawing.Color.Transparent
        Me.lblFornecedor.Location = New System.Drawing.Point(34, 66)
        Me.lblFornecedor.Name = "lblFornecedor"
        Me.lblFornecedor.Size = New System.Drawing.Size(84, mColPDN)
        Me.lblFornecedor.TabIndex = 100
        Me.lblFornecedor.Text = "Cliente"
        Me.lblFornecedor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(230, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, mColPDN)
        Me.Label1.TabIndex = 98
        Me.Label1.Text = "Nome Fantasia"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_tipoNota
        '
        Me.lbl_tipoNota.BackColor = System.Drawing.Color.Transparent
        Me.lbl_tipoNota.Location = New System.Drawing.Point(111, 22)
        Me.lbl_tipoNota.Name = "lbl_tipoNota"
        Me.lbl_tipoNota.Size = New System.Drawing.Size(69, mColPDN)
        Me.lbl_tipoNota.TabIndex = 63
        Me.lbl_tipoNota.Text = "Ent/Saida"
        Me.lbl_tipoNota.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodCli
        '
        Me.txtCodCli.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodCli.Location = New System.Drawing.Point(119, 67)
        Me.txtCodCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCli.Mask = "99\.999\.999/9999-99"
        Me.txtCodCli.Name = "txtCodCli"
        Me.txtCodCli.Size = New System.Drawing.Size(110, mColVlrICMS)
        Me.txtCodCli.TabIndex = 16
        '
        'cboTipNot
        '
        Me.cboTipNot.BackColor = System.Drawing.SystemColors.Window
        Me.cboTipNot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipNot.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboTipNot.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTipNot.FormattingEnabled = True
        Me.cboTipNot.Items.AddRange(New Object() {"Saída", "Entrada"})
        Me.cboTipNot.Location = New System.Drawing.Point(181, 22)
        Me.cboTipNot.Margin = New System.Windows.Forms.Padding(0)
        Me.cboTipNot.Name = "cboTipNot"
        Me.cboTipNot.Size = New System.Drawing.Size(102, 20)
        Me.cboTipNot.TabIndex = 6
        Me.cboTipNot.TabStop = False
        '
        'cmdAltCad
        '
        Me.cmdAltCad.BackColor = System.Drawing.Color.Transparent
        Me.cmdAltCad.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdAltCad.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdAltCad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAltCad.ImageIndex = 0
        Me.cmdAltCad.ImageList = Me.ImageList2
        Me.cmdAltCad.Location = New System.Drawing.Point(687, 66)
        Me.cmdAltCad.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.cmdAltCad.Name = "cmdAltCad"
        Me.cmdAltCad.Size = New System.Drawing.Size(mColPDN, mColPDN)
        Me.cmdAltCad.TabIndex = mColBasST
        Me.cmdAltCad.TabStop = False
        Me.cmdAltCad.UseVisualStyleBackColor = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "cmd_corrige_16.png")
        Me.ImageList2.Images.SetKeyName(1, "btn_cancel_16.png")
        '
        'pnlCodNota
        '
        Me.pnlCodNota.BackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.pnlCodNota.Controls.Add(Me.txtCodNotPes)
        Me.pnlCodNota.Controls.Add(Me.lblCodigo)
        Me.pnlCodNota.ForeColor = System.Drawing.Color.Blue
        Me.pnlCodNota.Location = New System.Drawing.Point(0, 0)
        Me.pnlCodNota.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCodNota.Name = "pnlCodNota"
        Me.pnlCodNota.Size = New System.Drawing.Size(106, 62)
        Me.pnlCodNota.TabIndex = 1000
        '
        'txtCodNotPes
        '
        Me.txtCodNotPes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodNotPes.Location = New System.Drawing.Point(4, 30)
        Me.txtCodNotPes.MaxLength = mColICM
        Me.txtCodNotPes.Name = "txtCodNotPes"
        Me.txtCodNotPes.Size = New System.Drawing.Size(97, 20)
        Me.txtCodNotPes.TabIndex = 0
        Me.txtCodNotPes.TabStop = False
        Me.txtCodNotPes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCodigo
        '
        Me.lblCodigo.BackColor = System.Drawing.Color.Transparent
        Me.lblCodigo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodigo.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblCodigo.Location = New System.Drawing.Point(3, 7)
        Me.lblCodigo.Name = "lblCodigo"
        Me.lblCodigo.Size = New System.Drawing.Size(99, mColIDS)
        Me.lblCodigo.TabIndex = 0
        Me.lblCodigo.Text = "Nota Fiscal"
        Me.lblCodigo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtNomCli
        '
        Me.txtNomCli.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomCli.CampoCodigo = "SeqReg"
        Me.txtNomCli.CampoPesquisa = "NomCli"
        Me.txtNomCli.CampoRet1 = Nothing
        Me.txtNomCli.CampoRet2 = Nothing
        Me.txtNomCli.CampoRet3 = Nothing
        Me.txtNomCli.CampoRet4 = Nothing
        Me.txtNomCli.CampoRet5 = Nothing
        Me.txtNomCli.CampoRet6 = Nothing
        Me.txtNomCli.CampoRet7 = Nothing
        Me.txtNomCli.CampoRet8 = Nothing
        Me.txtNomCli.CampoRet9 = Nothing
        Me.txtNomCli.ComboWidth = 0
        Me.txtNomCli.Connect = Nothing
        Me.txtNomCli.FlaDesprezaHifen = False
        Me.txtNomCli.FlaNoCursor = False
        Me.txtNomCli.FlaNoMatch = True
        Me.txtNomCli.FlaPesqAvancada = True
        Me.txtNomCli.Location = New System.Drawing.Point(313, 67)
        Me.txtNomCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomCli.MaxLeght = 32767
        Me.txtNomCli.Name = "txtNomCli"
        Me.txtNomCli.Size = New System.Drawing.Size(372, 20)
        Me.txtNomCli.SQL = Nothing
        Me.txtNomCli.TabIndex = mColIra
        Me.ToolTip1.SetToolTip(Me.txtNomCli, "Digite o nome do cliente ")
        '
        'cmdAddPed
        '
        Me.cmdAddPed.BackColor = System.Drawing.Color.Transparent
        Me.cmdAddPed.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdAddPed.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdAddPed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddPed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddPed.Location = New System.Drawing.Point(466, 43)
        Me.cmdAddPed.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddPed.Name = "cmdAddPed"
        Me.cmdAddPed.Size = New System.Drawing.Size(20, 20)
        Me.cmdAddPed.TabIndex = mColVlrICMS
        Me.cmdAddPed.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdAddPed, "Adiciona outros Pedidos de Venda a esta NFe")
        Me.cmdAddPed.UseVisualStyleBackColor = False
        '
        'lbl_TipEmi
        '
        Me.lbl_TipEmi.BackColor = System.Drawing.Color.Transparent
        Me.lbl_TipEmi.Location = New System.Drawing.Point(111, 1)
        Me.lbl_TipEmi.Name = "lbl_TipEmi"
        Me.lbl_TipEmi.Size = New System.Drawing.Size(69, mColPDN)
        Me.lbl_TipEmi.TabIndex = 56
        Me.lbl_TipEmi.Text = "Emissão"
        Me.lbl_TipEmi.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboindPres
        '
        Me.cboindPres.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboindPres.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboindPres.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboindPres.FormattingEnabled = True
        Me.cboindPres.Items.AddRange(New Object() {"Não se aplica", "Presencial", "Internet", "Teleatendimento", "Outros"})
        Me.cboindPres.Location = New System.Drawing.Point(181, 43)
        Me.cboindPres.Margin = New System.Windows.Forms.Padding(0)
        Me.cboindPres.Name = "cboindPres"
        Me.cboindPres.Size = New System.Drawing.Size(148, 20)
        Me.cboindPres.TabIndex = mColIPI
        Me.cboindPres.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cboindPres, "Para operações não presencial, agora tem uma aba no cadastro de Clientes omde se " & _
        "indica o intermediador")
        '
        'txtCodPed
        '
        Me.txtCodPed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodPed.Location = New System.Drawing.Point(400, 44)
        Me.txtCodPed.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodPed.MaxLength = mColIPI
        Me.txtCodPed.Name = "txtCodPed"
        Me.txtCodPed.Size = New System.Drawing.Size(66, mColVlrICMS)
        Me.txtCodPed.TabIndex = mColBAS
        Me.txtCodPed.TabStop = False
        '
        'lbl_presencial
        '
        Me.lbl_presencial.BackColor = System.Drawing.Color.Transparent
        Me.lbl_presencial.Location = New System.Drawing.Point(111, 43)
        Me.lbl_presencial.Name = "lbl_presencial"
        Me.lbl_presencial.Size = New System.Drawing.Size(69, mColPDN)
        Me.lbl_presencial.TabIndex = 67
        Me.lbl_presencial.Text = "Presencial"
        Me.lbl_presencial.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodNot
        '
        Me.txtCodNot.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodNot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodNot.Location = New System.Drawing.Point(400, mColDET)
        Me.txtCodNot.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodNot.MaxLength = mColICM
        Me.txtCodNot.Name = "txtCodNot"
        Me.txtCodNot.Size = New System.Drawing.Size(66, mColVlrICMS)
        Me.txtCodNot.TabIndex = 8
        Me.txtCodNot.TabStop = False
        Me.txtCodNot.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_serie
        '
        Me.lbl_serie.BackColor = System.Drawing.Color.Transparent
        Me.lbl_serie.Location = New System.Drawing.Point(284, 22)
        Me.lbl_serie.Name = "lbl_serie"
        Me.lbl_serie.Size = New System.Drawing.Size(75, mColPDN)
        Me.lbl_serie.TabIndex = 53
        Me.lbl_serie.Text = "Série / N° NFe"
        Me.lbl_serie.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_operacao
        '
        Me.lbl_operacao.BackColor = System.Drawing.Color.Transparent
        Me.lbl_operacao.Location = New System.Drawing.Point(469, 1)
        Me.lbl_operacao.Name = "lbl_operacao"
        Me.lbl_operacao.Size = New System.Drawing.Size(60, mColPDN)
        Me.lbl_operacao.TabIndex = 48
        Me.lbl_operacao.Text = "Operação"
        Me.lbl_operacao.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_CodPed
        '
        Me.lbl_CodPed.BackColor = System.Drawing.Color.Transparent
        Me.lbl_CodPed.Location = New System.Drawing.Point(321, 43)
        Me.lbl_CodPed.Name = "lbl_CodPed"
        Me.lbl_CodPed.Size = New System.Drawing.Size(75, mColPDN)
        Me.lbl_CodPed.TabIndex = 50
        Me.lbl_CodPed.Text = "Pedido Vda"
        Me.lbl_CodPed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodSerie
        '
        Me.txtCodSerie.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtCodSerie.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodSerie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodSerie.Location = New System.Drawing.Point(362, mColDET)
        Me.txtCodSerie.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodSerie.MaxLength = 3
        Me.txtCodSerie.Name = "txtCodSerie"
        Me.txtCodSerie.ReadOnly = True
        Me.txtCodSerie.Size = New System.Drawing.Size(gcTopoSpread, mColVlrICMS)
        Me.txtCodSerie.TabIndex = 7
        Me.txtCodSerie.TabStop = False
        Me.txtCodSerie.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCodPedCli
        '
        Me.txtCodPedCli.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodPedCli.Location = New System.Drawing.Point(362, 2)
        Me.txtCodPedCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodPedCli.MaxLength = mColICM
        Me.txtCodPedCli.Name = "txtCodPedCli"
        Me.txtCodPedCli.Size = New System.Drawing.Size(104, mColVlrICMS)
        Me.txtCodPedCli.TabIndex = 2
        Me.txtCodPedCli.TabStop = False
        Me.txtCodPedCli.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHraSai
        '
        Me.txtHraSai.CustomFormat = "HH:mm"
        Me.txtHraSai.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtHraSai.Location = New System.Drawing.Point(658, 43)
        Me.txtHraSai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHraSai.Name = "txtHraSai"
        Me.txtHraSai.ShowUpDown = True
        Me.txtHraSai.Size = New System.Drawing.Size(50, 20)
        Me.txtHraSai.TabIndex = mColIVA
        Me.txtHraSai.TabStop = False
        '
        'cboTipoEmissao
        '
        Me.cboTipoEmissao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoEmissao.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboTipoEmissao.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTipoEmissao.FormattingEnabled = True
        Me.cboTipoEmissao.Items.AddRange(New Object() {"Normal", "Complementar", "Ajuste", "Devolução", "Ajuste - ICMS"})
        Me.cboTipoEmissao.Location = New System.Drawing.Point(181, 1)
        Me.cboTipoEmissao.Margin = New System.Windows.Forms.Padding(0)
        Me.cboTipoEmissao.Name = "cboTipoEmissao"
        Me.cboTipoEmissao.Size = New System.Drawing.Size(102, 20)
        Me.cboTipoEmissao.TabIndex = 1
        Me.cboTipoEmissao.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cboTipoEmissao, "Normal - Emissão normal de NFe" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Complementar - NFe complementar" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ajuste" & _
                " - NFe de Ajuste" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Devolução - NFe de devolução, é uma entrada de " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                      " & _
                "uma nota emitida pela sua empresa" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'txtHraEnt
        '
        Me.txtHraEnt.CustomFormat = "HH:mm"
        Me.txtHraEnt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtHraEnt.Location = New System.Drawing.Point(658, 22)
        Me.txtHraEnt.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHraEnt.Name = "txtHraEnt"
        Me.txtHraEnt.ShowUpDown = True
        Me.txtHraEnt.Size = New System.Drawing.Size(50, 20)
        Me.txtHraEnt.TabIndex = mColICM
        Me.txtHraEnt.TabStop = False
        '
        'lbl_DtaEmi
        '
        Me.lbl_DtaEmi.BackColor = System.Drawing.Color.Transparent
        Me.lbl_DtaEmi.Location = New System.Drawing.Point(484, 22)
        Me.lbl_DtaEmi.Name = "lbl_DtaEmi"
        Me.lbl_DtaEmi.Size = New System.Drawing.Size(79, mColPDN)
        Me.lbl_DtaEmi.TabIndex = 58
        Me.lbl_DtaEmi.Text = "Dt. Emissão"
        Me.lbl_DtaEmi.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDtaSai
        '
        Me.txtDtaSai.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaSai.Location = New System.Drawing.Point(564, 43)
        Me.txtDtaSai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaSai.Name = "txtDtaSai"
        Me.txtDtaSai.ShowCheckBox = True
        Me.txtDtaSai.Size = New System.Drawing.Size(94, 20)
        Me.txtDtaSai.TabIndex = mColIDS
        Me.txtDtaSai.TabStop = False
        '
        'lbl_DtaSai
        '
        Me.lbl_DtaSai.BackColor = System.Drawing.Color.Transparent
        Me.lbl_DtaSai.Location = New System.Drawing.Point(489, 43)
        Me.lbl_DtaSai.Name = "lbl_DtaSai"
        Me.lbl_DtaSai.Size = New System.Drawing.Size(74, mColPDN)
        Me.lbl_DtaSai.TabIndex = 59
        Me.lbl_DtaSai.Text = "Dt Ent/Sai"
        Me.lbl_DtaSai.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDtaEnt
        '
        Me.txtDtaEnt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaEnt.Location = New System.Drawing.Point(563, 22)
        Me.txtDtaEnt.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaEnt.Name = "txtDtaEnt"
        Me.txtDtaEnt.Size = New System.Drawing.Size(95, 20)
        Me.txtDtaEnt.TabIndex = 9
        Me.txtDtaEnt.TabStop = False
        '
        'lblNumPed
        '
        Me.lblNumPed.BackColor = System.Drawing.Color.Transparent
        Me.lblNumPed.Location = New System.Drawing.Point(284, 1)
        Me.lblNumPed.Name = "lblNumPed"
        Me.lblNumPed.Size = New System.Drawing.Size(75, mColPDN)
        Me.lblNumPed.TabIndex = 68
        Me.lblNumPed.Text = "Ped.Cliente"
        Me.lblNumPed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlCFOP
        '
        Me.pnlCFOP.Controls.Add(Me.cboNatOper)
        Me.pnlCFOP.Controls.Add(Me.txtCfoOpr)
        Me.pnlCFOP.Location = New System.Drawing.Point(532, 0)
        Me.pnlCFOP.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCFOP.Name = "pnlCFOP"
        Me.pnlCFOP.Size = New System.Drawing.Size(176, mColPDN)
        Me.pnlCFOP.TabIndex = 3
        Me.pnlCFOP.Visible = False
        '
        'cboNatOper
        '
        Me.cboNatOper.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNatOper.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboNatOper.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboNatOper.FormattingEnabled = True
        Me.cboNatOper.Location = New System.Drawing.Point(43, 1)
        Me.cboNatOper.Name = "cboNatOper"
        Me.cboNatOper.Size = New System.Drawing.Size(131, 20)
        Me.cboNatOper.TabIndex = 5
        Me.cboNatOper.TabStop = False
        '
        'txtCfoOpr
        '
        Me.txtCfoOpr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCfoOpr.Location = New System.Drawing.Point(1, 1)
        Me.txtCfoOpr.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCfoOpr.Mask = "0\.000"
        Me.txtCfoOpr.Name = "txtCfoOpr"
        Me.txtCfoOpr.Size = New System.Drawing.Size(40, mColVlrICMS)
        Me.txtCfoOpr.TabIndex = 4
        Me.txtCfoOpr.TabStop = False
        '
        'pnlCFOP_txt
        '
        Me.pnlCFOP_txt.Controls.Add(Me.txtNatOperacao)
        Me.pnlCFOP_txt.Location = New System.Drawing.Point(532, 0)
        Me.pnlCFOP_txt.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCFOP_txt.Name = "pnlCFOP_txt"
        Me.pnlCFOP_txt.Size = New System.Drawing.Size(176, mColPDN)
        Me.pnlCFOP_txt.TabIndex = 3
        '
        'txtNatOperacao
        '
        Me.txtNatOperacao.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNatOperacao.Location = New System.Drawing.Point(1, 2)
        Me.txtNatOperacao.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNatOperacao.MaxLength = 60
        Me.txtNatOperacao.Name = "txtNatOperacao"
        Me.txtNatOperacao.Size = New System.Drawing.Size(174, mColVlrICMS)
        Me.txtNatOperacao.TabIndex = 3
        Me.txtNatOperacao.TabStop = False
        '
        'pnlHeaderExt
        '
        Me.pnlHeaderExt.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.pnlHeaderExt.Controls.Add(Me.tabExtNFe)
        Me.pnlHeaderExt.Location = New System.Drawing.Point(718, mColBasST)
        Me.pnlHeaderExt.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlHeaderExt.Name = "pnlHeaderExt"
        Me.pnlHeaderExt.Size = New System.Drawing.Size(304, 234)
        Me.pnlHeaderExt.TabIndex = 100
        '
        'tabExtNFe
        '
        Me.tabExtNFe.Controls.Add(Me.tab_ext_nferef)
        Me.tabExtNFe.Controls.Add(Me.tab_ext_pagto)
        Me.tabExtNFe.Controls.Add(Me.tab_ext_importa)
        Me.tabExtNFe.Controls.Add(Me.tab_ext_exporta)
        Me.tabExtNFe.Location = New System.Drawing.Point(0, 0)
        Me.tabExtNFe.Name = "tabExtNFe"
        Me.tabExtNFe.SelectedIndex = 0
        Me.tabExtNFe.Size = New System.Drawing.Size(303, 229)
        Me.tabExtNFe.TabIndex = 0
        '
        'tab_ext_nferef
        '
        Me.tab_ext_nferef.BackColor = System.Drawing.Color.SeaShell
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_9)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_10)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_11)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_12)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_13)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_14)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_15)
        Me.tab_ext_nferef.Controls.Add(Me.lblImp_16)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_0)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_1)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_2)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_3)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_4)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_5)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_6)
        Me.tab_ext_nferef.Controls.Add(Me.txtNFRef_7)
        Me.tab_ext_nferef.Location = New System.Drawing.Point(4, mColDET)
        Me.tab_ext_nferef.Name = "tab_ext_nferef"
        Me.tab_ext_nferef.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_ext_nferef.Size = New System.Drawing.Size(295, 202)
        Me.tab_ext_nferef.TabIndex = 1
        Me.tab_ext_nferef.Text = "NF Refer"
        '
        'lblImp_9
        '
        Me.lblImp_9.Location = New System.Drawing.Point(8, mColBasST)
        Me.lblImp_9.Name = "lblImp_9"
        Me.lblImp_9.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_9.TabIndex = mColPDN
        Me.lblImp_9.Text = "UF"
        Me.lblImp_9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_10
        '
        Me.lblImp_10.Location = New System.Drawing.Point(8, 40)
        Me.lblImp_10.Name = "lblImp_10"
        Me.lblImp_10.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_10.TabIndex = 22
        Me.lblImp_10.Text = "Ano/Mês"
        Me.lblImp_10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_11
        '
        Me.lblImp_11.Location = New System.Drawing.Point(8, 62)
        Me.lblImp_11.Name = "lblImp_11"
        Me.lblImp_11.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_11.TabIndex = mColDET
        Me.lblImp_11.Text = "CNPJ/CPF"
        Me.lblImp_11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_12
        '
        Me.lblImp_12.Location = New System.Drawing.Point(8, 84)
        Me.lblImp_12.Name = "lblImp_12"
        Me.lblImp_12.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_12.TabIndex = 24
        Me.lblImp_12.Text = "IE"
        Me.lblImp_12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_13
        '
        Me.lblImp_13.Location = New System.Drawing.Point(8, 106)
        Me.lblImp_13.Name = "lblImp_13"
        Me.lblImp_13.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_13.TabIndex = 25
        Me.lblImp_13.Text = "Modelo"
        Me.lblImp_13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_14
        '
        Me.lblImp_14.Location = New System.Drawing.Point(8, 128)
        Me.lblImp_14.Name = "lblImp_14"
        Me.lblImp_14.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_14.TabIndex = 26
        Me.lblImp_14.Text = "Série"
        Me.lblImp_14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_15
        '
        Me.lblImp_15.Location = New System.Drawing.Point(8, 150)
        Me.lblImp_15.Name = "lblImp_15"
        Me.lblImp_15.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_15.TabIndex = 27
        Me.lblImp_15.Text = "N° Docto"
        Me.lblImp_15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_16
        '
        Me.lblImp_16.Location = New System.Drawing.Point(8, 172)
        Me.lblImp_16.Name = "lblImp_16"
        Me.lblImp_16.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_16.TabIndex = 28
        Me.lblImp_16.Text = "CTe"
        Me.lblImp_16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNFRef_0
        '
        Me.txtNFRef_0.Location = New System.Drawing.Point(92, mColBasST)
        Me.txtNFRef_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_0.MaxLength = 2
        Me.txtNFRef_0.Name = "txtNFRef_0"
        Me.txtNFRef_0.Size = New System.Drawing.Size(50, 20)
        Me.txtNFRef_0.TabIndex = 29
        '
        'txtNFRef_1
        '
        Me.txtNFRef_1.Location = New System.Drawing.Point(92, 40)
        Me.txtNFRef_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_1.MaxLength = 4
        Me.txtNFRef_1.Name = "txtNFRef_1"
        Me.txtNFRef_1.Size = New System.Drawing.Size(48, 20)
        Me.txtNFRef_1.TabIndex = 30
        '
        'txtNFRef_2
        '
        Me.txtNFRef_2.Location = New System.Drawing.Point(92, 62)
        Me.txtNFRef_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_2.MaxLength = mColIDS
        Me.txtNFRef_2.Name = "txtNFRef_2"
        Me.txtNFRef_2.Size = New System.Drawing.Size(101, 20)
        Me.txtNFRef_2.TabIndex = 31
        '
        'txtNFRef_3
        '
        Me.txtNFRef_3.Location = New System.Drawing.Point(92, 84)
        Me.txtNFRef_3.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_3.MaxLength = mColIDS
        Me.txtNFRef_3.Name = "txtNFRef_3"
        Me.txtNFRef_3.Size = New System.Drawing.Size(101, 20)
        Me.txtNFRef_3.TabIndex = 32
        '
        'txtNFRef_4
        '
        Me.txtNFRef_4.Location = New System.Drawing.Point(92, 106)
        Me.txtNFRef_4.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_4.MaxLength = 2
        Me.txtNFRef_4.Name = "txtNFRef_4"
        Me.txtNFRef_4.Size = New System.Drawing.Size(48, 20)
        Me.txtNFRef_4.TabIndex = 33
        '
        'txtNFRef_5
        '
        Me.txtNFRef_5.Location = New System.Drawing.Point(92, 128)
        Me.txtNFRef_5.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_5.MaxLength = 3
        Me.txtNFRef_5.Name = "txtNFRef_5"
        Me.txtNFRef_5.Size = New System.Drawing.Size(48, 20)
        Me.txtNFRef_5.TabIndex = 34
        '
        'txtNFRef_6
        '
        Me.txtNFRef_6.Location = New System.Drawing.Point(92, 150)
        Me.txtNFRef_6.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_6.MaxLength = 9
        Me.txtNFRef_6.Name = "txtNFRef_6"
        Me.txtNFRef_6.Size = New System.Drawing.Size(101, 20)
        Me.txtNFRef_6.TabIndex = gcTopoSpread
        '
        'txtNFRef_7
        '
        Me.txtNFRef_7.Location = New System.Drawing.Point(92, 172)
        Me.txtNFRef_7.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNFRef_7.MaxLength = 44
        Me.txtNFRef_7.Name = "txtNFRef_7"
        Me.txtNFRef_7.Size = New System.Drawing.Size(184, 20)
        Me.txtNFRef_7.TabIndex = 36
        '
        'tab_ext_pagto
        '
        Me.tab_ext_pagto.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.tab_ext_pagto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tab_ext_pagto.Controls.Add(Me.lblTipDesc)
        Me.tab_ext_pagto.Controls.Add(Me.pnlMeio_0)
        Me.tab_ext_pagto.Controls.Add(Me.lblPagto)
        Me.tab_ext_pagto.Controls.Add(Me.txtQtdParc)
        Me.tab_ext_pagto.Controls.Add(Me.cboDesFin)
        Me.tab_ext_pagto.Controls.Add(Me.txtPerDesFin)
        Me.tab_ext_pagto.Controls.Add(Me.txtVlrDesFin)
        Me.tab_ext_pagto.Controls.Add(Me.lblVlrAPagar)
        Me.tab_ext_pagto.Controls.Add(Me.lblValorpago)
        Me.tab_ext_pagto.Controls.Add(Me.txtVlrCobrado)
        Me.tab_ext_pagto.Controls.Add(Me.txtTotalFat)
        Me.tab_ext_pagto.Controls.Add(Me.sayPerc_0)
        Me.tab_ext_pagto.Location = New System.Drawing.Point(4, mColDET)
        Me.tab_ext_pagto.Name = "tab_ext_pagto"
        Me.tab_ext_pagto.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_ext_pagto.Size = New System.Drawing.Size(295, 202)
        Me.tab_ext_pagto.TabIndex = 0
        Me.tab_ext_pagto.Text = "Faturamento"
        '
        'lblTipDesc
        '
        Me.lblTipDesc.Location = New System.Drawing.Point(mColIVA, 26)
        Me.lblTipDesc.Name = "lblTipDesc"
        Me.lblTipDesc.Size = New System.Drawing.Size(190, mColICMST)
        Me.lblTipDesc.TabIndex = 201
        Me.lblTipDesc.Text = "Total Desconto (R$)"
        Me.lblTipDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlMeio_0
        '
        Me.pnlMeio_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlMeio_0.Controls.Add(Me.pnlLinhaFat)
        Me.pnlMeio_0.Controls.Add(Me.sprFatura)
        Me.pnlMeio_0.Location = New System.Drawing.Point(0, 45)
        Me.pnlMeio_0.Name = "pnlMeio_0"
        Me.pnlMeio_0.Size = New System.Drawing.Size(297, 130)
        Me.pnlMeio_0.TabIndex = 4
        '
        'pnlLinhaFat
        '
        Me.pnlLinhaFat.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.pnlLinhaFat.Controls.Add(Me.txtIni)
        Me.pnlLinhaFat.Controls.Add(Me.txtColFimFat)
        Me.pnlLinhaFat.Controls.Add(Me.txtColIniFat)
        Me.pnlLinhaFat.Controls.Add(Me.cboTipFat)
        Me.pnlLinhaFat.Controls.Add(Me.txtVlrChq)
        Me.pnlLinhaFat.Controls.Add(Me.txtDtaChq)
        Me.pnlLinhaFat.Controls.Add(Me.txtQtdDia)
        Me.pnlLinhaFat.Location = New System.Drawing.Point(0, 22)
        Me.pnlLinhaFat.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLinhaFat.Name = "pnlLinhaFat"
        Me.pnlLinhaFat.Size = New System.Drawing.Size(295, mColIVA)
        Me.pnlLinhaFat.TabIndex = 5
        Me.pnlLinhaFat.Visible = False
        '
        'txtIni
        '
        Me.txtIni.Location = New System.Drawing.Point(187, 38)
        Me.txtIni.Name = "txtIni"
        Me.txtIni.Size = New System.Drawing.Size(48, 20)
        Me.txtIni.TabIndex = mColIPI
        '
        'txtColFimFat
        '
        Me.txtColFimFat.Location = New System.Drawing.Point(133, 38)
        Me.txtColFimFat.Name = "txtColFimFat"
        Me.txtColFimFat.Size = New System.Drawing.Size(48, 20)
        Me.txtColFimFat.TabIndex = 4
        '
        'txtColIniFat
        '
        Me.txtColIniFat.Location = New System.Drawing.Point(mColIVA, 38)
        Me.txtColIniFat.Name = "txtColIniFat"
        Me.txtColIniFat.Size = New System.Drawing.Size(48, 20)
        Me.txtColIniFat.TabIndex = 0
        '
        'cboTipFat
        '
        Me.cboTipFat.BackColor = System.Drawing.SystemColors.Window
        Me.cboTipFat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipFat.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboTipFat.FormattingEnabled = True
        Me.cboTipFat.Items.AddRange(New Object() {"Adiant", "Cart", "Banco"})
        Me.cboTipFat.Location = New System.Drawing.Point(215, -3)
        Me.cboTipFat.Margin = New System.Windows.Forms.Padding(0)
        Me.cboTipFat.Name = "cboTipFat"
        Me.cboTipFat.Size = New System.Drawing.Size(80, 22)
        Me.cboTipFat.TabIndex = 3
        '
        'txtVlrChq
        '
        Me.txtVlrChq.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrChq.DecimalPlaces = 2
        Me.txtVlrChq.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrChq.InterceptArrowKeys = False
        Me.txtVlrChq.Location = New System.Drawing.Point(125, -1)
        Me.txtVlrChq.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrChq.Maximum = New Decimal(New Integer() {1215752192, mColDET, 0, 0})
        Me.txtVlrChq.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtVlrChq.Name = "txtVlrChq"
        Me.txtVlrChq.ReadOnly = True
        Me.txtVlrChq.Size = New System.Drawing.Size(88, 20)
        Me.txtVlrChq.TabIndex = 2
        Me.txtVlrChq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrChq.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtDtaChq
        '
        Me.txtDtaChq.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaChq.Location = New System.Drawing.Point(47, -2)
        Me.txtDtaChq.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaChq.Name = "txtDtaChq"
        Me.txtDtaChq.Size = New System.Drawing.Size(78, 20)
        Me.txtDtaChq.TabIndex = 1
        '
        'txtQtdDia
        '
        Me.txtQtdDia.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtQtdDia.Location = New System.Drawing.Point(0, -1)
        Me.txtQtdDia.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQtdDia.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtQtdDia.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtQtdDia.Name = "txtQtdDia"
        Me.txtQtdDia.Size = New System.Drawing.Size(43, 20)
        Me.txtQtdDia.TabIndex = 0
        Me.txtQtdDia.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtQtdDia.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sprFatura
        '
        Me.sprFatura.AllowUserToAddRows = False
        Me.sprFatura.AllowUserToDeleteRows = False
        Me.sprFatura.AllowUserToResizeColumns = False
        Me.sprFatura.AllowUserToResizeRows = False
        Me.sprFatura.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprFatura.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprFatura.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprFatura.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11})
        Me.sprFatura.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprFatura.GridColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.sprFatura.Location = New System.Drawing.Point(0, 0)
        Me.sprFatura.Margin = New System.Windows.Forms.Padding(0)
        Me.sprFatura.MultiSelect = False
        Me.sprFatura.Name = "sprFatura"
        Me.sprFatura.ReadOnly = True
        Me.sprFatura.RowHeadersVisible = False
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        Me.sprFatura.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.sprFatura.RowTemplate.Height = 20
        Me.sprFatura.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.sprFatura.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprFatura.ShowCellErrors = False
        Me.sprFatura.ShowCellToolTips = False
        Me.sprFatura.ShowEditingIcon = False
        Me.sprFatura.ShowRowErrors = False
        Me.sprFatura.Size = New System.Drawing.Size(295, 122)
        Me.sprFatura.TabIndex = 1
        Me.sprFatura.TabStop = False
        '
        'Column1
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column1.HeaderText = "Dias"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 45
        '
        'Column2
        '
        Me.Column2.HeaderText = "Data"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 80
        '
        'Column3
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column3.HeaderText = "Valor"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 90
        '
        'Column4
        '
        Me.Column4.HeaderText = "Tipo"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 76
        '
        'Column5
        '
        Me.Column5.HeaderText = "Column5"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Visible = False
        '
        'Column6
        '
        Me.Column6.HeaderText = "Column6"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Visible = False
        '
        'Column7
        '
        Me.Column7.HeaderText = "Column7"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Visible = False
        '
        'Column8
        '
        Me.Column8.HeaderText = "Column8"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "Column9"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Visible = False
        '
        'Column10
        '
        Me.Column10.HeaderText = "Column10"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Visible = False
        '
        'Column11
        '
        Me.Column11.HeaderText = "Column11"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Visible = False
        '
        'lblPagto
        '
        Me.lblPagto.Location = New System.Drawing.Point(3, 3)
        Me.lblPagto.Name = "lblPagto"
        Me.lblPagto.Size = New System.Drawing.Size(64, mColICMST)
        Me.lblPagto.TabIndex = 200
        Me.lblPagto.Text = "Parcelas"
        Me.lblPagto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQtdParc
        '
        Me.txtQtdParc.Location = New System.Drawing.Point(70, 3)
        Me.txtQtdParc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQtdParc.Name = "txtQtdParc"
        Me.txtQtdParc.Size = New System.Drawing.Size(39, 20)
        Me.txtQtdParc.TabIndex = 1
        Me.txtQtdParc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtQtdParc.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'cboDesFin
        '
        Me.cboDesFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.cboDesFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDesFin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboDesFin.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDesFin.FormattingEnabled = True
        Me.cboDesFin.Items.AddRange(New Object() {"Desc", "Acres"})
        Me.cboDesFin.Location = New System.Drawing.Point(109, 3)
        Me.cboDesFin.Margin = New System.Windows.Forms.Padding(0)
        Me.cboDesFin.Name = "cboDesFin"
        Me.cboDesFin.Size = New System.Drawing.Size(96, 20)
        Me.cboDesFin.TabIndex = 2
        '
        'txtPerDesFin
        '
        Me.txtPerDesFin.DecimalPlaces = 2
        Me.txtPerDesFin.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPerDesFin.InterceptArrowKeys = False
        Me.txtPerDesFin.Location = New System.Drawing.Point(208, 3)
        Me.txtPerDesFin.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPerDesFin.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtPerDesFin.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.txtPerDesFin.Name = "txtPerDesFin"
        Me.txtPerDesFin.Size = New System.Drawing.Size(67, 20)
        Me.txtPerDesFin.TabIndex = 3
        Me.txtPerDesFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPerDesFin.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrDesFin
        '
        Me.txtVlrDesFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.txtVlrDesFin.DecimalPlaces = 2
        Me.txtVlrDesFin.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrDesFin.InterceptArrowKeys = False
        Me.txtVlrDesFin.Location = New System.Drawing.Point(208, mColDET)
        Me.txtVlrDesFin.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrDesFin.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtVlrDesFin.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.txtVlrDesFin.Name = "txtVlrDesFin"
        Me.txtVlrDesFin.ReadOnly = True
        Me.txtVlrDesFin.Size = New System.Drawing.Size(82, 20)
        Me.txtVlrDesFin.TabIndex = 200
        Me.txtVlrDesFin.TabStop = False
        Me.txtVlrDesFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrDesFin.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblVlrAPagar
        '
        Me.lblVlrAPagar.BackColor = System.Drawing.Color.Transparent
        Me.lblVlrAPagar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVlrAPagar.Location = New System.Drawing.Point(2, 178)
        Me.lblVlrAPagar.Name = "lblVlrAPagar"
        Me.lblVlrAPagar.Size = New System.Drawing.Size(58, mColICMST)
        Me.lblVlrAPagar.TabIndex = 200
        Me.lblVlrAPagar.Text = "A pagar"
        Me.lblVlrAPagar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValorpago
        '
        Me.lblValorpago.BackColor = System.Drawing.Color.Transparent
        Me.lblValorpago.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValorpago.Location = New System.Drawing.Point(141, 177)
        Me.lblValorpago.Name = "lblValorpago"
        Me.lblValorpago.Size = New System.Drawing.Size(64, 20)
        Me.lblValorpago.TabIndex = 200
        Me.lblValorpago.Text = "Faturado"
        Me.lblValorpago.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVlrCobrado
        '
        Me.txtVlrCobrado.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.txtVlrCobrado.DecimalPlaces = 2
        Me.txtVlrCobrado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrCobrado.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrCobrado.InterceptArrowKeys = False
        Me.txtVlrCobrado.Location = New System.Drawing.Point(63, 178)
        Me.txtVlrCobrado.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrCobrado.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.txtVlrCobrado.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.txtVlrCobrado.Name = "txtVlrCobrado"
        Me.txtVlrCobrado.ReadOnly = True
        Me.txtVlrCobrado.Size = New System.Drawing.Size(77, 20)
        Me.txtVlrCobrado.TabIndex = 200
        Me.txtVlrCobrado.TabStop = False
        Me.txtVlrCobrado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    End Sub

End Class
