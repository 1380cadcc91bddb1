<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMATCadProduto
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlDados = New System.Windows.Forms.Panel()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdSalvaSai = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodPrd = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCodInt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDescricao = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUN = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboClasFis = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSitTrib = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPreco_Vend = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtPesoUnit = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtCodEAN = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.pnlDados.SuspendLayout()
        CType(Me.txtPreco_Vend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPesoUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.cmdOk)
        Me.Panel1.Controls.Add(Me.cmdSalvaSai)
        Me.Panel1.Controls.Add(Me.cmdCancela)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 180)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 50)
        Me.Panel1.TabIndex = 90
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(298, 5)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(50, 42)
        Me.cmdOk.TabIndex = 9
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdSalvaSai
        '
        Me.cmdSalvaSai.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSalvaSai.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdSalvaSai.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSalvaSai.Location = New System.Drawing.Point(348, 5)
        Me.cmdSalvaSai.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdSalvaSai.Name = "cmdSalvaSai"
        Me.cmdSalvaSai.Size = New System.Drawing.Size(50, 42)
        Me.cmdSalvaSai.TabIndex = 10
        Me.cmdSalvaSai.Text = "Sal&var e sair"
        Me.cmdSalvaSai.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSalvaSai.UseVisualStyleBackColor = True
        '
        'cmdCancela
        '
        Me.cmdCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(398, 5)
        Me.cmdCancela.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(50, 42)
        Me.cmdCancela.TabIndex = 11
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'pnlDados
        '
        Me.pnlDados.Controls.Add(Me.Label1)
        Me.pnlDados.Controls.Add(Me.txtCodPrd)
        Me.pnlDados.Controls.Add(Me.Label2)
        Me.pnlDados.Controls.Add(Me.txtCodInt)
        Me.pnlDados.Controls.Add(Me.Label3)
        Me.pnlDados.Controls.Add(Me.txtDescricao)
        Me.pnlDados.Controls.Add(Me.Label4)
        Me.pnlDados.Controls.Add(Me.txtUN)
        Me.pnlDados.Controls.Add(Me.Label5)
        Me.pnlDados.Controls.Add(Me.cboClasFis)
        Me.pnlDados.Controls.Add(Me.Label6)
        Me.pnlDados.Controls.Add(Me.txtSitTrib)
        Me.pnlDados.Controls.Add(Me.Label7)
        Me.pnlDados.Controls.Add(Me.txtPreco_Vend)
        Me.pnlDados.Controls.Add(Me.Label8)
        Me.pnlDados.Controls.Add(Me.txtPesoUnit)
        Me.pnlDados.Controls.Add(Me.Label9)
        Me.pnlDados.Controls.Add(Me.txtCodEAN)
        Me.pnlDados.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDados.Location = New System.Drawing.Point(0, 0)
        Me.pnlDados.Name = "pnlDados"
        Me.pnlDados.Size = New System.Drawing.Size(458, 180)
        Me.pnlDados.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "Código"
        '
        'txtCodPrd
        '
        Me.txtCodPrd.Location = New System.Drawing.Point(3, 22)
        Me.txtCodPrd.Name = "txtCodPrd"
        Me.txtCodPrd.Size = New System.Drawing.Size(100, 21)
        Me.txtCodPrd.TabIndex = 0
        Me.txtCodPrd.MaxLength = 20
        Me.txtCodPrd.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(112, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 13)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "Código interno"
        '
        'txtCodInt
        '
        Me.txtCodInt.Location = New System.Drawing.Point(109, 22)
        Me.txtCodInt.Name = "txtCodInt"
        Me.txtCodInt.Size = New System.Drawing.Size(150, 21)
        Me.txtCodInt.TabIndex = 1
        Me.txtCodInt.MaxLength = 30
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(452, 13)
        Me.Label3.TabIndex = 102
        Me.Label3.Text = "Descrição"
        '
        'txtDescricao
        '
        Me.txtDescricao.Location = New System.Drawing.Point(3, 64)
        Me.txtDescricao.Name = "txtDescricao"
        Me.txtDescricao.Size = New System.Drawing.Size(452, 21)
        Me.txtDescricao.TabIndex = 2
        Me.txtDescricao.MaxLength = 120
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 103
        Me.Label4.Text = "Unidade"
        '
        'txtUN
        '
        Me.txtUN.Location = New System.Drawing.Point(3, 106)
        Me.txtUN.Name = "txtUN"
        Me.txtUN.Size = New System.Drawing.Size(60, 21)
        Me.txtUN.TabIndex = 3
        Me.txtUN.MaxLength = 6
        Me.txtUN.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(72, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(300, 13)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "Classificação fiscal"
        '
        'cboClasFis
        '
        Me.cboClasFis.Location = New System.Drawing.Point(69, 106)
        Me.cboClasFis.Name = "cboClasFis"
        Me.cboClasFis.Size = New System.Drawing.Size(300, 21)
        Me.cboClasFis.TabIndex = 4
        Me.cboClasFis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(378, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 13)
        Me.Label6.TabIndex = 105
        Me.Label6.Text = "Sit. Trib."
        '
        'txtSitTrib
        '
        Me.txtSitTrib.Location = New System.Drawing.Point(375, 106)
        Me.txtSitTrib.Name = "txtSitTrib"
        Me.txtSitTrib.Size = New System.Drawing.Size(80, 21)
        Me.txtSitTrib.TabIndex = 5
        Me.txtSitTrib.MaxLength = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 13)
        Me.Label7.TabIndex = 106
        Me.Label7.Text = "Preço de venda"
        '
        'txtPreco_Vend
        '
        Me.txtPreco_Vend.Location = New System.Drawing.Point(3, 148)
        Me.txtPreco_Vend.Name = "txtPreco_Vend"
        Me.txtPreco_Vend.Size = New System.Drawing.Size(120, 21)
        Me.txtPreco_Vend.TabIndex = 6
        Me.txtPreco_Vend.DecimalPlaces = 2
        Me.txtPreco_Vend.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtPreco_Vend.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(132, 132)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 107
        Me.Label8.Text = "Peso unitário"
        '
        'txtPesoUnit
        '
        Me.txtPesoUnit.Location = New System.Drawing.Point(129, 148)
        Me.txtPesoUnit.Name = "txtPesoUnit"
        Me.txtPesoUnit.Size = New System.Drawing.Size(100, 21)
        Me.txtPesoUnit.TabIndex = 7
        Me.txtPesoUnit.DecimalPlaces = 3
        Me.txtPesoUnit.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtPesoUnit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(238, 132)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(220, 13)
        Me.Label9.TabIndex = 108
        Me.Label9.Text = "Código de barras (EAN)"
        '
        'txtCodEAN
        '
        Me.txtCodEAN.Location = New System.Drawing.Point(235, 148)
        Me.txtCodEAN.Name = "txtCodEAN"
        Me.txtCodEAN.Size = New System.Drawing.Size(220, 21)
        Me.txtCodEAN.TabIndex = 8
        Me.txtCodEAN.MaxLength = 20
        '
        'frmMATCadProduto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 230)
        Me.Controls.Add(Me.pnlDados)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMATCadProduto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cadastro de Produtos"
        Me.Panel1.ResumeLayout(False)
        Me.pnlDados.ResumeLayout(False)
        Me.pnlDados.PerformLayout()
        CType(Me.txtPreco_Vend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPesoUnit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlDados As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdSalvaSai As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodPrd As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCodInt As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDescricao As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUN As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboClasFis As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSitTrib As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPreco_Vend As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPesoUnit As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtCodEAN As System.Windows.Forms.TextBox
End Class
