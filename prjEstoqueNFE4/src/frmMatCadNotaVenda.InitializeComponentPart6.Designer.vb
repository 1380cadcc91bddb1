Partial Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim DataGridViewCellStyle131 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle132 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle133 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle134 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle135 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle136 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle137 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle138 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle139 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle140 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle141 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle142 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle143 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle144 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle145 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle146 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle147 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtColBtnCST.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColBtnCST.Location = New System.Drawing.Point(74, 1)
        Me.txtColBtnCST.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColBtnCST.Name = "txtColBtnCST"
        Me.txtColBtnCST.Size = New System.Drawing.Size(Me.mColBAS, Me.mColIra)
        Me.txtColBtnCST.TabIndex = 102
        Me.txtColBtnCST.TabStop = False
        Me.txtColBtnCST.UseVisualStyleBackColor = False
        '
        'txtColFlaBasAlt
        '
        Me.txtColFlaBasAlt.Location = New System.Drawing.Point(612, 2)
        Me.txtColFlaBasAlt.Name = "txtColFlaBasAlt"
        Me.txtColFlaBasAlt.Size = New System.Drawing.Size(Me.mColIVA, Me.mColBasST)
        Me.txtColFlaBasAlt.TabIndex = 100
        Me.txtColFlaBasAlt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.txtColFlaBasAlt, "Opção para alter o valor de Base do ICMS por item")
        Me.txtColFlaBasAlt.UseVisualStyleBackColor = True
        '
        'txtColFim
        '
        Me.txtColFim.Location = New System.Drawing.Point(717, 33)
        Me.txtColFim.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColFim.MaxLength = 4
        Me.txtColFim.Name = "txtColFim"
        Me.txtColFim.Size = New System.Drawing.Size(40, 20)
        Me.txtColFim.TabIndex = 25
        '
        'txtColSeqPed
        '
        Me.txtColSeqPed.Location = New System.Drawing.Point(1280, 0)
        Me.txtColSeqPed.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColSeqPed.Name = "txtColSeqPed"
        Me.txtColSeqPed.Size = New System.Drawing.Size(50, 20)
        Me.txtColSeqPed.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.txtColSeqPed, "Digite o sequencial do Pedido do cliente caso precisar" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Campo nItemPed na NFe)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'txtColCodPed
        '
        Me.txtColCodPed.Location = New System.Drawing.Point(1220, 0)
        Me.txtColCodPed.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColCodPed.Name = "txtColCodPed"
        Me.txtColCodPed.Size = New System.Drawing.Size(60, 20)
        Me.txtColCodPed.TabIndex = Me.mColDET
        Me.ToolTip1.SetToolTip(Me.txtColCodPed, "Digite o código do Pedido do cliente caso precisar " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(campo xPed na NFe)")
        '
        'txtColIVA
        '
        Me.txtColIVA.DecimalPlaces = 2
        Me.txtColIVA.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColIVA.InterceptArrowKeys = False
        Me.txtColIVA.Location = New System.Drawing.Point(840, 1)
        Me.txtColIVA.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColIVA.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtColIVA.Name = "txtColIVA"
        Me.txtColIVA.Size = New System.Drawing.Size(58, 20)
        Me.txtColIVA.TabIndex = Me.mColIra
        Me.txtColIVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColIVA.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColBASIcms
        '
        Me.txtColBASIcms.DecimalPlaces = 2
        Me.txtColBASIcms.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColBASIcms.InterceptArrowKeys = False
        Me.txtColBASIcms.Location = New System.Drawing.Point(610, 1)
        Me.txtColBASIcms.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColBASIcms.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColBASIcms.Name = "txtColBASIcms"
        Me.txtColBASIcms.Size = New System.Drawing.Size(88, 20)
        Me.txtColBASIcms.TabIndex = Me.mColIDS
        Me.txtColBASIcms.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColBASIcms.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColClasFis
        '
        Me.txtColClasFis.Location = New System.Drawing.Point(2, 0)
        Me.txtColClasFis.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColClasFis.MaxLength = 4
        Me.txtColClasFis.Name = "txtColClasFis"
        Me.txtColClasFis.Size = New System.Drawing.Size(39, 20)
        Me.txtColClasFis.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtColClasFis, "Digite a Classificação fiscal do item" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Este código deve ser cadastra" & _
                "do em:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- Tabelas - Classificação Fiscal")
        '
        'txtColST
        '
        Me.txtColST.Location = New System.Drawing.Point(42, 0)
        Me.txtColST.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColST.MaxLength = 4
        Me.txtColST.Name = "txtColST"
        Me.txtColST.Size = New System.Drawing.Size(45, 20)
        Me.txtColST.TabIndex = 4
        '
        'txtColCFO
        '
        Me.txtColCFO.BackColor = System.Drawing.SystemColors.Window
        Me.txtColCFO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtColCFO.CampoCodigo = "CodCfo"
        Me.txtColCFO.CampoPesquisa = "CodCfo"
        Me.txtColCFO.CampoRet1 = "CST;40"
        Me.txtColCFO.CampoRet2 = "NomCfo;410"
        Me.txtColCFO.CampoRet3 = Nothing
        Me.txtColCFO.CampoRet4 = Nothing
        Me.txtColCFO.CampoRet5 = Nothing
        Me.txtColCFO.CampoRet6 = Nothing
        Me.txtColCFO.CampoRet7 = Nothing
        Me.txtColCFO.CampoRet8 = Nothing
        Me.txtColCFO.CampoRet9 = Nothing
        Me.txtColCFO.ComboWidth = 334
        Me.txtColCFO.Connect = Nothing
        Me.txtColCFO.FlaDesprezaHifen = False
        Me.txtColCFO.FlaNoCursor = True
        Me.txtColCFO.FlaNoMatch = False
        Me.txtColCFO.FlaPesqAvancada = False
        Me.txtColCFO.Location = New System.Drawing.Point(87, 0)
        Me.txtColCFO.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColCFO.MaxLeght = 6
        Me.txtColCFO.Name = "txtColCFO"
        Me.txtColCFO.Size = New System.Drawing.Size(65, 20)
        Me.txtColCFO.SQL = "select CodCfo, ComNat, CST, RTRIM(COALESCE(NomCfo ,'')) + '-' + RTRIM(COALESCE(Co" & _
            "mNat , '')) as NomCfo from SysNatOperacao"
        Me.txtColCFO.TabIndex = 5
        '
        'txtColUN
        '
        Me.txtColUN.Location = New System.Drawing.Point(152, 0)
        Me.txtColUN.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColUN.MaxLength = 4
        Me.txtColUN.Name = "txtColUN"
        Me.txtColUN.ReadOnly = True
        Me.txtColUN.Size = New System.Drawing.Size(38, 20)
        Me.txtColUN.TabIndex = 6
        '
        'txtColQtd
        '
        Me.txtColQtd.DecimalPlaces = 2
        Me.txtColQtd.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColQtd.InterceptArrowKeys = False
        Me.txtColQtd.Location = New System.Drawing.Point(188, 1)
        Me.txtColQtd.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColQtd.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.txtColQtd.Name = "txtColQtd"
        Me.txtColQtd.Size = New System.Drawing.Size(72, 20)
        Me.txtColQtd.TabIndex = 7
        Me.txtColQtd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColQtd.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColPerIPI
        '
        Me.txtColPerIPI.DecimalPlaces = 2
        Me.txtColPerIPI.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColPerIPI.InterceptArrowKeys = False
        Me.txtColPerIPI.Location = New System.Drawing.Point(557, 1)
        Me.txtColPerIPI.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColPerIPI.Name = "txtColPerIPI"
        Me.txtColPerIPI.Size = New System.Drawing.Size(51, 20)
        Me.txtColPerIPI.TabIndex = Me.mColBAS
        Me.txtColPerIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColPerIPI.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColVlrUnitario
        '
        Me.txtColVlrUnitario.DecimalPlaces = 4
        Me.txtColVlrUnitario.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColVlrUnitario.InterceptArrowKeys = False
        Me.txtColVlrUnitario.Location = New System.Drawing.Point(263, 1)
        Me.txtColVlrUnitario.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColVlrUnitario.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColVlrUnitario.Name = "txtColVlrUnitario"
        Me.txtColVlrUnitario.Size = New System.Drawing.Size(87, 20)
        Me.txtColVlrUnitario.TabIndex = 8
        Me.txtColVlrUnitario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColVlrUnitario.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColPerICMS
        '
        Me.txtColPerICMS.DecimalPlaces = 2
        Me.txtColPerICMS.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColPerICMS.InterceptArrowKeys = False
        Me.txtColPerICMS.Location = New System.Drawing.Point(504, 1)
        Me.txtColPerICMS.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColPerICMS.Name = "txtColPerICMS"
        Me.txtColPerICMS.Size = New System.Drawing.Size(51, 20)
        Me.txtColPerICMS.TabIndex = Me.mColIPI
        Me.txtColPerICMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColPerICMS.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColPerDesc
        '
        Me.txtColPerDesc.DecimalPlaces = 2
        Me.txtColPerDesc.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColPerDesc.InterceptArrowKeys = False
        Me.txtColPerDesc.Location = New System.Drawing.Point(353, 1)
        Me.txtColPerDesc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColPerDesc.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColPerDesc.Minimum = New Decimal(New Integer() {410065408, 2, 0, -2147483648})
        Me.txtColPerDesc.Name = "txtColPerDesc"
        Me.txtColPerDesc.Size = New System.Drawing.Size(59, 20)
        Me.txtColPerDesc.TabIndex = 9
        Me.txtColPerDesc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColPerDesc.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColVlrLiq
        '
        Me.txtColVlrLiq.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(113, Byte), Integer))
        Me.txtColVlrLiq.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColVlrLiq.Location = New System.Drawing.Point(415, 0)
        Me.txtColVlrLiq.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColVlrLiq.MaxLength = 4
        Me.txtColVlrLiq.Name = "txtColVlrLiq"
        Me.txtColVlrLiq.ReadOnly = True
        Me.txtColVlrLiq.Size = New System.Drawing.Size(88, 20)
        Me.txtColVlrLiq.TabIndex = Me.mColICM
        Me.txtColVlrLiq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtColVlrST
        '
        Me.txtColVlrST.DecimalPlaces = 2
        Me.txtColVlrST.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtColVlrST.InterceptArrowKeys = False
        Me.txtColVlrST.Location = New System.Drawing.Point(1097, 1)
        Me.txtColVlrST.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColVlrST.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtColVlrST.Minimum = New Decimal(New Integer() {-194313216, 20, 0, -2147483648})
        Me.txtColVlrST.Name = "txtColVlrST"
        Me.txtColVlrST.Size = New System.Drawing.Size(67, 20)
        Me.txtColVlrST.TabIndex = Me.mColPDN
        Me.txtColVlrST.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtColVlrST.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'txtColCodigo
        '
        Me.txtColCodigo.Location = New System.Drawing.Point(53, 0)
        Me.txtColCodigo.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColCodigo.Name = "txtColCodigo"
        Me.txtColCodigo.Size = New System.Drawing.Size(80, 20)
        Me.txtColCodigo.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtColCodigo, "Digite o código do produto")
        '
        'txtColSeq
        '
        Me.txtColSeq.Location = New System.Drawing.Point(Me.mColDET, 2)
        Me.txtColSeq.Name = "txtColSeq"
        Me.txtColSeq.Size = New System.Drawing.Size(28, Me.mColBasST)
        Me.txtColSeq.TabIndex = 100
        Me.txtColSeq.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmd_delete_item
        '
        Me.cmd_delete_item.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_delete_item.FlatAppearance.BorderColor = System.Drawing.Color.Wheat
        Me.cmd_delete_item.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control
        Me.cmd_delete_item.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_delete_item.Location = New System.Drawing.Point(0, 1)
        Me.cmd_delete_item.Margin = New System.Windows.Forms.Padding(0)
        Me.cmd_delete_item.Name = "cmd_delete_item"
        Me.cmd_delete_item.Size = New System.Drawing.Size(Me.mColICMST, Me.mColBasST)
        Me.cmd_delete_item.TabIndex = 51
        Me.cmd_delete_item.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmd_delete_item, "Exclui o ítem selecionado")
        Me.cmd_delete_item.UseVisualStyleBackColor = False
        '
        'txtColIni
        '
        Me.txtColIni.Location = New System.Drawing.Point(466, 46)
        Me.txtColIni.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColIni.MaxLength = 4
        Me.txtColIni.Name = "txtColIni"
        Me.txtColIni.Size = New System.Drawing.Size(40, 20)
        Me.txtColIni.TabIndex = 0
        '
        'txtColDesc
        '
        Me.txtColDesc.Location = New System.Drawing.Point(133, 0)
        Me.txtColDesc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColDesc.MaxLength = 128
        Me.txtColDesc.Name = "txtColDesc"
        Me.txtColDesc.Size = New System.Drawing.Size(255, 20)
        Me.txtColDesc.TabIndex = 2
        '
        'txtColDescGen
        '
        Me.txtColDescGen.BackColor = System.Drawing.SystemColors.Window
        Me.txtColDescGen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtColDescGen.CampoCodigo = Nothing
        Me.txtColDescGen.CampoPesquisa = Nothing
        Me.txtColDescGen.CampoRet1 = Nothing
        Me.txtColDescGen.CampoRet2 = Nothing
        Me.txtColDescGen.CampoRet3 = Nothing
        Me.txtColDescGen.CampoRet4 = Nothing
        Me.txtColDescGen.CampoRet5 = Nothing
        Me.txtColDescGen.CampoRet6 = Nothing
        Me.txtColDescGen.CampoRet7 = Nothing
        Me.txtColDescGen.CampoRet8 = Nothing
        Me.txtColDescGen.CampoRet9 = Nothing
        Me.txtColDescGen.ComboWidth = 0
        Me.txtColDescGen.Connect = Nothing
        Me.txtColDescGen.FlaDesprezaHifen = False
        Me.txtColDescGen.FlaNoCursor = False
        Me.txtColDescGen.FlaNoMatch = False
        Me.txtColDescGen.FlaPesqAvancada = False
        Me.txtColDescGen.Location = New System.Drawing.Point(133, 0)
        Me.txtColDescGen.Margin = New System.Windows.Forms.Padding(0)
        Me.txtColDescGen.MaxLeght = 128
        Me.txtColDescGen.Name = "txtColDescGen"
        Me.txtColDescGen.Size = New System.Drawing.Size(255, 20)
        Me.txtColDescGen.SQL = Nothing
        Me.txtColDescGen.TabIndex = 2
        Me.txtColDescGen.Visible = False
        '
        'chkFlaImpFam
        '
        Me.chkFlaImpFam.AutoSize = True
        Me.chkFlaImpFam.BackColor = System.Drawing.Color.WhiteSmoke
        Me.chkFlaImpFam.Location = New System.Drawing.Point(285, Me.mColICM)
        Me.chkFlaImpFam.Name = "chkFlaImpFam"
        Me.chkFlaImpFam.Size = New System.Drawing.Size(95, Me.mColBasST)
        Me.chkFlaImpFam.TabIndex = 1
        Me.chkFlaImpFam.TabStop = False
        Me.chkFlaImpFam.Text = "Imp. Agrupado"
        Me.chkFlaImpFam.UseVisualStyleBackColor = False
        '
        'sprItens
        '
        Me.sprItens.AllowUserToAddRows = False
        Me.sprItens.AllowUserToDeleteRows = False
        Me.sprItens.AllowUserToResizeColumns = False
        Me.sprItens.AllowUserToResizeRows = False
        Me.sprItens.BackgroundColor = System.Drawing.Color.White
        Me.sprItens.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprItens.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.sprItens.ColumnHeadersHeight = 34
        Me.sprItens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.sprItens.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_1, Me.col_2, Me.col_3, Me.col_4, Me.col_5, Me.col_6, Me.col_7, Me.col_8, Me.col_9, Me.col_10, Me.col_11, Me.col_12, Me.Column12, Me.Column20, Me.Column19, Me.Column13, Me.Column16, Me.Column17, Me.Column21, Me.Column22, Me.Column18, Me.Column14, Me.Column15, Me.col_13, Me.col_14, Me.col_15, Me.col_16, Me.col_17, Me.col_18, Me.col_19, Me.col_20, Me.col_21})
        DataGridViewCellStyle131.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle131.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle131.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle131.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle131.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(235, Byte), Integer))
        DataGridViewCellStyle131.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle131.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprItens.DefaultCellStyle = DataGridViewCellStyle131
        Me.sprItens.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprItens.GridColor = System.Drawing.Color.Silver
        Me.sprItens.Location = New System.Drawing.Point(0, 0)
        Me.sprItens.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.sprItens.MultiSelect = False
        Me.sprItens.Name = "sprItens"
        Me.sprItens.ReadOnly = True
        Me.sprItens.RowHeadersWidth = 55
        Me.sprItens.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.sprItens.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.sprItens.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprItens.ShowCellErrors = False
        Me.sprItens.ShowCellToolTips = False
        Me.sprItens.ShowEditingIcon = False
        Me.sprItens.ShowRowErrors = False
        Me.sprItens.Size = New System.Drawing.Size(1016, 227)
        Me.sprItens.TabIndex = 0
        Me.sprItens.TabStop = False
        '
        'col_1
        '
        Me.col_1.Frozen = True
        Me.col_1.HeaderText = "Código"
        Me.col_1.Name = "col_1"
        Me.col_1.ReadOnly = True
        Me.col_1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_1.Width = 80
        '
        'col_2
        '
        Me.col_2.Frozen = True
        Me.col_2.HeaderText = "Descrição"
        Me.col_2.Name = "col_2"
        Me.col_2.ReadOnly = True
        Me.col_2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_2.Width = 255
        '
        'col_3
        '
        DataGridViewCellStyle132.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.col_3.DefaultCellStyle = DataGridViewCellStyle132
        Me.col_3.HeaderText = "Class Fiscal"
        Me.col_3.Name = "col_3"
        Me.col_3.ReadOnly = True
        Me.col_3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_3.Width = 40
        '
        'col_4
        '
        Me.col_4.HeaderText = "CST CSOSN"
        Me.col_4.Name = "col_4"
        Me.col_4.ReadOnly = True
        Me.col_4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_4.Width = 45
        '
        'col_5
        '
        Me.col_5.HeaderText = "CFOP"
        Me.col_5.Name = "col_5"
        Me.col_5.ReadOnly = True
        Me.col_5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_5.Width = 65
        '
        'col_6
        '
        Me.col_6.HeaderText = "UN"
        Me.col_6.Name = "col_6"
        Me.col_6.ReadOnly = True
        Me.col_6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_6.Width = 36
        '
        'col_7
        '
        DataGridViewCellStyle133.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_7.DefaultCellStyle = DataGridViewCellStyle133
        Me.col_7.HeaderText = "Qtde"
        Me.col_7.Name = "col_7"
        Me.col_7.ReadOnly = True
        Me.col_7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_7.Width = 75
        '
        'col_8
        '
        DataGridViewCellStyle134.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_8.DefaultCellStyle = DataGridViewCellStyle134
        Me.col_8.HeaderText = "Valor         Unitário"
        Me.col_8.Name = "col_8"
        Me.col_8.ReadOnly = True
        Me.col_8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_8.Width = 90
        '
        'col_9
        '
        DataGridViewCellStyle135.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_9.DefaultCellStyle = DataGridViewCellStyle135
        Me.col_9.HeaderText = "Desconto       (%)"
        Me.col_9.Name = "col_9"
        Me.col_9.ReadOnly = True
        Me.col_9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_9.Width = 62
        '
        'col_10
        '
        DataGridViewCellStyle136.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle136.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(208, Byte), Integer))
        DataGridViewCellStyle136.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle136.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(113, Byte), Integer))
        Me.col_10.DefaultCellStyle = DataGridViewCellStyle136
        Me.col_10.HeaderText = "Valor            Liquido"
        Me.col_10.Name = "col_10"
        Me.col_10.ReadOnly = True
        Me.col_10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_10.Width = 90
        '
        'col_11
        '
        DataGridViewCellStyle137.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_11.DefaultCellStyle = DataGridViewCellStyle137
        Me.col_11.HeaderText = "ICMS       (%)"
        Me.col_11.Name = "col_11"
        Me.col_11.ReadOnly = True
        Me.col_11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_11.Width = 53
        '
        'col_12
        '
        DataGridViewCellStyle138.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_12.DefaultCellStyle = DataGridViewCellStyle138
        Me.col_12.HeaderText = "IPI     (%)"
        Me.col_12.Name = "col_12"
        Me.col_12.ReadOnly = True
        Me.col_12.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_12.Width = 53
        '
        'Column12
        '
        DataGridViewCellStyle139.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle139
        Me.Column12.HeaderText = "Base ICMS"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 90
        '
        'Column20
        '
        DataGridViewCellStyle140.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle140
        Me.Column20.HeaderText = "ICMS (R$)"
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column20.Width = 70
        '
        'Column19
        '
        DataGridViewCellStyle141.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column19.DefaultCellStyle = DataGridViewCellStyle141
        Me.Column19.HeaderText = "ICMS Deson"
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column19.Width = 70
        '
        'Column13
        '
        DataGridViewCellStyle142.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle142
        Me.Column13.HeaderText = "MVA"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.Width = 60
        '
        'Column16
        '
        DataGridViewCellStyle143.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column16.DefaultCellStyle = DataGridViewCellStyle143
        Me.Column16.HeaderText = "% ICMS Inter"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column16.ToolTipText = "ICMS Interestadual"
        Me.Column16.Width = 53
        '
        'Column17
        '
        DataGridViewCellStyle144.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle144
        Me.Column17.HeaderText = "% ICMS Intra"
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column17.ToolTipText = "ICMS Interna"
        Me.Column17.Width = 53
        '
        'Column21
        '
        DataGridViewCellStyle145.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle145
        Me.Column21.HeaderText = "Base ST"
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column21.ToolTipText = "Base ICMS ST"
        Me.Column21.Width = 90
        '
        'Column22
        '
        DataGridViewCellStyle146.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column22.DefaultCellStyle = DataGridViewCellStyle146
        Me.Column22.HeaderText = "ICMS ST"
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        Me.Column22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column22.ToolTipText = "Valor ICMS ST"
        Me.Column22.Width = 70
        '
        'Column18
        '
        DataGridViewCellStyle147.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column18.DefaultCellStyle = DataGridViewCellStyle147
        Me.Column18.HeaderText = "FCP"
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column18.ToolTipText = "Fundo Combate a Pobreza"
        Me.Column18.Width = 53
        '
        'Column14
        '
        Me.Column14.HeaderText = "xPed"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column14.Width = 60
        '
        'Column15
        '
        Me.Column15.HeaderText = "xSeq"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column15.Width = 50
        '
        'col_13
        '
        Me.col_13.HeaderText = ""
        Me.col_13.MinimumWidth = 22
        Me.col_13.Name = "col_13"
        Me.col_13.ReadOnly = True
        Me.col_13.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.col_13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.col_13.Width = 22
        '
        'col_14
        '
        Me.col_14.HeaderText = ""
        Me.col_14.Name = "col_14"
        Me.col_14.ReadOnly = True
        Me.col_14.Visible = False
        '
        'col_15
        '
        Me.col_15.HeaderText = ""
        Me.col_15.Name = "col_15"
        Me.col_15.ReadOnly = True
        Me.col_15.Visible = False
        '
        'col_16
        '
        Me.col_16.HeaderText = ""
        Me.col_16.Name = "col_16"
        Me.col_16.ReadOnly = True
        Me.col_16.Visible = False
        '
        'col_17
        '
        Me.col_17.HeaderText = ""
        Me.col_17.Name = "col_17"
        Me.col_17.ReadOnly = True
        Me.col_17.Visible = False
        '
        'col_18
        '
        Me.col_18.HeaderText = ""
        Me.col_18.Name = "col_18"
        Me.col_18.ReadOnly = True
        Me.col_18.Visible = False
        '
        'col_19
        '
        Me.col_19.HeaderText = ""
        Me.col_19.Name = "col_19"
        Me.col_19.ReadOnly = True
        Me.col_19.Visible = False
        '
        'col_20
        '
        Me.col_20.HeaderText = ""
        Me.col_20.Name = "col_20"
        Me.col_20.ReadOnly = True
        Me.col_20.Visible = False
        '
        'col_21
        '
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
        Me.TabPage2.Location = New System.Drawing.Point(4, Me.mColDET)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(66, 2)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, Me.mColDET)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(66, 2)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'pnlSombra
        '
        Me.pnlSombra.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.pnlSombra.Location = New System.Drawing.Point(50, 50)
        Me.pnlSombra.Name = "pnlSombra"
        Me.pnlSombra.Size = New System.Drawing.Size(24, Me.mColIVA)
        Me.pnlSombra.TabIndex = Me.mColIPI
        Me.pnlSombra.TabStop = False
        Me.pnlSombra.Visible = False
        '
        'pnlCombo
        '
        Me.pnlCombo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.pnlCombo.Controls.Add(Me.cboFatura)
        Me.pnlCombo.Location = New System.Drawing.Point(5, 81)
        Me.pnlCombo.Name = "pnlCombo"
        Me.pnlCombo.Size = New System.Drawing.Size(301, 68)
        Me.pnlCombo.TabIndex = 1
        Me.pnlCombo.Visible = False
        '
        'cboFatura
        '
        Me.cboFatura.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cboFatura.FormattingEnabled = True
        Me.cboFatura.ItemHeight = Me.mColIDS
        Me.cboFatura.Location = New System.Drawing.Point(2, 3)
        Me.cboFatura.Name = "cboFatura"
        Me.cboFatura.Size = New System.Drawing.Size(296, 60)
        Me.cboFatura.TabIndex = 0
        Me.cboFatura.TabStop = False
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
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_11)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_12)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_18)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_19)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_20)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_4)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_22)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_14)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_21)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_15)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_16)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_23)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_17)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_5)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_24)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_13)
        Me.pnlTransporte_0.Controls.Add(Me.sayImposto_25)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreCGCCPF)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEndNom)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEndUf_0)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreIE)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreTel)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreUfPlaca)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreANTT)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEsp)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreMarca)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreNum)
        Me.pnlTransporte_0.Controls.Add(Me.txtPesBru)
        Me.pnlTransporte_0.Controls.Add(Me.txtPesLiq)
        Me.pnlTransporte_0.Controls.Add(Me.txtFreEndMun)
        Me.pnlTransporte_0.Controls.Add(Me.txtFrePlaca)
        Me.pnlTransporte_0.Location = New System.Drawing.Point(6, 474)
        Me.pnlTransporte_0.Name = "pnlTransporte_0"
        Me.pnlTransporte_0.Size = New System.Drawing.Size(628, 127)
        Me.pnlTransporte_0.TabIndex = Me.mColICM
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
        Me.cmdCloseFrete.Size = New System.Drawing.Size(Me.mColIDS, Me.mColIDS)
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
        Me.cboFreConta.Items.AddRange(New Object() {"CIF - Emitente", "FOB - Destinatário", "Frete por conta de Terceiros", "Próprio por conta do Remetente", "Próprio por conta do Destinatário", "Sem ocorrência de Transporte"})
        Me.cboFreConta.Location = New System.Drawing.Point(5, Me.mColPDN)
        Me.cboFreConta.Margin = New System.Windows.Forms.Padding(0)
        Me.cboFreConta.Name = "cboFreConta"
        Me.cboFreConta.Size = New System.Drawing.Size(172, 20)
        Me.cboFreConta.TabIndex = 87
        '
        'txtFreQtd
        '
        Me.txtFreQtd.DecimalPlaces = 2
        Me.txtFreQtd.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtFreQtd.InterceptArrowKeys = False
        Me.txtFreQtd.Location = New System.Drawing.Point(405, 99)
        Me.txtFreQtd.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreQtd.Maximum = New Decimal(New Integer() {410065408, 2, 0, 0})
        Me.txtFreQtd.Name = "txtFreQtd"
        Me.txtFreQtd.Size = New System.Drawing.Size(72, 20)
        Me.txtFreQtd.TabIndex = 101
        Me.txtFreQtd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFreRazSoc
        '
        Me.txtFreRazSoc.Location = New System.Drawing.Point(177, Me.mColPDN)
        Me.txtFreRazSoc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreRazSoc.MaxLength = 60
        Me.txtFreRazSoc.Name = "txtFreRazSoc"
        Me.txtFreRazSoc.Size = New System.Drawing.Size(335, 20)
        Me.txtFreRazSoc.TabIndex = 88
        '
        'sayImposto_11
        '
        Me.sayImposto_11.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_11.Location = New System.Drawing.Point(4, 81)
        Me.sayImposto_11.Name = "sayImposto_11"
        Me.sayImposto_11.Size = New System.Drawing.Size(73, Me.mColIra)
        Me.sayImposto_11.TabIndex = 71
        Me.sayImposto_11.Text = "Placa"
        Me.sayImposto_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_12
        '
        Me.sayImposto_12.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_12.Location = New System.Drawing.Point(77, 81)
        Me.sayImposto_12.Name = "sayImposto_12"
        Me.sayImposto_12.Size = New System.Drawing.Size(40, Me.mColIra)
        Me.sayImposto_12.TabIndex = 72
        Me.sayImposto_12.Text = "UF"
        Me.sayImposto_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_18
        '
        Me.sayImposto_18.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_18.Location = New System.Drawing.Point(117, 81)
        Me.sayImposto_18.Name = "sayImposto_18"
        Me.sayImposto_18.Size = New System.Drawing.Size(72, Me.mColIra)
        Me.sayImposto_18.TabIndex = 73
        Me.sayImposto_18.Text = "ANTT"
        Me.sayImposto_18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_19
        '
        Me.sayImposto_19.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_19.Location = New System.Drawing.Point(189, 81)
        Me.sayImposto_19.Name = "sayImposto_19"
        Me.sayImposto_19.Size = New System.Drawing.Size(72, Me.mColIra)
        Me.sayImposto_19.TabIndex = 74
        Me.sayImposto_19.Text = "Espécie"
        Me.sayImposto_19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_20
        '
        Me.sayImposto_20.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_20.Location = New System.Drawing.Point(261, 81)
        Me.sayImposto_20.Name = "sayImposto_20"
        Me.sayImposto_20.Size = New System.Drawing.Size(72, Me.mColIra)
        Me.sayImposto_20.TabIndex = 75
        Me.sayImposto_20.Text = "Marca"
        Me.sayImposto_20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_4
        '
        Me.sayImposto_4.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_4.Location = New System.Drawing.Point(405, 81)
        Me.sayImposto_4.Name = "sayImposto_4"
        Me.sayImposto_4.Size = New System.Drawing.Size(72, Me.mColIra)
        Me.sayImposto_4.TabIndex = 77
        Me.sayImposto_4.Text = "Qtde"
        Me.sayImposto_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_22
        '
        Me.sayImposto_22.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_22.Location = New System.Drawing.Point(477, 81)
        Me.sayImposto_22.Name = "sayImposto_22"
        Me.sayImposto_22.Size = New System.Drawing.Size(72, Me.mColIra)
        Me.sayImposto_22.TabIndex = 78
        Me.sayImposto_22.Text = "P. Bruto"
        Me.sayImposto_22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_14
        '
        Me.sayImposto_14.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_14.Location = New System.Drawing.Point(4, 42)
        Me.sayImposto_14.Name = "sayImposto_14"
        Me.sayImposto_14.Size = New System.Drawing.Size(185, Me.mColIra)
        Me.sayImposto_14.TabIndex = 79
        Me.sayImposto_14.Text = "Endereço"
        Me.sayImposto_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_21
        '
        Me.sayImposto_21.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_21.Location = New System.Drawing.Point(333, 81)
        Me.sayImposto_21.Name = "sayImposto_21"
        Me.sayImposto_21.Size = New System.Drawing.Size(72, Me.mColIra)
        Me.sayImposto_21.TabIndex = 76
        Me.sayImposto_21.Text = "Número"
        Me.sayImposto_21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_15
        '
        Me.sayImposto_15.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_15.Location = New System.Drawing.Point(189, 42)
        Me.sayImposto_15.Name = "sayImposto_15"
        Me.sayImposto_15.Size = New System.Drawing.Size(186, Me.mColIra)
        Me.sayImposto_15.TabIndex = 80
        Me.sayImposto_15.Text = "Município"
        Me.sayImposto_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_16
        '
        Me.sayImposto_16.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_16.Location = New System.Drawing.Point(375, 42)
        Me.sayImposto_16.Name = "sayImposto_16"
        Me.sayImposto_16.Size = New System.Drawing.Size(30, Me.mColIra)
        Me.sayImposto_16.TabIndex = 81
        Me.sayImposto_16.Text = "UF"
        Me.sayImposto_16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_23
        '
        Me.sayImposto_23.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_23.Location = New System.Drawing.Point(549, 81)
        Me.sayImposto_23.Name = "sayImposto_23"
        Me.sayImposto_23.Size = New System.Drawing.Size(73, Me.mColIra)
        Me.sayImposto_23.TabIndex = 82
        Me.sayImposto_23.Text = "P. Líquido"
        Me.sayImposto_23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_17
        '
        Me.sayImposto_17.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_17.Location = New System.Drawing.Point(405, 42)
        Me.sayImposto_17.Name = "sayImposto_17"
        Me.sayImposto_17.Size = New System.Drawing.Size(108, Me.mColIra)
        Me.sayImposto_17.TabIndex = 83
        Me.sayImposto_17.Text = "Inscr. Estadual"
        Me.sayImposto_17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_5
        '
        Me.sayImposto_5.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_5.Location = New System.Drawing.Point(513, 42)
        Me.sayImposto_5.Name = "sayImposto_5"
        Me.sayImposto_5.Size = New System.Drawing.Size(109, Me.mColIra)
        Me.sayImposto_5.TabIndex = 84
        Me.sayImposto_5.Text = "Telefone"
        Me.sayImposto_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sayImposto_24
        '
        Me.sayImposto_24.BackColor = System.Drawing.Color.Transparent
        Me.sayImposto_24.Location = New System.Drawing.Point(4, 3)
        Me.sayImposto_24.Name = "sayImposto_24"
        Me.sayImposto_24.Size = New System.Drawing.Size(173, Me.mColIra)
        Me.sayImposto_24.TabIndex = 88
        Me.sayImposto_24.Text = "Frete p/ conta"
        Me.sayImposto_24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    End Sub

End Class
