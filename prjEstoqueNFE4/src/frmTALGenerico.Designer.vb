<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTALGenerico
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTALGenerico))
        Me.pnlPrincipal = New System.Windows.Forms.Panel
        Me.Grid1 = New System.Windows.Forms.DataGridView
        Me.pnlComando = New System.Windows.Forms.Panel
        Me.cmdApaga = New System.Windows.Forms.Button
        Me.cmdEdita = New System.Windows.Forms.Button
        Me.cmdAdic = New System.Windows.Forms.Button
        Me.cmdFim = New System.Windows.Forms.Button
        Me.pnlPrincipal.SuspendLayout()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlPrincipal.Controls.Add(Me.Grid1)
        Me.pnlPrincipal.Controls.Add(Me.pnlComando)
        Me.pnlPrincipal.Location = New System.Drawing.Point(34, 43)
        Me.pnlPrincipal.Name = "pnlPrincipal"
        Me.pnlPrincipal.Size = New System.Drawing.Size(363, 326)
        Me.pnlPrincipal.TabIndex = 0
        '
        'Grid1
        '
        Me.Grid1.AllowUserToAddRows = False
        Me.Grid1.AllowUserToDeleteRows = False
        Me.Grid1.AllowUserToResizeColumns = False
        Me.Grid1.AllowUserToResizeRows = False
        Me.Grid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Grid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Grid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(242, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(184, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Grid1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Grid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Grid1.Location = New System.Drawing.Point(3, 3)
        Me.Grid1.MultiSelect = False
        Me.Grid1.Name = "Grid1"
        Me.Grid1.ReadOnly = True
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grid1.Size = New System.Drawing.Size(357, 269)
        Me.Grid1.TabIndex = 1
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.pnlComando.Controls.Add(Me.cmdApaga)
        Me.pnlComando.Controls.Add(Me.cmdEdita)
        Me.pnlComando.Controls.Add(Me.cmdAdic)
        Me.pnlComando.Controls.Add(Me.cmdFim)
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(0, 275)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(363, 51)
        Me.pnlComando.TabIndex = 0
        '
        'cmdApaga
        '
        Me.cmdApaga.BackColor = System.Drawing.Color.Transparent
        Me.cmdApaga.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApaga.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApaga.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApaga.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApaga.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdApaga.Location = New System.Drawing.Point(115, 4)
        Me.cmdApaga.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdApaga.Name = "cmdApaga"
        Me.cmdApaga.Size = New System.Drawing.Size(50, 42)
        Me.cmdApaga.TabIndex = 5
        Me.cmdApaga.Text = "Excluir"
        Me.cmdApaga.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdApaga.UseVisualStyleBackColor = False
        '
        'cmdEdita
        '
        Me.cmdEdita.BackColor = System.Drawing.Color.Transparent
        Me.cmdEdita.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdEdita.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdEdita.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEdita.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdita.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEdita.Location = New System.Drawing.Point(65, 4)
        Me.cmdEdita.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdEdita.Name = "cmdEdita"
        Me.cmdEdita.Size = New System.Drawing.Size(50, 42)
        Me.cmdEdita.TabIndex = 4
        Me.cmdEdita.Text = "Altera"
        Me.cmdEdita.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEdita.UseVisualStyleBackColor = False
        '
        'cmdAdic
        '
        Me.cmdAdic.BackColor = System.Drawing.Color.Transparent
        Me.cmdAdic.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdAdic.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdAdic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAdic.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdic.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAdic.Location = New System.Drawing.Point(5, 4)
        Me.cmdAdic.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAdic.Name = "cmdAdic"
        Me.cmdAdic.Size = New System.Drawing.Size(60, 42)
        Me.cmdAdic.TabIndex = 3
        Me.cmdAdic.Text = "Adiciona"
        Me.cmdAdic.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAdic.UseVisualStyleBackColor = False
        '
        'cmdFim
        '
        Me.cmdFim.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFim.BackColor = System.Drawing.Color.Transparent
        Me.cmdFim.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFim.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdFim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdFim.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFim.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdFim.Location = New System.Drawing.Point(308, 4)
        Me.cmdFim.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdFim.Name = "cmdFim"
        Me.cmdFim.Size = New System.Drawing.Size(50, 42)
        Me.cmdFim.TabIndex = 1
        Me.cmdFim.Text = "&Sair"
        Me.cmdFim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdFim.UseVisualStyleBackColor = False
        '
        'frmTALGenerico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(442, 424)
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTALGenerico"
        Me.Text = "frmTALGenerico"
        Me.pnlPrincipal.ResumeLayout(False)
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPrincipal As System.Windows.Forms.Panel
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
    Friend WithEvents cmdFim As System.Windows.Forms.Button
    Friend WithEvents cmdAdic As System.Windows.Forms.Button
    Friend WithEvents cmdEdita As System.Windows.Forms.Button
    Friend WithEvents cmdApaga As System.Windows.Forms.Button
    Friend WithEvents Grid1 As System.Windows.Forms.DataGridView
End Class
