<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGENPeriodo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGENPeriodo))
        Me.PnlComando = New System.Windows.Forms.Panel()
        Me.BotOK = New System.Windows.Forms.Button()
        Me.BotCancela = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDtaInicial = New System.Windows.Forms.DateTimePicker()
        Me.txtDtaFinal = New System.Windows.Forms.DateTimePicker()
        Me.PnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlComando
        '
        Me.PnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PnlComando.Controls.Add(Me.BotOK)
        Me.PnlComando.Controls.Add(Me.BotCancela)
        Me.PnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlComando.Location = New System.Drawing.Point(0, 70)
        Me.PnlComando.Name = "PnlComando"
        Me.PnlComando.Size = New System.Drawing.Size(193, 50)
        Me.PnlComando.TabIndex = 2
        '
        'BotOK
        '
        Me.BotOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotOK.BackColor = System.Drawing.Color.Transparent
        Me.BotOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotOK.Image = CType(resources.GetObject("BotOK.Image"), System.Drawing.Image)
        Me.BotOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotOK.Location = New System.Drawing.Point(88, 5)
        Me.BotOK.Margin = New System.Windows.Forms.Padding(0)
        Me.BotOK.Name = "BotOK"
        Me.BotOK.Size = New System.Drawing.Size(50, 42)
        Me.BotOK.TabIndex = 17
        Me.BotOK.Text = "OK"
        Me.BotOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotOK.UseVisualStyleBackColor = False
        '
        'BotCancela
        '
        Me.BotCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotCancela.BackColor = System.Drawing.Color.Transparent
        Me.BotCancela.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotCancela.Image = CType(resources.GetObject("BotCancela.Image"), System.Drawing.Image)
        Me.BotCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotCancela.Location = New System.Drawing.Point(138, 5)
        Me.BotCancela.Margin = New System.Windows.Forms.Padding(0)
        Me.BotCancela.Name = "BotCancela"
        Me.BotCancela.Size = New System.Drawing.Size(50, 42)
        Me.BotCancela.TabIndex = 18
        Me.BotCancela.Text = "&Cancela"
        Me.BotCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotCancela.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Inicial"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 29)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Final"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDtaInicial
        '
        Me.txtDtaInicial.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDtaInicial.Location = New System.Drawing.Point(84, 8)
        Me.txtDtaInicial.Name = "txtDtaInicial"
        Me.txtDtaInicial.Size = New System.Drawing.Size(97, 21)
        Me.txtDtaInicial.TabIndex = 5
        '
        'txtDtaFinal
        '
        Me.txtDtaFinal.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.txtDtaFinal.Location = New System.Drawing.Point(84, 29)
        Me.txtDtaFinal.Name = "txtDtaFinal"
        Me.txtDtaFinal.Size = New System.Drawing.Size(97, 21)
        Me.txtDtaFinal.TabIndex = 6
        '
        'frmGENPeriodo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(193, 120)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtDtaFinal)
        Me.Controls.Add(Me.txtDtaInicial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PnlComando)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGENPeriodo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Período"
        Me.PnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlComando As System.Windows.Forms.Panel
    Friend WithEvents BotOK As System.Windows.Forms.Button
    Friend WithEvents BotCancela As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDtaInicial As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDtaFinal As System.Windows.Forms.DateTimePicker
End Class
