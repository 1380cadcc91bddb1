Partial Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        '
        'txtVlrCobrado
        '
        Me.txtVlrCobrado.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtTotalFat
        '
        Me.txtTotalFat.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.txtTotalFat.DecimalPlaces = 2
        Me.txtTotalFat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalFat.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTotalFat.InterceptArrowKeys = False
        Me.txtTotalFat.Location = New System.Drawing.Point(208, 177)
        Me.txtTotalFat.Margin = New System.Windows.Forms.Padding(0)
        Me.txtTotalFat.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.txtTotalFat.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.txtTotalFat.Name = "txtTotalFat"
        Me.txtTotalFat.ReadOnly = True
        Me.txtTotalFat.Size = New System.Drawing.Size(82, 20)
        Me.txtTotalFat.TabIndex = 200
        Me.txtTotalFat.TabStop = False
        Me.txtTotalFat.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'sayPerc_0
        '
        Me.sayPerc_0.Location = New System.Drawing.Point(277, 3)
        Me.sayPerc_0.Name = "sayPerc_0"
        Me.sayPerc_0.Size = New System.Drawing.Size(mColIDS, 20)
        Me.sayPerc_0.TabIndex = 200
        Me.sayPerc_0.Text = "%"
        Me.sayPerc_0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tab_ext_importa
        '
        Me.tab_ext_importa.BackColor = System.Drawing.Color.Honeydew
        Me.tab_ext_importa.Controls.Add(Me.lblImp_0)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_2)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_3)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_17)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_18)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_20)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_4)
        Me.tab_ext_importa.Controls.Add(Me.txtFreEndUf_1)
        Me.tab_ext_importa.Controls.Add(Me.txtImpNumDI)
        Me.tab_ext_importa.Controls.Add(Me.txtImpCodExp_0)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_1)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_5)
        Me.tab_ext_importa.Controls.Add(Me.txtImpLocDes_0)
        Me.tab_ext_importa.Controls.Add(Me.cboImporta_0)
        Me.tab_ext_importa.Controls.Add(Me.cboImporta_1)
        Me.tab_ext_importa.Controls.Add(Me.txtFreEndUf_4)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_6)
        Me.tab_ext_importa.Controls.Add(Me.txtImpCodExp_1)
        Me.tab_ext_importa.Controls.Add(Me.txtImpDtaDI)
        Me.tab_ext_importa.Controls.Add(Me.txtImpDtaDes)
        Me.tab_ext_importa.Controls.Add(Me.txtFreEndUf_3)
        Me.tab_ext_importa.Controls.Add(Me.lblImp_19)
        Me.tab_ext_importa.Controls.Add(Me.CmdImpAdi)
        Me.tab_ext_importa.Location = New System.Drawing.Point(4, mColDET)
        Me.tab_ext_importa.Name = "tab_ext_importa"
        Me.tab_ext_importa.Size = New System.Drawing.Size(295, 202)
        Me.tab_ext_importa.TabIndex = 2
        Me.tab_ext_importa.Text = "Importação"
        '
        'lblImp_0
        '
        Me.lblImp_0.Location = New System.Drawing.Point(8, 5)
        Me.lblImp_0.Name = "lblImp_0"
        Me.lblImp_0.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_0.TabIndex = 31
        Me.lblImp_0.Text = " N° DI"
        Me.lblImp_0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_2
        '
        Me.lblImp_2.Location = New System.Drawing.Point(8, 27)
        Me.lblImp_2.Name = "lblImp_2"
        Me.lblImp_2.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_2.TabIndex = 32
        Me.lblImp_2.Text = "Loc Desemb"
        Me.lblImp_2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_3
        '
        Me.lblImp_3.Location = New System.Drawing.Point(8, 49)
        Me.lblImp_3.Name = "lblImp_3"
        Me.lblImp_3.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_3.TabIndex = 33
        Me.lblImp_3.Text = "UF"
        Me.lblImp_3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_17
        '
        Me.lblImp_17.Location = New System.Drawing.Point(8, 71)
        Me.lblImp_17.Name = "lblImp_17"
        Me.lblImp_17.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_17.TabIndex = 34
        Me.lblImp_17.Text = "Via Transp"
        Me.lblImp_17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_18
        '
        Me.lblImp_18.Location = New System.Drawing.Point(8, 93)
        Me.lblImp_18.Name = "lblImp_18"
        Me.lblImp_18.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_18.TabIndex = gcTopoSpread
        Me.lblImp_18.Text = "Intermédiário"
        Me.lblImp_18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_20
        '
        Me.lblImp_20.Location = New System.Drawing.Point(8, 115)
        Me.lblImp_20.Name = "lblImp_20"
        Me.lblImp_20.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_20.TabIndex = 36
        Me.lblImp_20.Text = "CNPJ"
        Me.lblImp_20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_4
        '
        Me.lblImp_4.Location = New System.Drawing.Point(8, 137)
        Me.lblImp_4.Name = "lblImp_4"
        Me.lblImp_4.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_4.TabIndex = 37
        Me.lblImp_4.Text = "Cod.Export"
        Me.lblImp_4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFreEndUf_1
        '
        Me.txtFreEndUf_1.Location = New System.Drawing.Point(92, 49)
        Me.txtFreEndUf_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf_1.MaxLength = 2
        Me.txtFreEndUf_1.Name = "txtFreEndUf_1"
        Me.txtFreEndUf_1.Size = New System.Drawing.Size(40, 20)
        Me.txtFreEndUf_1.TabIndex = 42
        '
        'txtImpNumDI
        '
        Me.txtImpNumDI.Location = New System.Drawing.Point(92, 5)
        Me.txtImpNumDI.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpNumDI.MaxLength = mColICM
        Me.txtImpNumDI.Name = "txtImpNumDI"
        Me.txtImpNumDI.Size = New System.Drawing.Size(72, 20)
        Me.txtImpNumDI.TabIndex = 39
        '
        'txtImpCodExp_0
        '
        Me.txtImpCodExp_0.Location = New System.Drawing.Point(92, 137)
        Me.txtImpCodExp_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpCodExp_0.MaxLength = 60
        Me.txtImpCodExp_0.Name = "txtImpCodExp_0"
        Me.txtImpCodExp_0.Size = New System.Drawing.Size(72, 20)
        Me.txtImpCodExp_0.TabIndex = 48
        '
        'lblImp_1
        '
        Me.lblImp_1.Location = New System.Drawing.Point(167, 5)
        Me.lblImp_1.Name = "lblImp_1"
        Me.lblImp_1.Size = New System.Drawing.Size(40, mColICMST)
        Me.lblImp_1.TabIndex = 41
        Me.lblImp_1.Text = "Data"
        Me.lblImp_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_5
        '
        Me.lblImp_5.Location = New System.Drawing.Point(167, 49)
        Me.lblImp_5.Name = "lblImp_5"
        Me.lblImp_5.Size = New System.Drawing.Size(40, mColICMST)
        Me.lblImp_5.TabIndex = 42
        Me.lblImp_5.Text = "Data"
        Me.lblImp_5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtImpLocDes_0
        '
        Me.txtImpLocDes_0.Location = New System.Drawing.Point(92, 27)
        Me.txtImpLocDes_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpLocDes_0.MaxLength = 60
        Me.txtImpLocDes_0.Name = "txtImpLocDes_0"
        Me.txtImpLocDes_0.Size = New System.Drawing.Size(196, 20)
        Me.txtImpLocDes_0.TabIndex = 41
        '
        'cboImporta_0
        '
        Me.cboImporta_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImporta_0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboImporta_0.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboImporta_0.FormattingEnabled = True
        Me.cboImporta_0.Items.AddRange(New Object() {"(selecione)", "Marítima", "Fluvial", "lacustre", "Aérea", "Postal", "Ferroviária", "Rodoviária", "Conduto / Rede Transm", "Meios Próprios", "Ent/Saída ficta", "Courier", "HandCarry"})
        Me.cboImporta_0.Location = New System.Drawing.Point(92, 71)
        Me.cboImporta_0.Margin = New System.Windows.Forms.Padding(0)
        Me.cboImporta_0.Name = "cboImporta_0"
        Me.cboImporta_0.Size = New System.Drawing.Size(196, 20)
        Me.cboImporta_0.TabIndex = 44
        '
        'cboImporta_1
        '
        Me.cboImporta_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImporta_1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboImporta_1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboImporta_1.FormattingEnabled = True
        Me.cboImporta_1.Items.AddRange(New Object() {"por conta própria", "por conta e ordem", "por encomenda"})
        Me.cboImporta_1.Location = New System.Drawing.Point(92, 93)
        Me.cboImporta_1.Margin = New System.Windows.Forms.Padding(0)
        Me.cboImporta_1.Name = "cboImporta_1"
        Me.cboImporta_1.Size = New System.Drawing.Size(196, 20)
        Me.cboImporta_1.TabIndex = 45
        '
        'txtFreEndUf_4
        '
        Me.txtFreEndUf_4.Location = New System.Drawing.Point(92, 115)
        Me.txtFreEndUf_4.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf_4.MaxLength = mColIDS
        Me.txtFreEndUf_4.Name = "txtFreEndUf_4"
        Me.txtFreEndUf_4.Size = New System.Drawing.Size(118, 20)
        Me.txtFreEndUf_4.TabIndex = 46
        '
        'lblImp_6
        '
        Me.lblImp_6.Location = New System.Drawing.Point(8, 159)
        Me.lblImp_6.Name = "lblImp_6"
        Me.lblImp_6.Size = New System.Drawing.Size(72, 20)
        Me.lblImp_6.TabIndex = 48
        Me.lblImp_6.Text = "Cod.Fabric"
        Me.lblImp_6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtImpCodExp_1
        '
        Me.txtImpCodExp_1.Location = New System.Drawing.Point(92, 159)
        Me.txtImpCodExp_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpCodExp_1.MaxLength = 60
        Me.txtImpCodExp_1.Name = "txtImpCodExp_1"
        Me.txtImpCodExp_1.Size = New System.Drawing.Size(72, 20)
        Me.txtImpCodExp_1.TabIndex = 49
        '
        'txtImpDtaDI
        '
        Me.txtImpDtaDI.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtImpDtaDI.Location = New System.Drawing.Point(210, 5)
        Me.txtImpDtaDI.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpDtaDI.Name = "txtImpDtaDI"
        Me.txtImpDtaDI.Size = New System.Drawing.Size(77, 20)
        Me.txtImpDtaDI.TabIndex = 40
        '
        'txtImpDtaDes
        '
        Me.txtImpDtaDes.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtImpDtaDes.Location = New System.Drawing.Point(210, 49)
        Me.txtImpDtaDes.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpDtaDes.Name = "txtImpDtaDes"
        Me.txtImpDtaDes.Size = New System.Drawing.Size(77, 20)
        Me.txtImpDtaDes.TabIndex = 43
        '
        'txtFreEndUf_3
        '
        Me.txtFreEndUf_3.Location = New System.Drawing.Point(246, 115)
        Me.txtFreEndUf_3.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf_3.MaxLength = 2
        Me.txtFreEndUf_3.Name = "txtFreEndUf_3"
        Me.txtFreEndUf_3.Size = New System.Drawing.Size(42, 20)
        Me.txtFreEndUf_3.TabIndex = 47
        '
        'lblImp_19
        '
        Me.lblImp_19.Location = New System.Drawing.Point(213, 115)
        Me.lblImp_19.Name = "lblImp_19"
        Me.lblImp_19.Size = New System.Drawing.Size(30, mColICMST)
        Me.lblImp_19.TabIndex = 47
        Me.lblImp_19.Text = "UF"
        Me.lblImp_19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmdImpAdi
        '
        Me.CmdImpAdi.Location = New System.Drawing.Point(210, 159)
        Me.CmdImpAdi.Margin = New System.Windows.Forms.Padding(0)
        Me.CmdImpAdi.Name = "CmdImpAdi"
        Me.CmdImpAdi.Size = New System.Drawing.Size(75, mColDET)
        Me.CmdImpAdi.TabIndex = 50
        Me.CmdImpAdi.Text = "Adições"
        Me.CmdImpAdi.UseVisualStyleBackColor = True
        '
        'tab_ext_exporta
        '
        Me.tab_ext_exporta.BackColor = System.Drawing.Color.Azure
        Me.tab_ext_exporta.Controls.Add(Me.lblImp_8)
        Me.tab_ext_exporta.Controls.Add(Me.lblImp_7)
        Me.tab_ext_exporta.Controls.Add(Me.txtFreEndUf_2)
        Me.tab_ext_exporta.Controls.Add(Me.txtImpLocDes_1)
        Me.tab_ext_exporta.Location = New System.Drawing.Point(4, mColDET)
        Me.tab_ext_exporta.Name = "tab_ext_exporta"
        Me.tab_ext_exporta.Size = New System.Drawing.Size(295, 202)
        Me.tab_ext_exporta.TabIndex = 3
        Me.tab_ext_exporta.Text = "Exportação"
        '
        'lblImp_8
        '
        Me.lblImp_8.Location = New System.Drawing.Point(6, 22)
        Me.lblImp_8.Name = "lblImp_8"
        Me.lblImp_8.Size = New System.Drawing.Size(72, mColICMST)
        Me.lblImp_8.TabIndex = mColICMST
        Me.lblImp_8.Text = "Local Embarq"
        Me.lblImp_8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImp_7
        '
        Me.lblImp_7.Location = New System.Drawing.Point(6, 45)
        Me.lblImp_7.Name = "lblImp_7"
        Me.lblImp_7.Size = New System.Drawing.Size(72, mColICMST)
        Me.lblImp_7.TabIndex = 20
        Me.lblImp_7.Text = "UF Embarq"
        Me.lblImp_7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFreEndUf_2
        '
        Me.txtFreEndUf_2.Location = New System.Drawing.Point(90, 45)
        Me.txtFreEndUf_2.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf_2.MaxLength = 2
        Me.txtFreEndUf_2.Name = "txtFreEndUf_2"
        Me.txtFreEndUf_2.Size = New System.Drawing.Size(40, 20)
        Me.txtFreEndUf_2.TabIndex = mColDET
        '
        'txtImpLocDes_1
        '
        Me.txtImpLocDes_1.Location = New System.Drawing.Point(90, 22)
        Me.txtImpLocDes_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtImpLocDes_1.MaxLength = 60
        Me.txtImpLocDes_1.Name = "txtImpLocDes_1"
        Me.txtImpLocDes_1.Size = New System.Drawing.Size(196, 20)
        Me.txtImpLocDes_1.TabIndex = 22
        '
        'pnlEmpNome
        '
        Me.pnlEmpNome.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.pnlEmpNome.Controls.Add(Me.lblgen_15)
        Me.pnlEmpNome.Location = New System.Drawing.Point(3, 2)
        Me.pnlEmpNome.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlEmpNome.Name = "pnlEmpNome"
        Me.pnlEmpNome.Size = New System.Drawing.Size(1018, mColIDS)
        Me.pnlEmpNome.TabIndex = mColVlrICMS
        '
        'lblgen_15
        '
        Me.lblgen_15.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblgen_15.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_15.ForeColor = System.Drawing.Color.Gray
        Me.lblgen_15.Location = New System.Drawing.Point(0, 0)
        Me.lblgen_15.Margin = New System.Windows.Forms.Padding(3)
        Me.lblgen_15.Name = "lblgen_15"
        Me.lblgen_15.Size = New System.Drawing.Size(1018, mColIDS)
        Me.lblgen_15.TabIndex = 0
        Me.lblgen_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlObsCom
        '
        Me.pnlObsCom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pnlObsCom.Controls.Add(Me.cmdFechaObsCom)
        Me.pnlObsCom.Controls.Add(Me.txtObsCom)
        Me.pnlObsCom.Location = New System.Drawing.Point(100, -108)
        Me.pnlObsCom.Name = "pnlObsCom"
        Me.pnlObsCom.Size = New System.Drawing.Size(215, 98)
        Me.pnlObsCom.TabIndex = 112
        '
        'cmdFechaObsCom
        '
        Me.cmdFechaObsCom.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdFechaObsCom.FlatAppearance.BorderSize = 0
        Me.cmdFechaObsCom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFechaObsCom.Location = New System.Drawing.Point(192, 0)
        Me.cmdFechaObsCom.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdFechaObsCom.Name = "cmdFechaObsCom"
        Me.cmdFechaObsCom.Size = New System.Drawing.Size(20, 22)
        Me.cmdFechaObsCom.TabIndex = 4
        Me.cmdFechaObsCom.UseVisualStyleBackColor = True
        '
        'txtObsCom
        '
        Me.txtObsCom.Location = New System.Drawing.Point(3, 25)
        Me.txtObsCom.Multiline = True
        Me.txtObsCom.Name = "txtObsCom"
        Me.txtObsCom.Size = New System.Drawing.Size(209, 70)
        Me.txtObsCom.TabIndex = 0
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlComando.Controls.Add(Me.cmdAddCopy)
        Me.pnlComando.Controls.Add(Me.cmdGerPag)
        Me.pnlComando.Controls.Add(Me.cmdRecalc)
        Me.pnlComando.Controls.Add(Me.cmdImprime)
        Me.pnlComando.Controls.Add(Me.cmdImprimeDanfe)
        Me.pnlComando.Controls.Add(Me.cmdImprimeFatCodBar)
        Me.pnlComando.Controls.Add(Me.cmdNFEmail)
        Me.pnlComando.Controls.Add(Me.cmdConsulta)
        Me.pnlComando.Controls.Add(Me.cmdEntEst)
        Me.pnlComando.Controls.Add(Me.cmdExcluir)
        Me.pnlComando.Controls.Add(Me.cmdSair)
        Me.pnlComando.Controls.Add(Me.cmdAltera)
        Me.pnlComando.Controls.Add(Me.cmdAdiciona)
        Me.pnlComando.Controls.Add(Me.cmdOk)
        Me.pnlComando.Controls.Add(Me.cmdCancela)
        Me.pnlComando.Controls.Add(Me.cmdConsProd)
        Me.pnlComando.Controls.Add(Me.cmdStatusNFe)
        Me.pnlComando.Controls.Add(Me.cmdTransmite)
        Me.pnlComando.Controls.Add(Me.cmdCCe)
        Me.pnlComando.Controls.Add(Me.cmdImprimeFat)
        Me.pnlComando.Location = New System.Drawing.Point(3, 732)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(1018, 46)
        Me.pnlComando.TabIndex = 102
        '
        'cmdAddCopy
        '
        Me.cmdAddCopy.BackColor = System.Drawing.Color.Transparent
        Me.cmdAddCopy.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAddCopy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAddCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddCopy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddCopy.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAddCopy.Location = New System.Drawing.Point(782, 2)
        Me.cmdAddCopy.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdAddCopy.Name = "cmdAddCopy"
        Me.cmdAddCopy.Size = New System.Drawing.Size(59, 42)
        Me.cmdAddCopy.TabIndex = 20
        Me.cmdAddCopy.Text = "Copia"
        Me.cmdAddCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdAddCopy, "Adiciona uma nova NFe igual a este")
        Me.cmdAddCopy.UseVisualStyleBackColor = False
        '
        'cmdGerPag
        '
        Me.cmdGerPag.BackColor = System.Drawing.Color.Transparent
        Me.cmdGerPag.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdGerPag.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdGerPag.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGerPag.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGerPag.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdGerPag.Location = New System.Drawing.Point(410, 2)
        Me.cmdGerPag.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdGerPag.Name = "cmdGerPag"
        Me.cmdGerPag.Size = New System.Drawing.Size(56, 42)
        Me.cmdGerPag.TabIndex = mColBasST
        Me.cmdGerPag.Text = "Fatura"
        Me.cmdGerPag.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdGerPag.UseVisualStyleBackColor = False
        '
        'cmdRecalc
        '
        Me.cmdRecalc.BackColor = System.Drawing.Color.Transparent
        Me.cmdRecalc.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdRecalc.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdRecalc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRecalc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRecalc.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdRecalc.Location = New System.Drawing.Point(472, 2)
        Me.cmdRecalc.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdRecalc.Name = "cmdRecalc"
        Me.cmdRecalc.Size = New System.Drawing.Size(56, 42)
        Me.cmdRecalc.TabIndex = 16
        Me.cmdRecalc.Text = "Recalc"
        Me.cmdRecalc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRecalc.UseVisualStyleBackColor = False
        Me.cmdRecalc.Visible = False
        '
        'cmdImprime
        '
        Me.cmdImprime.BackColor = System.Drawing.Color.Transparent
        Me.cmdImprime.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprime.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprime.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImprime.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImprime.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdImprime.Location = New System.Drawing.Point(118, 2)
        Me.cmdImprime.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdImprime.Name = "cmdImprime"
        Me.cmdImprime.Size = New System.Drawing.Size(56, 42)
        Me.cmdImprime.TabIndex = mColIVA
        Me.cmdImprime.Text = "Imprime"
        Me.cmdImprime.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdImprime, "Imprime DANFE")
        Me.cmdImprime.UseVisualStyleBackColor = False
        '
        'cmdImprimeDanfe
        '
        Me.cmdImprimeDanfe.BackColor = System.Drawing.Color.Transparent
        Me.cmdImprimeDanfe.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprimeDanfe.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprimeDanfe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImprimeDanfe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImprimeDanfe.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdImprimeDanfe.Location = New System.Drawing.Point(62, 2)
        Me.cmdImprimeDanfe.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdImprimeDanfe.Name = "cmdImprimeDanfe"
        Me.cmdImprimeDanfe.Size = New System.Drawing.Size(56, 42)
        Me.cmdImprimeDanfe.TabIndex = mColBAS
        Me.cmdImprimeDanfe.Text = "DANFE"
        Me.cmdImprimeDanfe.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdImprimeDanfe, "Imprime DANFE")
        Me.cmdImprimeDanfe.UseVisualStyleBackColor = False
        '
        'cmdImprimeFatCodBar
        '
        Me.cmdImprimeFatCodBar.BackColor = System.Drawing.Color.Transparent
        Me.cmdImprimeFatCodBar.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprimeFatCodBar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprimeFatCodBar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImprimeFatCodBar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImprimeFatCodBar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdImprimeFatCodBar.Location = New System.Drawing.Point(6, 2)
        Me.cmdImprimeFatCodBar.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdImprimeFatCodBar.Name = "cmdImprimeFatCodBar"
        Me.cmdImprimeFatCodBar.Size = New System.Drawing.Size(56, 42)
        Me.cmdImprimeFatCodBar.TabIndex = mColIPI
        Me.cmdImprimeFatCodBar.Text = "Boleto"
        Me.cmdImprimeFatCodBar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdImprimeFatCodBar, "Imprime Fatura com Cod. Barra")
        Me.cmdImprimeFatCodBar.UseVisualStyleBackColor = False
        '
        'cmdNFEmail
        '
        Me.cmdNFEmail.BackColor = System.Drawing.Color.Transparent
        Me.cmdNFEmail.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdNFEmail.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdNFEmail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNFEmail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNFEmail.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdNFEmail.Location = New System.Drawing.Point(236, 2)
        Me.cmdNFEmail.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdNFEmail.Name = "cmdNFEmail"
        Me.cmdNFEmail.Size = New System.Drawing.Size(56, 42)
        Me.cmdNFEmail.TabIndex = mColICM
        Me.cmdNFEmail.Text = "EMail"
        Me.cmdNFEmail.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdNFEmail.UseVisualStyleBackColor = False
        '
        'cmdConsulta
        '
        Me.cmdConsulta.BackColor = System.Drawing.Color.Transparent
        Me.cmdConsulta.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsulta.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsulta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConsulta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConsulta.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdConsulta.Location = New System.Drawing.Point(298, 2)
        Me.cmdConsulta.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdConsulta.Name = "cmdConsulta"
        Me.cmdConsulta.Size = New System.Drawing.Size(56, 42)
        Me.cmdConsulta.TabIndex = 9
        Me.cmdConsulta.Text = "Procura"
        Me.cmdConsulta.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdConsulta.UseVisualStyleBackColor = False
        '
        'cmdEntEst
        '
        Me.cmdEntEst.BackColor = System.Drawing.Color.Transparent
        Me.cmdEntEst.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdEntEst.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdEntEst.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEntEst.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEntEst.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEntEst.Location = New System.Drawing.Point(354, 2)
        Me.cmdEntEst.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdEntEst.Name = "cmdEntEst"
        Me.cmdEntEst.Size = New System.Drawing.Size(56, 42)
        Me.cmdEntEst.TabIndex = 8
        Me.cmdEntEst.Text = "Estoque"
        Me.cmdEntEst.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEntEst.UseVisualStyleBackColor = False
        '
        'cmdExcluir
        '
        Me.cmdExcluir.BackColor = System.Drawing.Color.Transparent
        Me.cmdExcluir.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdExcluir.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdExcluir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExcluir.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExcluir.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdExcluir.Location = New System.Drawing.Point(712, 2)
        Me.cmdExcluir.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdExcluir.Name = "cmdExcluir"
        Me.cmdExcluir.Size = New System.Drawing.Size(56, 42)
        Me.cmdExcluir.TabIndex = 3
        Me.cmdExcluir.Text = "Cancela"
        Me.cmdExcluir.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExcluir.UseVisualStyleBackColor = False
        '
        'cmdSair
        '
        Me.cmdSair.BackColor = System.Drawing.Color.Transparent
        Me.cmdSair.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdSair.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdSair.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSair.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSair.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSair.Location = New System.Drawing.Point(956, 2)
        Me.cmdSair.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(56, 42)
        Me.cmdSair.TabIndex = 0
        Me.cmdSair.Text = "&Sair"
        Me.cmdSair.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSair.UseVisualStyleBackColor = False
        '
        'cmdAltera
        '
        Me.cmdAltera.BackColor = System.Drawing.Color.Transparent
        Me.cmdAltera.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAltera.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAltera.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAltera.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAltera.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAltera.Location = New System.Drawing.Point(900, 2)
        Me.cmdAltera.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdAltera.Name = "cmdAltera"
        Me.cmdAltera.Size = New System.Drawing.Size(56, 42)
        Me.cmdAltera.TabIndex = 1
        Me.cmdAltera.Text = "Altera"
        Me.cmdAltera.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAltera.UseVisualStyleBackColor = False
        '
        'cmdAdiciona
        '
        Me.cmdAdiciona.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdiciona.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAdiciona.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAdiciona.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdiciona.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdiciona.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAdiciona.Location = New System.Drawing.Point(841, 2)
        Me.cmdAdiciona.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdAdiciona.Name = "cmdAdiciona"
        Me.cmdAdiciona.Size = New System.Drawing.Size(59, 42)
        Me.cmdAdiciona.TabIndex = 2
        Me.cmdAdiciona.Text = "Adiciona"
        Me.cmdAdiciona.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAdiciona.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.Color.Transparent
        Me.cmdOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(900, 2)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(56, 42)
        Me.cmdOk.TabIndex = mColVlrICMS
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdCancela
        '
        Me.cmdCancela.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancela.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdCancela.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancela.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(956, 2)
        Me.cmdCancela.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(56, 42)
        Me.cmdCancela.TabIndex = mColIDS
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = False
        '
        'cmdConsProd
        '
        Me.cmdConsProd.BackColor = System.Drawing.Color.Transparent
        Me.cmdConsProd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsProd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsProd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConsProd.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConsProd.ForeColor = System.Drawing.Color.Black
        Me.cmdConsProd.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdConsProd.Location = New System.Drawing.Point(528, 2)
        Me.cmdConsProd.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdConsProd.Name = "cmdConsProd"
        Me.cmdConsProd.Size = New System.Drawing.Size(64, 42)
        Me.cmdConsProd.TabIndex = mColICMST
        Me.cmdConsProd.Text = "Produtos"
        Me.cmdConsProd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdConsProd.UseVisualStyleBackColor = False
        Me.cmdConsProd.Visible = False
        '
        'cmdStatusNFe
        '
        Me.cmdStatusNFe.BackColor = System.Drawing.Color.Transparent
        Me.cmdStatusNFe.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdStatusNFe.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdStatusNFe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdStatusNFe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStatusNFe.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdStatusNFe.Location = New System.Drawing.Point(592, 2)
        Me.cmdStatusNFe.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdStatusNFe.Name = "cmdStatusNFe"
        Me.cmdStatusNFe.Size = New System.Drawing.Size(56, 42)
        Me.cmdStatusNFe.TabIndex = 6
        Me.cmdStatusNFe.Text = "Status"
        Me.cmdStatusNFe.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdStatusNFe.UseVisualStyleBackColor = False
        '
        'cmdTransmite
        '
        Me.cmdTransmite.BackColor = System.Drawing.Color.Transparent
        Me.cmdTransmite.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdTransmite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdTransmite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTransmite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTransmite.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdTransmite.Location = New System.Drawing.Point(648, 2)
        Me.cmdTransmite.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdTransmite.Name = "cmdTransmite"
        Me.cmdTransmite.Size = New System.Drawing.Size(64, 42)
        Me.cmdTransmite.TabIndex = 4
        Me.cmdTransmite.Text = "Transmite"
        Me.cmdTransmite.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdTransmite.UseVisualStyleBackColor = False
        '
        'cmdCCe
        '
        Me.cmdCCe.BackColor = System.Drawing.Color.Transparent
        Me.cmdCCe.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdCCe.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdCCe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCCe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCCe.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCCe.Location = New System.Drawing.Point(528, 2)
        Me.cmdCCe.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCCe.Name = "cmdCCe"
        Me.cmdCCe.Size = New System.Drawing.Size(64, 42)
        Me.cmdCCe.TabIndex = 7
        Me.cmdCCe.Text = "Correção"
        Me.cmdCCe.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdCCe, "Carta de Correção Eletrônica")
        Me.cmdCCe.UseVisualStyleBackColor = False
        '
        'cmdImprimeFat
        '
        Me.cmdImprimeFat.BackColor = System.Drawing.Color.Transparent
        Me.cmdImprimeFat.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprimeFat.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprimeFat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImprimeFat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImprimeFat.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdImprimeFat.Location = New System.Drawing.Point(174, 2)
        Me.cmdImprimeFat.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdImprimeFat.Name = "cmdImprimeFat"
        Me.cmdImprimeFat.Size = New System.Drawing.Size(56, 42)
        Me.cmdImprimeFat.TabIndex = mColIra
        Me.cmdImprimeFat.Text = "Imprime"
        Me.cmdImprimeFat.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdImprimeFat, "Imprime DANFE")
        Me.cmdImprimeFat.UseVisualStyleBackColor = False
        '
        'pnlNFe
        '
        Me.pnlNFe.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.pnlNFe.Controls.Add(Me.cmdOpenFolderPDF)
        Me.pnlNFe.Controls.Add(Me.cmdOpenFolder)
        Me.pnlNFe.Controls.Add(Me.lblgen_2)
        Me.pnlNFe.Controls.Add(Me.lblgen_0)
        Me.pnlNFe.Controls.Add(Me.SayStatus)
        Me.pnlNFe.Controls.Add(Me.lblgen_1)
        Me.pnlNFe.Controls.Add(Me.cbotpEmis)
        Me.pnlNFe.Controls.Add(Me.lblgen_3)
        Me.pnlNFe.Controls.Add(Me.SayVersaoXML)
        Me.pnlNFe.Controls.Add(Me.lblgen_4)
        Me.pnlNFe.Controls.Add(Me.SayDigValue)
        Me.pnlNFe.Controls.Add(Me.lblgen_5)
        Me.pnlNFe.Controls.Add(Me.cmdCopyChaveAcesso)
        Me.pnlNFe.Controls.Add(Me.lblgen_14)
        Me.pnlNFe.Controls.Add(Me.sayChaveAcesso)
        Me.pnlNFe.Controls.Add(Me.sayProt)
        Me.pnlNFe.Controls.Add(Me.saydhRecbto)
        Me.pnlNFe.Location = New System.Drawing.Point(3, 675)
        Me.pnlNFe.Name = "pnlNFe"
        Me.pnlNFe.Size = New System.Drawing.Size(1018, 56)
        Me.pnlNFe.TabIndex = 101
        '
        'cmdOpenFolderPDF
        '
        Me.cmdOpenFolderPDF.BackColor = System.Drawing.Color.Transparent
        Me.cmdOpenFolderPDF.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.cmdOpenFolderPDF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.cmdOpenFolderPDF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOpenFolderPDF.Location = New System.Drawing.Point(691, 0)
        Me.cmdOpenFolderPDF.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdOpenFolderPDF.Name = "cmdOpenFolderPDF"
        Me.cmdOpenFolderPDF.Size = New System.Drawing.Size(mColDET, mColDET)
        Me.cmdOpenFolderPDF.TabIndex = 50
        Me.ToolTip1.SetToolTip(Me.cmdOpenFolderPDF, "Abre a pasta que contem o arquivo XML")
        Me.cmdOpenFolderPDF.UseVisualStyleBackColor = False
        Me.cmdOpenFolderPDF.Visible = False
        '
        'cmdOpenFolder
        '
        Me.cmdOpenFolder.BackColor = System.Drawing.Color.Transparent
        Me.cmdOpenFolder.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.cmdOpenFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.cmdOpenFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOpenFolder.Location = New System.Drawing.Point(668, 0)
        Me.cmdOpenFolder.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdOpenFolder.Name = "cmdOpenFolder"
        Me.cmdOpenFolder.Size = New System.Drawing.Size(mColDET, mColDET)
        Me.cmdOpenFolder.TabIndex = 49
        Me.ToolTip1.SetToolTip(Me.cmdOpenFolder, "Abre a pasta que contem o arquivo XML")
        Me.cmdOpenFolder.UseVisualStyleBackColor = False
        Me.cmdOpenFolder.Visible = False
        '
        'lblgen_2
        '
        Me.lblgen_2.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_2.Location = New System.Drawing.Point(1, 36)
        Me.lblgen_2.Name = "lblgen_2"
        Me.lblgen_2.Size = New System.Drawing.Size(114, mColICMST)
        Me.lblgen_2.TabIndex = 7
        Me.lblgen_2.Text = "Status"
        Me.lblgen_2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblgen_0
        '
        Me.lblgen_0.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_0.Location = New System.Drawing.Point(1, 0)
        Me.lblgen_0.Name = "lblgen_0"
        Me.lblgen_0.Size = New System.Drawing.Size(114, mColBasST)
        Me.lblgen_0.TabIndex = 5
        Me.lblgen_0.Text = "Chave de acesso"
        Me.lblgen_0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SayStatus
        '
        Me.SayStatus.BackColor = System.Drawing.Color.Transparent
        Me.SayStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SayStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.SayStatus.Location = New System.Drawing.Point(121, 36)
        Me.SayStatus.Name = "SayStatus"
        Me.SayStatus.Size = New System.Drawing.Size(520, mColICMST)
        Me.SayStatus.TabIndex = mColIDS
        Me.SayStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblgen_1
        '
        Me.lblgen_1.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_1.Location = New System.Drawing.Point(1, mColBasST)
        Me.lblgen_1.Name = "lblgen_1"
        Me.lblgen_1.Size = New System.Drawing.Size(114, mColBasST)
        Me.lblgen_1.TabIndex = 6
        Me.lblgen_1.Text = "Protocolo"
        Me.lblgen_1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbotpEmis
        '
        Me.cbotpEmis.BackColor = System.Drawing.SystemColors.Window
        Me.cbotpEmis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbotpEmis.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cbotpEmis.FormattingEnabled = True
        Me.cbotpEmis.Items.AddRange(New Object() {"Normal", "Contingência (SVC)"})
        Me.cbotpEmis.Location = New System.Drawing.Point(803, 36)
        Me.cbotpEmis.Margin = New System.Windows.Forms.Padding(0)
        Me.cbotpEmis.Name = "cbotpEmis"
        Me.cbotpEmis.Size = New System.Drawing.Size(210, 22)
        Me.cbotpEmis.TabIndex = 48
        '
        'lblgen_3
        '
        Me.lblgen_3.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_3.Location = New System.Drawing.Point(321, mColBasST)
        Me.lblgen_3.Name = "lblgen_3"
        Me.lblgen_3.Size = New System.Drawing.Size(138, mColBasST)
        Me.lblgen_3.TabIndex = 8
        Me.lblgen_3.Text = "Data / Hora"
        Me.lblgen_3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SayVersaoXML
        '
        Me.SayVersaoXML.BackColor = System.Drawing.Color.Transparent
        Me.SayVersaoXML.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SayVersaoXML.ForeColor = System.Drawing.Color.Navy
        Me.SayVersaoXML.Location = New System.Drawing.Point(806, mColBasST)
        Me.SayVersaoXML.Name = "SayVersaoXML"
        Me.SayVersaoXML.Size = New System.Drawing.Size(210, mColBasST)
        Me.SayVersaoXML.TabIndex = 47
        Me.SayVersaoXML.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblgen_4
        '
        Me.lblgen_4.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_4.Location = New System.Drawing.Point(725, 0)
        Me.lblgen_4.Name = "lblgen_4"
        Me.lblgen_4.Size = New System.Drawing.Size(69, mColBasST)
        Me.lblgen_4.TabIndex = 9
        Me.lblgen_4.Text = "DV"
        Me.lblgen_4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SayDigValue
        '
        Me.SayDigValue.BackColor = System.Drawing.Color.Transparent
        Me.SayDigValue.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SayDigValue.ForeColor = System.Drawing.Color.Navy
        Me.SayDigValue.Location = New System.Drawing.Point(806, 0)
        Me.SayDigValue.Name = "SayDigValue"
        Me.SayDigValue.Size = New System.Drawing.Size(210, mColBasST)
        Me.SayDigValue.TabIndex = 46
        Me.SayDigValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblgen_5
        '
        Me.lblgen_5.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_5.Location = New System.Drawing.Point(704, mColBasST)
        Me.lblgen_5.Name = "lblgen_5"
        Me.lblgen_5.Size = New System.Drawing.Size(87, mColBasST)
        Me.lblgen_5.TabIndex = mColICM
        Me.lblgen_5.Text = "Versão"
        Me.lblgen_5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdCopyChaveAcesso
        '
        Me.cmdCopyChaveAcesso.BackColor = System.Drawing.Color.Transparent
        Me.cmdCopyChaveAcesso.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.cmdCopyChaveAcesso.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.cmdCopyChaveAcesso.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCopyChaveAcesso.Location = New System.Drawing.Point(645, 0)
        Me.cmdCopyChaveAcesso.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdCopyChaveAcesso.Name = "cmdCopyChaveAcesso"
        Me.cmdCopyChaveAcesso.Size = New System.Drawing.Size(mColDET, mColDET)
        Me.cmdCopyChaveAcesso.TabIndex = 45
        Me.ToolTip1.SetToolTip(Me.cmdCopyChaveAcesso, "Copia a chave de acesso")
        Me.cmdCopyChaveAcesso.UseVisualStyleBackColor = False
        Me.cmdCopyChaveAcesso.Visible = False
        '
        'lblgen_14
        '
        Me.lblgen_14.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_14.Location = New System.Drawing.Point(707, 36)
        Me.lblgen_14.Name = "lblgen_14"
        Me.lblgen_14.Size = New System.Drawing.Size(87, mColICMST)
        Me.lblgen_14.TabIndex = mColIPI
        Me.lblgen_14.Text = "Transmissão"
        Me.lblgen_14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sayChaveAcesso
        '
        Me.sayChaveAcesso.BackColor = System.Drawing.Color.Transparent
        Me.sayChaveAcesso.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayChaveAcesso.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.sayChaveAcesso.Location = New System.Drawing.Point(121, 0)
        Me.sayChaveAcesso.Name = "sayChaveAcesso"
        Me.sayChaveAcesso.Size = New System.Drawing.Size(520, mColBasST)
        Me.sayChaveAcesso.TabIndex = mColBAS
        Me.sayChaveAcesso.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sayProt
        '
        Me.sayProt.BackColor = System.Drawing.Color.Transparent
        Me.sayProt.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayProt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.sayProt.Location = New System.Drawing.Point(121, mColBasST)
        Me.sayProt.Name = "sayProt"
        Me.sayProt.Size = New System.Drawing.Size(194, mColBasST)
        Me.sayProt.TabIndex = mColVlrICMS
        Me.sayProt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'saydhRecbto
        '
        Me.saydhRecbto.BackColor = System.Drawing.Color.Transparent
        Me.saydhRecbto.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.saydhRecbto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.saydhRecbto.Location = New System.Drawing.Point(471, mColBasST)
        Me.saydhRecbto.Name = "saydhRecbto"
        Me.saydhRecbto.Size = New System.Drawing.Size(170, mColBasST)
        Me.saydhRecbto.TabIndex = mColIVA
        Me.saydhRecbto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlImposto
        '
        Me.pnlImposto.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlImposto.Controls.Add(Me.txtFCPUFDest)
        Me.pnlImposto.Controls.Add(Me.Label30)
        Me.pnlImposto.Controls.Add(Me.txtvICMSUFOrig)
        Me.pnlImposto.Controls.Add(Me.Label29)
        Me.pnlImposto.Controls.Add(Me.pnt_total10)
        Me.pnlImposto.Controls.Add(Me.pnt_total12)
        Me.pnlImposto.Controls.Add(Me.pnt_total11)
        Me.pnlImposto.Controls.Add(Me.lblImp_21)
        Me.pnlImposto.Controls.Add(Me.cmdFormICMSST)
        Me.pnlImposto.Controls.Add(Me.cmdFormICMS)
        Me.pnlImposto.Controls.Add(Me.txtVlrBaseICM)
        Me.pnlImposto.Controls.Add(Me.sayVlrBruto)
        Me.pnlImposto.Controls.Add(Me.txtVlrICMS)
        Me.pnlImposto.Controls.Add(Me.sayVlrServico)
        Me.pnlImposto.Controls.Add(Me.txtQtdTotal)
        Me.pnlImposto.Controls.Add(Me.lblgen_9)
        Me.pnlImposto.Controls.Add(Me.txtvICMSUFDest)
        Me.pnlImposto.Controls.Add(Me.sayImposto_8)
        Me.pnlImposto.Controls.Add(Me.txtVlrICMSSub)
        Me.pnlImposto.Controls.Add(Me.sayImposto_7)
        Me.pnlImposto.Controls.Add(Me.txtVlrBaseICMSSub)
        Me.pnlImposto.Controls.Add(Me.sayImposto_29)
        Me.pnlImposto.Controls.Add(Me.cmd_edit_saytotal)
        Me.pnlImposto.Controls.Add(Me.pnt_total09)
        Me.pnlImposto.Controls.Add(Me.pnt_total08)
        Me.pnlImposto.Controls.Add(Me.pnt_total07)
        Me.pnlImposto.Controls.Add(Me.pnt_total06)
        Me.pnlImposto.Controls.Add(Me.pnt_total05)
        Me.pnlImposto.Controls.Add(Me.pnt_total04)
        Me.pnlImposto.Controls.Add(Me.pnt_total03)
        Me.pnlImposto.Controls.Add(Me.pnt_total02)
        Me.pnlImposto.Controls.Add(Me.pnt_total01)
        Me.pnlImposto.Controls.Add(Me.lblObsCorp)
        Me.pnlImposto.Controls.Add(Me.lblgen_11)
        Me.pnlImposto.Controls.Add(Me.lblDadosAdic)
        Me.pnlImposto.Controls.Add(Me.sayDadosAdic_0)
        Me.pnlImposto.Controls.Add(Me.pnlTransporte_1)
        Me.pnlImposto.Controls.Add(Me.txtTotTrib)
        Me.pnlImposto.Controls.Add(Me.txtVlrII)
        Me.pnlImposto.Controls.Add(Me.txtVlrFrete)
        Me.pnlImposto.Controls.Add(Me.txtVlrSeguro)
        Me.pnlImposto.Controls.Add(Me.txtVlrOutros)
        Me.pnlImposto.Controls.Add(Me.txtVlrDesc)
        Me.pnlImposto.Controls.Add(Me.txtVlrIPI)
        Me.pnlImposto.Controls.Add(Me.txtVlrISS)
        Me.pnlImposto.Controls.Add(Me.sayVlrTotal)
        Me.pnlImposto.Location = New System.Drawing.Point(3, 539)
        Me.pnlImposto.Name = "pnlImposto"
        Me.pnlImposto.Size = New System.Drawing.Size(1018, 135)
        Me.pnlImposto.TabIndex = 2
        '
        'txtFCPUFDest
        '
        Me.txtFCPUFDest.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtFCPUFDest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFCPUFDest.DecimalPlaces = 2
        Me.txtFCPUFDest.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFCPUFDest.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtFCPUFDest.InterceptArrowKeys = False
        Me.txtFCPUFDest.Location = New System.Drawing.Point(574, 20)
        Me.txtFCPUFDest.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFCPUFDest.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtFCPUFDest.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtFCPUFDest.Name = "txtFCPUFDest"
        Me.txtFCPUFDest.ReadOnly = True
        Me.txtFCPUFDest.Size = New System.Drawing.Size(80, mColBasST)
        Me.txtFCPUFDest.TabIndex = 95
        Me.txtFCPUFDest.TabStop = False
        Me.txtFCPUFDest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFCPUFDest.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Navy
        Me.Label30.Location = New System.Drawing.Point(574, 2)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(80, mColIra)
        Me.Label30.TabIndex = 94
        Me.Label30.Text = "FCP"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtvICMSUFOrig
        '
        Me.txtvICMSUFOrig.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtvICMSUFOrig.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtvICMSUFOrig.DecimalPlaces = 2
        Me.txtvICMSUFOrig.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtvICMSUFOrig.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtvICMSUFOrig.InterceptArrowKeys = False
        Me.txtvICMSUFOrig.Location = New System.Drawing.Point(494, 20)
        Me.txtvICMSUFOrig.Margin = New System.Windows.Forms.Padding(0)
        Me.txtvICMSUFOrig.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtvICMSUFOrig.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtvICMSUFOrig.Name = "txtvICMSUFOrig"
        Me.txtvICMSUFOrig.ReadOnly = True
        Me.txtvICMSUFOrig.Size = New System.Drawing.Size(80, mColBasST)
        Me.txtvICMSUFOrig.TabIndex = 93
        Me.txtvICMSUFOrig.TabStop = False
        Me.txtvICMSUFOrig.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtvICMSUFOrig.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Navy
        Me.Label29.Location = New System.Drawing.Point(494, 2)
    End Sub

End Class
