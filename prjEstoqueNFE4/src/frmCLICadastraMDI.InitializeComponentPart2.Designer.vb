Imports ixdeza.ctlCPag


Partial Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'cmdCursorOrc_2
        '
        Me.cmdCursorOrc_2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursorOrc_2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursorOrc_2.Location = New System.Drawing.Point(0, 215)
        Me.cmdCursorOrc_2.Name = "cmdCursorOrc_2"
        Me.cmdCursorOrc_2.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursorOrc_2.TabIndex = 3
        Me.cmdCursorOrc_2.TabStop = False
        Me.cmdCursorOrc_2.Tag = "34"
        Me.cmdCursorOrc_2.UseVisualStyleBackColor = False
        '
        'cmdCursorOrc_5
        '
        Me.cmdCursorOrc_5.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursorOrc_5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursorOrc_5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursorOrc_5.Location = New System.Drawing.Point(0, 233)
        Me.cmdCursorOrc_5.Name = "cmdCursorOrc_5"
        Me.cmdCursorOrc_5.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursorOrc_5.TabIndex = 2
        Me.cmdCursorOrc_5.TabStop = False
        Me.cmdCursorOrc_5.Tag = "35"
        Me.cmdCursorOrc_5.UseVisualStyleBackColor = False
        '
        'cmdCursorOrc_0
        '
        Me.cmdCursorOrc_0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursorOrc_0.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursorOrc_0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursorOrc_0.Location = New System.Drawing.Point(0, 18)
        Me.cmdCursorOrc_0.Name = "cmdCursorOrc_0"
        Me.cmdCursorOrc_0.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursorOrc_0.TabIndex = 1
        Me.cmdCursorOrc_0.TabStop = False
        Me.cmdCursorOrc_0.Tag = "33"
        Me.cmdCursorOrc_0.UseVisualStyleBackColor = False
        '
        'cmdCursorOrc_4
        '
        Me.cmdCursorOrc_4.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursorOrc_4.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursorOrc_4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursorOrc_4.Location = New System.Drawing.Point(0, 0)
        Me.cmdCursorOrc_4.Name = "cmdCursorOrc_4"
        Me.cmdCursorOrc_4.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursorOrc_4.TabIndex = 0
        Me.cmdCursorOrc_4.TabStop = False
        Me.cmdCursorOrc_4.Tag = "36"
        Me.cmdCursorOrc_4.UseVisualStyleBackColor = False
        '
        'cmdOrca
        '
        Me.cmdOrca.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOrca.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdOrca.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdOrca.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOrca.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdOrca.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOrca.Location = New System.Drawing.Point(189, 271)
        Me.cmdOrca.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdOrca.Name = "cmdOrca"
        Me.cmdOrca.Size = New System.Drawing.Size(73, 42)
        Me.cmdOrca.TabIndex = 17
        Me.cmdOrca.Text = "Converte p/ Orçamento"
        Me.cmdOrca.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOrca.UseVisualStyleBackColor = True
        Me.cmdOrca.Visible = False
        '
        'sprItensOrc
        '
        Me.sprItensOrc.AllowUserToAddRows = False
        Me.sprItensOrc.AllowUserToDeleteRows = False
        Me.sprItensOrc.AllowUserToResizeRows = False
        Me.sprItensOrc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sprItensOrc.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sprItensOrc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprItensOrc.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprItensOrc.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.Column18, Me.Column19, Me.Column20, Me.Column21, Me.Column22, Me.Column23, Me.Column24})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(114, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprItensOrc.DefaultCellStyle = DataGridViewCellStyle1
        Me.sprItensOrc.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprItensOrc.GridColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprItensOrc.Location = New System.Drawing.Point(2, 20)
        Me.sprItensOrc.MultiSelect = False
        Me.sprItensOrc.Name = "sprItensOrc"
        Me.sprItensOrc.ReadOnly = True
        Me.sprItensOrc.RowHeadersVisible = False
        Me.sprItensOrc.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprItensOrc.Size = New System.Drawing.Size(764, 251)
        Me.sprItensOrc.TabIndex = 6
        Me.sprItensOrc.TabStop = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 50
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Documento"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 71
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Código"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 64
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Descrição"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 236
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "UN"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 22
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "Qtde"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 44
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Vlr.Unitário"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 59
        '
        'Column18
        '
        Me.Column18.HeaderText = "Vlr Total"
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.Width = 55
        '
        'Column19
        '
        Me.Column19.HeaderText = "Dt.Fech"
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.Width = 53
        '
        'Column20
        '
        Me.Column20.HeaderText = "(%)"
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.Width = 32
        '
        'Column21
        '
        Me.Column21.HeaderText = "Status"
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.Width = 102
        '
        'Column22
        '
        Me.Column22.HeaderText = "Contato"
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        '
        'Column23
        '
        Me.Column23.HeaderText = "Vendedor"
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        Me.Column23.Width = 106
        '
        'Column24
        '
        Me.Column24.HeaderText = "Column24"
        Me.Column24.Name = "Column24"
        Me.Column24.ReadOnly = True
        Me.Column24.Visible = False
        '
        'pnlTitItens_2
        '
        Me.pnlTitItens_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_2.Controls.Add(Me.lblFiltro_2)
        Me.pnlTitItens_2.Controls.Add(Me.BtnFiltro_2)
        Me.pnlTitItens_2.Controls.Add(Me.Label9)
        Me.pnlTitItens_2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_2.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_2.Name = "pnlTitItens_2"
        Me.pnlTitItens_2.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_2.TabIndex = 5
        '
        'lblFiltro_2
        '
        Me.lblFiltro_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFiltro_2.AutoSize = True
        Me.lblFiltro_2.BackColor = System.Drawing.Color.Transparent
        Me.lblFiltro_2.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lblFiltro_2.Location = New System.Drawing.Point(732, 0)
        Me.lblFiltro_2.Name = "lblFiltro_2"
        Me.lblFiltro_2.Size = New System.Drawing.Size(30, 11)
        Me.lblFiltro_2.TabIndex = 7
        Me.lblFiltro_2.Text = "Filtro"
        Me.lblFiltro_2.Visible = False
        '
        'BtnFiltro_2
        '
        Me.BtnFiltro_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFiltro_2.AutoSize = True
        Me.BtnFiltro_2.BackColor = System.Drawing.Color.Transparent
        Me.BtnFiltro_2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnFiltro_2.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.BtnFiltro_2.Location = New System.Drawing.Point(763, 2)
        Me.BtnFiltro_2.Name = "BtnFiltro_2"
        Me.BtnFiltro_2.Size = New System.Drawing.Size(15, 14)
        Me.BtnFiltro_2.TabIndex = 6
        Me.BtnFiltro_2.UseVisualStyleBackColor = False
        Me.BtnFiltro_2.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(3, 1)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(154, 14)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Oportunidades && Orçamentos"
        '
        'cmdAddIt_3
        '
        Me.cmdAddIt_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddIt_3.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddIt_3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdAddIt_3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAddIt_3.Location = New System.Drawing.Point(66, 271)
        Me.cmdAddIt_3.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddIt_3.Name = "cmdAddIt_3"
        Me.cmdAddIt_3.Size = New System.Drawing.Size(70, 42)
        Me.cmdAddIt_3.TabIndex = 15
        Me.cmdAddIt_3.Text = "Ads Orçam"
        Me.cmdAddIt_3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddIt_3.UseVisualStyleBackColor = True
        Me.cmdAddIt_3.Visible = False
        '
        'cmdAddIt_2
        '
        Me.cmdAddIt_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddIt_2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdAddIt_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAddIt_2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdAddIt_2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAddIt_2.Location = New System.Drawing.Point(3, 271)
        Me.cmdAddIt_2.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddIt_2.Name = "cmdAddIt_2"
        Me.cmdAddIt_2.Size = New System.Drawing.Size(63, 42)
        Me.cmdAddIt_2.TabIndex = 14
        Me.cmdAddIt_2.Text = "Add Oport"
        Me.cmdAddIt_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAddIt_2.UseVisualStyleBackColor = True
        Me.cmdAddIt_2.Visible = False
        '
        'cmdContato
        '
        Me.cmdContato.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdContato.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdContato.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdContato.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdContato.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdContato.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdContato.Location = New System.Drawing.Point(321, 271)
        Me.cmdContato.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdContato.Name = "cmdContato"
        Me.cmdContato.Size = New System.Drawing.Size(53, 42)
        Me.cmdContato.TabIndex = 19
        Me.cmdContato.Text = "Contato"
        Me.cmdContato.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdContato.UseVisualStyleBackColor = True
        Me.cmdContato.Visible = False
        '
        'cmdDetCli
        '
        Me.cmdDetCli.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDetCli.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdDetCli.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdDetCli.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDetCli.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdDetCli.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdDetCli.Location = New System.Drawing.Point(268, 271)
        Me.cmdDetCli.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDetCli.Name = "cmdDetCli"
        Me.cmdDetCli.Size = New System.Drawing.Size(53, 42)
        Me.cmdDetCli.TabIndex = 18
        Me.cmdDetCli.Text = "Eventos"
        Me.cmdDetCli.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDetCli.UseVisualStyleBackColor = True
        Me.cmdDetCli.Visible = False
        '
        'cmdEdtOrc
        '
        Me.cmdEdtOrc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEdtOrc.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdEdtOrc.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.cmdEdtOrc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEdtOrc.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdEdtOrc.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEdtOrc.Location = New System.Drawing.Point(136, 271)
        Me.cmdEdtOrc.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdEdtOrc.Name = "cmdEdtOrc"
        Me.cmdEdtOrc.Size = New System.Drawing.Size(53, 42)
        Me.cmdEdtOrc.TabIndex = 16
        Me.cmdEdtOrc.Text = "Altera"
        Me.cmdEdtOrc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEdtOrc.UseVisualStyleBackColor = True
        Me.cmdEdtOrc.Visible = False
        '
        'TabExt_4
        '
        Me.TabExt_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_4.Controls.Add(Me.txtVlrTotal)
        Me.TabExt_4.Controls.Add(Me.lblGenerico_10)
        Me.TabExt_4.Controls.Add(Me.Label12)
        Me.TabExt_4.Controls.Add(Me.Label11)
        Me.TabExt_4.Controls.Add(Me.txtDtaFimVda_0)
        Me.TabExt_4.Controls.Add(Me.txtDtaIniVda_0)
        Me.TabExt_4.Controls.Add(Me.sprItens)
        Me.TabExt_4.Controls.Add(Me.pnlTitItens_3)
        Me.TabExt_4.Controls.Add(Me.cmdRefaz_0)
        Me.TabExt_4.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_4.Name = "TabExt_4"
        Me.TabExt_4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_4.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_4.TabIndex = 3
        Me.TabExt_4.Text = "4 - Vendas"
        '
        'txtVlrTotal
        '
        Me.txtVlrTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVlrTotal.DecimalPlaces = 2
        Me.txtVlrTotal.Location = New System.Drawing.Point(685, 291)
        Me.txtVlrTotal.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtVlrTotal.Name = "txtVlrTotal"
        Me.txtVlrTotal.ReadOnly = True
        Me.txtVlrTotal.Size = New System.Drawing.Size(101, vAltCtrl)
        Me.txtVlrTotal.TabIndex = 143
        Me.txtVlrTotal.TabStop = False
        Me.txtVlrTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblGenerico_10
        '
        Me.lblGenerico_10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGenerico_10.BackColor = System.Drawing.Color.Transparent
        Me.lblGenerico_10.Location = New System.Drawing.Point(555, 291)
        Me.lblGenerico_10.Name = "lblGenerico_10"
        Me.lblGenerico_10.Size = New System.Drawing.Size(124, 20)
        Me.lblGenerico_10.TabIndex = 142
        Me.lblGenerico_10.Text = "Valor Total de Vendas"
        Me.lblGenerico_10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(7, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 20)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Emissão de"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(190, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 20)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Até"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtDtaFimVda_0
        '
        Me.txtDtaFimVda_0.CustomFormat = "dd/MM/yyyy"
        Me.txtDtaFimVda_0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaFimVda_0.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaFimVda_0.Location = New System.Drawing.Point(230, 20)
        Me.txtDtaFimVda_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaFimVda_0.Name = "txtDtaFimVda_0"
        Me.txtDtaFimVda_0.Size = New System.Drawing.Size(94, vAltCtrl)
        Me.txtDtaFimVda_0.TabIndex = 18
        Me.txtDtaFimVda_0.TabStop = False
        '
        'txtDtaIniVda_0
        '
        Me.txtDtaIniVda_0.CustomFormat = "dd/MM/yyyy"
        Me.txtDtaIniVda_0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaIniVda_0.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaIniVda_0.Location = New System.Drawing.Point(90, 20)
        Me.txtDtaIniVda_0.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaIniVda_0.Name = "txtDtaIniVda_0"
        Me.txtDtaIniVda_0.Size = New System.Drawing.Size(97, vAltCtrl)
        Me.txtDtaIniVda_0.TabIndex = 17
        Me.txtDtaIniVda_0.TabStop = False
        '
        'sprItens
        '
        Me.sprItens.AllowUserToAddRows = False
        Me.sprItens.AllowUserToDeleteRows = False
        Me.sprItens.AllowUserToResizeRows = False
        Me.sprItens.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sprItens.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sprItens.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprItens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprItens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.Column12, Me.Column13, Me.Column14, Me.Column15})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(114, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprItens.DefaultCellStyle = DataGridViewCellStyle2
        Me.sprItens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprItens.GridColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprItens.Location = New System.Drawing.Point(2, 41)
        Me.sprItens.MultiSelect = False
        Me.sprItens.Name = "sprItens"
        Me.sprItens.ReadOnly = True
        Me.sprItens.RowHeadersVisible = False
        Me.sprItens.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.sprItens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprItens.Size = New System.Drawing.Size(781, 248)
        Me.sprItens.TabIndex = 7
        Me.sprItens.TabStop = False
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Visible = False
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn17.Width = 50
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn18.Width = 30
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Orçamento"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn19.Width = 80
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Pedido"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn20.Width = 80
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "NFe"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn21.Width = 58
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Referência"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn22.Width = 64
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Produto"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn23.Width = 240
        '
        'Column12
        '
        Me.Column12.HeaderText = "UN"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 22
        '
        'Column13
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column13.HeaderText = "Qtde"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.Width = 44
        '
        'Column14
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column14.HeaderText = "Vlr. Unitário"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column14.Width = 56
        '
        'Column15
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column15.HeaderText = "Vlr. Total"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column15.Width = 56
        '
        'pnlTitItens_3
        '
        Me.pnlTitItens_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_3.Controls.Add(Me.lblFiltro_3)
        Me.pnlTitItens_3.Controls.Add(Me.BtnFiltro_3)
        Me.pnlTitItens_3.Controls.Add(Me.Label10)
        Me.pnlTitItens_3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_3.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_3.Name = "pnlTitItens_3"
        Me.pnlTitItens_3.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_3.TabIndex = 6
        '
        'lblFiltro_3
        '
        Me.lblFiltro_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFiltro_3.AutoSize = True
        Me.lblFiltro_3.BackColor = System.Drawing.Color.Transparent
        Me.lblFiltro_3.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lblFiltro_3.Location = New System.Drawing.Point(732, 0)
        Me.lblFiltro_3.Name = "lblFiltro_3"
        Me.lblFiltro_3.Size = New System.Drawing.Size(30, 11)
        Me.lblFiltro_3.TabIndex = 8
        Me.lblFiltro_3.Text = "Filtro"
        Me.lblFiltro_3.Visible = False
        '
        'BtnFiltro_3
        '
        Me.BtnFiltro_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFiltro_3.AutoSize = True
        Me.BtnFiltro_3.BackColor = System.Drawing.Color.Transparent
        Me.BtnFiltro_3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnFiltro_3.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.BtnFiltro_3.Location = New System.Drawing.Point(763, 2)
        Me.BtnFiltro_3.Name = "BtnFiltro_3"
        Me.BtnFiltro_3.Size = New System.Drawing.Size(15, 14)
        Me.BtnFiltro_3.TabIndex = 7
        Me.BtnFiltro_3.UseVisualStyleBackColor = False
        Me.BtnFiltro_3.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(3, 1)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 14)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Vendas"
        '
        'cmdRefaz_0
        '
        Me.cmdRefaz_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefaz_0.Location = New System.Drawing.Point(327, 20)
        Me.cmdRefaz_0.Name = "cmdRefaz_0"
        Me.cmdRefaz_0.Size = New System.Drawing.Size(22, 20)
        Me.cmdRefaz_0.TabIndex = vAltCtrl
        Me.cmdRefaz_0.TabStop = False
        Me.cmdRefaz_0.UseVisualStyleBackColor = True
        '
        'TabExt_5
        '
        Me.TabExt_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_5.Controls.Add(Me.Label16)
        Me.TabExt_5.Controls.Add(Me.cboTipoPagto)
        Me.TabExt_5.Controls.Add(Me.Label14)
        Me.TabExt_5.Controls.Add(Me.Label15)
        Me.TabExt_5.Controls.Add(Me.txtDtaFimVda_1)
        Me.TabExt_5.Controls.Add(Me.txtDtaIniVda_1)
        Me.TabExt_5.Controls.Add(Me.sprMovFinanceiro)
        Me.TabExt_5.Controls.Add(Me.pnlTitItens_4)
        Me.TabExt_5.Controls.Add(Me.cmdRefaz_1)
        Me.TabExt_5.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_5.Name = "TabExt_5"
        Me.TabExt_5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_5.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_5.TabIndex = 4
        Me.TabExt_5.Text = "5-Faturas & Cheques"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(327, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(34, 20)
        Me.Label16.TabIndex = 35
        Me.Label16.Text = "Tipo"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTipoPagto
        '
        Me.cboTipoPagto.BackColor = System.Drawing.SystemColors.Window
        Me.cboTipoPagto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoPagto.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTipoPagto.FormattingEnabled = True
        Me.cboTipoPagto.Items.AddRange(New Object() {"Todos", "Fatura", "Cheque", "Deposito", "Cash", "Financeiro"})
        Me.cboTipoPagto.Location = New System.Drawing.Point(364, 20)
        Me.cboTipoPagto.Margin = New System.Windows.Forms.Padding(0)
        Me.cboTipoPagto.Name = "cboTipoPagto"
        Me.cboTipoPagto.Size = New System.Drawing.Size(130, 20)
        Me.cboTipoPagto.TabIndex = 34
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(7, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 20)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Emissão de"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(190, 20)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(37, 20)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "Até"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtDtaFimVda_1
        '
        Me.txtDtaFimVda_1.CustomFormat = "dd/MM/yyyy"
        Me.txtDtaFimVda_1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaFimVda_1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaFimVda_1.Location = New System.Drawing.Point(230, 20)
        Me.txtDtaFimVda_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaFimVda_1.Name = "txtDtaFimVda_1"
        Me.txtDtaFimVda_1.Size = New System.Drawing.Size(94, vAltCtrl)
        Me.txtDtaFimVda_1.TabIndex = 22
        Me.txtDtaFimVda_1.TabStop = False
        '
        'txtDtaIniVda_1
        '
        Me.txtDtaIniVda_1.CustomFormat = "dd/MM/yyyy"
        Me.txtDtaIniVda_1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaIniVda_1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaIniVda_1.Location = New System.Drawing.Point(90, 20)
        Me.txtDtaIniVda_1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaIniVda_1.Name = "txtDtaIniVda_1"
        Me.txtDtaIniVda_1.Size = New System.Drawing.Size(97, vAltCtrl)
        Me.txtDtaIniVda_1.TabIndex = vAltCtrl
        Me.txtDtaIniVda_1.TabStop = False
        '
        'sprMovFinanceiro
        '
        Me.sprMovFinanceiro.AllowUserToAddRows = False
        Me.sprMovFinanceiro.AllowUserToDeleteRows = False
        Me.sprMovFinanceiro.AllowUserToResizeRows = False
        Me.sprMovFinanceiro.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sprMovFinanceiro.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sprMovFinanceiro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprMovFinanceiro.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprMovFinanceiro.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn24, Me.DataGridViewTextBoxColumn25, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn34, Me.Column16, Me.Column17})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(35, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(114, Byte), Integer))
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprMovFinanceiro.DefaultCellStyle = DataGridViewCellStyle6
        Me.sprMovFinanceiro.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprMovFinanceiro.GridColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprMovFinanceiro.Location = New System.Drawing.Point(2, 41)
        Me.sprMovFinanceiro.MultiSelect = False
        Me.sprMovFinanceiro.Name = "sprMovFinanceiro"
        Me.sprMovFinanceiro.ReadOnly = True
        Me.sprMovFinanceiro.RowHeadersVisible = False
        Me.sprMovFinanceiro.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprMovFinanceiro.Size = New System.Drawing.Size(780, 270)
        Me.sprMovFinanceiro.TabIndex = 8
        Me.sprMovFinanceiro.TabStop = False
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.HeaderText = "col_0"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.Visible = False
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.Width = 50
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 50
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "Docto"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 80
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "Produto"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 240
        '
        'DataGridViewTextBoxColumn34
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn34.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn34.HeaderText = "Valor"
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.Width = 56
        '
        'Column16
        '
        Me.Column16.HeaderText = "Alinea"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        '
        'Column17
        '
        Me.Column17.HeaderText = "Conta Destino"
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        '
        'pnlTitItens_4
        '
        Me.pnlTitItens_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_4.Controls.Add(Me.Label13)
        Me.pnlTitItens_4.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_4.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_4.Name = "pnlTitItens_4"
        Me.pnlTitItens_4.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_4.TabIndex = 7
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(3, 1)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 14)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Movimentos Financeiros"
        '
        'cmdRefaz_1
        '
        Me.cmdRefaz_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefaz_1.Location = New System.Drawing.Point(497, 20)
        Me.cmdRefaz_1.Name = "cmdRefaz_1"
        Me.cmdRefaz_1.Size = New System.Drawing.Size(22, 20)
        Me.cmdRefaz_1.TabIndex = 25
        Me.cmdRefaz_1.UseVisualStyleBackColor = True
        '
        'TabExt_6
        '
        Me.TabExt_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_6.Controls.Add(Me.pnlTitItens_5)
        Me.TabExt_6.Controls.Add(Me.pnlFixoExt)
        Me.TabExt_6.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_6.Name = "TabExt_6"
        Me.TabExt_6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_6.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_6.TabIndex = 5
        Me.TabExt_6.Text = "6-Campos Customizáveis"
        '
        'pnlTitItens_5
        '
        Me.pnlTitItens_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_5.Controls.Add(Me.Label17)
        Me.pnlTitItens_5.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_5.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_5.Name = "pnlTitItens_5"
        Me.pnlTitItens_5.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_5.TabIndex = 8
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(3, 1)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(124, 14)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Campos Customizáveis"
        '
        'pnlFixoExt
        '
        Me.pnlFixoExt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFixoExt.AutoScroll = True
        Me.pnlFixoExt.Location = New System.Drawing.Point(2, 20)
        Me.pnlFixoExt.Name = "pnlFixoExt"
        Me.pnlFixoExt.Size = New System.Drawing.Size(781, 291)
        Me.pnlFixoExt.TabIndex = 0
        '
        'TabExt_7
        '
        Me.TabExt_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabExt_7.Controls.Add(Me.sayTotalGeral)
        Me.TabExt_7.Controls.Add(Me.txtDtaRef)
        Me.TabExt_7.Controls.Add(Me.cmdRefaz_2)
        Me.TabExt_7.Controls.Add(Me.txtVlrDesCta)
        Me.TabExt_7.Controls.Add(Me.lblSaldo)
        Me.TabExt_7.Controls.Add(Me.txtSaldoIni)
        Me.TabExt_7.Controls.Add(Me.Label19)
        Me.TabExt_7.Controls.Add(Me.sprExtrato)
        Me.TabExt_7.Controls.Add(Me.pnlTitItens_6)
        Me.TabExt_7.Controls.Add(Me.cmdRecalc)
        Me.TabExt_7.Controls.Add(Me.lblVlrDesCta)
        Me.TabExt_7.Location = New System.Drawing.Point(4, 22)
        Me.TabExt_7.Name = "TabExt_7"
        Me.TabExt_7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabExt_7.Size = New System.Drawing.Size(786, 314)
        Me.TabExt_7.TabIndex = 6
        Me.TabExt_7.Text = "7-Conta Corrente"
        '
        'txtDtaRef
        '
        Me.txtDtaRef.CustomFormat = "MM/yyyy"
        Me.txtDtaRef.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtaRef.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.txtDtaRef.Location = New System.Drawing.Point(4, 20)
        Me.txtDtaRef.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDtaRef.Name = "txtDtaRef"
        Me.txtDtaRef.Size = New System.Drawing.Size(94, vAltCtrl)
        Me.txtDtaRef.TabIndex = 148
        Me.txtDtaRef.TabStop = False
        '
        'cmdRefaz_2
        '
        Me.cmdRefaz_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefaz_2.Location = New System.Drawing.Point(101, 20)
        Me.cmdRefaz_2.Name = "cmdRefaz_2"
        Me.cmdRefaz_2.Size = New System.Drawing.Size(22, 20)
        Me.cmdRefaz_2.TabIndex = 149
        Me.cmdRefaz_2.TabStop = False
        Me.cmdRefaz_2.UseVisualStyleBackColor = True
        '
        'txtVlrDesCta
        '
        Me.txtVlrDesCta.DecimalPlaces = 2
        Me.txtVlrDesCta.Location = New System.Drawing.Point(469, 19)
        Me.txtVlrDesCta.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtVlrDesCta.Minimum = New Decimal(New Integer() {1410065407, 2, 0, -2147483648})
        Me.txtVlrDesCta.Name = "txtVlrDesCta"
        Me.txtVlrDesCta.Size = New System.Drawing.Size(62, vAltCtrl)
        Me.txtVlrDesCta.TabIndex = 147
        Me.txtVlrDesCta.TabStop = False
        Me.txtVlrDesCta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSaldo
        '
        Me.lblSaldo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSaldo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaldo.Location = New System.Drawing.Point(523, 291)
        Me.lblSaldo.Name = "lblSaldo"
        Me.lblSaldo.Size = New System.Drawing.Size(156, 20)
        Me.lblSaldo.TabIndex = 144
        Me.lblSaldo.Text = "Saldo Total"
        Me.lblSaldo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSaldoIni
        '
        Me.txtSaldoIni.DecimalPlaces = 2
        Me.txtSaldoIni.Location = New System.Drawing.Point(210, 20)
        Me.txtSaldoIni.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtSaldoIni.Minimum = New Decimal(New Integer() {1410065407, 2, 0, -2147483648})
        Me.txtSaldoIni.Name = "txtSaldoIni"
        Me.txtSaldoIni.Size = New System.Drawing.Size(104, vAltCtrl)
        Me.txtSaldoIni.TabIndex = 142
        Me.txtSaldoIni.TabStop = False
        Me.txtSaldoIni.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(129, 19)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(80, 20)
        Me.Label19.TabIndex = vAltCtrl
        Me.Label19.Text = "saldo Inicial"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sprExtrato
        '
        Me.sprExtrato.AllowUserToAddRows = False
        Me.sprExtrato.AllowUserToDeleteRows = False
        Me.sprExtrato.AllowUserToResizeRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.sprExtrato.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.sprExtrato.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sprExtrato.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.sprExtrato.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.sprExtrato.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprExtrato.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.RaisedHorizontal
        Me.sprExtrato.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprExtrato.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn28, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(253, Byte), Integer))
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprExtrato.DefaultCellStyle = DataGridViewCellStyle9
        Me.sprExtrato.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprExtrato.GridColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.sprExtrato.Location = New System.Drawing.Point(2, 41)
        Me.sprExtrato.MultiSelect = False
        Me.sprExtrato.Name = "sprExtrato"
        Me.sprExtrato.ReadOnly = True
        Me.sprExtrato.RowHeadersVisible = False
        Me.sprExtrato.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.sprExtrato.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprExtrato.Size = New System.Drawing.Size(783, 249)
        Me.sprExtrato.TabIndex = 10
        Me.sprExtrato.TabStop = False
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Column8"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Visible = False
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn29.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn29.Width = 80
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn30.HeaderText = "Doc"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn30.Width = 80
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Histórico"
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn35.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn35.HeaderText = "Valor (R$)"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn35.Width = 77
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn36.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridViewTextBoxColumn36.HeaderText = "Saldo (R$)"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn36.Width = 83
        '
        'pnlTitItens_6
        '
        Me.pnlTitItens_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_6.Controls.Add(Me.Label18)
        Me.pnlTitItens_6.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens_6.Location = New System.Drawing.Point(3, 3)
        Me.pnlTitItens_6.Name = "pnlTitItens_6"
        Me.pnlTitItens_6.Size = New System.Drawing.Size(780, 17)
        Me.pnlTitItens_6.TabIndex = 9
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic)
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(3, 1)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(135, 14)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Conta Corrente do Cliente"
        '
        'cmdRecalc
        '
        Me.cmdRecalc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRecalc.Location = New System.Drawing.Point(315, 20)
        Me.cmdRecalc.Name = "cmdRecalc"
        Me.cmdRecalc.Size = New System.Drawing.Size(22, 20)
        Me.cmdRecalc.TabIndex = 143
        Me.cmdRecalc.UseVisualStyleBackColor = True
        '
        'lblVlrDesCta
        '
        Me.lblVlrDesCta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVlrDesCta.Location = New System.Drawing.Point(343, 19)
        Me.lblVlrDesCta.Name = "lblVlrDesCta"
        Me.lblVlrDesCta.Size = New System.Drawing.Size(123, 20)
        Me.lblVlrDesCta.TabIndex = 146
        Me.lblVlrDesCta.Text = "Desconto em Conta"
        Me.lblVlrDesCta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlEdicao
        '
        Me.pnlEdicao.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.pnlEdicao.Controls.Add(Me.txtColHisDesc)
        Me.pnlEdicao.Controls.Add(Me.txtColCodHis)
        Me.pnlEdicao.Controls.Add(Me.lblHis)
        Me.pnlEdicao.Controls.Add(Me.cboFilial)
        Me.pnlEdicao.Controls.Add(Me.lblGen_19)
        Me.pnlEdicao.Controls.Add(Me.txtVlrLimite)
        Me.pnlEdicao.Controls.Add(Me.lblLimite)
        Me.pnlEdicao.Controls.Add(Me.lblVendedor_2)
        Me.pnlEdicao.Controls.Add(Me.txtNomVend_2)
        Me.pnlEdicao.Controls.Add(Me.lblAtv)
        Me.pnlEdicao.Controls.Add(Me.txtCodVend_2)
        Me.pnlEdicao.Controls.Add(Me.txtContatoPes)
        Me.pnlEdicao.Controls.Add(Me.lblVendedor_1)
        Me.pnlEdicao.Controls.Add(Me.txtNomVend_1)
        Me.pnlEdicao.Controls.Add(Me.lblVendedor_0)
        Me.pnlEdicao.Controls.Add(Me.txtCodVend_1)
        Me.pnlEdicao.Controls.Add(Me.txtCodVend_0)
        Me.pnlEdicao.Controls.Add(Me.Tab_Endereco)
        Me.pnlEdicao.Controls.Add(Me.lblContato)
        Me.pnlEdicao.Controls.Add(Me.txtNomVend_0)
        Me.pnlEdicao.Controls.Add(Me.lblGenerico_21)
        Me.pnlEdicao.Controls.Add(Me.txtDesOri)
        Me.pnlEdicao.Controls.Add(Me.cboRegTrib)
        Me.pnlEdicao.Controls.Add(Me.txtCodOri)
        Me.pnlEdicao.Controls.Add(Me.txtCodAtv)
        Me.pnlEdicao.Controls.Add(Me.txtNomAtv)
        Me.pnlEdicao.Controls.Add(Me.pnlGenericoOri)
        Me.pnlEdicao.Controls.Add(Me.txtNomFreCli)
        Me.pnlEdicao.Controls.Add(Me.txtCodFreCli)
        Me.pnlEdicao.Controls.Add(Me.lblGenerico_0)
        Me.pnlEdicao.Controls.Add(Me.cboTabPreco)
        Me.pnlEdicao.Controls.Add(Me.lblGenerico_3)
        Me.pnlEdicao.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlEdicao.Location = New System.Drawing.Point(1, 76)
        Me.pnlEdicao.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.pnlEdicao.Name = "pnlEdicao"
        Me.pnlEdicao.Size = New System.Drawing.Size(794, 254)
        Me.pnlEdicao.TabIndex = 3
        '
        'txtColHisDesc
        '
        Me.txtColHisDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtColHisDesc.CampoCodigo = "SeqReg"
        Me.txtColHisDesc.CampoPesquisa = "DesHis"
        Me.txtColHisDesc.CampoRet1 = "CodHis"
        Me.txtColHisDesc.CampoRet2 = Nothing
        Me.txtColHisDesc.CampoRet3 = Nothing
        Me.txtColHisDesc.CampoRet4 = Nothing
        Me.txtColHisDesc.CampoRet5 = Nothing
        Me.txtColHisDesc.CampoRet6 = Nothing
    End Sub

End Class
