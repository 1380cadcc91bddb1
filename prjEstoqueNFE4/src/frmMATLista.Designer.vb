<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMATLista
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMATLista))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.cmdRefaz = New System.Windows.Forms.Button()
        Me.txtShortName = New System.Windows.Forms.TextBox()
        Me.cboOrdem = New System.Windows.Forms.ComboBox()
        Me.pnlComando = New System.Windows.Forms.Panel()
        Me.cmdApaga = New System.Windows.Forms.Button()
        Me.cmdEdita = New System.Windows.Forms.Button()
        Me.cmdAdic = New System.Windows.Forms.Button()
        Me.cmdFim = New System.Windows.Forms.Button()
        Me.pnlScroll = New System.Windows.Forms.Panel()
        Me.cmdCursor_4 = New System.Windows.Forms.Button()
        Me.cmdCursor_5 = New System.Windows.Forms.Button()
        Me.cmdCursor_3 = New System.Windows.Forms.Button()
        Me.cmdCursor_2 = New System.Windows.Forms.Button()
        Me.cmdCursor_1 = New System.Windows.Forms.Button()
        Me.cmdCursor_0 = New System.Windows.Forms.Button()
        Me.sprPhone = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlHeader.SuspendLayout()
        Me.pnlComando.SuspendLayout()
        Me.pnlScroll.SuspendLayout()
        CType(Me.sprPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.cmdRefaz)
        Me.pnlHeader.Controls.Add(Me.txtShortName)
        Me.pnlHeader.Controls.Add(Me.cboOrdem)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1033, 24)
        Me.pnlHeader.TabIndex = 0
        '
        'cmdRefaz
        '
        Me.cmdRefaz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefaz.Image = CType(resources.GetObject("cmdRefaz.Image"), System.Drawing.Image)
        Me.cmdRefaz.Location = New System.Drawing.Point(364, 0)
        Me.cmdRefaz.Name = "cmdRefaz"
        Me.cmdRefaz.Size = New System.Drawing.Size(22, 22)
        Me.cmdRefaz.TabIndex = 9
        Me.cmdRefaz.UseVisualStyleBackColor = True
        '
        'txtShortName
        '
        Me.txtShortName.Location = New System.Drawing.Point(98, 0)
        Me.txtShortName.Margin = New System.Windows.Forms.Padding(0)
        Me.txtShortName.MaxLength = 0
        Me.txtShortName.Name = "txtShortName"
        Me.txtShortName.Size = New System.Drawing.Size(266, 21)
        Me.txtShortName.TabIndex = 8
        '
        'cboOrdem
        '
        Me.cboOrdem.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.cboOrdem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrdem.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cboOrdem.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOrdem.FormattingEnabled = True
        Me.cboOrdem.Items.AddRange(New Object() {"Codigo", "Descrição"})
        Me.cboOrdem.Location = New System.Drawing.Point(0, 0)
        Me.cboOrdem.Margin = New System.Windows.Forms.Padding(0)
        Me.cboOrdem.Name = "cboOrdem"
        Me.cboOrdem.Size = New System.Drawing.Size(98, 20)
        Me.cboOrdem.TabIndex = 7
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.pnlComando.Controls.Add(Me.cmdApaga)
        Me.pnlComando.Controls.Add(Me.cmdEdita)
        Me.pnlComando.Controls.Add(Me.cmdAdic)
        Me.pnlComando.Controls.Add(Me.cmdFim)
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(0, 492)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(1033, 51)
        Me.pnlComando.TabIndex = 2
        '
        'cmdApaga
        '
        Me.cmdApaga.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdApaga.BackColor = System.Drawing.Color.Transparent
        Me.cmdApaga.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdApaga.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdApaga.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApaga.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdApaga.Image = CType(resources.GetObject("cmdApaga.Image"), System.Drawing.Image)
        Me.cmdApaga.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdApaga.Location = New System.Drawing.Point(105, 3)
        Me.cmdApaga.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdApaga.Name = "cmdApaga"
        Me.cmdApaga.Size = New System.Drawing.Size(50, 42)
        Me.cmdApaga.TabIndex = 9
        Me.cmdApaga.Text = "Excluir"
        Me.cmdApaga.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdApaga.UseVisualStyleBackColor = False
        '
        'cmdEdita
        '
        Me.cmdEdita.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEdita.BackColor = System.Drawing.Color.Transparent
        Me.cmdEdita.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdEdita.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdEdita.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEdita.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdEdita.Image = CType(resources.GetObject("cmdEdita.Image"), System.Drawing.Image)
        Me.cmdEdita.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEdita.Location = New System.Drawing.Point(55, 3)
        Me.cmdEdita.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdEdita.Name = "cmdEdita"
        Me.cmdEdita.Size = New System.Drawing.Size(50, 42)
        Me.cmdEdita.TabIndex = 8
        Me.cmdEdita.Text = "Altera"
        Me.cmdEdita.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEdita.UseVisualStyleBackColor = False
        '
        'cmdAdic
        '
        Me.cmdAdic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdic.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdic.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdAdic.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdAdic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdic.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdAdic.Image = CType(resources.GetObject("cmdAdic.Image"), System.Drawing.Image)
        Me.cmdAdic.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAdic.Location = New System.Drawing.Point(5, 3)
        Me.cmdAdic.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdAdic.Name = "cmdAdic"
        Me.cmdAdic.Size = New System.Drawing.Size(50, 42)
        Me.cmdAdic.TabIndex = 7
        Me.cmdAdic.Text = "Adiciona"
        Me.cmdAdic.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAdic.UseVisualStyleBackColor = False
        '
        'cmdFim
        '
        Me.cmdFim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFim.BackColor = System.Drawing.Color.Transparent
        Me.cmdFim.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdFim.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.cmdFim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFim.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdFim.Image = CType(resources.GetObject("cmdFim.Image"), System.Drawing.Image)
        Me.cmdFim.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdFim.Location = New System.Drawing.Point(978, 3)
        Me.cmdFim.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdFim.Name = "cmdFim"
        Me.cmdFim.Size = New System.Drawing.Size(50, 42)
        Me.cmdFim.TabIndex = 6
        Me.cmdFim.Text = "&Sair"
        Me.cmdFim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdFim.UseVisualStyleBackColor = False
        '
        'pnlScroll
        '
        Me.pnlScroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlScroll.BackColor = System.Drawing.SystemColors.Control
        Me.pnlScroll.Controls.Add(Me.cmdCursor_4)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_5)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_3)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_2)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_1)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_0)
        Me.pnlScroll.Location = New System.Drawing.Point(1014, 23)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(18, 468)
        Me.pnlScroll.TabIndex = 10
        '
        'cmdCursor_4
        '
        Me.cmdCursor_4.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_4.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursor_4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursor_4.Image = CType(resources.GetObject("cmdCursor_4.Image"), System.Drawing.Image)
        Me.cmdCursor_4.Location = New System.Drawing.Point(0, 36)
        Me.cmdCursor_4.Name = "cmdCursor_4"
        Me.cmdCursor_4.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursor_4.TabIndex = 4
        Me.cmdCursor_4.TabStop = False
        Me.cmdCursor_4.Tag = "38"
        Me.cmdCursor_4.UseVisualStyleBackColor = False
        '
        'cmdCursor_5
        '
        Me.cmdCursor_5.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursor_5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursor_5.Image = CType(resources.GetObject("cmdCursor_5.Image"), System.Drawing.Image)
        Me.cmdCursor_5.Location = New System.Drawing.Point(0, 414)
        Me.cmdCursor_5.Name = "cmdCursor_5"
        Me.cmdCursor_5.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursor_5.TabIndex = 1
        Me.cmdCursor_5.TabStop = False
        Me.cmdCursor_5.Tag = "40"
        Me.cmdCursor_5.UseVisualStyleBackColor = False
        '
        'cmdCursor_3
        '
        Me.cmdCursor_3.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursor_3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursor_3.Image = CType(resources.GetObject("cmdCursor_3.Image"), System.Drawing.Image)
        Me.cmdCursor_3.Location = New System.Drawing.Point(0, 432)
        Me.cmdCursor_3.Name = "cmdCursor_3"
        Me.cmdCursor_3.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursor_3.TabIndex = 3
        Me.cmdCursor_3.TabStop = False
        Me.cmdCursor_3.Tag = "34"
        Me.cmdCursor_3.UseVisualStyleBackColor = False
        '
        'cmdCursor_2
        '
        Me.cmdCursor_2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursor_2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursor_2.Image = CType(resources.GetObject("cmdCursor_2.Image"), System.Drawing.Image)
        Me.cmdCursor_2.Location = New System.Drawing.Point(0, 450)
        Me.cmdCursor_2.Name = "cmdCursor_2"
        Me.cmdCursor_2.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursor_2.TabIndex = 2
        Me.cmdCursor_2.TabStop = False
        Me.cmdCursor_2.Tag = "35"
        Me.cmdCursor_2.UseVisualStyleBackColor = False
        '
        'cmdCursor_1
        '
        Me.cmdCursor_1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_1.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursor_1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursor_1.Image = CType(resources.GetObject("cmdCursor_1.Image"), System.Drawing.Image)
        Me.cmdCursor_1.Location = New System.Drawing.Point(0, 18)
        Me.cmdCursor_1.Name = "cmdCursor_1"
        Me.cmdCursor_1.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursor_1.TabIndex = 1
        Me.cmdCursor_1.TabStop = False
        Me.cmdCursor_1.Tag = "33"
        Me.cmdCursor_1.UseVisualStyleBackColor = False
        '
        'cmdCursor_0
        '
        Me.cmdCursor_0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_0.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursor_0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCursor_0.Image = CType(resources.GetObject("cmdCursor_0.Image"), System.Drawing.Image)
        Me.cmdCursor_0.Location = New System.Drawing.Point(0, 0)
        Me.cmdCursor_0.Name = "cmdCursor_0"
        Me.cmdCursor_0.Size = New System.Drawing.Size(18, 18)
        Me.cmdCursor_0.TabIndex = 0
        Me.cmdCursor_0.TabStop = False
        Me.cmdCursor_0.Tag = "36"
        Me.cmdCursor_0.UseVisualStyleBackColor = False
        '
        'sprPhone
        '
        Me.sprPhone.AllowUserToAddRows = False
        Me.sprPhone.AllowUserToDeleteRows = False
        Me.sprPhone.AllowUserToResizeColumns = False
        Me.sprPhone.AllowUserToResizeRows = False
        Me.sprPhone.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sprPhone.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.sprPhone.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprPhone.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.sprPhone.ColumnHeadersHeight = 34
        Me.sprPhone.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.sprPhone.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.col_3, Me.col_4, Me.col_5, Me.col_6, Me.col_7, Me.col_8, Me.col_9, Me.col_14, Me.col_15, Me.col_16, Me.col_17, Me.col_18, Me.col_19, Me.col_20, Me.col_21})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(232, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(131, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sprPhone.DefaultCellStyle = DataGridViewCellStyle1
        Me.sprPhone.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.sprPhone.GridColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(157, Byte), Integer))
        Me.sprPhone.Location = New System.Drawing.Point(0, 23)
        Me.sprPhone.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.sprPhone.MultiSelect = False
        Me.sprPhone.Name = "sprPhone"
        Me.sprPhone.ReadOnly = True
        Me.sprPhone.RowHeadersVisible = False
        Me.sprPhone.RowHeadersWidth = 45
        Me.sprPhone.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(131, Byte), Integer))
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.Color.Navy
        Me.sprPhone.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.sprPhone.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.sprPhone.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprPhone.ShowCellErrors = False
        Me.sprPhone.ShowCellToolTips = False
        Me.sprPhone.ShowEditingIcon = False
        Me.sprPhone.ShowRowErrors = False
        Me.sprPhone.Size = New System.Drawing.Size(1011, 466)
        Me.sprPhone.TabIndex = 9
        Me.sprPhone.TabStop = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Visible = False
        '
        'col_3
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.col_3.DefaultCellStyle = DataGridViewCellStyle2
        Me.col_3.FillWeight = 52.55045!
        Me.col_3.HeaderText = "Código"
        Me.col_3.Name = "col_3"
        Me.col_3.ReadOnly = True
        Me.col_3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_3.Width = 118
        '
        'col_4
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.col_4.DefaultCellStyle = DataGridViewCellStyle3
        Me.col_4.FillWeight = 178.743!
        Me.col_4.HeaderText = "Descrição"
        Me.col_4.Name = "col_4"
        Me.col_4.ReadOnly = True
        Me.col_4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_4.Width = 395
        '
        'col_5
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.col_5.DefaultCellStyle = DataGridViewCellStyle4
        Me.col_5.FillWeight = 221.6657!
        Me.col_5.HeaderText = "UN"
        Me.col_5.Name = "col_5"
        Me.col_5.ReadOnly = True
        Me.col_5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_5.Width = 45
        '
        'col_6
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_6.DefaultCellStyle = DataGridViewCellStyle5
        Me.col_6.FillWeight = 52.55045!
        Me.col_6.HeaderText = "Valor Venda"
        Me.col_6.Name = "col_6"
        Me.col_6.ReadOnly = True
        Me.col_6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'col_7
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.col_7.DefaultCellStyle = DataGridViewCellStyle6
        Me.col_7.FillWeight = 279.1878!
        Me.col_7.HeaderText = "Classif Fiscal"
        Me.col_7.Name = "col_7"
        Me.col_7.ReadOnly = True
        Me.col_7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_7.Width = 126
        '
        'col_8
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.col_8.DefaultCellStyle = DataGridViewCellStyle7
        Me.col_8.FillWeight = 52.55045!
        Me.col_8.HeaderText = "CST"
        Me.col_8.Name = "col_8"
        Me.col_8.ReadOnly = True
        Me.col_8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_8.Width = 50
        '
        'col_9
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.col_9.DefaultCellStyle = DataGridViewCellStyle9
        Me.col_9.FillWeight = 52.55045!
        Me.col_9.HeaderText = "Data Inclusão"
        Me.col_9.Name = "col_9"
        Me.col_9.ReadOnly = True
        Me.col_9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_9.Width = 80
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
        'frmMATLista
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1033, 543)
        Me.Controls.Add(Me.pnlScroll)
        Me.Controls.Add(Me.sprPhone)
        Me.Controls.Add(Me.pnlComando)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMATLista"
        Me.Text = "Cadastro de Produtos"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlComando.ResumeLayout(False)
        Me.pnlScroll.ResumeLayout(False)
        CType(Me.sprPhone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
    Friend WithEvents cmdApaga As System.Windows.Forms.Button
    Friend WithEvents cmdEdita As System.Windows.Forms.Button
    Friend WithEvents cmdAdic As System.Windows.Forms.Button
    Friend WithEvents cmdFim As System.Windows.Forms.Button
    Friend WithEvents txtShortName As System.Windows.Forms.TextBox
    Friend WithEvents cboOrdem As System.Windows.Forms.ComboBox
    Friend WithEvents cmdRefaz As System.Windows.Forms.Button
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel
    Friend WithEvents cmdCursor_4 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_5 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_3 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_2 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_1 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_0 As System.Windows.Forms.Button
    Friend WithEvents sprPhone As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_21 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
