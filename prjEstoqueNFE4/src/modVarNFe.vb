Module modVarNFe
    ''' <summary>
    ''' The literal contains an accented letter, so the file must stay in an encoding that keeps it,
    ''' or the caption text changes.
    ''' </summary>
    Public Const gcsTitSistema       = "SydeVik - Nota Fiscal Eletrônica"

    Public gnOperacao                As Integer             'Tipo de Operação corrente

    ''' <summary>
    ''' A Structure is a value type. Assigning it to another variable or passing it ByVal copies
    ''' every field, so edits to the copy never reach the original.
    ''' </summary>
    Public Structure tyConcilia
        ''' <summary>
        ''' TipMov and FlaDC both carry the direction of the entry in different encodings. Nothing
        ''' here keeps them in step, so both must be set.
        ''' </summary>
        Dim TipMov      As Integer       'Tipo de lançamento (1-Deb 2-Cre 3-wsub))
        Dim SeqRegCta As Integer      'Código do registro
        Dim ExtCodBco As String       'Código do banco
        Dim ExtCodAge As String       'Código da agencia
        Dim ExtCodCta As String       'Número da conta bancária
        Dim DesCta As String       'Descrição da conta bancária
        Dim Data As Date             'Data de conciliação
        Dim CodDoc As String       'Documento da Conciliacao
        Dim CodCat As String       'Categoria
        Dim CodHis As String       'Código do histórico
        Dim Historico As String       'Descrição do Histórico
        Dim HistoricoExt As String    'Complemento do Histórico
        Dim FlaDC As String       'D - Debito ou C - Credito
        Dim Valor As Decimal             'Valor lançado
        Dim DataAlt As Date             'Data de Alteração
        Dim ValorAlt As Decimal             'Valor Alterado
        Dim HistoricoAlt As String 'Histórico de alteração da Conciliação
        ''' <summary>
        ''' SeqReg is Long, while SeqRegCta above and tyMovPagamento.SeqReg are Integer. Moving a
        ''' value above 2,147,483,647 into those fields overflows.
        ''' </summary>
        Dim SeqReg As Long        'Código do registro
        Dim Metodo As Integer       'Metodo de pesquisa
        Dim FlaAcao As Integer       'Ação sobre o registro
        Dim FlaCPMF As Integer
    End Structure

    Public Structure tyCtaBanco
        Dim msCodAge As String
        Dim msCodCta As String
        Dim msDesCta As String
    End Structure

    Public Structure tyICMS
        Dim Aliquota As Decimal
        Dim VlrBase As Decimal
        Dim VlrBaseRec As Decimal
    End Structure

    Public Structure tyMovDetalhe
        Dim FlaProcura    As Integer
        Dim CodGrpCta     As String
        Dim CodCta        As Integer
        Dim CodGrpSubCta  As String
        Dim CodSubCta     As Integer
        Dim SeqBdg        As Integer
        Dim SeqHis        As Integer
    End Structure

    Public Structure tyMovDetalheNew
        Dim Row           As Integer
        Dim Col           As Integer
        Dim Query         As String
        Dim Titulo        As String
    End Structure

    ''' <summary>
    ''' This single shared record is a value type, so Dim p = gMovPagamento takes a copy. Changes
    ''' must be written through gMovPagamento.Field or assigned back.
    ''' </summary>
    Public gMovPagamento As tyMovPagamento
    Public Structure tyMovPagamento
        Dim TipMov As String
        Dim SeqReg As Integer
        Dim SeqRegPagto As Integer
        Dim TipDoc As String
        Dim SeqDoc As Integer
        Dim DtaVenc As Date
        Dim DtaEntr As Date
        Dim Observacao As String
        Dim ObsComp       As String
        Dim ObsDet As String
        Dim CodBar_boleto As String
        Dim FlaRej_BB As Integer ' usado pelo CPR no BB
        Dim CodRet_BB As String ' usado pelo CPR no BB
        Dim Historico As String
        Dim NomeSacado As String
        Dim CodDoc As String
        Dim FlaDC As String
        Dim Qtde As Decimal
        Dim VlrSemDesc As Decimal
        Dim VlrTotal As Decimal
        Dim VlrSaldo As Decimal
        Dim TipCta As String
        Dim GrpCta As String
        Dim SeqCta As Integer
        Dim DesCta As String
        Dim CodCta As String
        Dim TipCtb As String
        Dim GrpCtb As String
        Dim SeqCtb As Integer
        Dim DesCtb As String
        Dim CodCtb As String
        Dim SeqSub As Integer
        Dim DesSub As String
        Dim CodSub As String
        Dim SeqBdg As Integer
        Dim DesBdg As String
        Dim CodBdg As String
        Dim SeqHis As Integer
        Dim DesHis As String
        Dim CodHis As String
        Dim NumPar As Integer
        Dim FlaMultiplo As Integer
        Dim FlaSys As Integer
        Dim FlaConciliado As Integer
        Dim FlaConciliadoEle As Integer
        Dim FlaAdd As Boolean
        Dim FlaCtbAlt As Boolean
        Dim FlaPrior As Integer
        Dim FlaCPMF As Integer
        Dim FlaMovCaixa As Integer
        Dim QtdPar As Integer
        Dim DiaVenc As Integer
        Dim FlaDebAut As Integer
        Dim SeqCtaBcoDeb As Integer
        Dim CodSrv As String
        Dim SeqSrv As Integer
        Dim Unidade As String
        Dim VlrUnit As Decimal
        ''' <summary>
        ''' Date fields never hold null. An unset one is Date.MinValue (1/1/0001), which is also
        ''' what = Nothing compares against in VB.
        ''' </summary>
        Dim DtaPrePag As Date
        Dim VlrDesc As Decimal
        Dim VlrMulta As Decimal
        Dim VlrMora As Decimal
        Dim DtaLimDesc As Date
        Dim DtaLimMult As Date
        Dim DtaLimMora As Date
        Dim FlaTipDesc As Integer
        Dim FlaTipMult As Integer
        Dim FlaTipMora As Integer
        Dim VlrPerDesc As Decimal
        Dim VlrPerMult As Decimal
        Dim VlrPerMora As Decimal
        Dim VlrVarCambial As Decimal
        Dim FlaPag As Integer
        Dim DtaPag As Date
        Dim FlaConc As Integer
        Dim NomDest As String
        Dim CodDocPag As String
        Dim FlaCarregado As Integer
        Dim FlaEdita As Integer
        Dim CodMarca As Integer
        Dim CodAgenda As Integer
        ''' <summary>
        ''' CotEnt and CotSai are Decimal, but tyRecibo.TaxaMoeda is Double, so converting between
        ''' them can round the rate.
        ''' </summary>
        Dim CotEnt As Decimal
        Dim CotSai As Decimal
        Dim DtaAdi As Date
        Dim VlrOrig As Decimal
        Dim SeqRegOrig As Integer
    End Structure

    'Variaveis de recibo
    Public Structure tyRecibo
        Dim CodMov As Integer       'Código do movimento
        Dim CodRec As String       'Número do Recibo
        Dim Tipo As Integer       'Tipo de recibo : 1-Recebido 2-Pago 3-Sub-Conta 4-Fatura
        Dim Data As Date             'Data de emissão
        Dim Valor As Decimal             'Valor do recibo
        Dim CodMoe As String       'Moeda quando for de outro Pais
        Dim ValorMoe As Decimal             'Valor da moeda
        Dim ValorJur As Decimal             ' Valor dos juros
        Dim ValorTaxa As Decimal
        ''' <summary>
        ''' TaxaMoeda is Double while Valor and ValorMoe are Decimal. In VB, Decimal times Double
        ''' yields Double, so ValorMoe * TaxaMoeda carries binary rounding.
        ''' </summary>
        Dim TaxaMoeda As Double             'Taxa de Conversao da Moeda
        Dim Locked As Boolean           'recibo normal
        Dim Negociado As Boolean
        Dim Imprime As Boolean
        Dim SeqCli As Integer
        Dim CodCli As String
        Dim NomCli  As String
        Dim DtaChq As Date
        Dim CodBco As String
        Dim CodAge As String
        Dim CodCta As String
        Dim CodCheque As String
        Dim CodSeq As Integer
        Dim CoefOri As Double
        Dim CoefRea As Double
        Dim FlaEntRet As Boolean
        Dim FlaParc As Boolean
        Dim FlaEntrada As Boolean
        Dim CodCart  As Integer
        Dim NumCart  As String
        Dim Autoriz  As String
        ''' <summary>
        ''' Unlike the other dates in this record, DtaVal is a String, so its format is whatever
        ''' text was stored.
        ''' </summary>
        Dim DtaVal   As String
        Dim DesAfi   As String
        Dim CodCV     As String
        Dim QtdPrest  As Integer
        Dim VlrPrest  As Decimal
        Dim SeqCtaCorr As Integer
        Dim DesCtaCorr As String
        Dim SeuNum     As String
        Dim NosNum     As String
        Dim FlaTipo    As Integer       'Flag indicador de Tipo BB/BRA.
        Dim CodAgeCre  As String
        Dim CodAgeCom  As String
        Dim CodMaqCre  As String
        ''' <summary>
        ''' FlaAlt is Boolean but FlaCanc is Integer, so each must be tested in its own type.
        ''' </summary>
        Dim FlaAlt As Boolean          'Indica que o recibo teve alteração do valor ou moeda
        Dim FlaCanc As Integer          'Indica que o recibo foi cancelado
    End Structure

End Module
