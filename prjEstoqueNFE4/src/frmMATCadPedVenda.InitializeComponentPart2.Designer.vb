Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        '
        'txtNomVend_0
        '
        Me.txtNomVend_0.FlaPesqAvancada = False
        Me.txtNomVend_0.Location = New System.Drawing.Point(138, 3)
        Me.txtNomVend_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomVend_0.MaxLeght = 32767
        Me.txtNomVend_0.Name = "txtNomVend_0"
        Me.txtNomVend_0.Size = New System.Drawing.Size(108, 20)
        Me.txtNomVend_0.SQL = "SELECT * FROM SysFuncionario ORDER BY NomFunc"
        Me.txtNomVend_0.TabIndex = 107
        '
        'txtCodVend_0
        '
        Me.txtCodVend_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodVend_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodVend_0.Location = New System.Drawing.Point(95, 3)
        Me.txtCodVend_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodVend_0.MaxLength = 5
        Me.txtCodVend_0.Name = "txtCodVend_0"
        Me.txtCodVend_0.Size = New System.Drawing.Size(43, 20)
        Me.txtCodVend_0.TabIndex = 106
        Me.txtCodVend_0.TabStop = False
        Me.txtCodVend_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblVendedor_0
        '
        Me.lblVendedor_0.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblVendedor_0.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblVendedor_0.Location = New System.Drawing.Point(0, 6)
        Me.lblVendedor_0.Name = "lblVendedor_0"
        Me.lblVendedor_0.Size = New System.Drawing.Size(92, 14)
        Me.lblVendedor_0.TabIndex = 105
        Me.lblVendedor_0.Text = "Vendedor"
        Me.lblVendedor_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PicDadoAdic
        '
        Me.PicDadoAdic.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.PicDadoAdic.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PicDadoAdic.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicDadoAdic.ForeColor = System.Drawing.Color.Blue
        Me.PicDadoAdic.Location = New System.Drawing.Point(475, 121)
        Me.PicDadoAdic.Margin = New System.Windows.Forms.Padding(0)
        Me.PicDadoAdic.MaxLength = 10
        Me.PicDadoAdic.Name = "PicDadoAdic"
        Me.PicDadoAdic.ReadOnly = True
        Me.PicDadoAdic.Size = New System.Drawing.Size(166, 13)
        Me.PicDadoAdic.TabIndex = 107
        Me.PicDadoAdic.TabStop = False
        Me.PicDadoAdic.Text = "Dados Adicionais"
        Me.PicDadoAdic.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdDivCom
        '
        Me.cmdDivCom.BackColor = System.Drawing.Color.Transparent
        Me.cmdDivCom.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdDivCom.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdDivCom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDivCom.Location = New System.Drawing.Point(375, 118)
        Me.cmdDivCom.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.cmdDivCom.Name = "cmdDivCom"
        Me.cmdDivCom.Size = New System.Drawing.Size(21, 21)
        Me.cmdDivCom.TabIndex = 106
        Me.cmdDivCom.TabStop = False
        Me.cmdDivCom.UseVisualStyleBackColor = False
        '
        'pnlClienteNome
        '
        Me.pnlClienteNome.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.pnlClienteNome.Controls.Add(Me.SayRestricao)
        Me.pnlClienteNome.Controls.Add(Me.txtSaldo)
        Me.pnlClienteNome.Controls.Add(Me.lblSaldo)
        Me.pnlClienteNome.Controls.Add(Me.SayAutoriza)
        Me.pnlClienteNome.Controls.Add(Me.chkAltCad)
        Me.pnlClienteNome.Controls.Add(Me.cmdAddCli)
        Me.pnlClienteNome.Controls.Add(Me.lblGenerico_5)
        Me.pnlClienteNome.Controls.Add(Me.txtCodCli)
        Me.pnlClienteNome.Controls.Add(Me.cmdContato)
        Me.pnlClienteNome.Controls.Add(Me.lblEMail)
        Me.pnlClienteNome.Controls.Add(Me.txtEMailNew)
        Me.pnlClienteNome.Controls.Add(Me.txtNomCli)
        Me.pnlClienteNome.Controls.Add(Me.txtContatoNew)
        Me.pnlClienteNome.Controls.Add(Me.lblGen_27)
        Me.pnlClienteNome.Location = New System.Drawing.Point(0, 0)
        Me.pnlClienteNome.Name = "pnlClienteNome"
        Me.pnlClienteNome.Size = New System.Drawing.Size(672, 91)
        Me.pnlClienteNome.TabIndex = 11
        '
        'txtSaldo
        '
        Me.txtSaldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtSaldo.Location = New System.Drawing.Point(556, 23)
        Me.txtSaldo.Name = "txtSaldo"
        Me.txtSaldo.ReadOnly = True
        Me.txtSaldo.Size = New System.Drawing.Size(85, 20)
        Me.txtSaldo.TabIndex = 109
        Me.txtSaldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSaldo
        '
        Me.lblSaldo.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblSaldo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblSaldo.Location = New System.Drawing.Point(484, 26)
        Me.lblSaldo.Name = "lblSaldo"
        Me.lblSaldo.Size = New System.Drawing.Size(71, 14)
        Me.lblSaldo.TabIndex = 108
        Me.lblSaldo.Text = "Saldo Cliente"
        Me.lblSaldo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SayAutoriza
        '
        Me.SayAutoriza.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SayAutoriza.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SayAutoriza.ForeColor = System.Drawing.Color.Black
        Me.SayAutoriza.Location = New System.Drawing.Point(225, 23)
        Me.SayAutoriza.Name = "SayAutoriza"
        Me.SayAutoriza.Size = New System.Drawing.Size(248, 20)
        Me.SayAutoriza.TabIndex = 107
        Me.SayAutoriza.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkAltCad
        '
        Me.chkAltCad.AutoSize = True
        Me.chkAltCad.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAltCad.Location = New System.Drawing.Point(8, 24)
        Me.chkAltCad.Name = "chkAltCad"
        Me.chkAltCad.Size = New System.Drawing.Size(102, 18)
        Me.chkAltCad.TabIndex = 106
        Me.chkAltCad.Text = "Altera Cadastro"
        Me.chkAltCad.UseVisualStyleBackColor = True
        '
        'cmdAddCli
        '
        Me.cmdAddCli.BackColor = System.Drawing.Color.Transparent
        Me.cmdAddCli.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdAddCli.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdAddCli.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddCli.Image = My.Resources.Resources.cmd_add_16
        Me.cmdAddCli.Location = New System.Drawing.Point(205, 1)
        Me.cmdAddCli.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.cmdAddCli.Name = "cmdAddCli"
        Me.cmdAddCli.Size = New System.Drawing.Size(21, 21)
        Me.cmdAddCli.TabIndex = 105
        Me.cmdAddCli.TabStop = False
        Me.cmdAddCli.UseVisualStyleBackColor = False
        '
        'lblGenerico_5
        '
        Me.lblGenerico_5.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_5.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_5.Location = New System.Drawing.Point(0, 4)
        Me.lblGenerico_5.Name = "lblGenerico_5"
        Me.lblGenerico_5.Size = New System.Drawing.Size(92, 14)
        Me.lblGenerico_5.TabIndex = 104
        Me.lblGenerico_5.Text = "Cliente"
        Me.lblGenerico_5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCodCli
        '
        Me.txtCodCli.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodCli.Location = New System.Drawing.Point(95, 1)
        Me.txtCodCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodCli.Mask = "99\.999\.999/9999-99"
        Me.txtCodCli.Name = "txtCodCli"
        Me.txtCodCli.Size = New System.Drawing.Size(110, 20)
        Me.txtCodCli.TabIndex = 101
        '
        'txtNomCli
        '
        Me.txtNomCli.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomCli.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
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
        Me.txtNomCli.FlaNoMatch = False
        Me.txtNomCli.FlaPesqAvancada = True
        Me.txtNomCli.Location = New System.Drawing.Point(226, 1)
        Me.txtNomCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNomCli.MaxLeght = 32767
        Me.txtNomCli.Name = "txtNomCli"
        Me.txtNomCli.Size = New System.Drawing.Size(415, 20)
        Me.txtNomCli.SQL = Nothing
        Me.txtNomCli.TabIndex = 102
        '
        'txtCotacao
        '
        Me.txtCotacao.BackColor = System.Drawing.SystemColors.Window
        Me.txtCotacao.DecimalPlaces = 4
        Me.txtCotacao.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtCotacao.InterceptArrowKeys = False
        Me.txtCotacao.Location = New System.Drawing.Point(949, 1)
        Me.txtCotacao.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCotacao.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtCotacao.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtCotacao.Name = "txtCotacao"
        Me.txtCotacao.ReadOnly = True
        Me.txtCotacao.Size = New System.Drawing.Size(63, 20)
        Me.txtCotacao.TabIndex = 39
        Me.txtCotacao.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCotacao.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtCotacao.Visible = False
        '
        'cboMoeda
        '
        Me.cboMoeda.BackColor = System.Drawing.SystemColors.Window
        Me.cboMoeda.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMoeda.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboMoeda.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMoeda.FormattingEnabled = True
        Me.cboMoeda.Location = New System.Drawing.Point(908, 1)
        Me.cboMoeda.Margin = New System.Windows.Forms.Padding(0)
        Me.cboMoeda.Name = "cboMoeda"
        Me.cboMoeda.Size = New System.Drawing.Size(41, 20)
        Me.cboMoeda.TabIndex = 38
        Me.cboMoeda.Visible = False
        '
        'lblGenerico_10
        '
        Me.lblGenerico_10.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_10.ForeColor = System.Drawing.Color.White
        Me.lblGenerico_10.Location = New System.Drawing.Point(838, 4)
        Me.lblGenerico_10.Name = "lblGenerico_10"
        Me.lblGenerico_10.Size = New System.Drawing.Size(67, 14)
        Me.lblGenerico_10.TabIndex = 14
        Me.lblGenerico_10.Text = "Moeda"
        Me.lblGenerico_10.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblGenerico_10.Visible = False
        '
        'txtDtaEntrega
        '
        Me.txtDtaEntrega.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaEntrega.Location = New System.Drawing.Point(676, 1)
        Me.txtDtaEntrega.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaEntrega.Name = "txtDtaEntrega"
        Me.txtDtaEntrega.Size = New System.Drawing.Size(76, 20)
        Me.txtDtaEntrega.TabIndex = 13
        Me.txtDtaEntrega.TabStop = False
        '
        'lblGenerico_2
        '
        Me.lblGenerico_2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_2.ForeColor = System.Drawing.Color.White
        Me.lblGenerico_2.Location = New System.Drawing.Point(578, 4)
        Me.lblGenerico_2.Name = "lblGenerico_2"
        Me.lblGenerico_2.Size = New System.Drawing.Size(95, 14)
        Me.lblGenerico_2.TabIndex = 12
        Me.lblGenerico_2.Text = "Entrega"
        Me.lblGenerico_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDtaEnt
        '
        Me.txtDtaEnt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaEnt.Location = New System.Drawing.Point(455, 1)
        Me.txtDtaEnt.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaEnt.Name = "txtDtaEnt"
        Me.txtDtaEnt.Size = New System.Drawing.Size(82, 20)
        Me.txtDtaEnt.TabIndex = 11
        Me.txtDtaEnt.TabStop = False
        '
        'lblGenerico_3
        '
        Me.lblGenerico_3.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_3.ForeColor = System.Drawing.Color.White
        Me.lblGenerico_3.Location = New System.Drawing.Point(390, 4)
        Me.lblGenerico_3.Name = "lblGenerico_3"
        Me.lblGenerico_3.Size = New System.Drawing.Size(62, 14)
        Me.lblGenerico_3.TabIndex = 10
        Me.lblGenerico_3.Text = "Criado em"
        Me.lblGenerico_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGenerico_0
        '
        Me.lblGenerico_0.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_0.ForeColor = System.Drawing.Color.White
        Me.lblGenerico_0.Location = New System.Drawing.Point(181, 4)
        Me.lblGenerico_0.Name = "lblGenerico_0"
        Me.lblGenerico_0.Size = New System.Drawing.Size(92, 14)
        Me.lblGenerico_0.TabIndex = 3
        Me.lblGenerico_0.Text = "Pedido Cliente"
        Me.lblGenerico_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCodPedCli
        '
        Me.txtCodPedCli.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodPedCli.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodPedCli.Location = New System.Drawing.Point(278, 1)
        Me.txtCodPedCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodPedCli.MaxLength = 10
        Me.txtCodPedCli.Name = "txtCodPedCli"
        Me.txtCodPedCli.Size = New System.Drawing.Size(82, 20)
        Me.txtCodPedCli.TabIndex = 9
        Me.txtCodPedCli.TabStop = False
        Me.txtCodPedCli.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SayRestricao
        '
        Me.SayRestricao.BackColor = System.Drawing.Color.Red
        Me.SayRestricao.Location = New System.Drawing.Point(644, 1)
        Me.SayRestricao.Name = "SayRestricao"
        Me.SayRestricao.Size = New System.Drawing.Size(20, 20)
        Me.SayRestricao.TabIndex = 42
        '
        'cboStatus
        '
        Me.cboStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cboStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatus.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboStatus.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStatus.FormattingEnabled = True
        Me.cboStatus.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        Me.cboStatus.Location = New System.Drawing.Point(676, 1)
        Me.cboStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.cboStatus.Name = "cboStatus"
        Me.cboStatus.Size = New System.Drawing.Size(226, 20)
        Me.cboStatus.TabIndex = 47
        Me.cboStatus.Visible = False
        '
        'lblGenerico_16
        '
        Me.lblGenerico_16.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_16.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_16.Location = New System.Drawing.Point(602, 4)
        Me.lblGenerico_16.Name = "lblGenerico_16"
        Me.lblGenerico_16.Size = New System.Drawing.Size(71, 14)
        Me.lblGenerico_16.TabIndex = 46
        Me.lblGenerico_16.Text = "Status"
        Me.lblGenerico_16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGenerico_18
        '
        Me.lblGenerico_18.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.lblGenerico_18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenerico_18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenerico_18.Location = New System.Drawing.Point(455, 1)
        Me.lblGenerico_18.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGenerico_18.MaxLength = 10
        Me.lblGenerico_18.Name = "lblGenerico_18"
        Me.lblGenerico_18.ReadOnly = True
        Me.lblGenerico_18.Size = New System.Drawing.Size(82, 20)
        Me.lblGenerico_18.TabIndex = 45
        Me.lblGenerico_18.TabStop = False
        Me.lblGenerico_18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboModoVenda
        '
        Me.cboModoVenda.BackColor = System.Drawing.SystemColors.Window
        Me.cboModoVenda.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModoVenda.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboModoVenda.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboModoVenda.FormattingEnabled = True
        Me.cboModoVenda.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        Me.cboModoVenda.Location = New System.Drawing.Point(95, 92)
        Me.cboModoVenda.Margin = New System.Windows.Forms.Padding(0)
        Me.cboModoVenda.Name = "cboModoVenda"
        Me.cboModoVenda.Size = New System.Drawing.Size(259, 20)
        Me.cboModoVenda.TabIndex = 39
        Me.cboModoVenda.Visible = False
        '
        'lblGenerico_9
        '
        Me.lblGenerico_9.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_9.Location = New System.Drawing.Point(381, 4)
        Me.lblGenerico_9.Name = "lblGenerico_9"
        Me.lblGenerico_9.Size = New System.Drawing.Size(71, 14)
        Me.lblGenerico_9.TabIndex = 44
        Me.lblGenerico_9.Text = "C.Fiscal"
        Me.lblGenerico_9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGenerico_21
        '
        Me.lblGenerico_21.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.lblGenerico_21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGenerico_21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenerico_21.Location = New System.Drawing.Point(278, 1)
        Me.lblGenerico_21.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGenerico_21.MaxLength = 10
        Me.lblGenerico_21.Name = "lblGenerico_21"
        Me.lblGenerico_21.ReadOnly = True
        Me.lblGenerico_21.Size = New System.Drawing.Size(84, 20)
        Me.lblGenerico_21.TabIndex = 43
        Me.lblGenerico_21.TabStop = False
        Me.lblGenerico_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGenerico_4
        '
        Me.lblGenerico_4.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_4.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_4.Location = New System.Drawing.Point(218, 4)
        Me.lblGenerico_4.Name = "lblGenerico_4"
        Me.lblGenerico_4.Size = New System.Drawing.Size(55, 14)
        Me.lblGenerico_4.TabIndex = 42
        Me.lblGenerico_4.Text = "N. Fiscal"
        Me.lblGenerico_4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtCodOrc
        '
        Me.txtCodOrc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodOrc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodOrc.Location = New System.Drawing.Point(95, 1)
        Me.txtCodOrc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodOrc.MaxLength = 10
        Me.txtCodOrc.Name = "txtCodOrc"
        Me.txtCodOrc.Size = New System.Drawing.Size(82, 20)
        Me.txtCodOrc.TabIndex = 41
        Me.txtCodOrc.TabStop = False
        Me.txtCodOrc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGenerico_1
        '
        Me.lblGenerico_1.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_1.Location = New System.Drawing.Point(0, 4)
        Me.lblGenerico_1.Name = "lblGenerico_1"
        Me.lblGenerico_1.Size = New System.Drawing.Size(92, 14)
        Me.lblGenerico_1.TabIndex = 40
        Me.lblGenerico_1.Text = "Orçamento"
        Me.lblGenerico_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGenerico_23
        '
        Me.lblGenerico_23.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_23.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_23.Location = New System.Drawing.Point(0, 95)
        Me.lblGenerico_23.Name = "lblGenerico_23"
        Me.lblGenerico_23.Size = New System.Drawing.Size(92, 14)
        Me.lblGenerico_23.TabIndex = 4
        Me.lblGenerico_23.Text = "Tipo de Venda"
        Me.lblGenerico_23.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlModo_0
        '
        Me.pnlModo_0.Controls.Add(Me.txtDesStatus)
        Me.pnlModo_0.Controls.Add(Me.txtDtaFec)
        Me.pnlModo_0.Controls.Add(Me.lblGen_17)
        Me.pnlModo_0.Controls.Add(Me.chkFechado)
        Me.pnlModo_0.Controls.Add(Me.txtPerProp)
        Me.pnlModo_0.Controls.Add(Me.lblGenerico_7)
        Me.pnlModo_0.Controls.Add(Me.txtDtaValidade)
        Me.pnlModo_0.Controls.Add(Me.cboAproRecu)
        Me.pnlModo_0.Controls.Add(Me.lblGenerico_19)
        Me.pnlModo_0.Controls.Add(Me.lblGenerico_14)
        Me.pnlModo_0.Location = New System.Drawing.Point(0, 0)
        Me.pnlModo_0.Name = "pnlModo_0"
        Me.pnlModo_0.Size = New System.Drawing.Size(1043, 23)
        Me.pnlModo_0.TabIndex = 41
        '
        'txtDesStatus
        '
        Me.txtDesStatus.BackColor = System.Drawing.SystemColors.Window
        Me.txtDesStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesStatus.CampoCodigo = ""
        Me.txtDesStatus.CampoPesquisa = ""
        Me.txtDesStatus.CampoRet1 = Nothing
        Me.txtDesStatus.CampoRet2 = Nothing
        Me.txtDesStatus.CampoRet3 = Nothing
        Me.txtDesStatus.CampoRet4 = Nothing
        Me.txtDesStatus.CampoRet5 = Nothing
        Me.txtDesStatus.CampoRet6 = Nothing
        Me.txtDesStatus.CampoRet7 = Nothing
        Me.txtDesStatus.CampoRet8 = Nothing
        Me.txtDesStatus.CampoRet9 = Nothing
        Me.txtDesStatus.ComboWidth = 0
        Me.txtDesStatus.Connect = Nothing
        Me.txtDesStatus.FlaDesprezaHifen = False
        Me.txtDesStatus.FlaNoCursor = False
        Me.txtDesStatus.FlaNoMatch = False
        Me.txtDesStatus.FlaPesqAvancada = False
        Me.txtDesStatus.Location = New System.Drawing.Point(278, 1)
        Me.txtDesStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDesStatus.MaxLeght = 32767
        Me.txtDesStatus.Name = "txtDesStatus"
        Me.txtDesStatus.Size = New System.Drawing.Size(261, 20)
        Me.txtDesStatus.SQL = Nothing
        Me.txtDesStatus.TabIndex = 49
        '
        'txtDtaFec
        '
        Me.txtDtaFec.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaFec.Location = New System.Drawing.Point(908, 1)
        Me.txtDtaFec.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaFec.Name = "txtDtaFec"
        Me.txtDtaFec.Size = New System.Drawing.Size(76, 20)
        Me.txtDtaFec.TabIndex = 54
        Me.txtDtaFec.TabStop = False
        '
        'lblGen_17
        '
        Me.lblGen_17.AutoSize = True
        Me.lblGen_17.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_17.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_17.Location = New System.Drawing.Point(887, 4)
        Me.lblGen_17.Name = "lblGen_17"
        Me.lblGen_17.Size = New System.Drawing.Size(21, 14)
        Me.lblGen_17.TabIndex = 53
        Me.lblGen_17.Text = "em"
        '
        'chkFechado
        '
        Me.chkFechado.AutoSize = True
        Me.chkFechado.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFechado.Location = New System.Drawing.Point(684, 2)
        Me.chkFechado.Name = "chkFechado"
        Me.chkFechado.Size = New System.Drawing.Size(68, 18)
        Me.chkFechado.TabIndex = 52
        Me.chkFechado.Text = "Fechado"
        Me.chkFechado.UseVisualStyleBackColor = True
        '
        'txtPerProp
        '
        Me.txtPerProp.BackColor = System.Drawing.SystemColors.Window
        Me.txtPerProp.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPerProp.InterceptArrowKeys = False
        Me.txtPerProp.Location = New System.Drawing.Point(617, 1)
        Me.txtPerProp.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPerProp.Name = "txtPerProp"
        Me.txtPerProp.ReadOnly = True
        Me.txtPerProp.Size = New System.Drawing.Size(43, 20)
        Me.txtPerProp.TabIndex = 51
        Me.txtPerProp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPerProp.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtPerProp.Visible = False
        '
        'lblGenerico_7
        '
        Me.lblGenerico_7.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_7.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_7.Location = New System.Drawing.Point(543, 4)
        Me.lblGenerico_7.Name = "lblGenerico_7"
        Me.lblGenerico_7.Size = New System.Drawing.Size(67, 14)
        Me.lblGenerico_7.TabIndex = 50
        Me.lblGenerico_7.Text = "Chance (%)"
        Me.lblGenerico_7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDtaValidade
        '
        Me.txtDtaValidade.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaValidade.Location = New System.Drawing.Point(95, 1)
        Me.txtDtaValidade.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaValidade.Name = "txtDtaValidade"
        Me.txtDtaValidade.Size = New System.Drawing.Size(82, 20)
        Me.txtDtaValidade.TabIndex = 48
        Me.txtDtaValidade.TabStop = False
        '
        'cboAproRecu
        '
        Me.cboAproRecu.BackColor = System.Drawing.SystemColors.Window
        Me.cboAproRecu.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboAproRecu.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAproRecu.FormattingEnabled = True
        Me.cboAproRecu.Items.AddRange(New Object() {"Aprovado", "Recusado"})
        Me.cboAproRecu.Location = New System.Drawing.Point(755, 1)
        Me.cboAproRecu.Margin = New System.Windows.Forms.Padding(0)
        Me.cboAproRecu.Name = "cboAproRecu"
        Me.cboAproRecu.Size = New System.Drawing.Size(129, 20)
        Me.cboAproRecu.TabIndex = 47
        Me.cboAproRecu.Visible = False
        '
        'lblGenerico_19
        '
        Me.lblGenerico_19.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_19.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_19.Location = New System.Drawing.Point(181, 4)
        Me.lblGenerico_19.Name = "lblGenerico_19"
        Me.lblGenerico_19.Size = New System.Drawing.Size(92, 14)
        Me.lblGenerico_19.TabIndex = 42
        Me.lblGenerico_19.Text = "Status"
        Me.lblGenerico_19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGenerico_14
        '
        Me.lblGenerico_14.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_14.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_14.Location = New System.Drawing.Point(0, 4)
        Me.lblGenerico_14.Name = "lblGenerico_14"
        Me.lblGenerico_14.Size = New System.Drawing.Size(92, 14)
        Me.lblGenerico_14.TabIndex = 40
        Me.lblGenerico_14.Text = "Validade"
        Me.lblGenerico_14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.pnlPrincipal.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.pnlPrincipal.Controls.Add(Me.pnlPagto_1)
        Me.pnlPrincipal.Controls.Add(Me.pnlDadosGerais)
        Me.pnlPrincipal.Controls.Add(Me.pnlModo)
        Me.pnlPrincipal.Controls.Add(Me.pnlComando)
        Me.pnlPrincipal.Controls.Add(Me.pnlRodape)
        Me.pnlPrincipal.Controls.Add(Me.tabExtNFe)
        Me.pnlPrincipal.Controls.Add(Me.pnlCodNota)
        Me.pnlPrincipal.Controls.Add(Me.pnlEmpNome)
        Me.pnlPrincipal.Controls.Add(Me.SayCancelado)
        Me.pnlPrincipal.Controls.Add(Me.pnlLinhaFatComp)
        Me.pnlPrincipal.Controls.Add(Me.pnlTransporte_0)
        Me.pnlPrincipal.Controls.Add(Me.pnlExtend)
        Me.pnlPrincipal.Controls.Add(Me.pnlM2)
        Me.pnlPrincipal.Controls.Add(Me.pnlCliente)
        Me.pnlPrincipal.Controls.Add(Me.pnlSpread_main)
        Me.pnlPrincipal.Location = New System.Drawing.Point(18, 0)
        Me.pnlPrincipal.MinimumSize = New System.Drawing.Size(0, 646)
        Me.pnlPrincipal.Name = "pnlPrincipal"
        Me.pnlPrincipal.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlPrincipal.Size = New System.Drawing.Size(1024, 780)
        Me.pnlPrincipal.TabIndex = 0
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlComando.Controls.Add(Me.cmdGeraNF)
        Me.pnlComando.Controls.Add(Me.cmdListaEvento)
        Me.pnlComando.Controls.Add(Me.cmdEMail)
        Me.pnlComando.Controls.Add(Me.cmdWord)
        Me.pnlComando.Controls.Add(Me.cmdImprime)
        Me.pnlComando.Controls.Add(Me.cmdGeraCF)
        Me.pnlComando.Controls.Add(Me.cmdConsulta)
        Me.pnlComando.Controls.Add(Me.cmdConsProd)
        Me.pnlComando.Controls.Add(Me.cmdEvento)
        Me.pnlComando.Controls.Add(Me.cmdLogOper)
        Me.pnlComando.Controls.Add(Me.cmdAutoriza)
        Me.pnlComando.Controls.Add(Me.cmdAdiciona)
        Me.pnlComando.Controls.Add(Me.cmdOk)
        Me.pnlComando.Controls.Add(Me.cmdCancela)
        Me.pnlComando.Controls.Add(Me.cmdSair)
        Me.pnlComando.Controls.Add(Me.cmdAltera)
        Me.pnlComando.Controls.Add(Me.cmdExcluir)
        Me.pnlComando.Controls.Add(Me.cmdCopy)
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(2, 732)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(1020, 46)
        Me.pnlComando.TabIndex = 1014
        '
        'cmdGeraNF
        '
        Me.cmdGeraNF.BackColor = System.Drawing.Color.Transparent
        Me.cmdGeraNF.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdGeraNF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdGeraNF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGeraNF.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraNF.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdGeraNF.Location = New System.Drawing.Point(174, 2)
        Me.cmdGeraNF.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdGeraNF.Name = "cmdGeraNF"
        Me.cmdGeraNF.Size = New System.Drawing.Size(56, 42)
        Me.cmdGeraNF.TabIndex = 17
        Me.cmdGeraNF.Text = "Gera NF"
        Me.cmdGeraNF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdGeraNF.UseVisualStyleBackColor = False
        '
        'cmdListaEvento
        '
        Me.cmdListaEvento.BackColor = System.Drawing.Color.Transparent
        Me.cmdListaEvento.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdListaEvento.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdListaEvento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdListaEvento.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdListaEvento.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdListaEvento.Location = New System.Drawing.Point(484, 2)
        Me.cmdListaEvento.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdListaEvento.Name = "cmdListaEvento"
        Me.cmdListaEvento.Size = New System.Drawing.Size(62, 42)
        Me.cmdListaEvento.TabIndex = 16
        Me.cmdListaEvento.Text = "Consulta"
        Me.cmdListaEvento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdListaEvento.UseVisualStyleBackColor = False
        Me.cmdListaEvento.Visible = False
        '
        'cmdEMail
        '
        Me.cmdEMail.BackColor = System.Drawing.Color.Transparent
        Me.cmdEMail.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdEMail.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdEMail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEMail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEMail.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEMail.Location = New System.Drawing.Point(118, 2)
        Me.cmdEMail.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdEMail.Name = "cmdEMail"
        Me.cmdEMail.Size = New System.Drawing.Size(56, 42)
        Me.cmdEMail.TabIndex = 15
        Me.cmdEMail.Text = "E-Mail"
        Me.cmdEMail.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEMail.UseVisualStyleBackColor = False
        '
        'cmdWord
        '
        Me.cmdWord.BackColor = System.Drawing.Color.Transparent
        Me.cmdWord.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdWord.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdWord.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWord.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWord.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdWord.Location = New System.Drawing.Point(62, 2)
        Me.cmdWord.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdWord.Name = "cmdWord"
        Me.cmdWord.Size = New System.Drawing.Size(56, 42)
        Me.cmdWord.TabIndex = 12
        Me.cmdWord.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdWord.UseVisualStyleBackColor = False
        '
        'cmdImprime
        '
        Me.cmdImprime.BackColor = System.Drawing.Color.Transparent
        Me.cmdImprime.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprime.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdImprime.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImprime.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdImprime.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdImprime.Location = New System.Drawing.Point(6, 2)
        Me.cmdImprime.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdImprime.Name = "cmdImprime"
        Me.cmdImprime.Size = New System.Drawing.Size(56, 42)
        Me.cmdImprime.TabIndex = 11
        Me.cmdImprime.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdImprime.UseVisualStyleBackColor = False
        '
        'cmdGeraCF
        '
        Me.cmdGeraCF.BackColor = System.Drawing.Color.Transparent
        Me.cmdGeraCF.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdGeraCF.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdGeraCF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGeraCF.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGeraCF.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdGeraCF.Location = New System.Drawing.Point(230, 2)
        Me.cmdGeraCF.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdGeraCF.Name = "cmdGeraCF"
        Me.cmdGeraCF.Size = New System.Drawing.Size(56, 42)
        Me.cmdGeraCF.TabIndex = 10
        Me.cmdGeraCF.Text = "ECF"
        Me.cmdGeraCF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdGeraCF.UseVisualStyleBackColor = False
        '
        'cmdConsulta
        '
        Me.cmdConsulta.BackColor = System.Drawing.Color.Transparent
        Me.cmdConsulta.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsulta.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsulta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConsulta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConsulta.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdConsulta.Location = New System.Drawing.Point(306, 2)
        Me.cmdConsulta.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdConsulta.Name = "cmdConsulta"
        Me.cmdConsulta.Size = New System.Drawing.Size(56, 42)
        Me.cmdConsulta.TabIndex = 9
        Me.cmdConsulta.Text = "Procura"
        Me.cmdConsulta.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdConsulta.UseVisualStyleBackColor = False
        '
        'cmdConsProd
        '
        Me.cmdConsProd.BackColor = System.Drawing.Color.Transparent
        Me.cmdConsProd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsProd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdConsProd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConsProd.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConsProd.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdConsProd.Location = New System.Drawing.Point(362, 2)
        Me.cmdConsProd.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdConsProd.Name = "cmdConsProd"
        Me.cmdConsProd.Size = New System.Drawing.Size(62, 42)
        Me.cmdConsProd.TabIndex = 8
        Me.cmdConsProd.Text = "Produtos"
        Me.cmdConsProd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdConsProd.UseVisualStyleBackColor = False
        '
        'cmdEvento
        '
        Me.cmdEvento.BackColor = System.Drawing.Color.Transparent
        Me.cmdEvento.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdEvento.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdEvento.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEvento.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEvento.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEvento.Location = New System.Drawing.Point(546, 2)
        Me.cmdEvento.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdEvento.Name = "cmdEvento"
        Me.cmdEvento.Size = New System.Drawing.Size(64, 42)
        Me.cmdEvento.TabIndex = 7
        Me.cmdEvento.Text = "Evento"
        Me.cmdEvento.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEvento.UseVisualStyleBackColor = False
        '
        'cmdLogOper
        '
        Me.cmdLogOper.BackColor = System.Drawing.Color.Transparent
        Me.cmdLogOper.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdLogOper.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdLogOper.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdLogOper.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLogOper.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdLogOper.Location = New System.Drawing.Point(631, 2)
        Me.cmdLogOper.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdLogOper.Name = "cmdLogOper"
        Me.cmdLogOper.Size = New System.Drawing.Size(63, 42)
        Me.cmdLogOper.TabIndex = 6
        Me.cmdLogOper.Text = "Histórico"
        Me.cmdLogOper.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdLogOper.UseVisualStyleBackColor = False
        '
        'cmdAutoriza
        '
        Me.cmdAutoriza.BackColor = System.Drawing.Color.Transparent
        Me.cmdAutoriza.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAutoriza.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdAutoriza.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAutoriza.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoriza.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAutoriza.Location = New System.Drawing.Point(694, 2)
        Me.cmdAutoriza.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdAutoriza.Name = "cmdAutoriza"
        Me.cmdAutoriza.Size = New System.Drawing.Size(63, 42)
        Me.cmdAutoriza.TabIndex = 4
        Me.cmdAutoriza.Text = "Autoriza"
        Me.cmdAutoriza.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAutoriza.UseVisualStyleBackColor = False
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
        Me.cmdOk.TabIndex = 13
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
        Me.cmdCancela.TabIndex = 14
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = False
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
        'cmdExcluir
        '
        Me.cmdExcluir.BackColor = System.Drawing.Color.Transparent
        Me.cmdExcluir.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdExcluir.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdExcluir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExcluir.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExcluir.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdExcluir.Location = New System.Drawing.Point(785, 2)
        Me.cmdExcluir.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdExcluir.Name = "cmdExcluir"
        Me.cmdExcluir.Size = New System.Drawing.Size(56, 42)
        Me.cmdExcluir.TabIndex = 3
        Me.cmdExcluir.Text = "Cancela"
        Me.cmdExcluir.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdExcluir.UseVisualStyleBackColor = False
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.Color.Transparent
        Me.cmdCopy.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdCopy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(173, Byte), Integer))
        Me.cmdCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCopy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCopy.Location = New System.Drawing.Point(785, 2)
        Me.cmdCopy.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(56, 42)
        Me.cmdCopy.TabIndex = 19
        Me.cmdCopy.Text = "Copiar"
        Me.cmdCopy.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'pnlRodape
        '
        Me.pnlRodape.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlRodape.Controls.Add(Me.pnlPagto)
        Me.pnlRodape.Controls.Add(Me.pnlTotal)
        Me.pnlRodape.Controls.Add(Me.pnlObservacao)
        Me.pnlRodape.Location = New System.Drawing.Point(2, 608)
        Me.pnlRodape.Name = "pnlRodape"
        Me.pnlRodape.Size = New System.Drawing.Size(1020, 122)
        Me.pnlRodape.TabIndex = 1013
        '
        'pnlPagto
        '
        Me.pnlPagto.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlPagto.Controls.Add(Me.txtVlrCtaCli)
        Me.pnlPagto.Controls.Add(Me.lblGenerico_8)
        Me.pnlPagto.Controls.Add(Me.txtVlrDesFin)
        Me.pnlPagto.Controls.Add(Me.lblGen_29)
        Me.pnlPagto.Controls.Add(Me.txtPerDesFin)
        Me.pnlPagto.Controls.Add(Me.cboDesFin)
        Me.pnlPagto.Controls.Add(Me.lblGenerico_20)
        Me.pnlPagto.Controls.Add(Me.txtVlrFinAD)
        Me.pnlPagto.Controls.Add(Me.lblGenerico_22)
        Me.pnlPagto.Controls.Add(Me.txtVlrFinTAC)
        Me.pnlPagto.Controls.Add(Me.lblGenerico_13)
        Me.pnlPagto.Controls.Add(Me.txtQtdParc_0)
        Me.pnlPagto.Controls.Add(Me.cboCondPagto_0)
        Me.pnlPagto.Controls.Add(Me.lblGenerico_15)
        Me.pnlPagto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPagto.Location = New System.Drawing.Point(0, 77)
        Me.pnlPagto.Name = "pnlPagto"
        Me.pnlPagto.Size = New System.Drawing.Size(806, 45)
        Me.pnlPagto.TabIndex = 2
        '
        'txtVlrCtaCli
        '
        Me.txtVlrCtaCli.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrCtaCli.DecimalPlaces = 2
        Me.txtVlrCtaCli.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrCtaCli.InterceptArrowKeys = False
        Me.txtVlrCtaCli.Location = New System.Drawing.Point(689, 20)
        Me.txtVlrCtaCli.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrCtaCli.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrCtaCli.Name = "txtVlrCtaCli"
        Me.txtVlrCtaCli.ReadOnly = True
        Me.txtVlrCtaCli.Size = New System.Drawing.Size(113, 20)
        Me.txtVlrCtaCli.TabIndex = 138
        Me.txtVlrCtaCli.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrCtaCli.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrCtaCli.Visible = False
        '
        'lblGenerico_8
        '
        Me.lblGenerico_8.AutoSize = True
        Me.lblGenerico_8.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_8.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_8.Location = New System.Drawing.Point(690, 1)
        Me.lblGenerico_8.Name = "lblGenerico_8"
        Me.lblGenerico_8.Size = New System.Drawing.Size(70, 14)
        Me.lblGenerico_8.TabIndex = 137
        Me.lblGenerico_8.Text = "Conta Cliente"
        '
        'txtVlrDesFin
        '
        Me.txtVlrDesFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrDesFin.DecimalPlaces = 2
        Me.txtVlrDesFin.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrDesFin.InterceptArrowKeys = False
        Me.txtVlrDesFin.Location = New System.Drawing.Point(604, 20)
        Me.txtVlrDesFin.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrDesFin.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrDesFin.Name = "txtVlrDesFin"
        Me.txtVlrDesFin.ReadOnly = True
        Me.txtVlrDesFin.Size = New System.Drawing.Size(79, 20)
        Me.txtVlrDesFin.TabIndex = 136
        Me.txtVlrDesFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrDesFin.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrDesFin.Visible = False
        '
        'lblGen_29
        '
        Me.lblGen_29.AutoSize = True
        Me.lblGen_29.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_29.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_29.Location = New System.Drawing.Point(584, 21)
        Me.lblGen_29.Name = "lblGen_29"
        Me.lblGen_29.Size = New System.Drawing.Size(17, 14)
        Me.lblGen_29.TabIndex = 135
        Me.lblGen_29.Text = "%"
        '
        'txtPerDesFin
        '
        Me.txtPerDesFin.BackColor = System.Drawing.SystemColors.Window
        Me.txtPerDesFin.DecimalPlaces = 2
        Me.txtPerDesFin.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPerDesFin.InterceptArrowKeys = False
        Me.txtPerDesFin.Location = New System.Drawing.Point(520, 20)
        Me.txtPerDesFin.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPerDesFin.Name = "txtPerDesFin"
        Me.txtPerDesFin.ReadOnly = True
        Me.txtPerDesFin.Size = New System.Drawing.Size(63, 20)
        Me.txtPerDesFin.TabIndex = 134
        Me.txtPerDesFin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPerDesFin.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtPerDesFin.Visible = False
        '
        'cboDesFin
        '
        Me.cboDesFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.cboDesFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDesFin.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboDesFin.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDesFin.FormattingEnabled = True
        Me.cboDesFin.Items.AddRange(New Object() {"Desc", "Acres"})
        Me.cboDesFin.Location = New System.Drawing.Point(421, 20)
        Me.cboDesFin.Margin = New System.Windows.Forms.Padding(0)
        Me.cboDesFin.Name = "cboDesFin"
        Me.cboDesFin.Size = New System.Drawing.Size(99, 20)
        Me.cboDesFin.TabIndex = 133
        '
        'lblGenerico_20
        '
        Me.lblGenerico_20.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_20.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_20.Location = New System.Drawing.Point(424, 1)
        Me.lblGenerico_20.Name = "lblGenerico_20"
        Me.lblGenerico_20.Size = New System.Drawing.Size(212, 14)
        Me.lblGenerico_20.TabIndex = 132
        Me.lblGenerico_20.Text = "Acréscimo/Desconto Financeiro"
        '
        'txtVlrFinAD
        '
        Me.txtVlrFinAD.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrFinAD.DecimalPlaces = 2
        Me.txtVlrFinAD.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrFinAD.InterceptArrowKeys = False
        Me.txtVlrFinAD.Location = New System.Drawing.Point(328, 20)
        Me.txtVlrFinAD.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrFinAD.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrFinAD.Name = "txtVlrFinAD"
        Me.txtVlrFinAD.ReadOnly = True
        Me.txtVlrFinAD.Size = New System.Drawing.Size(87, 20)
        Me.txtVlrFinAD.TabIndex = 131
        Me.txtVlrFinAD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrFinAD.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrFinAD.Visible = False
        '
        'lblGenerico_22
        '
        Me.lblGenerico_22.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_22.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_22.Location = New System.Drawing.Point(330, 1)
        Me.lblGenerico_22.Name = "lblGenerico_22"
        Me.lblGenerico_22.Size = New System.Drawing.Size(60, 14)
        Me.lblGenerico_22.TabIndex = 130
        Me.lblGenerico_22.Text = "AD"
        '
        'txtVlrFinTAC
        '
        Me.txtVlrFinTAC.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrFinTAC.DecimalPlaces = 2
        Me.txtVlrFinTAC.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrFinTAC.InterceptArrowKeys = False
        Me.txtVlrFinTAC.Location = New System.Drawing.Point(236, 20)
        Me.txtVlrFinTAC.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrFinTAC.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrFinTAC.Name = "txtVlrFinTAC"
        Me.txtVlrFinTAC.ReadOnly = True
        Me.txtVlrFinTAC.Size = New System.Drawing.Size(87, 20)
        Me.txtVlrFinTAC.TabIndex = 129
        Me.txtVlrFinTAC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrFinTAC.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrFinTAC.Visible = False
        '
        'lblGenerico_13
        '
        Me.lblGenerico_13.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_13.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_13.Location = New System.Drawing.Point(239, 1)
        Me.lblGenerico_13.Name = "lblGenerico_13"
        Me.lblGenerico_13.Size = New System.Drawing.Size(60, 14)
        Me.lblGenerico_13.TabIndex = 120
    End Sub

End Class
