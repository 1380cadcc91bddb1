Partial Class frmTABNatureza
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTABNatureza))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancela = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCodHis = New System.Windows.Forms.MaskedTextBox
        Me.chkPadrao = New System.Windows.Forms.CheckBox
        Me.txtDesHis = New System.Windows.Forms.TextBox
        Me.lblCompl = New System.Windows.Forms.Label
        Me.txtComNat = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdInsField_1 = New System.Windows.Forms.Button
        Me.cmdInsField_0 = New System.Windows.Forms.Button
        Me.CboRegTrib = New System.Windows.Forms.ComboBox
        Me.cboModoVenda = New System.Windows.Forms.ComboBox
        Me.cboTipoOpe = New System.Windows.Forms.ComboBox
        Me.txtTextoObs = New System.Windows.Forms.TextBox
        Me.chkFlaNaoTot = New System.Windows.Forms.CheckBox
        Me.chkFlaNaoFat = New System.Windows.Forms.CheckBox
        Me.chkFlaIncIPI = New System.Windows.Forms.CheckBox
        Me.chkFlaFreteIPI = New System.Windows.Forms.CheckBox
        Me.chkNaoICMS = New System.Windows.Forms.CheckBox
        Me.chkICMSSub = New System.Windows.Forms.CheckBox
        Me.chkDifAliq = New System.Windows.Forms.CheckBox
        Me.chkICMSUFDest = New System.Windows.Forms.CheckBox
        Me.chkFlaCtb = New System.Windows.Forms.CheckBox
        Me.cboComponente = New System.Windows.Forms.ComboBox
        Me.lblRedICMS = New System.Windows.Forms.Label
        Me.lblRedICMSST = New System.Windows.Forms.Label
        Me.txtRedICMS = New System.Windows.Forms.NumericUpDown
        Me.txtRedICMSST = New System.Windows.Forms.NumericUpDown
        Me.lblAliICMSCreSN = New System.Windows.Forms.Label
        Me.txtAliICMSCreSN = New System.Windows.Forms.NumericUpDown
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtpDIf = New System.Windows.Forms.NumericUpDown
        Me.lblpDif = New System.Windows.Forms.Label
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.chkFlaMovEst = New System.Windows.Forms.CheckBox
        Me.chkICMS52 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cboEnqIPI = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblEnqIPI = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtAliCofins = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtAliPIS = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboTipoIPI = New System.Windows.Forms.ComboBox
        Me.cboTipoCOFINS = New System.Windows.Forms.ComboBox
        Me.cboTipoPIS = New System.Windows.Forms.ComboBox
        Me.txtObsNota = New System.Windows.Forms.TextBox
        Me.txtObsCorp = New System.Windows.Forms.TextBox
        Me.pnlTitItens_0 = New System.Windows.Forms.Panel
        Me.lblDadAdic = New System.Windows.Forms.Label
        Me.pnlTitItens_1 = New System.Windows.Forms.Panel
        Me.lblCorpNF = New System.Windows.Forms.Label
        Me.sprCFO = New System.Windows.Forms.DataGridView
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewImageColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ChkFlaECF = New System.Windows.Forms.CheckBox
        Me.chkFlaDifDup = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        CType(Me.txtRedICMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRedICMSST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAliICMSCreSN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.txtpDIf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlTitItens_0.SuspendLayout()
        Me.pnlTitItens_1.SuspendLayout()
        CType(Me.sprCFO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.cmdOk)
        Me.Panel1.Controls.Add(Me.cmdCancela)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 649)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(613, 50)
        Me.Panel1.TabIndex = 36
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(504, 5)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(50, 42)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancela
        '
        Me.cmdCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(554, 5)
        Me.cmdCancela.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(50, 42)
        Me.cmdCancela.TabIndex = 1
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 21)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Código"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 21)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Natureza"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 21)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Tipo Venda"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 109)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 21)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Operação"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 21)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "Regime Trib"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodHis
        '
        Me.txtCodHis.Location = New System.Drawing.Point(80, 4)
        Me.txtCodHis.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodHis.Mask = "0\.000\-00"
        Me.txtCodHis.Name = "txtCodHis"
        Me.txtCodHis.ReadOnly = True
        Me.txtCodHis.Size = New System.Drawing.Size(72, 21)
        Me.txtCodHis.TabIndex = 42
        '
        'chkPadrao
        '
        Me.chkPadrao.AutoSize = True
        Me.chkPadrao.Location = New System.Drawing.Point(168, 6)
        Me.chkPadrao.Name = "chkPadrao"
        Me.chkPadrao.Size = New System.Drawing.Size(60, 17)
        Me.chkPadrao.TabIndex = 43
        Me.chkPadrao.Text = "Padrão"
        Me.chkPadrao.UseVisualStyleBackColor = True
        '
        'txtDesHis
        '
        Me.txtDesHis.Location = New System.Drawing.Point(80, 25)
        Me.txtDesHis.MaxLength = 80
        Me.txtDesHis.Name = "txtDesHis"
        Me.txtDesHis.Size = New System.Drawing.Size(258, 21)
        Me.txtDesHis.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.txtDesHis, "Digite a Natureza da Operação, Exemplo:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Venda, Compra, Importação, Exportação, Devolução" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'lblCompl
        '
        Me.lblCompl.Location = New System.Drawing.Point(6, 46)
        Me.lblCompl.Name = "lblCompl"
        Me.lblCompl.Size = New System.Drawing.Size(72, 21)
        Me.lblCompl.TabIndex = 45
        Me.lblCompl.Text = "Complemento"
        Me.lblCompl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComNat
        '
        Me.txtComNat.Location = New System.Drawing.Point(80, 46)
        Me.txtComNat.MaxLength = 30
        Me.txtComNat.Name = "txtComNat"
        Me.txtComNat.Size = New System.Drawing.Size(258, 21)
        Me.txtComNat.TabIndex = 46
        Me.ToolTip1.SetToolTip(Me.txtComNat, "Digite um complemento para descrever esta Operação." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Este campo é só instrutivo, não vai ser transmitido na NFe" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Exe" & _
                "mplo: Para Simples Nacional, Para industria, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'cmdInsField_1
        '
        Me.cmdInsField_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInsField_1.Image = CType(Resources.GetObject("cmdInsField_1.Image"), System.Drawing.Image)
        Me.cmdInsField_1.Location = New System.Drawing.Point(291, 0)
        Me.cmdInsField_1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdInsField_1.Name = "cmdInsField_1"
        Me.cmdInsField_1.Size = New System.Drawing.Size(23, 23)
        Me.cmdInsField_1.TabIndex = 30
        Me.cmdInsField_1.TabStop = False
        Me.cmdInsField_1.Tag = "1"
        Me.ToolTip1.SetToolTip(Me.cmdInsField_1, "Insere Insc.Estadual ST")
        Me.cmdInsField_1.UseVisualStyleBackColor = True
        '
        'cmdInsField_0
        '
        Me.cmdInsField_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInsField_0.Image = CType(Resources.GetObject("cmdInsField_0.Image"), System.Drawing.Image)
        Me.cmdInsField_0.Location = New System.Drawing.Point(273, 0)
        Me.cmdInsField_0.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdInsField_0.Name = "cmdInsField_0"
        Me.cmdInsField_0.Size = New System.Drawing.Size(23, 23)
        Me.cmdInsField_0.TabIndex = 31
        Me.cmdInsField_0.TabStop = False
        Me.cmdInsField_0.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.cmdInsField_0, "Insere Insc.Estadual ST")
        Me.cmdInsField_0.UseVisualStyleBackColor = True
        '
        'CboRegTrib
        '
        Me.CboRegTrib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboRegTrib.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboRegTrib.FormattingEnabled = True
        Me.CboRegTrib.Items.AddRange(New Object() {"Normal", "Não Contribuinte", "Zona Franca", "Simples Nacional"})
        Me.CboRegTrib.Location = New System.Drawing.Point(80, 67)
        Me.CboRegTrib.Name = "CboRegTrib"
        Me.CboRegTrib.Size = New System.Drawing.Size(258, 21)
        Me.CboRegTrib.TabIndex = 47
        '
        'cboModoVenda
        '
        Me.cboModoVenda.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModoVenda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboModoVenda.FormattingEnabled = True
        Me.cboModoVenda.Items.AddRange(New Object() {"Consumidor", "Revenda", "Indústria"})
        Me.cboModoVenda.Location = New System.Drawing.Point(80, 88)
        Me.cboModoVenda.Name = "cboModoVenda"
        Me.cboModoVenda.Size = New System.Drawing.Size(258, 21)
        Me.cboModoVenda.TabIndex = 48
        '
        'cboTipoOpe
        '
        Me.cboTipoOpe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoOpe.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTipoOpe.FormattingEnabled = True
        Me.cboTipoOpe.Location = New System.Drawing.Point(80, 109)
        Me.cboTipoOpe.Name = "cboTipoOpe"
        Me.cboTipoOpe.Size = New System.Drawing.Size(258, 22)
        Me.cboTipoOpe.TabIndex = 49
        '
        'txtTextoObs
        '
        Me.txtTextoObs.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.txtTextoObs.Location = New System.Drawing.Point(0, 130)
        Me.txtTextoObs.Multiline = True
        Me.txtTextoObs.Name = "txtTextoObs"
        Me.txtTextoObs.ReadOnly = True
        Me.txtTextoObs.Size = New System.Drawing.Size(337, 47)
        Me.txtTextoObs.TabIndex = 50
        '
        'chkFlaNaoTot
        '
        Me.chkFlaNaoTot.Location = New System.Drawing.Point(3, 3)
        Me.chkFlaNaoTot.Name = "chkFlaNaoTot"
        Me.chkFlaNaoTot.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaNaoTot.TabIndex = 51
        Me.chkFlaNaoTot.Text = "Não soma n total da NF-e"
        Me.chkFlaNaoTot.UseVisualStyleBackColor = True
        '
        'chkFlaNaoFat
        '
        Me.chkFlaNaoFat.Location = New System.Drawing.Point(3, 26)
        Me.chkFlaNaoFat.Name = "chkFlaNaoFat"
        Me.chkFlaNaoFat.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaNaoFat.TabIndex = 52
        Me.chkFlaNaoFat.Text = "Não soma na Fatura"
        Me.chkFlaNaoFat.UseVisualStyleBackColor = True
        '
        'chkFlaIncIPI
        '
        Me.chkFlaIncIPI.ForeColor = System.Drawing.Color.Gray
        Me.chkFlaIncIPI.Location = New System.Drawing.Point(3, 49)
        Me.chkFlaIncIPI.Name = "chkFlaIncIPI"
        Me.chkFlaIncIPI.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaIncIPI.TabIndex = 53
        Me.chkFlaIncIPI.Text = "Incide IPI no Calc do ICMS"
        Me.chkFlaIncIPI.UseVisualStyleBackColor = True
        Me.chkFlaIncIPI.Visible = False
        '
        'chkFlaFreteIPI
        '
        Me.chkFlaFreteIPI.Location = New System.Drawing.Point(3, 72)
        Me.chkFlaFreteIPI.Name = "chkFlaFreteIPI"
        Me.chkFlaFreteIPI.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaFreteIPI.TabIndex = 54
        Me.chkFlaFreteIPI.Text = "Incide IPI no Frete"
        Me.chkFlaFreteIPI.UseVisualStyleBackColor = True
        '
        'chkNaoICMS
        '
        Me.chkNaoICMS.Location = New System.Drawing.Point(3, 95)
        Me.chkNaoICMS.Name = "chkNaoICMS"
        Me.chkNaoICMS.Size = New System.Drawing.Size(154, 17)
        Me.chkNaoICMS.TabIndex = 55
        Me.chkNaoICMS.Text = "Não Calcula ICMS"
        Me.chkNaoICMS.UseVisualStyleBackColor = True
        Me.chkNaoICMS.Visible = False
        '
        'chkICMSSub
        '
        Me.chkICMSSub.Location = New System.Drawing.Point(163, 3)
        Me.chkICMSSub.Name = "chkICMSSub"
        Me.chkICMSSub.Size = New System.Drawing.Size(154, 17)
        Me.chkICMSSub.TabIndex = 56
        Me.chkICMSSub.Text = "ICMS Subst"
        Me.chkICMSSub.UseVisualStyleBackColor = True
        '
        'chkDifAliq
        '
        Me.chkDifAliq.Location = New System.Drawing.Point(163, 26)
        Me.chkDifAliq.Name = "chkDifAliq"
        Me.chkDifAliq.Size = New System.Drawing.Size(154, 17)
        Me.chkDifAliq.TabIndex = 57
        Me.chkDifAliq.Text = "ICMS ST -  Dif de alíquota"
        Me.chkDifAliq.UseVisualStyleBackColor = True
        '
        'chkICMSUFDest
        '
        Me.chkICMSUFDest.Location = New System.Drawing.Point(163, 49)
        Me.chkICMSUFDest.Name = "chkICMSUFDest"
        Me.chkICMSUFDest.Size = New System.Drawing.Size(154, 17)
        Me.chkICMSUFDest.TabIndex = 58
        Me.chkICMSUFDest.Text = "ICMS para a UF de destino"
        Me.chkICMSUFDest.UseVisualStyleBackColor = True
        Me.chkICMSUFDest.Visible = False
        '
        'chkFlaCtb
        '
        Me.chkFlaCtb.Location = New System.Drawing.Point(163, 72)
        Me.chkFlaCtb.Name = "chkFlaCtb"
        Me.chkFlaCtb.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaCtb.TabIndex = 59
        Me.chkFlaCtb.Text = "Gera movimento contabil"
        Me.chkFlaCtb.UseVisualStyleBackColor = True
        '
        'cboComponente
        '
        Me.cboComponente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComponente.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboComponente.FormattingEnabled = True
        Me.cboComponente.Items.AddRange(New Object() {"Não Imprime Componentes", "Imprime Componentes", "Somente Componentes"})
        Me.cboComponente.Location = New System.Drawing.Point(0, 134)
        Me.cboComponente.Name = "cboComponente"
        Me.cboComponente.Size = New System.Drawing.Size(327, 21)
        Me.cboComponente.TabIndex = 60
        '
        'lblRedICMS
        '
        Me.lblRedICMS.Location = New System.Drawing.Point(69, 158)
        Me.lblRedICMS.Name = "lblRedICMS"
        Me.lblRedICMS.Size = New System.Drawing.Size(185, 21)
        Me.lblRedICMS.TabIndex = 61
        Me.lblRedICMS.Text = "Redução de ICMS"
        Me.lblRedICMS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRedICMS.Visible = False
        '
        'lblRedICMSST
        '
        Me.lblRedICMSST.Location = New System.Drawing.Point(69, 179)
        Me.lblRedICMSST.Name = "lblRedICMSST"
        Me.lblRedICMSST.Size = New System.Drawing.Size(185, 21)
        Me.lblRedICMSST.TabIndex = 62
        Me.lblRedICMSST.Text = "Redução de ICMS ST"
        Me.lblRedICMSST.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRedICMSST.Visible = False
        '
        'txtRedICMS
        '
        Me.txtRedICMS.DecimalPlaces = 2
        Me.txtRedICMS.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtRedICMS.InterceptArrowKeys = False
        Me.txtRedICMS.Location = New System.Drawing.Point(258, 158)
        Me.txtRedICMS.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRedICMS.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtRedICMS.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.txtRedICMS.Name = "txtRedICMS"
        Me.txtRedICMS.Size = New System.Drawing.Size(69, 21)
        Me.txtRedICMS.TabIndex = 63
        Me.txtRedICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRedICMS.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtRedICMS.Visible = False
        '
        'txtRedICMSST
        '
        Me.txtRedICMSST.DecimalPlaces = 4
        Me.txtRedICMSST.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtRedICMSST.InterceptArrowKeys = False
        Me.txtRedICMSST.Location = New System.Drawing.Point(258, 179)
        Me.txtRedICMSST.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRedICMSST.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtRedICMSST.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.txtRedICMSST.Name = "txtRedICMSST"
        Me.txtRedICMSST.Size = New System.Drawing.Size(69, 21)
        Me.txtRedICMSST.TabIndex = 64
        Me.txtRedICMSST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRedICMSST.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtRedICMSST.Visible = False
        '
        'lblAliICMSCreSN
        '
        Me.lblAliICMSCreSN.Location = New System.Drawing.Point(69, 200)
        Me.lblAliICMSCreSN.Name = "lblAliICMSCreSN"
        Me.lblAliICMSCreSN.Size = New System.Drawing.Size(185, 21)
        Me.lblAliICMSCreSN.TabIndex = 65
        Me.lblAliICMSCreSN.Text = "Crédito no SN"
        Me.lblAliICMSCreSN.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblAliICMSCreSN.Visible = False
        '
        'txtAliICMSCreSN
        '
        Me.txtAliICMSCreSN.DecimalPlaces = 4
        Me.txtAliICMSCreSN.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtAliICMSCreSN.InterceptArrowKeys = False
        Me.txtAliICMSCreSN.Location = New System.Drawing.Point(258, 200)
        Me.txtAliICMSCreSN.Margin = New System.Windows.Forms.Padding(0)
        Me.txtAliICMSCreSN.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtAliICMSCreSN.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.txtAliICMSCreSN.Name = "txtAliICMSCreSN"
        Me.txtAliICMSCreSN.Size = New System.Drawing.Size(69, 21)
        Me.txtAliICMSCreSN.TabIndex = 66
        Me.txtAliICMSCreSN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtAliICMSCreSN.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtAliICMSCreSN.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.Panel2.Controls.Add(Me.txtpDIf)
        Me.Panel2.Controls.Add(Me.lblpDif)
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.txtAliICMSCreSN)
        Me.Panel2.Controls.Add(Me.lblAliICMSCreSN)
        Me.Panel2.Controls.Add(Me.txtRedICMSST)
        Me.Panel2.Controls.Add(Me.txtRedICMS)
        Me.Panel2.Controls.Add(Me.lblRedICMSST)
        Me.Panel2.Controls.Add(Me.lblRedICMS)
        Me.Panel2.Controls.Add(Me.cboComponente)
        Me.Panel2.Location = New System.Drawing.Point(0, 177)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(338, 245)
        Me.Panel2.TabIndex = 67
        '
        'txtpDIf
        '
        Me.txtpDIf.DecimalPlaces = 4
        Me.txtpDIf.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtpDIf.InterceptArrowKeys = False
        Me.txtpDIf.Location = New System.Drawing.Point(258, 221)
        Me.txtpDIf.Margin = New System.Windows.Forms.Padding(0)
        Me.txtpDIf.Name = "txtpDIf"
        Me.txtpDIf.Size = New System.Drawing.Size(69, 21)
        Me.txtpDIf.TabIndex = 67
        Me.txtpDIf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtpDIf.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtpDIf.Visible = False
        '
        'lblpDif
        '
        Me.lblpDif.Location = New System.Drawing.Point(69, 221)
        Me.lblpDif.Name = "lblpDif"
        Me.lblpDif.Size = New System.Drawing.Size(185, 21)
        Me.lblpDif.TabIndex = 76
        Me.lblpDif.Text = "Percentual do diferimento"
        Me.lblpDif.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblpDif.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaNaoTot)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaNaoFat)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaIncIPI)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaFreteIPI)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkNaoICMS)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkICMSSub)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkDifAliq)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkICMSUFDest)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaCtb)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaMovEst)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkFlaDifDup)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkICMS52)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 18)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(338, 115)
        Me.FlowLayoutPanel1.TabIndex = 75
        '
        'chkFlaMovEst
        '
        Me.chkFlaMovEst.Location = New System.Drawing.Point(163, 95)
        Me.chkFlaMovEst.Name = "chkFlaMovEst"
        Me.chkFlaMovEst.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaMovEst.TabIndex = 68
        Me.chkFlaMovEst.Text = "Gera movimento estoque"
        Me.chkFlaMovEst.UseVisualStyleBackColor = True
        '
        'chkICMS52
        '
        Me.chkICMS52.Location = New System.Drawing.Point(323, 3)
        Me.chkICMS52.Name = "chkICMS52"
        Me.chkICMS52.Size = New System.Drawing.Size(154, 17)
        Me.chkICMS52.TabIndex = 69
        Me.chkICMS52.Text = "ICMS nº 52/2017"
        Me.chkICMS52.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(2, 2)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 13)
        Me.Label9.TabIndex = 67
        Me.Label9.Text = "Configuração"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.Panel3.Controls.Add(Me.cboEnqIPI)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.lblEnqIPI)
        Me.Panel3.Controls.Add(Me.Label12)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Controls.Add(Me.txtAliCofins)
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.txtAliPIS)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.cboTipoIPI)
        Me.Panel3.Controls.Add(Me.cboTipoCOFINS)
        Me.Panel3.Controls.Add(Me.cboTipoPIS)
        Me.Panel3.Location = New System.Drawing.Point(0, 423)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(338, 110)
        Me.Panel3.TabIndex = 68
        '
        'cboEnqIPI
        '
        Me.cboEnqIPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEnqIPI.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEnqIPI.FormattingEnabled = True
        Me.cboEnqIPI.Location = New System.Drawing.Point(62, 42)
        Me.cboEnqIPI.Name = "cboEnqIPI"
        Me.cboEnqIPI.Size = New System.Drawing.Size(208, 19)
        Me.cboEnqIPI.TabIndex = 69
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(268, 4)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 16)
        Me.Label13.TabIndex = 68
        Me.Label13.Text = "Aliq (%)"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(113, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(157, 16)
        Me.Label11.TabIndex = 67
        Me.Label11.Text = "CST"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEnqIPI
        '
        Me.lblEnqIPI.Location = New System.Drawing.Point(5, 42)
        Me.lblEnqIPI.Name = "lblEnqIPI"
        Me.lblEnqIPI.Size = New System.Drawing.Size(50, 21)
        Me.lblEnqIPI.TabIndex = 66
        Me.lblEnqIPI.Text = "Enq IPI"
        Me.lblEnqIPI.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(2, 2)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 64
        Me.Label12.Text = "Impostos "
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(5, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 21)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "IPI"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAliCofins
        '
        Me.txtAliCofins.Location = New System.Drawing.Point(271, 82)
        Me.txtAliCofins.MaxLength = 15
        Me.txtAliCofins.Name = "txtAliCofins"
        Me.txtAliCofins.Size = New System.Drawing.Size(57, 21)
        Me.txtAliCofins.TabIndex = 5
        Me.txtAliCofins.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(5, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(50, 21)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "PIS"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAliPIS
        '
        Me.txtAliPIS.Location = New System.Drawing.Point(271, 61)
        Me.txtAliPIS.MaxLength = 15
        Me.txtAliPIS.Name = "txtAliPIS"
        Me.txtAliPIS.Size = New System.Drawing.Size(57, 21)
        Me.txtAliPIS.TabIndex = 3
        Me.txtAliPIS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(5, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 21)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "COFINS"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTipoIPI
        '
        Me.cboTipoIPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoIPI.FormattingEnabled = True
        Me.cboTipoIPI.Location = New System.Drawing.Point(62, 21)
        Me.cboTipoIPI.Name = "cboTipoIPI"
        Me.cboTipoIPI.Size = New System.Drawing.Size(208, 21)
        Me.cboTipoIPI.TabIndex = 0
        '
        'cboTipoCOFINS
        '
        Me.cboTipoCOFINS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoCOFINS.FormattingEnabled = True
        Me.cboTipoCOFINS.Location = New System.Drawing.Point(62, 84)
        Me.cboTipoCOFINS.Name = "cboTipoCOFINS"
        Me.cboTipoCOFINS.Size = New System.Drawing.Size(208, 21)
        Me.cboTipoCOFINS.TabIndex = 4
        '
        'cboTipoPIS
        '
        Me.cboTipoPIS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoPIS.FormattingEnabled = True
        Me.cboTipoPIS.Location = New System.Drawing.Point(62, 63)
        Me.cboTipoPIS.Name = "cboTipoPIS"
        Me.cboTipoPIS.Size = New System.Drawing.Size(208, 21)
        Me.cboTipoPIS.TabIndex = 2
        '
        'txtObsNota
        '
        Me.txtObsNota.Location = New System.Drawing.Point(3, 559)
        Me.txtObsNota.Multiline = True
        Me.txtObsNota.Name = "txtObsNota"
        Me.txtObsNota.Size = New System.Drawing.Size(295, 85)
        Me.txtObsNota.TabIndex = 69
        '
        'txtObsCorp
        '
        Me.txtObsCorp.Location = New System.Drawing.Point(302, 559)
        Me.txtObsCorp.Multiline = True
        Me.txtObsCorp.Name = "txtObsCorp"
        Me.txtObsCorp.Size = New System.Drawing.Size(314, 85)
        Me.txtObsCorp.TabIndex = 70
        '
        'pnlTitItens_0
        '
        Me.pnlTitItens_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_0.Controls.Add(Me.cmdInsField_0)
        Me.pnlTitItens_0.Controls.Add(Me.lblDadAdic)
        Me.pnlTitItens_0.Location = New System.Drawing.Point(3, 536)
        Me.pnlTitItens_0.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTitItens_0.Name = "pnlTitItens_0"
        Me.pnlTitItens_0.Size = New System.Drawing.Size(298, 23)
        Me.pnlTitItens_0.TabIndex = 71
        '
        'lblDadAdic
        '
        Me.lblDadAdic.AutoSize = True
        Me.lblDadAdic.BackColor = System.Drawing.Color.Transparent
        Me.lblDadAdic.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.lblDadAdic.ForeColor = System.Drawing.Color.Black
        Me.lblDadAdic.Location = New System.Drawing.Point(3, 2)
        Me.lblDadAdic.Name = "lblDadAdic"
        Me.lblDadAdic.Size = New System.Drawing.Size(144, 13)
        Me.lblDadAdic.TabIndex = 3
        Me.lblDadAdic.Text = "Dados Adicionais da NFe"
        '
        'pnlTitItens_1
        '
        Me.pnlTitItens_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_1.Controls.Add(Me.cmdInsField_1)
        Me.pnlTitItens_1.Controls.Add(Me.lblCorpNF)
        Me.pnlTitItens_1.Location = New System.Drawing.Point(299, 536)
        Me.pnlTitItens_1.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTitItens_1.Name = "pnlTitItens_1"
        Me.pnlTitItens_1.Size = New System.Drawing.Size(317, 23)
        Me.pnlTitItens_1.TabIndex = 72
        '
        'lblCorpNF
        '
        Me.lblCorpNF.AutoSize = True
        Me.lblCorpNF.BackColor = System.Drawing.Color.Transparent
        Me.lblCorpNF.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.lblCorpNF.ForeColor = System.Drawing.Color.Black
        Me.lblCorpNF.Location = New System.Drawing.Point(3, 2)
        Me.lblCorpNF.Name = "lblCorpNF"
        Me.lblCorpNF.Size = New System.Drawing.Size(121, 13)
        Me.lblCorpNF.TabIndex = 3
        Me.lblCorpNF.Text = "Obs no corpo da NFe"
        '
        'sprCFO
        '
        Me.sprCFO.AllowUserToAddRows = False
        Me.sprCFO.AllowUserToDeleteRows = False
        Me.sprCFO.AllowUserToResizeColumns = False
        Me.sprCFO.AllowUserToResizeRows = False
        Me.sprCFO.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.sprCFO.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprCFO.ColumnHeadersHeight = 32
        Me.sprCFO.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column6, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column7, Me.Column8, Me.Column9})
        Me.sprCFO.GridColor = System.Drawing.Color.PaleGoldenrod
        Me.sprCFO.Location = New System.Drawing.Point(344, 25)
        Me.sprCFO.Name = "sprCFO"
        Me.sprCFO.RowHeadersVisible = False
        Me.sprCFO.RowTemplate.Height = 18
        Me.sprCFO.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.sprCFO.Size = New System.Drawing.Size(269, 508)
        Me.sprCFO.TabIndex = 73
        '
        'Column6
        '
        Me.Column6.HeaderText = "Column6"
        Me.Column6.Name = "Column6"
        Me.Column6.Visible = False
        '
        'Column1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = "UF"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 65
        '
        'Column2
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column2.HeaderText = "ICMS"
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 50
        '
        'Column3
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column3.HeaderText = "ICMS Interna"
        Me.Column3.Name = "Column3"
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.ToolTipText = "Percentual ICMS Interna, usado para cáculo de ICMS ST ou ICMS outro estado"
        Me.Column3.Width = 50
        '
        'Column4
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column4.HeaderText = "FCP"
        Me.Column4.Name = "Column4"
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.ToolTipText = "Imposto de Fundo de Combate a pobreza, usado para operações de ICMS outra UF"
        Me.Column4.Width = 50
        '
        'Column5
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.ButtonFace
        DataGridViewCellStyle5.NullValue = CType(Resources.GetObject("DataGridViewCellStyle5.NullValue"), Object)
        Me.Column5.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column5.HeaderText = ""
        Me.Column5.Image = CType(Resources.GetObject("Column5.Image"), System.Drawing.Image)
        Me.Column5.Name = "Column5"
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column5.Width = 30
        '
        'Column7
        '
        Me.Column7.HeaderText = "Column7"
        Me.Column7.Name = "Column7"
        Me.Column7.Visible = False
        '
        'Column8
        '
        Me.Column8.HeaderText = "Column8"
        Me.Column8.Name = "Column8"
        Me.Column8.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "Column9"
        Me.Column9.Name = "Column9"
        Me.Column9.Visible = False
        '
        'ChkFlaECF
        '
        Me.ChkFlaECF.AutoSize = True
        Me.ChkFlaECF.Location = New System.Drawing.Point(258, 6)
        Me.ChkFlaECF.Name = "ChkFlaECF"
        Me.ChkFlaECF.Size = New System.Drawing.Size(45, 17)
        Me.ChkFlaECF.TabIndex = 74
        Me.ChkFlaECF.Text = "ECF"
        Me.ChkFlaECF.UseVisualStyleBackColor = True
        Me.ChkFlaECF.Visible = False
        '
        'chkFlaDifDup
        '
        Me.chkFlaDifDup.Location = New System.Drawing.Point(323, 26)
        Me.chkFlaDifDup.Name = "chkFlaDifDup"
        Me.chkFlaDifDup.Size = New System.Drawing.Size(154, 17)
        Me.chkFlaDifDup.TabIndex = 70
        Me.chkFlaDifDup.Text = "DIFAL Base Dupla"
        Me.chkFlaDifDup.UseVisualStyleBackColor = True
        '
        'frmTABNatureza
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(613, 699)
        Me.ControlBox = False
        Me.Controls.Add(Me.ChkFlaECF)
        Me.Controls.Add(Me.sprCFO)
        Me.Controls.Add(Me.pnlTitItens_1)
        Me.Controls.Add(Me.pnlTitItens_0)
        Me.Controls.Add(Me.txtObsCorp)
        Me.Controls.Add(Me.txtObsNota)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.txtTextoObs)
        Me.Controls.Add(Me.cboTipoOpe)
        Me.Controls.Add(Me.cboModoVenda)
        Me.Controls.Add(Me.CboRegTrib)
        Me.Controls.Add(Me.txtComNat)
        Me.Controls.Add(Me.lblCompl)
        Me.Controls.Add(Me.txtDesHis)
        Me.Controls.Add(Me.chkPadrao)
        Me.Controls.Add(Me.txtCodHis)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmTABNatureza"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "a"
        Me.Panel1.ResumeLayout(False)
        CType(Me.txtRedICMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRedICMSST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAliICMSCreSN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.txtpDIf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlTitItens_0.ResumeLayout(False)
        Me.pnlTitItens_0.PerformLayout()
        Me.pnlTitItens_1.ResumeLayout(False)
        Me.pnlTitItens_1.PerformLayout()
        CType(Me.sprCFO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
