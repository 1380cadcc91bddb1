<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTALUsuario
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlComando = New System.Windows.Forms.Panel()
        Me.cmdAdic = New System.Windows.Forms.Button()
        Me.cmdApaga = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdFim = New System.Windows.Forms.Button()
        Me.pnlUsuario = New System.Windows.Forms.Panel()
        Me.sprUsuario = New System.Windows.Forms.DataGridView()
        Me.pnlDados = New System.Windows.Forms.Panel()
        Me.sprAtividade = New System.Windows.Forms.DataGridView()
        Me.colSeqUsu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIdeUsu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNomeComp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSeqReg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHab = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colNomAtv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCodAtv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtIdeUsu = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNomeComp = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.pnlComando.SuspendLayout()
        Me.pnlUsuario.SuspendLayout()
        CType(Me.sprUsuario, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDados.SuspendLayout()
        CType(Me.sprAtividade, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewCellStyle1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(242, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(184, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.pnlComando.Controls.Add(Me.cmdAdic)
        Me.pnlComando.Controls.Add(Me.cmdApaga)
        Me.pnlComando.Controls.Add(Me.cmdOk)
        Me.pnlComando.Controls.Add(Me.cmdFim)
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(0, 449)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(800, 51)
        Me.pnlComando.TabIndex = 2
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
        'cmdApaga
        '
        Me.cmdApaga.BackColor = System.Drawing.Color.Transparent
        Me.cmdApaga.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApaga.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApaga.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApaga.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApaga.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdApaga.Location = New System.Drawing.Point(65, 4)
        Me.cmdApaga.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdApaga.Name = "cmdApaga"
        Me.cmdApaga.Size = New System.Drawing.Size(60, 42)
        Me.cmdApaga.TabIndex = 4
        Me.cmdApaga.Text = "Exclui"
        Me.cmdApaga.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdApaga.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.Color.Transparent
        Me.cmdOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(125, 4)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(60, 42)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = False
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
        Me.cmdFim.Location = New System.Drawing.Point(735, 4)
        Me.cmdFim.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdFim.Name = "cmdFim"
        Me.cmdFim.Size = New System.Drawing.Size(60, 42)
        Me.cmdFim.TabIndex = 6
        Me.cmdFim.Text = "&Sair"
        Me.cmdFim.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdFim.UseVisualStyleBackColor = False
        '
        'pnlUsuario
        '
        Me.pnlUsuario.Controls.Add(Me.sprUsuario)
        Me.pnlUsuario.Controls.Add(Me.pnlDados)
        Me.pnlUsuario.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlUsuario.Location = New System.Drawing.Point(0, 0)
        Me.pnlUsuario.Name = "pnlUsuario"
        Me.pnlUsuario.Size = New System.Drawing.Size(320, 449)
        Me.pnlUsuario.TabIndex = 0
        '
        'sprUsuario
        '
        Me.sprUsuario.AllowUserToAddRows = False
        Me.sprUsuario.AllowUserToDeleteRows = False
        Me.sprUsuario.AllowUserToResizeRows = False
        Me.sprUsuario.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.sprUsuario.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprUsuario.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprUsuario.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSeqUsu, Me.colIdeUsu, Me.colNomeComp})
        Me.sprUsuario.DefaultCellStyle = DataGridViewCellStyle1
        Me.sprUsuario.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprUsuario.GridColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.sprUsuario.MultiSelect = False
        Me.sprUsuario.Name = "sprUsuario"
        Me.sprUsuario.ReadOnly = True
        Me.sprUsuario.RowHeadersVisible = False
        Me.sprUsuario.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprUsuario.TabIndex = 0
        '
        'colSeqUsu
        '
        Me.colSeqUsu.HeaderText = "UserID"
        Me.colSeqUsu.Name = "colSeqUsu"
        Me.colSeqUsu.Width = 40
        Me.colSeqUsu.ReadOnly = True
        Me.colSeqUsu.Visible = False
        '
        'colIdeUsu
        '
        Me.colIdeUsu.HeaderText = "Usuário"
        Me.colIdeUsu.Name = "colIdeUsu"
        Me.colIdeUsu.Width = 100
        Me.colIdeUsu.ReadOnly = True
        '
        'colNomeComp
        '
        Me.colNomeComp.HeaderText = "Nome"
        Me.colNomeComp.Name = "colNomeComp"
        Me.colNomeComp.Width = 180
        Me.colNomeComp.ReadOnly = True
        Me.colNomeComp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'pnlDados
        '
        Me.pnlDados.Controls.Add(Me.Label1)
        Me.pnlDados.Controls.Add(Me.txtIdeUsu)
        Me.pnlDados.Controls.Add(Me.Label2)
        Me.pnlDados.Controls.Add(Me.txtNomeComp)
        Me.pnlDados.Controls.Add(Me.Label3)
        Me.pnlDados.Controls.Add(Me.txtSenha)
        Me.pnlDados.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDados.Location = New System.Drawing.Point(0, 329)
        Me.pnlDados.Name = "pnlDados"
        Me.pnlDados.Size = New System.Drawing.Size(320, 120)
        Me.pnlDados.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 21)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Usuário (login)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIdeUsu
        '
        Me.txtIdeUsu.Location = New System.Drawing.Point(110, 8)
        Me.txtIdeUsu.MaxLength = 128
        Me.txtIdeUsu.Name = "txtIdeUsu"
        Me.txtIdeUsu.Size = New System.Drawing.Size(200, 21)
        Me.txtIdeUsu.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 21)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Nome completo"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomeComp
        '
        Me.txtNomeComp.Location = New System.Drawing.Point(110, 35)
        Me.txtNomeComp.MaxLength = 128
        Me.txtNomeComp.Name = "txtNomeComp"
        Me.txtNomeComp.Size = New System.Drawing.Size(200, 21)
        Me.txtNomeComp.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 21)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Senha (nova)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSenha
        '
        Me.txtSenha.Location = New System.Drawing.Point(110, 62)
        Me.txtSenha.MaxLength = 128
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.Size = New System.Drawing.Size(200, 21)
        Me.txtSenha.TabIndex = 2
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'sprAtividade
        '
        Me.sprAtividade.AllowUserToAddRows = False
        Me.sprAtividade.AllowUserToDeleteRows = False
        Me.sprAtividade.AllowUserToResizeRows = False
        Me.sprAtividade.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.sprAtividade.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.sprAtividade.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.sprAtividade.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSeqReg, Me.colHab, Me.colNomAtv, Me.colCodAtv})
        Me.sprAtividade.DefaultCellStyle = DataGridViewCellStyle1
        Me.sprAtividade.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sprAtividade.GridColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.sprAtividade.MultiSelect = False
        Me.sprAtividade.Name = "sprAtividade"
        Me.sprAtividade.RowHeadersVisible = False
        Me.sprAtividade.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.sprAtividade.TabIndex = 1
        '
        'colSeqReg
        '
        Me.colSeqReg.HeaderText = "SeqReg"
        Me.colSeqReg.Name = "colSeqReg"
        Me.colSeqReg.Width = 40
        Me.colSeqReg.ReadOnly = True
        Me.colSeqReg.Visible = False
        '
        'colHab
        '
        Me.colHab.HeaderText = "Hab."
        Me.colHab.Name = "colHab"
        Me.colHab.Width = 40
        '
        'colNomAtv
        '
        Me.colNomAtv.HeaderText = "Atividade"
        Me.colNomAtv.Name = "colNomAtv"
        Me.colNomAtv.Width = 300
        Me.colNomAtv.ReadOnly = True
        Me.colNomAtv.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'colCodAtv
        '
        Me.colCodAtv.HeaderText = "Código"
        Me.colCodAtv.Name = "colCodAtv"
        Me.colCodAtv.Width = 100
        Me.colCodAtv.ReadOnly = True
        '
        'frmTALUsuario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.sprAtividade)
        Me.Controls.Add(Me.pnlUsuario)
        Me.Controls.Add(Me.pnlComando)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmTALUsuario"
        Me.Text = "Usuários"
        Me.pnlComando.ResumeLayout(False)
        Me.pnlUsuario.ResumeLayout(False)
        CType(Me.sprUsuario, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDados.ResumeLayout(False)
        Me.pnlDados.PerformLayout()
        CType(Me.sprAtividade, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
    Friend WithEvents cmdAdic As System.Windows.Forms.Button
    Friend WithEvents cmdApaga As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdFim As System.Windows.Forms.Button
    Friend WithEvents pnlUsuario As System.Windows.Forms.Panel
    Friend WithEvents sprUsuario As System.Windows.Forms.DataGridView
    Friend WithEvents pnlDados As System.Windows.Forms.Panel
    Friend WithEvents sprAtividade As System.Windows.Forms.DataGridView
    Friend WithEvents colSeqUsu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIdeUsu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNomeComp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeqReg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHab As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colNomAtv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCodAtv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtIdeUsu As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNomeComp As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSenha As System.Windows.Forms.TextBox
End Class
