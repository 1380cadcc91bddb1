Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.SayDadosAdic.BackColor = System.Drawing.Color.Transparent
        Me.SayDadosAdic.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SayDadosAdic.ForeColor = System.Drawing.Color.White
        Me.SayDadosAdic.Location = New System.Drawing.Point(3, 2)
        Me.SayDadosAdic.Name = "SayDadosAdic"
        Me.SayDadosAdic.Size = New System.Drawing.Size(102, 13)
        Me.SayDadosAdic.TabIndex = 3
        Me.SayDadosAdic.Text = "Dados adicionais"
        '
        'pnlM2
        '
        Me.pnlM2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlM2.Controls.Add(Me.txtDimQtde)
        Me.pnlM2.Controls.Add(Me.lblGen_26)
        Me.pnlM2.Controls.Add(Me.txtDimensao)
        Me.pnlM2.Controls.Add(Me.lblGen_25)
        Me.pnlM2.Controls.Add(Me.txtVlrMoeda)
        Me.pnlM2.Controls.Add(Me.lblGen_24)
        Me.pnlM2.Location = New System.Drawing.Point(471, 400)
        Me.pnlM2.Name = "pnlM2"
        Me.pnlM2.Size = New System.Drawing.Size(175, 67)
        Me.pnlM2.TabIndex = 1012
        '
        'txtDimQtde
        '
        Me.txtDimQtde.BackColor = System.Drawing.SystemColors.Window
        Me.txtDimQtde.DecimalPlaces = 4
        Me.txtDimQtde.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtDimQtde.InterceptArrowKeys = False
        Me.txtDimQtde.Location = New System.Drawing.Point(93, 42)
        Me.txtDimQtde.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDimQtde.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtDimQtde.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtDimQtde.Name = "txtDimQtde"
        Me.txtDimQtde.ReadOnly = True
        Me.txtDimQtde.Size = New System.Drawing.Size(82, 20)
        Me.txtDimQtde.TabIndex = 110
        Me.txtDimQtde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDimQtde.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblGen_26
        '
        Me.lblGen_26.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_26.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_26.Location = New System.Drawing.Point(3, 44)
        Me.lblGen_26.Name = "lblGen_26"
        Me.lblGen_26.Size = New System.Drawing.Size(83, 14)
        Me.lblGen_26.TabIndex = 109
        Me.lblGen_26.Text = "Qtde p/ Cxa"
        Me.lblGen_26.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDimensao
        '
        Me.txtDimensao.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDimensao.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDimensao.Location = New System.Drawing.Point(93, 22)
        Me.txtDimensao.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDimensao.MaxLength = 40
        Me.txtDimensao.Name = "txtDimensao"
        Me.txtDimensao.Size = New System.Drawing.Size(82, 20)
        Me.txtDimensao.TabIndex = 108
        Me.txtDimensao.TabStop = False
        Me.txtDimensao.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGen_25
        '
        Me.lblGen_25.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_25.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_25.Location = New System.Drawing.Point(3, 24)
        Me.lblGen_25.Name = "lblGen_25"
        Me.lblGen_25.Size = New System.Drawing.Size(83, 14)
        Me.lblGen_25.TabIndex = 107
        Me.lblGen_25.Text = "Dimensão"
        Me.lblGen_25.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtVlrMoeda
        '
        Me.txtVlrMoeda.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrMoeda.DecimalPlaces = 4
        Me.txtVlrMoeda.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrMoeda.InterceptArrowKeys = False
        Me.txtVlrMoeda.Location = New System.Drawing.Point(93, 2)
        Me.txtVlrMoeda.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrMoeda.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrMoeda.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtVlrMoeda.Name = "txtVlrMoeda"
        Me.txtVlrMoeda.ReadOnly = True
        Me.txtVlrMoeda.Size = New System.Drawing.Size(82, 20)
        Me.txtVlrMoeda.TabIndex = 106
        Me.txtVlrMoeda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrMoeda.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblGen_24
        '
        Me.lblGen_24.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_24.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_24.Location = New System.Drawing.Point(3, 4)
        Me.lblGen_24.Name = "lblGen_24"
        Me.lblGen_24.Size = New System.Drawing.Size(83, 14)
        Me.lblGen_24.TabIndex = 105
        Me.lblGen_24.Text = "Valor M² (US)"
        Me.lblGen_24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlModo_1
        '
        Me.pnlModo_1.Controls.Add(Me.cboStatus)
        Me.pnlModo_1.Controls.Add(Me.lblGenerico_16)
        Me.pnlModo_1.Controls.Add(Me.lblGenerico_18)
        Me.pnlModo_1.Controls.Add(Me.lblGenerico_9)
        Me.pnlModo_1.Controls.Add(Me.lblGenerico_21)
        Me.pnlModo_1.Controls.Add(Me.lblGenerico_4)
        Me.pnlModo_1.Controls.Add(Me.txtCodOrc)
        Me.pnlModo_1.Controls.Add(Me.lblGenerico_1)
        Me.pnlModo_1.Location = New System.Drawing.Point(0, 0)
        Me.pnlModo_1.Name = "pnlModo_1"
        Me.pnlModo_1.Size = New System.Drawing.Size(1051, 23)
        Me.pnlModo_1.TabIndex = 40
        '
        'txtEMailNew
        '
        Me.txtEMailNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEMailNew.Location = New System.Drawing.Point(95, 68)
        Me.txtEMailNew.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEMailNew.MaxLength = 255
        Me.txtEMailNew.Name = "txtEMailNew"
        Me.txtEMailNew.Size = New System.Drawing.Size(546, 20)
        Me.txtEMailNew.TabIndex = 36
        '
        'lblEMail
        '
        Me.lblEMail.BackColor = System.Drawing.Color.Transparent
        Me.lblEMail.Location = New System.Drawing.Point(0, 72)
        Me.lblEMail.Name = "lblEMail"
        Me.lblEMail.Size = New System.Drawing.Size(92, 14)
        Me.lblEMail.TabIndex = 119
        Me.lblEMail.Text = "E-Mail"
        Me.lblEMail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabCliente
        '
        Me.tabCliente.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tabCliente.Controls.Add(Me.Tab_end_fat)
        Me.tabCliente.Controls.Add(Me.Tab_end_ent)
        Me.tabCliente.Controls.Add(Me.Tab_end_cob)
        Me.tabCliente.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabCliente.ItemSize = New System.Drawing.Size(24, 24)
        Me.tabCliente.Location = New System.Drawing.Point(5, 9)
        Me.tabCliente.Margin = New System.Windows.Forms.Padding(0)
        Me.tabCliente.Multiline = True
        Me.tabCliente.Name = "tabCliente"
        Me.tabCliente.Padding = New System.Drawing.Point(3, 3)
        Me.tabCliente.SelectedIndex = 0
        Me.tabCliente.Size = New System.Drawing.Size(712, 141)
        Me.tabCliente.TabIndex = 19
        Me.tabCliente.TabStop = False
        '
        'Tab_end_cob
        '
        Me.Tab_end_cob.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Tab_end_cob.Controls.Add(Me.txtCodCgcCpf_cob)
        Me.Tab_end_cob.Controls.Add(Me.Label17)
        Me.Tab_end_cob.Controls.Add(Me.Label18)
        Me.Tab_end_cob.Controls.Add(Me.Label19)
        Me.Tab_end_cob.Controls.Add(Me.txtEndNum_cob)
        Me.Tab_end_cob.Controls.Add(Me.Label20)
        Me.Tab_end_cob.Controls.Add(Me.txtCodReg_cob)
        Me.Tab_end_cob.Controls.Add(Me.Label22)
        Me.Tab_end_cob.Controls.Add(Me.txtRazSoc_cob)
        Me.Tab_end_cob.Controls.Add(Me.Label23)
        Me.Tab_end_cob.Controls.Add(Me.txtEndCEP_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtNumTel_cob)
        Me.Tab_end_cob.Controls.Add(Me.Label24)
        Me.Tab_end_cob.Controls.Add(Me.Label25)
        Me.Tab_end_cob.Controls.Add(Me.Label26)
        Me.Tab_end_cob.Controls.Add(Me.Label27)
        Me.Tab_end_cob.Controls.Add(Me.txtNumFax_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndLog_cob)
        Me.Tab_end_cob.Controls.Add(Me.Label28)
        Me.Tab_end_cob.Controls.Add(Me.txtEndCid_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndBai_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndUF_cob)
        Me.Tab_end_cob.Controls.Add(Me.txtEndNom_cob)
        Me.Tab_end_cob.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Tab_end_cob.ImageIndex = 2
        Me.Tab_end_cob.Location = New System.Drawing.Point(28, 4)
        Me.Tab_end_cob.Name = "Tab_end_cob"
        Me.Tab_end_cob.Size = New System.Drawing.Size(680, 133)
        Me.Tab_end_cob.TabIndex = 2
        Me.Tab_end_cob.ToolTipText = "Endereço de Cobrança"
        '
        'txtEndNom_cob
        '
        Me.txtEndNom_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndNom_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndNom_cob.Size = New System.Drawing.Size(296, 20)
        Me.txtEndNom_cob.SQL = Nothing
        Me.txtEndNom_cob.TabIndex = 57
        '
        'txtEndUF_cob
        '
        Me.txtEndUF_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndUF_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        'txtEndBai_cob
        '
        Me.txtEndBai_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndBai_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndBai_cob.Size = New System.Drawing.Size(204, 20)
        Me.txtEndBai_cob.SQL = Nothing
        Me.txtEndBai_cob.TabIndex = 55
        '
        'txtEndCid_cob
        '
        Me.txtEndCid_cob.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndCid_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndCid_cob.Size = New System.Drawing.Size(219, 20)
        Me.txtEndCid_cob.SQL = Nothing
        Me.txtEndCid_cob.TabIndex = 54
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Location = New System.Drawing.Point(6, 45)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(84, 21)
        Me.Label28.TabIndex = 164
        Me.Label28.Text = "Endereço"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndLog_cob
        '
        Me.txtEndLog_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndLog_cob.Location = New System.Drawing.Point(91, 46)
        Me.txtEndLog_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndLog_cob.MaxLength = 10
        Me.txtEndLog_cob.Name = "txtEndLog_cob"
        Me.txtEndLog_cob.Size = New System.Drawing.Size(44, 20)
        Me.txtEndLog_cob.TabIndex = 56
        '
        'txtNumFax_cob
        '
        Me.txtNumFax_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumFax_cob.Location = New System.Drawing.Point(285, 67)
        Me.txtNumFax_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumFax_cob.MaxLength = 50
        Me.txtNumFax_cob.Name = "txtNumFax_cob"
        Me.txtNumFax_cob.Size = New System.Drawing.Size(185, 20)
        Me.txtNumFax_cob.TabIndex = 61
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Location = New System.Drawing.Point(202, 66)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(82, 20)
        Me.Label27.TabIndex = 168
        Me.Label27.Text = "Fax"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(431, 45)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(39, 20)
        Me.Label26.TabIndex = 165
        Me.Label26.Text = "N°"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Location = New System.Drawing.Point(6, 66)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(84, 21)
        Me.Label25.TabIndex = 167
        Me.Label25.Text = "Telefone"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(555, 45)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(49, 20)
        Me.Label24.TabIndex = 166
        Me.Label24.Text = "CEP"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumTel_cob
        '
        Me.txtNumTel_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumTel_cob.Location = New System.Drawing.Point(91, 67)
        Me.txtNumTel_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumTel_cob.MaxLength = 50
        Me.txtNumTel_cob.Name = "txtNumTel_cob"
        Me.txtNumTel_cob.Size = New System.Drawing.Size(110, 20)
        Me.txtNumTel_cob.TabIndex = 60
        '
        'txtEndCEP_cob
        '
        Me.txtEndCEP_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndCEP_cob.Location = New System.Drawing.Point(605, 46)
        Me.txtEndCEP_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEP_cob.Mask = "00000-999"
        Me.txtEndCEP_cob.Name = "txtEndCEP_cob"
        Me.txtEndCEP_cob.Size = New System.Drawing.Size(70, 20)
        Me.txtEndCEP_cob.TabIndex = 59
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(6, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(84, 21)
        Me.Label23.TabIndex = 161
        Me.Label23.Text = "Estado"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc_cob
        '
        Me.txtRazSoc_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRazSoc_cob.Location = New System.Drawing.Point(91, 4)
        Me.txtRazSoc_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRazSoc_cob.MaxLength = 60
        Me.txtRazSoc_cob.Name = "txtRazSoc_cob"
        Me.txtRazSoc_cob.Size = New System.Drawing.Size(380, 20)
        Me.txtRazSoc_cob.TabIndex = 51
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Location = New System.Drawing.Point(472, 3)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 20)
        Me.Label22.TabIndex = 160
        Me.Label22.Text = "Inscr. Est."
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodReg_cob
        '
        Me.txtCodReg_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodReg_cob.Location = New System.Drawing.Point(547, 4)
        Me.txtCodReg_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodReg_cob.MaxLength = 20
        Me.txtCodReg_cob.Name = "txtCodReg_cob"
        Me.txtCodReg_cob.Size = New System.Drawing.Size(128, 20)
        Me.txtCodReg_cob.TabIndex = 52
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(471, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(84, 20)
        Me.Label20.TabIndex = 158
        Me.Label20.Text = "CNPJ / CPF"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum_cob
        '
        Me.txtEndNum_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndNum_cob.Location = New System.Drawing.Point(471, 46)
        Me.txtEndNum_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNum_cob.MaxLength = 30
        Me.txtEndNum_cob.Name = "txtEndNum_cob"
        Me.txtEndNum_cob.Size = New System.Drawing.Size(83, 20)
        Me.txtEndNum_cob.TabIndex = 58
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(431, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(39, 21)
        Me.Label19.TabIndex = 163
        Me.Label19.Text = "Bairro"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(136, 24)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(76, 20)
        Me.Label18.TabIndex = 162
        Me.Label18.Text = "Cidade"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(6, 3)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(84, 21)
        Me.Label17.TabIndex = 159
        Me.Label17.Text = " Raz. Social"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodCgcCpf_cob
        '
        Me.txtCodCgcCpf_cob.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodCgcCpf_cob.Location = New System.Drawing.Point(556, 67)
        Me.txtCodCgcCpf_cob.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCgcCpf_cob.Mask = "99\.999\.999/9999-99"
        Me.txtCodCgcCpf_cob.Name = "txtCodCgcCpf_cob"
        Me.txtCodCgcCpf_cob.Size = New System.Drawing.Size(119, 20)
        Me.txtCodCgcCpf_cob.TabIndex = 62
        '
        'Tab_end_ent
        '
        Me.Tab_end_ent.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Tab_end_ent.Controls.Add(Me.txtCodCgcCpf_ent)
        Me.Tab_end_ent.Controls.Add(Me.Label2)
        Me.Tab_end_ent.Controls.Add(Me.Label5)
        Me.Tab_end_ent.Controls.Add(Me.Label6)
        Me.Tab_end_ent.Controls.Add(Me.txtEndNum_ent)
        Me.Tab_end_ent.Controls.Add(Me.Label8)
        Me.Tab_end_ent.Controls.Add(Me.txtCodReg_ent)
        Me.Tab_end_ent.Controls.Add(Me.Label10)
        Me.Tab_end_ent.Controls.Add(Me.txtRazSoc_ent)
        Me.Tab_end_ent.Controls.Add(Me.Label11)
        Me.Tab_end_ent.Controls.Add(Me.txtEndCEP_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtNumTel_ent)
        Me.Tab_end_ent.Controls.Add(Me.Label12)
        Me.Tab_end_ent.Controls.Add(Me.Label13)
        Me.Tab_end_ent.Controls.Add(Me.Label14)
        Me.Tab_end_ent.Controls.Add(Me.Label15)
        Me.Tab_end_ent.Controls.Add(Me.txtNumFax_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndLog_ent)
        Me.Tab_end_ent.Controls.Add(Me.Label16)
        Me.Tab_end_ent.Controls.Add(Me.txtEndCid_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndBai_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndUF_ent)
        Me.Tab_end_ent.Controls.Add(Me.txtEndNom_ent)
        Me.Tab_end_ent.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Tab_end_ent.ImageIndex = 1
        Me.Tab_end_ent.Location = New System.Drawing.Point(28, 4)
        Me.Tab_end_ent.Name = "Tab_end_ent"
        Me.Tab_end_ent.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_end_ent.Size = New System.Drawing.Size(680, 133)
        Me.Tab_end_ent.TabIndex = 1
        Me.Tab_end_ent.ToolTipText = "Endereço de Entrega"
        '
        'txtEndNom_ent
        '
        Me.txtEndNom_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndNom_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndNom_ent.Location = New System.Drawing.Point(136, 46)
        Me.txtEndNom_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNom_ent.MaxLeght = 32767
        Me.txtEndNom_ent.Name = "txtEndNom_ent"
        Me.txtEndNom_ent.Size = New System.Drawing.Size(296, 20)
        Me.txtEndNom_ent.SQL = Nothing
        Me.txtEndNom_ent.TabIndex = 44
        '
        'txtEndUF_ent
        '
        Me.txtEndUF_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndUF_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndUF_ent.Location = New System.Drawing.Point(91, 25)
        Me.txtEndUF_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndUF_ent.MaxLeght = 32767
        Me.txtEndUF_ent.Name = "txtEndUF_ent"
        Me.txtEndUF_ent.Size = New System.Drawing.Size(46, 20)
        Me.txtEndUF_ent.SQL = Nothing
        Me.txtEndUF_ent.TabIndex = 40
        '
        'txtEndBai_ent
        '
        Me.txtEndBai_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndBai_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndBai_ent.Location = New System.Drawing.Point(471, 25)
        Me.txtEndBai_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndBai_ent.MaxLeght = 32767
        Me.txtEndBai_ent.Name = "txtEndBai_ent"
        Me.txtEndBai_ent.Size = New System.Drawing.Size(204, 20)
        Me.txtEndBai_ent.SQL = Nothing
        Me.txtEndBai_ent.TabIndex = 42
        '
        'txtEndCid_ent
        '
        Me.txtEndCid_ent.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndCid_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndCid_ent.Location = New System.Drawing.Point(213, 25)
        Me.txtEndCid_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCid_ent.MaxLeght = 32767
        Me.txtEndCid_ent.Name = "txtEndCid_ent"
        Me.txtEndCid_ent.Size = New System.Drawing.Size(219, 20)
        Me.txtEndCid_ent.SQL = Nothing
        Me.txtEndCid_ent.TabIndex = 41
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(6, 45)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(84, 21)
        Me.Label16.TabIndex = 139
        Me.Label16.Text = "Endereço"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndLog_ent
        '
        Me.txtEndLog_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndLog_ent.Location = New System.Drawing.Point(91, 46)
        Me.txtEndLog_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndLog_ent.MaxLength = 10
        Me.txtEndLog_ent.Name = "txtEndLog_ent"
        Me.txtEndLog_ent.Size = New System.Drawing.Size(44, 20)
        Me.txtEndLog_ent.TabIndex = 43
        '
        'txtNumFax_ent
        '
        Me.txtNumFax_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumFax_ent.Location = New System.Drawing.Point(285, 67)
        Me.txtNumFax_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumFax_ent.MaxLength = 50
        Me.txtNumFax_ent.Name = "txtNumFax_ent"
        Me.txtNumFax_ent.Size = New System.Drawing.Size(185, 20)
        Me.txtNumFax_ent.TabIndex = 48
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(202, 66)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(82, 20)
        Me.Label15.TabIndex = 143
        Me.Label15.Text = "Fax"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(431, 45)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(39, 20)
        Me.Label14.TabIndex = 140
        Me.Label14.Text = "N°"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(6, 66)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(84, 21)
        Me.Label13.TabIndex = 142
        Me.Label13.Text = "Telefone"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(555, 45)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(49, 20)
        Me.Label12.TabIndex = 141
        Me.Label12.Text = "CEP"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumTel_ent
        '
        Me.txtNumTel_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumTel_ent.Location = New System.Drawing.Point(91, 67)
        Me.txtNumTel_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumTel_ent.MaxLength = 50
        Me.txtNumTel_ent.Name = "txtNumTel_ent"
        Me.txtNumTel_ent.Size = New System.Drawing.Size(110, 20)
        Me.txtNumTel_ent.TabIndex = 47
        '
        'txtEndCEP_ent
        '
        Me.txtEndCEP_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndCEP_ent.Location = New System.Drawing.Point(605, 46)
        Me.txtEndCEP_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEP_ent.Mask = "00000-999"
        Me.txtEndCEP_ent.Name = "txtEndCEP_ent"
        Me.txtEndCEP_ent.Size = New System.Drawing.Size(70, 20)
        Me.txtEndCEP_ent.TabIndex = 46
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(6, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(84, 21)
        Me.Label11.TabIndex = 136
        Me.Label11.Text = "Estado"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc_ent
        '
        Me.txtRazSoc_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRazSoc_ent.Location = New System.Drawing.Point(91, 4)
        Me.txtRazSoc_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRazSoc_ent.MaxLength = 60
        Me.txtRazSoc_ent.Name = "txtRazSoc_ent"
        Me.txtRazSoc_ent.Size = New System.Drawing.Size(380, 20)
        Me.txtRazSoc_ent.TabIndex = 38
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(472, 3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 20)
        Me.Label10.TabIndex = 135
        Me.Label10.Text = "Inscr. Est."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodReg_ent
        '
        Me.txtCodReg_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodReg_ent.Location = New System.Drawing.Point(547, 4)
        Me.txtCodReg_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodReg_ent.MaxLength = 20
        Me.txtCodReg_ent.Name = "txtCodReg_ent"
        Me.txtCodReg_ent.Size = New System.Drawing.Size(128, 20)
        Me.txtCodReg_ent.TabIndex = 39
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(471, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 20)
        Me.Label8.TabIndex = 133
        Me.Label8.Text = "CNPJ / CPF"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum_ent
        '
        Me.txtEndNum_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndNum_ent.Location = New System.Drawing.Point(471, 46)
        Me.txtEndNum_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNum_ent.MaxLength = 30
        Me.txtEndNum_ent.Name = "txtEndNum_ent"
        Me.txtEndNum_ent.Size = New System.Drawing.Size(83, 20)
        Me.txtEndNum_ent.TabIndex = 45
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(431, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 21)
        Me.Label6.TabIndex = 138
        Me.Label6.Text = "Bairro"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(136, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 20)
        Me.Label5.TabIndex = 137
        Me.Label5.Text = "Cidade"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(6, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 21)
        Me.Label2.TabIndex = 134
        Me.Label2.Text = " Raz. Social"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodCgcCpf_ent
        '
        Me.txtCodCgcCpf_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodCgcCpf_ent.Location = New System.Drawing.Point(556, 67)
        Me.txtCodCgcCpf_ent.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCgcCpf_ent.Mask = "99\.999\.999/9999-99"
        Me.txtCodCgcCpf_ent.Name = "txtCodCgcCpf_ent"
        Me.txtCodCgcCpf_ent.Size = New System.Drawing.Size(119, 20)
        Me.txtCodCgcCpf_ent.TabIndex = 49
        '
        'Tab_end_fat
        '
        Me.Tab_end_fat.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.Tab_end_fat.Controls.Add(Me.txtNomAtv)
        Me.Tab_end_fat.Controls.Add(Me.txtCodAtv)
        Me.Tab_end_fat.Controls.Add(Me.lblGen_1)
        Me.Tab_end_fat.Controls.Add(Me.txtDDD)
        Me.Tab_end_fat.Controls.Add(Me.lblRazSoc)
        Me.Tab_end_fat.Controls.Add(Me.txtObs)
        Me.Tab_end_fat.Controls.Add(Me.cmdDetObs)
        Me.Tab_end_fat.Controls.Add(Me.ComboBox1)
        Me.Tab_end_fat.Controls.Add(Me.txtCodVend)
        Me.Tab_end_fat.Controls.Add(Me.lblCidade)
        Me.Tab_end_fat.Controls.Add(Me.txtNomVend)
        Me.Tab_end_fat.Controls.Add(Me.txtEndBai)
        Me.Tab_end_fat.Controls.Add(Me.lblBairro)
        Me.Tab_end_fat.Controls.Add(Me.txtEndNum)
        Me.Tab_end_fat.Controls.Add(Me.lblCGCCPF)
        Me.Tab_end_fat.Controls.Add(Me.txtCodReg)
        Me.Tab_end_fat.Controls.Add(Me.lblInscEst)
        Me.Tab_end_fat.Controls.Add(Me.txtRazSoc)
        Me.Tab_end_fat.Controls.Add(Me.lblRegTrib)
        Me.Tab_end_fat.Controls.Add(Me.txtEndUF)
        Me.Tab_end_fat.Controls.Add(Me.cboRegTrib)
        Me.Tab_end_fat.Controls.Add(Me.lblUF)
        Me.Tab_end_fat.Controls.Add(Me.lblObs)
        Me.Tab_end_fat.Controls.Add(Me.txtEndCEP)
        Me.Tab_end_fat.Controls.Add(Me.txtNumTel)
        Me.Tab_end_fat.Controls.Add(Me.lblCep)
        Me.Tab_end_fat.Controls.Add(Me.lblTelefone)
        Me.Tab_end_fat.Controls.Add(Me.Label3)
        Me.Tab_end_fat.Controls.Add(Me.lblFax)
        Me.Tab_end_fat.Controls.Add(Me.txtEndNom)
        Me.Tab_end_fat.Controls.Add(Me.txtNumFax)
        Me.Tab_end_fat.Controls.Add(Me.txtEndLog)
        Me.Tab_end_fat.Controls.Add(Me.lblEndereco)
        Me.Tab_end_fat.Controls.Add(Me.lblPais)
        Me.Tab_end_fat.Controls.Add(Me.txtSuframa)
        Me.Tab_end_fat.Controls.Add(Me.txtCodCgcCpf)
        Me.Tab_end_fat.Controls.Add(Me.txtEndCid)
        Me.Tab_end_fat.Controls.Add(Me.txtCodPai)
        Me.Tab_end_fat.Controls.Add(Me.txtEndPai)
        Me.Tab_end_fat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tab_end_fat.ImageIndex = 0
        Me.Tab_end_fat.Location = New System.Drawing.Point(28, 4)
        Me.Tab_end_fat.Name = "Tab_end_fat"
        Me.Tab_end_fat.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_end_fat.Size = New System.Drawing.Size(680, 133)
        Me.Tab_end_fat.TabIndex = 0
        Me.Tab_end_fat.ToolTipText = "Endereço de Faturamento"
        '
        'txtEndPai
        '
        Me.txtEndPai.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndPai.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndPai.Location = New System.Drawing.Point(266, 25)
        Me.txtEndPai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndPai.MaxLeght = 32767
        Me.txtEndPai.Name = "txtEndPai"
        Me.txtEndPai.Size = New System.Drawing.Size(129, 20)
        Me.txtEndPai.SQL = "SELECT * FROM SysPais ORDER BY NomPais"
        Me.txtEndPai.TabIndex = 22
        Me.txtEndPai.Visible = False
        '
        'txtCodPai
        '
        Me.txtCodPai.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodPai.Location = New System.Drawing.Point(213, 25)
        Me.txtCodPai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodPai.MaxLength = 10
        Me.txtCodPai.Name = "txtCodPai"
        Me.txtCodPai.Size = New System.Drawing.Size(52, 20)
        Me.txtCodPai.TabIndex = 21
        Me.txtCodPai.Visible = False
        '
        'txtEndCid
        '
        Me.txtEndCid.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndCid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndCid.Location = New System.Drawing.Point(213, 25)
        Me.txtEndCid.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCid.MaxLeght = 32767
        Me.txtEndCid.Name = "txtEndCid"
        Me.txtEndCid.Size = New System.Drawing.Size(217, 20)
        Me.txtEndCid.SQL = Nothing
        Me.txtEndCid.TabIndex = 23
        '
        'txtCodCgcCpf
        '
        Me.txtCodCgcCpf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtCodCgcCpf.Location = New System.Drawing.Point(556, 67)
        Me.txtCodCgcCpf.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCgcCpf.Mask = "99\.999\.999/9999-99"
        Me.txtCodCgcCpf.Name = "txtCodCgcCpf"
        Me.txtCodCgcCpf.Size = New System.Drawing.Size(119, 13)
        Me.txtCodCgcCpf.TabIndex = 31
        '
        'txtSuframa
        '
        Me.txtSuframa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSuframa.Location = New System.Drawing.Point(556, 67)
        Me.txtSuframa.Margin = New System.Windows.Forms.Padding(0)
        Me.txtSuframa.MaxLength = 50
        Me.txtSuframa.Name = "txtSuframa"
        Me.txtSuframa.Size = New System.Drawing.Size(119, 20)
        Me.txtSuframa.TabIndex = 32
        '
        'lblPais
        '
        Me.lblPais.BackColor = System.Drawing.Color.Transparent
        Me.lblPais.Location = New System.Drawing.Point(136, 24)
        Me.lblPais.Name = "lblPais"
        Me.lblPais.Size = New System.Drawing.Size(76, 20)
        Me.lblPais.TabIndex = 124
        Me.lblPais.Text = "País"
        Me.lblPais.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPais.Visible = False
        '
        'lblEndereco
        '
        Me.lblEndereco.BackColor = System.Drawing.Color.Transparent
        Me.lblEndereco.Location = New System.Drawing.Point(6, 45)
        Me.lblEndereco.Name = "lblEndereco"
        Me.lblEndereco.Size = New System.Drawing.Size(84, 21)
        Me.lblEndereco.TabIndex = 101
        Me.lblEndereco.Text = "Endereço"
        Me.lblEndereco.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndLog
        '
        Me.txtEndLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndLog.Location = New System.Drawing.Point(91, 46)
        Me.txtEndLog.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndLog.MaxLength = 50
        Me.txtEndLog.Name = "txtEndLog"
        Me.txtEndLog.Size = New System.Drawing.Size(44, 20)
        Me.txtEndLog.TabIndex = 25
        '
        'txtNumFax
        '
        Me.txtNumFax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumFax.Location = New System.Drawing.Point(285, 67)
        Me.txtNumFax.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumFax.MaxLength = 50
        Me.txtNumFax.Name = "txtNumFax"
        Me.txtNumFax.Size = New System.Drawing.Size(185, 20)
        Me.txtNumFax.TabIndex = 30
        '
        'txtEndNom
        '
        Me.txtEndNom.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndNom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndNom.Location = New System.Drawing.Point(136, 46)
        Me.txtEndNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNom.MaxLeght = 32767
        Me.txtEndNom.Name = "txtEndNom"
        Me.txtEndNom.Size = New System.Drawing.Size(296, 18)
        Me.txtEndNom.SQL = Nothing
        Me.txtEndNom.TabIndex = 26
        '
        'lblFax
        '
        Me.lblFax.BackColor = System.Drawing.Color.Transparent
        Me.lblFax.Location = New System.Drawing.Point(202, 66)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(82, 20)
        Me.lblFax.TabIndex = 110
        Me.lblFax.Text = "Fax"
        Me.lblFax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(431, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 20)
        Me.Label3.TabIndex = 104
        Me.Label3.Text = "N°"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTelefone
        '
        Me.lblTelefone.BackColor = System.Drawing.Color.Transparent
        Me.lblTelefone.Location = New System.Drawing.Point(6, 66)
        Me.lblTelefone.Name = "lblTelefone"
        Me.lblTelefone.Size = New System.Drawing.Size(84, 21)
        Me.lblTelefone.TabIndex = 108
        Me.lblTelefone.Text = "Telefone"
        Me.lblTelefone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCep
        '
        Me.lblCep.BackColor = System.Drawing.Color.Transparent
        Me.lblCep.Location = New System.Drawing.Point(555, 45)
        Me.lblCep.Name = "lblCep"
        Me.lblCep.Size = New System.Drawing.Size(49, 20)
        Me.lblCep.TabIndex = 106
        Me.lblCep.Text = "CEP"
        Me.lblCep.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumTel
        '
        Me.txtNumTel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumTel.Location = New System.Drawing.Point(129, 67)
        Me.txtNumTel.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumTel.MaxLength = 50
        Me.txtNumTel.Name = "txtNumTel"
        Me.txtNumTel.Size = New System.Drawing.Size(125, 20)
        Me.txtNumTel.TabIndex = 29
        '
        'txtEndCEP
        '
        Me.txtEndCEP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndCEP.Location = New System.Drawing.Point(605, 46)
        Me.txtEndCEP.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndCEP.Mask = "00000-999"
        Me.txtEndCEP.Name = "txtEndCEP"
        Me.txtEndCEP.Size = New System.Drawing.Size(70, 20)
        Me.txtEndCEP.TabIndex = 28
        '
        'lblObs
        '
        Me.lblObs.BackColor = System.Drawing.Color.Transparent
        Me.lblObs.Location = New System.Drawing.Point(202, 87)
        Me.lblObs.Name = "lblObs"
        Me.lblObs.Size = New System.Drawing.Size(82, 20)
        Me.lblObs.TabIndex = 116
        Me.lblObs.Text = "Observação"
        Me.lblObs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUF
        '
        Me.lblUF.BackColor = System.Drawing.Color.Transparent
        Me.lblUF.Location = New System.Drawing.Point(6, 24)
        Me.lblUF.Name = "lblUF"
        Me.lblUF.Size = New System.Drawing.Size(84, 21)
        Me.lblUF.TabIndex = 93
        Me.lblUF.Text = "Estado"
        Me.lblUF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboRegTrib
        '
        Me.cboRegTrib.BackColor = System.Drawing.SystemColors.Window
        Me.cboRegTrib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegTrib.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboRegTrib.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRegTrib.FormattingEnabled = True
        Me.cboRegTrib.Items.AddRange(New Object() {"Normal", "Não Contribuinte", "Zona Franca", "Simples Nacional"})
        Me.cboRegTrib.Location = New System.Drawing.Point(91, 87)
        Me.cboRegTrib.Margin = New System.Windows.Forms.Padding(0)
        Me.cboRegTrib.Name = "cboRegTrib"
        Me.cboRegTrib.Size = New System.Drawing.Size(110, 20)
        Me.cboRegTrib.TabIndex = 33
        '
        'txtEndUF
        '
        Me.txtEndUF.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndUF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtEndUF.Location = New System.Drawing.Point(91, 25)
        Me.txtEndUF.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndUF.MaxLeght = 32767
        Me.txtEndUF.Name = "txtEndUF"
        Me.txtEndUF.Size = New System.Drawing.Size(44, 20)
        Me.txtEndUF.SQL = Nothing
        Me.txtEndUF.TabIndex = 20
        '
        'lblRegTrib
        '
        Me.lblRegTrib.BackColor = System.Drawing.Color.Transparent
        Me.lblRegTrib.Location = New System.Drawing.Point(6, 87)
        Me.lblRegTrib.Name = "lblRegTrib"
        Me.lblRegTrib.Size = New System.Drawing.Size(84, 21)
        Me.lblRegTrib.TabIndex = 114
        Me.lblRegTrib.Text = "Reg. Trib"
        Me.lblRegTrib.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRazSoc
        '
        Me.txtRazSoc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRazSoc.Location = New System.Drawing.Point(91, 4)
        Me.txtRazSoc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRazSoc.MaxLength = 60
        Me.txtRazSoc.Name = "txtRazSoc"
        Me.txtRazSoc.Size = New System.Drawing.Size(381, 20)
        Me.txtRazSoc.TabIndex = 18
        '
        'lblInscEst
        '
        Me.lblInscEst.BackColor = System.Drawing.Color.Transparent
        Me.lblInscEst.Location = New System.Drawing.Point(472, 3)
        Me.lblInscEst.Name = "lblInscEst"
        Me.lblInscEst.Size = New System.Drawing.Size(74, 20)
        Me.lblInscEst.TabIndex = 91
        Me.lblInscEst.Text = "Inscr. Est."
        Me.lblInscEst.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodReg
        '
        Me.txtCodReg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodReg.Location = New System.Drawing.Point(547, 4)
        Me.txtCodReg.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodReg.MaxLength = 20
        Me.txtCodReg.Name = "txtCodReg"
        Me.txtCodReg.Size = New System.Drawing.Size(128, 20)
        Me.txtCodReg.TabIndex = 19
        '
        'lblCGCCPF
        '
        Me.lblCGCCPF.BackColor = System.Drawing.Color.Transparent
        Me.lblCGCCPF.Location = New System.Drawing.Point(471, 66)
        Me.lblCGCCPF.Name = "lblCGCCPF"
        Me.lblCGCCPF.Size = New System.Drawing.Size(84, 20)
        Me.lblCGCCPF.TabIndex = 84
        Me.lblCGCCPF.Text = "CNPJ / CPF"
        Me.lblCGCCPF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndNum
        '
        Me.txtEndNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEndNum.Location = New System.Drawing.Point(471, 46)
        Me.txtEndNum.Margin = New System.Windows.Forms.Padding(0)
        Me.txtEndNum.MaxLength = 30
        Me.txtEndNum.Name = "txtEndNum"
        Me.txtEndNum.Size = New System.Drawing.Size(83, 20)
        Me.txtEndNum.TabIndex = 27
        '
        'lblBairro
        '
        Me.lblBairro.BackColor = System.Drawing.Color.Transparent
        Me.lblBairro.Location = New System.Drawing.Point(431, 24)
        Me.lblBairro.Name = "lblBairro"
        Me.lblBairro.Size = New System.Drawing.Size(39, 21)
        Me.lblBairro.TabIndex = 96
        Me.lblBairro.Text = "Bairro"
        Me.lblBairro.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEndBai
        '
        Me.txtEndBai.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndBai.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
    End Sub

End Class
