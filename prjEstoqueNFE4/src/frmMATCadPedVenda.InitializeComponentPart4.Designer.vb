Partial Class frmMATCadPedVenda
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento abaixo é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.col_15.Visible = False
        Me.col_16.HeaderText = ""
        Me.col_16.Name = "col_16"
        Me.col_16.ReadOnly = True
        Me.col_16.Visible = False
        Me.col_17.HeaderText = ""
        Me.col_17.Name = "col_17"
        Me.col_17.ReadOnly = True
        Me.col_17.Visible = False
        Me.col_18.HeaderText = ""
        Me.col_18.Name = "col_18"
        Me.col_18.ReadOnly = True
        Me.col_18.Visible = False
        Me.col_19.HeaderText = ""
        Me.col_19.Name = "col_19"
        Me.col_19.ReadOnly = True
        Me.col_19.Visible = False
        Me.col_20.HeaderText = ""
        Me.col_20.Name = "col_20"
        Me.col_20.ReadOnly = True
        Me.col_20.Visible = False
        Me.col_21.HeaderText = ""
        Me.col_21.Name = "col_21"
        Me.col_21.ReadOnly = True
        Me.col_21.Visible = False
        '
        'tabHidden
        '
        Me.tabHidden.Controls.Add(Me.TabPage2)
        Me.tabHidden.Controls.Add(Me.TabPage1)
        Me.tabHidden.Location = New System.Drawing.Point(802, 105)
        Me.tabHidden.Name = "tabHidden"
        Me.tabHidden.SelectedIndex = 0
        Me.tabHidden.Size = New System.Drawing.Size(74, 29)
        Me.tabHidden.TabIndex = 127
        Me.tabHidden.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(66, 2)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(66, 2)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'tabExtNFe
        '
        Me.tabExtNFe.Controls.Add(Me.pnlFolder_2)
        Me.tabExtNFe.Controls.Add(Me.pnlFolder_1)
        Me.tabExtNFe.Controls.Add(Me.pnlFolder_3)
        Me.tabExtNFe.Location = New System.Drawing.Point(-900, 19)
        Me.tabExtNFe.Name = "tabExtNFe"
        Me.tabExtNFe.SelectedIndex = 0
        Me.tabExtNFe.Size = New System.Drawing.Size(303, 229)
        Me.tabExtNFe.TabIndex = 1004
        '
        'pnlFolder_2
        '
        Me.pnlFolder_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlFolder_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFolder_2.Controls.Add(Me.txtVlrPago_1)
        Me.pnlFolder_2.Controls.Add(Me.pnlMeio_1)
        Me.pnlFolder_2.Controls.Add(Me.lblGenerico_12)
        Me.pnlFolder_2.Controls.Add(Me.txtQtdParc_1)
        Me.pnlFolder_2.Controls.Add(Me.cboCondPagto_1)
        Me.pnlFolder_2.Controls.Add(Me.lblGenerico_17)
        Me.pnlFolder_2.Location = New System.Drawing.Point(4, 23)
        Me.pnlFolder_2.Name = "pnlFolder_2"
        Me.pnlFolder_2.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFolder_2.Size = New System.Drawing.Size(295, 202)
        Me.pnlFolder_2.TabIndex = 0
        Me.pnlFolder_2.Text = "Parcelas"
        '
        'txtVlrPago_1
        '
        Me.txtVlrPago_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.txtVlrPago_1.DecimalPlaces = 2
        Me.txtVlrPago_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrPago_1.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrPago_1.InterceptArrowKeys = False
        Me.txtVlrPago_1.Location = New System.Drawing.Point(125, 178)
        Me.txtVlrPago_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrPago_1.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.txtVlrPago_1.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.txtVlrPago_1.Name = "txtVlrPago_1"
        Me.txtVlrPago_1.ReadOnly = True
        Me.txtVlrPago_1.Size = New System.Drawing.Size(88, 20)
        Me.txtVlrPago_1.TabIndex = 201
        Me.txtVlrPago_1.TabStop = False
        Me.txtVlrPago_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrPago_1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'pnlMeio_1
        '
        Me.pnlMeio_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlMeio_1.Controls.Add(Me.pnlLinhaFat_1)
        Me.pnlMeio_1.Controls.Add(Me.sprFatura_1)
        Me.pnlMeio_1.Location = New System.Drawing.Point(0, 45)
        Me.pnlMeio_1.Name = "pnlMeio_1"
        Me.pnlMeio_1.Size = New System.Drawing.Size(297, 130)
        Me.pnlMeio_1.TabIndex = 4
        '
        'pnlLinhaFat_1
        '
        Me.pnlLinhaFat_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.pnlLinhaFat_1.Controls.Add(Me.txtConChqAlt)
        Me.pnlLinhaFat_1.Controls.Add(Me.txtIni)
        Me.pnlLinhaFat_1.Controls.Add(Me.txtColFimFat)
        Me.pnlLinhaFat_1.Controls.Add(Me.txtColIniFat)
        Me.pnlLinhaFat_1.Controls.Add(Me.txtVlrChq_1)
        Me.pnlLinhaFat_1.Controls.Add(Me.txtDtaChq_1)
        Me.pnlLinhaFat_1.Controls.Add(Me.txtQtdDia_1)
        Me.pnlLinhaFat_1.Location = New System.Drawing.Point(0, 22)
        Me.pnlLinhaFat_1.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLinhaFat_1.Name = "pnlLinhaFat_1"
        Me.pnlLinhaFat_1.Size = New System.Drawing.Size(295, 15)
        Me.pnlLinhaFat_1.TabIndex = 5
        Me.pnlLinhaFat_1.Visible = False
        '
        'txtConChqAlt
        '
        Me.txtConChqAlt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtConChqAlt.Location = New System.Drawing.Point(219, 1)
        Me.txtConChqAlt.Name = "txtConChqAlt"
        Me.txtConChqAlt.Size = New System.Drawing.Size(46, 13)
        Me.txtConChqAlt.TabIndex = 12
        '
        'txtIni
        '
        Me.txtIni.Location = New System.Drawing.Point(187, 38)
        Me.txtIni.Name = "txtIni"
        Me.txtIni.Size = New System.Drawing.Size(48, 20)
        Me.txtIni.TabIndex = 11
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
        Me.txtColIniFat.Location = New System.Drawing.Point(15, 38)
        Me.txtColIniFat.Name = "txtColIniFat"
        Me.txtColIniFat.Size = New System.Drawing.Size(48, 20)
        Me.txtColIniFat.TabIndex = 0
        '
        'txtVlrChq_1
        '
        Me.txtVlrChq_1.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrChq_1.DecimalPlaces = 2
        Me.txtVlrChq_1.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrChq_1.InterceptArrowKeys = False
        Me.txtVlrChq_1.Location = New System.Drawing.Point(125, -1)
        Me.txtVlrChq_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrChq_1.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrChq_1.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtVlrChq_1.Name = "txtVlrChq_1"
        Me.txtVlrChq_1.ReadOnly = True
        Me.txtVlrChq_1.Size = New System.Drawing.Size(88, 20)
        Me.txtVlrChq_1.TabIndex = 2
        Me.txtVlrChq_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrChq_1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtDtaChq_1
        '
        Me.txtDtaChq_1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaChq_1.Location = New System.Drawing.Point(47, -2)
        Me.txtDtaChq_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaChq_1.Name = "txtDtaChq_1"
        Me.txtDtaChq_1.Size = New System.Drawing.Size(78, 20)
        Me.txtDtaChq_1.TabIndex = 1
        '
        'txtQtdDia_1
        '
        Me.txtQtdDia_1.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtQtdDia_1.Location = New System.Drawing.Point(0, -1)
        Me.txtQtdDia_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQtdDia_1.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtQtdDia_1.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtQtdDia_1.Name = "txtQtdDia_1"
        Me.txtQtdDia_1.Size = New System.Drawing.Size(43, 20)
        Me.txtQtdDia_1.TabIndex = 0
        Me.txtQtdDia_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtQtdDia_1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sprFatura_1
        '
        Me.sprFatura_1.AllowUserToAddRows = False
        Me.sprFatura_1.AllowUserToDeleteRows = False
        Me.sprFatura_1.AllowUserToResizeColumns = False
        Me.sprFatura_1.AllowUserToResizeRows = False
        Me.sprFatura_1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprFatura_1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprFatura_1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprFatura_1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11})
        Me.sprFatura_1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprFatura_1.GridColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.sprFatura_1.Location = New System.Drawing.Point(0, 0)
        Me.sprFatura_1.Margin = New System.Windows.Forms.Padding(0)
        Me.sprFatura_1.MultiSelect = False
        Me.sprFatura_1.Name = "sprFatura_1"
        Me.sprFatura_1.ReadOnly = True
        Me.sprFatura_1.RowHeadersVisible = False
        DataGridViewCellStyle41.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        DataGridViewCellStyle41.SelectionForeColor = System.Drawing.Color.Black
        Me.sprFatura_1.RowsDefaultCellStyle = DataGridViewCellStyle41
        Me.sprFatura_1.RowTemplate.Height = 20
        Me.sprFatura_1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.sprFatura_1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprFatura_1.ShowCellErrors = False
        Me.sprFatura_1.ShowCellToolTips = False
        Me.sprFatura_1.ShowEditingIcon = False
        Me.sprFatura_1.ShowRowErrors = False
        Me.sprFatura_1.Size = New System.Drawing.Size(295, 122)
        Me.sprFatura_1.TabIndex = 1
        Me.sprFatura_1.TabStop = False
        '
        'Column1
        '
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle42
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
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle43
        Me.Column3.HeaderText = "Valor"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 90
        '
        'Column4
        '
        Me.Column4.HeaderText = "PG"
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
        'lblGenerico_12
        '
        Me.lblGenerico_12.Location = New System.Drawing.Point(195, 2)
        Me.lblGenerico_12.Name = "lblGenerico_12"
        Me.lblGenerico_12.Size = New System.Drawing.Size(53, 19)
        Me.lblGenerico_12.TabIndex = 200
        Me.lblGenerico_12.Text = "Parcelas"
        Me.lblGenerico_12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQtdParc_1
        '
        Me.txtQtdParc_1.Location = New System.Drawing.Point(251, 2)
        Me.txtQtdParc_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQtdParc_1.Name = "txtQtdParc_1"
        Me.txtQtdParc_1.Size = New System.Drawing.Size(39, 20)
        Me.txtQtdParc_1.TabIndex = 1
        Me.txtQtdParc_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtQtdParc_1.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'cboCondPagto_1
        '
        Me.cboCondPagto_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.cboCondPagto_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCondPagto_1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboCondPagto_1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCondPagto_1.FormattingEnabled = True
        Me.cboCondPagto_1.Items.AddRange(New Object() {"Desc", "Acres"})
        Me.cboCondPagto_1.Location = New System.Drawing.Point(5, 1)
        Me.cboCondPagto_1.Margin = New System.Windows.Forms.Padding(0)
        Me.cboCondPagto_1.Name = "cboCondPagto_1"
        Me.cboCondPagto_1.Size = New System.Drawing.Size(187, 20)
        Me.cboCondPagto_1.TabIndex = 2
        '
        'lblGenerico_17
        '
        Me.lblGenerico_17.BackColor = System.Drawing.Color.Transparent
        Me.lblGenerico_17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGenerico_17.Location = New System.Drawing.Point(2, 178)
        Me.lblGenerico_17.Name = "lblGenerico_17"
        Me.lblGenerico_17.Size = New System.Drawing.Size(123, 19)
        Me.lblGenerico_17.TabIndex = 200
        Me.lblGenerico_17.Text = "Total Pago"
        Me.lblGenerico_17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlFolder_1
        '
        Me.pnlFolder_1.BackColor = System.Drawing.Color.SeaShell
        Me.pnlFolder_1.Controls.Add(Me.lstCondic)
        Me.pnlFolder_1.Location = New System.Drawing.Point(4, 23)
        Me.pnlFolder_1.Name = "pnlFolder_1"
        Me.pnlFolder_1.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFolder_1.Size = New System.Drawing.Size(295, 202)
        Me.pnlFolder_1.TabIndex = 1
        Me.pnlFolder_1.Text = "Condições"
        '
        'lstCondic
        '
        Me.lstCondic.BackColor = System.Drawing.Color.SeaShell
        Me.lstCondic.FormattingEnabled = True
        Me.lstCondic.Location = New System.Drawing.Point(1, 0)
        Me.lstCondic.Name = "lstCondic"
        Me.lstCondic.Size = New System.Drawing.Size(288, 199)
        Me.lstCondic.TabIndex = 0
        '
        'pnlFolder_3
        '
        Me.pnlFolder_3.BackColor = System.Drawing.Color.Honeydew
        Me.pnlFolder_3.Controls.Add(Me.lstCheckList)
        Me.pnlFolder_3.Controls.Add(Me.cboClaVenda)
        Me.pnlFolder_3.Controls.Add(Me.lblGenerico_11)
        Me.pnlFolder_3.Location = New System.Drawing.Point(4, 23)
        Me.pnlFolder_3.Name = "pnlFolder_3"
        Me.pnlFolder_3.Size = New System.Drawing.Size(295, 202)
        Me.pnlFolder_3.TabIndex = 2
        Me.pnlFolder_3.Text = "Checklist"
        '
        'lstCheckList
        '
        Me.lstCheckList.BackColor = System.Drawing.Color.Honeydew
        Me.lstCheckList.FormattingEnabled = True
        Me.lstCheckList.Location = New System.Drawing.Point(3, 32)
        Me.lstCheckList.Name = "lstCheckList"
        Me.lstCheckList.Size = New System.Drawing.Size(288, 169)
        Me.lstCheckList.TabIndex = 111
        '
        'cboClaVenda
        '
        Me.cboClaVenda.BackColor = System.Drawing.SystemColors.Window
        Me.cboClaVenda.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboClaVenda.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboClaVenda.FormattingEnabled = True
        Me.cboClaVenda.Items.AddRange(New Object() {"Consumidor", "Revenda", "Industria"})
        Me.cboClaVenda.Location = New System.Drawing.Point(73, 5)
        Me.cboClaVenda.Margin = New System.Windows.Forms.Padding(0)
        Me.cboClaVenda.Name = "cboClaVenda"
        Me.cboClaVenda.Size = New System.Drawing.Size(211, 20)
        Me.cboClaVenda.TabIndex = 110
        Me.cboClaVenda.Visible = False
        '
        'lblGenerico_11
        '
        Me.lblGenerico_11.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGenerico_11.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGenerico_11.Location = New System.Drawing.Point(3, 6)
        Me.lblGenerico_11.Name = "lblGenerico_11"
        Me.lblGenerico_11.Size = New System.Drawing.Size(67, 14)
        Me.lblGenerico_11.TabIndex = 15
        Me.lblGenerico_11.Text = "Documento"
        Me.lblGenerico_11.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblGenerico_11.Visible = False
        '
        'SayCancelado
        '
        Me.SayCancelado.Location = New System.Drawing.Point(786, 400)
        Me.SayCancelado.Name = "SayCancelado"
        Me.SayCancelado.Size = New System.Drawing.Size(228, 140)
        Me.SayCancelado.TabIndex = 1005
        Me.SayCancelado.TabStop = False
        Me.SayCancelado.Visible = False
        '
        'pnlPagto_1
        '
        Me.pnlPagto_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlPagto_1.Controls.Add(Me.pnlMeio_0)
        Me.pnlPagto_1.Controls.Add(Me.txtObsPagto)
        Me.pnlPagto_1.Controls.Add(Me.lblGen_3)
        Me.pnlPagto_1.Controls.Add(Me.txtVlrPago)
        Me.pnlPagto_1.Controls.Add(Me.lblGen_31)
        Me.pnlPagto_1.Controls.Add(Me.chkPreencheAuto)
        Me.pnlPagto_1.Location = New System.Drawing.Point(562, 300)
        Me.pnlPagto_1.Name = "pnlPagto_1"
        Me.pnlPagto_1.Size = New System.Drawing.Size(460, 193)
        Me.pnlPagto_1.TabIndex = 1009
        '
        'txtObsPagto
        '
        Me.txtObsPagto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtObsPagto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtObsPagto.Location = New System.Drawing.Point(97, 154)
        Me.txtObsPagto.Margin = New System.Windows.Forms.Padding(0)
        Me.txtObsPagto.MaxLength = 0
        Me.txtObsPagto.Multiline = True
        Me.txtObsPagto.Name = "txtObsPagto"
        Me.txtObsPagto.Size = New System.Drawing.Size(363, 33)
        Me.txtObsPagto.TabIndex = 1013
        Me.txtObsPagto.TabStop = False
        Me.txtObsPagto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGen_3
        '
        Me.lblGen_3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_3.Location = New System.Drawing.Point(3, 154)
        Me.lblGen_3.Name = "lblGen_3"
        Me.lblGen_3.Size = New System.Drawing.Size(97, 33)
        Me.lblGen_3.TabIndex = 1012
        Me.lblGen_3.Text = "Observação de Pagto"
        '
        'txtVlrPago
        '
        Me.txtVlrPago.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.txtVlrPago.DecimalPlaces = 2
        Me.txtVlrPago.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrPago.InterceptArrowKeys = False
        Me.txtVlrPago.Location = New System.Drawing.Point(205, 132)
        Me.txtVlrPago.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrPago.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrPago.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtVlrPago.Name = "txtVlrPago"
        Me.txtVlrPago.ReadOnly = True
        Me.txtVlrPago.Size = New System.Drawing.Size(88, 20)
        Me.txtVlrPago.TabIndex = 1011
        Me.txtVlrPago.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrPago.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblGen_31
        '
        Me.lblGen_31.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblGen_31.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblGen_31.Location = New System.Drawing.Point(124, 134)
        Me.lblGen_31.Name = "lblGen_31"
        Me.lblGen_31.Size = New System.Drawing.Size(81, 14)
        Me.lblGen_31.TabIndex = 1010
        Me.lblGen_31.Text = "Total Pago"
        Me.lblGen_31.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkPreencheAuto
        '
        Me.chkPreencheAuto.AutoSize = True
        Me.chkPreencheAuto.Location = New System.Drawing.Point(3, 133)
        Me.chkPreencheAuto.Name = "chkPreencheAuto"
        Me.chkPreencheAuto.Size = New System.Drawing.Size(97, 18)
        Me.chkPreencheAuto.TabIndex = 1009
        Me.chkPreencheAuto.Text = "Preenche Auto"
        Me.chkPreencheAuto.UseVisualStyleBackColor = True
        '
        'pnlMeio_0
        '
        Me.pnlMeio_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlMeio_0.Controls.Add(Me.cmdHabPnlExt)
        Me.pnlMeio_0.Controls.Add(Me.pnlLinhaFat_0)
        Me.pnlMeio_0.Controls.Add(Me.sprFatura_0)
        Me.pnlMeio_0.Location = New System.Drawing.Point(0, 0)
        Me.pnlMeio_0.Name = "pnlMeio_0"
        Me.pnlMeio_0.Size = New System.Drawing.Size(460, 130)
        Me.pnlMeio_0.TabIndex = 1008
        '
        'cmdHabPnlExt
        '
        Me.cmdHabPnlExt.BackColor = System.Drawing.Color.Transparent
        Me.cmdHabPnlExt.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdHabPnlExt.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdHabPnlExt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHabPnlExt.Location = New System.Drawing.Point(439, 21)
        Me.cmdHabPnlExt.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.cmdHabPnlExt.Name = "cmdHabPnlExt"
        Me.cmdHabPnlExt.Size = New System.Drawing.Size(21, 21)
        Me.cmdHabPnlExt.TabIndex = 106
        Me.cmdHabPnlExt.TabStop = False
        Me.cmdHabPnlExt.UseVisualStyleBackColor = False
        '
        'pnlLinhaFat_0
        '
        Me.pnlLinhaFat_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.pnlLinhaFat_0.Controls.Add(Me.cboQtdParc)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtDtaRec_0)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtColFimFat_0)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtColIniFat_0)
        Me.pnlLinhaFat_0.Controls.Add(Me.cboTipFat)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtVlrChq_0)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtDtaChq_0)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtQtdDia_0)
        Me.pnlLinhaFat_0.Controls.Add(Me.cboCtaCedente)
        Me.pnlLinhaFat_0.Controls.Add(Me.cboCadCtaBanco)
        Me.pnlLinhaFat_0.Controls.Add(Me.cboOperCard)
        Me.pnlLinhaFat_0.Controls.Add(Me.txtCodChq)
        Me.pnlLinhaFat_0.Location = New System.Drawing.Point(0, 22)
        Me.pnlLinhaFat_0.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLinhaFat_0.Name = "pnlLinhaFat_0"
        Me.pnlLinhaFat_0.Size = New System.Drawing.Size(438, 22)
        Me.pnlLinhaFat_0.TabIndex = 5
        Me.pnlLinhaFat_0.Visible = False
        '
        'cboQtdParc
        '
        Me.cboQtdParc.BackColor = System.Drawing.SystemColors.Window
        Me.cboQtdParc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQtdParc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboQtdParc.FormattingEnabled = True
        Me.cboQtdParc.Items.AddRange(New Object() {"Adiant", "Carteira", "Banco", "Cheque", "C.Credito", "Deposito", "Cash"})
        Me.cboQtdParc.Location = New System.Drawing.Point(397, 1)
        Me.cboQtdParc.Margin = New System.Windows.Forms.Padding(0)
        Me.cboQtdParc.Name = "cboQtdParc"
        Me.cboQtdParc.Size = New System.Drawing.Size(38, 22)
        Me.cboQtdParc.TabIndex = 116
        '
        'cboCtaCedente
        '
        Me.cboCtaCedente.BackColor = System.Drawing.SystemColors.Window
        Me.cboCtaCedente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCtaCedente.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboCtaCedente.FormattingEnabled = True
        Me.cboCtaCedente.Items.AddRange(New Object() {"Adiant", "Carteira", "Banco", "Cheque", "C.Credito", "Deposito", "Cash"})
        Me.cboCtaCedente.Location = New System.Drawing.Point(326, 1)
        Me.cboCtaCedente.Margin = New System.Windows.Forms.Padding(0)
        Me.cboCtaCedente.Name = "cboCtaCedente"
        Me.cboCtaCedente.Size = New System.Drawing.Size(71, 22)
        Me.cboCtaCedente.TabIndex = 115
        '
        'cboCadCtaBanco
        '
        Me.cboCadCtaBanco.BackColor = System.Drawing.SystemColors.Window
        Me.cboCadCtaBanco.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCadCtaBanco.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboCadCtaBanco.FormattingEnabled = True
        Me.cboCadCtaBanco.Items.AddRange(New Object() {"Adiant", "Carteira", "Banco", "Cheque", "C.Credito", "Deposito", "Cash"})
        Me.cboCadCtaBanco.Location = New System.Drawing.Point(326, 1)
        Me.cboCadCtaBanco.Margin = New System.Windows.Forms.Padding(0)
        Me.cboCadCtaBanco.Name = "cboCadCtaBanco"
        Me.cboCadCtaBanco.Size = New System.Drawing.Size(71, 22)
        Me.cboCadCtaBanco.TabIndex = 114
        '
        'cboOperCard
        '
        Me.cboOperCard.BackColor = System.Drawing.SystemColors.Window
        Me.cboOperCard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperCard.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboOperCard.FormattingEnabled = True
        Me.cboOperCard.Items.AddRange(New Object() {"Adiant", "Carteira", "Banco", "Cheque", "C.Credito", "Deposito", "Cash"})
        Me.cboOperCard.Location = New System.Drawing.Point(326, 1)
        Me.cboOperCard.Margin = New System.Windows.Forms.Padding(0)
        Me.cboOperCard.Name = "cboOperCard"
        Me.cboOperCard.Size = New System.Drawing.Size(71, 22)
        Me.cboOperCard.TabIndex = 113
        '
        'txtCodChq
        '
        Me.txtCodChq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodChq.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodChq.Location = New System.Drawing.Point(326, 1)
        Me.txtCodChq.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodChq.MaxLength = 6
        Me.txtCodChq.Name = "txtCodChq"
        Me.txtCodChq.Size = New System.Drawing.Size(71, 20)
        Me.txtCodChq.TabIndex = 112
        Me.txtCodChq.TabStop = False
        Me.txtCodChq.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDtaRec_0
        '
        Me.txtDtaRec_0.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaRec_0.Location = New System.Drawing.Point(0, 1)
        Me.txtDtaRec_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaRec_0.Name = "txtDtaRec_0"
        Me.txtDtaRec_0.Size = New System.Drawing.Size(74, 20)
        Me.txtDtaRec_0.TabIndex = 12
        '
        'txtColFimFat_0
        '
        Me.txtColFimFat_0.Location = New System.Drawing.Point(187, 38)
        Me.txtColFimFat_0.Name = "txtColFimFat_0"
        Me.txtColFimFat_0.Size = New System.Drawing.Size(48, 20)
        Me.txtColFimFat_0.TabIndex = 11
        '
        'txtColIniFat_0
        '
        Me.txtColIniFat_0.Location = New System.Drawing.Point(133, 38)
        Me.txtColIniFat_0.Name = "txtColIniFat_0"
        Me.txtColIniFat_0.Size = New System.Drawing.Size(48, 20)
        Me.txtColIniFat_0.TabIndex = 4
        '
        'cboTipFat
        '
        Me.cboTipFat.BackColor = System.Drawing.SystemColors.Window
        Me.cboTipFat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipFat.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboTipFat.FormattingEnabled = True
        Me.cboTipFat.Items.AddRange(New Object() {"Adiant", "Carteira", "Banco", "Cheque", "C.Credito", "Deposito", "Cash"})
        Me.cboTipFat.Location = New System.Drawing.Point(258, 1)
        Me.cboTipFat.Margin = New System.Windows.Forms.Padding(0)
        Me.cboTipFat.Name = "cboTipFat"
        Me.cboTipFat.Size = New System.Drawing.Size(68, 22)
        Me.cboTipFat.TabIndex = 3
        '
        'txtVlrChq_0
        '
        Me.txtVlrChq_0.BackColor = System.Drawing.SystemColors.Window
        Me.txtVlrChq_0.DecimalPlaces = 2
        Me.txtVlrChq_0.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrChq_0.InterceptArrowKeys = False
        Me.txtVlrChq_0.Location = New System.Drawing.Point(186, 1)
        Me.txtVlrChq_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrChq_0.Maximum = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.txtVlrChq_0.Minimum = New Decimal(New Integer() {1410065408, 2, 0, -2147483648})
        Me.txtVlrChq_0.Name = "txtVlrChq_0"
        Me.txtVlrChq_0.ReadOnly = True
        Me.txtVlrChq_0.Size = New System.Drawing.Size(72, 20)
        Me.txtVlrChq_0.TabIndex = 2
        Me.txtVlrChq_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrChq_0.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtDtaChq_0
        '
        Me.txtDtaChq_0.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaChq_0.Location = New System.Drawing.Point(112, 1)
        Me.txtDtaChq_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaChq_0.Name = "txtDtaChq_0"
        Me.txtDtaChq_0.Size = New System.Drawing.Size(74, 20)
        Me.txtDtaChq_0.TabIndex = 1
        '
        'txtQtdDia_0
        '
        Me.txtQtdDia_0.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtQtdDia_0.Location = New System.Drawing.Point(74, 1)
        Me.txtQtdDia_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQtdDia_0.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.txtQtdDia_0.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.txtQtdDia_0.Name = "txtQtdDia_0"
        Me.txtQtdDia_0.Size = New System.Drawing.Size(38, 20)
        Me.txtQtdDia_0.TabIndex = 0
        Me.txtQtdDia_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtQtdDia_0.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtQtdDia_0.Value = New Decimal(New Integer() {365, 0, 0, 0})
        '
        'sprFatura_0
        '
        Me.sprFatura_0.AllowUserToAddRows = False
        Me.sprFatura_0.AllowUserToDeleteRows = False
        Me.sprFatura_0.AllowUserToResizeColumns = False
        Me.sprFatura_0.AllowUserToResizeRows = False
        Me.sprFatura_0.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprFatura_0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprFatura_0.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprFatura_0.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column21, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11})
        Me.sprFatura_0.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprFatura_0.GridColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.sprFatura_0.Location = New System.Drawing.Point(0, 0)
        Me.sprFatura_0.Margin = New System.Windows.Forms.Padding(0)
        Me.sprFatura_0.MultiSelect = False
        Me.sprFatura_0.Name = "sprFatura_0"
        Me.sprFatura_0.ReadOnly = True
        Me.sprFatura_0.RowHeadersVisible = False
        DataGridViewCellStyle44.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        DataGridViewCellStyle44.SelectionForeColor = System.Drawing.Color.Black
        Me.sprFatura_0.RowsDefaultCellStyle = DataGridViewCellStyle44
        Me.sprFatura_0.RowTemplate.Height = 20
        Me.sprFatura_0.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.sprFatura_0.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprFatura_0.ShowCellErrors = False
        Me.sprFatura_0.ShowCellToolTips = False
        Me.sprFatura_0.ShowEditingIcon = False
        Me.sprFatura_0.ShowRowErrors = False
        Me.sprFatura_0.Size = New System.Drawing.Size(438, 122)
        Me.sprFatura_0.TabIndex = 1
        Me.sprFatura_0.TabStop = False
        '
        'pnlLinhaFatComp
        '
        Me.pnlLinhaFatComp.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlLinhaFatComp.Controls.Add(Me.pnlLinhaFatCompModo_1)
        Me.pnlLinhaFatComp.Controls.Add(Me.pnlLinhaFatCompModo_0)
        Me.pnlLinhaFatComp.Location = New System.Drawing.Point(454, 565)
        Me.pnlLinhaFatComp.Name = "pnlLinhaFatComp"
        Me.pnlLinhaFatComp.Size = New System.Drawing.Size(456, 37)
        Me.pnlLinhaFatComp.TabIndex = 1007
        '
        'pnlLinhaFatCompModo_1
        '
        Me.pnlLinhaFatCompModo_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.txtCVNome)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.txtCVNumCart)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.txtCVAutoriz)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.txtCVDtaVal)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.lblColFat_13)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.lblColFat_12)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.lblColFat_11)
        Me.pnlLinhaFatCompModo_1.Controls.Add(Me.lblColFat_10)
        Me.pnlLinhaFatCompModo_1.Location = New System.Drawing.Point(0, 0)
        Me.pnlLinhaFatCompModo_1.Name = "pnlLinhaFatCompModo_1"
        Me.pnlLinhaFatCompModo_1.Size = New System.Drawing.Size(456, 37)
        Me.pnlLinhaFatCompModo_1.TabIndex = 1009
        '
        'txtCVNome
        '
        Me.txtCVNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCVNome.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCVNome.Location = New System.Drawing.Point(218, 17)
        Me.txtCVNome.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCVNome.MaxLength = 40
        Me.txtCVNome.Name = "txtCVNome"
        Me.txtCVNome.Size = New System.Drawing.Size(238, 20)
        Me.txtCVNome.TabIndex = 112
        Me.txtCVNome.TabStop = False
        Me.txtCVNome.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCVNumCart
        '
        Me.txtCVNumCart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCVNumCart.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCVNumCart.Location = New System.Drawing.Point(0, 17)
        Me.txtCVNumCart.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCVNumCart.MaxLength = 16
        Me.txtCVNumCart.Name = "txtCVNumCart"
        Me.txtCVNumCart.Size = New System.Drawing.Size(137, 20)
        Me.txtCVNumCart.TabIndex = 109
        Me.txtCVNumCart.TabStop = False
        Me.txtCVNumCart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCVAutoriz
        '
        Me.txtCVAutoriz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCVAutoriz.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCVAutoriz.Location = New System.Drawing.Point(187, 17)
        Me.txtCVAutoriz.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCVAutoriz.MaxLength = 3
        Me.txtCVAutoriz.Name = "txtCVAutoriz"
        Me.txtCVAutoriz.Size = New System.Drawing.Size(31, 20)
        Me.txtCVAutoriz.TabIndex = 111
        Me.txtCVAutoriz.TabStop = False
        Me.txtCVAutoriz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCVDtaVal
        '
        Me.txtCVDtaVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCVDtaVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCVDtaVal.Location = New System.Drawing.Point(137, 17)
        Me.txtCVDtaVal.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCVDtaVal.MaxLength = 5
        Me.txtCVDtaVal.Name = "txtCVDtaVal"
        Me.txtCVDtaVal.Size = New System.Drawing.Size(50, 20)
        Me.txtCVDtaVal.TabIndex = 110
        Me.txtCVDtaVal.TabStop = False
        Me.txtCVDtaVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblColFat_13
        '
        Me.lblColFat_13.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_13.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_13.Location = New System.Drawing.Point(218, 0)
        Me.lblColFat_13.Name = "lblColFat_13"
        Me.lblColFat_13.Size = New System.Drawing.Size(235, 14)
        Me.lblColFat_13.TabIndex = 108
        Me.lblColFat_13.Text = "Nome Cliente"
        Me.lblColFat_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFat_12
        '
        Me.lblColFat_12.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_12.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_12.Location = New System.Drawing.Point(187, 0)
        Me.lblColFat_12.Name = "lblColFat_12"
        Me.lblColFat_12.Size = New System.Drawing.Size(33, 14)
        Me.lblColFat_12.TabIndex = 107
        Me.lblColFat_12.Text = "Ctl"
        Me.lblColFat_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFat_11
        '
        Me.lblColFat_11.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_11.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_11.Location = New System.Drawing.Point(137, 0)
        Me.lblColFat_11.Name = "lblColFat_11"
        Me.lblColFat_11.Size = New System.Drawing.Size(52, 14)
        Me.lblColFat_11.TabIndex = 106
        Me.lblColFat_11.Text = "Validade"
        Me.lblColFat_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFat_10
        '
        Me.lblColFat_10.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_10.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_10.Location = New System.Drawing.Point(3, 0)
        Me.lblColFat_10.Name = "lblColFat_10"
        Me.lblColFat_10.Size = New System.Drawing.Size(134, 14)
        Me.lblColFat_10.TabIndex = 105
        Me.lblColFat_10.Text = "Número"
        Me.lblColFat_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlLinhaFatCompModo_0
        '
        Me.pnlLinhaFatCompModo_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.txtChqNome)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.txtChqCodBco)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.txtChqCodConta)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.txtChqCodAge)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.lblColFat17)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.lblColFat_16)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.lblColFat_15)
        Me.pnlLinhaFatCompModo_0.Controls.Add(Me.lblColFat_14)
        Me.pnlLinhaFatCompModo_0.Location = New System.Drawing.Point(0, 0)
        Me.pnlLinhaFatCompModo_0.Name = "pnlLinhaFatCompModo_0"
        Me.pnlLinhaFatCompModo_0.Size = New System.Drawing.Size(456, 37)
        Me.pnlLinhaFatCompModo_0.TabIndex = 1008
        '
        'txtChqNome
        '
        Me.txtChqNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChqNome.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChqNome.Location = New System.Drawing.Point(196, 17)
        Me.txtChqNome.Margin = New System.Windows.Forms.Padding(0)
        Me.txtChqNome.MaxLength = 40
        Me.txtChqNome.Name = "txtChqNome"
        Me.txtChqNome.Size = New System.Drawing.Size(260, 20)
        Me.txtChqNome.TabIndex = 112
        Me.txtChqNome.TabStop = False
        Me.txtChqNome.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtChqCodBco
        '
        Me.txtChqCodBco.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChqCodBco.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChqCodBco.Location = New System.Drawing.Point(0, 17)
        Me.txtChqCodBco.Margin = New System.Windows.Forms.Padding(0)
        Me.txtChqCodBco.MaxLength = 3
        Me.txtChqCodBco.Name = "txtChqCodBco"
        Me.txtChqCodBco.Size = New System.Drawing.Size(48, 20)
        Me.txtChqCodBco.TabIndex = 109
        Me.txtChqCodBco.TabStop = False
        Me.txtChqCodBco.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtChqCodConta
        '
        Me.txtChqCodConta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChqCodConta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChqCodConta.Location = New System.Drawing.Point(100, 17)
        Me.txtChqCodConta.Margin = New System.Windows.Forms.Padding(0)
        Me.txtChqCodConta.MaxLength = 10
        Me.txtChqCodConta.Name = "txtChqCodConta"
        Me.txtChqCodConta.Size = New System.Drawing.Size(95, 20)
        Me.txtChqCodConta.TabIndex = 111
        Me.txtChqCodConta.TabStop = False
        Me.txtChqCodConta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtChqCodAge
        '
        Me.txtChqCodAge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChqCodAge.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChqCodAge.Location = New System.Drawing.Point(48, 17)
        Me.txtChqCodAge.Margin = New System.Windows.Forms.Padding(0)
        Me.txtChqCodAge.MaxLength = 5
        Me.txtChqCodAge.Name = "txtChqCodAge"
        Me.txtChqCodAge.Size = New System.Drawing.Size(52, 20)
        Me.txtChqCodAge.TabIndex = 110
        Me.txtChqCodAge.TabStop = False
        Me.txtChqCodAge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblColFat17
        '
        Me.lblColFat17.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat17.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat17.Location = New System.Drawing.Point(193, 0)
        Me.lblColFat17.Name = "lblColFat17"
        Me.lblColFat17.Size = New System.Drawing.Size(260, 14)
        Me.lblColFat17.TabIndex = 108
        Me.lblColFat17.Text = "Nome Cliente"
        Me.lblColFat17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFat_16
        '
        Me.lblColFat_16.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_16.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_16.Location = New System.Drawing.Point(100, 0)
        Me.lblColFat_16.Name = "lblColFat_16"
        Me.lblColFat_16.Size = New System.Drawing.Size(95, 14)
        Me.lblColFat_16.TabIndex = 107
        Me.lblColFat_16.Text = "Conta"
        Me.lblColFat_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFat_15
        '
        Me.lblColFat_15.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_15.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_15.Location = New System.Drawing.Point(43, 0)
        Me.lblColFat_15.Name = "lblColFat_15"
        Me.lblColFat_15.Size = New System.Drawing.Size(57, 14)
        Me.lblColFat_15.TabIndex = 106
        Me.lblColFat_15.Text = "Agência"
        Me.lblColFat_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColFat_14
        '
        Me.lblColFat_14.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.lblColFat_14.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblColFat_14.Location = New System.Drawing.Point(3, 0)
        Me.lblColFat_14.Name = "lblColFat_14"
        Me.lblColFat_14.Size = New System.Drawing.Size(40, 14)
        Me.lblColFat_14.TabIndex = 105
        Me.lblColFat_14.Text = "Banco"
        Me.lblColFat_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlTransporte_0
        '
        Me.pnlTransporte_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pnlTransporte_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTransporte_0.Controls.Add(Me.cmdCloseFrete)
        Me.pnlTransporte_0.Controls.Add(Me.txttra2_Fim)
        Me.pnlTransporte_0.Controls.Add(Me.cboFreConta)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreQtd)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreRazSoc)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_19)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_14)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_20)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_15)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_16)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_17)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_5)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_24)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_4)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_13)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreCGCCPF)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEndNom)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEndUf_0)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreIE)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreTel)
        Me.pnlTransporte_0.Controls.Add(Me.txtCodColeta)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEndMun)
        Me.pnlTransporte_0.Location = New System.Drawing.Point(219, 300)
        Me.pnlTransporte_0.Name = "pnlTransporte_0"
        Me.pnlTransporte_0.Size = New System.Drawing.Size(628, 127)
        Me.pnlTransporte_0.TabIndex = 1010
        Me.pnlTransporte_0.Visible = False
        '
        'cmdCloseFrete
        '
        Me.cmdCloseFrete.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseFrete.FlatAppearance.BorderSize = 0
        Me.cmdCloseFrete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCloseFrete.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCloseFrete.Location = New System.Drawing.Point(609, 0)
        Me.cmdCloseFrete.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdCloseFrete.Name = "cmdCloseFrete"
        Me.cmdCloseFrete.Size = New System.Drawing.Size(14, 14)
        Me.cmdCloseFrete.TabIndex = 106
        Me.cmdCloseFrete.TabStop = False
        Me.cmdCloseFrete.UseVisualStyleBackColor = False
        '
        'txttra2_Fim
        '
        Me.txttra2_Fim.Location = New System.Drawing.Point(301, 200)
        Me.txttra2_Fim.Name = "txttra2_Fim"
        Me.txttra2_Fim.Size = New System.Drawing.Size(24, 20)
        Me.txttra2_Fim.TabIndex = 104
        '
        'cboFreConta
        '
        Me.cboFreConta.BackColor = System.Drawing.SystemColors.Window
        Me.cboFreConta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFreConta.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboFreConta.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFreConta.FormattingEnabled = True
        Me.cboFreConta.Items.AddRange(New Object() {"CIF - Emitente", "FOB - Destinatário"})
        Me.cboFreConta.Location = New System.Drawing.Point(5, 21)
        Me.cboFreConta.Margin = New System.Windows.Forms.Padding(0)
        Me.cboFreConta.Name = "cboFreConta"
        Me.cboFreConta.Size = New System.Drawing.Size(112, 20)
        Me.cboFreConta.TabIndex = 87
        '
        'txtFreQtd
        '
        Me.txtFreQtd.DecimalPlaces = 2
        Me.txtFreQtd.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtFreQtd.InterceptArrowKeys = False
        Me.txtFreQtd.Location = New System.Drawing.Point(408, 99)
        Me.txtFreQtd.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreQtd.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtFreQtd.Name = "txtFreQtd"
        Me.txtFreQtd.Size = New System.Drawing.Size(105, 20)
        Me.txtFreQtd.TabIndex = 101
        Me.txtFreQtd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFreRazSoc
        '
        Me.txtFreRazSoc.Location = New System.Drawing.Point(118, 21)
        Me.txtFreRazSoc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreRazSoc.MaxLength = 60
        Me.txtFreRazSoc.Name = "txtFreRazSoc"
        Me.txtFreRazSoc.Size = New System.Drawing.Size(394, 20)
        Me.txtFreRazSoc.TabIndex = 88
        '
        'sayImposto_19
        '
        Me.sayImposto_19.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_19.Location = New System.Drawing.Point(407, 80)
        Me.sayImposto_19.Name = "sayImposto_19"
        Me.sayImposto_19.Size = New System.Drawing.Size(105, 17)
        Me.sayImposto_19.TabIndex = 77
        Me.sayImposto_19.Text = "Volume"
        Me.sayImposto_19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_14
        '
        Me.sayImposto_14.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_14.Location = New System.Drawing.Point(4, 42)
        Me.sayImposto_14.Name = "sayImposto_14"
        Me.sayImposto_14.Size = New System.Drawing.Size(185, 17)
        Me.sayImposto_14.TabIndex = 79
        Me.sayImposto_14.Text = "Endereço"
        Me.sayImposto_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_20
        '
        Me.sayImposto_20.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_20.Location = New System.Drawing.Point(515, 80)
        Me.sayImposto_20.Name = "sayImposto_20"
        Me.sayImposto_20.Size = New System.Drawing.Size(106, 17)
        Me.sayImposto_20.TabIndex = 76
        Me.sayImposto_20.Text = "Coleta"
        Me.sayImposto_20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_15
        '
        Me.sayImposto_15.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_15.Location = New System.Drawing.Point(189, 42)
        Me.sayImposto_15.Name = "sayImposto_15"
        Me.sayImposto_15.Size = New System.Drawing.Size(186, 17)
        Me.sayImposto_15.TabIndex = 80
        Me.sayImposto_15.Text = "Município"
        Me.sayImposto_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_16
        '
        Me.sayImposto_16.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_16.Location = New System.Drawing.Point(375, 42)
        Me.sayImposto_16.Name = "sayImposto_16"
        Me.sayImposto_16.Size = New System.Drawing.Size(30, 17)
        Me.sayImposto_16.TabIndex = 81
        Me.sayImposto_16.Text = "UF"
        Me.sayImposto_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_17
        '
        Me.sayImposto_17.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_17.Location = New System.Drawing.Point(405, 42)
        Me.sayImposto_17.Name = "sayImposto_17"
        Me.sayImposto_17.Size = New System.Drawing.Size(108, 17)
        Me.sayImposto_17.TabIndex = 83
        Me.sayImposto_17.Text = "Inscr. Estadual"
        Me.sayImposto_17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_5
        '
        Me.sayImposto_5.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_5.Location = New System.Drawing.Point(513, 42)
        Me.sayImposto_5.Name = "sayImposto_5"
        Me.sayImposto_5.Size = New System.Drawing.Size(109, 17)
        Me.sayImposto_5.TabIndex = 84
        Me.sayImposto_5.Text = "Telefone"
        Me.sayImposto_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_24
        '
        Me.sayImposto_24.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_24.Location = New System.Drawing.Point(4, 3)
        Me.sayImposto_24.Name = "sayImposto_24"
        Me.sayImposto_24.Size = New System.Drawing.Size(113, 17)
        Me.sayImposto_24.TabIndex = 88
        Me.sayImposto_24.Text = "Frete p/ conta"
        Me.sayImposto_24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_4
        '
        Me.sayImposto_4.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_4.Location = New System.Drawing.Point(117, 3)
        Me.sayImposto_4.Name = "sayImposto_4"
        Me.sayImposto_4.Size = New System.Drawing.Size(396, 17)
        Me.sayImposto_4.TabIndex = 89
        Me.sayImposto_4.Text = "Razao Social"
        Me.sayImposto_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_13
        '
        Me.sayImposto_13.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_13.Location = New System.Drawing.Point(513, 3)
        Me.sayImposto_13.Name = "sayImposto_13"
        Me.sayImposto_13.Size = New System.Drawing.Size(109, 17)
        Me.sayImposto_13.TabIndex = 90
        Me.sayImposto_13.Text = "CGC/CPF"
        Me.sayImposto_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFreCGCCPF
        '
        Me.txtFreCGCCPF.Location = New System.Drawing.Point(513, 21)
        Me.txtFreCGCCPF.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreCGCCPF.Mask = "99\.999\.999/9999-99"
        Me.txtFreCGCCPF.Name = "txtFreCGCCPF"
        Me.txtFreCGCCPF.Size = New System.Drawing.Size(108, 20)
        Me.txtFreCGCCPF.TabIndex = 89
        '
        'txtFreEndNom
        '
        Me.txtFreEndNom.Location = New System.Drawing.Point(5, 60)
        Me.txtFreEndNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndNom.MaxLength = 60
        Me.txtFreEndNom.Name = "txtFreEndNom"
        Me.txtFreEndNom.Size = New System.Drawing.Size(183, 20)
        Me.txtFreEndNom.TabIndex = 90
        '
        'txtFreEndUf_0
        '
        Me.txtFreEndUf_0.Location = New System.Drawing.Point(375, 60)
        Me.txtFreEndUf_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf_0.MaxLength = 2
        Me.txtFreEndUf_0.Name = "txtFreEndUf_0"
        Me.txtFreEndUf_0.Size = New System.Drawing.Size(29, 20)
        Me.txtFreEndUf_0.TabIndex = 92
        '
        'txtFreIE
        '
        Me.txtFreIE.Location = New System.Drawing.Point(405, 60)
        Me.txtFreIE.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreIE.MaxLength = 20
        Me.txtFreIE.Name = "txtFreIE"
        Me.txtFreIE.Size = New System.Drawing.Size(107, 20)
        Me.txtFreIE.TabIndex = 93
        '
        'txtFreTel
        '
        Me.txtFreTel.Location = New System.Drawing.Point(513, 60)
        Me.txtFreTel.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreTel.MaxLength = 30
        Me.txtFreTel.Name = "txtFreTel"
        Me.txtFreTel.Size = New System.Drawing.Size(108, 20)
        Me.txtFreTel.TabIndex = 94
        '
        'txtCodColeta
        '
        Me.txtCodColeta.Location = New System.Drawing.Point(513, 98)
        Me.txtCodColeta.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodColeta.MaxLength = 30
        Me.txtCodColeta.Name = "txtCodColeta"
        Me.txtCodColeta.Size = New System.Drawing.Size(108, 20)
        Me.txtCodColeta.TabIndex = 100
        '
        'txtFreEndMun
        '
        Me.txtFreEndMun.Location = New System.Drawing.Point(189, 60)
        Me.txtFreEndMun.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndMun.MaxLength = 40
        Me.txtFreEndMun.Name = "txtFreEndMun"
        Me.txtFreEndMun.Size = New System.Drawing.Size(185, 20)
        Me.txtFreEndMun.TabIndex = 91
        '
        'pnlExtend
        '
        Me.pnlExtend.BackColor = System.Drawing.SystemColors.Control
        Me.pnlExtend.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExtend.Controls.Add(Me.pnlMovelExt)
        Me.pnlExtend.Controls.Add(Me.pnlTitDadoAdic)
        Me.pnlExtend.Location = New System.Drawing.Point(675, 84)
        Me.pnlExtend.Name = "pnlExtend"
        Me.pnlExtend.Size = New System.Drawing.Size(347, 152)
        Me.pnlExtend.TabIndex = 1011
        '
        'pnlMovelExt
        '
        Me.pnlMovelExt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMovelExt.AutoScroll = True
        Me.pnlMovelExt.Location = New System.Drawing.Point(6, 23)
        Me.pnlMovelExt.Name = "pnlMovelExt"
        Me.pnlMovelExt.Size = New System.Drawing.Size(334, 124)
        Me.pnlMovelExt.TabIndex = 4
        '
        'pnlTitDadoAdic
        '
        Me.pnlTitDadoAdic.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlTitDadoAdic.Controls.Add(Me.SayDadosAdic)
        Me.pnlTitDadoAdic.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitDadoAdic.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitDadoAdic.Name = "pnlTitDadoAdic"
        Me.pnlTitDadoAdic.Size = New System.Drawing.Size(345, 17)
        Me.pnlTitDadoAdic.TabIndex = 3
        '
        'SayDadosAdic
        '
        Me.SayDadosAdic.AutoSize = True
    End Sub

End Class
