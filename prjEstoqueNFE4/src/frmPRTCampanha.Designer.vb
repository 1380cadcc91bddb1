<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPRTCampanha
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPRTCampanha))
        Me.cmdComando = New System.Windows.Forms.Panel()
        Me.cmdEnvio = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstCampanha = New System.Windows.Forms.ListBox()
        Me.cmdComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdComando
        '
        Me.cmdComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.cmdComando.Controls.Add(Me.cmdEnvio)
        Me.cmdComando.Controls.Add(Me.cmdOk)
        Me.cmdComando.Controls.Add(Me.cmdCancela)
        Me.cmdComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdComando.Location = New System.Drawing.Point(0, 215)
        Me.cmdComando.Name = "cmdComando"
        Me.cmdComando.Size = New System.Drawing.Size(545, 50)
        Me.cmdComando.TabIndex = 1
        '
        'cmdEnvio
        '
        Me.cmdEnvio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdEnvio.Image = CType(resources.GetObject("cmdEnvio.Image"), System.Drawing.Image)
        Me.cmdEnvio.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEnvio.Location = New System.Drawing.Point(9, 5)
        Me.cmdEnvio.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdEnvio.Name = "cmdEnvio"
        Me.cmdEnvio.Size = New System.Drawing.Size(50, 42)
        Me.cmdEnvio.TabIndex = 16
        Me.cmdEnvio.Text = "Detalhe"
        Me.cmdEnvio.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdEnvio.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(436, 5)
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
        Me.cmdCancela.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(486, 5)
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
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Selecione a Campanha"
        '
        'lstCampanha
        '
        Me.lstCampanha.FormattingEnabled = True
        Me.lstCampanha.Location = New System.Drawing.Point(5, 34)
        Me.lstCampanha.Name = "lstCampanha"
        Me.lstCampanha.Size = New System.Drawing.Size(531, 173)
        Me.lstCampanha.TabIndex = 3
        '
        'frmPRTCampanha
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(545, 265)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstCampanha)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdComando)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmPRTCampanha"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Controle de Mailling"
        Me.cmdComando.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdComando As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents cmdEnvio As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstCampanha As System.Windows.Forms.ListBox
End Class
