<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGENListaPRD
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtPesquisa = New System.Windows.Forms.TextBox()
        Me.DBGrid1 = New System.Windows.Forms.DataGridView()
        Me.pnlScroll = New System.Windows.Forms.Panel()
        Me.cmdCursor_3 = New System.Windows.Forms.Button()
        Me.cmdCursor_2 = New System.Windows.Forms.Button()
        Me.cmdCursor_1 = New System.Windows.Forms.Button()
        Me.cmdCursor_0 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.cmdFecha = New System.Windows.Forms.Button()
        Me.col_1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col_8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlScroll.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPesquisa
        '
        Me.txtPesquisa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPesquisa.Location = New System.Drawing.Point(0, 1)
        Me.txtPesquisa.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPesquisa.Name = "txtPesquisa"
        Me.txtPesquisa.Size = New System.Drawing.Size(610, 20)
        Me.txtPesquisa.TabIndex = 0
        '
        'DBGrid1
        '
        Me.DBGrid1.AllowUserToAddRows = False
        Me.DBGrid1.AllowUserToDeleteRows = False
        Me.DBGrid1.AllowUserToResizeRows = False
        Me.DBGrid1.BackgroundColor = System.Drawing.Color.White
        Me.DBGrid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DBGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DBGrid1.ColumnHeadersHeight = 24
        Me.DBGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DBGrid1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_1, Me.col_2, Me.col_3, Me.col_4, Me.col_5, Me.col_6, Me.col_7, Me.col_8, Me.Column1, Me.Column2})
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DBGrid1.DefaultCellStyle = DataGridViewCellStyle11
        Me.DBGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DBGrid1.GridColor = System.Drawing.Color.Silver
        Me.DBGrid1.Location = New System.Drawing.Point(0, 23)
        Me.DBGrid1.Margin = New System.Windows.Forms.Padding(2)
        Me.DBGrid1.MultiSelect = False
        Me.DBGrid1.Name = "DBGrid1"
        Me.DBGrid1.ReadOnly = True
        Me.DBGrid1.RowHeadersVisible = False
        Me.DBGrid1.RowHeadersWidth = 45
        Me.DBGrid1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DBGrid1.RowsDefaultCellStyle = DataGridViewCellStyle12
        Me.DBGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.White
        Me.DBGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.DBGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.DBGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.DBGrid1.RowTemplate.Height = 21
        Me.DBGrid1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DBGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DBGrid1.ShowCellErrors = False
        Me.DBGrid1.ShowCellToolTips = False
        Me.DBGrid1.ShowEditingIcon = False
        Me.DBGrid1.ShowRowErrors = False
        Me.DBGrid1.Size = New System.Drawing.Size(610, 234)
        Me.DBGrid1.TabIndex = 2
        Me.DBGrid1.TabStop = False
        '
        'pnlScroll
        '
        Me.pnlScroll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlScroll.BackColor = System.Drawing.SystemColors.Control
        Me.pnlScroll.Controls.Add(Me.cmdCursor_3)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_2)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_1)
        Me.pnlScroll.Controls.Add(Me.cmdCursor_0)
        Me.pnlScroll.Location = New System.Drawing.Point(616, 23)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(16, 234)
        Me.pnlScroll.TabIndex = 7
        '
        'cmdCursor_3
        '
        Me.cmdCursor_3.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursor_3.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursor_3.Location = New System.Drawing.Point(0, 198)
        Me.cmdCursor_3.Name = "cmdCursor_3"
        Me.cmdCursor_3.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursor_3.TabIndex = 3
        Me.cmdCursor_3.TabStop = False
        Me.cmdCursor_3.Tag = "3"
        Me.cmdCursor_3.UseVisualStyleBackColor = False
        '
        'cmdCursor_2
        '
        Me.cmdCursor_2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursor_2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursor_2.Location = New System.Drawing.Point(0, 216)
        Me.cmdCursor_2.Name = "cmdCursor_2"
        Me.cmdCursor_2.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursor_2.TabIndex = 2
        Me.cmdCursor_2.TabStop = False
        Me.cmdCursor_2.Tag = "2"
        Me.cmdCursor_2.UseVisualStyleBackColor = False
        '
        'cmdCursor_1
        '
        Me.cmdCursor_1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_1.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursor_1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursor_1.Location = New System.Drawing.Point(0, 18)
        Me.cmdCursor_1.Name = "cmdCursor_1"
        Me.cmdCursor_1.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursor_1.TabIndex = 1
        Me.cmdCursor_1.TabStop = False
        Me.cmdCursor_1.Tag = "1"
        Me.cmdCursor_1.UseVisualStyleBackColor = False
        '
        'cmdCursor_0
        '
        Me.cmdCursor_0.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCursor_0.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursor_0.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_0.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdCursor_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursor_0.Location = New System.Drawing.Point(0, 0)
        Me.cmdCursor_0.Name = "cmdCursor_0"
        Me.cmdCursor_0.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursor_0.TabIndex = 0
        Me.cmdCursor_0.TabStop = False
        Me.cmdCursor_0.Tag = "0"
        Me.cmdCursor_0.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(103, 202)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(80, 20)
        Me.TextBox1.TabIndex = 1
        '
        'cmdFecha
        '
        Me.cmdFecha.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFecha.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFecha.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdFecha.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.cmdFecha.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFecha.Location = New System.Drawing.Point(616, 0)
        Me.cmdFecha.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdFecha.Name = "cmdFecha"
        Me.cmdFecha.Size = New System.Drawing.Size(16, 18)
        Me.cmdFecha.TabIndex = 1
        Me.cmdFecha.TabStop = False
        Me.cmdFecha.UseVisualStyleBackColor = False
        '
        'col_1
        '
        Me.col_1.HeaderText = ""
        Me.col_1.Name = "col_1"
        Me.col_1.ReadOnly = True
        Me.col_1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col_1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_1.Visible = False
        Me.col_1.Width = 80
        '
        'col_2
        '
        Me.col_2.HeaderText = "Material"
        Me.col_2.Name = "col_2"
        Me.col_2.ReadOnly = True
        Me.col_2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_2.Width = 240
        '
        'col_3
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.col_3.DefaultCellStyle = DataGridViewCellStyle1
        Me.col_3.HeaderText = ""
        Me.col_3.Name = "col_3"
        Me.col_3.ReadOnly = True
        Me.col_3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_3.Visible = False
        Me.col_3.Width = 40
        '
        'col_4
        '
        Me.col_4.HeaderText = "Código"
        Me.col_4.Name = "col_4"
        Me.col_4.ReadOnly = True
        Me.col_4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_4.Width = 70
        '
        'col_5
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_5.DefaultCellStyle = DataGridViewCellStyle2
        Me.col_5.HeaderText = "Qtde"
        Me.col_5.Name = "col_5"
        Me.col_5.ReadOnly = True
        Me.col_5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_5.Width = 70
        '
        'col_6
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_6.DefaultCellStyle = DataGridViewCellStyle3
        Me.col_6.HeaderText = "Preço"
        Me.col_6.Name = "col_6"
        Me.col_6.ReadOnly = True
        Me.col_6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_6.Width = 80
        '
        'col_7
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_7.DefaultCellStyle = DataGridViewCellStyle4
        Me.col_7.HeaderText = "Validade"
        Me.col_7.Name = "col_7"
        Me.col_7.ReadOnly = True
        Me.col_7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_7.Width = 80
        '
        'col_8
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.col_8.DefaultCellStyle = DataGridViewCellStyle5
        Me.col_8.HeaderText = "%"
        Me.col_8.Name = "col_8"
        Me.col_8.ReadOnly = True
        Me.col_8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.col_8.Width = 45
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Visible = False
        '
        'frmGENListaPRD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(632, 258)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlScroll)
        Me.Controls.Add(Me.DBGrid1)
        Me.Controls.Add(Me.cmdFecha)
        Me.Controls.Add(Me.txtPesquisa)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGENListaPRD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.DBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlScroll.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPesquisa As System.Windows.Forms.TextBox
    Friend WithEvents cmdFecha As System.Windows.Forms.Button
    Friend WithEvents DBGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel
    Friend WithEvents cmdCursor_3 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_2 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_1 As System.Windows.Forms.Button
    Friend WithEvents cmdCursor_0 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents col_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
