<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUSULogin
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
    Friend WithEvents txtSenha As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUSULogin))
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdDet = New System.Windows.Forms.Button()
        Me.pnlComando = New System.Windows.Forms.Panel()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.txtIdeUsu = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.cmdSobre = New System.Windows.Forms.Button()
        Me.cmdDefault = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlLogin = New System.Windows.Forms.Panel()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.pnlLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSenha
        '
        Me.txtSenha.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.txtSenha.HideSelection = False
        Me.txtSenha.Location = New System.Drawing.Point(97, 53)
        Me.txtSenha.Margin = New System.Windows.Forms.Padding(0)
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenha.Size = New System.Drawing.Size(145, 21)
        Me.txtSenha.TabIndex = 1
        '
        'txtDatabase
        '
        Me.txtDatabase.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtDatabase.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtDatabase.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.txtDatabase.Location = New System.Drawing.Point(97, 74)
        Me.txtDatabase.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(145, 21)
        Me.txtDatabase.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(3, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.Label1.Size = New System.Drawing.Size(91, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "DataBase"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtServer
        '
        Me.txtServer.BackColor = System.Drawing.Color.FromArgb(CType(CType(125, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.txtServer.ForeColor = System.Drawing.Color.Black
        Me.txtServer.Location = New System.Drawing.Point(97, 95)
        Me.txtServer.Margin = New System.Windows.Forms.Padding(0)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.ReadOnly = True
        Me.txtServer.Size = New System.Drawing.Size(145, 21)
        Me.txtServer.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(3, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.Label2.Size = New System.Drawing.Size(91, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Servidor"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdDet
        '
        Me.cmdDet.BackColor = System.Drawing.Color.Transparent
        Me.cmdDet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdDet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdDet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDet.Location = New System.Drawing.Point(242, 95)
        Me.cmdDet.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDet.Name = "cmdDet"
        Me.cmdDet.Size = New System.Drawing.Size(21, 21)
        Me.cmdDet.TabIndex = 13
        Me.cmdDet.TabStop = False
        Me.cmdDet.UseVisualStyleBackColor = False
        '
        'pnlComando
        '
        Me.pnlComando.BackColor = System.Drawing.Color.Transparent
        Me.pnlComando.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlComando.Location = New System.Drawing.Point(0, 252)
        Me.pnlComando.Name = "pnlComando"
        Me.pnlComando.Size = New System.Drawing.Size(496, 51)
        Me.pnlComando.TabIndex = 14
        '
        'cmdCancela
        '
        Me.cmdCancela.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancela.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancela.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdCancela.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdCancela.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancela.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancela.ForeColor = System.Drawing.Color.Black
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(134, 140)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(58, 38)
        Me.cmdCancela.TabIndex = 16
        Me.cmdCancela.Text = "&Cancel"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.Color.Transparent
        Me.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.Color.Black
        Me.cmdOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOK.Location = New System.Drawing.Point(80, 140)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(54, 38)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'UsernameLabel
        '
        Me.UsernameLabel.BackColor = System.Drawing.Color.Transparent
        Me.UsernameLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsernameLabel.ForeColor = System.Drawing.Color.Black
        Me.UsernameLabel.Location = New System.Drawing.Point(3, 33)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.UsernameLabel.Size = New System.Drawing.Size(91, 20)
        Me.UsernameLabel.TabIndex = 1
        Me.UsernameLabel.Text = "&Usuário"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIdeUsu
        '
        Me.txtIdeUsu.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtIdeUsu.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtIdeUsu.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.txtIdeUsu.HideSelection = False
        Me.txtIdeUsu.Location = New System.Drawing.Point(97, 32)
        Me.txtIdeUsu.Margin = New System.Windows.Forms.Padding(0)
        Me.txtIdeUsu.Name = "txtIdeUsu"
        Me.txtIdeUsu.Size = New System.Drawing.Size(145, 21)
        Me.txtIdeUsu.TabIndex = 0
        '
        'PasswordLabel
        '
        Me.PasswordLabel.BackColor = System.Drawing.Color.Transparent
        Me.PasswordLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordLabel.ForeColor = System.Drawing.Color.Black
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 55)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.PasswordLabel.Size = New System.Drawing.Size(91, 20)
        Me.PasswordLabel.TabIndex = 3
        Me.PasswordLabel.Text = "&Senha"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdSobre
        '
        Me.cmdSobre.BackColor = System.Drawing.Color.Transparent
        Me.cmdSobre.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdSobre.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdSobre.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSobre.Location = New System.Drawing.Point(242, 116)
        Me.cmdSobre.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdSobre.Name = "cmdSobre"
        Me.cmdSobre.Size = New System.Drawing.Size(21, 21)
        Me.cmdSobre.TabIndex = 15
        Me.cmdSobre.TabStop = False
        Me.cmdSobre.UseVisualStyleBackColor = False
        '
        'cmdDefault
        '
        Me.cmdDefault.BackColor = System.Drawing.Color.Transparent
        Me.cmdDefault.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdDefault.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(172, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.cmdDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDefault.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDefault.Location = New System.Drawing.Point(97, 116)
        Me.cmdDefault.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(145, 21)
        Me.cmdDefault.TabIndex = 14
        Me.cmdDefault.TabStop = False
        Me.cmdDefault.Text = "Padrão"
        Me.cmdDefault.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Impact", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(48, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(176, 17)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Entre com usuário e senha"
        '
        'pnlLogin
        '
        Me.pnlLogin.Controls.Add(Me.cmdCancela)
        Me.pnlLogin.Controls.Add(Me.Label3)
        Me.pnlLogin.Controls.Add(Me.UsernameLabel)
        Me.pnlLogin.Controls.Add(Me.cmdOK)
        Me.pnlLogin.Controls.Add(Me.txtIdeUsu)
        Me.pnlLogin.Controls.Add(Me.cmdDefault)
        Me.pnlLogin.Controls.Add(Me.cmdDet)
        Me.pnlLogin.Controls.Add(Me.cmdSobre)
        Me.pnlLogin.Controls.Add(Me.PasswordLabel)
        Me.pnlLogin.Controls.Add(Me.txtDatabase)
        Me.pnlLogin.Controls.Add(Me.Label2)
        Me.pnlLogin.Controls.Add(Me.Label1)
        Me.pnlLogin.Controls.Add(Me.txtServer)
        Me.pnlLogin.Controls.Add(Me.txtSenha)
        Me.pnlLogin.Location = New System.Drawing.Point(116, 110)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(268, 188)
        Me.pnlLogin.TabIndex = 19
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.Color.Transparent
        Me.lblTitulo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.Black
        Me.lblTitulo.Location = New System.Drawing.Point(123, 2)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(156, 15)
        Me.lblTitulo.TabIndex = 20
        Me.lblTitulo.Text = "Entre com usuário e senha"
        '
        'frmUSULogin
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LemonChiffon
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.CancelButton = Me.cmdCancela
        Me.ClientSize = New System.Drawing.Size(496, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.pnlLogin)
        Me.Controls.Add(Me.pnlComando)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUSULogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdDet As System.Windows.Forms.Button
    Friend WithEvents pnlComando As System.Windows.Forms.Panel
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents txtIdeUsu As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdDefault As System.Windows.Forms.Button
    Friend WithEvents cmdSobre As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents lblTitulo As System.Windows.Forms.Label

End Class
