Partial Class frmMainNFE
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the MDI form designer
    'It can be modified using the MDI form designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainNFE))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.MnuEstoque = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovNotVenda = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovInuNFe = New System.Windows.Forms.ToolStripMenuItem()
        Me.munMovGeraArqLote = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuFimSim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFimLogout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabEmpresa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdmParNFe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdmResCertificado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabClaFis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabImpIBPT = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabNatOpr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCadProduto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTabCliente = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabTransp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabUsu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSegAltSenha = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAdmBackup = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAdmExpSint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAdmImp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLista = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArrangeIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SobreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicençaDeUsoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoupdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrEspera = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.mnuMovLimNFe = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEstoque, Me.mnuTab, Me.mnuAdm, Me.mnuLista, Me.WindowsMenu, Me.AjudaToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.MdiWindowListItem = Me.WindowsMenu
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(895, 24)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'MnuEstoque
        '
        Me.MnuEstoque.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMovNotVenda, Me.mnuMovInuNFe, Me.munMovGeraArqLote, Me.ToolStripMenuItem3, Me.MnuFimSim, Me.mnuFimLogout})
        Me.MnuEstoque.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.MnuEstoque.Name = "MnuEstoque"
        Me.MnuEstoque.Size = New System.Drawing.Size(81, 20)
        Me.MnuEstoque.Text = "&Movimento"
        '
        'mnuMovNotVenda
        '
        Me.mnuMovNotVenda.Image = CType(resources.GetObject("mnuMovNotVenda.Image"), System.Drawing.Image)
        Me.mnuMovNotVenda.Name = "mnuMovNotVenda"
        Me.mnuMovNotVenda.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuMovNotVenda.Size = New System.Drawing.Size(226, 22)
        Me.mnuMovNotVenda.Tag = "VDA"
        Me.mnuMovNotVenda.Text = "Nota Fiscal de venda"
        '
        'mnuMovInuNFe
        '
        Me.mnuMovInuNFe.Image = CType(resources.GetObject("mnuMovInuNFe.Image"), System.Drawing.Image)
        Me.mnuMovInuNFe.Name = "mnuMovInuNFe"
        Me.mnuMovInuNFe.Size = New System.Drawing.Size(226, 22)
        Me.mnuMovInuNFe.Tag = "VDA"
        Me.mnuMovInuNFe.Text = "Inutilização de NFe"
        '
        'munMovGeraArqLote
        '
        Me.munMovGeraArqLote.Name = "munMovGeraArqLote"
        Me.munMovGeraArqLote.Size = New System.Drawing.Size(226, 22)
        Me.munMovGeraArqLote.Text = "Gera arquivo Contador"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(223, 6)
        '
        'MnuFimSim
        '
        Me.MnuFimSim.Name = "MnuFimSim"
        Me.MnuFimSim.Size = New System.Drawing.Size(226, 22)
        Me.MnuFimSim.Text = "Sair do Sistema"
        '
        'mnuFimLogout
        '
        Me.mnuFimLogout.Name = "mnuFimLogout"
        Me.mnuFimLogout.Size = New System.Drawing.Size(226, 22)
        Me.mnuFimLogout.Text = "Logout"
        '
        'mnuTab
        '
        Me.mnuTab.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTabEmpresa, Me.mnuAdmParNFe, Me.mnuAdmResCertificado, Me.mnuTabClaFis, Me.mnuTabImpIBPT, Me.mnuTabNatOpr, Me.mnuCadProduto, Me.ToolStripMenuItem1, Me.mnuTabCliente, Me.mnuTabTransp})
        Me.mnuTab.Name = "mnuTab"
        Me.mnuTab.Size = New System.Drawing.Size(58, 20)
        Me.mnuTab.Text = "&Tabelas"
        '
        'mnuTabEmpresa
        '
        Me.mnuTabEmpresa.Name = "mnuTabEmpresa"
        Me.mnuTabEmpresa.Size = New System.Drawing.Size(247, 22)
        Me.mnuTabEmpresa.Text = "1 - Cadastra Empresa"
        '
        'mnuAdmParNFe
        '
        Me.mnuAdmParNFe.Name = "mnuAdmParNFe"
        Me.mnuAdmParNFe.Size = New System.Drawing.Size(247, 22)
        Me.mnuAdmParNFe.Text = "2 - Parametros NFe"
        '
        'mnuAdmResCertificado
        '
        Me.mnuAdmResCertificado.Name = "mnuAdmResCertificado"
        Me.mnuAdmResCertificado.Size = New System.Drawing.Size(247, 22)
        Me.mnuAdmResCertificado.Text = "      Resetar Certificado Digital"
        '
        'mnuTabClaFis
        '
        Me.mnuTabClaFis.Name = "mnuTabClaFis"
        Me.mnuTabClaFis.Size = New System.Drawing.Size(247, 22)
        Me.mnuTabClaFis.Text = "3 - Classificação Fiscal"
        '
        'mnuTabImpIBPT
        '
        Me.mnuTabImpIBPT.Name = "mnuTabImpIBPT"
        Me.mnuTabImpIBPT.Size = New System.Drawing.Size(247, 22)
        Me.mnuTabImpIBPT.Text = "      Importa Tabela IBPT"
        '
        'mnuTabNatOpr
        '
        Me.mnuTabNatOpr.Name = "mnuTabNatOpr"
        Me.mnuTabNatOpr.Size = New System.Drawing.Size(247, 22)
        Me.mnuTabNatOpr.Text = "4 - Natureza de operação (CFOP)"
        '
        'mnuCadProduto
        '
        Me.mnuCadProduto.Name = "mnuCadProduto"
        Me.mnuCadProduto.Size = New System.Drawing.Size(247, 22)
        Me.mnuCadProduto.Text = "5 - Produtos"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(244, 6)
        '
        'mnuTabCliente
        '
        Me.mnuTabCliente.Name = "mnuTabCliente"
        Me.mnuTabCliente.Size = New System.Drawing.Size(247, 22)
        Me.mnuTabCliente.Text = "Clientes"
        '
        'mnuTabTransp
        '
        Me.mnuTabTransp.Name = "mnuTabTransp"
        Me.mnuTabTransp.Size = New System.Drawing.Size(247, 22)
        Me.mnuTabTransp.Text = "Transportadora"
        '
        'mnuAdm
        '
        Me.mnuAdm.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTabUsu, Me.mnuSegAltSenha, Me.ToolStripMenuItem13, Me.mnuAdmBackup, Me.ToolStripSeparator1, Me.mnuAdmExpSint, Me.mnuAdmImp, Me.mnuMovLimNFe})
        Me.mnuAdm.Name = "mnuAdm"
        Me.mnuAdm.Size = New System.Drawing.Size(95, 20)
        Me.mnuAdm.Text = "Administrador"
        '
        'mnuTabUsu
        '
        Me.mnuTabUsu.Name = "mnuTabUsu"
        Me.mnuTabUsu.Size = New System.Drawing.Size(241, 22)
        Me.mnuTabUsu.Tag = "HAB"
        Me.mnuTabUsu.Text = "Usuários"
        '
        'mnuSegAltSenha
        '
        Me.mnuSegAltSenha.Name = "mnuSegAltSenha"
        Me.mnuSegAltSenha.Size = New System.Drawing.Size(241, 22)
        Me.mnuSegAltSenha.Text = "Alterar a senha"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(238, 6)
        '
        'mnuAdmBackup
        '
        Me.mnuAdmBackup.Name = "mnuAdmBackup"
        Me.mnuAdmBackup.Size = New System.Drawing.Size(241, 22)
        Me.mnuAdmBackup.Text = "Backup"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(238, 6)
        '
        'mnuAdmExpSint
        '
        Me.mnuAdmExpSint.Name = "mnuAdmExpSint"
        Me.mnuAdmExpSint.Size = New System.Drawing.Size(241, 22)
        Me.mnuAdmExpSint.Tag = "ADM"
        Me.mnuAdmExpSint.Text = "Exporta Nota Fiscal - Sintegra"
        '
        'mnuAdmImp
        '
        Me.mnuAdmImp.Name = "mnuAdmImp"
        Me.mnuAdmImp.Size = New System.Drawing.Size(241, 22)
        Me.mnuAdmImp.Text = "Importa NFe (Arquivo XML)"
        '
        'mnuLista
        '
        Me.mnuLista.Name = "mnuLista"
        Me.mnuLista.Size = New System.Drawing.Size(68, 20)
        Me.mnuLista.Text = "Listagens"
        Me.mnuLista.Visible = False
        '
        'WindowsMenu
        '
        Me.WindowsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadeToolStripMenuItem, Me.TileVerticalToolStripMenuItem, Me.TileHorizontalToolStripMenuItem, Me.CloseAllToolStripMenuItem, Me.ArrangeIconsToolStripMenuItem})
        Me.WindowsMenu.Name = "WindowsMenu"
        Me.WindowsMenu.Size = New System.Drawing.Size(68, 20)
        Me.WindowsMenu.Text = "&Windows"
        '
        'CascadeToolStripMenuItem
        '
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        Me.CascadeToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.CascadeToolStripMenuItem.Text = "&Cascade"
        '
        'TileVerticalToolStripMenuItem
        '
        Me.TileVerticalToolStripMenuItem.Name = "TileVerticalToolStripMenuItem"
        Me.TileVerticalToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.TileVerticalToolStripMenuItem.Text = "Tile &Vertical"
        '
        'TileHorizontalToolStripMenuItem
        '
        Me.TileHorizontalToolStripMenuItem.Name = "TileHorizontalToolStripMenuItem"
        Me.TileHorizontalToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.TileHorizontalToolStripMenuItem.Text = "Tile &Horizontal"
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.CloseAllToolStripMenuItem.Text = "C&lose All"
        '
        'ArrangeIconsToolStripMenuItem
        '
        Me.ArrangeIconsToolStripMenuItem.Name = "ArrangeIconsToolStripMenuItem"
        Me.ArrangeIconsToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.ArrangeIconsToolStripMenuItem.Text = "&Arrange Icons"
        '
        'AjudaToolStripMenuItem
        '
        Me.AjudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SobreToolStripMenuItem, Me.LicençaDeUsoToolStripMenuItem, Me.ToolStripMenuItem2, Me.AutoupdateToolStripMenuItem})
        Me.AjudaToolStripMenuItem.Name = "AjudaToolStripMenuItem"
        Me.AjudaToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.AjudaToolStripMenuItem.Text = "Ajuda"
        '
        'SobreToolStripMenuItem
        '
        Me.SobreToolStripMenuItem.Name = "SobreToolStripMenuItem"
        Me.SobreToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.SobreToolStripMenuItem.Text = "Sobre"
        '
        'LicençaDeUsoToolStripMenuItem
        '
        Me.LicençaDeUsoToolStripMenuItem.Name = "LicençaDeUsoToolStripMenuItem"
        Me.LicençaDeUsoToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.LicençaDeUsoToolStripMenuItem.Text = "Licença de uso"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(173, 6)
        '
        'AutoupdateToolStripMenuItem
        '
        Me.AutoupdateToolStripMenuItem.Name = "AutoupdateToolStripMenuItem"
        Me.AutoupdateToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.AutoupdateToolStripMenuItem.Text = "Verifica Atualização"
        '
        'tmrEspera
        '
        Me.tmrEspera.Interval = 30
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'mnuMovLimNFe
        '
        Me.mnuMovLimNFe.Name = "mnuMovLimNFe"
        Me.mnuMovLimNFe.Size = New System.Drawing.Size(241, 22)
        Me.mnuMovLimNFe.Text = "Limpar e compactar NFe antigo"
        '
        'frmMainNFE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(895, 663)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "frmMainNFE"
        Me.Text = "SydeVik - Nota Fiscal Eletrônica"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
