<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGENHelp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGENHelp))
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.CmdFechar = New System.Windows.Forms.Button()
        Me.cmdAutoriza = New System.Windows.Forms.Button()
        Me.pnlComando = New System.Windows.Forms.Panel()
        Me.pnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.BackColor = System.Drawing.SystemColors.Control
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Text1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.Location = New System.Drawing.Point(0, 0)
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Text1.Size = New System.Drawing.Size(364, 119)
        Me.Text1.TabIndex = 0
        '
        'CmdFechar
        '
        Me.CmdFechar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdFechar.BackColor = System.Drawing.Color.Transparent
        Me.CmdFechar.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.CmdFechar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.CmdFechar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdFechar.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CmdFechar.Image = CType(resources.GetObject("CmdFechar.Image"), System.Drawing.Image)
        Me.CmdFechar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdFechar.Location = New System.Drawing.Point(309, 4)
        Me.CmdFechar.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.CmdFechar.Name = "CmdFechar"
        Me.CmdFechar.Size = New System.Drawing.Size(50, 42)
        Me.CmdFechar.TabIndex = 1
        Me.CmdFechar.Text = "&Sair"
        Me.CmdFechar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdFechar.UseVisualStyleBackColor = False
        '
        'cmdAutoriza
        '
        Me.cmdAutoriza.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAutoriza.BackColor = System.Drawing.Color.Transparent
        Me.cmdAutoriza.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.cmdAutoriza.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.cmdAutoriza.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAutoriza.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.cmdAutoriza.Image = CType(resources.GetObject("cmdAutoriza.Image"), System.Drawing.Image)
        Me.cmdAutoriza.Location = New System.Drawing.Point(259, 4)
        Me.cmdAutoriza.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdAutoriza.Name = "cmdAutoriza"
        Me.cmdAutoriza.Size = New System.Drawing.Size(50, 42)
        Me.cmdAutoriza.TabIndex = 2
        Me.cmdAutoriza.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAutoriza.UseVisualStyleBackColor = False
        Me.cmdAutoriza.Visible = False
        '
        'pnlComando
        '
        Me.pnlComando.Controls.Add(Me.cmdAutoriza)
        Me.pnlComando.Controls.Add(Me.CmdFechar)
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(0, 121)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(364, 51)
        Me.pnlComando.TabIndex = 3
        '
        'frmGENHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdFechar
        Me.ClientSize = New System.Drawing.Size(364, 172)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlComando)
        Me.Controls.Add(Me.Text1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmGENHelp"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ajuda"
        Me.pnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents CmdFechar As System.Windows.Forms.Button
    Friend WithEvents cmdAutoriza As System.Windows.Forms.Button
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
End Class
