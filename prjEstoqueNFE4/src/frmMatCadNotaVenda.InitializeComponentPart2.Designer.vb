Imports System.Math
Imports System.Data.OleDb
Imports System.Net.Mail

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        'txtObsNatCorp
        '
        txtObsNatCorp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        txtObsNatCorp.Location = New System.Drawing.Point(5, 108)
        txtObsNatCorp.Margin = New System.Windows.Forms.Padding(0)
        txtObsNatCorp.MaxLength = 490
        txtObsNatCorp.Multiline = True
        txtObsNatCorp.Name = "txtObsNatCorp"
        txtObsNatCorp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        txtObsNatCorp.Size = New System.Drawing.Size(326, 71)
        txtObsNatCorp.TabIndex = 52
        '
        'lblgen_8
        '
        lblgen_8.AutoSize = True
        lblgen_8.Location = New System.Drawing.Point(3, 89)
        lblgen_8.Name = "lblgen_8"
        lblgen_8.Size = New System.Drawing.Size(153, mColIDS)
        lblgen_8.TabIndex = 51
        lblgen_8.Text = "Observação no corpo da Nota"
        '
        'txtObsCorpNota
        '
        txtObsCorpNota.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        txtObsCorpNota.Location = New System.Drawing.Point(5, 20)
        txtObsCorpNota.Margin = New System.Windows.Forms.Padding(0)
        txtObsCorpNota.MaxLength = 255
        txtObsCorpNota.Multiline = True
        txtObsCorpNota.Name = "txtObsCorpNota"
        txtObsCorpNota.ScrollBars = System.Windows.Forms.ScrollBars.Both
        txtObsCorpNota.Size = New System.Drawing.Size(326, 63)
        txtObsCorpNota.TabIndex = 50
        '
        'sayDadosAdic_3
        '
        sayDadosAdic_3.AutoSize = True
        sayDadosAdic_3.Location = New System.Drawing.Point(3, 2)
        sayDadosAdic_3.Name = "sayDadosAdic_3"
        sayDadosAdic_3.Size = New System.Drawing.Size(158, mColIDS)
        sayDadosAdic_3.TabIndex = 0
        sayDadosAdic_3.Text = "Observação no corpo da CFOP"
        '
        'pnlDadosAdic
        '
        pnlDadosAdic.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer))
        pnlDadosAdic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        pnlDadosAdic.Controls.Add(cmdCloseDadosAdic)
        pnlDadosAdic.Controls.Add(txtObsNota)
        pnlDadosAdic.Controls.Add(sayDadosAdic_2)
        pnlDadosAdic.Controls.Add(txtObsNatOpe)
        pnlDadosAdic.Controls.Add(sayDadosAdic_11)
        pnlDadosAdic.Location = New System.Drawing.Point(350, -500)
        pnlDadosAdic.Name = "pnlDadosAdic"
        pnlDadosAdic.Size = New System.Drawing.Size(327, 184)
        pnlDadosAdic.TabIndex = 111
        pnlDadosAdic.Visible = False
        '
        'cmdCloseDadosAdic
        '
        cmdCloseDadosAdic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        cmdCloseDadosAdic.BackColor = System.Drawing.Color.Transparent
        cmdCloseDadosAdic.FlatAppearance.BorderSize = 0
        cmdCloseDadosAdic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        cmdCloseDadosAdic.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cmdCloseDadosAdic.Location = New System.Drawing.Point(311, 0)
        cmdCloseDadosAdic.Margin = New System.Windows.Forms.Padding(0)
        cmdCloseDadosAdic.Name = "cmdCloseDadosAdic"
        cmdCloseDadosAdic.Size = New System.Drawing.Size(mColIDS, mColIDS)
        cmdCloseDadosAdic.TabIndex = 107
        cmdCloseDadosAdic.TabStop = False
        cmdCloseDadosAdic.UseVisualStyleBackColor = False
        '
        'txtObsNota
        '
        txtObsNota.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        txtObsNota.Location = New System.Drawing.Point(5, 108)
        txtObsNota.Margin = New System.Windows.Forms.Padding(0)
        txtObsNota.MaxLength = 700
        txtObsNota.Multiline = True
        txtObsNota.Name = "txtObsNota"
        txtObsNota.ScrollBars = System.Windows.Forms.ScrollBars.Both
        txtObsNota.Size = New System.Drawing.Size(315, 71)
        txtObsNota.TabIndex = 52
        '
        'sayDadosAdic_2
        '
        sayDadosAdic_2.AutoSize = True
        sayDadosAdic_2.Location = New System.Drawing.Point(3, 89)
        sayDadosAdic_2.Name = "sayDadosAdic_2"
        sayDadosAdic_2.Size = New System.Drawing.Size(89, mColIDS)
        sayDadosAdic_2.TabIndex = 51
        sayDadosAdic_2.Text = "Dados adicionais"
        '
        'txtObsNatOpe
        '
        txtObsNatOpe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        txtObsNatOpe.Location = New System.Drawing.Point(5, 20)
        txtObsNatOpe.Margin = New System.Windows.Forms.Padding(0)
        txtObsNatOpe.MaxLength = 490
        txtObsNatOpe.Multiline = True
        txtObsNatOpe.Name = "txtObsNatOpe"
        txtObsNatOpe.ScrollBars = System.Windows.Forms.ScrollBars.Both
        txtObsNatOpe.Size = New System.Drawing.Size(315, 63)
        txtObsNatOpe.TabIndex = 50
        '
        'sayDadosAdic_11
        '
        sayDadosAdic_11.AutoSize = True
        sayDadosAdic_11.Location = New System.Drawing.Point(3, 2)
        sayDadosAdic_11.Name = "sayDadosAdic_11"
        sayDadosAdic_11.Size = New System.Drawing.Size(135, mColIDS)
        sayDadosAdic_11.TabIndex = 0
        sayDadosAdic_11.Text = "Dados Adicionais da CFOP"
        '
        'pnlHeaderMain
        '
        pnlHeaderMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        pnlHeaderMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        pnlHeaderMain.Controls.Add(tabCliente)
        pnlHeaderMain.Controls.Add(lblFornecedor)
        pnlHeaderMain.Controls.Add(Label1)
        pnlHeaderMain.Controls.Add(lbl_tipoNota)
        pnlHeaderMain.Controls.Add(txtCodCli)
        pnlHeaderMain.Controls.Add(cboTipNot)
        pnlHeaderMain.Controls.Add(cmdAltCad)
        pnlHeaderMain.Controls.Add(pnlCodNota)
        pnlHeaderMain.Controls.Add(txtNomCli)
        pnlHeaderMain.Controls.Add(cmdAddPed)
        pnlHeaderMain.Controls.Add(lbl_TipEmi)
        pnlHeaderMain.Controls.Add(cboindPres)
        pnlHeaderMain.Controls.Add(txtCodPed)
        pnlHeaderMain.Controls.Add(lbl_presencial)
        pnlHeaderMain.Controls.Add(txtCodNot)
        pnlHeaderMain.Controls.Add(lbl_serie)
        pnlHeaderMain.Controls.Add(lbl_operacao)
        pnlHeaderMain.Controls.Add(lbl_CodPed)
        pnlHeaderMain.Controls.Add(txtCodSerie)
        pnlHeaderMain.Controls.Add(txtCodPedCli)
        pnlHeaderMain.Controls.Add(txtHraSai)
        pnlHeaderMain.Controls.Add(cboTipoEmissao)
        pnlHeaderMain.Controls.Add(txtHraEnt)
        pnlHeaderMain.Controls.Add(lbl_DtaEmi)
        pnlHeaderMain.Controls.Add(txtDtaSai)
        pnlHeaderMain.Controls.Add(lbl_DtaSai)
        pnlHeaderMain.Controls.Add(txtDtaEnt)
        pnlHeaderMain.Controls.Add(lblNumPed)
        pnlHeaderMain.Controls.Add(pnlCFOP)
        pnlHeaderMain.Controls.Add(pnlCFOP_txt)
        pnlHeaderMain.Location = New System.Drawing.Point(3, mColBasST)
        pnlHeaderMain.Name = "pnlHeaderMain"
        pnlHeaderMain.Size = New System.Drawing.Size(714, 234)
        pnlHeaderMain.TabIndex = 0
        '
        'tabCliente
        '
        tabCliente.Alignment = System.Windows.Forms.TabAlignment.Left
        tabCliente.Controls.Add(Tab_end_fat)
        tabCliente.Controls.Add(Tab_end_ent)
        tabCliente.Controls.Add(Tab_end_cob)
        tabCliente.Controls.Add(Tab_end_out)
        tabCliente.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        tabCliente.ImageList = ImageList1
        tabCliente.ItemSize = New System.Drawing.Size(24, 24)
        tabCliente.Location = New System.Drawing.Point(0, 88)
        tabCliente.Margin = New System.Windows.Forms.Padding(0)
        tabCliente.Multiline = True
        tabCliente.Name = "tabCliente"
        tabCliente.Padding = New System.Drawing.Point(2, 2)
        tabCliente.SelectedIndex = 0
        tabCliente.Size = New System.Drawing.Size(712, 142)
        tabCliente.TabIndex = mColBasST
        tabCliente.TabStop = False
        '
        'Tab_end_fat
        '
        Tab_end_fat.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Tab_end_fat.Controls.Add(txtDDD)
        Tab_end_fat.Controls.Add(lblRazSoc)
        Tab_end_fat.Controls.Add(txtObs)
        Tab_end_fat.Controls.Add(cmdDetObs)
        Tab_end_fat.Controls.Add(cboTabPreco)
        Tab_end_fat.Controls.Add(txtCodVend)
        Tab_end_fat.Controls.Add(lblCidade)
        Tab_end_fat.Controls.Add(txtNomVend)
        Tab_end_fat.Controls.Add(txtEndBai)
        Tab_end_fat.Controls.Add(lblBairro)
        Tab_end_fat.Controls.Add(txtEndNum)
        Tab_end_fat.Controls.Add(lblCGCCPF)
        Tab_end_fat.Controls.Add(cboModoVenda)
        Tab_end_fat.Controls.Add(txtCodReg)
        Tab_end_fat.Controls.Add(lblEMail)
        Tab_end_fat.Controls.Add(lblInscEst)
        Tab_end_fat.Controls.Add(lblVenda)
        Tab_end_fat.Controls.Add(txtRazSoc)
        Tab_end_fat.Controls.Add(lblRegTrib)
        Tab_end_fat.Controls.Add(txtEndUF)
        Tab_end_fat.Controls.Add(cboRegTrib)
        Tab_end_fat.Controls.Add(lblUF)
        Tab_end_fat.Controls.Add(lblObs)
        Tab_end_fat.Controls.Add(txtEndCEP)
        Tab_end_fat.Controls.Add(txtNumTel)
        Tab_end_fat.Controls.Add(lblCep)
        Tab_end_fat.Controls.Add(lblTelefone)
        Tab_end_fat.Controls.Add(Label3)
        Tab_end_fat.Controls.Add(lblFax)
        Tab_end_fat.Controls.Add(txtEndNom)
        Tab_end_fat.Controls.Add(txtNumFax)
        Tab_end_fat.Controls.Add(txtEndLog)
        Tab_end_fat.Controls.Add(lblEndereco)
        Tab_end_fat.Controls.Add(txtCodPai)
        Tab_end_fat.Controls.Add(txtEndPai)
        Tab_end_fat.Controls.Add(lblPais)
        Tab_end_fat.Controls.Add(txtSuframa)
        Tab_end_fat.Controls.Add(txtEMail)
        Tab_end_fat.Controls.Add(txtCodCgcCpf)
        Tab_end_fat.Controls.Add(txtEndCid)
        Tab_end_fat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Tab_end_fat.ImageIndex = 0
        Tab_end_fat.Location = New System.Drawing.Point(28, 4)
        Tab_end_fat.Name = "Tab_end_fat"
        Tab_end_fat.Padding = New System.Windows.Forms.Padding(3)
        Tab_end_fat.Size = New System.Drawing.Size(680, 134)
        Tab_end_fat.TabIndex = 0
        Tab_end_fat.ToolTipText = "Endereço de Faturamento"
        '
        'txtDDD
        '
        txtDDD.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtDDD.Location = New System.Drawing.Point(91, 67)
        txtDDD.Margin = New System.Windows.Forms.Padding(0)
        txtDDD.MaxLength = 4
        txtDDD.Name = "txtDDD"
        txtDDD.Size = New System.Drawing.Size(36, mColVlrICMS)
        txtDDD.TabIndex = 128
        '
        'lblRazSoc
        '
        lblRazSoc.BackColor = System.Drawing.Color.Transparent
        lblRazSoc.Location = New System.Drawing.Point(6, 3)
        lblRazSoc.Name = "lblRazSoc"
        lblRazSoc.Size = New System.Drawing.Size(84, mColPDN)
        lblRazSoc.TabIndex = 89
        lblRazSoc.Text = " Raz. Social"
        lblRazSoc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtObs
        '
        txtObs.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtObs.Location = New System.Drawing.Point(285, 88)
        txtObs.Margin = New System.Windows.Forms.Padding(0)
        txtObs.MaxLength = 50
        txtObs.Name = "txtObs"
        txtObs.Size = New System.Drawing.Size(367, mColVlrICMS)
        txtObs.TabIndex = 34
        '
        'cmdDetObs
        '
        cmdDetObs.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        cmdDetObs.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(164, Byte), Integer))
        cmdDetObs.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(164, Byte), Integer))
        cmdDetObs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        cmdDetObs.Location = New System.Drawing.Point(654, 87)
        cmdDetObs.Margin = New System.Windows.Forms.Padding(0)
        cmdDetObs.Name = "cmdDetObs"
        cmdDetObs.Size = New System.Drawing.Size(mColPDN, 20)
        cmdDetObs.TabIndex = gcTopoSpread
        cmdDetObs.TabStop = False
        ToolTip1.SetToolTip(cmdDetObs, "Observação complementar do Cliente")
        cmdDetObs.UseVisualStyleBackColor = False
        '
        'cboTabPreco
        '
        cboTabPreco.BackColor = System.Drawing.SystemColors.Window
        cboTabPreco.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboTabPreco.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        cboTabPreco.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cboTabPreco.FormattingEnabled = True
        cboTabPreco.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        cboTabPreco.Location = New System.Drawing.Point(91, 200)
        cboTabPreco.Margin = New System.Windows.Forms.Padding(0)
        cboTabPreco.Name = "cboTabPreco"
        cboTabPreco.Size = New System.Drawing.Size(110, 22)
        cboTabPreco.TabIndex = 125
        '
        'txtCodVend
        '
        txtCodVend.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodVend.Location = New System.Drawing.Point(285, 208)
        txtCodVend.Name = "txtCodVend"
        txtCodVend.Size = New System.Drawing.Size(45, mColVlrICMS)
        txtCodVend.TabIndex = 126
        '
        'lblCidade
        '
        lblCidade.BackColor = System.Drawing.Color.Transparent
        lblCidade.Location = New System.Drawing.Point(136, 24)
        lblCidade.Name = "lblCidade"
        lblCidade.Size = New System.Drawing.Size(76, 20)
        lblCidade.TabIndex = 95
        lblCidade.Text = "Cidade"
        lblCidade.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomVend
        '
        txtNomVend.BackColor = System.Drawing.SystemColors.Window
        txtNomVend.CampoCodigo = "CodFunc"
        txtNomVend.CampoPesquisa = "NomFunc"
        txtNomVend.CampoRet1 = Nothing
        txtNomVend.CampoRet2 = Nothing
        txtNomVend.CampoRet3 = Nothing
        txtNomVend.CampoRet4 = Nothing
        txtNomVend.CampoRet5 = Nothing
        txtNomVend.CampoRet6 = Nothing
        txtNomVend.CampoRet7 = Nothing
        txtNomVend.CampoRet8 = Nothing
        txtNomVend.CampoRet9 = Nothing
        txtNomVend.ComboWidth = 0
        txtNomVend.Connect = Nothing
        txtNomVend.FlaDesprezaHifen = False
        txtNomVend.FlaNoCursor = False
        txtNomVend.FlaNoMatch = False
        txtNomVend.FlaPesqAvancada = False
        txtNomVend.Location = New System.Drawing.Point(332, 208)
        txtNomVend.Margin = New System.Windows.Forms.Padding(0)
        txtNomVend.MaxLeght = 32767
        txtNomVend.Name = "txtNomVend"
        txtNomVend.Size = New System.Drawing.Size(138, mColBasST)
        txtNomVend.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        txtNomVend.TabIndex = 127
        '
        'txtEndBai
        '
        txtEndBai.BackColor = System.Drawing.SystemColors.Window
        txtEndBai.CampoCodigo = "EXTENSO_BAI"
        txtEndBai.CampoPesquisa = "EXTENSO_BAI"
        txtEndBai.CampoRet1 = Nothing
        txtEndBai.CampoRet2 = Nothing
        txtEndBai.CampoRet3 = Nothing
        txtEndBai.CampoRet4 = Nothing
        txtEndBai.CampoRet5 = Nothing
        txtEndBai.CampoRet6 = Nothing
        txtEndBai.CampoRet7 = Nothing
        txtEndBai.CampoRet8 = Nothing
        txtEndBai.CampoRet9 = Nothing
        txtEndBai.ComboWidth = 0
        txtEndBai.Connect = Nothing
        txtEndBai.FlaDesprezaHifen = False
        txtEndBai.FlaNoCursor = False
        txtEndBai.FlaNoMatch = True
        txtEndBai.FlaPesqAvancada = False
        txtEndBai.Location = New System.Drawing.Point(471, 25)
        txtEndBai.Margin = New System.Windows.Forms.Padding(0)
        txtEndBai.MaxLeght = 32767
        txtEndBai.Name = "txtEndBai"
        txtEndBai.Size = New System.Drawing.Size(204, mColBasST)
        txtEndBai.SQL = Nothing
        txtEndBai.TabIndex = 24
        '
        'lblBairro
        '
        lblBairro.BackColor = System.Drawing.Color.Transparent
        lblBairro.Location = New System.Drawing.Point(431, 24)
        lblBairro.Name = "lblBairro"
        lblBairro.Size = New System.Drawing.Size(39, mColPDN)
        lblBairro.TabIndex = 96
        lblBairro.Text = "Bairro"
        lblBairro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum
        '
        txtEndNum.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndNum.Location = New System.Drawing.Point(471, 46)
        txtEndNum.Margin = New System.Windows.Forms.Padding(0)
        txtEndNum.MaxLength = 30
        txtEndNum.Name = "txtEndNum"
        txtEndNum.Size = New System.Drawing.Size(83, mColVlrICMS)
        txtEndNum.TabIndex = 27
        ToolTip1.SetToolTip(txtEndNum, "Digite o Número do endereço do Cliente e ")
        '
        'lblCGCCPF
        '
        lblCGCCPF.BackColor = System.Drawing.Color.Transparent
        lblCGCCPF.Location = New System.Drawing.Point(471, 66)
        lblCGCCPF.Name = "lblCGCCPF"
        lblCGCCPF.Size = New System.Drawing.Size(84, 20)
        lblCGCCPF.TabIndex = 84
        lblCGCCPF.Text = "CNPJ / CPF"
        lblCGCCPF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboModoVenda
        '
        cboModoVenda.BackColor = System.Drawing.SystemColors.Window
        cboModoVenda.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboModoVenda.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        cboModoVenda.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cboModoVenda.FormattingEnabled = True
        cboModoVenda.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        cboModoVenda.Location = New System.Drawing.Point(546, 108)
        cboModoVenda.Margin = New System.Windows.Forms.Padding(0)
        cboModoVenda.Name = "cboModoVenda"
        cboModoVenda.Size = New System.Drawing.Size(129, 20)
        cboModoVenda.TabIndex = 37
        ToolTip1.SetToolTip(cboModoVenda, "Selecione o tipo de Venda, isto afeta para achar a melhor" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "opção de CFOP e altera a forma de cálculo dos impostos")
        '
        'txtCodReg
        '
        txtCodReg.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodReg.Location = New System.Drawing.Point(547, 4)
        txtCodReg.Margin = New System.Windows.Forms.Padding(0)
        txtCodReg.MaxLength = 20
        txtCodReg.Name = "txtCodReg"
        txtCodReg.Size = New System.Drawing.Size(128, mColVlrICMS)
        txtCodReg.TabIndex = mColICMST
        '
        'lblEMail
        '
        lblEMail.BackColor = System.Drawing.Color.Transparent
        lblEMail.Location = New System.Drawing.Point(6, 108)
        lblEMail.Name = "lblEMail"
        lblEMail.Size = New System.Drawing.Size(84, 22)
        lblEMail.TabIndex = 119
        lblEMail.Text = "E-Mail"
        lblEMail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInscEst
        '
        lblInscEst.BackColor = System.Drawing.Color.Transparent
        lblInscEst.Location = New System.Drawing.Point(472, 3)
        lblInscEst.Name = "lblInscEst"
        lblInscEst.Size = New System.Drawing.Size(74, 20)
        lblInscEst.TabIndex = 91
        lblInscEst.Text = "Inscr. Est."
        lblInscEst.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVenda
        '
        lblVenda.BackColor = System.Drawing.Color.Transparent
        lblVenda.Location = New System.Drawing.Point(471, 108)
        lblVenda.Name = "lblVenda"
        lblVenda.Size = New System.Drawing.Size(74, mColPDN)
        lblVenda.TabIndex = 121
        lblVenda.Text = "Tipo Vda"
        lblVenda.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc
        '
        txtRazSoc.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtRazSoc.Location = New System.Drawing.Point(92, 4)
        txtRazSoc.Margin = New System.Windows.Forms.Padding(0)
        txtRazSoc.MaxLength = 60
        txtRazSoc.Name = "txtRazSoc"
        txtRazSoc.Size = New System.Drawing.Size(380, mColVlrICMS)
        txtRazSoc.TabIndex = mColBasST
        '
        'lblRegTrib
        '
        lblRegTrib.BackColor = System.Drawing.Color.Transparent
        lblRegTrib.Location = New System.Drawing.Point(6, 87)
        lblRegTrib.Name = "lblRegTrib"
        lblRegTrib.Size = New System.Drawing.Size(84, mColPDN)
        lblRegTrib.TabIndex = 114
        lblRegTrib.Text = "Reg. Trib"
        lblRegTrib.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndUF
        '
        txtEndUF.BackColor = System.Drawing.SystemColors.Window
        txtEndUF.CampoCodigo = "UF_LOCAL"
        txtEndUF.CampoPesquisa = "UF_LOCAL"
        txtEndUF.CampoRet1 = Nothing
        txtEndUF.CampoRet2 = Nothing
        txtEndUF.CampoRet3 = Nothing
        txtEndUF.CampoRet4 = Nothing
        txtEndUF.CampoRet5 = Nothing
        txtEndUF.CampoRet6 = Nothing
        txtEndUF.CampoRet7 = Nothing
        txtEndUF.CampoRet8 = Nothing
        txtEndUF.CampoRet9 = Nothing
        txtEndUF.ComboWidth = 0
        txtEndUF.Connect = Nothing
        txtEndUF.FlaDesprezaHifen = False
        txtEndUF.FlaNoCursor = False
        txtEndUF.FlaNoMatch = True
        txtEndUF.FlaPesqAvancada = False
        txtEndUF.Location = New System.Drawing.Point(91, 25)
        txtEndUF.Margin = New System.Windows.Forms.Padding(0)
        txtEndUF.MaxLeght = 32767
        txtEndUF.Name = "txtEndUF"
        txtEndUF.Size = New System.Drawing.Size(44, mColBasST)
        txtEndUF.SQL = Nothing
        txtEndUF.TabIndex = 20
        '
        'cboRegTrib
        '
        cboRegTrib.BackColor = System.Drawing.SystemColors.Window
        cboRegTrib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboRegTrib.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        cboRegTrib.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cboRegTrib.FormattingEnabled = True
        cboRegTrib.Items.AddRange(New Object() {"Normal", "Não Contribuinte", "Zona Franca", "Simples Nacional"})
        cboRegTrib.Location = New System.Drawing.Point(91, 87)
        cboRegTrib.Margin = New System.Windows.Forms.Padding(0)
        cboRegTrib.Name = "cboRegTrib"
        cboRegTrib.Size = New System.Drawing.Size(110, 20)
        cboRegTrib.TabIndex = 33
        ToolTip1.SetToolTip(cboRegTrib, "Selecione o tipo de regime tributário do Cliente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "É importante para buscar a melhor opção de CFOP" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e cálculo de impostos")
        '
        'lblUF
        '
        lblUF.BackColor = System.Drawing.Color.Transparent
        lblUF.Location = New System.Drawing.Point(6, 24)
        lblUF.Name = "lblUF"
        lblUF.Size = New System.Drawing.Size(84, mColPDN)
        lblUF.TabIndex = 93
        lblUF.Text = "Estado"
        lblUF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblObs
        '
        lblObs.BackColor = System.Drawing.Color.Transparent
        lblObs.Location = New System.Drawing.Point(202, 87)
        lblObs.Name = "lblObs"
        lblObs.Size = New System.Drawing.Size(82, 20)
        lblObs.TabIndex = 116
        lblObs.Text = "Observação"
        lblObs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCEP
        '
        txtEndCEP.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndCEP.Location = New System.Drawing.Point(605, 46)
        txtEndCEP.Margin = New System.Windows.Forms.Padding(0)
        txtEndCEP.Mask = "00000-999"
        txtEndCEP.Name = "txtEndCEP"
        txtEndCEP.Size = New System.Drawing.Size(70, mColVlrICMS)
        txtEndCEP.TabIndex = 28
        '
        'txtNumTel
        '
        txtNumTel.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtNumTel.Location = New System.Drawing.Point(129, 67)
        txtNumTel.Margin = New System.Windows.Forms.Padding(0)
        txtNumTel.MaxLength = 50
        txtNumTel.Name = "txtNumTel"
        txtNumTel.Size = New System.Drawing.Size(125, mColVlrICMS)
        txtNumTel.TabIndex = 29
        '
        'lblCep
        '
        lblCep.BackColor = System.Drawing.Color.Transparent
        lblCep.Location = New System.Drawing.Point(555, 45)
        lblCep.Name = "lblCep"
        lblCep.Size = New System.Drawing.Size(49, 20)
        lblCep.TabIndex = 106
        lblCep.Text = "CEP"
        lblCep.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTelefone
        '
        lblTelefone.BackColor = System.Drawing.Color.Transparent
        lblTelefone.Location = New System.Drawing.Point(6, 66)
        lblTelefone.Name = "lblTelefone"
        lblTelefone.Size = New System.Drawing.Size(84, mColPDN)
        lblTelefone.TabIndex = 108
        lblTelefone.Text = "Telefone"
        lblTelefone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Label3.BackColor = System.Drawing.Color.Transparent
        Label3.Location = New System.Drawing.Point(431, 45)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(39, 20)
        Label3.TabIndex = 104
        Label3.Text = "N°"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFax
        '
        lblFax.BackColor = System.Drawing.Color.Transparent
        lblFax.Location = New System.Drawing.Point(202, 66)
        lblFax.Name = "lblFax"
        lblFax.Size = New System.Drawing.Size(82, 20)
        lblFax.TabIndex = 110
        lblFax.Text = "Fax"
        lblFax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNom
        '
        txtEndNom.BackColor = System.Drawing.SystemColors.Window
        txtEndNom.CampoCodigo = "CEP8_LOG"
        txtEndNom.CampoPesquisa = "NOME_LOG"
        txtEndNom.CampoRet1 = Nothing
        txtEndNom.CampoRet2 = Nothing
        txtEndNom.CampoRet3 = Nothing
        txtEndNom.CampoRet4 = Nothing
        txtEndNom.CampoRet5 = Nothing
        txtEndNom.CampoRet6 = Nothing
        txtEndNom.CampoRet7 = Nothing
        txtEndNom.CampoRet8 = Nothing
        txtEndNom.CampoRet9 = Nothing
        txtEndNom.ComboWidth = 0
        txtEndNom.Connect = Nothing
        txtEndNom.FlaDesprezaHifen = False
        txtEndNom.FlaNoCursor = False
        txtEndNom.FlaNoMatch = True
        txtEndNom.FlaPesqAvancada = False
        txtEndNom.Location = New System.Drawing.Point(136, 46)
        txtEndNom.Margin = New System.Windows.Forms.Padding(0)
        txtEndNom.MaxLeght = 32767
        txtEndNom.Name = "txtEndNom"
        txtEndNom.Size = New System.Drawing.Size(294, mColBasST)
        txtEndNom.SQL = Nothing
        txtEndNom.TabIndex = 26
        '
        'txtNumFax
        '
        txtNumFax.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtNumFax.Location = New System.Drawing.Point(285, 67)
        txtNumFax.Margin = New System.Windows.Forms.Padding(0)
        txtNumFax.MaxLength = 50
        txtNumFax.Name = "txtNumFax"
        txtNumFax.Size = New System.Drawing.Size(185, mColVlrICMS)
        txtNumFax.TabIndex = 30
        '
        'txtEndLog
        '
        txtEndLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndLog.Location = New System.Drawing.Point(91, 46)
        txtEndLog.Margin = New System.Windows.Forms.Padding(0)
        txtEndLog.MaxLength = 50
        txtEndLog.Name = "txtEndLog"
        txtEndLog.Size = New System.Drawing.Size(44, mColVlrICMS)
        txtEndLog.TabIndex = 25
        ToolTip1.SetToolTip(txtEndLog, "Digite o logradouro do endereço do Cliente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Exemplo: R, Rua, Av, Pça")
        '
        'lblEndereco
        '
        lblEndereco.BackColor = System.Drawing.Color.Transparent
        lblEndereco.Location = New System.Drawing.Point(6, 45)
        lblEndereco.Name = "lblEndereco"
        lblEndereco.Size = New System.Drawing.Size(84, mColPDN)
        lblEndereco.TabIndex = 101
        lblEndereco.Text = "Endereço"
        lblEndereco.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodPai
        '
        txtCodPai.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodPai.Location = New System.Drawing.Point(213, 25)
        txtCodPai.Margin = New System.Windows.Forms.Padding(0)
        txtCodPai.MaxLength = mColICM
        txtCodPai.Name = "txtCodPai"
        txtCodPai.Size = New System.Drawing.Size(52, mColVlrICMS)
        txtCodPai.TabIndex = mColPDN
        txtCodPai.Visible = False
        '
        'txtEndPai
        '
        txtEndPai.BackColor = System.Drawing.SystemColors.Window
        txtEndPai.CampoCodigo = "CodPais"
        txtEndPai.CampoPesquisa = "NomPais"
        txtEndPai.CampoRet1 = Nothing
        txtEndPai.CampoRet2 = Nothing
        txtEndPai.CampoRet3 = Nothing
        txtEndPai.CampoRet4 = Nothing
        txtEndPai.CampoRet5 = Nothing
        txtEndPai.CampoRet6 = Nothing
        txtEndPai.CampoRet7 = Nothing
        txtEndPai.CampoRet8 = Nothing
        txtEndPai.CampoRet9 = Nothing
        txtEndPai.ComboWidth = 0
        txtEndPai.Connect = Nothing
        txtEndPai.FlaDesprezaHifen = False
        txtEndPai.FlaNoCursor = False
        txtEndPai.FlaNoMatch = True
        txtEndPai.FlaPesqAvancada = False
        txtEndPai.Location = New System.Drawing.Point(266, 25)
        txtEndPai.Margin = New System.Windows.Forms.Padding(0)
        txtEndPai.MaxLeght = 32767
        txtEndPai.Name = "txtEndPai"
        txtEndPai.Size = New System.Drawing.Size(129, mColBasST)
        txtEndPai.SQL = "SELECT * FROM SysPais ORDER BY NomPais"
        txtEndPai.TabIndex = 22
        txtEndPai.Visible = False
        '
        'lblPais
        '
        lblPais.BackColor = System.Drawing.Color.Transparent
        lblPais.Location = New System.Drawing.Point(136, 24)
        lblPais.Name = "lblPais"
        lblPais.Size = New System.Drawing.Size(76, 20)
        lblPais.TabIndex = 124
        lblPais.Text = "País"
        lblPais.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        lblPais.Visible = False
        '
        'txtSuframa
        '
        txtSuframa.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtSuframa.Location = New System.Drawing.Point(556, 67)
        txtSuframa.Margin = New System.Windows.Forms.Padding(0)
        txtSuframa.MaxLength = 50
        txtSuframa.Name = "txtSuframa"
        txtSuframa.Size = New System.Drawing.Size(119, mColVlrICMS)
        txtSuframa.TabIndex = 32
        '
        'txtEMail
        '
        txtEMail.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEMail.Location = New System.Drawing.Point(91, 109)
        txtEMail.Margin = New System.Windows.Forms.Padding(0)
        txtEMail.MaxLength = 255
        txtEMail.Name = "txtEMail"
        txtEMail.Size = New System.Drawing.Size(380, mColVlrICMS)
        txtEMail.TabIndex = 36
        '
        'txtCodCgcCpf
        '
        txtCodCgcCpf.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodCgcCpf.Location = New System.Drawing.Point(556, 67)
        txtCodCgcCpf.Margin = New System.Windows.Forms.Padding(0)
        txtCodCgcCpf.Mask = "99\.999\.999/9999-99"
        txtCodCgcCpf.Name = "txtCodCgcCpf"
        txtCodCgcCpf.Size = New System.Drawing.Size(119, mColVlrICMS)
        txtCodCgcCpf.TabIndex = 31
        '
        'txtEndCid
        '
        txtEndCid.BackColor = System.Drawing.SystemColors.Window
        txtEndCid.CampoCodigo = "NOME_LOCAL"
        txtEndCid.CampoPesquisa = "NOME_LOCAL"
        txtEndCid.CampoRet1 = Nothing
        txtEndCid.CampoRet2 = Nothing
        txtEndCid.CampoRet3 = Nothing
        txtEndCid.CampoRet4 = Nothing
        txtEndCid.CampoRet5 = Nothing
        txtEndCid.CampoRet6 = Nothing
        txtEndCid.CampoRet7 = Nothing
        txtEndCid.CampoRet8 = Nothing
        txtEndCid.CampoRet9 = Nothing
        txtEndCid.ComboWidth = 0
        txtEndCid.Connect = Nothing
        txtEndCid.FlaDesprezaHifen = False
        txtEndCid.FlaNoCursor = False
        txtEndCid.FlaNoMatch = True
        txtEndCid.FlaPesqAvancada = False
        txtEndCid.Location = New System.Drawing.Point(213, 25)
        txtEndCid.Margin = New System.Windows.Forms.Padding(0)
        txtEndCid.MaxLeght = 32767
        txtEndCid.Name = "txtEndCid"
        txtEndCid.Size = New System.Drawing.Size(217, mColBasST)
        txtEndCid.SQL = Nothing
        txtEndCid.TabIndex = mColDET
        '
        'Tab_end_ent
        '
        Tab_end_ent.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Tab_end_ent.Controls.Add(txtCodCgcCpf_ent)
        Tab_end_ent.Controls.Add(txtEMail_ent)
        Tab_end_ent.Controls.Add(Label2)
        Tab_end_ent.Controls.Add(Label5)
        Tab_end_ent.Controls.Add(Label6)
        Tab_end_ent.Controls.Add(txtEndNum_ent)
        Tab_end_ent.Controls.Add(Label8)
        Tab_end_ent.Controls.Add(txtCodReg_ent)
        Tab_end_ent.Controls.Add(Label9)
        Tab_end_ent.Controls.Add(Label10)
        Tab_end_ent.Controls.Add(txtRazSoc_ent)
        Tab_end_ent.Controls.Add(Label11)
        Tab_end_ent.Controls.Add(txtEndCEP_ent)
        Tab_end_ent.Controls.Add(txtNumTel_ent)
        Tab_end_ent.Controls.Add(Label12)
        Tab_end_ent.Controls.Add(Label13)
        Tab_end_ent.Controls.Add(Label14)
        Tab_end_ent.Controls.Add(Label15)
        Tab_end_ent.Controls.Add(txtNumFax_ent)
        Tab_end_ent.Controls.Add(txtEndLog_ent)
        Tab_end_ent.Controls.Add(Label16)
        Tab_end_ent.Controls.Add(txtEndCid_ent)
        Tab_end_ent.Controls.Add(txtEndBai_ent)
        Tab_end_ent.Controls.Add(txtEndUF_ent)
        Tab_end_ent.Controls.Add(txtEndNom_ent)
        Tab_end_ent.Font = New System.Drawing.Font("Arial", 8.25!)
        Tab_end_ent.ImageIndex = 1
        Tab_end_ent.Location = New System.Drawing.Point(28, 4)
        Tab_end_ent.Name = "Tab_end_ent"
        Tab_end_ent.Padding = New System.Windows.Forms.Padding(3)
        Tab_end_ent.Size = New System.Drawing.Size(680, 134)
        Tab_end_ent.TabIndex = 1
        Tab_end_ent.ToolTipText = "Endereço de Entrega"
        '
        'txtCodCgcCpf_ent
        '
        txtCodCgcCpf_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodCgcCpf_ent.Location = New System.Drawing.Point(556, 67)
        txtCodCgcCpf_ent.Margin = New System.Windows.Forms.Padding(0)
        txtCodCgcCpf_ent.Mask = "99\.999\.999/9999-99"
        txtCodCgcCpf_ent.Name = "txtCodCgcCpf_ent"
        txtCodCgcCpf_ent.Size = New System.Drawing.Size(119, mColVlrICMS)
        txtCodCgcCpf_ent.TabIndex = 49
        '
        'txtEMail_ent
        '
        txtEMail_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEMail_ent.Location = New System.Drawing.Point(91, 109)
        txtEMail_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEMail_ent.MaxLength = 50
        txtEMail_ent.Name = "txtEMail_ent"
        txtEMail_ent.Size = New System.Drawing.Size(380, mColVlrICMS)
        txtEMail_ent.TabIndex = 50
        '
        'Label2
        '
        Label2.BackColor = System.Drawing.Color.Transparent
        Label2.Location = New System.Drawing.Point(6, 3)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(84, mColPDN)
        Label2.TabIndex = 134
        Label2.Text = " Raz. Social"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Label5.BackColor = System.Drawing.Color.Transparent
        Label5.Location = New System.Drawing.Point(136, 24)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(76, 20)
        Label5.TabIndex = 137
        Label5.Text = "Cidade"
        Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Label6.BackColor = System.Drawing.Color.Transparent
        Label6.Location = New System.Drawing.Point(431, 24)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(39, mColPDN)
        Label6.TabIndex = 138
        Label6.Text = "Bairro"
        Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum_ent
        '
        txtEndNum_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndNum_ent.Location = New System.Drawing.Point(471, 46)
        txtEndNum_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndNum_ent.MaxLength = 30
        txtEndNum_ent.Name = "txtEndNum_ent"
        txtEndNum_ent.Size = New System.Drawing.Size(83, mColVlrICMS)
        txtEndNum_ent.TabIndex = 45
        ToolTip1.SetToolTip(txtEndNum_ent, "Digite o Número do endereço do Cliente e " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "seu complemento caso houver" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Exemplo: 1109, 345 cj 904, 45 Blc 2 apt 234" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'Label8
        '
        Label8.BackColor = System.Drawing.Color.Transparent
        Label8.Location = New System.Drawing.Point(471, 66)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(84, 20)
        Label8.TabIndex = 133
        Label8.Text = "CNPJ / CPF"
        Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodReg_ent
        '
        txtCodReg_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodReg_ent.Location = New System.Drawing.Point(547, 4)
        txtCodReg_ent.Margin = New System.Windows.Forms.Padding(0)
        txtCodReg_ent.MaxLength = 20
        txtCodReg_ent.Name = "txtCodReg_ent"
        txtCodReg_ent.Size = New System.Drawing.Size(128, mColVlrICMS)
        txtCodReg_ent.TabIndex = 39
        '
        'Label9
        '
        Label9.BackColor = System.Drawing.Color.Transparent
        Label9.Location = New System.Drawing.Point(6, 108)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(84, 22)
        Label9.TabIndex = 144
        Label9.Text = "E-Mail"
        Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Label10.BackColor = System.Drawing.Color.Transparent
        Label10.Location = New System.Drawing.Point(472, 3)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(74, 20)
        Label10.TabIndex = 135
        Label10.Text = "Inscr. Est."
        Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc_ent
        '
        txtRazSoc_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtRazSoc_ent.Location = New System.Drawing.Point(91, 4)
        txtRazSoc_ent.Margin = New System.Windows.Forms.Padding(0)
        txtRazSoc_ent.MaxLength = 60
        txtRazSoc_ent.Name = "txtRazSoc_ent"
        txtRazSoc_ent.Size = New System.Drawing.Size(380, mColVlrICMS)
        txtRazSoc_ent.TabIndex = 38
        '
        'Label11
        '
        Label11.BackColor = System.Drawing.Color.Transparent
        Label11.Location = New System.Drawing.Point(6, 24)
        Label11.Name = "Label11"
        Label11.Size = New System.Drawing.Size(84, mColPDN)
        Label11.TabIndex = 136
        Label11.Text = "Estado"
        Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCEP_ent
        '
        txtEndCEP_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndCEP_ent.Location = New System.Drawing.Point(605, 46)
        txtEndCEP_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndCEP_ent.Mask = "00000-999"
        txtEndCEP_ent.Name = "txtEndCEP_ent"
        txtEndCEP_ent.Size = New System.Drawing.Size(70, mColVlrICMS)
        txtEndCEP_ent.TabIndex = 46
        '
        'txtNumTel_ent
        '
        txtNumTel_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtNumTel_ent.Location = New System.Drawing.Point(91, 67)
        txtNumTel_ent.Margin = New System.Windows.Forms.Padding(0)
        txtNumTel_ent.MaxLength = 50
        txtNumTel_ent.Name = "txtNumTel_ent"
        txtNumTel_ent.Size = New System.Drawing.Size(110, mColVlrICMS)
        txtNumTel_ent.TabIndex = 47
        '
        'Label12
        '
        Label12.BackColor = System.Drawing.Color.Transparent
        Label12.Location = New System.Drawing.Point(555, 45)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(49, 20)
        Label12.TabIndex = 141
        Label12.Text = "CEP"
        Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Label13.BackColor = System.Drawing.Color.Transparent
        Label13.Location = New System.Drawing.Point(6, 66)
        Label13.Name = "Label13"
        Label13.Size = New System.Drawing.Size(84, mColPDN)
        Label13.TabIndex = 142
        Label13.Text = "Telefone"
        Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Label14.BackColor = System.Drawing.Color.Transparent
        Label14.Location = New System.Drawing.Point(431, 45)
        Label14.Name = "Label14"
        Label14.Size = New System.Drawing.Size(39, 20)
        Label14.TabIndex = 140
        Label14.Text = "N°"
        Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Label15.BackColor = System.Drawing.Color.Transparent
        Label15.Location = New System.Drawing.Point(202, 66)
        Label15.Name = "Label15"
        Label15.Size = New System.Drawing.Size(82, 20)
        Label15.TabIndex = 143
        Label15.Text = "Fax"
        Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumFax_ent
        '
        txtNumFax_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtNumFax_ent.Location = New System.Drawing.Point(285, 67)
        txtNumFax_ent.Margin = New System.Windows.Forms.Padding(0)
        txtNumFax_ent.MaxLength = 50
        txtNumFax_ent.Name = "txtNumFax_ent"
        txtNumFax_ent.Size = New System.Drawing.Size(185, mColVlrICMS)
        txtNumFax_ent.TabIndex = 48
        '
        'txtEndLog_ent
        '
        txtEndLog_ent.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndLog_ent.Location = New System.Drawing.Point(91, 46)
        txtEndLog_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndLog_ent.MaxLength = mColICM
        txtEndLog_ent.Name = "txtEndLog_ent"
        txtEndLog_ent.Size = New System.Drawing.Size(44, mColVlrICMS)
        txtEndLog_ent.TabIndex = 43
        ToolTip1.SetToolTip(txtEndLog_ent, "Digite o logradouro do endereço do Cliente")
        '
        'Label16
        '
        Label16.BackColor = System.Drawing.Color.Transparent
        Label16.Location = New System.Drawing.Point(6, 45)
        Label16.Name = "Label16"
        Label16.Size = New System.Drawing.Size(84, mColPDN)
        Label16.TabIndex = 139
        Label16.Text = "Endereço"
        Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndCid_ent
        '
        txtEndCid_ent.BackColor = System.Drawing.SystemColors.Window
        txtEndCid_ent.CampoCodigo = "NOME_LOCAL"
        txtEndCid_ent.CampoPesquisa = "NOME_LOCAL"
        txtEndCid_ent.CampoRet1 = Nothing
        txtEndCid_ent.CampoRet2 = Nothing
        txtEndCid_ent.CampoRet3 = Nothing
        txtEndCid_ent.CampoRet4 = Nothing
        txtEndCid_ent.CampoRet5 = Nothing
        txtEndCid_ent.CampoRet6 = Nothing
        txtEndCid_ent.CampoRet7 = Nothing
        txtEndCid_ent.CampoRet8 = Nothing
        txtEndCid_ent.CampoRet9 = Nothing
        txtEndCid_ent.ComboWidth = 0
        txtEndCid_ent.Connect = Nothing
        txtEndCid_ent.FlaDesprezaHifen = False
        txtEndCid_ent.FlaNoCursor = False
        txtEndCid_ent.FlaNoMatch = True
        txtEndCid_ent.FlaPesqAvancada = False
        txtEndCid_ent.Location = New System.Drawing.Point(213, 25)
        txtEndCid_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndCid_ent.MaxLeght = 32767
        txtEndCid_ent.Name = "txtEndCid_ent"
        txtEndCid_ent.Size = New System.Drawing.Size(218, 20)
        txtEndCid_ent.SQL = Nothing
        txtEndCid_ent.TabIndex = 41
        '
        'txtEndBai_ent
        '
        txtEndBai_ent.BackColor = System.Drawing.SystemColors.Window
        txtEndBai_ent.CampoCodigo = "EXTENSO_BAI"
        txtEndBai_ent.CampoPesquisa = "EXTENSO_BAI"
        txtEndBai_ent.CampoRet1 = Nothing
        txtEndBai_ent.CampoRet2 = Nothing
        txtEndBai_ent.CampoRet3 = Nothing
        txtEndBai_ent.CampoRet4 = Nothing
        txtEndBai_ent.CampoRet5 = Nothing
        txtEndBai_ent.CampoRet6 = Nothing
        txtEndBai_ent.CampoRet7 = Nothing
        txtEndBai_ent.CampoRet8 = Nothing
        txtEndBai_ent.CampoRet9 = Nothing
        txtEndBai_ent.ComboWidth = 0
        txtEndBai_ent.Connect = Nothing
        txtEndBai_ent.FlaDesprezaHifen = False
        txtEndBai_ent.FlaNoCursor = False
        txtEndBai_ent.FlaNoMatch = True
        txtEndBai_ent.FlaPesqAvancada = False
        txtEndBai_ent.Location = New System.Drawing.Point(471, 25)
        txtEndBai_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndBai_ent.MaxLeght = 32767
        txtEndBai_ent.Name = "txtEndBai_ent"
        txtEndBai_ent.Size = New System.Drawing.Size(204, mColBasST)
        txtEndBai_ent.SQL = Nothing
        txtEndBai_ent.TabIndex = 42
        '
        'txtEndUF_ent
        '
        txtEndUF_ent.BackColor = System.Drawing.SystemColors.Window
        txtEndUF_ent.CampoCodigo = "UF_LOCAL"
        txtEndUF_ent.CampoPesquisa = "UF_LOCAL"
        txtEndUF_ent.CampoRet1 = Nothing
        txtEndUF_ent.CampoRet2 = Nothing
        txtEndUF_ent.CampoRet3 = Nothing
        txtEndUF_ent.CampoRet4 = Nothing
        txtEndUF_ent.CampoRet5 = Nothing
        txtEndUF_ent.CampoRet6 = Nothing
        txtEndUF_ent.CampoRet7 = Nothing
        txtEndUF_ent.CampoRet8 = Nothing
        txtEndUF_ent.CampoRet9 = Nothing
        txtEndUF_ent.ComboWidth = 0
        txtEndUF_ent.Connect = Nothing
        txtEndUF_ent.FlaDesprezaHifen = False
        txtEndUF_ent.FlaNoCursor = False
        txtEndUF_ent.FlaNoMatch = True
        txtEndUF_ent.FlaPesqAvancada = False
        txtEndUF_ent.Location = New System.Drawing.Point(91, 25)
        txtEndUF_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndUF_ent.MaxLeght = 32767
        txtEndUF_ent.Name = "txtEndUF_ent"
        txtEndUF_ent.Size = New System.Drawing.Size(44, 20)
        txtEndUF_ent.SQL = Nothing
        txtEndUF_ent.TabIndex = 40
        '
        'txtEndNom_ent
        '
        txtEndNom_ent.BackColor = System.Drawing.SystemColors.Window
        txtEndNom_ent.CampoCodigo = "CEP8_LOG"
        txtEndNom_ent.CampoPesquisa = "NOME_LOG"
        txtEndNom_ent.CampoRet1 = Nothing
        txtEndNom_ent.CampoRet2 = Nothing
        txtEndNom_ent.CampoRet3 = Nothing
        txtEndNom_ent.CampoRet4 = Nothing
        txtEndNom_ent.CampoRet5 = Nothing
        txtEndNom_ent.CampoRet6 = Nothing
        txtEndNom_ent.CampoRet7 = Nothing
        txtEndNom_ent.CampoRet8 = Nothing
        txtEndNom_ent.CampoRet9 = Nothing
        txtEndNom_ent.ComboWidth = 0
        txtEndNom_ent.Connect = Nothing
        txtEndNom_ent.FlaDesprezaHifen = False
        txtEndNom_ent.FlaNoCursor = False
        txtEndNom_ent.FlaNoMatch = True
        txtEndNom_ent.FlaPesqAvancada = False
        txtEndNom_ent.Location = New System.Drawing.Point(136, 46)
        txtEndNom_ent.Margin = New System.Windows.Forms.Padding(0)
        txtEndNom_ent.MaxLeght = 32767
        txtEndNom_ent.Name = "txtEndNom_ent"
        txtEndNom_ent.Size = New System.Drawing.Size(294, 20)
        txtEndNom_ent.SQL = Nothing
        txtEndNom_ent.TabIndex = 44
        '
        'Tab_end_cob
        '
        Tab_end_cob.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Tab_end_cob.Controls.Add(txtCodCgcCpf_cob)
        Tab_end_cob.Controls.Add(txtEMail_cob)
        Tab_end_cob.Controls.Add(Label17)
        Tab_end_cob.Controls.Add(Label18)
        Tab_end_cob.Controls.Add(Label19)
        Tab_end_cob.Controls.Add(txtEndNum_cob)
        Tab_end_cob.Controls.Add(Label20)
        Tab_end_cob.Controls.Add(txtCodReg_cob)
        Tab_end_cob.Controls.Add(Label21)
        Tab_end_cob.Controls.Add(Label22)
        Tab_end_cob.Controls.Add(txtRazSoc_cob)
        Tab_end_cob.Controls.Add(Label23)
        Tab_end_cob.Controls.Add(txtEndCEP_cob)
        Tab_end_cob.Controls.Add(txtNumTel_cob)
        Tab_end_cob.Controls.Add(Label24)
        Tab_end_cob.Controls.Add(Label25)
        Tab_end_cob.Controls.Add(Label26)
        Tab_end_cob.Controls.Add(Label27)
        Tab_end_cob.Controls.Add(txtNumFax_cob)
        Tab_end_cob.Controls.Add(txtEndLog_cob)
        Tab_end_cob.Controls.Add(Label28)
        Tab_end_cob.Controls.Add(txtEndCid_cob)
        Tab_end_cob.Controls.Add(txtEndBai_cob)
        Tab_end_cob.Controls.Add(txtEndUF_cob)
        Tab_end_cob.Controls.Add(txtEndNom_cob)
        Tab_end_cob.Font = New System.Drawing.Font("Arial", 8.25!)
        Tab_end_cob.ImageIndex = 2
        Tab_end_cob.Location = New System.Drawing.Point(28, 4)
        Tab_end_cob.Name = "Tab_end_cob"
        Tab_end_cob.Size = New System.Drawing.Size(680, 134)
        Tab_end_cob.TabIndex = 2
        Tab_end_cob.ToolTipText = "Endereço de Cobrança"
        '
        'txtCodCgcCpf_cob
        '
        txtCodCgcCpf_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtCodCgcCpf_cob.Location = New System.Drawing.Point(556, 67)
        txtCodCgcCpf_cob.Margin = New System.Windows.Forms.Padding(0)
        txtCodCgcCpf_cob.Mask = "99\.999\.999/9999-99"
        txtCodCgcCpf_cob.Name = "txtCodCgcCpf_cob"
        txtCodCgcCpf_cob.Size = New System.Drawing.Size(119, mColVlrICMS)
        txtCodCgcCpf_cob.TabIndex = 62
        '
        'txtEMail_cob
        '
        txtEMail_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEMail_cob.Location = New System.Drawing.Point(91, 109)
        txtEMail_cob.Margin = New System.Windows.Forms.Padding(0)
        txtEMail_cob.MaxLength = 50
        txtEMail_cob.Name = "txtEMail_cob"
        txtEMail_cob.Size = New System.Drawing.Size(380, mColVlrICMS)
        txtEMail_cob.TabIndex = 63
        '
        'Label17
        '
        Label17.BackColor = System.Drawing.Color.Transparent
        Label17.Location = New System.Drawing.Point(6, 3)
        Label17.Name = "Label17"
        Label17.Size = New System.Drawing.Size(84, mColPDN)
        Label17.TabIndex = 159
        Label17.Text = " Raz. Social"
        Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Label18.BackColor = System.Drawing.Color.Transparent
        Label18.Location = New System.Drawing.Point(136, 24)
        Label18.Name = "Label18"
        Label18.Size = New System.Drawing.Size(76, 20)
        Label18.TabIndex = 162
        Label18.Text = "Cidade"
        Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Label19.BackColor = System.Drawing.Color.Transparent
        Label19.Location = New System.Drawing.Point(431, 24)
        Label19.Name = "Label19"
        Label19.Size = New System.Drawing.Size(39, mColPDN)
        Label19.TabIndex = 163
        Label19.Text = "Bairro"
        Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum_cob
        '
        txtEndNum_cob.BorderStyle = System.Windows.Forms.BorderStyle.None
        txtEndNum_cob.Location = New System.Drawing.Point(471, 46)
        txtEndNum_cob.Margin = New System.Windows.Forms.Padding(0)
        txtEndNum_cob.MaxLength = 30
        txtEndNum_cob.Name = "txtEndNum_cob"
        txtEndNum_cob.Size = New System.Drawing.Size(83, mColVlrICMS)
    End Sub
End Class
