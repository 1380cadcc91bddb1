<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoUpdateShowAlt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoUpdateShowAlt))
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.pnlComando = New System.Windows.Forms.Panel()
        Me.BotOK = New System.Windows.Forms.Button()
        Me.BotCancela = New System.Windows.Forms.Button()
        Me.pnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(412, 346)
        Me.WebBrowser1.TabIndex = 0
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlComando.Controls.Add(Me.BotCancela)
        Me.pnlComando.Controls.Add(Me.BotOK)
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(0, 354)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(411, 51)
        Me.pnlComando.TabIndex = 2
        '
        'BotOK
        '
        Me.BotOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotOK.Image = CType(resources.GetObject("BotOK.Image"), System.Drawing.Image)
        Me.BotOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotOK.Location = New System.Drawing.Point(306, 4)
        Me.BotOK.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.BotOK.Name = "BotOK"
        Me.BotOK.Size = New System.Drawing.Size(50, 42)
        Me.BotOK.TabIndex = 17
        Me.BotOK.Text = "Atualiza"
        Me.BotOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotOK.UseVisualStyleBackColor = True
        '
        'BotCancela
        '
        Me.BotCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotCancela.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotCancela.Image = CType(resources.GetObject("BotCancela.Image"), System.Drawing.Image)
        Me.BotCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotCancela.Location = New System.Drawing.Point(356, 4)
        Me.BotCancela.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.BotCancela.Name = "BotCancela"
        Me.BotCancela.Size = New System.Drawing.Size(50, 42)
        Me.BotCancela.TabIndex = 18
        Me.BotCancela.Text = "&Cancela"
        Me.BotCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotCancela.UseVisualStyleBackColor = True
        '
        'AutoUpdateShowAlt
        '
        Me.AcceptButton = Me.BotOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BotCancela
        Me.ClientSize = New System.Drawing.Size(411, 405)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlComando)
        Me.Controls.Add(Me.WebBrowser1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "AutoUpdateShowAlt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Relação de atualizações"
        Me.pnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
    Friend WithEvents BotOK As System.Windows.Forms.Button
    Friend WithEvents BotCancela As System.Windows.Forms.Button
End Class
