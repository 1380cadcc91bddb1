Partial Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'Observação: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        '
        'Label29
        '
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(80, mColIra)
        Me.Label29.TabIndex = 92
        Me.Label29.Text = "ICMS Remet"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total10
        '
        Me.pnt_total10.Controls.Add(Me.sayImposto_6)
        Me.pnt_total10.Location = New System.Drawing.Point(667, 0)
        Me.pnt_total10.Name = "pnt_total10"
        Me.pnt_total10.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total10.TabIndex = 88
        '
        'sayImposto_6
        '
        Me.sayImposto_6.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_6.Location = New System.Drawing.Point(3, 1)
        Me.sayImposto_6.Name = "sayImposto_6"
        Me.sayImposto_6.Size = New System.Drawing.Size(108, mColIra)
        Me.sayImposto_6.TabIndex = 69
        Me.sayImposto_6.Text = "Qtd Total"
        Me.sayImposto_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total12
        '
        Me.pnt_total12.Controls.Add(Me.sayImposto_2)
        Me.pnt_total12.Location = New System.Drawing.Point(897, 0)
        Me.pnt_total12.Name = "pnt_total12"
        Me.pnt_total12.Size = New System.Drawing.Size(120, mColBasST)
        Me.pnt_total12.TabIndex = 90
        '
        'sayImposto_2
        '
        Me.sayImposto_2.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_2.Location = New System.Drawing.Point(3, 1)
        Me.sayImposto_2.Name = "sayImposto_2"
        Me.sayImposto_2.Size = New System.Drawing.Size(111, mColIra)
        Me.sayImposto_2.TabIndex = 71
        Me.sayImposto_2.Text = "Total Produtos"
        Me.sayImposto_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total11
        '
        Me.pnt_total11.Controls.Add(Me.sayImposto_0)
        Me.pnt_total11.Location = New System.Drawing.Point(782, 0)
        Me.pnt_total11.Name = "pnt_total11"
        Me.pnt_total11.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total11.TabIndex = 89
        '
        'sayImposto_0
        '
        Me.sayImposto_0.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_0.Location = New System.Drawing.Point(3, 1)
        Me.sayImposto_0.Name = "sayImposto_0"
        Me.sayImposto_0.Size = New System.Drawing.Size(109, mColIra)
        Me.sayImposto_0.TabIndex = 70
        Me.sayImposto_0.Text = "Total Serviços"
        Me.sayImposto_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblImp_21
        '
        Me.lblImp_21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImp_21.ForeColor = System.Drawing.Color.Navy
        Me.lblImp_21.Location = New System.Drawing.Point(2, 2)
        Me.lblImp_21.Margin = New System.Windows.Forms.Padding(0)
        Me.lblImp_21.Name = "lblImp_21"
        Me.lblImp_21.Size = New System.Drawing.Size(85, mColIra)
        Me.lblImp_21.TabIndex = 64
        Me.lblImp_21.Text = "Base de Calculo"
        Me.lblImp_21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdFormICMSST
        '
        Me.cmdFormICMSST.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdFormICMSST.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdFormICMSST.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFormICMSST.Location = New System.Drawing.Point(377, mColIra)
        Me.cmdFormICMSST.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdFormICMSST.Name = "cmdFormICMSST"
        Me.cmdFormICMSST.Size = New System.Drawing.Size(mColDET, mColDET)
        Me.cmdFormICMSST.TabIndex = 69
        Me.cmdFormICMSST.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdFormICMSST, "Planilha de cálculo do ICMS ST")
        Me.cmdFormICMSST.UseVisualStyleBackColor = True
        '
        'cmdFormICMS
        '
        Me.cmdFormICMS.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdFormICMS.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.cmdFormICMS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFormICMS.Location = New System.Drawing.Point(173, mColIra)
        Me.cmdFormICMS.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdFormICMS.Name = "cmdFormICMS"
        Me.cmdFormICMS.Size = New System.Drawing.Size(mColDET, mColDET)
        Me.cmdFormICMS.TabIndex = 66
        Me.cmdFormICMS.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdFormICMS, "Planilha de cálculo do ICMS ")
        Me.cmdFormICMS.UseVisualStyleBackColor = True
        '
        'txtVlrBaseICM
        '
        Me.txtVlrBaseICM.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrBaseICM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrBaseICM.DecimalPlaces = 2
        Me.txtVlrBaseICM.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrBaseICM.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrBaseICM.InterceptArrowKeys = False
        Me.txtVlrBaseICM.Location = New System.Drawing.Point(3, 20)
        Me.txtVlrBaseICM.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrBaseICM.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrBaseICM.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrBaseICM.Name = "txtVlrBaseICM"
        Me.txtVlrBaseICM.ReadOnly = True
        Me.txtVlrBaseICM.Size = New System.Drawing.Size(85, mColBasST)
        Me.txtVlrBaseICM.TabIndex = 64
        Me.txtVlrBaseICM.TabStop = False
        Me.txtVlrBaseICM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrBaseICM.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sayVlrBruto
        '
        Me.sayVlrBruto.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.sayVlrBruto.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sayVlrBruto.DecimalPlaces = 2
        Me.sayVlrBruto.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayVlrBruto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayVlrBruto.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.sayVlrBruto.InterceptArrowKeys = False
        Me.sayVlrBruto.Location = New System.Drawing.Point(897, 20)
        Me.sayVlrBruto.Margin = New System.Windows.Forms.Padding(0)
        Me.sayVlrBruto.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.sayVlrBruto.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.sayVlrBruto.Name = "sayVlrBruto"
        Me.sayVlrBruto.ReadOnly = True
        Me.sayVlrBruto.Size = New System.Drawing.Size(118, mColBasST)
        Me.sayVlrBruto.TabIndex = 73
        Me.sayVlrBruto.TabStop = False
        Me.sayVlrBruto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.sayVlrBruto.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrICMS
        '
        Me.txtVlrICMS.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrICMS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrICMS.DecimalPlaces = 2
        Me.txtVlrICMS.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrICMS.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrICMS.InterceptArrowKeys = False
        Me.txtVlrICMS.Location = New System.Drawing.Point(88, 20)
        Me.txtVlrICMS.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrICMS.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrICMS.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrICMS.Name = "txtVlrICMS"
        Me.txtVlrICMS.ReadOnly = True
        Me.txtVlrICMS.Size = New System.Drawing.Size(85, mColBasST)
        Me.txtVlrICMS.TabIndex = 65
        Me.txtVlrICMS.TabStop = False
        Me.txtVlrICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrICMS.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sayVlrServico
        '
        Me.sayVlrServico.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.sayVlrServico.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sayVlrServico.DecimalPlaces = 2
        Me.sayVlrServico.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayVlrServico.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayVlrServico.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.sayVlrServico.InterceptArrowKeys = False
        Me.sayVlrServico.Location = New System.Drawing.Point(781, 20)
        Me.sayVlrServico.Margin = New System.Windows.Forms.Padding(0)
        Me.sayVlrServico.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.sayVlrServico.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.sayVlrServico.Name = "sayVlrServico"
        Me.sayVlrServico.ReadOnly = True
        Me.sayVlrServico.Size = New System.Drawing.Size(114, mColBasST)
        Me.sayVlrServico.TabIndex = 72
        Me.sayVlrServico.TabStop = False
        Me.sayVlrServico.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.sayVlrServico.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtQtdTotal
        '
        Me.txtQtdTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.txtQtdTotal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtQtdTotal.DecimalPlaces = 2
        Me.txtQtdTotal.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQtdTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtQtdTotal.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtQtdTotal.InterceptArrowKeys = False
        Me.txtQtdTotal.Location = New System.Drawing.Point(667, 20)
        Me.txtQtdTotal.Margin = New System.Windows.Forms.Padding(0)
        Me.txtQtdTotal.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtQtdTotal.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtQtdTotal.Name = "txtQtdTotal"
        Me.txtQtdTotal.ReadOnly = True
        Me.txtQtdTotal.Size = New System.Drawing.Size(115, mColBasST)
        Me.txtQtdTotal.TabIndex = 71
        Me.txtQtdTotal.TabStop = False
        Me.txtQtdTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtQtdTotal.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblgen_9
        '
        Me.lblgen_9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_9.ForeColor = System.Drawing.Color.Navy
        Me.lblgen_9.Location = New System.Drawing.Point(88, 2)
        Me.lblgen_9.Name = "lblgen_9"
        Me.lblgen_9.Size = New System.Drawing.Size(85, mColIra)
        Me.lblgen_9.TabIndex = 65
        Me.lblgen_9.Text = "Valor ICMS"
        Me.lblgen_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtvICMSUFDest
        '
        Me.txtvICMSUFDest.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtvICMSUFDest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtvICMSUFDest.DecimalPlaces = 2
        Me.txtvICMSUFDest.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtvICMSUFDest.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtvICMSUFDest.InterceptArrowKeys = False
        Me.txtvICMSUFDest.Location = New System.Drawing.Point(414, 20)
        Me.txtvICMSUFDest.Margin = New System.Windows.Forms.Padding(0)
        Me.txtvICMSUFDest.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtvICMSUFDest.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtvICMSUFDest.Name = "txtvICMSUFDest"
        Me.txtvICMSUFDest.ReadOnly = True
        Me.txtvICMSUFDest.Size = New System.Drawing.Size(80, mColBasST)
        Me.txtvICMSUFDest.TabIndex = 70
        Me.txtvICMSUFDest.TabStop = False
        Me.txtvICMSUFDest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtvICMSUFDest.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sayImposto_8
        '
        Me.sayImposto_8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_8.ForeColor = System.Drawing.Color.Navy
        Me.sayImposto_8.Location = New System.Drawing.Point(207, 2)
        Me.sayImposto_8.Name = "sayImposto_8"
        Me.sayImposto_8.Size = New System.Drawing.Size(85, mColIra)
        Me.sayImposto_8.TabIndex = 66
        Me.sayImposto_8.Text = "Base Calc.ST"
        Me.sayImposto_8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtVlrICMSSub
        '
        Me.txtVlrICMSSub.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrICMSSub.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrICMSSub.DecimalPlaces = 2
        Me.txtVlrICMSSub.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrICMSSub.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrICMSSub.InterceptArrowKeys = False
        Me.txtVlrICMSSub.Location = New System.Drawing.Point(292, 20)
        Me.txtVlrICMSSub.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrICMSSub.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrICMSSub.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrICMSSub.Name = "txtVlrICMSSub"
        Me.txtVlrICMSSub.ReadOnly = True
        Me.txtVlrICMSSub.Size = New System.Drawing.Size(85, mColBasST)
        Me.txtVlrICMSSub.TabIndex = 68
        Me.txtVlrICMSSub.TabStop = False
        Me.txtVlrICMSSub.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrICMSSub.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sayImposto_7
        '
        Me.sayImposto_7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_7.ForeColor = System.Drawing.Color.Navy
        Me.sayImposto_7.Location = New System.Drawing.Point(292, 2)
        Me.sayImposto_7.Name = "sayImposto_7"
        Me.sayImposto_7.Size = New System.Drawing.Size(85, mColIra)
        Me.sayImposto_7.TabIndex = 67
        Me.sayImposto_7.Text = "Valor ICMS ST"
        Me.sayImposto_7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtVlrBaseICMSSub
        '
        Me.txtVlrBaseICMSSub.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrBaseICMSSub.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrBaseICMSSub.DecimalPlaces = 2
        Me.txtVlrBaseICMSSub.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrBaseICMSSub.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrBaseICMSSub.InterceptArrowKeys = False
        Me.txtVlrBaseICMSSub.Location = New System.Drawing.Point(207, 20)
        Me.txtVlrBaseICMSSub.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrBaseICMSSub.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrBaseICMSSub.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrBaseICMSSub.Name = "txtVlrBaseICMSSub"
        Me.txtVlrBaseICMSSub.ReadOnly = True
        Me.txtVlrBaseICMSSub.Size = New System.Drawing.Size(85, mColBasST)
        Me.txtVlrBaseICMSSub.TabIndex = 67
        Me.txtVlrBaseICMSSub.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrBaseICMSSub.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sayImposto_29
        '
        Me.sayImposto_29.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_29.ForeColor = System.Drawing.Color.Navy
        Me.sayImposto_29.Location = New System.Drawing.Point(414, 2)
        Me.sayImposto_29.Name = "sayImposto_29"
        Me.sayImposto_29.Size = New System.Drawing.Size(80, mColIra)
        Me.sayImposto_29.TabIndex = 68
        Me.sayImposto_29.Text = "ICMS Dest"
        Me.sayImposto_29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmd_edit_saytotal
        '
        Me.cmd_edit_saytotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.cmd_edit_saytotal.FlatAppearance.BorderSize = 0
        Me.cmd_edit_saytotal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_edit_saytotal.ImageIndex = 0
        Me.cmd_edit_saytotal.ImageList = Me.ImageList2
        Me.cmd_edit_saytotal.Location = New System.Drawing.Point(898, 61)
        Me.cmd_edit_saytotal.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.cmd_edit_saytotal.Name = "cmd_edit_saytotal"
        Me.cmd_edit_saytotal.Size = New System.Drawing.Size(mColPDN, 20)
        Me.cmd_edit_saytotal.TabIndex = 83
        Me.cmd_edit_saytotal.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmd_edit_saytotal, "Habilita a alteração do Valor Total da Nota")
        Me.cmd_edit_saytotal.UseVisualStyleBackColor = False
        '
        'pnt_total09
        '
        Me.pnt_total09.Controls.Add(Me.sayImposto_3)
        Me.pnt_total09.Location = New System.Drawing.Point(895, 43)
        Me.pnt_total09.Name = "pnt_total09"
        Me.pnt_total09.Size = New System.Drawing.Size(120, mColBasST)
        Me.pnt_total09.TabIndex = 91
        '
        'sayImposto_3
        '
        Me.sayImposto_3.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_3.Location = New System.Drawing.Point(-10, 0)
        Me.sayImposto_3.Name = "sayImposto_3"
        Me.sayImposto_3.Size = New System.Drawing.Size(130, mColBasST)
        Me.sayImposto_3.TabIndex = 85
        Me.sayImposto_3.Text = "Valor Total da Nota"
        Me.sayImposto_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total08
        '
        Me.pnt_total08.Controls.Add(Me.lblVlrISS)
        Me.pnt_total08.Location = New System.Drawing.Point(791, 43)
        Me.pnt_total08.Name = "pnt_total08"
        Me.pnt_total08.Size = New System.Drawing.Size(104, mColBasST)
        Me.pnt_total08.TabIndex = 91
        '
        'lblVlrISS
        '
        Me.lblVlrISS.BackColor = System.Drawing.Color.Transparent
        Me.lblVlrISS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVlrISS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblVlrISS.Location = New System.Drawing.Point(0, 0)
        Me.lblVlrISS.Name = "lblVlrISS"
        Me.lblVlrISS.Size = New System.Drawing.Size(104, mColBasST)
        Me.lblVlrISS.TabIndex = 84
        Me.lblVlrISS.Text = "Valor ISS"
        Me.lblVlrISS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total07
        '
        Me.pnt_total07.Controls.Add(Me.lblgen_12)
        Me.pnt_total07.Location = New System.Drawing.Point(677, 43)
        Me.pnt_total07.Name = "pnt_total07"
        Me.pnt_total07.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total07.TabIndex = 91
        '
        'lblgen_12
        '
        Me.lblgen_12.BackColor = System.Drawing.Color.Transparent
        Me.lblgen_12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblgen_12.Location = New System.Drawing.Point(0, 0)
        Me.lblgen_12.Name = "lblgen_12"
        Me.lblgen_12.Size = New System.Drawing.Size(115, mColBasST)
        Me.lblgen_12.TabIndex = 83
        Me.lblgen_12.Text = "Valor IPI"
        Me.lblgen_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total06
        '
        Me.pnt_total06.Controls.Add(Me.sayVlrDesconto)
        Me.pnt_total06.Location = New System.Drawing.Point(563, 43)
        Me.pnt_total06.Name = "pnt_total06"
        Me.pnt_total06.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total06.TabIndex = 91
        '
        'sayVlrDesconto
        '
        Me.sayVlrDesconto.BackColor = System.Drawing.Color.Transparent
        Me.sayVlrDesconto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayVlrDesconto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayVlrDesconto.Location = New System.Drawing.Point(0, 0)
        Me.sayVlrDesconto.Name = "sayVlrDesconto"
        Me.sayVlrDesconto.Size = New System.Drawing.Size(114, mColBasST)
        Me.sayVlrDesconto.TabIndex = 82
        Me.sayVlrDesconto.Text = "Desconto"
        Me.sayVlrDesconto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total05
        '
        Me.pnt_total05.Controls.Add(Me.sayImposto_28)
        Me.pnt_total05.Location = New System.Drawing.Point(449, 43)
        Me.pnt_total05.Name = "pnt_total05"
        Me.pnt_total05.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total05.TabIndex = 91
        '
        'sayImposto_28
        '
        Me.sayImposto_28.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_28.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_28.Location = New System.Drawing.Point(0, 0)
        Me.sayImposto_28.Name = "sayImposto_28"
        Me.sayImposto_28.Size = New System.Drawing.Size(115, mColBasST)
        Me.sayImposto_28.TabIndex = 81
        Me.sayImposto_28.Text = "Outros"
        Me.sayImposto_28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total04
        '
        Me.pnt_total04.Controls.Add(Me.sayImposto_27)
        Me.pnt_total04.Location = New System.Drawing.Point(335, 43)
        Me.pnt_total04.Name = "pnt_total04"
        Me.pnt_total04.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total04.TabIndex = 90
        '
        'sayImposto_27
        '
        Me.sayImposto_27.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_27.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_27.Location = New System.Drawing.Point(0, 0)
        Me.sayImposto_27.Name = "sayImposto_27"
        Me.sayImposto_27.Size = New System.Drawing.Size(115, mColBasST)
        Me.sayImposto_27.TabIndex = 80
        Me.sayImposto_27.Text = "Seguro"
        Me.sayImposto_27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total03
        '
        Me.pnt_total03.Controls.Add(Me.sayImposto_26)
        Me.pnt_total03.Location = New System.Drawing.Point(221, 43)
        Me.pnt_total03.Name = "pnt_total03"
        Me.pnt_total03.Size = New System.Drawing.Size(114, mColBasST)
        Me.pnt_total03.TabIndex = 89
        '
        'sayImposto_26
        '
        Me.sayImposto_26.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_26.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_26.Location = New System.Drawing.Point(0, 0)
        Me.sayImposto_26.Name = "sayImposto_26"
        Me.sayImposto_26.Size = New System.Drawing.Size(115, mColBasST)
        Me.sayImposto_26.TabIndex = 79
        Me.sayImposto_26.Text = "Frete"
        Me.sayImposto_26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total02
        '
        Me.pnt_total02.Controls.Add(Me.sayImposto_1)
        Me.pnt_total02.Location = New System.Drawing.Point(111, 43)
        Me.pnt_total02.Name = "pnt_total02"
        Me.pnt_total02.Size = New System.Drawing.Size(109, mColBasST)
        Me.pnt_total02.TabIndex = 88
        '
        'sayImposto_1
        '
        Me.sayImposto_1.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayImposto_1.Location = New System.Drawing.Point(0, 0)
        Me.sayImposto_1.Name = "sayImposto_1"
        Me.sayImposto_1.Size = New System.Drawing.Size(114, mColBasST)
        Me.sayImposto_1.TabIndex = 78
        Me.sayImposto_1.Text = "Imposto Imp (II)"
        Me.sayImposto_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnt_total01
        '
        Me.pnt_total01.Controls.Add(Me.Label4)
        Me.pnt_total01.Location = New System.Drawing.Point(0, 43)
        Me.pnt_total01.Name = "pnt_total01"
        Me.pnt_total01.Size = New System.Drawing.Size(110, mColBasST)
        Me.pnt_total01.TabIndex = 87
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, mColBasST)
        Me.Label4.TabIndex = 86
        Me.Label4.Text = "Total Tributos"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblObsCorp
        '
        Me.lblObsCorp.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.lblObsCorp.Location = New System.Drawing.Point(676, 100)
        Me.lblObsCorp.Margin = New System.Windows.Forms.Padding(0)
        Me.lblObsCorp.MaxLength = 2
        Me.lblObsCorp.Multiline = True
        Me.lblObsCorp.Name = "lblObsCorp"
        Me.lblObsCorp.ReadOnly = True
        Me.lblObsCorp.Size = New System.Drawing.Size(340, 32)
        Me.lblObsCorp.TabIndex = 87
        '
        'lblgen_11
        '
        Me.lblgen_11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgen_11.ForeColor = System.Drawing.Color.Navy
        Me.lblgen_11.Location = New System.Drawing.Point(676, 83)
        Me.lblgen_11.Name = "lblgen_11"
        Me.lblgen_11.Size = New System.Drawing.Size(334, mColIra)
        Me.lblgen_11.TabIndex = 73
        Me.lblgen_11.Text = "Observação no corpo da Nota"
        Me.lblgen_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDadosAdic
        '
        Me.lblDadosAdic.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.lblDadosAdic.Location = New System.Drawing.Point(347, 100)
        Me.lblDadosAdic.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDadosAdic.MaxLength = 2
        Me.lblDadosAdic.Multiline = True
        Me.lblDadosAdic.Name = "lblDadosAdic"
        Me.lblDadosAdic.ReadOnly = True
        Me.lblDadosAdic.Size = New System.Drawing.Size(327, 32)
        Me.lblDadosAdic.TabIndex = 86
        '
        'sayDadosAdic_0
        '
        Me.sayDadosAdic_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayDadosAdic_0.ForeColor = System.Drawing.Color.Navy
        Me.sayDadosAdic_0.Location = New System.Drawing.Point(347, 83)
        Me.sayDadosAdic_0.Name = "sayDadosAdic_0"
        Me.sayDadosAdic_0.Size = New System.Drawing.Size(327, mColIra)
        Me.sayDadosAdic_0.TabIndex = 72
        Me.sayDadosAdic_0.Text = "Dados Adicionais"
        Me.sayDadosAdic_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlTransporte_1
        '
        Me.pnlTransporte_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.pnlTransporte_1.Controls.Add(Me.txttra_Fim)
        Me.pnlTransporte_1.Controls.Add(Me.txtFreNom)
        Me.pnlTransporte_1.Controls.Add(Me.txtCodFre)
        Me.pnlTransporte_1.Controls.Add(Me.sayImposto_10)
        Me.pnlTransporte_1.Controls.Add(Me.sayImposto_9)
        Me.pnlTransporte_1.Location = New System.Drawing.Point(2, 83)
        Me.pnlTransporte_1.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTransporte_1.Name = "pnlTransporte_1"
        Me.pnlTransporte_1.Size = New System.Drawing.Size(344, 50)
        Me.pnlTransporte_1.TabIndex = 84
        '
        'txttra_Fim
        '
        Me.txttra_Fim.Location = New System.Drawing.Point(311, 70)
        Me.txttra_Fim.Name = "txttra_Fim"
        Me.txttra_Fim.Size = New System.Drawing.Size(24, 20)
        Me.txttra_Fim.TabIndex = 87
        '
        'txtFreNom
        '
        Me.txtFreNom.BackColor = System.Drawing.SystemColors.Window
        Me.txtFreNom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtFreNom.CampoCodigo = "CodFre"
        Me.txtFreNom.CampoPesquisa = "FreNom"
        Me.txtFreNom.CampoRet1 = Nothing
        Me.txtFreNom.CampoRet2 = Nothing
        Me.txtFreNom.CampoRet3 = Nothing
        Me.txtFreNom.CampoRet4 = Nothing
        Me.txtFreNom.CampoRet5 = Nothing
        Me.txtFreNom.CampoRet6 = Nothing
        Me.txtFreNom.CampoRet7 = Nothing
        Me.txtFreNom.CampoRet8 = Nothing
        Me.txtFreNom.CampoRet9 = Nothing
        Me.txtFreNom.ComboWidth = 0
        Me.txtFreNom.Connect = Nothing
        Me.txtFreNom.FlaDesprezaHifen = False
        Me.txtFreNom.FlaNoCursor = False
        Me.txtFreNom.FlaNoMatch = False
        Me.txtFreNom.FlaPesqAvancada = False
        Me.txtFreNom.Location = New System.Drawing.Point(68, mColDET)
        Me.txtFreNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreNom.MaxLeght = 50
        Me.txtFreNom.Name = "txtFreNom"
        Me.txtFreNom.Size = New System.Drawing.Size(268, 20)
        Me.txtFreNom.SQL = Nothing
        Me.txtFreNom.TabIndex = 86
        '
        'txtCodFre
        '
        Me.txtCodFre.Location = New System.Drawing.Point(6, mColDET)
        Me.txtCodFre.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodFre.MaxLength = 5
        Me.txtCodFre.Name = "txtCodFre"
        Me.txtCodFre.Size = New System.Drawing.Size(59, 20)
        Me.txtCodFre.TabIndex = 85
        '
        'sayImposto_10
        '
        Me.sayImposto_10.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_10.Location = New System.Drawing.Point(71, 5)
        Me.sayImposto_10.Name = "sayImposto_10"
        Me.sayImposto_10.Size = New System.Drawing.Size(265, mColIra)
        Me.sayImposto_10.TabIndex = 22
        Me.sayImposto_10.Text = "Nome da Transportadora"
        Me.sayImposto_10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_9
        '
        Me.sayImposto_9.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayImposto_9.Location = New System.Drawing.Point(3, 5)
        Me.sayImposto_9.Name = "sayImposto_9"
        Me.sayImposto_9.Size = New System.Drawing.Size(62, mColIra)
        Me.sayImposto_9.TabIndex = mColPDN
        Me.sayImposto_9.Text = "Código"
        Me.sayImposto_9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtTotTrib
        '
        Me.txtTotTrib.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtTotTrib.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTotTrib.DecimalPlaces = 2
        Me.txtTotTrib.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotTrib.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTotTrib.InterceptArrowKeys = False
        Me.txtTotTrib.Location = New System.Drawing.Point(2, 62)
        Me.txtTotTrib.Margin = New System.Windows.Forms.Padding(0)
        Me.txtTotTrib.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtTotTrib.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtTotTrib.Name = "txtTotTrib"
        Me.txtTotTrib.ReadOnly = True
        Me.txtTotTrib.Size = New System.Drawing.Size(109, mColBasST)
        Me.txtTotTrib.TabIndex = 74
        Me.txtTotTrib.TabStop = False
        Me.txtTotTrib.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTotTrib.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrII
        '
        Me.txtVlrII.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrII.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrII.DecimalPlaces = 2
        Me.txtVlrII.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrII.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrII.InterceptArrowKeys = False
        Me.txtVlrII.Location = New System.Drawing.Point(112, 62)
        Me.txtVlrII.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrII.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrII.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrII.Name = "txtVlrII"
        Me.txtVlrII.ReadOnly = True
        Me.txtVlrII.Size = New System.Drawing.Size(109, mColBasST)
        Me.txtVlrII.TabIndex = 75
        Me.txtVlrII.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrII.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrFrete
        '
        Me.txtVlrFrete.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrFrete.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrFrete.DecimalPlaces = 2
        Me.txtVlrFrete.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrFrete.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrFrete.InterceptArrowKeys = False
        Me.txtVlrFrete.Location = New System.Drawing.Point(222, 62)
        Me.txtVlrFrete.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrFrete.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrFrete.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrFrete.Name = "txtVlrFrete"
        Me.txtVlrFrete.ReadOnly = True
        Me.txtVlrFrete.Size = New System.Drawing.Size(114, mColBasST)
        Me.txtVlrFrete.TabIndex = 76
        Me.txtVlrFrete.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrFrete.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrSeguro
        '
        Me.txtVlrSeguro.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrSeguro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrSeguro.DecimalPlaces = 2
        Me.txtVlrSeguro.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrSeguro.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrSeguro.InterceptArrowKeys = False
        Me.txtVlrSeguro.Location = New System.Drawing.Point(336, 62)
        Me.txtVlrSeguro.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrSeguro.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrSeguro.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrSeguro.Name = "txtVlrSeguro"
        Me.txtVlrSeguro.ReadOnly = True
        Me.txtVlrSeguro.Size = New System.Drawing.Size(114, mColBasST)
        Me.txtVlrSeguro.TabIndex = 77
        Me.txtVlrSeguro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrSeguro.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrOutros
        '
        Me.txtVlrOutros.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrOutros.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrOutros.DecimalPlaces = 2
        Me.txtVlrOutros.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrOutros.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrOutros.InterceptArrowKeys = False
        Me.txtVlrOutros.Location = New System.Drawing.Point(450, 62)
        Me.txtVlrOutros.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrOutros.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrOutros.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrOutros.Name = "txtVlrOutros"
        Me.txtVlrOutros.ReadOnly = True
        Me.txtVlrOutros.Size = New System.Drawing.Size(114, mColBasST)
        Me.txtVlrOutros.TabIndex = 78
        Me.txtVlrOutros.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrOutros.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrDesc
        '
        Me.txtVlrDesc.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrDesc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrDesc.DecimalPlaces = 2
        Me.txtVlrDesc.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrDesc.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrDesc.InterceptArrowKeys = False
        Me.txtVlrDesc.Location = New System.Drawing.Point(564, 62)
        Me.txtVlrDesc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrDesc.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrDesc.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrDesc.Name = "txtVlrDesc"
        Me.txtVlrDesc.ReadOnly = True
        Me.txtVlrDesc.Size = New System.Drawing.Size(114, mColBasST)
        Me.txtVlrDesc.TabIndex = 79
        Me.txtVlrDesc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrDesc.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrIPI
        '
        Me.txtVlrIPI.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrIPI.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrIPI.DecimalPlaces = 2
        Me.txtVlrIPI.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrIPI.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrIPI.InterceptArrowKeys = False
        Me.txtVlrIPI.Location = New System.Drawing.Point(677, 62)
        Me.txtVlrIPI.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrIPI.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrIPI.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrIPI.Name = "txtVlrIPI"
        Me.txtVlrIPI.ReadOnly = True
        Me.txtVlrIPI.Size = New System.Drawing.Size(114, mColBasST)
        Me.txtVlrIPI.TabIndex = 80
        Me.txtVlrIPI.TabStop = False
        Me.txtVlrIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrIPI.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtVlrISS
        '
        Me.txtVlrISS.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.txtVlrISS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtVlrISS.DecimalPlaces = 2
        Me.txtVlrISS.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVlrISS.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrISS.InterceptArrowKeys = False
        Me.txtVlrISS.Location = New System.Drawing.Point(792, 62)
        Me.txtVlrISS.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrISS.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtVlrISS.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtVlrISS.Name = "txtVlrISS"
        Me.txtVlrISS.ReadOnly = True
        Me.txtVlrISS.Size = New System.Drawing.Size(104, mColBasST)
        Me.txtVlrISS.TabIndex = 81
        Me.txtVlrISS.TabStop = False
        Me.txtVlrISS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrISS.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'sayVlrTotal
        '
        Me.sayVlrTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.sayVlrTotal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sayVlrTotal.DecimalPlaces = 2
        Me.sayVlrTotal.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sayVlrTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sayVlrTotal.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.sayVlrTotal.InterceptArrowKeys = False
        Me.sayVlrTotal.Location = New System.Drawing.Point(897, 62)
        Me.sayVlrTotal.Margin = New System.Windows.Forms.Padding(0)
        Me.sayVlrTotal.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.sayVlrTotal.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.sayVlrTotal.Name = "sayVlrTotal"
        Me.sayVlrTotal.ReadOnly = True
        Me.sayVlrTotal.Size = New System.Drawing.Size(118, mColBasST)
        Me.sayVlrTotal.TabIndex = 82
        Me.sayVlrTotal.TabStop = False
        Me.sayVlrTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.sayVlrTotal.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'pnlSpread_main
        '
        Me.pnlSpread_main.BackColor = System.Drawing.Color.White
        Me.pnlSpread_main.Controls.Add(Me.CmdScroolLeft)
        Me.pnlSpread_main.Controls.Add(Me.CmdScroolRight)
        Me.pnlSpread_main.Controls.Add(Me.pnlTitItens)
        Me.pnlSpread_main.Controls.Add(Me.pnlSpread)
        Me.pnlSpread_main.Location = New System.Drawing.Point(3, 254)
        Me.pnlSpread_main.Name = "pnlSpread_main"
        Me.pnlSpread_main.Size = New System.Drawing.Size(1018, 283)
        Me.pnlSpread_main.TabIndex = 0
        '
        'CmdScroolLeft
        '
        Me.CmdScroolLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CmdScroolLeft.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.CmdScroolLeft.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.CmdScroolLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdScroolLeft.Location = New System.Drawing.Point(0, 263)
        Me.CmdScroolLeft.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.CmdScroolLeft.Name = "CmdScroolLeft"
        Me.CmdScroolLeft.Size = New System.Drawing.Size(20, 20)
        Me.CmdScroolLeft.TabIndex = 129
        Me.CmdScroolLeft.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdScroolLeft, "Planilha de cálculo do ICMS ST")
        Me.CmdScroolLeft.UseVisualStyleBackColor = True
        '
        'CmdScroolRight
        '
        Me.CmdScroolRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdScroolRight.FlatAppearance.BorderColor = System.Drawing.Color.Gainsboro
        Me.CmdScroolRight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.CmdScroolRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdScroolRight.Location = New System.Drawing.Point(998, 263)
        Me.CmdScroolRight.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.CmdScroolRight.Name = "CmdScroolRight"
        Me.CmdScroolRight.Size = New System.Drawing.Size(20, 20)
        Me.CmdScroolRight.TabIndex = 128
        Me.CmdScroolRight.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdScroolRight, "Planilha de cálculo do ICMS ST")
        Me.CmdScroolRight.UseVisualStyleBackColor = True
        '
        'pnlTitItens
        '
        Me.pnlTitItens.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens.Controls.Add(Me.Label7)
        Me.pnlTitItens.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitItens.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitItens.Name = "pnlTitItens"
        Me.pnlTitItens.Size = New System.Drawing.Size(1018, mColIra)
        Me.pnlTitItens.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(3, 2)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, mColVlrICMS)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Ítens de Venda"
        '
        'pnlSpread
        '
        Me.pnlSpread.BackColor = System.Drawing.Color.White
        Me.pnlSpread.Controls.Add(Me.pnlLinha)
        Me.pnlSpread.Controls.Add(Me.chkFlaImpFam)
        Me.pnlSpread.Controls.Add(Me.sprItens)
        Me.pnlSpread.Controls.Add(Me.tabHidden)
        Me.pnlSpread.Location = New System.Drawing.Point(2, mColBasST)
        Me.pnlSpread.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlSpread.Name = "pnlSpread"
        Me.pnlSpread.Size = New System.Drawing.Size(1019, 229)
        Me.pnlSpread.TabIndex = 0
        '
        'pnlLinha
        '
        Me.pnlLinha.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLinha.Controls.Add(Me.pnlLinhaFixo)
        Me.pnlLinha.Controls.Add(Me.txtColCodigo)
        Me.pnlLinha.Controls.Add(Me.txtColSeq)
        Me.pnlLinha.Controls.Add(Me.cmd_delete_item)
        Me.pnlLinha.Controls.Add(Me.txtColIni)
        Me.pnlLinha.Controls.Add(Me.txtColDesc)
        Me.pnlLinha.Controls.Add(Me.txtColDescGen)
        Me.pnlLinha.Location = New System.Drawing.Point(2, 37)
        Me.pnlLinha.Name = "pnlLinha"
        Me.pnlLinha.Size = New System.Drawing.Size(996, 22)
        Me.pnlLinha.TabIndex = 0
        '
        'pnlLinhaFixo
        '
        Me.pnlLinhaFixo.Controls.Add(Me.pnlLinhaScroll)
        Me.pnlLinhaFixo.Location = New System.Drawing.Point(386, 0)
        Me.pnlLinhaFixo.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLinhaFixo.Name = "pnlLinhaFixo"
        Me.pnlLinhaFixo.Size = New System.Drawing.Size(609, 22)
        Me.pnlLinhaFixo.TabIndex = 38
        '
        'pnlLinhaScroll
        '
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFlaAliICMSEstAlt)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFlaAliICMSOutAlt)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFlaICMSSTAlt)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFlaBasSTAlt)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColBaseST)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFlaICMSAlt)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColVlrICMS)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColICMSDeson)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFCP)
        Me.pnlLinhaScroll.Controls.Add(Me.cmdDetItem)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColICMSEst)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColICMSOut)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColBtnClaFis)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColBtnCST)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFlaBasAlt)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColFim)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColSeqPed)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColCodPed)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColIVA)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColBASIcms)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColClasFis)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColST)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColCFO)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColUN)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColQtd)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColPerIPI)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColVlrUnitario)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColPerICMS)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColPerDesc)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColVlrLiq)
        Me.pnlLinhaScroll.Controls.Add(Me.txtColVlrST)
        Me.pnlLinhaScroll.Location = New System.Drawing.Point(0, 0)
        Me.pnlLinhaScroll.Name = "pnlLinhaScroll"
        Me.pnlLinhaScroll.Size = New System.Drawing.Size(1350, 20)
        Me.pnlLinhaScroll.TabIndex = 2
        '
        'txtColFlaAliICMSEstAlt
        '
        Me.txtColFlaAliICMSEstAlt.Location = New System.Drawing.Point(957, 2)
        Me.txtColFlaAliICMSEstAlt.Name = "txtColFlaAliICMSEstAlt"
        Me.txtColFlaAliICMSEstAlt.Size = New System.Drawing.Size(mColIVA, mColBasST)
        Me.txtColFlaAliICMSEstAlt.TabIndex = 110
        Me.txtColFlaAliICMSEstAlt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtColFlaAliICMSEstAlt, "Opção para alter o valor de Base do ICMS por item")
        Me.txtColFlaAliICMSEstAlt.UseVisualStyleBackColor = True
        '
        'txtColFlaAliICMSOutAlt
        '
        Me.txtColFlaAliICMSOutAlt.Location = New System.Drawing.Point(901, 2)
        Me.txtColFlaAliICMSOutAlt.Name = "txtColFlaAliICMSOutAlt"
        Me.txtColFlaAliICMSOutAlt.Size = New System.Drawing.Size(mColIVA, mColBasST)
        Me.txtColFlaAliICMSOutAlt.TabIndex = 109
        Me.txtColFlaAliICMSOutAlt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtColFlaAliICMSOutAlt, "Opção para alter o valor de Base do ICMS por item")
        Me.txtColFlaAliICMSOutAlt.UseVisualStyleBackColor = True
        '
        'txtColFlaICMSSTAlt
        '
        Me.txtColFlaICMSSTAlt.Location = New System.Drawing.Point(1097, 2)
        Me.txtColFlaICMSSTAlt.Name = "txtColFlaICMSSTAlt"
        Me.txtColFlaICMSSTAlt.Size = New System.Drawing.Size(mColIVA, mColBasST)
        Me.txtColFlaICMSSTAlt.TabIndex = 108
        Me.txtColFlaICMSSTAlt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtColFlaICMSSTAlt, "Opção para alter o valor de Base do ICMS por item")
        Me.txtColFlaICMSSTAlt.UseVisualStyleBackColor = True
        '
        'txtColFlaBasSTAlt
        '
        Me.txtColFlaBasSTAlt.Location = New System.Drawing.Point(1007, 2)
        Me.txtColFlaBasSTAlt.Name = "txtColFlaBasSTAlt"
        Me.txtColFlaBasSTAlt.Size = New System.Drawing.Size(mColIVA, mColBasST)
        Me.txtColFlaBasSTAlt.TabIndex = 107
        Me.txtColFlaBasSTAlt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtColFlaBasSTAlt, "Opção para alter o valor de Base do ICMS por item")
        Me.txtColFlaBasSTAlt.UseVisualStyleBackColor = True
        '
        'txtColBaseST
        '
        Me.txtColBaseST.DecimalPlaces = 2
        Me.txtColBaseST.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColBaseST.InterceptArrowKeys = False
        Me.txtColBaseST.Location = New System.Drawing.Point(1007, 1)
        Me.txtColBaseST.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColBaseST.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColBaseST.Minimum = New Decimal(New Integer() {900000000, 0, 0, -2147483648})
        Me.txtColBaseST.Name = "txtColBaseST"
        Me.txtColBaseST.Size = New System.Drawing.Size(87, 20)
        Me.txtColBaseST.TabIndex = 20
        Me.txtColBaseST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColBaseST.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColFlaICMSAlt
        '
        Me.txtColFlaICMSAlt.Location = New System.Drawing.Point(700, 2)
        Me.txtColFlaICMSAlt.Name = "txtColFlaICMSAlt"
        Me.txtColFlaICMSAlt.Size = New System.Drawing.Size(mColIVA, mColBasST)
        Me.txtColFlaICMSAlt.TabIndex = 106
        Me.txtColFlaICMSAlt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtColFlaICMSAlt, "Opção para alter o valor de Base do ICMS por item")
        Me.txtColFlaICMSAlt.UseVisualStyleBackColor = True
        '
        'txtColVlrICMS
        '
        Me.txtColVlrICMS.DecimalPlaces = 2
        Me.txtColVlrICMS.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColVlrICMS.InterceptArrowKeys = False
        Me.txtColVlrICMS.Location = New System.Drawing.Point(700, 1)
        Me.txtColVlrICMS.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColVlrICMS.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColVlrICMS.Name = "txtColVlrICMS"
        Me.txtColVlrICMS.Size = New System.Drawing.Size(68, 20)
        Me.txtColVlrICMS.TabIndex = mColIVA
        Me.txtColVlrICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColVlrICMS.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColICMSDeson
        '
        Me.txtColICMSDeson.DecimalPlaces = 2
        Me.txtColICMSDeson.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColICMSDeson.InterceptArrowKeys = False
        Me.txtColICMSDeson.Location = New System.Drawing.Point(770, 1)
        Me.txtColICMSDeson.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColICMSDeson.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColICMSDeson.Name = "txtColICMSDeson"
        Me.txtColICMSDeson.Size = New System.Drawing.Size(68, 20)
        Me.txtColICMSDeson.TabIndex = 16
        Me.txtColICMSDeson.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColICMSDeson.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColFCP
        '
        Me.txtColFCP.DecimalPlaces = 2
        Me.txtColFCP.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColFCP.InterceptArrowKeys = False
        Me.txtColFCP.Location = New System.Drawing.Point(1167, 1)
        Me.txtColFCP.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColFCP.Name = "txtColFCP"
        Me.txtColFCP.Size = New System.Drawing.Size(50, 20)
        Me.txtColFCP.TabIndex = 22
        Me.txtColFCP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColFCP.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'cmdDetItem
        '
        Me.cmdDetItem.FlatAppearance.BorderSize = 0
        Me.cmdDetItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDetItem.Location = New System.Drawing.Point(1328, -3)
        Me.cmdDetItem.Name = "cmdDetItem"
        Me.cmdDetItem.Size = New System.Drawing.Size(22, 22)
        Me.cmdDetItem.TabIndex = 104
        Me.cmdDetItem.UseVisualStyleBackColor = True
        '
        'txtColICMSEst
        '
        Me.txtColICMSEst.DecimalPlaces = 2
        Me.txtColICMSEst.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColICMSEst.InterceptArrowKeys = False
        Me.txtColICMSEst.Location = New System.Drawing.Point(953, 1)
        Me.txtColICMSEst.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColICMSEst.Name = "txtColICMSEst"
        Me.txtColICMSEst.Size = New System.Drawing.Size(51, 20)
        Me.txtColICMSEst.TabIndex = mColICMST
        Me.txtColICMSEst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColICMSEst.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColICMSOut
        '
        Me.txtColICMSOut.DecimalPlaces = 2
        Me.txtColICMSOut.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColICMSOut.InterceptArrowKeys = False
        Me.txtColICMSOut.Location = New System.Drawing.Point(900, 1)
        Me.txtColICMSOut.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColICMSOut.Name = "txtColICMSOut"
        Me.txtColICMSOut.Size = New System.Drawing.Size(51, 20)
        Me.txtColICMSOut.TabIndex = mColBasST
        Me.txtColICMSOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColICMSOut.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColBtnClaFis
        '
        Me.txtColBtnClaFis.BackColor = System.Drawing.Color.Transparent
        Me.txtColBtnClaFis.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.txtColBtnClaFis.FlatAppearance.BorderSize = 0
        Me.txtColBtnClaFis.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.txtColBtnClaFis.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtColBtnClaFis.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColBtnClaFis.Location = New System.Drawing.Point(28, 1)
        Me.txtColBtnClaFis.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColBtnClaFis.Name = "txtColBtnClaFis"
        Me.txtColBtnClaFis.Size = New System.Drawing.Size(mColBAS, mColIra)
        Me.txtColBtnClaFis.TabIndex = 103
        Me.txtColBtnClaFis.TabStop = False
        Me.txtColBtnClaFis.UseVisualStyleBackColor = False
        '
        'txtColBtnCST
        '
        Me.txtColBtnCST.BackColor = System.Drawing.Color.Transparent
        Me.txtColBtnCST.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.txtColBtnCST.FlatAppearance.BorderSize = 0
        Me.txtColBtnCST.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.txtColBtnCST.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    End Sub

End Class
