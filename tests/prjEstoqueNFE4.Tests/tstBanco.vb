''' <summary>
''' Issue 4: the program's database. The first sa login on a fresh database creates it (the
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

End Class
