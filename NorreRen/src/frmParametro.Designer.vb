<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParametro
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.lblPathPDF = New System.Windows.Forms.Label()
        Me.txtPathPDF = New System.Windows.Forms.TextBox()
        Me.lblTipAmb = New System.Windows.Forms.Label()
        Me.cboTipAmb = New System.Windows.Forms.ComboBox()
        Me.lblVersao = New System.Windows.Forms.Label()
        Me.cboVersao = New System.Windows.Forms.ComboBox()
        Me.lblUF = New System.Windows.Forms.Label()
        Me.cboUF = New System.Windows.Forms.ComboBox()
        Me.lblCert = New System.Windows.Forms.Label()
        Me.cboCert = New System.Windows.Forms.ComboBox()
        Me.chkModoDebug = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblNfeRecepcao = New System.Windows.Forms.Label()
        Me.txtNfeRecepcao = New System.Windows.Forms.TextBox()
        Me.lblNfeRetRecepcao = New System.Windows.Forms.Label()
        Me.txtNfeRetRecepcao = New System.Windows.Forms.TextBox()
        Me.lblNfeConsulta = New System.Windows.Forms.Label()
        Me.txtNfeConsulta = New System.Windows.Forms.TextBox()
        Me.lblNfeInutilizacao = New System.Windows.Forms.Label()
        Me.txtNfeInutilizacao = New System.Windows.Forms.TextBox()
        Me.lblRecepcaoEvento = New System.Windows.Forms.Label()
        Me.txtRecepcaoEvento = New System.Windows.Forms.TextBox()
        Me.lblNfeRecepcao_SCAN = New System.Windows.Forms.Label()
        Me.txtNfeRecepcao_SCAN = New System.Windows.Forms.TextBox()
        Me.lblNfeRetRecepcao_SCAN = New System.Windows.Forms.Label()
        Me.txtNfeRetRecepcao_SCAN = New System.Windows.Forms.TextBox()
        Me.lblNfeConsulta_SCAN = New System.Windows.Forms.Label()
        Me.txtNfeConsulta_SCAN = New System.Windows.Forms.TextBox()
        Me.lblRecepcaoEvento_SCAN = New System.Windows.Forms.Label()
        Me.txtRecepcaoEvento_SCAN = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lblSMTP_SERVER = New System.Windows.Forms.Label()
        Me.txtSMTP_SERVER = New System.Windows.Forms.TextBox()
        Me.lblSMTP_PORT = New System.Windows.Forms.Label()
        Me.txtSMTP_PORT = New System.Windows.Forms.TextBox()
        Me.lblSMTP_LOGIN = New System.Windows.Forms.Label()
        Me.txtSMTP_LOGIN = New System.Windows.Forms.TextBox()
        Me.lblSMTP_SENHA = New System.Windows.Forms.Label()
        Me.txtSMTP_SENHA = New System.Windows.Forms.TextBox()
        Me.lblEMAIL_FROM = New System.Windows.Forms.Label()
        Me.txtEMAIL_FROM = New System.Windows.Forms.TextBox()
        Me.chkSMTP_SSL = New System.Windows.Forms.CheckBox()
        Me.chkSMTP_Outlook = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.chkPrintPreview = New System.Windows.Forms.CheckBox()
        Me.lblMargTop = New System.Windows.Forms.Label()
        Me.txtMargTop = New System.Windows.Forms.TextBox()
        Me.lblMargEsq = New System.Windows.Forms.Label()
        Me.txtMargEsq = New System.Windows.Forms.TextBox()
        Me.lblDecQtde = New System.Windows.Forms.Label()
        Me.txtDecQtde = New System.Windows.Forms.TextBox()
        Me.chkFlaImpFatura = New System.Windows.Forms.CheckBox()
        Me.chkFlaFaturaVista = New System.Windows.Forms.CheckBox()
        Me.chkFlaImpDescricao = New System.Windows.Forms.CheckBox()
        Me.chkFlaPrtNfFrete = New System.Windows.Forms.CheckBox()
        Me.chkFlaPrtFreCanh = New System.Windows.Forms.CheckBox()
        Me.chkFlaPrtDtaSai = New System.Windows.Forms.CheckBox()
        Me.chkFlaPrtDadAdic = New System.Windows.Forms.CheckBox()
        Me.chkFlaPrtSysRod = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.lblNFCe_Path = New System.Windows.Forms.Label()
        Me.txtNFCe_Path = New System.Windows.Forms.TextBox()
        Me.lblNFCeTipAmb = New System.Windows.Forms.Label()
        Me.cboNFCeTipAmb = New System.Windows.Forms.ComboBox()
        Me.lblNFCeVersao = New System.Windows.Forms.Label()
        Me.cboNFCeVersao = New System.Windows.Forms.ComboBox()
        Me.lblNFCeUF = New System.Windows.Forms.Label()
        Me.cboNFCeUF = New System.Windows.Forms.ComboBox()
        Me.lblCert_NFCe = New System.Windows.Forms.Label()
        Me.cboCert_NFCe = New System.Windows.Forms.ComboBox()
        Me.lblIdToken = New System.Windows.Forms.Label()
        Me.txtIdToken = New System.Windows.Forms.TextBox()
        Me.lblCSC = New System.Windows.Forms.Label()
        Me.txtCSC = New System.Windows.Forms.TextBox()
        Me.lblNFCeRecepcao = New System.Windows.Forms.Label()
        Me.txtNFCeRecepcao = New System.Windows.Forms.TextBox()
        Me.lblNFCeRetRecepcao = New System.Windows.Forms.Label()
        Me.txtNFCeRetRecepcao = New System.Windows.Forms.TextBox()
        Me.lblNFCeRecepcaoEvento = New System.Windows.Forms.Label()
        Me.txtNFCeRecepcaoEvento = New System.Windows.Forms.TextBox()
        Me.lblNFCeInutilizacao = New System.Windows.Forms.Label()
        Me.txtNFCeInutilizacao = New System.Windows.Forms.TextBox()
        Me.lblNFCeConsultaQRCode = New System.Windows.Forms.Label()
        Me.txtNFCeConsultaQRCode = New System.Windows.Forms.TextBox()
        Me.lblNFCeConsultaNFCe = New System.Windows.Forms.Label()
        Me.txtNFCeConsultaNFCe = New System.Windows.Forms.TextBox()
        Me.lblModImpressora = New System.Windows.Forms.Label()
        Me.cboModImpressora = New System.Windows.Forms.ComboBox()
        Me.lblPrtPort = New System.Windows.Forms.Label()
        Me.txtPrtPort = New System.Windows.Forms.TextBox()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancela = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(660, 470)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblPath)
        Me.TabPage1.Controls.Add(Me.txtPath)
        Me.TabPage1.Controls.Add(Me.lblPathPDF)
        Me.TabPage1.Controls.Add(Me.txtPathPDF)
        Me.TabPage1.Controls.Add(Me.lblTipAmb)
        Me.TabPage1.Controls.Add(Me.cboTipAmb)
        Me.TabPage1.Controls.Add(Me.lblVersao)
        Me.TabPage1.Controls.Add(Me.cboVersao)
        Me.TabPage1.Controls.Add(Me.lblUF)
        Me.TabPage1.Controls.Add(Me.cboUF)
        Me.TabPage1.Controls.Add(Me.lblCert)
        Me.TabPage1.Controls.Add(Me.cboCert)
        Me.TabPage1.Controls.Add(Me.chkModoDebug)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(652, 444)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "NF-e"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(9, 15)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.TabIndex = 0
        Me.lblPath.Text = "Pasta dos arquivos XML"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(215, 12)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(300, 20)
        Me.txtPath.TabIndex = 1
        Me.txtPath.Tag = "Path|C:\ValvoRio"
        '
        'lblPathPDF
        '
        Me.lblPathPDF.AutoSize = True
        Me.lblPathPDF.Location = New System.Drawing.Point(9, 42)
        Me.lblPathPDF.Name = "lblPathPDF"
        Me.lblPathPDF.TabIndex = 2
        Me.lblPathPDF.Text = "Pasta dos arquivos PDF"
        '
        'txtPathPDF
        '
        Me.txtPathPDF.Location = New System.Drawing.Point(215, 39)
        Me.txtPathPDF.Name = "txtPathPDF"
        Me.txtPathPDF.Size = New System.Drawing.Size(300, 20)
        Me.txtPathPDF.TabIndex = 3
        Me.txtPathPDF.Tag = "PathPDF|"
        '
        'lblTipAmb
        '
        Me.lblTipAmb.AutoSize = True
        Me.lblTipAmb.Location = New System.Drawing.Point(9, 69)
        Me.lblTipAmb.Name = "lblTipAmb"
        Me.lblTipAmb.TabIndex = 4
        Me.lblTipAmb.Text = "Ambiente (1-Produção, 2-Homologação)"
        '
        'cboTipAmb
        '
        Me.cboTipAmb.Location = New System.Drawing.Point(215, 66)
        Me.cboTipAmb.Items.AddRange(New Object() {"1", "2"})
        Me.cboTipAmb.Name = "cboTipAmb"
        Me.cboTipAmb.Size = New System.Drawing.Size(60, 20)
        Me.cboTipAmb.TabIndex = 5
        Me.cboTipAmb.Tag = "TipAmb|2"
        '
        'lblVersao
        '
        Me.lblVersao.AutoSize = True
        Me.lblVersao.Location = New System.Drawing.Point(9, 96)
        Me.lblVersao.Name = "lblVersao"
        Me.lblVersao.TabIndex = 6
        Me.lblVersao.Text = "Versão do leiaute"
        '
        'cboVersao
        '
        Me.cboVersao.Location = New System.Drawing.Point(215, 93)
        Me.cboVersao.Items.AddRange(New Object() {"2.00", "3.10", "4.00"})
        Me.cboVersao.Name = "cboVersao"
        Me.cboVersao.Size = New System.Drawing.Size(60, 20)
        Me.cboVersao.TabIndex = 7
        Me.cboVersao.Tag = "Versao|4.00"
        '
        'lblUF
        '
        Me.lblUF.AutoSize = True
        Me.lblUF.Location = New System.Drawing.Point(9, 123)
        Me.lblUF.Name = "lblUF"
        Me.lblUF.TabIndex = 8
        Me.lblUF.Text = "UF / Autorizador"
        '
        'cboUF
        '
        Me.cboUF.Location = New System.Drawing.Point(215, 120)
        Me.cboUF.Items.AddRange(New Object() {"AC", "AL", "AM", "AP", "BA", "CE", "DF", "ES", "GO", "MA", "MG", "MS", "MT", "PA", "PB", "PE", "PI", "PR", "RJ", "RN", "RO", "RR", "RS", "SC", "SE", "SP", "TO", "SVAN", "SVRS"})
        Me.cboUF.Name = "cboUF"
        Me.cboUF.Size = New System.Drawing.Size(80, 20)
        Me.cboUF.TabIndex = 9
        Me.cboUF.Tag = "UF|SP"
        '
        'lblCert
        '
        Me.lblCert.AutoSize = True
        Me.lblCert.Location = New System.Drawing.Point(9, 150)
        Me.lblCert.Name = "lblCert"
        Me.lblCert.TabIndex = 10
        Me.lblCert.Text = "Certificado digital (nº de série)"
        '
        'cboCert
        '
        Me.cboCert.Location = New System.Drawing.Point(215, 147)
        Me.cboCert.Name = "cboCert"
        Me.cboCert.Size = New System.Drawing.Size(420, 20)
        Me.cboCert.TabIndex = 11
        Me.cboCert.Tag = "cert|"
        '
        'chkModoDebug
        '
        Me.chkModoDebug.AutoSize = True
        Me.chkModoDebug.Location = New System.Drawing.Point(12, 176)
        Me.chkModoDebug.Name = "chkModoDebug"
        Me.chkModoDebug.TabIndex = 12
        Me.chkModoDebug.Tag = "ModoDebug||S"
        Me.chkModoDebug.Text = "Modo depuração (mensagens passo a passo)"
        Me.chkModoDebug.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblNfeRecepcao)
        Me.TabPage2.Controls.Add(Me.txtNfeRecepcao)
        Me.TabPage2.Controls.Add(Me.lblNfeRetRecepcao)
        Me.TabPage2.Controls.Add(Me.txtNfeRetRecepcao)
        Me.TabPage2.Controls.Add(Me.lblNfeConsulta)
        Me.TabPage2.Controls.Add(Me.txtNfeConsulta)
        Me.TabPage2.Controls.Add(Me.lblNfeInutilizacao)
        Me.TabPage2.Controls.Add(Me.txtNfeInutilizacao)
        Me.TabPage2.Controls.Add(Me.lblRecepcaoEvento)
        Me.TabPage2.Controls.Add(Me.txtRecepcaoEvento)
        Me.TabPage2.Controls.Add(Me.lblNfeRecepcao_SCAN)
        Me.TabPage2.Controls.Add(Me.txtNfeRecepcao_SCAN)
        Me.TabPage2.Controls.Add(Me.lblNfeRetRecepcao_SCAN)
        Me.TabPage2.Controls.Add(Me.txtNfeRetRecepcao_SCAN)
        Me.TabPage2.Controls.Add(Me.lblNfeConsulta_SCAN)
        Me.TabPage2.Controls.Add(Me.txtNfeConsulta_SCAN)
        Me.TabPage2.Controls.Add(Me.lblRecepcaoEvento_SCAN)
        Me.TabPage2.Controls.Add(Me.txtRecepcaoEvento_SCAN)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(652, 444)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Web Services"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblNfeRecepcao
        '
        Me.lblNfeRecepcao.AutoSize = True
        Me.lblNfeRecepcao.Location = New System.Drawing.Point(9, 15)
        Me.lblNfeRecepcao.Name = "lblNfeRecepcao"
        Me.lblNfeRecepcao.TabIndex = 0
        Me.lblNfeRecepcao.Text = "Autorização"
        '
        'txtNfeRecepcao
        '
        Me.txtNfeRecepcao.Location = New System.Drawing.Point(215, 12)
        Me.txtNfeRecepcao.Name = "txtNfeRecepcao"
        Me.txtNfeRecepcao.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeRecepcao.TabIndex = 1
        Me.txtNfeRecepcao.Tag = "NfeRecepcao|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRecepcao2.asmx"
        '
        'lblNfeRetRecepcao
        '
        Me.lblNfeRetRecepcao.AutoSize = True
        Me.lblNfeRetRecepcao.Location = New System.Drawing.Point(9, 42)
        Me.lblNfeRetRecepcao.Name = "lblNfeRetRecepcao"
        Me.lblNfeRetRecepcao.TabIndex = 2
        Me.lblNfeRetRecepcao.Text = "Retorno da autorização"
        '
        'txtNfeRetRecepcao
        '
        Me.txtNfeRetRecepcao.Location = New System.Drawing.Point(215, 39)
        Me.txtNfeRetRecepcao.Name = "txtNfeRetRecepcao"
        Me.txtNfeRetRecepcao.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeRetRecepcao.TabIndex = 3
        Me.txtNfeRetRecepcao.Tag = "NfeRetRecepcao|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRetRecepcao2.asmx"
        '
        'lblNfeConsulta
        '
        Me.lblNfeConsulta.AutoSize = True
        Me.lblNfeConsulta.Location = New System.Drawing.Point(9, 69)
        Me.lblNfeConsulta.Name = "lblNfeConsulta"
        Me.lblNfeConsulta.TabIndex = 4
        Me.lblNfeConsulta.Text = "Consulta protocolo"
        '
        'txtNfeConsulta
        '
        Me.txtNfeConsulta.Location = New System.Drawing.Point(215, 66)
        Me.txtNfeConsulta.Name = "txtNfeConsulta"
        Me.txtNfeConsulta.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeConsulta.TabIndex = 5
        Me.txtNfeConsulta.Tag = "NfeConsulta|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeConsulta2.asmx"
        '
        'lblNfeInutilizacao
        '
        Me.lblNfeInutilizacao.AutoSize = True
        Me.lblNfeInutilizacao.Location = New System.Drawing.Point(9, 96)
        Me.lblNfeInutilizacao.Name = "lblNfeInutilizacao"
        Me.lblNfeInutilizacao.TabIndex = 6
        Me.lblNfeInutilizacao.Text = "Inutilização"
        '
        'txtNfeInutilizacao
        '
        Me.txtNfeInutilizacao.Location = New System.Drawing.Point(215, 93)
        Me.txtNfeInutilizacao.Name = "txtNfeInutilizacao"
        Me.txtNfeInutilizacao.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeInutilizacao.TabIndex = 7
        Me.txtNfeInutilizacao.Tag = "NfeInutilizacao|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeInutilizacao2.asmx"
        '
        'lblRecepcaoEvento
        '
        Me.lblRecepcaoEvento.AutoSize = True
        Me.lblRecepcaoEvento.Location = New System.Drawing.Point(9, 123)
        Me.lblRecepcaoEvento.Name = "lblRecepcaoEvento"
        Me.lblRecepcaoEvento.TabIndex = 8
        Me.lblRecepcaoEvento.Text = "Eventos (cancelamento, CC-e)"
        '
        'txtRecepcaoEvento
        '
        Me.txtRecepcaoEvento.Location = New System.Drawing.Point(215, 120)
        Me.txtRecepcaoEvento.Name = "txtRecepcaoEvento"
        Me.txtRecepcaoEvento.Size = New System.Drawing.Size(420, 20)
        Me.txtRecepcaoEvento.TabIndex = 9
        Me.txtRecepcaoEvento.Tag = "RecepcaoEvento|"
        '
        'lblNfeRecepcao_SCAN
        '
        Me.lblNfeRecepcao_SCAN.AutoSize = True
        Me.lblNfeRecepcao_SCAN.Location = New System.Drawing.Point(9, 150)
        Me.lblNfeRecepcao_SCAN.Name = "lblNfeRecepcao_SCAN"
        Me.lblNfeRecepcao_SCAN.TabIndex = 10
        Me.lblNfeRecepcao_SCAN.Text = "Autorização (contingência)"
        '
        'txtNfeRecepcao_SCAN
        '
        Me.txtNfeRecepcao_SCAN.Location = New System.Drawing.Point(215, 147)
        Me.txtNfeRecepcao_SCAN.Name = "txtNfeRecepcao_SCAN"
        Me.txtNfeRecepcao_SCAN.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeRecepcao_SCAN.TabIndex = 11
        Me.txtNfeRecepcao_SCAN.Tag = "NfeRecepcao_SCAN|https://hom.nfe.fazenda.gov.br/SCAN/NfeRecepcao2/NfeRecepcao2.asmx"
        '
        'lblNfeRetRecepcao_SCAN
        '
        Me.lblNfeRetRecepcao_SCAN.AutoSize = True
        Me.lblNfeRetRecepcao_SCAN.Location = New System.Drawing.Point(9, 177)
        Me.lblNfeRetRecepcao_SCAN.Name = "lblNfeRetRecepcao_SCAN"
        Me.lblNfeRetRecepcao_SCAN.TabIndex = 12
        Me.lblNfeRetRecepcao_SCAN.Text = "Retorno (contingência)"
        '
        'txtNfeRetRecepcao_SCAN
        '
        Me.txtNfeRetRecepcao_SCAN.Location = New System.Drawing.Point(215, 174)
        Me.txtNfeRetRecepcao_SCAN.Name = "txtNfeRetRecepcao_SCAN"
        Me.txtNfeRetRecepcao_SCAN.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeRetRecepcao_SCAN.TabIndex = 13
        Me.txtNfeRetRecepcao_SCAN.Tag = "NfeRetRecepcao_SCAN|https://hom.nfe.fazenda.gov.br/SCAN/NfeRetRecepcao2/NfeRetRecepcao2.asmx"
        '
        'lblNfeConsulta_SCAN
        '
        Me.lblNfeConsulta_SCAN.AutoSize = True
        Me.lblNfeConsulta_SCAN.Location = New System.Drawing.Point(9, 204)
        Me.lblNfeConsulta_SCAN.Name = "lblNfeConsulta_SCAN"
        Me.lblNfeConsulta_SCAN.TabIndex = 14
        Me.lblNfeConsulta_SCAN.Text = "Consulta (contingência)"
        '
        'txtNfeConsulta_SCAN
        '
        Me.txtNfeConsulta_SCAN.Location = New System.Drawing.Point(215, 201)
        Me.txtNfeConsulta_SCAN.Name = "txtNfeConsulta_SCAN"
        Me.txtNfeConsulta_SCAN.Size = New System.Drawing.Size(420, 20)
        Me.txtNfeConsulta_SCAN.TabIndex = 15
        Me.txtNfeConsulta_SCAN.Tag = "NfeConsulta_SCAN|https://hom.nfe.fazenda.gov.br/SCAN/NfeConsulta2/NfeConsulta2.asmx"
        '
        'lblRecepcaoEvento_SCAN
        '
        Me.lblRecepcaoEvento_SCAN.AutoSize = True
        Me.lblRecepcaoEvento_SCAN.Location = New System.Drawing.Point(9, 231)
        Me.lblRecepcaoEvento_SCAN.Name = "lblRecepcaoEvento_SCAN"
        Me.lblRecepcaoEvento_SCAN.TabIndex = 16
        Me.lblRecepcaoEvento_SCAN.Text = "Eventos (contingência)"
        '
        'txtRecepcaoEvento_SCAN
        '
        Me.txtRecepcaoEvento_SCAN.Location = New System.Drawing.Point(215, 228)
        Me.txtRecepcaoEvento_SCAN.Name = "txtRecepcaoEvento_SCAN"
        Me.txtRecepcaoEvento_SCAN.Size = New System.Drawing.Size(420, 20)
        Me.txtRecepcaoEvento_SCAN.TabIndex = 17
        Me.txtRecepcaoEvento_SCAN.Tag = "RecepcaoEvento_SCAN|"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblSMTP_SERVER)
        Me.TabPage3.Controls.Add(Me.txtSMTP_SERVER)
        Me.TabPage3.Controls.Add(Me.lblSMTP_PORT)
        Me.TabPage3.Controls.Add(Me.txtSMTP_PORT)
        Me.TabPage3.Controls.Add(Me.lblSMTP_LOGIN)
        Me.TabPage3.Controls.Add(Me.txtSMTP_LOGIN)
        Me.TabPage3.Controls.Add(Me.lblSMTP_SENHA)
        Me.TabPage3.Controls.Add(Me.txtSMTP_SENHA)
        Me.TabPage3.Controls.Add(Me.lblEMAIL_FROM)
        Me.TabPage3.Controls.Add(Me.txtEMAIL_FROM)
        Me.TabPage3.Controls.Add(Me.chkSMTP_SSL)
        Me.TabPage3.Controls.Add(Me.chkSMTP_Outlook)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(652, 444)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "E-Mail"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lblSMTP_SERVER
        '
        Me.lblSMTP_SERVER.AutoSize = True
        Me.lblSMTP_SERVER.Location = New System.Drawing.Point(9, 15)
        Me.lblSMTP_SERVER.Name = "lblSMTP_SERVER"
        Me.lblSMTP_SERVER.TabIndex = 0
        Me.lblSMTP_SERVER.Text = "Servidor SMTP"
        '
        'txtSMTP_SERVER
        '
        Me.txtSMTP_SERVER.Location = New System.Drawing.Point(215, 12)
        Me.txtSMTP_SERVER.Name = "txtSMTP_SERVER"
        Me.txtSMTP_SERVER.Size = New System.Drawing.Size(300, 20)
        Me.txtSMTP_SERVER.TabIndex = 1
        Me.txtSMTP_SERVER.Tag = "SMTP_SERVER|"
        '
        'lblSMTP_PORT
        '
        Me.lblSMTP_PORT.AutoSize = True
        Me.lblSMTP_PORT.Location = New System.Drawing.Point(9, 42)
        Me.lblSMTP_PORT.Name = "lblSMTP_PORT"
        Me.lblSMTP_PORT.TabIndex = 2
        Me.lblSMTP_PORT.Text = "Porta"
        '
        'txtSMTP_PORT
        '
        Me.txtSMTP_PORT.Location = New System.Drawing.Point(215, 39)
        Me.txtSMTP_PORT.Name = "txtSMTP_PORT"
        Me.txtSMTP_PORT.Size = New System.Drawing.Size(60, 20)
        Me.txtSMTP_PORT.TabIndex = 3
        Me.txtSMTP_PORT.Tag = "SMTP_PORT|"
        '
        'lblSMTP_LOGIN
        '
        Me.lblSMTP_LOGIN.AutoSize = True
        Me.lblSMTP_LOGIN.Location = New System.Drawing.Point(9, 69)
        Me.lblSMTP_LOGIN.Name = "lblSMTP_LOGIN"
        Me.lblSMTP_LOGIN.TabIndex = 4
        Me.lblSMTP_LOGIN.Text = "Usuário"
        '
        'txtSMTP_LOGIN
        '
        Me.txtSMTP_LOGIN.Location = New System.Drawing.Point(215, 66)
        Me.txtSMTP_LOGIN.Name = "txtSMTP_LOGIN"
        Me.txtSMTP_LOGIN.Size = New System.Drawing.Size(300, 20)
        Me.txtSMTP_LOGIN.TabIndex = 5
        Me.txtSMTP_LOGIN.Tag = "SMTP_LOGIN|"
        '
        'lblSMTP_SENHA
        '
        Me.lblSMTP_SENHA.AutoSize = True
        Me.lblSMTP_SENHA.Location = New System.Drawing.Point(9, 96)
        Me.lblSMTP_SENHA.Name = "lblSMTP_SENHA"
        Me.lblSMTP_SENHA.TabIndex = 6
        Me.lblSMTP_SENHA.Text = "Senha"
        '
        'txtSMTP_SENHA
        '
        Me.txtSMTP_SENHA.Location = New System.Drawing.Point(215, 93)
        Me.txtSMTP_SENHA.Name = "txtSMTP_SENHA"
        Me.txtSMTP_SENHA.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSMTP_SENHA.Size = New System.Drawing.Size(200, 20)
        Me.txtSMTP_SENHA.TabIndex = 7
        Me.txtSMTP_SENHA.Tag = "SMTP_SENHA|"
        '
        'lblEMAIL_FROM
        '
        Me.lblEMAIL_FROM.AutoSize = True
        Me.lblEMAIL_FROM.Location = New System.Drawing.Point(9, 123)
        Me.lblEMAIL_FROM.Name = "lblEMAIL_FROM"
        Me.lblEMAIL_FROM.TabIndex = 8
        Me.lblEMAIL_FROM.Text = "E-mail do remetente"
        '
        'txtEMAIL_FROM
        '
        Me.txtEMAIL_FROM.Location = New System.Drawing.Point(215, 120)
        Me.txtEMAIL_FROM.Name = "txtEMAIL_FROM"
        Me.txtEMAIL_FROM.Size = New System.Drawing.Size(300, 20)
        Me.txtEMAIL_FROM.TabIndex = 9
        Me.txtEMAIL_FROM.Tag = "EMAIL_FROM|"
        '
        'chkSMTP_SSL
        '
        Me.chkSMTP_SSL.AutoSize = True
        Me.chkSMTP_SSL.Location = New System.Drawing.Point(12, 149)
        Me.chkSMTP_SSL.Name = "chkSMTP_SSL"
        Me.chkSMTP_SSL.TabIndex = 10
        Me.chkSMTP_SSL.Tag = "SMTP_SSL|0|1"
        Me.chkSMTP_SSL.Text = "Conexão segura (SSL)"
        Me.chkSMTP_SSL.UseVisualStyleBackColor = True
        '
        'chkSMTP_Outlook
        '
        Me.chkSMTP_Outlook.AutoSize = True
        Me.chkSMTP_Outlook.Location = New System.Drawing.Point(12, 176)
        Me.chkSMTP_Outlook.Name = "chkSMTP_Outlook"
        Me.chkSMTP_Outlook.TabIndex = 11
        Me.chkSMTP_Outlook.Tag = "SMTP_Outlook||S"
        Me.chkSMTP_Outlook.Text = "Enviar pelo Outlook"
        Me.chkSMTP_Outlook.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.chkPrintPreview)
        Me.TabPage4.Controls.Add(Me.lblMargTop)
        Me.TabPage4.Controls.Add(Me.txtMargTop)
        Me.TabPage4.Controls.Add(Me.lblMargEsq)
        Me.TabPage4.Controls.Add(Me.txtMargEsq)
        Me.TabPage4.Controls.Add(Me.lblDecQtde)
        Me.TabPage4.Controls.Add(Me.txtDecQtde)
        Me.TabPage4.Controls.Add(Me.chkFlaImpFatura)
        Me.TabPage4.Controls.Add(Me.chkFlaFaturaVista)
        Me.TabPage4.Controls.Add(Me.chkFlaImpDescricao)
        Me.TabPage4.Controls.Add(Me.chkFlaPrtNfFrete)
        Me.TabPage4.Controls.Add(Me.chkFlaPrtFreCanh)
        Me.TabPage4.Controls.Add(Me.chkFlaPrtDtaSai)
        Me.TabPage4.Controls.Add(Me.chkFlaPrtDadAdic)
        Me.TabPage4.Controls.Add(Me.chkFlaPrtSysRod)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(652, 444)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Impressão"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'chkPrintPreview
        '
        Me.chkPrintPreview.AutoSize = True
        Me.chkPrintPreview.Location = New System.Drawing.Point(12, 14)
        Me.chkPrintPreview.Name = "chkPrintPreview"
        Me.chkPrintPreview.TabIndex = 0
        Me.chkPrintPreview.Tag = "PrintPreview|1|1"
        Me.chkPrintPreview.Text = "Visualizar antes de imprimir"
        Me.chkPrintPreview.UseVisualStyleBackColor = True
        '
        'lblMargTop
        '
        Me.lblMargTop.AutoSize = True
        Me.lblMargTop.Location = New System.Drawing.Point(9, 42)
        Me.lblMargTop.Name = "lblMargTop"
        Me.lblMargTop.TabIndex = 1
        Me.lblMargTop.Text = "Margem superior (cm)"
        '
        'txtMargTop
        '
        Me.txtMargTop.Location = New System.Drawing.Point(215, 39)
        Me.txtMargTop.Name = "txtMargTop"
        Me.txtMargTop.Size = New System.Drawing.Size(60, 20)
        Me.txtMargTop.TabIndex = 2
        Me.txtMargTop.Tag = "MargTop|0"
        '
        'lblMargEsq
        '
        Me.lblMargEsq.AutoSize = True
        Me.lblMargEsq.Location = New System.Drawing.Point(9, 69)
        Me.lblMargEsq.Name = "lblMargEsq"
        Me.lblMargEsq.TabIndex = 3
        Me.lblMargEsq.Text = "Margem esquerda (cm)"
        '
        'txtMargEsq
        '
        Me.txtMargEsq.Location = New System.Drawing.Point(215, 66)
        Me.txtMargEsq.Name = "txtMargEsq"
        Me.txtMargEsq.Size = New System.Drawing.Size(60, 20)
        Me.txtMargEsq.TabIndex = 4
        Me.txtMargEsq.Tag = "MargEsq|0"
        '
        'lblDecQtde
        '
        Me.lblDecQtde.AutoSize = True
        Me.lblDecQtde.Location = New System.Drawing.Point(9, 96)
        Me.lblDecQtde.Name = "lblDecQtde"
        Me.lblDecQtde.TabIndex = 5
        Me.lblDecQtde.Text = "Casas decimais da quantidade"
        '
        'txtDecQtde
        '
        Me.txtDecQtde.Location = New System.Drawing.Point(215, 93)
        Me.txtDecQtde.Name = "txtDecQtde"
        Me.txtDecQtde.Size = New System.Drawing.Size(60, 20)
        Me.txtDecQtde.TabIndex = 6
        Me.txtDecQtde.Tag = "DecQtde|2"
        '
        'chkFlaImpFatura
        '
        Me.chkFlaImpFatura.AutoSize = True
        Me.chkFlaImpFatura.Location = New System.Drawing.Point(12, 122)
        Me.chkFlaImpFatura.Name = "chkFlaImpFatura"
        Me.chkFlaImpFatura.TabIndex = 7
        Me.chkFlaImpFatura.Tag = "FlaImpFatura|1|1"
        Me.chkFlaImpFatura.Text = "Imprimir fatura"
        Me.chkFlaImpFatura.UseVisualStyleBackColor = True
        '
        'chkFlaFaturaVista
        '
        Me.chkFlaFaturaVista.AutoSize = True
        Me.chkFlaFaturaVista.Location = New System.Drawing.Point(12, 149)
        Me.chkFlaFaturaVista.Name = "chkFlaFaturaVista"
        Me.chkFlaFaturaVista.TabIndex = 8
        Me.chkFlaFaturaVista.Tag = "FlaFaturaVista|1|1"
        Me.chkFlaFaturaVista.Text = "Imprimir fatura à vista"
        Me.chkFlaFaturaVista.UseVisualStyleBackColor = True
        '
        'chkFlaImpDescricao
        '
        Me.chkFlaImpDescricao.AutoSize = True
        Me.chkFlaImpDescricao.Location = New System.Drawing.Point(12, 176)
        Me.chkFlaImpDescricao.Name = "chkFlaImpDescricao"
        Me.chkFlaImpDescricao.TabIndex = 9
        Me.chkFlaImpDescricao.Tag = "FlaImpDescricao|0|1"
        Me.chkFlaImpDescricao.Text = "Imprimir descrição detalhada"
        Me.chkFlaImpDescricao.UseVisualStyleBackColor = True
        '
        'chkFlaPrtNfFrete
        '
        Me.chkFlaPrtNfFrete.AutoSize = True
        Me.chkFlaPrtNfFrete.Location = New System.Drawing.Point(12, 203)
        Me.chkFlaPrtNfFrete.Name = "chkFlaPrtNfFrete"
        Me.chkFlaPrtNfFrete.TabIndex = 10
        Me.chkFlaPrtNfFrete.Tag = "FlaPrtNfFrete|0|1"
        Me.chkFlaPrtNfFrete.Text = "Imprimir dados do frete"
        Me.chkFlaPrtNfFrete.UseVisualStyleBackColor = True
        '
        'chkFlaPrtFreCanh
        '
        Me.chkFlaPrtFreCanh.AutoSize = True
        Me.chkFlaPrtFreCanh.Location = New System.Drawing.Point(12, 230)
        Me.chkFlaPrtFreCanh.Name = "chkFlaPrtFreCanh"
        Me.chkFlaPrtFreCanh.TabIndex = 11
        Me.chkFlaPrtFreCanh.Tag = "FlaPrtFreCanh|0|1"
        Me.chkFlaPrtFreCanh.Text = "Canhoto em modo paisagem"
        Me.chkFlaPrtFreCanh.UseVisualStyleBackColor = True
        '
        'chkFlaPrtDtaSai
        '
        Me.chkFlaPrtDtaSai.AutoSize = True
        Me.chkFlaPrtDtaSai.Location = New System.Drawing.Point(12, 257)
        Me.chkFlaPrtDtaSai.Name = "chkFlaPrtDtaSai"
        Me.chkFlaPrtDtaSai.TabIndex = 12
        Me.chkFlaPrtDtaSai.Tag = "FlaPrtDtaSai|1|1"
        Me.chkFlaPrtDtaSai.Text = "Imprimir data de saída"
        Me.chkFlaPrtDtaSai.UseVisualStyleBackColor = True
        '
        'chkFlaPrtDadAdic
        '
        Me.chkFlaPrtDadAdic.AutoSize = True
        Me.chkFlaPrtDadAdic.Location = New System.Drawing.Point(12, 284)
        Me.chkFlaPrtDadAdic.Name = "chkFlaPrtDadAdic"
        Me.chkFlaPrtDadAdic.TabIndex = 13
        Me.chkFlaPrtDadAdic.Tag = "FlaPrtDadAdic|0|1"
        Me.chkFlaPrtDadAdic.Text = "Imprimir dados adicionais do item"
        Me.chkFlaPrtDadAdic.UseVisualStyleBackColor = True
        '
        'chkFlaPrtSysRod
        '
        Me.chkFlaPrtSysRod.AutoSize = True
        Me.chkFlaPrtSysRod.Location = New System.Drawing.Point(12, 311)
        Me.chkFlaPrtSysRod.Name = "chkFlaPrtSysRod"
        Me.chkFlaPrtSysRod.TabIndex = 14
        Me.chkFlaPrtSysRod.Tag = "FlaPrtSysRod|1|1"
        Me.chkFlaPrtSysRod.Text = "Imprimir rodapé do emissor"
        Me.chkFlaPrtSysRod.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.lblNFCe_Path)
        Me.TabPage5.Controls.Add(Me.txtNFCe_Path)
        Me.TabPage5.Controls.Add(Me.lblNFCeTipAmb)
        Me.TabPage5.Controls.Add(Me.cboNFCeTipAmb)
        Me.TabPage5.Controls.Add(Me.lblNFCeVersao)
        Me.TabPage5.Controls.Add(Me.cboNFCeVersao)
        Me.TabPage5.Controls.Add(Me.lblNFCeUF)
        Me.TabPage5.Controls.Add(Me.cboNFCeUF)
        Me.TabPage5.Controls.Add(Me.lblCert_NFCe)
        Me.TabPage5.Controls.Add(Me.cboCert_NFCe)
        Me.TabPage5.Controls.Add(Me.lblIdToken)
        Me.TabPage5.Controls.Add(Me.txtIdToken)
        Me.TabPage5.Controls.Add(Me.lblCSC)
        Me.TabPage5.Controls.Add(Me.txtCSC)
        Me.TabPage5.Controls.Add(Me.lblNFCeRecepcao)
        Me.TabPage5.Controls.Add(Me.txtNFCeRecepcao)
        Me.TabPage5.Controls.Add(Me.lblNFCeRetRecepcao)
        Me.TabPage5.Controls.Add(Me.txtNFCeRetRecepcao)
        Me.TabPage5.Controls.Add(Me.lblNFCeRecepcaoEvento)
        Me.TabPage5.Controls.Add(Me.txtNFCeRecepcaoEvento)
        Me.TabPage5.Controls.Add(Me.lblNFCeInutilizacao)
        Me.TabPage5.Controls.Add(Me.txtNFCeInutilizacao)
        Me.TabPage5.Controls.Add(Me.lblNFCeConsultaQRCode)
        Me.TabPage5.Controls.Add(Me.txtNFCeConsultaQRCode)
        Me.TabPage5.Controls.Add(Me.lblNFCeConsultaNFCe)
        Me.TabPage5.Controls.Add(Me.txtNFCeConsultaNFCe)
        Me.TabPage5.Controls.Add(Me.lblModImpressora)
        Me.TabPage5.Controls.Add(Me.cboModImpressora)
        Me.TabPage5.Controls.Add(Me.lblPrtPort)
        Me.TabPage5.Controls.Add(Me.txtPrtPort)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(652, 444)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "NFC-e"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'lblNFCe_Path
        '
        Me.lblNFCe_Path.AutoSize = True
        Me.lblNFCe_Path.Location = New System.Drawing.Point(9, 15)
        Me.lblNFCe_Path.Name = "lblNFCe_Path"
        Me.lblNFCe_Path.TabIndex = 0
        Me.lblNFCe_Path.Text = "Pasta dos arquivos XML"
        '
        'txtNFCe_Path
        '
        Me.txtNFCe_Path.Location = New System.Drawing.Point(215, 12)
        Me.txtNFCe_Path.Name = "txtNFCe_Path"
        Me.txtNFCe_Path.Size = New System.Drawing.Size(300, 20)
        Me.txtNFCe_Path.TabIndex = 1
        Me.txtNFCe_Path.Tag = "NFCe_Path|C:\SyroLix"
        '
        'lblNFCeTipAmb
        '
        Me.lblNFCeTipAmb.AutoSize = True
        Me.lblNFCeTipAmb.Location = New System.Drawing.Point(9, 42)
        Me.lblNFCeTipAmb.Name = "lblNFCeTipAmb"
        Me.lblNFCeTipAmb.TabIndex = 2
        Me.lblNFCeTipAmb.Text = "Ambiente (1-Produção, 2-Homologação)"
        '
        'cboNFCeTipAmb
        '
        Me.cboNFCeTipAmb.Location = New System.Drawing.Point(215, 39)
        Me.cboNFCeTipAmb.Items.AddRange(New Object() {"1", "2"})
        Me.cboNFCeTipAmb.Name = "cboNFCeTipAmb"
        Me.cboNFCeTipAmb.Size = New System.Drawing.Size(60, 20)
        Me.cboNFCeTipAmb.TabIndex = 3
        Me.cboNFCeTipAmb.Tag = "NFCeTipAmb|2"
        '
        'lblNFCeVersao
        '
        Me.lblNFCeVersao.AutoSize = True
        Me.lblNFCeVersao.Location = New System.Drawing.Point(9, 69)
        Me.lblNFCeVersao.Name = "lblNFCeVersao"
        Me.lblNFCeVersao.TabIndex = 4
        Me.lblNFCeVersao.Text = "Versão do leiaute"
        '
        'cboNFCeVersao
        '
        Me.cboNFCeVersao.Location = New System.Drawing.Point(215, 66)
        Me.cboNFCeVersao.Items.AddRange(New Object() {"2.00", "3.10", "4.00"})
        Me.cboNFCeVersao.Name = "cboNFCeVersao"
        Me.cboNFCeVersao.Size = New System.Drawing.Size(60, 20)
        Me.cboNFCeVersao.TabIndex = 5
        Me.cboNFCeVersao.Tag = "NFCeVersao|4.00"
        '
        'lblNFCeUF
        '
        Me.lblNFCeUF.AutoSize = True
        Me.lblNFCeUF.Location = New System.Drawing.Point(9, 96)
        Me.lblNFCeUF.Name = "lblNFCeUF"
        Me.lblNFCeUF.TabIndex = 6
        Me.lblNFCeUF.Text = "UF / Autorizador"
        '
        'cboNFCeUF
        '
        Me.cboNFCeUF.Location = New System.Drawing.Point(215, 93)
        Me.cboNFCeUF.Items.AddRange(New Object() {"AC", "AL", "AM", "AP", "BA", "CE", "DF", "ES", "GO", "MA", "MG", "MS", "MT", "PA", "PB", "PE", "PI", "PR", "RJ", "RN", "RO", "RR", "RS", "SC", "SE", "SP", "TO", "SVAN", "SVRS"})
        Me.cboNFCeUF.Name = "cboNFCeUF"
        Me.cboNFCeUF.Size = New System.Drawing.Size(80, 20)
        Me.cboNFCeUF.TabIndex = 7
        Me.cboNFCeUF.Tag = "NFCeUF|"
        '
        'lblCert_NFCe
        '
        Me.lblCert_NFCe.AutoSize = True
        Me.lblCert_NFCe.Location = New System.Drawing.Point(9, 123)
        Me.lblCert_NFCe.Name = "lblCert_NFCe"
        Me.lblCert_NFCe.TabIndex = 8
        Me.lblCert_NFCe.Text = "Certificado digital (nº de série)"
        '
        'cboCert_NFCe
        '
        Me.cboCert_NFCe.Location = New System.Drawing.Point(215, 120)
        Me.cboCert_NFCe.Name = "cboCert_NFCe"
        Me.cboCert_NFCe.Size = New System.Drawing.Size(420, 20)
        Me.cboCert_NFCe.TabIndex = 9
        Me.cboCert_NFCe.Tag = "cert_NFCe|"
        '
        'lblIdToken
        '
        Me.lblIdToken.AutoSize = True
        Me.lblIdToken.Location = New System.Drawing.Point(9, 150)
        Me.lblIdToken.Name = "lblIdToken"
        Me.lblIdToken.TabIndex = 10
        Me.lblIdToken.Text = "Identificador do CSC"
        '
        'txtIdToken
        '
        Me.txtIdToken.Location = New System.Drawing.Point(215, 147)
        Me.txtIdToken.Name = "txtIdToken"
        Me.txtIdToken.Size = New System.Drawing.Size(80, 20)
        Me.txtIdToken.TabIndex = 11
        Me.txtIdToken.Tag = "IdToken|000001"
        '
        'lblCSC
        '
        Me.lblCSC.AutoSize = True
        Me.lblCSC.Location = New System.Drawing.Point(9, 177)
        Me.lblCSC.Name = "lblCSC"
        Me.lblCSC.TabIndex = 12
        Me.lblCSC.Text = "Código de segurança (CSC)"
        '
        'txtCSC
        '
        Me.txtCSC.Location = New System.Drawing.Point(215, 174)
        Me.txtCSC.Name = "txtCSC"
        Me.txtCSC.Size = New System.Drawing.Size(300, 20)
        Me.txtCSC.TabIndex = 13
        Me.txtCSC.Tag = "CSC|00000000-0000-0000-0000-000000000000"
        '
        'lblNFCeRecepcao
        '
        Me.lblNFCeRecepcao.AutoSize = True
        Me.lblNFCeRecepcao.Location = New System.Drawing.Point(9, 204)
        Me.lblNFCeRecepcao.Name = "lblNFCeRecepcao"
        Me.lblNFCeRecepcao.TabIndex = 14
        Me.lblNFCeRecepcao.Text = "Autorização"
        '
        'txtNFCeRecepcao
        '
        Me.txtNFCeRecepcao.Location = New System.Drawing.Point(215, 201)
        Me.txtNFCeRecepcao.Name = "txtNFCeRecepcao"
        Me.txtNFCeRecepcao.Size = New System.Drawing.Size(420, 20)
        Me.txtNFCeRecepcao.TabIndex = 15
        Me.txtNFCeRecepcao.Tag = "NFCeRecepcao|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRecepcao2.asmx"
        '
        'lblNFCeRetRecepcao
        '
        Me.lblNFCeRetRecepcao.AutoSize = True
        Me.lblNFCeRetRecepcao.Location = New System.Drawing.Point(9, 231)
        Me.lblNFCeRetRecepcao.Name = "lblNFCeRetRecepcao"
        Me.lblNFCeRetRecepcao.TabIndex = 16
        Me.lblNFCeRetRecepcao.Text = "Retorno da autorização"
        '
        'txtNFCeRetRecepcao
        '
        Me.txtNFCeRetRecepcao.Location = New System.Drawing.Point(215, 228)
        Me.txtNFCeRetRecepcao.Name = "txtNFCeRetRecepcao"
        Me.txtNFCeRetRecepcao.Size = New System.Drawing.Size(420, 20)
        Me.txtNFCeRetRecepcao.TabIndex = 17
        Me.txtNFCeRetRecepcao.Tag = "NFCeRetRecepcao|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeRetRecepcao2.asmx"
        '
        'lblNFCeRecepcaoEvento
        '
        Me.lblNFCeRecepcaoEvento.AutoSize = True
        Me.lblNFCeRecepcaoEvento.Location = New System.Drawing.Point(9, 258)
        Me.lblNFCeRecepcaoEvento.Name = "lblNFCeRecepcaoEvento"
        Me.lblNFCeRecepcaoEvento.TabIndex = 18
        Me.lblNFCeRecepcaoEvento.Text = "Eventos"
        '
        'txtNFCeRecepcaoEvento
        '
        Me.txtNFCeRecepcaoEvento.Location = New System.Drawing.Point(215, 255)
        Me.txtNFCeRecepcaoEvento.Name = "txtNFCeRecepcaoEvento"
        Me.txtNFCeRecepcaoEvento.Size = New System.Drawing.Size(420, 20)
        Me.txtNFCeRecepcaoEvento.TabIndex = 19
        Me.txtNFCeRecepcaoEvento.Tag = "NFCeRecepcaoEvento|https://homologacao.nfce.fazenda.sp.gov.br/ws/recepcaoevento.asmx"
        '
        'lblNFCeInutilizacao
        '
        Me.lblNFCeInutilizacao.AutoSize = True
        Me.lblNFCeInutilizacao.Location = New System.Drawing.Point(9, 285)
        Me.lblNFCeInutilizacao.Name = "lblNFCeInutilizacao"
        Me.lblNFCeInutilizacao.TabIndex = 20
        Me.lblNFCeInutilizacao.Text = "Inutilização"
        '
        'txtNFCeInutilizacao
        '
        Me.txtNFCeInutilizacao.Location = New System.Drawing.Point(215, 282)
        Me.txtNFCeInutilizacao.Name = "txtNFCeInutilizacao"
        Me.txtNFCeInutilizacao.Size = New System.Drawing.Size(420, 20)
        Me.txtNFCeInutilizacao.TabIndex = 21
        Me.txtNFCeInutilizacao.Tag = "NFCeInutilizacao|https://homologacao.nfe.fazenda.sp.gov.br/nfeweb/services/NfeInutilizacao2.asmx"
        '
        'lblNFCeConsultaQRCode
        '
        Me.lblNFCeConsultaQRCode.AutoSize = True
        Me.lblNFCeConsultaQRCode.Location = New System.Drawing.Point(9, 312)
        Me.lblNFCeConsultaQRCode.Name = "lblNFCeConsultaQRCode"
        Me.lblNFCeConsultaQRCode.TabIndex = 22
        Me.lblNFCeConsultaQRCode.Text = "Consulta QR Code"
        '
        'txtNFCeConsultaQRCode
        '
        Me.txtNFCeConsultaQRCode.Location = New System.Drawing.Point(215, 309)
        Me.txtNFCeConsultaQRCode.Name = "txtNFCeConsultaQRCode"
        Me.txtNFCeConsultaQRCode.Size = New System.Drawing.Size(420, 20)
        Me.txtNFCeConsultaQRCode.TabIndex = 23
        Me.txtNFCeConsultaQRCode.Tag = "NFCeConsultaQRCode|https://www.homologacao.nfce.fazenda.sp.gov.br/NFCeConsultaPublica/Paginas/ConsultaQRCode.aspx"
        '
        'lblNFCeConsultaNFCe
        '
        Me.lblNFCeConsultaNFCe.AutoSize = True
        Me.lblNFCeConsultaNFCe.Location = New System.Drawing.Point(9, 339)
        Me.lblNFCeConsultaNFCe.Name = "lblNFCeConsultaNFCe"
        Me.lblNFCeConsultaNFCe.TabIndex = 24
        Me.lblNFCeConsultaNFCe.Text = "Consulta pela chave"
        '
        'txtNFCeConsultaNFCe
        '
        Me.txtNFCeConsultaNFCe.Location = New System.Drawing.Point(215, 336)
        Me.txtNFCeConsultaNFCe.Name = "txtNFCeConsultaNFCe"
        Me.txtNFCeConsultaNFCe.Size = New System.Drawing.Size(420, 20)
        Me.txtNFCeConsultaNFCe.TabIndex = 25
        Me.txtNFCeConsultaNFCe.Tag = "NFCeConsultaNFCe|https://homologacao.nfe.fazenda.sp.gov.br/ConsultaNFe/consulta/publica/ConsultarNFe.aspx"
        '
        'lblModImpressora
        '
        Me.lblModImpressora.AutoSize = True
        Me.lblModImpressora.Location = New System.Drawing.Point(9, 366)
        Me.lblModImpressora.Name = "lblModImpressora"
        Me.lblModImpressora.TabIndex = 26
        Me.lblModImpressora.Text = "Impressora (1,2-ESC/POS, 3-Windows)"
        '
        'cboModImpressora
        '
        Me.cboModImpressora.Location = New System.Drawing.Point(215, 363)
        Me.cboModImpressora.Items.AddRange(New Object() {"1", "2", "3"})
        Me.cboModImpressora.Name = "cboModImpressora"
        Me.cboModImpressora.Size = New System.Drawing.Size(60, 20)
        Me.cboModImpressora.TabIndex = 27
        Me.cboModImpressora.Tag = "ModImpressora|3"
        '
        'lblPrtPort
        '
        Me.lblPrtPort.AutoSize = True
        Me.lblPrtPort.Location = New System.Drawing.Point(9, 393)
        Me.lblPrtPort.Name = "lblPrtPort"
        Me.lblPrtPort.TabIndex = 28
        Me.lblPrtPort.Text = "Porta / nome da impressora"
        '
        'txtPrtPort
        '
        Me.txtPrtPort.Location = New System.Drawing.Point(215, 390)
        Me.txtPrtPort.Name = "txtPrtPort"
        Me.txtPrtPort.Size = New System.Drawing.Size(300, 20)
        Me.txtPrtPort.TabIndex = 29
        Me.txtPrtPort.Tag = "PrtPort|"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(516, 490)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(75, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "&Gravar"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancela
        '
        Me.cmdCancela.Location = New System.Drawing.Point(597, 490)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancela.TabIndex = 2
        Me.cmdCancela.Text = "&Cancelar"
        Me.cmdCancela.UseVisualStyleBackColor = True
        '
        'frmParametro
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancela
        Me.ClientSize = New System.Drawing.Size(684, 527)
        Me.Controls.Add(Me.cmdCancela)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParametro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parâmetros de NFe"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents lblPathPDF As System.Windows.Forms.Label
    Friend WithEvents txtPathPDF As System.Windows.Forms.TextBox
    Friend WithEvents lblTipAmb As System.Windows.Forms.Label
    Friend WithEvents cboTipAmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblVersao As System.Windows.Forms.Label
    Friend WithEvents cboVersao As System.Windows.Forms.ComboBox
    Friend WithEvents lblUF As System.Windows.Forms.Label
    Friend WithEvents cboUF As System.Windows.Forms.ComboBox
    Friend WithEvents lblCert As System.Windows.Forms.Label
    Friend WithEvents cboCert As System.Windows.Forms.ComboBox
    Friend WithEvents chkModoDebug As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lblNfeRecepcao As System.Windows.Forms.Label
    Friend WithEvents txtNfeRecepcao As System.Windows.Forms.TextBox
    Friend WithEvents lblNfeRetRecepcao As System.Windows.Forms.Label
    Friend WithEvents txtNfeRetRecepcao As System.Windows.Forms.TextBox
    Friend WithEvents lblNfeConsulta As System.Windows.Forms.Label
    Friend WithEvents txtNfeConsulta As System.Windows.Forms.TextBox
    Friend WithEvents lblNfeInutilizacao As System.Windows.Forms.Label
    Friend WithEvents txtNfeInutilizacao As System.Windows.Forms.TextBox
    Friend WithEvents lblRecepcaoEvento As System.Windows.Forms.Label
    Friend WithEvents txtRecepcaoEvento As System.Windows.Forms.TextBox
    Friend WithEvents lblNfeRecepcao_SCAN As System.Windows.Forms.Label
    Friend WithEvents txtNfeRecepcao_SCAN As System.Windows.Forms.TextBox
    Friend WithEvents lblNfeRetRecepcao_SCAN As System.Windows.Forms.Label
    Friend WithEvents txtNfeRetRecepcao_SCAN As System.Windows.Forms.TextBox
    Friend WithEvents lblNfeConsulta_SCAN As System.Windows.Forms.Label
    Friend WithEvents txtNfeConsulta_SCAN As System.Windows.Forms.TextBox
    Friend WithEvents lblRecepcaoEvento_SCAN As System.Windows.Forms.Label
    Friend WithEvents txtRecepcaoEvento_SCAN As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblSMTP_SERVER As System.Windows.Forms.Label
    Friend WithEvents txtSMTP_SERVER As System.Windows.Forms.TextBox
    Friend WithEvents lblSMTP_PORT As System.Windows.Forms.Label
    Friend WithEvents txtSMTP_PORT As System.Windows.Forms.TextBox
    Friend WithEvents lblSMTP_LOGIN As System.Windows.Forms.Label
    Friend WithEvents txtSMTP_LOGIN As System.Windows.Forms.TextBox
    Friend WithEvents lblSMTP_SENHA As System.Windows.Forms.Label
    Friend WithEvents txtSMTP_SENHA As System.Windows.Forms.TextBox
    Friend WithEvents lblEMAIL_FROM As System.Windows.Forms.Label
    Friend WithEvents txtEMAIL_FROM As System.Windows.Forms.TextBox
    Friend WithEvents chkSMTP_SSL As System.Windows.Forms.CheckBox
    Friend WithEvents chkSMTP_Outlook As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkPrintPreview As System.Windows.Forms.CheckBox
    Friend WithEvents lblMargTop As System.Windows.Forms.Label
    Friend WithEvents txtMargTop As System.Windows.Forms.TextBox
    Friend WithEvents lblMargEsq As System.Windows.Forms.Label
    Friend WithEvents txtMargEsq As System.Windows.Forms.TextBox
    Friend WithEvents lblDecQtde As System.Windows.Forms.Label
    Friend WithEvents txtDecQtde As System.Windows.Forms.TextBox
    Friend WithEvents chkFlaImpFatura As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaFaturaVista As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaImpDescricao As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaPrtNfFrete As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaPrtFreCanh As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaPrtDtaSai As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaPrtDadAdic As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlaPrtSysRod As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents lblNFCe_Path As System.Windows.Forms.Label
    Friend WithEvents txtNFCe_Path As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeTipAmb As System.Windows.Forms.Label
    Friend WithEvents cboNFCeTipAmb As System.Windows.Forms.ComboBox
    Friend WithEvents lblNFCeVersao As System.Windows.Forms.Label
    Friend WithEvents cboNFCeVersao As System.Windows.Forms.ComboBox
    Friend WithEvents lblNFCeUF As System.Windows.Forms.Label
    Friend WithEvents cboNFCeUF As System.Windows.Forms.ComboBox
    Friend WithEvents lblCert_NFCe As System.Windows.Forms.Label
    Friend WithEvents cboCert_NFCe As System.Windows.Forms.ComboBox
    Friend WithEvents lblIdToken As System.Windows.Forms.Label
    Friend WithEvents txtIdToken As System.Windows.Forms.TextBox
    Friend WithEvents lblCSC As System.Windows.Forms.Label
    Friend WithEvents txtCSC As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeRecepcao As System.Windows.Forms.Label
    Friend WithEvents txtNFCeRecepcao As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeRetRecepcao As System.Windows.Forms.Label
    Friend WithEvents txtNFCeRetRecepcao As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeRecepcaoEvento As System.Windows.Forms.Label
    Friend WithEvents txtNFCeRecepcaoEvento As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeInutilizacao As System.Windows.Forms.Label
    Friend WithEvents txtNFCeInutilizacao As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeConsultaQRCode As System.Windows.Forms.Label
    Friend WithEvents txtNFCeConsultaQRCode As System.Windows.Forms.TextBox
    Friend WithEvents lblNFCeConsultaNFCe As System.Windows.Forms.Label
    Friend WithEvents txtNFCeConsultaNFCe As System.Windows.Forms.TextBox
    Friend WithEvents lblModImpressora As System.Windows.Forms.Label
    Friend WithEvents cboModImpressora As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrtPort As System.Windows.Forms.Label
    Friend WithEvents txtPrtPort As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancela As System.Windows.Forms.Button
End Class
