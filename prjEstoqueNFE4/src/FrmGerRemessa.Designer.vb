<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGerRemessa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGerRemessa))
        Me.txtDtaFinal = New System.Windows.Forms.DateTimePicker
        Me.txtDtaInicial = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PnlComando = New System.Windows.Forms.Panel
        Me.cmdSalvar = New System.Windows.Forms.Button
        Me.BotCancela = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cboConta = New System.Windows.Forms.ComboBox
        Me.lblLoja = New System.Windows.Forms.Label
        Me.PnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDtaFinal
        '
        Me.txtDtaFinal.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDtaFinal.Location = New System.Drawing.Point(91, 50)
        Me.txtDtaFinal.Name = "txtDtaFinal"
        Me.txtDtaFinal.Size = New System.Drawing.Size(97, 20)
        Me.txtDtaFinal.TabIndex = 11
        '
        'txtDtaInicial
        '
        Me.txtDtaInicial.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDtaInicial.Location = New System.Drawing.Point(91, 29)
        Me.txtDtaInicial.Name = "txtDtaInicial"
        Me.txtDtaInicial.Size = New System.Drawing.Size(97, 20)
        Me.txtDtaInicial.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 51)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Data Final"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 31)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Data Inicial"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PnlComando
        '
        Me.PnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PnlComando.Controls.Add(Me.cmdSalvar)
        Me.PnlComando.Controls.Add(Me.BotCancela)
        Me.PnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlComando.Location = New System.Drawing.Point(0, 146)
        Me.PnlComando.Name = "PnlComando"
        Me.PnlComando.Size = New System.Drawing.Size(387, 50)
        Me.PnlComando.TabIndex = 7
        '
        'cmdSalvar
        '
        Me.cmdSalvar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSalvar.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.cmdSalvar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.cmdSalvar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSalvar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSalvar.Image = CType(resources.GetObject("cmdSalvar.Image"), System.Drawing.Image)
        Me.cmdSalvar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSalvar.Location = New System.Drawing.Point(282, 5)
        Me.cmdSalvar.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdSalvar.Name = "cmdSalvar"
        Me.cmdSalvar.Size = New System.Drawing.Size(50, 42)
        Me.cmdSalvar.TabIndex = 19
        Me.cmdSalvar.Text = "Gerar"
        Me.cmdSalvar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSalvar.UseVisualStyleBackColor = True
        '
        'BotCancela
        '
        Me.BotCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotCancela.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotCancela.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BotCancela.Image = CType(resources.GetObject("BotCancela.Image"), System.Drawing.Image)
        Me.BotCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotCancela.Location = New System.Drawing.Point(332, 5)
        Me.BotCancela.Margin = New System.Windows.Forms.Padding(0)
        Me.BotCancela.Name = "BotCancela"
        Me.BotCancela.Size = New System.Drawing.Size(50, 42)
        Me.BotCancela.TabIndex = 18
        Me.BotCancela.Text = "Sair"
        Me.BotCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotCancela.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(282, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Coloque o período em que foi emitidas as NFe's "
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(-3, 103)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(390, 32)
        Me.lblStatus.TabIndex = 13
        '
        'cboConta
        '
        Me.cboConta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboConta.FormattingEnabled = True
        Me.cboConta.Location = New System.Drawing.Point(91, 72)
        Me.cboConta.Name = "cboConta"
        Me.cboConta.Size = New System.Drawing.Size(288, 21)
        Me.cboConta.TabIndex = 153
        Me.cboConta.Visible = False
        '
        'lblLoja
        '
        Me.lblLoja.Location = New System.Drawing.Point(9, 71)
        Me.lblLoja.Margin = New System.Windows.Forms.Padding(0)
        Me.lblLoja.Name = "lblLoja"
        Me.lblLoja.Size = New System.Drawing.Size(79, 20)
        Me.lblLoja.TabIndex = 154
        Me.lblLoja.Text = "Loja"
        Me.lblLoja.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblLoja.Visible = False
        '
        'frmGerRemessa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(387, 196)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblLoja)
        Me.Controls.Add(Me.cboConta)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDtaFinal)
        Me.Controls.Add(Me.txtDtaInicial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PnlComando)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGerRemessa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Gerar arquivo para o contador"
        Me.PnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDtaFinal As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDtaInicial As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PnlComando As System.Windows.Forms.Panel
    Friend WithEvents BotCancela As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdSalvar As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboConta As System.Windows.Forms.ComboBox
    Friend WithEvents lblLoja As System.Windows.Forms.Label
End Class
