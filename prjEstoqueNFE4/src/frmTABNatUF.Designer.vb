<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTABNatUF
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTABNatUF))
        Me.pnlTitItens_0 = New System.Windows.Forms.Panel()
        Me.cmdInsField_0 = New System.Windows.Forms.Button()
        Me.lblDadAdic = New System.Windows.Forms.Label()
        Me.txtObsNota = New System.Windows.Forms.TextBox()
        Me.pnlTitItens_1 = New System.Windows.Forms.Panel()
        Me.cmdInsField_1 = New System.Windows.Forms.Button()
        Me.lblCorpNF = New System.Windows.Forms.Label()
        Me.txtObsCorp = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.txtRedMVA = New System.Windows.Forms.NumericUpDown()
        Me.lblRedICMSST = New System.Windows.Forms.Label()
        Me.pnlTitItens_0.SuspendLayout()
        Me.pnlTitItens_1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.txtRedMVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTitItens_0
        '
        Me.pnlTitItens_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_0.Controls.Add(Me.cmdInsField_0)
        Me.pnlTitItens_0.Controls.Add(Me.lblDadAdic)
        Me.pnlTitItens_0.Location = New System.Drawing.Point(0, 1)
        Me.pnlTitItens_0.Name = "pnlTitItens_0"
        Me.pnlTitItens_0.Size = New System.Drawing.Size(317, 23)
        Me.pnlTitItens_0.TabIndex = 73
        '
        'cmdInsField_0
        '
        Me.cmdInsField_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInsField_0.Image = CType(resources.GetObject("cmdInsField_0.Image"), System.Drawing.Image)
        Me.cmdInsField_0.Location = New System.Drawing.Point(291, 0)
        Me.cmdInsField_0.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdInsField_0.Name = "cmdInsField_0"
        Me.cmdInsField_0.Size = New System.Drawing.Size(23, 23)
        Me.cmdInsField_0.TabIndex = 31
        Me.cmdInsField_0.TabStop = False
        Me.cmdInsField_0.Tag = "0"
        Me.cmdInsField_0.UseVisualStyleBackColor = True
        '
        'lblDadAdic
        '
        Me.lblDadAdic.AutoSize = True
        Me.lblDadAdic.BackColor = System.Drawing.Color.Transparent
        Me.lblDadAdic.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.lblDadAdic.ForeColor = System.Drawing.Color.Black
        Me.lblDadAdic.Location = New System.Drawing.Point(3, 2)
        Me.lblDadAdic.Name = "lblDadAdic"
        Me.lblDadAdic.Size = New System.Drawing.Size(144, 13)
        Me.lblDadAdic.TabIndex = 3
        Me.lblDadAdic.Text = "Dados Adicionais da NFe"
        '
        'txtObsNota
        '
        Me.txtObsNota.Location = New System.Drawing.Point(0, 24)
        Me.txtObsNota.Multiline = True
        Me.txtObsNota.Name = "txtObsNota"
        Me.txtObsNota.Size = New System.Drawing.Size(317, 85)
        Me.txtObsNota.TabIndex = 72
        '
        'pnlTitItens_1
        '
        Me.pnlTitItens_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.pnlTitItens_1.Controls.Add(Me.cmdInsField_1)
        Me.pnlTitItens_1.Controls.Add(Me.lblCorpNF)
        Me.pnlTitItens_1.Location = New System.Drawing.Point(0, 110)
        Me.pnlTitItens_1.Name = "pnlTitItens_1"
        Me.pnlTitItens_1.Size = New System.Drawing.Size(317, 23)
        Me.pnlTitItens_1.TabIndex = 75
        '
        'cmdInsField_1
        '
        Me.cmdInsField_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdInsField_1.Image = CType(resources.GetObject("cmdInsField_1.Image"), System.Drawing.Image)
        Me.cmdInsField_1.Location = New System.Drawing.Point(291, 0)
        Me.cmdInsField_1.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.cmdInsField_1.Name = "cmdInsField_1"
        Me.cmdInsField_1.Size = New System.Drawing.Size(23, 23)
        Me.cmdInsField_1.TabIndex = 30
        Me.cmdInsField_1.TabStop = False
        Me.cmdInsField_1.Tag = "1"
        Me.cmdInsField_1.UseVisualStyleBackColor = True
        '
        'lblCorpNF
        '
        Me.lblCorpNF.AutoSize = True
        Me.lblCorpNF.BackColor = System.Drawing.Color.Transparent
        Me.lblCorpNF.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.lblCorpNF.ForeColor = System.Drawing.Color.Black
        Me.lblCorpNF.Location = New System.Drawing.Point(3, 2)
        Me.lblCorpNF.Name = "lblCorpNF"
        Me.lblCorpNF.Size = New System.Drawing.Size(121, 13)
        Me.lblCorpNF.TabIndex = 3
        Me.lblCorpNF.Text = "Obs no corpo da NFe"
        '
        'txtObsCorp
        '
        Me.txtObsCorp.Location = New System.Drawing.Point(0, 133)
        Me.txtObsCorp.Multiline = True
        Me.txtObsCorp.Name = "txtObsCorp"
        Me.txtObsCorp.Size = New System.Drawing.Size(317, 85)
        Me.txtObsCorp.TabIndex = 74
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.cmdOk)
        Me.Panel1.Controls.Add(Me.cmdCancela)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 239)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(316, 50)
        Me.Panel1.TabIndex = 76
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(207, 5)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(50, 42)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancela
        '
        Me.cmdCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(257, 5)
        Me.cmdCancela.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(50, 42)
        Me.cmdCancela.TabIndex = 1
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'txtRedMVA
        '
        Me.txtRedMVA.DecimalPlaces = 4
        Me.txtRedMVA.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtRedMVA.InterceptArrowKeys = False
        Me.txtRedMVA.Location = New System.Drawing.Point(246, 221)
        Me.txtRedMVA.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRedMVA.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtRedMVA.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.txtRedMVA.Name = "txtRedMVA"
        Me.txtRedMVA.Size = New System.Drawing.Size(69, 21)
        Me.txtRedMVA.TabIndex = 78
        Me.txtRedMVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRedMVA.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        '
        'lblRedICMSST
        '
        Me.lblRedICMSST.Location = New System.Drawing.Point(57, 221)
        Me.lblRedICMSST.Name = "lblRedICMSST"
        Me.lblRedICMSST.Size = New System.Drawing.Size(185, 21)
        Me.lblRedICMSST.TabIndex = 77
        Me.lblRedICMSST.Text = "Redução de MVA"
        Me.lblRedICMSST.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmTABNatUF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(316, 289)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtRedMVA)
        Me.Controls.Add(Me.lblRedICMSST)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTitItens_1)
        Me.Controls.Add(Me.txtObsCorp)
        Me.Controls.Add(Me.pnlTitItens_0)
        Me.Controls.Add(Me.txtObsNota)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmTABNatUF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Observação"
        Me.pnlTitItens_0.ResumeLayout(False)
        Me.pnlTitItens_0.PerformLayout()
        Me.pnlTitItens_1.ResumeLayout(False)
        Me.pnlTitItens_1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.txtRedMVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlTitItens_0 As System.Windows.Forms.Panel
    Friend WithEvents cmdInsField_0 As System.Windows.Forms.Button
    Friend WithEvents lblDadAdic As System.Windows.Forms.Label
    Friend WithEvents txtObsNota As System.Windows.Forms.TextBox
    Friend WithEvents pnlTitItens_1 As System.Windows.Forms.Panel
    Friend WithEvents cmdInsField_1 As System.Windows.Forms.Button
    Friend WithEvents lblCorpNF As System.Windows.Forms.Label
    Friend WithEvents txtObsCorp As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents txtRedMVA As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRedICMSST As System.Windows.Forms.Label
End Class
