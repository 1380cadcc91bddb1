<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGENStatus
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
        Me.PnlComando = New System.Windows.Forms.Panel()
        Me.BotCancela = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.PnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlComando
        '
        Me.PnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PnlComando.Controls.Add(Me.BotCancela)
        Me.PnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlComando.Location = New System.Drawing.Point(0, 60)
        Me.PnlComando.Name = "PnlComando"
        Me.PnlComando.Size = New System.Drawing.Size(300, 50)
        Me.PnlComando.TabIndex = 1
        '
        'BotCancela
        '
        Me.BotCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotCancela.BackColor = System.Drawing.Color.Transparent
        Me.BotCancela.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotCancela.Location = New System.Drawing.Point(245, 5)
        Me.BotCancela.Margin = New System.Windows.Forms.Padding(0)
        Me.BotCancela.Name = "BotCancela"
        Me.BotCancela.Size = New System.Drawing.Size(50, 42)
        Me.BotCancela.TabIndex = 0
        Me.BotCancela.Text = "&Cancela"
        Me.BotCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotCancela.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(9, 9)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(282, 42)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmGENStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BotCancela
        Me.ClientSize = New System.Drawing.Size(300, 110)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.PnlComando)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGENStatus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Status"
        Me.PnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlComando As System.Windows.Forms.Panel
    Friend WithEvents BotCancela As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
