<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPRTFiltro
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
        Me.BotOK = New System.Windows.Forms.Button()
        Me.BotCancela = New System.Windows.Forms.Button()
        Me.fraFiltro = New System.Windows.Forms.Panel()
        Me.PnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlComando
        '
        Me.PnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PnlComando.Controls.Add(Me.BotOK)
        Me.PnlComando.Controls.Add(Me.BotCancela)
        Me.PnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlComando.Location = New System.Drawing.Point(0, 210)
        Me.PnlComando.Name = "PnlComando"
        Me.PnlComando.Size = New System.Drawing.Size(330, 50)
        Me.PnlComando.TabIndex = 1
        '
        'BotOK
        '
        Me.BotOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotOK.BackColor = System.Drawing.Color.Transparent
        Me.BotOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotOK.Location = New System.Drawing.Point(225, 5)
        Me.BotOK.Margin = New System.Windows.Forms.Padding(0)
        Me.BotOK.Name = "BotOK"
        Me.BotOK.Size = New System.Drawing.Size(50, 42)
        Me.BotOK.TabIndex = 1
        Me.BotOK.Text = "OK"
        Me.BotOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotOK.UseVisualStyleBackColor = False
        '
        'BotCancela
        '
        Me.BotCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotCancela.BackColor = System.Drawing.Color.Transparent
        Me.BotCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotCancela.Location = New System.Drawing.Point(275, 5)
        Me.BotCancela.Margin = New System.Windows.Forms.Padding(0)
        Me.BotCancela.Name = "BotCancela"
        Me.BotCancela.Size = New System.Drawing.Size(50, 42)
        Me.BotCancela.TabIndex = 2
        Me.BotCancela.Text = "&Cancela"
        Me.BotCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotCancela.UseVisualStyleBackColor = False
        '
        'fraFiltro
        '
        Me.fraFiltro.AutoScroll = True
        Me.fraFiltro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraFiltro.Location = New System.Drawing.Point(0, 0)
        Me.fraFiltro.Name = "fraFiltro"
        Me.fraFiltro.Size = New System.Drawing.Size(330, 210)
        Me.fraFiltro.TabIndex = 0
        '
        'frmPRTFiltro
        '
        Me.AcceptButton = Me.BotOK
        Me.CancelButton = Me.BotCancela
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 260)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraFiltro)
        Me.Controls.Add(Me.PnlComando)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmPRTFiltro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Filtro"
        Me.PnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlComando As System.Windows.Forms.Panel
    Friend WithEvents BotOK As System.Windows.Forms.Button
    Friend WithEvents BotCancela As System.Windows.Forms.Button
    Friend WithEvents fraFiltro As System.Windows.Forms.Panel
End Class
