<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTABClaFiscal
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
        Me.txtCodClas = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCodClasExt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtComp = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAliIPI = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtVlrMVA = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtCSTIPI = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtcEnqIPI = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCEST = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        CType(Me.txtAliIPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVlrMVA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.cmdOk)
        Me.Panel1.Controls.Add(Me.cmdCancela)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 138)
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
        Me.cmdOk.TabIndex = 8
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
        Me.cmdCancela.TabIndex = 9
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "Código"
        '
        'txtCodClas
        '
        Me.txtCodClas.Location = New System.Drawing.Point(3, 22)
        Me.txtCodClas.Name = "txtCodClas"
        Me.txtCodClas.Size = New System.Drawing.Size(75, 21)
        Me.txtCodClas.TabIndex = 0
        Me.txtCodClas.MaxLength = 2
        Me.txtCodClas.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(84, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 13)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "Classificação (NCM)"
        '
        'txtCodClasExt
        '
        Me.txtCodClasExt.Location = New System.Drawing.Point(81, 22)
        Me.txtCodClasExt.Name = "txtCodClasExt"
        Me.txtCodClasExt.Size = New System.Drawing.Size(150, 21)
        Me.txtCodClasExt.TabIndex = 1
        Me.txtCodClasExt.MaxLength = 20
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
        'txtComp
        '
        Me.txtComp.Location = New System.Drawing.Point(3, 64)
        Me.txtComp.Name = "txtComp"
        Me.txtComp.Size = New System.Drawing.Size(452, 21)
        Me.txtComp.TabIndex = 2
        Me.txtComp.MaxLength = 255
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 103
        Me.Label4.Text = "Alíquota IPI"
        '
        'txtAliIPI
        '
        Me.txtAliIPI.Location = New System.Drawing.Point(3, 106)
        Me.txtAliIPI.Name = "txtAliIPI"
        Me.txtAliIPI.Size = New System.Drawing.Size(100, 21)
        Me.txtAliIPI.TabIndex = 3
        Me.txtAliIPI.DecimalPlaces = 2
        Me.txtAliIPI.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtAliIPI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(112, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "MVA"
        '
        'txtVlrMVA
        '
        Me.txtVlrMVA.Location = New System.Drawing.Point(109, 106)
        Me.txtVlrMVA.Name = "txtVlrMVA"
        Me.txtVlrMVA.Size = New System.Drawing.Size(100, 21)
        Me.txtVlrMVA.TabIndex = 4
        Me.txtVlrMVA.DecimalPlaces = 2
        Me.txtVlrMVA.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.txtVlrMVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(218, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 105
        Me.Label6.Text = "CST IPI"
        '
        'txtCSTIPI
        '
        Me.txtCSTIPI.Location = New System.Drawing.Point(215, 106)
        Me.txtCSTIPI.Name = "txtCSTIPI"
        Me.txtCSTIPI.Size = New System.Drawing.Size(60, 21)
        Me.txtCSTIPI.TabIndex = 5
        Me.txtCSTIPI.MaxLength = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(284, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 106
        Me.Label7.Text = "Enquadr. IPI"
        '
        'txtcEnqIPI
        '
        Me.txtcEnqIPI.Location = New System.Drawing.Point(281, 106)
        Me.txtcEnqIPI.Name = "txtcEnqIPI"
        Me.txtcEnqIPI.Size = New System.Drawing.Size(80, 21)
        Me.txtcEnqIPI.TabIndex = 6
        Me.txtcEnqIPI.MaxLength = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(370, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 13)
        Me.Label8.TabIndex = 107
        Me.Label8.Text = "CEST"
        '
        'txtCEST
        '
        Me.txtCEST.Location = New System.Drawing.Point(367, 106)
        Me.txtCEST.Name = "txtCEST"
        Me.txtCEST.Size = New System.Drawing.Size(88, 21)
        Me.txtCEST.TabIndex = 7
        Me.txtCEST.MaxLength = 9
        '
        'frmTABClaFiscal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(458, 188)
        Me.Controls.Add(Me.txtCEST)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtcEnqIPI)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtCSTIPI)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtVlrMVA)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtAliIPI)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtComp)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCodClasExt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCodClas)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTABClaFiscal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Classificação Fiscal"
        Me.Panel1.ResumeLayout(False)
        CType(Me.txtAliIPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVlrMVA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodClas As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCodClasExt As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtComp As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAliIPI As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtVlrMVA As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCSTIPI As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtcEnqIPI As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCEST As System.Windows.Forms.TextBox
End Class
