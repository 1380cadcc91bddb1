<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMatCadNotaVdaInu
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAno = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtModelo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtNFIni = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNFFim = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMotivo = New System.Windows.Forms.TextBox()
        Me.PnlComando.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlComando
        '
        Me.PnlComando.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.PnlComando.Controls.Add(Me.BotOK)
        Me.PnlComando.Controls.Add(Me.BotCancela)
        Me.PnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlComando.Location = New System.Drawing.Point(0, 212)
        Me.PnlComando.Name = "PnlComando"
        Me.PnlComando.Size = New System.Drawing.Size(420, 50)
        Me.PnlComando.TabIndex = 56
        '
        'BotOK
        '
        Me.BotOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BotOK.BackColor = System.Drawing.Color.Transparent
        Me.BotOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BotOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BotOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BotOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotOK.Location = New System.Drawing.Point(315, 5)
        Me.BotOK.Margin = New System.Windows.Forms.Padding(0)
        Me.BotOK.Name = "BotOK"
        Me.BotOK.Size = New System.Drawing.Size(50, 42)
        Me.BotOK.TabIndex = 6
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
        Me.BotCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BotCancela.Location = New System.Drawing.Point(365, 5)
        Me.BotCancela.Margin = New System.Windows.Forms.Padding(0)
        Me.BotCancela.Name = "BotCancela"
        Me.BotCancela.Size = New System.Drawing.Size(50, 42)
        Me.BotCancela.TabIndex = 7
        Me.BotCancela.Text = "&Cancela"
        Me.BotCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BotCancela.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 20)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "Ano (AA)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAno
        '
        Me.txtAno.Location = New System.Drawing.Point(115, 9)
        Me.txtAno.Name = "txtAno"
        Me.txtAno.Size = New System.Drawing.Size(40, 21)
        Me.txtAno.TabIndex = 0
        Me.txtAno.MaxLength = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 33)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "Modelo"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtModelo
        '
        Me.txtModelo.Location = New System.Drawing.Point(115, 33)
        Me.txtModelo.Name = "txtModelo"
        Me.txtModelo.Size = New System.Drawing.Size(40, 21)
        Me.txtModelo.TabIndex = 1
        Me.txtModelo.MaxLength = 2
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 57)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.TabIndex = 102
        Me.Label3.Text = "Série"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSerie
        '
        Me.txtSerie.Location = New System.Drawing.Point(115, 57)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.Size = New System.Drawing.Size(40, 21)
        Me.txtSerie.TabIndex = 2
        Me.txtSerie.MaxLength = 3
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 81)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.TabIndex = 103
        Me.Label4.Text = "Nº inicial"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNFIni
        '
        Me.txtNFIni.Location = New System.Drawing.Point(115, 81)
        Me.txtNFIni.Name = "txtNFIni"
        Me.txtNFIni.Size = New System.Drawing.Size(90, 21)
        Me.txtNFIni.TabIndex = 3
        Me.txtNFIni.MaxLength = 9
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 105)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 20)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "Nº final"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNFFim
        '
        Me.txtNFFim.Location = New System.Drawing.Point(115, 105)
        Me.txtNFFim.Name = "txtNFFim"
        Me.txtNFFim.Size = New System.Drawing.Size(90, 21)
        Me.txtNFFim.TabIndex = 4
        Me.txtNFFim.MaxLength = 9
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(9, 129)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 20)
        Me.Label6.TabIndex = 105
        Me.Label6.Text = "Justificativa"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMotivo
        '
        Me.txtMotivo.Location = New System.Drawing.Point(115, 129)
        Me.txtMotivo.Name = "txtMotivo"
        Me.txtMotivo.Size = New System.Drawing.Size(290, 60)
        Me.txtMotivo.TabIndex = 5
        Me.txtMotivo.MaxLength = 255
        Me.txtMotivo.Multiline = True
        '
        'frmMatCadNotaVdaInu
        '
        Me.AcceptButton = Me.BotOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BotCancela
        Me.ClientSize = New System.Drawing.Size(420, 262)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtMotivo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtNFFim)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtNFIni)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSerie)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtModelo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtAno)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PnlComando)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMatCadNotaVdaInu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Inutilização de NFe"
        Me.PnlComando.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlComando As System.Windows.Forms.Panel
    Friend WithEvents BotOK As System.Windows.Forms.Button
    Friend WithEvents BotCancela As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAno As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtModelo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSerie As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtNFIni As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNFFim As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMotivo As System.Windows.Forms.TextBox
End Class
