Imports System.Threading.Tasks

''' <summary>
''' Ajuda → Licença de uso and Ajuda → Verifica Atualização against the licence/update
''' service (its stand-in, started by .ci/test, always refuses).
''' </summary>
Public Class tstLicenca
    Implements IClassFixture(Of clsBaseTeste)

    Private mBase As clsBaseTeste

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
        mBase.mMensagens.Clear()
    End Sub

    ''' <summary>Licença de uso shows the version and the company's CNPJ; asking the service for a key gets none: no key, no expiry, nothing saved, no message.</summary>
    <Fact>
    Public Sub LicencaDeUso_PedeChave_ServicoRecusa()
        mBase.gSubGrava("UPDATE SysEmpresa SET DocCGC = @p0, ChaveProd = ''", "11222333000181")
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.mMensagens.Clear()

        Dim lcTela As Task = Task.Run(Sub() mBase.gSubExecuta(Sub() lcMain.LicençaDeUsoToolStripMenuItem.PerformClick()))
        Dim lcLic As frmLicenca = Nothing
        Assert.True(mBase.gFunEspera(Function()
                                         lcLic = Application.OpenForms.OfType(Of frmLicenca).FirstOrDefault(Function(f) f.Visible)
                                         Return lcLic IsNot Nothing
                                     End Function))
        mBase.gSubExecuta(Sub()
                              Assert.Equal("Versão: " & gsVersionExt, lcLic.lblVersao.Text)
                              Assert.Equal("11222333000181", lcLic.txtCodCgcCpf.Text)
                              lcLic.Button1.PerformClick()
                              Assert.Equal("", gsChaveProd)
                              Assert.Equal("", lcLic.txtNumSerie.Text)
                              Assert.Equal("", lcLic.txtDtaVenc.Text)
                              lcLic.CmdFechar.PerformClick()
                          End Sub)
        Assert.True(lcTela.Wait(10000))
        Assert.Empty(mBase.mMensagens)
        Assert.Equal("", mBase.gFunLeValor("SELECT ChaveProd FROM SysEmpresa WHERE DocCGC = '11222333000181'"))
        ' The key was asked of the service for this company (the stand-in's log: operation and elements).
        Assert.Contains("GeraChaveProduto vCNPJ=11222333000181", IO.File.ReadAllText(Environment.GetEnvironmentVariable("LICSTUB_LOG")))
    End Sub

    ''' <summary>Verifica Atualização: the service offers none; its message is shown and the program goes on.</summary>
    <Fact>
    Public Sub VerificaAtualizacao_SemAtualizacao_ProgramaContinua()
        Dim lcMain As frmMainNFE = mBase.gFunAbreJanelaPrincipal("sa", mBase.mSenhaSa)
        mBase.mMensagens.Clear()
        mSubAssemblyDeEntrada()

        mBase.gSubExecuta(Sub() lcMain.AutoupdateToolStripMenuItem.PerformClick())

        Assert.Equal({"Nenhuma atualização disponível para a versão " & gsVersionExt & "."}, mBase.mMensagens)
        mBase.gSubExecuta(Sub() Assert.True(lcMain.Visible And lcMain.MenuStrip.Enabled))
    End Sub

    '''<summary>
    ''' AutoUpdate reads the name of the process's entry assembly, which the program has and a test
    ''' process (xunit's AppDomain) has not: an empty exe is run once in this AppDomain, as Mono makes
    ''' the first assembly it runs in a domain that domain's entry assembly.
    ''' </summary>
    Private Sub mSubAssemblyDeEntrada()
        If Reflection.Assembly.GetEntryAssembly() IsNot Nothing Then Exit Sub
        Dim lcDir As String = IO.Path.GetTempPath()
        Dim lcAsm As Reflection.Emit.AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName("Entrada"), Reflection.Emit.AssemblyBuilderAccess.Save, lcDir)
        Dim lcTipo As Reflection.Emit.TypeBuilder = lcAsm.DefineDynamicModule("Entrada", "Entrada.exe").DefineType("Entrada", Reflection.TypeAttributes.Public)
        Dim lcMain As Reflection.Emit.MethodBuilder = lcTipo.DefineMethod("Main", Reflection.MethodAttributes.Public Or Reflection.MethodAttributes.Static, GetType(Void), Type.EmptyTypes)
        lcMain.GetILGenerator().Emit(Reflection.Emit.OpCodes.Ret)
        lcTipo.CreateType()
        lcAsm.SetEntryPoint(lcMain)
        lcAsm.Save("Entrada.exe")
        AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(lcDir, "Entrada.exe"))
    End Sub

End Class
