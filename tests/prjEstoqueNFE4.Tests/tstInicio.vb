''' <summary>
''' The start of the program (splash, login, database, company and licence, menus) and
''' the menu jobs Logout and Sair, driven as a user does: the main window opens, the login dialog
''' is answered, menu items are clicked.
''' </summary>
Public Class tstInicio
    Implements IClassFixture(Of clsBaseTeste)

    Private Const mcSemLicenca As String = "Você não tem licença para usar este software, ele trabalhará de forma limitada"

    Private mBase As clsBaseTeste

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
        mBase.mAoLogin = Nothing
    End Sub

    ''' <summary>sa with the right password: the main window (maximised by its designer; without a window manager Xvfb keeps it Normal), every menu enabled, the company loaded, no key → limited mode.</summary>
    <Fact>
    Public Sub Entrada_SenhaCerta_JanelaPrincipalComMenusDoSaEModoLimitado()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)

        Assert.True(mBase.gFunEspera(Function() Not prjEstoqueNFE4.My.MyProject.Forms.frmEntra.Visible))
        mBase.gSubExecuta(Sub()
                              Assert.True(lcMain.Visible)
                              Assert.True(lcMain.MenuStrip.Enabled)
                              Assert.True(lcMain.mnuMovNotVenda.Enabled And lcMain.mnuMovInuNFe.Enabled And lcMain.mnuTabUsu.Enabled And lcMain.mnuAdmExpSint.Enabled)
                              Assert.Equal(ConnectionState.Open, gdbsys.State)
                              Assert.Equal(0, gnSeqUsu)
                              Assert.Equal(CInt(mBase.gFunLeValor("SELECT MIN(SeqReg) FROM SysEmpresa")), gnSeqEmp)
                              Assert.Equal(If(mBase.gFunLeValor("SELECT DocCGC FROM SysEmpresa WHERE SeqReg = " & gnSeqEmp), ""), gsCNPJEmp)
                              Assert.Equal("", gsChaveProd)
                              Assert.True(gnLicVencida)
                          End Sub)
        Assert.Equal({mcSemLicenca}, mBase.mMensagens)
        Assert.Equal("sa", mBase.gFunLeValor("SELECT UserID FROM SysLogAcesso WHERE DtaSai IS NULL"))
    End Sub

    ''' <summary>A key that does not decode for the company is no licence: limited mode and the key is cleared.</summary>
    <Fact>
    Public Sub Licenca_ChaveQueNaoAbre_ModoLimitadoEApagaAChave()
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = @p0, ChaveProd = @p1", "11222333000181", "CHAVE-QUE-NAO-E-CHAVE")

        mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)

        mBase.gSubExecuta(Sub()
                              Assert.Equal("11222333000181", gsCNPJEmp)
                              Assert.True(gnLicVencida)
                          End Sub)
        Assert.Equal({mcSemLicenca}, mBase.mMensagens)
        Assert.Equal("", mBase.gFunLeValor("SELECT ChaveProd FROM SysEmpresa WHERE DocCGC = '11222333000181'"))
    End Sub

    ''' <summary>A wrong password: the server's refusal is shown and the open fails (with vRet False the code then ends the program).</summary>
    <Fact>
    Public Sub Entrada_SenhaErrada_MostraARecusaDoServidor()
        Assert.False(mBase.gFunEntra("sa", mBase.mSenhaSa & "x", True))

        ' The server's message for error 18456, as Mono's SqlClient gives it.
        Assert.StartsWith("Login failed for user 'sa'.", Assert.Single(mBase.mMensagens))
        mBase.gSubExecuta(Sub() Assert.NotEqual(ConnectionState.Open, gdbsys.State))
    End Sub

    ''' <summary>
    ''' Logout closes the base and shows the login; a plain user with only the VDA right then gets
    ''' the menu rebuilt for its rights.
    ''' </summary>
    <Fact>
    Public Sub Logout_VoltaAoLoginEMontaOMenuDoNovoUsuario()
        Dim lcUsuario As String = "op" & mBase.mDatabase
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Dim lcEstadoNoLogin As ConnectionState = ConnectionState.Open
        Dim lcSaidaNoLogin As Object = Nothing
        Dim lnLogins As Integer = mBase.mLogins

        ' A user as the users screen (frmTALUsuario) creates it, with the right VDA only.
        mBase.gSubGrava("EXEC sp_addlogin @p0, @p1, @p2", lcUsuario, "senha1", mBase.mDatabase)
        mBase.gSubGrava("EXEC sp_adduser @p0, @p0, 'Operador'", lcUsuario)
        mBase.gSubGrava("DECLARE @SeqUsu int SELECT @SeqUsu = uid FROM sysusers WHERE name = @p0 " &
                        "INSERT INTO SysFuncionario (CodFunc, NomFunc, NomeComp, USERID) VALUES (@p0, @p0, @p0, @SeqUsu) " &
                        "INSERT INTO SegHabilitacao (SeqUsu, SeqSer, SeqEmp) SELECT @SeqUsu, SeqReg, 0 FROM SegAtividade WHERE CodAtv = 'VDA'", lcUsuario)

        mBase.mUsuario = lcUsuario
        mBase.mSenha = "senha1"
        mBase.mAoLogin = Sub()
                             lcEstadoNoLogin = gdbsys.State
                             lcSaidaNoLogin = mBase.gFunLeValor("SELECT DtaSai FROM SysLogAcesso WHERE UserID = 'sa'")
                         End Sub
        mBase.gSubExecuta(Sub() lcMain.mnuFimLogout.PerformClick())

        Assert.Equal(lnLogins + 1, mBase.mLogins)
        Assert.Equal(ConnectionState.Closed, lcEstadoNoLogin)
        Assert.NotNull(lcSaidaNoLogin)
        mBase.gSubExecuta(Sub()
                              Assert.False(lcMain.IsDisposed)
                              Assert.Equal(ConnectionState.Open, gdbsys.State)
                              Assert.NotEqual(0, gnSeqUsu)
                              Assert.True(lcMain.mnuMovNotVenda.Enabled And lcMain.mnuMovInuNFe.Enabled)
                              Assert.False(lcMain.mnuTabUsu.Enabled Or lcMain.mnuAdmExpSint.Enabled)
                          End Sub)
    End Sub

    ''' <summary>Backup with the folder box left empty (or cancelled): refused as an invalid folder, no backup runs.</summary>
    <Fact>
    Public Sub Backup_PastaVazia_Recusada()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        Assert.True(mBase.gFunEspera(Function() Not prjEstoqueNFE4.My.MyProject.Forms.frmEntra.Visible))
        mBase.mMensagens.Clear()

        mBase.mEntrada = ""
        mBase.gSubExecuta(Sub() lcMain.mnuAdmBackup.PerformClick())

        Assert.Equal({"Diretorio inválido"}, mBase.mMensagens)
    End Sub

End Class
