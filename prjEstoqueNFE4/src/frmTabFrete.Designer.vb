<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTABFrete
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTABFrete))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtFreEndNom = New System.Windows.Forms.TextBox()
        Me.txtFreRazSoc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodFre = New System.Windows.Forms.TextBox()
        Me.txtFreNom = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFreEndMun = New System.Windows.Forms.TextBox()
        Me.txtFreEndUf = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFreEndBai = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtFreTel = New System.Windows.Forms.TextBox()
        Me.txtFreEMail = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtFreFax = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtFreContato = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtFreIE = New System.Windows.Forms.TextBox()
        Me.txtFreCGCCPF = New System.Windows.Forms.MaskedTextBox()
        Me.txtFreEndCEP = New System.Windows.Forms.MaskedTextBox()
        Me.txtVlrFrete = New System.Windows.Forms.NumericUpDown()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.txtVlrFrete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.cmdOk)
        Me.Panel1.Controls.Add(Me.cmdCancela)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 284)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 50)
        Me.Panel1.TabIndex = 36
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdOk.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOk.Location = New System.Drawing.Point(348, 5)
        Me.cmdOk.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(50, 42)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "Salvar"
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancela
        '
        Me.cmdCancela.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cmdCancela.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancela.Location = New System.Drawing.Point(398, 5)
        Me.cmdCancela.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(50, 42)
        Me.cmdCancela.TabIndex = 1
        Me.cmdCancela.Text = "&Cancela"
        Me.cmdCancela.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 8
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label13, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreEndNom, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreRazSoc, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtCodFre, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreNom, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreEndMun, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreEndUf, 6, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 6, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreEndBai, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 5, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreTel, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreEMail, 4, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 4, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 2, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreFax, 2, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreContato, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.Label14, 2, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.Label15, 4, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreIE, 4, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreCGCCPF, 2, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFreEndCEP, 5, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.txtVlrFrete, 0, 13)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 14
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(453, 277)
        Me.TableLayoutPanel1.TabIndex = 37
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 237)
        Me.Label13.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 13)
        Me.Label13.TabIndex = 38
        Me.Label13.Text = "Valor"
        '
        'txtFreEndNom
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreEndNom, 3)
        Me.txtFreEndNom.Location = New System.Drawing.Point(0, 96)
        Me.txtFreEndNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndNom.MaxLength = 60
        Me.txtFreEndNom.Name = "txtFreEndNom"
        Me.txtFreEndNom.Size = New System.Drawing.Size(225, 21)
        Me.txtFreEndNom.TabIndex = 3
        '
        'txtFreRazSoc
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreRazSoc, 7)
        Me.txtFreRazSoc.Location = New System.Drawing.Point(0, 57)
        Me.txtFreRazSoc.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreRazSoc.MaxLength = 60
        Me.txtFreRazSoc.Name = "txtFreRazSoc"
        Me.txtFreRazSoc.Size = New System.Drawing.Size(450, 21)
        Me.txtFreRazSoc.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label3, 5)
        Me.Label3.Location = New System.Drawing.Point(3, 42)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Razão Social"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label2, 4)
        Me.Label2.Location = New System.Drawing.Point(78, 3)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Nome Fantasia"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Código"
        '
        'txtCodFre
        '
        Me.txtCodFre.Location = New System.Drawing.Point(0, 18)
        Me.txtCodFre.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCodFre.Name = "txtCodFre"
        Me.txtCodFre.Size = New System.Drawing.Size(75, 21)
        Me.txtCodFre.TabIndex = 0
        '
        'txtFreNom
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreNom, 6)
        Me.txtFreNom.Location = New System.Drawing.Point(75, 18)
        Me.txtFreNom.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreNom.MaxLength = 50
        Me.txtFreNom.Name = "txtFreNom"
        Me.txtFreNom.Size = New System.Drawing.Size(375, 21)
        Me.txtFreNom.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label5, 3)
        Me.Label5.Location = New System.Drawing.Point(3, 81)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Endereço"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label4, 2)
        Me.Label4.Location = New System.Drawing.Point(228, 81)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Município"
        '
        'txtFreEndMun
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreEndMun, 3)
        Me.txtFreEndMun.Location = New System.Drawing.Point(225, 96)
        Me.txtFreEndMun.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndMun.MaxLength = 40
        Me.txtFreEndMun.Name = "txtFreEndMun"
        Me.txtFreEndMun.Size = New System.Drawing.Size(185, 21)
        Me.txtFreEndMun.TabIndex = 4
        '
        'txtFreEndUf
        '
        Me.txtFreEndUf.Location = New System.Drawing.Point(410, 96)
        Me.txtFreEndUf.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndUf.MaxLength = 2
        Me.txtFreEndUf.Name = "txtFreEndUf"
        Me.txtFreEndUf.Size = New System.Drawing.Size(40, 21)
        Me.txtFreEndUf.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(413, 81)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "UF"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 120)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Bairro"
        '
        'txtFreEndBai
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreEndBai, 5)
        Me.txtFreEndBai.Location = New System.Drawing.Point(0, 135)
        Me.txtFreEndBai.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndBai.MaxLength = 40
        Me.txtFreEndBai.Name = "txtFreEndBai"
        Me.txtFreEndBai.Size = New System.Drawing.Size(375, 21)
        Me.txtFreEndBai.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label8, 2)
        Me.Label8.Location = New System.Drawing.Point(378, 120)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(26, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "CEP"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 159)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Telefone"
        '
        'txtFreTel
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreTel, 2)
        Me.txtFreTel.Location = New System.Drawing.Point(0, 174)
        Me.txtFreTel.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreTel.MaxLength = 40
        Me.txtFreTel.Name = "txtFreTel"
        Me.txtFreTel.Size = New System.Drawing.Size(150, 21)
        Me.txtFreTel.TabIndex = 8
        '
        'txtFreEMail
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreEMail, 3)
        Me.txtFreEMail.Location = New System.Drawing.Point(300, 174)
        Me.txtFreEMail.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEMail.MaxLength = 128
        Me.txtFreEMail.Name = "txtFreEMail"
        Me.txtFreEMail.Size = New System.Drawing.Size(150, 21)
        Me.txtFreEMail.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(303, 159)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "EMail"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(153, 159)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(25, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Fax"
        '
        'txtFreFax
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreFax, 2)
        Me.txtFreFax.Location = New System.Drawing.Point(150, 174)
        Me.txtFreFax.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreFax.MaxLength = 40
        Me.txtFreFax.Name = "txtFreFax"
        Me.txtFreFax.Size = New System.Drawing.Size(150, 21)
        Me.txtFreFax.TabIndex = 9
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 198)
        Me.Label12.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(46, 13)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Contato"
        '
        'txtFreContato
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreContato, 7)
        Me.txtFreContato.Location = New System.Drawing.Point(0, 213)
        Me.txtFreContato.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreContato.MaxLength = 40
        Me.txtFreContato.Name = "txtFreContato"
        Me.txtFreContato.Size = New System.Drawing.Size(450, 21)
        Me.txtFreContato.TabIndex = 11
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(153, 237)
        Me.Label14.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(55, 13)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "CPF/CNPJ"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label15, 2)
        Me.Label15.Location = New System.Drawing.Point(303, 237)
        Me.Label15.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 13)
        Me.Label15.TabIndex = 40
        Me.Label15.Text = "Insc. Estadual"
        '
        'txtFreIE
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreIE, 3)
        Me.txtFreIE.Location = New System.Drawing.Point(300, 252)
        Me.txtFreIE.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreIE.Name = "txtFreIE"
        Me.txtFreIE.Size = New System.Drawing.Size(150, 21)
        Me.txtFreIE.TabIndex = 14
        '
        'txtFreCGCCPF
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreCGCCPF, 2)
        Me.txtFreCGCCPF.Location = New System.Drawing.Point(150, 252)
        Me.txtFreCGCCPF.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreCGCCPF.Mask = "99\.999\.999/9999-99"
        Me.txtFreCGCCPF.Name = "txtFreCGCCPF"
        Me.txtFreCGCCPF.Size = New System.Drawing.Size(150, 21)
        Me.txtFreCGCCPF.TabIndex = 13
        '
        'txtFreEndCEP
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFreEndCEP, 2)
        Me.txtFreEndCEP.Location = New System.Drawing.Point(375, 135)
        Me.txtFreEndCEP.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFreEndCEP.Mask = "00000-999"
        Me.txtFreEndCEP.Name = "txtFreEndCEP"
        Me.txtFreEndCEP.Size = New System.Drawing.Size(75, 21)
        Me.txtFreEndCEP.TabIndex = 7
        '
        'txtVlrFrete
        '
        Me.txtVlrFrete.DecimalPlaces = 2
        Me.txtVlrFrete.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtVlrFrete.InterceptArrowKeys = False
        Me.txtVlrFrete.Location = New System.Drawing.Point(0, 252)
        Me.txtVlrFrete.Margin = New System.Windows.Forms.Padding(0)
        Me.txtVlrFrete.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtVlrFrete.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.txtVlrFrete.Name = "txtVlrFrete"
        Me.txtVlrFrete.Size = New System.Drawing.Size(75, 21)
        Me.txtVlrFrete.TabIndex = 12
        Me.txtVlrFrete.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtVlrFrete.UpDownAlign = System.Windows.Forms.LeftRightAlignment.Left
        Me.txtVlrFrete.Visible = False
        '
        'frmTABFrete
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.CancelButton = Me.cmdCancela
        Me.ClientSize = New System.Drawing.Size(458, 334)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmTABFrete"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cadastro de Frete"
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.txtVlrFrete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtFreEndNom As System.Windows.Forms.TextBox
    Friend WithEvents txtFreRazSoc As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodFre As System.Windows.Forms.TextBox
    Friend WithEvents txtFreNom As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFreEndMun As System.Windows.Forms.TextBox
    Friend WithEvents txtFreEndUf As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtFreEndBai As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFreTel As System.Windows.Forms.TextBox
    Friend WithEvents txtFreEMail As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtFreFax As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFreContato As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtFreIE As System.Windows.Forms.TextBox
    Friend WithEvents txtFreCGCCPF As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtFreEndCEP As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtVlrFrete As System.Windows.Forms.NumericUpDown
End Class
