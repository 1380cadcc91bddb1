<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTABEmpresa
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
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNomEmp = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRazSoc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDocCGC = New System.Windows.Forms.MaskedTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDocIES = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboCodCRT = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtEndNom = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtEndNum = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtEndCpl = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtEndBai = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtEndCid = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtEndUFE = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEndCEP = New System.Windows.Forms.MaskedTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtNumTelEmp = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtEMailNFe = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtCodSerie = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtCodUltNot = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtChaveProd = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.cmdOk)
        Me.Panel1.Controls.Add(Me.cmdCancela)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 348)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 50)
        Me.Panel1.TabIndex = 90
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(348, 5)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(50, 42)
        Me.cmdOk.TabIndex = 17
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = True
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
        Me.cmdCancela.TabIndex = 18
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(452, 13)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "Nome fantasia"
        '
        'txtNomEmp
        '
        Me.txtNomEmp.Location = New System.Drawing.Point(3, 22)
        Me.txtNomEmp.Name = "txtNomEmp"
        Me.txtNomEmp.Size = New System.Drawing.Size(452, 21)
        Me.txtNomEmp.TabIndex = 0
        Me.txtNomEmp.MaxLength = 255
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(452, 13)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "Razão social"
        '
        'txtRazSoc
        '
        Me.txtRazSoc.Location = New System.Drawing.Point(3, 64)
        Me.txtRazSoc.Name = "txtRazSoc"
        Me.txtRazSoc.Size = New System.Drawing.Size(452, 21)
        Me.txtRazSoc.TabIndex = 1
        Me.txtRazSoc.MaxLength = 255
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 13)
        Me.Label3.TabIndex = 102
        Me.Label3.Text = "CNPJ"
        '
        'txtDocCGC
        '
        Me.txtDocCGC.Location = New System.Drawing.Point(3, 106)
        Me.txtDocCGC.Name = "txtDocCGC"
        Me.txtDocCGC.Size = New System.Drawing.Size(150, 21)
        Me.txtDocCGC.TabIndex = 2
        Me.txtDocCGC.Mask = "00\.000\.000\/0000-00"
        Me.txtDocCGC.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(162, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 13)
        Me.Label4.TabIndex = 103
        Me.Label4.Text = "Inscrição estadual"
        '
        'txtDocIES
        '
        Me.txtDocIES.Location = New System.Drawing.Point(159, 106)
        Me.txtDocIES.Name = "txtDocIES"
        Me.txtDocIES.Size = New System.Drawing.Size(150, 21)
        Me.txtDocIES.TabIndex = 3
        Me.txtDocIES.MaxLength = 20
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(318, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(140, 13)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "Regime tributário"
        '
        'cboCodCRT
        '
        Me.cboCodCRT.Location = New System.Drawing.Point(315, 106)
        Me.cboCodCRT.Name = "cboCodCRT"
        Me.cboCodCRT.Size = New System.Drawing.Size(140, 21)
        Me.cboCodCRT.TabIndex = 4
        Me.cboCodCRT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 132)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(300, 13)
        Me.Label6.TabIndex = 105
        Me.Label6.Text = "Endereço"
        '
        'txtEndNom
        '
        Me.txtEndNom.Location = New System.Drawing.Point(3, 148)
        Me.txtEndNom.Name = "txtEndNom"
        Me.txtEndNom.Size = New System.Drawing.Size(300, 21)
        Me.txtEndNom.TabIndex = 5
        Me.txtEndNom.MaxLength = 60
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(312, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 106
        Me.Label7.Text = "Número"
        '
        'txtEndNum
        '
        Me.txtEndNum.Location = New System.Drawing.Point(309, 148)
        Me.txtEndNum.Name = "txtEndNum"
        Me.txtEndNum.Size = New System.Drawing.Size(60, 21)
        Me.txtEndNum.TabIndex = 6
        Me.txtEndNum.MaxLength = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(378, 132)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 107
        Me.Label8.Text = "Complemento"
        '
        'txtEndCpl
        '
        Me.txtEndCpl.Location = New System.Drawing.Point(375, 148)
        Me.txtEndCpl.Name = "txtEndCpl"
        Me.txtEndCpl.Size = New System.Drawing.Size(80, 21)
        Me.txtEndCpl.TabIndex = 7
        Me.txtEndCpl.MaxLength = 255
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 174)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(150, 13)
        Me.Label9.TabIndex = 108
        Me.Label9.Text = "Bairro"
        '
        'txtEndBai
        '
        Me.txtEndBai.Location = New System.Drawing.Point(3, 190)
        Me.txtEndBai.Name = "txtEndBai"
        Me.txtEndBai.Size = New System.Drawing.Size(150, 21)
        Me.txtEndBai.TabIndex = 8
        Me.txtEndBai.MaxLength = 60
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(162, 174)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(180, 13)
        Me.Label10.TabIndex = 109
        Me.Label10.Text = "Cidade"
        '
        'txtEndCid
        '
        Me.txtEndCid.Location = New System.Drawing.Point(159, 190)
        Me.txtEndCid.Name = "txtEndCid"
        Me.txtEndCid.Size = New System.Drawing.Size(180, 21)
        Me.txtEndCid.TabIndex = 9
        Me.txtEndCid.MaxLength = 60
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(348, 174)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 13)
        Me.Label11.TabIndex = 110
        Me.Label11.Text = "UF"
        '
        'txtEndUFE
        '
        Me.txtEndUFE.Location = New System.Drawing.Point(345, 190)
        Me.txtEndUFE.Name = "txtEndUFE"
        Me.txtEndUFE.Size = New System.Drawing.Size(30, 21)
        Me.txtEndUFE.TabIndex = 10
        Me.txtEndUFE.MaxLength = 2
        Me.txtEndUFE.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(384, 174)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 13)
        Me.Label12.TabIndex = 111
        Me.Label12.Text = "CEP"
        '
        'txtEndCEP
        '
        Me.txtEndCEP.Location = New System.Drawing.Point(381, 190)
        Me.txtEndCEP.Name = "txtEndCEP"
        Me.txtEndCEP.Size = New System.Drawing.Size(74, 21)
        Me.txtEndCEP.TabIndex = 11
        Me.txtEndCEP.Mask = "00000-000"
        Me.txtEndCEP.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 216)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(150, 13)
        Me.Label13.TabIndex = 112
        Me.Label13.Text = "Telefone"
        '
        'txtNumTelEmp
        '
        Me.txtNumTelEmp.Location = New System.Drawing.Point(3, 232)
        Me.txtNumTelEmp.Name = "txtNumTelEmp"
        Me.txtNumTelEmp.Size = New System.Drawing.Size(150, 21)
        Me.txtNumTelEmp.TabIndex = 12
        Me.txtNumTelEmp.MaxLength = 20
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(162, 216)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(296, 13)
        Me.Label14.TabIndex = 113
        Me.Label14.Text = "E-mail NFe"
        '
        'txtEMailNFe
        '
        Me.txtEMailNFe.Location = New System.Drawing.Point(159, 232)
        Me.txtEMailNFe.Name = "txtEMailNFe"
        Me.txtEMailNFe.Size = New System.Drawing.Size(296, 21)
        Me.txtEMailNFe.TabIndex = 13
        Me.txtEMailNFe.MaxLength = 128
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 258)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 13)
        Me.Label15.TabIndex = 114
        Me.Label15.Text = "Série NFe"
        '
        'txtCodSerie
        '
        Me.txtCodSerie.Location = New System.Drawing.Point(3, 274)
        Me.txtCodSerie.Name = "txtCodSerie"
        Me.txtCodSerie.Size = New System.Drawing.Size(75, 21)
        Me.txtCodSerie.TabIndex = 14
        Me.txtCodSerie.MaxLength = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(84, 258)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 13)
        Me.Label16.TabIndex = 115
        Me.Label16.Text = "Próxima NFe"
        '
        'txtCodUltNot
        '
        Me.txtCodUltNot.Location = New System.Drawing.Point(81, 274)
        Me.txtCodUltNot.Name = "txtCodUltNot"
        Me.txtCodUltNot.Size = New System.Drawing.Size(100, 21)
        Me.txtCodUltNot.TabIndex = 15
        Me.txtCodUltNot.MaxLength = 9
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 300)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(452, 13)
        Me.Label17.TabIndex = 116
        Me.Label17.Text = "Chave do produto (licença)"
        '
        'txtChaveProd
        '
        Me.txtChaveProd.Location = New System.Drawing.Point(3, 316)
        Me.txtChaveProd.Name = "txtChaveProd"
        Me.txtChaveProd.Size = New System.Drawing.Size(452, 21)
        Me.txtChaveProd.TabIndex = 16
        Me.txtChaveProd.MaxLength = 255
        '
        'frmTABEmpresa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 398)
        Me.Controls.Add(Me.txtChaveProd)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtCodUltNot)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtCodSerie)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtEMailNFe)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtNumTelEmp)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtEndCEP)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtEndUFE)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtEndCid)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtEndBai)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtEndCpl)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtEndNum)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtEndNom)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cboCodCRT)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtDocIES)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDocCGC)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRazSoc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNomEmp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTABEmpresa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cadastro da Empresa"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNomEmp As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRazSoc As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDocCGC As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDocIES As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboCodCRT As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtEndNom As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtEndNum As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtEndCpl As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtEndBai As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtEndCid As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtEndUFE As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtEndCEP As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtNumTelEmp As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtEMailNFe As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtCodSerie As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtCodUltNot As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtChaveProd As System.Windows.Forms.TextBox
End Class
