<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LansavanCombo30

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlLista = New System.Windows.Forms.Panel()
        Me.dbGrid1 = New System.Windows.Forms.DataGridView()
        Me.col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.col11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlScroll = New System.Windows.Forms.Panel()
        Me.txt_LansavanCombo_pesquisa = New System.Windows.Forms.TextBox()
        Me.cmdDet = New System.Windows.Forms.Button()
        Me.PnlcmdDet = New System.Windows.Forms.Panel()
        Me.cmdCursorDwn = New System.Windows.Forms.Button()
        Me.cmdCursorPgDwn = New System.Windows.Forms.Button()
        Me.cmdCursorUp = New System.Windows.Forms.Button()
        Me.cmdCursorPgUp = New System.Windows.Forms.Button()
        Me.pnlLista.SuspendLayout()
        CType(Me.dbGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlScroll.SuspendLayout()
        Me.PnlcmdDet.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLista
        '
        Me.pnlLista.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLista.Controls.Add(Me.dbGrid1)
        Me.pnlLista.Controls.Add(Me.pnlScroll)
        Me.pnlLista.Location = New System.Drawing.Point(97, 87)
        Me.pnlLista.Name = "pnlLista"
        Me.pnlLista.Size = New System.Drawing.Size(278, 114)
        Me.pnlLista.TabIndex = 12
        '
        'dbGrid1
        '
        Me.dbGrid1.AllowUserToAddRows = False
        Me.dbGrid1.AllowUserToDeleteRows = False
        Me.dbGrid1.AllowUserToResizeColumns = False
        Me.dbGrid1.AllowUserToResizeRows = False
        Me.dbGrid1.BackgroundColor = System.Drawing.Color.White
        Me.dbGrid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dbGrid1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dbGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dbGrid1.ColumnHeadersVisible = False
        Me.dbGrid1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col1, Me.col2, Me.col3, Me.col4, Me.col5, Me.col6, Me.col7, Me.col8, Me.col9, Me.col10, Me.col11})
        Me.dbGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dbGrid1.Location = New System.Drawing.Point(0, 0)
        Me.dbGrid1.MultiSelect = False
        Me.dbGrid1.Name = "dbGrid1"
        Me.dbGrid1.ReadOnly = True
        Me.dbGrid1.RowHeadersVisible = False
        Me.dbGrid1.RowHeadersWidth = 20
        Me.dbGrid1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dbGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.White
        Me.dbGrid1.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dbGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.dbGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.dbGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.dbGrid1.RowTemplate.Height = 16
        Me.dbGrid1.RowTemplate.ReadOnly = True
        Me.dbGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dbGrid1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dbGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dbGrid1.ShowCellToolTips = False
        Me.dbGrid1.Size = New System.Drawing.Size(262, 114)
        Me.dbGrid1.TabIndex = 7
        Me.dbGrid1.TabStop = False
        '
        'col1
        '
        Me.col1.HeaderText = "Column1"
        Me.col1.Name = "col1"
        Me.col1.ReadOnly = True
        Me.col1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col2
        '
        Me.col2.HeaderText = "Column2"
        Me.col2.Name = "col2"
        Me.col2.ReadOnly = True
        Me.col2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.col2.Width = 50
        '
        'col3
        '
        Me.col3.HeaderText = "Column3"
        Me.col3.Name = "col3"
        Me.col3.ReadOnly = True
        Me.col3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col4
        '
        Me.col4.HeaderText = "Column4"
        Me.col4.Name = "col4"
        Me.col4.ReadOnly = True
        Me.col4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col5
        '
        Me.col5.HeaderText = "Column5"
        Me.col5.Name = "col5"
        Me.col5.ReadOnly = True
        Me.col5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col6
        '
        Me.col6.HeaderText = "Column6"
        Me.col6.Name = "col6"
        Me.col6.ReadOnly = True
        Me.col6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col7
        '
        Me.col7.HeaderText = "Column7"
        Me.col7.Name = "col7"
        Me.col7.ReadOnly = True
        Me.col7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col8
        '
        Me.col8.HeaderText = "Column8"
        Me.col8.Name = "col8"
        Me.col8.ReadOnly = True
        Me.col8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col9
        '
        Me.col9.HeaderText = "Column9"
        Me.col9.Name = "col9"
        Me.col9.ReadOnly = True
        Me.col9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col10
        '
        Me.col10.HeaderText = "Column10"
        Me.col10.Name = "col10"
        Me.col10.ReadOnly = True
        Me.col10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'col11
        '
        Me.col11.HeaderText = "Column11"
        Me.col11.Name = "col11"
        Me.col11.ReadOnly = True
        Me.col11.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'pnlScroll
        '
        Me.pnlScroll.BackColor = System.Drawing.SystemColors.Control
        Me.pnlScroll.Controls.Add(Me.cmdCursorDwn)
        Me.pnlScroll.Controls.Add(Me.cmdCursorPgDwn)
        Me.pnlScroll.Controls.Add(Me.cmdCursorUp)
        Me.pnlScroll.Controls.Add(Me.cmdCursorPgUp)
        Me.pnlScroll.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlScroll.Location = New System.Drawing.Point(262, 0)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(16, 114)
        Me.pnlScroll.TabIndex = 6
        '
        'txt_LansavanCombo_pesquisa
        '
        Me.txt_LansavanCombo_pesquisa.AcceptsTab = True
        Me.txt_LansavanCombo_pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_LansavanCombo_pesquisa.Location = New System.Drawing.Point(0, 0)
        Me.txt_LansavanCombo_pesquisa.Margin = New System.Windows.Forms.Padding(0)
        Me.txt_LansavanCombo_pesquisa.Name = "txt_LansavanCombo_pesquisa"
        Me.txt_LansavanCombo_pesquisa.Size = New System.Drawing.Size(360, 20)
        Me.txt_LansavanCombo_pesquisa.TabIndex = 11
        '
        'cmdDet
        '
        Me.cmdDet.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDet.BackColor = System.Drawing.Color.Transparent
        Me.cmdDet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdDet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdDet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDet.Location = New System.Drawing.Point(0, 0)
        Me.cmdDet.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDet.Name = "cmdDet"
        Me.cmdDet.Size = New System.Drawing.Size(16, 18)
        Me.cmdDet.TabIndex = 13
        Me.cmdDet.TabStop = False
        Me.cmdDet.UseVisualStyleBackColor = False
        '
        'PnlcmdDet
        '
        Me.PnlcmdDet.Controls.Add(Me.cmdDet)
        Me.PnlcmdDet.Location = New System.Drawing.Point(341, 0)
        Me.PnlcmdDet.Name = "PnlcmdDet"
        Me.PnlcmdDet.Size = New System.Drawing.Size(16, 18)
        Me.PnlcmdDet.TabIndex = 14
        '
        'cmdCursorDwn
        '
        Me.cmdCursorDwn.BackColor = System.Drawing.Color.Transparent
        Me.cmdCursorDwn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursorDwn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorDwn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorDwn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursorDwn.Location = New System.Drawing.Point(0, 78)
        Me.cmdCursorDwn.Name = "cmdCursorDwn"
        Me.cmdCursorDwn.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursorDwn.TabIndex = 3
        Me.cmdCursorDwn.TabStop = False
        Me.cmdCursorDwn.Tag = "3"
        Me.cmdCursorDwn.UseVisualStyleBackColor = False
        '
        'cmdCursorPgDwn
        '
        Me.cmdCursorPgDwn.BackColor = System.Drawing.Color.Transparent
        Me.cmdCursorPgDwn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdCursorPgDwn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorPgDwn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorPgDwn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursorPgDwn.Location = New System.Drawing.Point(0, 96)
        Me.cmdCursorPgDwn.Name = "cmdCursorPgDwn"
        Me.cmdCursorPgDwn.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursorPgDwn.TabIndex = 2
        Me.cmdCursorPgDwn.TabStop = False
        Me.cmdCursorPgDwn.Tag = "2"
        Me.cmdCursorPgDwn.UseVisualStyleBackColor = False
        '
        'cmdCursorUp
        '
        Me.cmdCursorUp.BackColor = System.Drawing.Color.Transparent
        Me.cmdCursorUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursorUp.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursorUp.Location = New System.Drawing.Point(0, 18)
        Me.cmdCursorUp.Name = "cmdCursorUp"
        Me.cmdCursorUp.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursorUp.TabIndex = 1
        Me.cmdCursorUp.TabStop = False
        Me.cmdCursorUp.Tag = "1"
        Me.cmdCursorUp.UseVisualStyleBackColor = False
        '
        'cmdCursorPgUp
        '
        Me.cmdCursorPgUp.BackColor = System.Drawing.Color.Transparent
        Me.cmdCursorPgUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdCursorPgUp.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorPgUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(232, 232, 232)
        Me.cmdCursorPgUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCursorPgUp.Location = New System.Drawing.Point(0, 0)
        Me.cmdCursorPgUp.Name = "cmdCursorPgUp"
        Me.cmdCursorPgUp.Size = New System.Drawing.Size(16, 18)
        Me.cmdCursorPgUp.TabIndex = 0
        Me.cmdCursorPgUp.TabStop = False
        Me.cmdCursorPgUp.Tag = "0"
        Me.cmdCursorPgUp.UseVisualStyleBackColor = False
        '
        'LansavanCombo30
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PnlcmdDet)
        Me.Controls.Add(Me.pnlLista)
        Me.Controls.Add(Me.txt_LansavanCombo_pesquisa)
        Me.Name = "LansavanCombo30"
        Me.Size = New System.Drawing.Size(360, 20)
        Me.pnlLista.ResumeLayout(False)
        CType(Me.dbGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlScroll.ResumeLayout(False)
        Me.PnlcmdDet.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlLista As System.Windows.Forms.Panel
    Friend WithEvents dbGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents col1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel
    Friend WithEvents cmdCursorDwn As System.Windows.Forms.Button
    Friend WithEvents cmdCursorPgDwn As System.Windows.Forms.Button
    Friend WithEvents cmdCursorUp As System.Windows.Forms.Button
    Friend WithEvents cmdCursorPgUp As System.Windows.Forms.Button
    Friend WithEvents txt_LansavanCombo_pesquisa As System.Windows.Forms.TextBox
    Friend WithEvents cmdDet As System.Windows.Forms.Button
    Friend WithEvents PnlcmdDet As System.Windows.Forms.Panel

End Class
