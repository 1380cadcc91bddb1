<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMsgBox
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
        Me.FundoMsg = New System.Windows.Forms.Panel()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.LblMsgBox = New System.Windows.Forms.Label()
        Me.lblBarra = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.picIco = New System.Windows.Forms.PictureBox()
        Me.FundoMsg.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FundoMsg
        '
        Me.FundoMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.FundoMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.FundoMsg.Controls.Add(Me.picIco)
        Me.FundoMsg.Controls.Add(Me.BtnCancel)
        Me.FundoMsg.Controls.Add(Me.BtnOk)
        Me.FundoMsg.Controls.Add(Me.LblMsgBox)
        Me.FundoMsg.Location = New System.Drawing.Point(2, 19)
        Me.FundoMsg.Name = "FundoMsg"
        Me.FundoMsg.Size = New System.Drawing.Size(300, 170)
        Me.FundoMsg.TabIndex = 0
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.BackColor = System.Drawing.Color.Transparent
        Me.BtnOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnOk.FlatAppearance.BorderSize = 0
        Me.BtnOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnOk.Location = New System.Drawing.Point(90, 116)
        Me.BtnOk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.BtnOk.Size = New System.Drawing.Size(60, 47)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.UseVisualStyleBackColor = False
        '
        'LblMsgBox
        '
        Me.LblMsgBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LblMsgBox.BackColor = System.Drawing.Color.Transparent
        Me.LblMsgBox.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMsgBox.Location = New System.Drawing.Point(4, 4)
        Me.LblMsgBox.Name = "LblMsgBox"
        Me.LblMsgBox.Padding = New System.Windows.Forms.Padding(40, 3, 3, 3)
        Me.LblMsgBox.Size = New System.Drawing.Size(289, 112)
        Me.LblMsgBox.TabIndex = 0
        Me.LblMsgBox.Text = "Teste"
        Me.LblMsgBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBarra
        '
        Me.lblBarra.AutoSize = True
        Me.lblBarra.BackColor = System.Drawing.Color.Transparent
        Me.lblBarra.ForeColor = System.Drawing.Color.White
        Me.lblBarra.Location = New System.Drawing.Point(3, 3)
        Me.lblBarra.Name = "lblBarra"
        Me.lblBarra.Size = New System.Drawing.Size(32, 13)
        Me.lblBarra.TabIndex = 1
        Me.lblBarra.Text = "Barra"
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.Controls.Add(Me.FundoMsg)
        Me.pnlMain.Controls.Add(Me.lblBarra)
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(304, 191)
        Me.pnlMain.TabIndex = 2
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.BackColor = System.Drawing.Color.Transparent
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnCancel.FlatAppearance.BorderSize = 0
        Me.BtnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCancel.Location = New System.Drawing.Point(150, 116)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(60, 47)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'picIco
        '
        Me.picIco.BackColor = System.Drawing.Color.Transparent
        Me.picIco.Location = New System.Drawing.Point(4, 42)
        Me.picIco.Name = "picIco"
        Me.picIco.Size = New System.Drawing.Size(32, 32)
        Me.picIco.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIco.TabIndex = 2
        Me.picIco.TabStop = False
        '
        'FrmMsgBox
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(304, 191)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmMsgBox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmMsgBox"
        Me.TopMost = True
        Me.FundoMsg.ResumeLayout(False)
        Me.FundoMsg.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.picIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FundoMsg As System.Windows.Forms.Panel
    Friend WithEvents LblMsgBox As System.Windows.Forms.Label
    Friend WithEvents lblBarra As System.Windows.Forms.Label
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents picIco As System.Windows.Forms.PictureBox

End Class
