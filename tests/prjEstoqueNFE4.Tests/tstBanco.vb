''' <summary>
''' The program's database. The first sa login on a fresh database creates it (the
''' stand-in runs the program's script), runs every upgrade step and loads cities and countries.
''' </summary>
Public Class tstBanco
    Implements IClassFixture(Of clsBaseTeste)

    ' The DROPs of objects that only later steps create: the code passes over their failure.
    Private Shared ReadOnly mDropsEsperados() As String = {"StMovItemVdaDel", "StTabQtde_TraDel", "RecalcQtdePedCpa", "AcertaPagtoPedCpa", "FindItemPedCompra", "VW_NFE", "VwMovContabilComp", "VwMovContabilCaixa", "FinOprRecCobrUpd", "FinOprRecCobrDel", "PegaStatusPed", "RecalcQtdePed", "vw_procproduto"}

    Private mBase As clsBaseTeste

    Public Sub New(ByVal vBase As clsBaseTeste)
        mBase = vBase
    End Sub

    <Fact>
    Public Sub PrimeiroLoginSa_CriaAtualizaECarregaMunicipiosEPaises()
        Dim lcDir As String = IO.Path.GetDirectoryName(GetType(frmMainNFE).Assembly.Location)

        Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))

        ' Last step: mSubAtualizaDB16 (100826).
        Assert.Equal("100826", mBase.gFunLeValor("SELECT Valor FROM SysParametro WHERE Parametro = 'gVersaoDB'"))

        ' Every line of the files loaded; the files renamed so the next login skips them.
        Assert.Equal(IO.File.ReadAllLines(IO.Path.Combine(lcDir, "SysCidades.cs1")).Count(Function(l) l.Trim <> ""), CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM SysMunicipio")))
        Assert.Equal(IO.File.ReadAllLines(IO.Path.Combine(lcDir, "paises.tx1")).Count(Function(l) l.Trim <> ""), CInt(mBase.gFunLeValor("SELECT COUNT(*) FROM SysPais")))
        Assert.Equal("Rio Branco", mBase.gFunLeValor("SELECT NomMun FROM SysMunicipio WHERE CodUF = '12' AND CodMun = '00401'"))

        ' ExecutaSQL swallows errors: on the server only the expected DROPs failed; no failure was shown to the user.
        Dim lcFalhas As List(Of String) = mBase.gFunErrosSQL().Where(Function(e) Not mDropsEsperados.Any(Function(n) Text.RegularExpressions.Regex.IsMatch(e, "in: DROP (TRIGGER|PROCEDURE|VIEW) (\[dbo\]\.)?\[?" & n & "\]?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase))).ToList()
        Assert.True(lcFalhas.Count = 0, String.Join(vbLf, lcFalhas))
        Assert.Empty(mBase.mMensagens)
    End Sub

    ''' <summary>
    ''' A statement of an upgrade step fails (its table is missing): neither that step nor a later one
    ''' writes its version, and once the table is back the next sa login runs the step again.
    ''' </summary>
    <Fact>
    Public Sub Atualizacao_EtapaComFalha_NaoGravaAVersaoERepete()
        ' The first login loads the shipped files into this class's database; the failure is made in a database of its own.
        Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))
        Dim lcBase As String = mBase.mDatabase
        mBase.mDatabase = lcBase & "b"
        Try
            Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))
            mBase.gSubGrava("UPDATE SysParametro SET Valor = '100824' WHERE Parametro = 'gVersaoDB' DROP TABLE StMovNotaVdaEvento")
            Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))
            Assert.Equal("100824", mBase.gFunLeValor("SELECT Valor FROM SysParametro WHERE Parametro = 'gVersaoDB'"))

            mBase.gSubGrava("CREATE TABLE StMovNotaVdaEvento (SeqReg int)")
            Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))
            Assert.Equal("100826|1", mBase.gFunLeValor("SELECT Valor + '|' + CONVERT(varchar, (SELECT COUNT(*) FROM syscolumns WHERE id = OBJECT_ID('StMovNotaVdaEvento') AND name = 'ArqXML')) FROM SysParametro WHERE Parametro = 'gVersaoDB'"))
        Finally
            mBase.mDatabase = lcBase
        End Try
    End Sub

    ''' <summary>VW_NFE: an item without its own PIS/COFINS rate whose fiscal class holds a marker rate (-4) gets 0, as the invoice's total does.</summary>
    <Fact>
    Public Sub VwNFe_ClasseComAliquotaMarcador_ItemSemPISECofins()
        Assert.True(mBase.gFunEntra("sa", mBase.mSenhaSa))
        mBase.gSubGrava("INSERT INTO SysClasFiscal (CodClas, AliPIS, AliCofins) VALUES ('PIS04', -4, -4) " &
                        "INSERT INTO StCadPro (CodPrd, Descricao, ClasFis) VALUES ('PRDPIS04', 'Isento', 'PIS04') " &
                        "INSERT INTO stMovNotaVda (SeqEmp, CodLoj, CodMov, CodNot, DtaEnt) VALUES (1, 1, 9104, '009104', getdate()) " &
                        "INSERT INTO StMovItemVda (TipMov, SeqEmp, CodLoj, CodMov, CodMovSeq, CodMat, ClasFis, VlrTotal) VALUES ('VEND', 1, 1, 9104, 1, 'PRDPIS04', 'PIS04', 200)")

        Assert.Equal("0.00|0.00|0.00|0.00|0.00|0.00", mBase.gFunLeValor("SELECT CONVERT(varchar, CONVERT(decimal(9,2), ALIQ_PIS)) + '|' + CONVERT(varchar, CONVERT(decimal(9,2), VL_PIS_ITEM)) + '|' + CONVERT(varchar, CONVERT(decimal(9,2), ALIQ_COFINS)) + '|' + CONVERT(varchar, CONVERT(decimal(9,2), VL_COFINS_ITEM)) + '|' + CONVERT(varchar, CONVERT(decimal(9,2), VL_PIS)) + '|' + CONVERT(varchar, CONVERT(decimal(9,2), VL_COFINS)) FROM VW_NFE WHERE NUM_DOC = '009104'"))
    End Sub

End Class
