Option Strict Off
Option Explicit On

''' <summary>
''' Supports entering sale items. It declares the item record, fills global code lists for tax
''' selections, looks up a typed product code to build its price, tax and stock data, and computes
''' substitution ICMS. gFunSprIncluiNovoItemVenda parses the code, resolves product and variant, and
''' reads price and tax columns. It then picks a price policy level and hands the price to
''' CarregaPoliticaPreco, which applies the factors, gets the negotiable minimum from
''' gFunCalcValorMinimoArr and writes the help text through gSubFormaHelpCond. All of these read
''' shared gPar settings. Separate routines print stock per centre and import the IBPT rate sheet
''' into SysIndIBPT and SysClasFiscal.
''' </summary>
Module modVenda

	''' <summary>
	''' Groups the fields kept for one CodCFOP: the CST and name, Decimal rates and reduction
	''' values, pDif, and a set of flags. Some flags are Integer (FlaNaoICM, FlaSub, FlaICMSUFDest,
	''' FlaMovEst) and the rest are Boolean. Integer flags are compared with numbers while Boolean
	''' ones are tested directly, so changing a flag's type changes how every reader must test it.
	''' </summary>
	Structure tyCFOP
		Dim CodCFOP As String
		Dim CodCST As String
		Dim NomCFO As String
		Dim AliICMSCreSN As Decimal
		Dim AliICMSEst As Decimal
		Dim AliICMSOut As Decimal
		Dim AliPIS As Decimal
		Dim AliCOFINS As Decimal
		Dim AliFCP As Decimal
		Dim FlaNaoICM As Integer
		Dim RedICM As Decimal
		Dim RedICMST As Decimal
		Dim RedMVA As Decimal
        Dim pDif As Decimal
		Dim FlaSub As Integer
		Dim FlaICMSUFDest As Integer
		Dim FlaMovEst As Integer
        Dim FlaFreteIPI As Boolean
		Dim FlaNaoTot As Boolean
		Dim FlaNaoFat As Boolean
        Dim FlaDifAliq As Boolean
        Dim FlaICMS52 As Boolean
		Dim FlaDifDup As Boolean
	End Structure
	
	''' <summary>
	''' Pairs an Integer row index with a Decimal quantity, so fractional quantities such as 2.5 are
	''' kept exactly rather than rounded to a whole number.
	''' </summary>
	Structure tyMatAceEstoque
		Dim Row As Integer
		Dim Qtde As Decimal
	End Structure

    'Declaração de matriz com estoque para venda e kit
    Public Structure tyMatItemVda
        ''' <summary>
        ''' gFunSprIncluiNovoItemVenda fills these three together. CodPrd is the resolved product
        ''' code. CodInt is the internal code stored on the product, or the typed text when the
        ''' product was found through CodInt. CodVar is the chosen variant, set to zeros of the sub
        ''' mask length when no variant applies.
        ''' </summary>
        Dim CodPrd As String
        Dim CodInt As String
        Dim CodVar As String
        Dim CodSeqInc As Integer
        Dim CodMovSeq As Integer
        Dim CodMatSeq As Integer
        Dim DesVar As String
        Dim Descricao As String
        Dim Descr_Det As String
        Dim Un As String
        Dim QtdDec As Integer
        Dim QtdePai As Decimal
        Dim QtdeComp As Decimal
        Dim Qtde As Decimal
        Dim QtdeAte As Decimal
        Dim QtdeAteAnt As Decimal
        Dim QtdeAnt As Decimal
        Dim QtdeVend As Decimal
        ''' <summary>
        ''' QtdAtual receives StTabQtde.Qtde, the physical stock of the chosen variant in the
        ''' current stock centre, and not the available quantity net of outgoing orders. QtdeAtu is
        ''' read from the separate QtdeAtu column of the same row.
        ''' </summary>
        Dim QtdAtual As Decimal
        Dim QtdeAtu As Decimal
        ''' <summary>
        ''' VlrMoeda and VlrMoedaMin are set only on the per-area pricing path of
        ''' CarregaPoliticaPreco. There they hold the adjusted price in the sale currency and its
        ''' negotiable minimum, before the quote and dimensions are applied. On the ordinary pricing
        ''' path they keep whatever value the item already had.
        ''' </summary>
        Dim VlrMoeda As Decimal
        Dim VlrMoedaMin As Decimal
        ''' <summary>
        ''' VlrVenda is a Double while the other amounts are Decimal, so arithmetic that mixes them
        ''' converts between the two.
        ''' </summary>
        Dim VlrVenda As Double
        Dim VlrCompra As Decimal
        ''' <summary>
        ''' CarregaPoliticaPreco sets VlrTotal equal to VlrVenda when the price policy is loaded.
        ''' mFunCalcSub builds the substitution base from it, and the help text prints it as the
        ''' second operand of the substitution formula.
        ''' </summary>
        Dim VlrTotal As Decimal
        Dim PerDesc As Decimal
        Dim DescDescr As String

        Dim CodPrdOld As String
        Dim QtdeOld As Decimal
        Dim VlrVendaOld As Decimal
        ''' <summary>
        ''' VlrSemDesc is the price before any discount, rounded to gParMatCasaDecVend decimals.
        ''' VlrMinimo is the lowest price that PerNeg allows, computed by gFunCalcValorMinimoArr
        ''' from the adjusted price so that rounding never grants more than the percentage.
        ''' </summary>
        Dim VlrSemDesc As Decimal
        Dim VlrMinimo As Decimal
        ''' <summary>
        ''' PerNeg is the negotiation percentage read from StPreco. With zero,
        ''' gFunCalcValorMinimoArr returns the adjusted price itself as the minimum. With zero or
        ''' less, the help text prints the no-negotiation line instead of a limit.
        ''' </summary>
        Dim PerNeg As Decimal
        ''' <summary>
        ''' Declared as Object so it can hold "" when there is no validity date.
        ''' </summary>
        Dim DtaValidade As Object
        ''' <summary>
        ''' Text written by gSubFormaHelpCond, with vbCrLf line breaks. It is rebuilt in full on
        ''' each call rather than appended to.
        ''' </summary>
        Dim HelpNeg As String
        Dim CodFam As String
        ''' <summary>
        ''' CodTab records which StPreco level priced the item: 3 for a row of the product itself, 2
        ''' for a row of its family, 1 for a general row of the price list, and 0 for the built-in
        ''' default. gSubFormaHelpCond turns it into the label line of the help text.
        ''' </summary>
        Dim CodTab As Integer
        ''' <summary>
        ''' FatorMult comes from the price policy row and FatorMulPg from the payment term. The
        ''' adjusted price is the table price times both, so 1.05 and 0.98 give 1.029, a 2.9 percent
        ''' increase.
        ''' </summary>
        Dim FatorMult As Decimal
        Dim FatorMulPg As Decimal
        ''' <summary>
        ''' VlrTabela holds the table price before any factor is applied, rounded to
        ''' gParMatCasaDecVend decimals by CarregaPoliticaPreco. The help text prints it as the
        ''' first value.
        ''' </summary>
        Dim VlrTabela As Decimal
        Dim DtaEntrega As Object
        ''' <summary>
        ''' AliIPI is the IPI percentage chosen by gFunSprIncluiNovoItemVenda from three sources in
        ''' turn. mFunCalcSub and mFunCalcSubItem add that percentage of the amount, rounded to
        ''' cents, before applying the MVA.
        ''' </summary>
        Dim AliIPI As Decimal
        Dim VlrIPI As Decimal
        Dim ClasFis As String
        Dim SitTrib As String
        Dim CodCfo As String
        Dim FlaServ As Integer
        Dim PesoLiq As Decimal
        Dim Local As String
        ''' <summary>
        ''' DimAlt, DimLar and DimQtde come from StCadPro. Under gParPrecoM2 they multiply both the
        ''' price and its minimum, so a zero in any of them makes both zero.
        ''' </summary>
        Dim DimAlt As Decimal
        Dim DimLar As Decimal
        Dim DimQtde As Decimal
        Dim ComissVend As Decimal
        Dim ComissVend1 As Decimal
        Dim ComissVend2 As Decimal

        Dim VlrComissVend As Decimal
        Dim VlrComissVend1 As Decimal
        Dim VlrComissVend2 As Decimal

        ''' <summary>
        ''' Seq, Cod and Des fields come in triples for the same reference: a numeric sequence with
        ''' its code and description. The lookup fills the budget triple from SysBudget and the
        ''' history triple by the CFOP rule; the other triples are not set by the code in this
        ''' module.
        ''' </summary>
        Dim SeqCtb As Integer
        Dim CodCtb As String
        Dim DesCtb As String

        Dim SeqSub As Integer
        Dim CodSub As String
        Dim DesSub As String

        Dim SeqBdg As Integer
        Dim CodBdg As String
        Dim DesBdg As String

        ''' <summary>
        ''' SeqHis, CodHis and DesHis come from StCadProHis and its history row when a CFOP is
        ''' passed and the product has a sale history for it. Otherwise they come from the product's
        ''' own SysHistorico row.
        ''' </summary>
        Dim SeqHis As Integer
        Dim CodHis As String
        Dim DesHis As String
        Dim Hab As Integer

        Dim FlaNaoMov As Integer
        Dim FlaComPreco As Integer

        ''' <summary>
        ''' FlaComp can become True only when the lookup uses its plain query form, where QtdComp
        ''' counts StCadProCom rows naming the product as origin. FlaCompLock is read from StCadPro
        ''' in that same case only.
        ''' </summary>
        Dim FlaDel As Boolean
        Dim FlaComp As Boolean
        Dim FlaCompLock As Boolean

        Dim UserIDdesc As String
        Dim UserIDzera As String

        'CONTROLE DO USUÁRIO
        Dim SeqReg As Integer
        Dim FlaEdt As Boolean
        Dim SeqRegDev As Integer
        Dim VlrDesconto As Decimal
        Dim VlrFrete As Decimal
        Dim VlrSeguro As Decimal
        Dim VlrOutro As Decimal
        Dim VlrFreteIPI As Decimal
        Dim VlrII As Decimal

        ''' <summary>
        ''' AliICMS is printed in the help text as the ICMS percentage when VlrIcmsSub is zero. The
        ''' product lookup fills AliICMSItem rather than this field.
        ''' </summary>
        Dim AliICMS As Decimal
        ''' <summary>
        ''' AliICMSItem uses -1 to mean an undetermined rate, as distinct from 0.
        ''' </summary>
        Dim AliICMSItem As Decimal
        Dim AliICMSST As Decimal
        Dim AliICMSEst As Decimal
        Dim AliICMSOut As Decimal
        Dim FlaAliICMSEstAlt As Integer
        Dim FlaAliICMSOutAlt As Integer
        Dim AliICMSCreSN As Decimal

        Dim AliPIS As Decimal
        Dim AliCOFINS As Decimal

        Dim AliII As Decimal

        Dim VlrBase As Decimal
        Dim FlaBasAlt As Integer
        Dim VlrICMSDeson As Decimal
        Dim VlrICms As Decimal
        Dim FlaICMSAlt As Integer
        ''' <summary>
        ''' FlaNaoTot is an Integer here but a Boolean in tyCFOP. Under Option Strict Off, copying
        ''' True between them converts it to -1.
        ''' </summary>
        Dim FlaNaoTot As Integer
        ''' <summary>
        ''' VlrMVA is the percentage by which the amount plus IPI is raised to get the substitution
        ''' base, so 40 means a factor of 1.40. It comes from the state row of SysClasEst first and
        ''' the classification otherwise.
        ''' </summary>
        Dim VlrMVA As Decimal
        Dim FlaMVAPro As Boolean
        ''' <summary>
        ''' VlrBaseSub and VlrIcmsSub are outputs of mFunCalcSub and mFunCalcSubItem, both rounded
        ''' to two decimals. A nonzero VlrIcmsSub switches the help text from the plain ICMS line to
        ''' the substitution lines.
        ''' </summary>
        Dim VlrBaseSub As Decimal
        Dim FlaBasSTAlt As Integer
        Dim VlrIcmsSub As Decimal
        Dim FlaICMSSTAlt As Integer
        Dim VlrBaseSubCpa As Decimal
        Dim VlrIcmsSubCpa As Decimal

        Dim VlrIcmsCreSN As Decimal
        Dim vICMSOp As Decimal
        Dim pDif As Decimal
        Dim vICMSDif As Decimal
        Dim vBCUFDest As Decimal
        Dim pFCPUFDest As Decimal
        Dim pICMSUFDest As Decimal
        Dim pICMSInter As Decimal
        Dim pICMSInterPart As Decimal
        Dim vFCPUFDest As Decimal
        Dim vICMSUFDest As Decimal
        Dim vICMSUFRemet As Decimal
        Dim vBCFCP As Decimal
        Dim pFCP As Decimal
        Dim vFCP As Decimal
        Dim vBCFCPST As Decimal
        Dim pFCPST As Decimal
        Dim vFCPST As Decimal
        Dim vBCFCPSTRet As Decimal
        Dim pFCPSTRet As Decimal
        Dim vFCPSTRet As Decimal
        Dim pST As Decimal
        Dim vBCFCPUFDest As Decimal

        Dim ImpNumAdi As String
        Dim ImpNumSeq As String
        Dim ImpDesDI As Decimal
        Dim ImpCodFab As String
        Dim vAFRMM As Decimal

        Dim VlrTotalOld As Decimal
        Dim VlrBaseOld As Decimal
        Dim VlrIcmsOld As Decimal
        Dim VlrBaseSubOld As Decimal
        Dim VlrIcmsSubOld As Decimal
        Dim VlrIPIOld As Decimal

        Dim xPed As String
        Dim nItemPed As String

        ''' <summary>
        ''' IndIBPT_NAC, IndIBPT_IMP and IndIBPT_EST are copied from SysClasFiscal for the product's
        ''' classification. These are the columns gSubCarregaArqIBPT fills from the imported sheet,
        ''' so they stay empty until a sheet has been loaded.
        ''' </summary>
        Dim IndIBPT_NAC As Decimal
        Dim IndIBPT_IMP As Decimal
        Dim IndIBPT_EST As Decimal
        Dim TotTrib As Decimal
        Dim TotTrib_EST As Decimal

        Dim FlaDesativo As Boolean
    End Structure

    ''' <summary>
    ''' qExport is the only numeric quantity here. nDraw, nRE and chNFe are strings, so codes keep
    ''' any leading zeros, and FlaDel is a Boolean flag for the line.
    ''' </summary>
    Structure tyMatItemVda_Exp
        Dim vRow As Integer
        Dim nDraw As String
        Dim nRE As String
        Dim chNFe As String
        Dim qExport As Decimal
        Dim FlaDel As Boolean
    End Structure

    ''' <summary>
    ''' A module-level item shared by callers. tyMatItemVda is a Structure, so assigning
    ''' gNotaItemTmp to or from another variable copies every field rather than sharing one record.
    ''' </summary>
    Public gNotaItemTmp As tyMatItemVda

    ''' <summary>
    ''' Code lists for selection controls, each entry pairing a display text with a value. They stay
    ''' Nothing until gSubCarregaTabelaVDA runs, so a control bound to them earlier finds no list.
    ''' </summary>
    Public gItem_CST_ORI As ArrayList
    Public gItem_CST As ArrayList
    Public gItem_CSOSN As ArrayList
    Public gItem_CST_IPI As ArrayList
    Public gItem_CST_PIS As ArrayList
    Public gItem_CST_COFINS As ArrayList
    Public gItem_Enq_IPI02 As ArrayList
    Public gItem_Enq_IPI04 As ArrayList
    Public gItem_Enq_IPI05 As ArrayList
    Public gItem_Enq_IPI00 As ArrayList
    Public gModoDesenv As Boolean = False

    ''' <summary>
    ''' Seven string fields per configured observation item. Valor is a String even when it carries
    ''' a number, so any arithmetic on it needs a conversion first.
    ''' </summary>
    Public Structure tyObsConf
        Dim texto As String
        Dim Valor As String
        Dim NomCampo As String
        Dim NomTabela As String
        Dim Formato As String
        Dim Titulo As String
        Dim Condicao As String
    End Structure


    ''' <summary>
    ''' The lists start as Nothing until this runs, and each call replaces them with new instances.
    ''' The order of the Add calls is the order in which items are displayed.
    ''' </summary>
    Public Sub gSubCarregaTabelaVDA()

        ' Origin values are one-character strings from "0" to "7". Each text begins with the same
        ' digit followed by a hyphen, so the value can be matched against the first character of
        ' the text.
        gItem_CST_ORI = New ArrayList
        gItem_CST_ORI.Add(New ListItem("0-Nacional", "0"))
        gItem_CST_ORI.Add(New ListItem("1-Estrangeira-Importação direta", "1"))
        gItem_CST_ORI.Add(New ListItem("2-Estrangeira-Adquirida no mercado interno", "2"))
        gItem_CST_ORI.Add(New ListItem("3-Nacional, mercadoria ou bem com Conteúdo de Importação superior a 40%", "3"))
        gItem_CST_ORI.Add(New ListItem("4-Nacional, produção conforme Decreto - Lei nº 288/67", "4"))
        gItem_CST_ORI.Add(New ListItem("5-Nacional, mercadoria ou bem com Conteúdo de Importação inferior ou igual a 40%", "5"))
        gItem_CST_ORI.Add(New ListItem("6-Estrangeira-Importação direta, sem similar nacional", "6"))
        gItem_CST_ORI.Add(New ListItem("7-Estrangeira-Adquirida no mercado interno, sem similar nacional", "7"))

        ' ICMS CST values are two-character strings, so "00" keeps its leading zero. A string
        ' comparison with the number 0 written as "0" would not match it.
        gItem_CST = New ArrayList
        gItem_CST.Add(New ListItem("00-Tributada integralmente", "00"))
        gItem_CST.Add(New ListItem("10-Tributada e com cobrança do ICMS por substituição tributária", "10"))
        gItem_CST.Add(New ListItem("20-Com redução da BC", "20"))
        gItem_CST.Add(New ListItem("30-Isenta / não tributada e com cobrança do ICMS por substituição tributária", "30"))
        gItem_CST.Add(New ListItem("40-Isenta", "40"))
        gItem_CST.Add(New ListItem("41-Não tributada", "41"))
        gItem_CST.Add(New ListItem("50-Com suspensão", "50"))
        gItem_CST.Add(New ListItem("51-Com diferimento", "51"))
        gItem_CST.Add(New ListItem("60-ICMS cobrado anteriormente por substituição tributária", "60"))
        gItem_CST.Add(New ListItem("70-Com redução da BC e cobrança do ICMS por substituição tributária", "70"))
        gItem_CST.Add(New ListItem("90-Outras", "90"))

        ' CSOSN values are three-digit strings. This routine fills both this list and the CST list
        ' without choosing between them, so the caller decides which list applies to an item.
        gItem_CSOSN = New ArrayList
        gItem_CSOSN.Add(New ListItem("101-Tributada pelo Simples Nacional com permissão de crédito", "101"))
        gItem_CSOSN.Add(New ListItem("102-Tributada pelo Simples Nacional sem permissão de crédito", "102"))
        gItem_CSOSN.Add(New ListItem("103-Isenção do ICMS no Simples Nacional para faixa de receita bruta", "103"))
        gItem_CSOSN.Add(New ListItem("201-Tributada pelo SN com permissão de crédito e com cobrança do ICMS por ST", "201"))
        gItem_CSOSN.Add(New ListItem("202-Tributada pelo Simples Nacional sem permissão de crédito e com cobrança do ICMS por substituição tributária", "202"))
        gItem_CSOSN.Add(New ListItem("203-Isenção do ICMS no Simples Nacional para faixa de receita bruta e com cobrança do ICMS por substituição tributária", "203"))
        gItem_CSOSN.Add(New ListItem("300-Imune", "300"))
        gItem_CSOSN.Add(New ListItem("400-Não tributada pelo Simples Nacional", "400"))
        gItem_CSOSN.Add(New ListItem("500-ICMS cobrado anteriormente por substituição tributária (substituído) ou por antecipação", "500"))
        gItem_CSOSN.Add(New ListItem("900-Outros", "900"))

        ' PIS and COFINS values hold the CST negated, so CST 04 is stored as -4 and 49 as -49.
        ' This keeps them apart from -1 ("Padrão") and 0 (differentiated rate).
        gItem_CST_PIS = New ArrayList
        gItem_CST_PIS.Add(New ListItem("Padrão", -1))
        gItem_CST_PIS.Add(New ListItem("Aliquota Diferenciada", 0))
        gItem_CST_PIS.Add(New ListItem("04-Tributação monofásica aliq zero", -4))
        gItem_CST_PIS.Add(New ListItem("06-Oper.Trib aliq zero", -6))
        gItem_CST_PIS.Add(New ListItem("07-Operação Isenta", -7))
        gItem_CST_PIS.Add(New ListItem("08-Operação sem incidência", -8))
        gItem_CST_PIS.Add(New ListItem("09-Oeração com Suspensão", -9))
        gItem_CST_PIS.Add(New ListItem("49-Outras Operações de Saída", -49))
        gItem_CST_PIS.Add(New ListItem("50-Op.Dir a Créd - Rec Tributada no Mercado Interno", -50))
        gItem_CST_PIS.Add(New ListItem("51-Op.Dir a Créd – Rec Não Tributada no Mercado Interno", -51))
        gItem_CST_PIS.Add(New ListItem("52-Op.Dir a Créd - Rec de Exportação", -52))
        gItem_CST_PIS.Add(New ListItem("53-Op.Dir a Créd - Trib ou Não no Mercado Interno", -53))
        gItem_CST_PIS.Add(New ListItem("54-Op.Dir a Créd - Trib no Mercado Interno e de Exportação", -54))
        gItem_CST_PIS.Add(New ListItem("55-Op.Dir a Créd - Não-Tributadas no Mercado Interno e de Exportação", -55))
        gItem_CST_PIS.Add(New ListItem("56-Op.Dir a Créd - Tributadas e Não-Tributadas no Mercado Interno, e de Exportação", -56))
        gItem_CST_PIS.Add(New ListItem("60-Créd Presumido - Receita Tributada no Mercado Interno", -60))
        gItem_CST_PIS.Add(New ListItem("61-Créd Presumido - Receita Não-Tributada no Mercado Interno", -61))
        gItem_CST_PIS.Add(New ListItem("62-Créd Presumido - Receita de Exportação", -62))
        gItem_CST_PIS.Add(New ListItem("63-Créd Presumido - Receitas Tributadas e Não-Tributadas no Mercado Interno", -63))
        gItem_CST_PIS.Add(New ListItem("64-Créd Presumido - Receitas Tributadas no Mercado Interno e de Exportação", -64))
        gItem_CST_PIS.Add(New ListItem("65-Créd Presumido - Receitas Não-Tributadas no Mercado Interno e de Exportação", -65))
        gItem_CST_PIS.Add(New ListItem("66-Créd Presumido - Receitas Tributadas e Não-Tributadas no Mercado Interno, e de Exportação", -66))
        gItem_CST_PIS.Add(New ListItem("67-Créd Presumido - Outras Operações", -67))
        gItem_CST_PIS.Add(New ListItem("70-Oper. de Aquisição sem Direito a Créd", -70))
        gItem_CST_PIS.Add(New ListItem("71-Oper. de Aquisição com Isenção", -71))
        gItem_CST_PIS.Add(New ListItem("72-Oper. de Aquisição com Suspensão", -72))
        gItem_CST_PIS.Add(New ListItem("73-Oper. de Aquisição a Alíquota Zero", -73))
        gItem_CST_PIS.Add(New ListItem("74-Oper. de Aquisição sem Incidência da Contribuição", -74))
        gItem_CST_PIS.Add(New ListItem("75-Oper. de Aquisição por Substituição Tributária", -75))
        gItem_CST_PIS.Add(New ListItem("98-Outras Operações de Entrada", -98))
        gItem_CST_PIS.Add(New ListItem("99-Outras Operações", -99))

        gItem_CST_COFINS = New ArrayList
        ' The COFINS list repeats the PIS list entry for entry with the same texts and negated
        ' values. A CST selected in one can therefore be found by value in the other.
        gItem_CST_COFINS.Add(New ListItem("Padrão", -1))
        gItem_CST_COFINS.Add(New ListItem("Aliquota Diferenciada", 0))
        gItem_CST_COFINS.Add(New ListItem("04-Tributação monofásica aliq zero", -4))
        gItem_CST_COFINS.Add(New ListItem("06-Oper.Trib aliq zero", -6))
        gItem_CST_COFINS.Add(New ListItem("07-Operação Isenta", -7))
        gItem_CST_COFINS.Add(New ListItem("08-Operação sem incidência", -8))
        gItem_CST_COFINS.Add(New ListItem("09-Oeração com Suspensão", -9))
        gItem_CST_COFINS.Add(New ListItem("49-Outras Operações de Saída", -49))
        gItem_CST_COFINS.Add(New ListItem("50-Op.Dir a Créd - Rec Tributada no Mercado Interno", -50))
        gItem_CST_COFINS.Add(New ListItem("51-Op.Dir a Créd – Rec Não Tributada no Mercado Interno", -51))
        gItem_CST_COFINS.Add(New ListItem("52-Op.Dir a Créd - Rec de Exportação", -52))
        gItem_CST_COFINS.Add(New ListItem("53-Op.Dir a Créd - Trib ou Não no Mercado Interno", -53))
        gItem_CST_COFINS.Add(New ListItem("54-Op.Dir a Créd - Trib no Mercado Interno e de Exportação", -54))
        gItem_CST_COFINS.Add(New ListItem("55-Op.Dir a Créd - Não-Tributadas no Mercado Interno e de Exportação", -55))
        gItem_CST_COFINS.Add(New ListItem("56-Op.Dir a Créd - Tributadas e Não-Tributadas no Mercado Interno, e de Exportação", -56))
        gItem_CST_COFINS.Add(New ListItem("60-Créd Presumido - Receita Tributada no Mercado Interno", -60))
        gItem_CST_COFINS.Add(New ListItem("61-Créd Presumido - Receita Não-Tributada no Mercado Interno", -61))
        gItem_CST_COFINS.Add(New ListItem("62-Créd Presumido - Receita de Exportação", -62))
        gItem_CST_COFINS.Add(New ListItem("63-Créd Presumido - Receitas Tributadas e Não-Tributadas no Mercado Interno", -63))
        gItem_CST_COFINS.Add(New ListItem("64-Créd Presumido - Receitas Tributadas no Mercado Interno e de Exportação", -64))
        gItem_CST_COFINS.Add(New ListItem("65-Créd Presumido - Receitas Não-Tributadas no Mercado Interno e de Exportação", -65))
        gItem_CST_COFINS.Add(New ListItem("66-Créd Presumido - Receitas Tributadas e Não-Tributadas no Mercado Interno, e de Exportação", -66))
        gItem_CST_COFINS.Add(New ListItem("67-Créd Presumido - Outras Operações", -67))
        gItem_CST_COFINS.Add(New ListItem("70-Oper. de Aquisição sem Direito a Créd", -70))
        gItem_CST_COFINS.Add(New ListItem("71-Oper. de Aquisição com Isenção", -71))
        gItem_CST_COFINS.Add(New ListItem("72-Oper. de Aquisição com Suspensão", -72))
        gItem_CST_COFINS.Add(New ListItem("73-Oper. de Aquisição a Alíquota Zero", -73))
        gItem_CST_COFINS.Add(New ListItem("74-Oper. de Aquisição sem Incidência da Contribuição", -74))
        gItem_CST_COFINS.Add(New ListItem("75-Oper. de Aquisição por Substituição Tributária", -75))
        gItem_CST_COFINS.Add(New ListItem("98-Outras Operações de Entrada", -98))
        gItem_CST_COFINS.Add(New ListItem("99-Outras Operações", -99))

        ' IPI values are the CST as a number, so "01" is stored as 1 and 0 means the default. Exit
        ' codes are listed before entry codes.
        gItem_CST_IPI = New ArrayList
        gItem_CST_IPI.Add(New ListItem("(Padrão)", 0))
        gItem_CST_IPI.Add(New ListItem("50-Saída tributada", 50))
        gItem_CST_IPI.Add(New ListItem("51-Saída tributada com alíquota zero", 51))
        gItem_CST_IPI.Add(New ListItem("52-Saída isenta", 52))
        gItem_CST_IPI.Add(New ListItem("53-Saída não-tributada", 53))
        gItem_CST_IPI.Add(New ListItem("54-Saída imune", 54))
        gItem_CST_IPI.Add(New ListItem("55-Saída com suspensão", 55))
        gItem_CST_IPI.Add(New ListItem("99-Outras saídas", 99))
        gItem_CST_IPI.Add(New ListItem("01-Entrada tributada com alíquota zero", 1))
        gItem_CST_IPI.Add(New ListItem("02-Entrada isenta", 2))
        gItem_CST_IPI.Add(New ListItem("03-Entrada não-tributada", 3))
        gItem_CST_IPI.Add(New ListItem("04-Entrada imune", 4))
        gItem_CST_IPI.Add(New ListItem("05-Entrada com suspensão", 5))
        gItem_CST_IPI.Add(New ListItem("49-Outras entradas", 49))

        'cEnq 02
        gItem_Enq_IPI02 = New ArrayList
        ' Enquadramento codes are kept as three-character strings so leading zeros such as "001"
        ' survive.
        gItem_Enq_IPI02.Add(New ListItem("301 educação ou de assistência social", "301"))
        gItem_Enq_IPI02.Add(New ListItem("302 estabelecimentos públicos e autárquicos da União, dos Estados, do Distrito Federal e dos Municípios, não destinados a comércio", "302"))
        gItem_Enq_IPI02.Add(New ListItem("303 Amostras de produtos para distribuição gratuita", "303"))
        gItem_Enq_IPI02.Add(New ListItem("304 Amostras de tecidos sem valor comercial", "304"))
        gItem_Enq_IPI02.Add(New ListItem("305 Pés isolados de calçados", "305"))
        gItem_Enq_IPI02.Add(New ListItem("306 Aeronaves de uso militar", "306"))
        gItem_Enq_IPI02.Add(New ListItem("307 Caixões funerários", "307"))
        gItem_Enq_IPI02.Add(New ListItem("308 Papel destinado à impressão de músicas", "308"))
        gItem_Enq_IPI02.Add(New ListItem("309 Panelas e artefatos de fabricação rústica, de pedra ou barro bruto", "309"))
        gItem_Enq_IPI02.Add(New ListItem("310 Chapéus, roupas e proteção, de couro, próprios para tropeiros", "310"))
        gItem_Enq_IPI02.Add(New ListItem("311 Material bélico", "311"))
        gItem_Enq_IPI02.Add(New ListItem("312 Automóvel nacional - missões diplomáticas", "312"))
        gItem_Enq_IPI02.Add(New ListItem("313 Veículo nacional funcionário das missões diplomáticas", "313"))
        gItem_Enq_IPI02.Add(New ListItem("314 Prod nac para Lojas Francas", "314"))
        gItem_Enq_IPI02.Add(New ListItem("315 Mat e equip dest a Itaipu Binacional", "315"))
        gItem_Enq_IPI02.Add(New ListItem("316 Prod Imp missões diplomáticas, consulados ou organismo internacional", "316"))
        gItem_Enq_IPI02.Add(New ListItem("317 Bagagem de passageiros desembaraçada com isenção do II.", "317"))
        gItem_Enq_IPI02.Add(New ListItem("318 Bagagem de passageiros desembaraçada com pagamento do II.", "318"))
        gItem_Enq_IPI02.Add(New ListItem("319 Remessas postais internacionais sujeitas a tributação simplificada", "319"))
        gItem_Enq_IPI02.Add(New ListItem("320 Máquinas e outros destinados à pesquisa científica e tecnológica", "320"))
        gItem_Enq_IPI02.Add(New ListItem("321 Prod proc estrangeira, isentos do II conforme Lei nº 8032/1990", "321"))
        gItem_Enq_IPI02.Add(New ListItem("322 Prod proc estrangeira utilizados em eventos esportivos", "322"))
        gItem_Enq_IPI02.Add(New ListItem("323 Veículos destinadas à Corpos de Bombeiros", "323"))
        gItem_Enq_IPI02.Add(New ListItem("324 consumo em congressos, feiras e exposições", "324"))
        gItem_Enq_IPI02.Add(New ListItem("325 produtos destinados a Urnas eletrônicas", "325"))
        gItem_Enq_IPI02.Add(New ListItem("326 Gasoduto Brasil – Bolívia", "326"))
        gItem_Enq_IPI02.Add(New ListItem("327 componentes adquiridos por estaleiros navais brasileiros", "327"))
        gItem_Enq_IPI02.Add(New ListItem("328 transmissores e receptores de radiotelefonia para patrulhamento policial", "328"))
        gItem_Enq_IPI02.Add(New ListItem("329 táxi adquiridos por motoristas profissionais", "329"))
        gItem_Enq_IPI02.Add(New ListItem("330 táxi por impedidos de exercer atividade por destruição, furto ou roubo do veículo adquiridos por motoristas profissionais", "330"))
        gItem_Enq_IPI02.Add(New ListItem("331 táxi adquiridos por cooperativas de trabalho", "331"))
        gItem_Enq_IPI02.Add(New ListItem("332 Automóveis p/ portadoras de deficiência física", "332"))
        gItem_Enq_IPI02.Add(New ListItem("333 Produtos recebidos em doação de representações diplomáticas", "333"))
        gItem_Enq_IPI02.Add(New ListItem("334 Franca de Manaus", "334"))
        gItem_Enq_IPI02.Add(New ListItem("335 ZFM projetos aprovados pela SUFRAMA", "335"))
        gItem_Enq_IPI02.Add(New ListItem("336 Prod nac destinados à entrada na ZFM", "336"))
        gItem_Enq_IPI02.Add(New ListItem("337 Prod ind aprovados pela SUFRAMA", "337"))
        gItem_Enq_IPI02.Add(New ListItem("338 Prod estrangeira oriundos da ZFM", "338"))
        gItem_Enq_IPI02.Add(New ListItem("339 matérias-primas extrativas vegetais de produção regional", "339"))
        gItem_Enq_IPI02.Add(New ListItem("340 Área de Livre Comércio", "340"))
        gItem_Enq_IPI02.Add(New ListItem("341 Área de Livre Comércio de Tabatinga", "341"))
        gItem_Enq_IPI02.Add(New ListItem("342 Área de Livre Comércio de Guajará-Mirim", "342"))
        gItem_Enq_IPI02.Add(New ListItem("343 Áreas de Livre Comércio de Boa Vista", "343"))
        gItem_Enq_IPI02.Add(New ListItem("344 Área de Livre Comércio de Macapá e Santana", "344"))
        gItem_Enq_IPI02.Add(New ListItem("345 Áreas de Livre Comércio de Brasiléia", "345"))
        gItem_Enq_IPI02.Add(New ListItem("346 informática para escolas das redes públicas", "346"))
        gItem_Enq_IPI02.Add(New ListItem("347 Rio 2016 – (medalhas, troféus, impressos, bens não duráveis, etc.)", "347"))
        gItem_Enq_IPI02.Add(New ListItem("348 Rio 2016 – Suspensão convertida em Isenção", "348"))
        gItem_Enq_IPI02.Add(New ListItem("349 Rio 2016 – Empresas vinculadas ao CIO", "349"))
        gItem_Enq_IPI02.Add(New ListItem("350 Rio 2016 – Saída de produtos importados pelo", "350"))
        gItem_Enq_IPI02.Add(New ListItem("351 Rio 2016 – Produtos nacionais, não duráveis", "351"))

        'cEnq 04
        gItem_Enq_IPI04 = New ArrayList
        ' Lists 04, 05 and 00 follow the same pattern as list 02: the value is the first three
        ' characters of the text, kept as a string, and the order of the Add calls is the display
        ' order.
        gItem_Enq_IPI04.Add(New ListItem("001 Livros, jornais, periódicos", "001"))
        gItem_Enq_IPI04.Add(New ListItem("002 Prod ind dest ao exterior", "002"))
        gItem_Enq_IPI04.Add(New ListItem("003 Ouro", "003"))
        gItem_Enq_IPI04.Add(New ListItem("004 Energia elétrica", "004"))
        gItem_Enq_IPI04.Add(New ListItem("005 atividades de pesquisa ou lavra de jazidas de petróleo e de gás natural", "005"))
        gItem_Enq_IPI04.Add(New ListItem("006 incorporados a produto final exportado para o Brasil", "006"))
        gItem_Enq_IPI04.Add(New ListItem("007 venda para órgão ou entidade de governo estrangeiro", "007"))

        'cEnq 05
        gItem_Enq_IPI05 = New ArrayList
        gItem_Enq_IPI05.Add(New ListItem("101 Óleo de menta em bruto", "101"))
        gItem_Enq_IPI05.Add(New ListItem("102 Feiras de amostras e promoções semelhantes", "102"))
        gItem_Enq_IPI05.Add(New ListItem("103 Depósitos fechados ou armazéns-gerais", "103"))
        gItem_Enq_IPI05.Add(New ListItem("104 Prod imp (drawback – suspensão/isenção)", "104"))
        gItem_Enq_IPI05.Add(New ListItem("105 exportação p/ empresas comerciais exportadoras, com o fim específico de exportação", "105"))
        gItem_Enq_IPI05.Add(New ListItem("106 exportação p/ recintos alfandegados onde se processe o despacho aduaneiro de exportação", "106"))
        gItem_Enq_IPI05.Add(New ListItem("107 exportação p/ outros locais onde se processe o despacho aduaneiro de exportação", "107"))
        gItem_Enq_IPI05.Add(New ListItem("108 Matérias-primas (MP), produtos intermediários (PI) e material de embalagem (ME) destinados ao executor de industrialização por encomenda – Art. 43 Inciso VI do Decreto 7.212/2010", "108"))
        gItem_Enq_IPI05.Add(New ListItem("109 Produtos industrializados por encomenda remetidos ao estabelecimento de origem – Art. 43 Inciso VII do Decreto 7.212/2010", "109"))
        gItem_Enq_IPI05.Add(New ListItem("110 Matérias-primas ou produtos intermediários remetidos para emprego em operação industrial realizada pelo remetente fora do estabelecimento – Art. 43 Inciso VIII do Decreto 7.212/2010", "110"))
        gItem_Enq_IPI05.Add(New ListItem("111 Veículo, aeronave ou embarcação destinados a emprego em provas de engenharia pelo fabricante – Art. 43 Inciso IX do Decreto 7.212/2010", "111"))
        gItem_Enq_IPI05.Add(New ListItem("112 Produtos remetidos, para industrialização ou comércio, de um para outro estabelecimento da mesma firma – Art. 43 Inciso X do Decreto 7.212/2010", "112"))
        gItem_Enq_IPI05.Add(New ListItem("113 Bens do ativo permanente remetidos a outro estabelecimento da mesma firma, para serem utilizados no processo industrial do recebedor – Art. 43 Inciso XI do Decreto 7.212/2010", "113"))
        gItem_Enq_IPI05.Add(New ListItem("114 Bens do ativo permanente remetidos a outro estabelecimento, para serem utilizados no processo industrial de produtos encomendados pelo remetente – Art. 43 Inciso XII do Decreto 7.212/2010", "114"))
        gItem_Enq_IPI05.Add(New ListItem("115 Partes e peças destinadas ao reparo de produtos com defeito de fabricação, quando a operação for executada gratuitamente, em virtude de garantia – Art. 43 Inciso XIII do Decreto 7.212/2010", "115"))
        gItem_Enq_IPI05.Add(New ListItem("116 Matérias-primas (MP), produtos intermediários (PI) e material de embalagem (ME) de fabricação nacional, vendidos a estabelecimento industrial, para industrialização de produtos destinados à exportação ou a estabelecimento comercial, para industrialização em outro estabelecimento da mesma firma ou de terceiro, de produto destinado à exportação – Nota Fiscal eletrônica Art. 43 Inciso XIV do Decreto 7.212/2010", "116"))
        gItem_Enq_IPI05.Add(New ListItem("117 Produtos para emprego ou consumo na industrialização ou elaboração de produto a ser exportado, adquiridos no mercado interno ou importados – Art. 43 Inciso XV do Decreto 7.212/2010", "117"))
        gItem_Enq_IPI05.Add(New ListItem("118 Bebidas alcóolicas e demais produtos de produção nacional acondicionados em recipientes de capacidade superior ao limite máximo permitido para venda a varejo – Art. 44 do Decreto 7.212/2010", "118"))
        gItem_Enq_IPI05.Add(New ListItem("119 Produtos classificados NCM 21.06.90.10 Ex 02, 22.01, 22.02, exceto os Ex 01 e Ex 02 do Código 22.02.90.00 e 22.03 saídos de estabelecimento industrial destinado a comercial equiparado a industrial – Art. 45 Inciso I do Decreto7.212/2010", "119"))
        gItem_Enq_IPI05.Add(New ListItem("120 Produtos classificados NCM 21.06.90.10 Ex 02, 22.01, 22.02, exceto os Ex 01 e Ex 02 do Código 22.02.90.00 e 22.03 saídos de estabelecimento comercial equiparado a industrial destinado a equiparado a industrial – Art. 45 Inciso II do Decreto7.212/2010", "120"))
        gItem_Enq_IPI05.Add(New ListItem("121 Produtos classificados NCM 21.06.90.10 Ex 02, 22.01, 22.02, exceto os Ex 01 e Ex 02 do Código 22.02.90.00 e 22.03 saídos de importador destinado a equiparado a industrial – Art. 45 Inciso III do Decreto7.212/2010", "121"))
        gItem_Enq_IPI05.Add(New ListItem("122 Matérias-primas (MP), produtos intermediários (PI) e material de embalagem (ME) destinados a estabelecimento que se dedique à elaboração de produtos classificados nos códigos previstos no art. 25 da Lei 10.684/2003 – Art. 46 Inciso I do Decreto 7.212/2010", "122"))
        gItem_Enq_IPI05.Add(New ListItem("123 Matérias-primas (MP), produtos intermediários (PI) e material de embalagem (ME) adquiridos por estabelecimentos industriais fabricantes de partes e peças destinadas a estabelecimento industrial fabricante de produto classificado no Capítulo 88 da Tipi – Art. 46 Inciso II do Decreto 7.212/2010", "123"))
        gItem_Enq_IPI05.Add(New ListItem("124 Matérias-primas (MP), produtos intermediários (PI) e material de embalagem (ME) adquiridos por pessoas jurídicas preponderantemente exportadoras – Art. 46 Inciso III do Decreto 7.212/2010", "124"))
        gItem_Enq_IPI05.Add(New ListItem("125 Materiais e equipamentos destinados a embarcações pré-registradas ou registradas no Registro Especial Brasileira – REB quando adquiridos por estaleiros navais brasileiros – Art. 46 Inciso IV do Decreto 7.212/2010", "125"))
        gItem_Enq_IPI05.Add(New ListItem("126 Aquisição por beneficiário de regime aduaneiro suspensivo do imposto, destinado a industrialização para exportação – Art. 47 do Decreto 7.212/2010", "126"))
        gItem_Enq_IPI05.Add(New ListItem("127 Desembaraço de produtos de procedência estrangeira importados por lojas francas – Art. 48 Inciso I do Decreto 7.212/2010", "127"))
        gItem_Enq_IPI05.Add(New ListItem("128 Desembaraço de maquinas, equipamentos, veículos, aparelhos e instrumentos sem similar nacional importados por empresas nacionais de engenharia, destinados à execução de obras no exterior – Art. 48 Inciso II do Decreto 7.212/2010", "128"))
        gItem_Enq_IPI05.Add(New ListItem("129 Desembaraço de produtos de procedência estrangeira com saída de repartições aduaneiras com suspensão do Imposto de Importação – Art. 48 Inciso III do Decreto 7.212/2010", "129"))
        gItem_Enq_IPI05.Add(New ListItem("130 Desembaraço de matérias-primas, produtos intermediários e materiais de embalagem, importados diretamente por estabelecimento de que tratam os incisos I a III do caput do Decreto 7.212/2010 – Art. 48 Inciso IV do Decreto 7.212/2010", "130"))
        gItem_Enq_IPI05.Add(New ListItem("131 Remessa de produtos para a ZFM destinados ao seu consumo interno, utilização ou industrialização – Art. 84 do Decreto 7.212/2010", "131"))
        gItem_Enq_IPI05.Add(New ListItem("132 Remessa de produtos para a ZFM destinados à exportação – Art. 85 Inciso I do Decreto 7.212/2010", "132"))
        gItem_Enq_IPI05.Add(New ListItem("133 Produtos que, antes de sua remessa à ZFM, forem enviados pelo seu fabricante a outro estabelecimento, para industrialização adicional, por conta e ordem do destinatário – Art. 85 Inciso II do Decreto 7.212/2010", "133"))
        gItem_Enq_IPI05.Add(New ListItem("134 Desembaraço de produtos de procedência estrangeira importados pela ZFM quando ali consumidos ou utilizados, exceto armas, munições, fumo, bebidas alcoólicas e automóveis de passageiros. – Art. 86 do Decreto 7.212/2010", "134"))
        gItem_Enq_IPI05.Add(New ListItem("135 Remessa de produtos para a Amazônia Ocidental destinados ao seu consumo interno ou utilização – Art. 96 do Decreto 7.212/2010", "135"))
        gItem_Enq_IPI05.Add(New ListItem("136 Entrada de produtos estrangeiros na Área de Livre Comércio de Tabatinga – ALCT destinados ao seu consumo interno ou utilização – Art. 106 do Decreto 7.212/2010", "136"))
        gItem_Enq_IPI05.Add(New ListItem("137 Entrada de produtos estrangeiros na Área de Livre Comércio de Guajará-Mirim – ALCGM destinados ao seu consumo interno ou utilização – Art. 109 do Decreto 7.212/2010", "137"))
        gItem_Enq_IPI05.Add(New ListItem("138 Entrada de produtos estrangeiros nas Áreas de Livre Comércio de Boa Vista – ALCBV e Bomfim – ALCB destinados a seu consumo interno ou utilização – Art. 112 do Decreto 7.212/2010", "138"))
        gItem_Enq_IPI05.Add(New ListItem("139 Entrada de produtos estrangeiros na Área de Livre Comércio de Macapá e Santana – ALCMS destinados a seu consumo interno ou utilização – Art. 116 do Decreto 7.212/2010", "139"))
        gItem_Enq_IPI05.Add(New ListItem("140 Entrada de produtos estrangeiros nas Áreas de Livre Comércio de Brasiléia – ALCB e de Cruzeiro do Sul – ALCCS destinados a seu consumo interno ou utilização – Art. 119 do Decreto 7.212/2010", "140"))
        gItem_Enq_IPI05.Add(New ListItem("141 Remessa para Zona de Processamento de Exportação – ZPE – Art. 121 do Decreto 7.212/2010", "141"))
        gItem_Enq_IPI05.Add(New ListItem("142 Setor Automotivo – Desembaraço aduaneiro, chassis e outros – regime aduaneiro especial – industrialização 87.01 a 87.05 – Art. 136, I do Decreto 7.212/2010", "142"))
        gItem_Enq_IPI05.Add(New ListItem("143 Setor Automotivo – Do estabelecimento industrial produtos 87.01 a 87.05 da TIPI – mercado interno – empresa comercial atacadista controlada por PJ encomendante do exterior. – Art. 136, II do Decreto 7.212/2010", "143"))
        gItem_Enq_IPI05.Add(New ListItem("144 Setor Automotivo – Do estabelecimento industrial – chassis e outros classificados nas posições 84.29, 84.32, 84.33, 87.01 a 87.06 e 87.11 da TIPI. – Art. 136, III do Decreto 7.212/2010", "144"))
        gItem_Enq_IPI05.Add(New ListItem("145 Setor Automotivo – Desembaraço aduaneiro, chassis e outros classificados nas posições 84.29, 84.32, 84.33, 87.01 a 87.06 e 87.11 da TIPI quando importados diretamente por estabelecimento industrial – Art. 136, IV do Decreto 7.212/2010", "145"))
        gItem_Enq_IPI05.Add(New ListItem("146 Setor Automotivo – do estabelecimento industrial matérias-primas, os produtos intermediários e os materiais de embalagem, adquiridos por fabricantes, preponderantemente, de componentes, chassis e outros classificados nos Códigos 84.29, 8432.40.00, 8432.80.00, 8433.20, 8433.30.00, 8433.40.00, 8433.5 e 87.01 a 87.06 da TIPI – Art. 136, V do Decreto 7.212/2010", "146"))
        gItem_Enq_IPI05.Add(New ListItem("147 Setor Automotivo – Desembaraço aduaneiro, as matérias-primas, os produtos intermediários e os materiais de embalagem, importados diretamente por fabricantes, preponderantemente, de componentes, chassis e outros classificados nos Códigos 84.29, 8432.40.00, 8432.80.00, 8433.20, 8433.30.00, 8433.40.00, 8433.5 e 87.01 a 87.06 da TIPI – Art. 136, VI do Decreto 7.212/2010", "147"))
        gItem_Enq_IPI05.Add(New ListItem("148 Bens de Informática e Automação – matérias-primas, os produtos intermediários e os materiais de embalagem, quando adquiridos por estabelecimentos industriais fabricantes dos referidos bens. – Art. 148 do Decreto 7.212/2010", "148"))
        gItem_Enq_IPI05.Add(New ListItem("149 Reporto – Saída de Estabelecimento de máquinas e outros quando adquiridos por beneficiários do REPORTO – Art. 166, I do Decreto 7.212/2010", "149"))
        gItem_Enq_IPI05.Add(New ListItem("150 Reporto – Desembaraço aduaneiro de máquinas e outros quando adquiridos por beneficiários do REPORTO – Art. 166, II do Decreto 7.212/2010", "150"))
        gItem_Enq_IPI05.Add(New ListItem("151 Repes – Desembaraço aduaneiro – bens sem similar nacional importados por beneficiários do REPES – Art. 171 do Decreto 7.212/2010", "151"))
        gItem_Enq_IPI05.Add(New ListItem("152 Recine – Saída para beneficiário do regime – Art. 14, III da Lei 12.599/2012", "152"))
        gItem_Enq_IPI05.Add(New ListItem("153 Recine – Desembaraço aduaneiro por beneficiário do regime – Art. 14, IV da Lei 12.599/2012", "153"))
        gItem_Enq_IPI05.Add(New ListItem("154 Reif – Saída para beneficiário do regime – Lei 12.794/1013, art. 8, III", "154"))
        gItem_Enq_IPI05.Add(New ListItem("155 Reif – Desembaraço aduaneiro por beneficiário do regime – Lei 12.794/1013, art. 8, IV", "155"))
        gItem_Enq_IPI05.Add(New ListItem("156 Repnbl-Redes – Saída para beneficiário do regime – Lei nº 12.715/2012, art. 30, II", "156"))
        gItem_Enq_IPI05.Add(New ListItem("157 Recompe – Saída de matérias-primas e produtos intermediários para beneficiários do regime – Decreto nº 7.243/2010, art. 5º, I", "157"))
        gItem_Enq_IPI05.Add(New ListItem("158 Recompe – Saída de matérias-primas e produtos intermediários destinados a industrialização de equipamentos – Programa Estímulo Universidade-Empresa – Apoio à Inovação – Decreto nº 7.243/2010, art. 5º, III", "158"))
        gItem_Enq_IPI05.Add(New ListItem("159 Rio 2016 – Produtos nacionais, duráveis, uso e consumo dos eventos, adquiridos pelas pessoas jurídicas mencionadas no § 2o do art. 4o da Lei nº 12.780/2013 – Lei nº 12.780/2013, Art. 13", "159"))
        gItem_Enq_IPI05.Add(New ListItem("160 Regime Especial de Admissão Temporária nos Termos do Art. 2o da IN 1361/2013", "160"))
        gItem_Enq_IPI05.Add(New ListItem("161 Regime Especial de Admissão Temporária nos termos do art. 5o da IN 1361/2013", "161"))
        gItem_Enq_IPI05.Add(New ListItem("162 Regime Especial de Admissão Temporária nos termos do art. 7o da IN 1361/2013 (Suspensão com pagamento de tributos diferidos até a duração do regime, limitado a 100% do valor original)", "162"))

        'cEnq 00
        gItem_Enq_IPI00 = New ArrayList
        ' In this list 999 is added first, so it is the first entry shown even though its number
        ' is the highest of the list.
        gItem_Enq_IPI00.Add(New ListItem("999 Tributação normal IPI; Outros;", "999"))
        gItem_Enq_IPI00.Add(New ListItem("601 Equipamentos destinados à pesquisa", "601"))
        gItem_Enq_IPI00.Add(New ListItem("602 Equipamentos destinados à PDTI e PDTA", "602"))
        gItem_Enq_IPI00.Add(New ListItem("603 Microcomputadores e outros de até R$11.000,00, unidades de disco, circuitos, etc, destinados a bens de informática ou automação. Centro-Oeste SUDAM SUDENE – Art. 142, I do Decreto 7.212/2010", "603"))
        gItem_Enq_IPI00.Add(New ListItem("604 Microcomputadores e outros de até R$11.000,00, unidades de disco, circuitos, etc, destinados a bens de informática ou automação. – Art. 142, I do Decreto 7.212/2010", "604"))
        gItem_Enq_IPI00.Add(New ListItem("605 Bens de informática não incluídos no art. 142 do Decreto 7.212/2010 – Produzidos no Centro-Oeste, SUDAM, SUDENE – Art. 143, I do Decreto 7.212/2010", "605"))
        gItem_Enq_IPI00.Add(New ListItem("606 Bens de informática não incluídos no art. 142 do Decreto 7.212/2010 – Art. 143, II do Decreto 7.212/2010", "606"))
        gItem_Enq_IPI00.Add(New ListItem("607 Padis – Art. 150 do Decreto 7.212/2010", "607"))
        gItem_Enq_IPI00.Add(New ListItem("608 Patvd – Art. 158 do Decreto 7.212/2010", "608"))

    End Sub


    ''' <summary>
    ''' Builds the pricing help text into HelpNeg. vAliICMSEst and vAliICMSOut are used only in the
    ''' printed substitution formula.
    ''' </summary>
    Public Sub gSubFormaHelpCond(ByRef vNotaItem As tyMatItemVda, Optional ByVal vAliICMSEst As Decimal = 0, Optional ByVal vAliICMSOut As Decimal = 0)

        ' vVlrTmp first holds the rounded table price and is then replaced by the adjusted price.
        ' The adjusted price feeds both the printed adjusted value and the negotiable limit.
        Dim vVlrTmp As Decimal
        Dim vStrDesc As String

        ' The text is rebuilt from empty on each call, so an earlier HelpNeg is replaced rather
        ' than extended.
        vStrDesc = ""

        ' CodTab values 0 to 3 match the levels set by the price policy lookup; any other value
        ' prints no label.
        If vNotaItem.CodTab = 0 Then
            vStrDesc = "**Preço de tabela**" & vbCrLf
        ElseIf vNotaItem.CodTab = 1 Then
            vStrDesc = "**Preço especial por tipo de cliente**" & vbCrLf
        ElseIf vNotaItem.CodTab = 2 Then
            vStrDesc = "**Preço especial por tipo de material**" & vbCrLf
        ElseIf vNotaItem.CodTab = 3 Then
            vStrDesc = "**Preço especial para este produto**" & vbCrLf
        End If

        ' The table price is rounded before the factors are applied. The adjusted price is
        ' therefore computed from the same rounded figure that is printed as the table value.
        vVlrTmp = gFunArredonda(vNotaItem.VlrTabela, gParMatCasaDecVend)

        vStrDesc = vStrDesc & vbCrLf

        ' The mask has gParMatCasaDecVend zeros after the point, so a setting of 2 gives #,##0.00
        ' and a table price of 1234.5 prints with two decimals and a thousands group.
        vStrDesc = vStrDesc & "- Valor de tabela : " & Format(vVlrTmp, "#,##0." & New String("0", gParMatCasaDecVend)) & "  " & vbCrLf

        ' The adjusted price applies both factors. A product above 1 is shown as an increase, so
        ' 1.10 × 1.00 prints a 10 percent increase.
        vVlrTmp = gFunArredonda(vVlrTmp * vNotaItem.FatorMult * vNotaItem.FatorMulPg, gParMatCasaDecVend)
        ' A combined factor of exactly 1 prints neither an increase nor a discount line, only the
        ' adjusted value, which then equals the table value.
        If (vNotaItem.FatorMult * vNotaItem.FatorMulPg) > 1 Then
            vStrDesc = vStrDesc & "- Acrescimo de : " & Trim(Str(((vNotaItem.FatorMult * vNotaItem.FatorMulPg) - 1) * 100)) & " % " & vbCrLf
        ElseIf (vNotaItem.FatorMult * vNotaItem.FatorMulPg) < 1 Then
            ' With FatorMult 0.90 and FatorMulPg 1.00 the product is 0.90, so this line prints a
            ' 10 percent discount.
            vStrDesc = vStrDesc & "- Desconto de : " & Trim(Str((1 - (vNotaItem.FatorMult * vNotaItem.FatorMulPg)) * 100)) & " % " & vbCrLf
        End If

        vStrDesc = vStrDesc & "- Valor ajustado  : " & Format(vVlrTmp, "#,##0." & New String("0", gParMatCasaDecVend)) & "  " & vbCrLf


        ' The negotiable limit is computed from the adjusted price, so the margin applies after
        ' the factors.
        If vNotaItem.PerNeg > 0 Then
            ' The limit is printed with the same mask as the prices, followed by the PerNeg
            ' percentage in parentheses. The limit comes from gFunCalcValorMinimoArr, the same
            ' rule that sets VlrMinimo, so the text and the stored minimum agree.
            vStrDesc = vStrDesc & "- Negociável até o limite de " & Format(gFunCalcValorMinimoArr(vVlrTmp, vNotaItem.PerNeg), "#,##0." & New String("0", gParMatCasaDecVend)) & " (" & Trim(Str(vNotaItem.PerNeg)) & "%) " & vbCrLf
        Else
            vStrDesc = vStrDesc & "- S/ Negociação " & vbCrLf
        End If

        If IsDate(vNotaItem.DtaValidade) Then
            vStrDesc = vStrDesc & "  *****************************" & vbCrLf
            ' The date is printed as day, month and four-digit year, framed by two rows of
            ' asterisks.
            vStrDesc = vStrDesc & "  * Preço valido até " & Format(vNotaItem.DtaValidade, "dd/MM/yyyy") & " * " & vbCrLf
            vStrDesc = vStrDesc & "  *****************************" & vbCrLf
        End If

        ' The formula prints each rate as a fraction, so 18 shows as 0.18.
        If vNotaItem.VlrIcmsSub <> 0 Then
            ' The substitution lines show the ST value and MVA with two decimals.
            ' CarregaPoliticaPreco passes both rates as 0, so a help text built from there prints
            ' 0.00 for each rate in the formula.
            vStrDesc = vStrDesc & "ICMS ST: R$ " & Format(vNotaItem.VlrIcmsSub, "0.00") & " MVA:" & Format(vNotaItem.VlrMVA, "0.00") & "%" & vbCrLf
            vStrDesc = vStrDesc & "Formula: (" & Format(vNotaItem.VlrBaseSub, "#,##0.00") & " X " & Format(vAliICMSEst / 100, "0.00") & ") - (" & Format(vNotaItem.VlrTotal, "#,##0.00") & " X " & Format(vAliICMSOut / 100, "0.00") & ")"

        Else
            ' Without substitution only the item's AliICMS percentage is printed, and no line
            ' break follows it.
            vStrDesc = vStrDesc & "ICMS: " & Format(vNotaItem.AliICMS, "0.00") & "%"
        End If

        ' HelpNeg is the only field this routine changes. The item is passed ByRef, so the
        ' caller's copy receives the text.
        vNotaItem.HelpNeg = vStrDesc
    End Sub

    ''' <summary>
    ''' Returns the lowest price that a discount of vPercDesc percent allows on vValor, rounded to
    ''' gParMatCasaDecVend decimals. CarregaPoliticaPreco calls it for VlrMinimo and VlrMoedaMin and
    ''' gSubFormaHelpCond for the printed limit, so all three follow the same rule. A PerNeg of 0
    ''' returns vValor rounded, since no discount is subtracted.
    ''' </summary>
    Public Function gFunCalcValorMinimoArr(ByVal vValor As Decimal, ByVal vPercDesc As Decimal) As Decimal

        Dim vVlrMinimo As Decimal
        Dim vLoop As Decimal
        Dim vPercDescArr As Decimal
        Dim vPercDescCalc As Decimal

        ' A zero value returns zero at once; the percentage checks below divide by vValor.
        If (vValor = 0) Then
            gFunCalcValorMinimoArr = 0
            Exit Function
        End If

        ' vPercDescArr is the working rate that the loop lowers, while vPercDesc stays the target
        ' that each pass is checked against. Example: 100.00 at 5 percent gives 95.00, whose
        ' recomputed discount is exactly 5.00, so the loop does not run.
        vPercDescArr = vPercDesc

        'Calcular o valor mínímo
        vVlrMinimo = gFunArredonda(vValor - ((vPercDescArr * vValor) / 100), gParMatCasaDecVend)

        'VERIFICAR SE ARREDONDADO EXISTE O ESTE DESCONTO NO MÁXIMO DE USUÁRIO
        vPercDescCalc = gFunArredonda(((vValor - vVlrMinimo) * 100) / vValor, 2)

        ' The loop lowers the applied percentage by however much the rounded discount overshoots
        ' vPercDesc. It repeats until the rounded discount is no longer above vPercDesc, so the
        ' minimum returned never grants more than the allowed percentage once rounding is applied.
        ' Example with two decimals and nearest rounding: 1.00 at 12.6% gives 0.874, rounded to
        ' 0.87, which is a 13.00% discount. The 0.4 overshoot lowers the rate to 12.2%, giving
        ' 0.878, rounded to 0.88, which is 12.00%. The loop stops and 0.88 is returned.
        vLoop = vPercDescCalc - vPercDesc
        ' A zero or negative difference means the rounded discount is at or below the limit, and
        ' it is accepted as it is. Only an overshoot is corrected, because the discount recomputed
        ' from the rounded price can rise above the allowed rate.
        Do While (vLoop > 0)
            'VERIFICAR SE ARREDONDADO EXISTE O ESTE DESCONTO NO MÁXIMO DE USUÁRIO
            vPercDescArr = vPercDescArr - vLoop
            ' Each pass recomputes the minimum from the lowered rate with the same rounding. The
            ' discount is then measured again to two decimals against the original target.
            vVlrMinimo = gFunArredonda(vValor - ((vPercDescArr * vValor) / 100), gParMatCasaDecVend)

            vPercDescCalc = gFunArredonda(((vValor - vVlrMinimo) * 100) / vValor, 2)

            vLoop = vPercDescCalc - vPercDesc
        Loop
        gFunCalcValorMinimoArr = vVlrMinimo
        vPercDesc = vPercDescCalc
    End Function

    ''' <summary>
    ''' The function fills mtyNotaItem by reference and returns the product code on success. It
    ''' returns "" when the code is invalid, unavailable or cancelled, with the reason placed in
    ''' vMSG except on cancel. It opens its own connection.
    ''' </summary>
    Public Function gFunSprIncluiNovoItemVenda(ByRef vTextBox As System.Windows.Forms.TextBox, ByRef mtyNotaItem As tyMatItemVda, ByVal mnSeqEmp As Integer, ByVal mnCodLojCorrente As Integer, ByVal vCodPre As Integer, ByVal vFatorMulPg As Decimal, ByVal vUF As String, ByRef vMSG As String, Optional ByVal vCodCfo As String = "", Optional ByVal vCodMoe As String = "", Optional ByVal vCotacao As Decimal = 0, Optional ByVal vCodMoeAlt As String = "", Optional ByVal vCotacaoAlt As Decimal = 0) As String

        ' vPreco receives the sale price column of the final product query. It is passed by value
        ' to CarregaPoliticaPreco, which derives every price field of the item from it.
        Dim vPreco As Decimal
        Dim vCodPrd As String = ""
        Dim vCodVar As String = ""
        Dim vSQl As String
        Dim vCodFam As String
        Dim vDesVarCom As String
        Dim vCodInt As String = ""
        ' One reader variable is reused for every query. Each reader is closed before the next
        ' gSubOpenDynaset call opens another on the same connection, since the code keeps only one
        ' reader at a time.
        Dim rsQuery As System.Data.SqlClient.SqlDataReader
        Dim vFlaInvalida As Boolean
        Dim SQLConnect As New System.Data.SqlClient.SqlConnection
        Dim mnLinha As Integer


        gFunSprIncluiNovoItemVenda = ""

        Try
            ' If the connection cannot be opened, the error text is shown and the function returns
            ' "". This exit comes before the Try whose Finally closes the connection.
            SQLConnect = New System.Data.SqlClient.SqlConnection(gConnectSys)
            SQLConnect.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            gFunSprIncluiNovoItemVenda = ""
            Exit Function
        End Try

        ' Everything after the connection opens sits in this Try, so the Finally closes the
        ' connection on every Exit Function below as well as at the normal end.
        Try
        ' Empty text returns "" with no message.
        If Trim(vTextBox.Text) = "" Then
            Exit Function
        End If

        ' In mode 2 a stock centre is required before any lookup.
        If gParSubProduto = 2 Then
            If mnCodLojCorrente = 0 Then
                vMSG = "Deve ser definido o centro de estoque"
                Exit Function
            End If
        End If

        ' Tag holds "NaoProcura" while the lookup runs. Every Exit Function after this point, and
        ' the normal end, resets it to empty; the exits above leave it untouched.
        vTextBox.Tag = "NaoProcura"


        vFlaInvalida = False
        'Carregando os dados para submeter a pesquisa
        If InStr(vTextBox.Text, "|") > 0 Then
            ' A "|" in the text splits it into product and variant, so "ABC|001" gives product
            ' "ABC" and variant "001". Mask lengths are not checked on this path, and the variant
            ' skips the resolution step below.
            Dim vTexto As String = vTextBox.Text
            vCodPrd = gFunPegaPalDelimitado(vTexto, "|")
            vCodVar = gFunPegaPalDelimitado(vTexto, "|")
        Else
            ' When subproducts are enabled, the typed length decides whether the text is a product
            ' alone, a product with its variant, or a short number to be padded.
            If gParSubProduto > 0 Then
                ' The typed length must match the configured masks exactly. With a 6-character
                ' material mask and a 3-character sub mask, 6 characters mean a product alone and
                ' 9 mean product plus variant.
                If Len(Trim(vTextBox.Text)) = Len(gParCodigoMaterialFormato) Then
                    vCodPrd = vTextBox.Text
                    vCodVar = ""
                ElseIf Len(Trim(vTextBox.Text)) = Len(gParCodigoMaterialFormato) + Len(gParCodigoSubMatFormato) Then
                    If gParDigVerCodMaterial <> 0 Then
                        ' Example with a 6-character material mask and a 3-character sub mask:
                        ' "123456789" splits into product "123456" and variant "789".
                        vCodPrd = Mid(vTextBox.Text, 1, Len(gParCodigoMaterialFormato))
                        vCodVar = Mid(vTextBox.Text, Len(gParCodigoMaterialFormato) + 1, Len(gParCodigoSubMatFormato))
                    Else
                        vCodPrd = Mid(vTextBox.Text, 1, Len(gParCodigoMaterialFormato))
                        vCodVar = Mid(vTextBox.Text, Len(gParCodigoMaterialFormato) + 1, Len(gParCodigoSubMatFormato))
                    End If
                Else
                    ' A shorter numeric entry is left-padded with zeros to the mask length, so
                    ' "42" becomes "000042" with a 6-character mask. This padding does not happen
                    ' when gParSubProduto is 3.
                    If Len(Trim(vTextBox.Text)) < Len(gParCodigoMaterialFormato) And (gFunIsNumeric(Trim(vTextBox.Text))) And gParSubProduto <> 3 Then
                        vCodPrd = Format(Val(vTextBox.Text), New String("0", Len(gParCodigoMaterialFormato)))
                        vCodVar = ""
                    Else
                        ' The text is marked invalid when it is shorter but not numeric, shorter
                        ' under gParSubProduto 3, or of any length other than the two masks. It
                        ' may still be found below as an internal code.
                        vFlaInvalida = True
                        vCodVar = ""
                    End If
                End If
            Else
                ' Without subproducts only an entry of exactly the material mask length is looked
                ' up. Shorter numbers are not padded on this path.
                If Len(Trim(vTextBox.Text)) = Len(gParCodigoMaterialFormato) Then
                    vCodPrd = vTextBox.Text
                Else
                    vFlaInvalida = True
                End If
            End If
        End If

        ' The product table is queried only when the parsing above accepted the text. A rejected
        ' text goes straight to the internal-code attempt.
        If Not vFlaInvalida Then

            vSQl = ""
            vSQl = vSQl & "SELECT "
            vSQl = vSQl & "   CodFam, "
            vSQl = vSQl & "   CodInt "
            vSQl = vSQl & "FROM "
            vSQl = vSQl & "   StCadPro "
            vSQl = vSQl & "WHERE "
            vSQl = vSQl & "   CodPrd = '" & Replace(vCodPrd, "'", "''") & "'"

            ' If gSubOpenDynaset reports failure, no reader is read and vFlaInvalida keeps the
            ' value the parsing gave it.
            If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                ' When the product code is not found, the typed text is kept so that it can be
                ' retried below as an internal code.
                If Not rsQuery.Read() Then
                    vFlaInvalida = True
                    vCodPrd = vTextBox.Text
                    vCodVar = ""
                Else
                    vCodFam = gFunMostra(rsQuery, "CodFam", "")
                    vCodInt = gFunMostra(rsQuery, "CodInt", "")
                End If
                rsQuery.Close()
            End If
        End If

        'CodInt
        If vFlaInvalida Then
            ' The internal-code lookup runs only when gParCodMatInt is set; otherwise the invalid
            ' flag stands. If several products share one CodInt, the first row read is used, and
            ' with no ORDER BY that row is not fixed.
            If gParCodMatInt Then
                ' The whole trimmed text is compared with CodInt, not the parsed product code. A
                ' padded code such as "000042" is therefore not the value searched here.
                vSQl = "SELECT " & _
                        "CodPrd , " & _
                        "CodFam " & _
                    "FROM StCadPro " & _
                    "WHERE CodInt = '" & Replace(Trim(vTextBox.Text), "'", "''") & "'"
                If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                    If Not rsQuery.Read() Then
                        vFlaInvalida = True
                    Else
                        vCodInt = vTextBox.Text
                        vCodPrd = gFunMostra(rsQuery, "CodPrd", "")
                        vCodFam = gFunMostra(rsQuery, "CodFam", "")
                        ' A match clears the invalid flag and replaces the product code with the
                        ' one linked to the internal code, so the later queries use the real
                        ' product.
                        vFlaInvalida = False
                    End If
                    rsQuery.Close()
                End If
            End If
        End If

        ' This exit covers both a text that parsing rejected and a code found neither as a product
        ' nor as an internal code.
        If vFlaInvalida Then
            vMSG = "Código Inválido"
            gFunSprIncluiNovoItemVenda = ""
            vTextBox.Tag = ""
            Exit Function
        End If

        ' A variant is resolved only when subproducts or barcodes are enabled and none was typed.
        ' Count(*) always returns one row, so with no matching variant Qtde is 0 and CodVar is
        ' null, which falls back to all zeros.
        If gParSubProduto > 0 Or gParCodBarra = 1 Then
            ' A variant already given, typed as part of the code or split from "|", skips this
            ' resolution and is used as it stands.
            If vCodVar = "" Then

                vSQl = ""
                vSQl = vSQl & "SELECT "
                vSQl = vSQl & "   Count(*) as Qtde, "
                vSQl = vSQl & "   max(CodVar) as CodVar, "
                vSQl = vSQl & "   max(DesVar) as DesVar "
                vSQl = vSQl & "FROM   "
                vSQl = vSQl & "   StTabQtde "
                vSQl = vSQl & "WHERE  "
                vSQl = vSQl & "   stTabQtde.SeqEmp = " & Str(mnSeqEmp) & " AND "
                vSQl = vSQl & "   stTabQtde.SeqLoj = " & Str(mnCodLojCorrente) & " AND "
                vSQl = vSQl & "   stTabQtde.CodPrd = '" & Replace(vCodPrd, "'", "''") & "' AND "
                vSQl = vSQl & "   stTabQtde.FlaDesativo = 0 "
                ' With gParCodBarra = 1, only variants that have stock, or the '00000' variant,
                ' are counted and offered.
                If gParCodBarra = 1 Then
                    vSQl = vSQl & "   AND (stTabQtde.Qtde > 0 OR stTabQtde.CodVar = '00000') "
                End If

                If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                    ' With zero or one matching variant the else branch takes the MAX values
                    ' directly and no dialog is shown. Only a count above one opens the selection
                    ' form.
                    If rsQuery.Read() Then
                        ' With more than one active variant the user picks one in
                        ' frmGENSelSubProduto. Grid column 0 holds the code, 1 the description, 4
                        ' the description with its complement and 5 the quantity. Cancelling
                        ' returns "" without filling the item or setting vMSG.
                        If gFunMostra(rsQuery, "Qtde", 0) > 1 Then
                            rsQuery.Close()

                            'Searching the subproduct for the code
                            vSQl = ""
                            vSQl = vSQl & "SELECT "
                            vSQl = vSQl & "   StTabQtde.DesVar , "
                            vSQl = vSQl & "   StTabQtde.DesVarCom , "
                            vSQl = vSQl & "   StTabQtde.CodVar , "
                            vSQl = vSQl & "   StTabQtde.Qtde "
                            vSQl = vSQl & "FROM  "
                            vSQl = vSQl & "   stTabQtde "
                            vSQl = vSQl & "   LEFT JOIN StCadpro "
                            vSQl = vSQl & "     ON StCadpro.CodPrd = StTabQtde.CodPrd "
                            vSQl = vSQl & "   LEFT JOIN StSubproduto "
                            vSQl = vSQl & "     ON StSubproduto.CodFam = StCadpro.CodFam AND "
                            vSQl = vSQl & "        StSubproduto.CodVar = StTabQtde.CodVar "
                            vSQl = vSQl & "WHERE "
                            vSQl = vSQl & "   stTabQtde.SeqEmp = " & Str(mnSeqEmp) & " AND "
                            vSQl = vSQl & "   stTabQtde.SeqLoj = " & Str(mnCodLojCorrente) & " AND "
                            vSQl = vSQl & "   stTabQtde.CodPrd = '" & Replace(vCodPrd, "'", "''") & "' AND "
                            vSQl = vSQl & "   stTabQtde.FlaDesativo = 0 "
                            If gParCodBarra = 1 Then
                                vSQl = vSQl & "   AND (stTabQtde.Qtde > 0 OR stTabQtde.CodVar = '00000') "
                            End If
                            vSQl = vSQl & "ORDER BY "
                            vSQl = vSQl & "   StSubproduto.CodSeq , "
                            vSQl = vSQl & "   StTabQtde.DesVar "

                            If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                                ' The grid of the dialog form is cleared first, so rows left from
                                ' an earlier lookup are not offered again.
                                frmGENSelSubProduto.sprItens.Rows.Clear()
                                Do While rsQuery.Read()
                                    With frmGENSelSubProduto
                                        ' Each row read adds one grid row, and mnLinha is its
                                        ' zero-based index, the last row of the grid.
                                        .sprItens.RowCount = .sprItens.RowCount + 1

                                        mnLinha = .sprItens.RowCount - 1
                                        .sprItens.Item(0, mnLinha).Value = gFunMostra(rsQuery, "CodVar", "")
                                        .sprItens.Item(1, mnLinha).Value = gFunMostra(rsQuery, "DesVar", "")
                                        .sprItens.Item(4, mnLinha).Value = gFunMostra(rsQuery, "DesVar", "") + "-" + gFunMostra(rsQuery, "DesVarCom", "")
                                        ' Column 5 gets the quantity as text written by Str, not
                                        ' formatted to the product's quantity decimals.
                                        .sprItens.Item(5, mnLinha).Value = Str(gFunMostra(rsQuery, "Qtde", 0))
                                    End With
                                Loop
                                rsQuery.Close()
                            End If

                            ' ShowDialog blocks until the form closes. The choice is then taken
                            ' from the form's mnCancel flag and its grid.
                            frmGENSelSubProduto.ShowDialog()

                            If frmGENSelSubProduto.mnCancel Then
                                gFunSprIncluiNovoItemVenda = ""
                                vTextBox.Tag = ""
                                Exit Function
                            End If

                            Dim mnLinhaSel As Integer
                            ' The chosen variant is read from the row of the grid's current cell,
                            ' so a current cell must exist when the dialog closes without
                            ' cancelling.
                            mnLinhaSel = frmGENSelSubProduto.sprItens.CurrentCell.RowIndex
                            vCodVar = frmGENSelSubProduto.sprItens.Item(0, mnLinhaSel).Value
                            ' vDesVarCom receives column 1, the plain DesVar text, not the
                            ' combined description shown in column 4.
                            vDesVarCom = frmGENSelSubProduto.sprItens.Item(1, mnLinhaSel).Value
                        Else
                            vDesVarCom = gFunMostra(rsQuery, "DesVar", "")
                            vCodVar = gFunMostra(rsQuery, "CodVar", New String("0", Len(gParCodigoSubMatFormato)))
                            rsQuery.Close()
                        End If
                        ' A blank code returned by the dialog or the query is replaced by zeros,
                        ' so a blank variant is not passed on to the stock join below.
                        If Trim(vCodVar) = "" Then
                            vCodVar = New String("0", Len(gParCodigoSubMatFormato))
                        End If
                    End If
                End If
            End If
        Else
            ' Without subproducts or barcodes, a missing variant becomes all zeros of the sub mask
            ' length, so the StTabQtde join targets that default variant.
            If vCodVar = "" Then
                vCodVar = New String("0", Len(gParCodigoSubMatFormato))
            End If
        End If

        ' Two query forms follow. The subproduct or barcode form takes the description from the
        ' variant row first, filters out deactivated variants and returns 0 for QtdComp. The plain
        ' form takes the description from the product, counts composition rows and also reads
        ' FlaCompLock. Both take the price from the variant row first.
        If gParSubProduto > 0 Or gParCodBarra = 1 Then
            vSQl = ""
            vSQl = vSQl & "SELECT  "
            ' Description and price at variant level override the product's whenever the StTabQtde
            ' row exists.
            vSQl = vSQl & "   COALESCE(StTabQtde.DESCRICAO, StCadPro.DESCRICAO) AS DESCRICAO , "
            vSQl = vSQl & "   StCadPro.Descr_Det , "
            vSQl = vSQl & "   StCadPro.Descr_Det2 , "
            vSQl = vSQl & "   StCadPro.Descr_Det3 , "
            vSQl = vSQl & "   StCadPro.Descr_Det4 , "
            vSQl = vSQl & "   StTabQtde.Qtde , "
            ' Available quantity is physical stock minus the quantity reserved for outgoing
            ' orders, with nulls counted as zero. This is the figure gParRestricao05 = 2 checks.
            vSQl = vSQl & "   COALESCE(StTabQtde.Qtde,0) - COALESCE(StTabQtde.QtdePedSai,0) as QtdeDisp, "
            ' QtdeAtu is coalesced to zero in this form, so a missing stock row yields 0 rather
            ' than null.
            vSQl = vSQl & "   COALESCE(StTabQtde.QtdeAtu,0) AS QtdeAtu, "
            vSQl = vSQl & "   StCadPro.UN, "
            vSQl = vSQl & "   StCadPro.QtdDec, "
            vSQl = vSQl & "   StCadPro.FlaNaoMov, "
            vSQl = vSQl & "   StCadPro.FlaComPreco, "
            vSQl = vSQl & "   StCadPro.NovoCodigo, "
            vSQl = vSQl & "   StCadPro.CodFam, "
            vSQl = vSQl & "   StCadPro.Local, "
            vSQl = vSQl & "   StCadPro.DimAlt, "
            vSQl = vSQl & "   StCadPro.DimLar, "
            vSQl = vSQl & "   StCadPro.DimQtde, "
            vSQl = vSQl & "   StCadPro.FlaServ, "
            vSQl = vSQl & "   0 AS QtdComp, "

            ' With no fixed sale currency there are four cases. vCodMoe alone: use the stored
            ' price in that currency, else the local price divided by the quote, or 0 when the
            ' quote is zero. Both codes: also try the alternate currency price converted by the
            ' quote ratio, for example 10.00 × 5.00 ÷ 4.00 = 12.50. Only vCodMoeAlt: use the local
            ' price, else the alternate price times vCotacaoAlt. Neither: the local price fills
            ' both columns.
            If gParMoedaVenda = "" Then
                If vCodMoe <> "" And vCodMoeAlt = "" Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    ' Str always writes a period as the decimal separator whatever the regional
                    ' settings, which the SQL text needs. It also puts a leading space before
                    ' positive numbers.
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " = 0 THEN 0 "
                    ' SQL CASE takes the first WHEN that matches. A stored price in the currency
                    ' therefore wins, and the local price is divided by the quote only when that
                    ' stored price is missing or zero.
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " <> 0 THEN Math.Round(COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend) / " & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0) <> 0 THEN StCadProMoe.VlrMoeVend "
                    vSQl = vSQl & "END AS Preco_Vend,"
                ElseIf vCodMoe <> "" And vCodMoeAlt <> "" Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    ' Here the first WHEN is the alternate-currency path, so it is tried before
                    ' the local-price division whenever both could apply.
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " <> 0 AND COALESCE(StCadProAlt.VlrMoeVend, 0) <> 0 THEN Math.Round(StCadProAlt.VlrMoeVend * " & Str(vCotacaoAlt) & " / " & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " <> 0 THEN Math.Round(COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend) / " & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " = 0 THEN 0 "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0) <> 0 THEN StCadProMoe.VlrMoeVend "
                    vSQl = vSQl & "END AS Preco_Vend,"

                ElseIf vCodMoe = "" And vCodMoeAlt <> "" Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    ' With only an alternate currency, the local price wins whenever it is
                    ' nonzero. The alternate price times its quote is used only when the local
                    ' price is zero or missing.
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProAlt.VlrMoeVend *" & Str(vCotacaoAlt) & ", 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) "
                    vSQl = vSQl & "END AS Preco_Vend,"


                Else
                    ' Without currencies VlrMoeda and PRECO_VEND carry the same value, so the
                    ' later choice between them by gParPrecoM2 yields the same price.
                    vSQl = vSQl & "   COALESCE(StTabQtde.Preco_Vend, StCadPro.PRECO_VEND) AS VlrMoeda, "
                    vSQl = vSQl & "   COALESCE(StTabQtde.Preco_Vend, StCadPro.PRECO_VEND) AS PRECO_VEND, "
                End If

            Else
                ' With a fixed sale currency the local price wins when it is nonzero. Otherwise
                ' the currency price is multiplied by the quote, and for gParPrecoM2 also by
                ' DimAlt × DimLar × DimQtde. VlrConv is 1 when the price came from that
                ' conversion.
                If CBool(gParPrecoM2) Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    ' Example: currency price 10.00 with quote 5.00 and dimensions 2 × 1.5 × 1
                    ' gives 150.00. The local price still wins when it is nonzero.
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProMoe.VlrMoeVend *" & Str(vCotacao) & " * StCadpro.DimAlt * StCadpro.DimLar * StCadpro.DimQtde , 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) "
                    vSQl = vSQl & "END AS Preco_Vend,"
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0 THEN 1 "
                    vSQl = vSQl & "   ELSE 0 "
                    vSQl = vSQl & "END AS VlrConv,"
                ElseIf CBool(gParPrecoCX) Then
                    ' The box-price branch builds exactly the same columns as the default branch
                    ' that follows.
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProMoe.VlrMoeVend *" & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) "
                    vSQl = vSQl & "END AS Preco_Vend,"
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0 THEN 1 "
                    vSQl = vSQl & "   ELSE 0 "
                    vSQl = vSQl & "END AS VlrConv,"
                Else
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProMoe.VlrMoeVend *" & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) "
                    vSQl = vSQl & "END AS Preco_Vend,"
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0 THEN 1 "
                    vSQl = vSQl & "   ELSE 0 "
                    vSQl = vSQl & "END AS VlrConv,"
                End If
            End If

            vSQl = vSQl & "   StCadPro.Preco_Comp, "
            vSQl = vSQl & "   StCadPro.CustoMedio, "
            ' Rates from the fiscal classification take precedence over those stored on the
            ' product. The product's value is used only when the classification row or its column
            ' is null.
            vSQl = vSQl & "   COALESCE(SysClasFiscal.AliICMS, StCadPro.AliICMS ) AS AliICMS, "
            vSQl = vSQl & "   COALESCE(SysClasFiscal.AliIPI, StCadPro.AliIPI )   AS AliIPI, "
            ' The MVA for the state in vUF comes first, and the classification MVA is the
            ' fallback.
            vSQl = vSQl & "   COALESCE(SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
            ' AliIPI2 is the CFOP rate for the state and AliIPI3 the rate for the CFOP alone. Both
            ' are used only after the classification rate, in the IPI precedence applied after the
            ' read.
            vSQl = vSQl & "   SysNatEst.AliIPI as AliIPI2, "
            vSQl = vSQl & "   SysNatoperacao.AliIPI as AliIPI3, "
            vSQl = vSQl & "   SysClasFiscal.IndIBPT_NAC, "
            vSQl = vSQl & "   SysClasFiscal.IndIBPT_EST, "
            vSQl = vSQl & "   SysClasFiscal.IndIBPT_IMP, "
            vSQl = vSQl & "   StCadPro.PesoUnit, "
            vSQl = vSQl & "   stCadPro.SitTrib, "
            vSQl = vSQl & "   StCadPro.ClasFis, "
            vSQl = vSQl & "   StCadPro.SeqBdg , "
            vSQl = vSQl & "   SysBudget.CodBudget, "
            vSQl = vSQl & "   SysBudget.DesBudget, "
            ' The variant's deactivation flag takes precedence over the product's, and a missing
            ' value on both counts as active.
            vSQl = vSQl & "   COALESCE(StTabQtde.FlaDesativo, StCadPro.FlaDesativo, 0) AS FlaDesativo, "

            If vCodCfo <> "" Then
                ' With a CFOP, the product's sale history for that CFOP takes precedence over its
                ' default history. The code and description follow the same choice, so all three
                ' fields describe one history row.
                vSQl = vSQl & "   COALESCE( StCadProHis.SeqHisVda ,SysHistorico.SeqReg ) AS SeqHisCtb, "
                vSQl = vSQl & "   COALESCE( SysHistorico2.CodHis ,SysHistorico.CodHis ) AS CodHis, "
                vSQl = vSQl & "   COALESCE( SysHistorico2.DesHis ,SysHistorico.DesHis ) AS DesHis "
            Else
                vSQl = vSQl & "   SysHistorico.SeqReg AS SeqHisCtb, "
                vSQl = vSQl & "   SysHistorico.CodHis, "
                vSQl = vSQl & "   SysHistorico.DesHis "
            End If

            vSQl = vSQl & "FROM StCadPro  "
            vSQl = vSQl & "     LEFT JOIN SysClasFiscal "
            vSQl = vSQl & "       ON SysClasFiscal.CodClas = StCadpro.ClasFis "

            vSQl = vSQl & "     LEFT JOIN SysNatoperacao "
            ' SysNatoperacao and SysNatEst are joined on the CFOP and state values alone, with no
            ' product column. Each therefore adds the same matching row to the product row.
            vSQl = vSQl & "       ON SysNatoperacao.CodCfo = '" & Replace(vCodCfo, "'", "''") & "' "
            vSQl = vSQl & "     LEFT JOIN SysNatEst "
            vSQl = vSQl & "       ON SysNatEst.CodCfo = '" & Replace(vCodCfo, "'", "''") & "' AND "
            vSQl = vSQl & "          SysNatEst.UF     = '" & Replace(vUF, "'", "''") & "' "

            vSQl = vSQl & "     LEFT JOIN SysClasEst "
            vSQl = vSQl & "       ON SysClasEst.CodClas = StCadpro.ClasFis AND "
            vSQl = vSQl & "          SysClasEst.UF     = '" & Replace(vUF, "'", "''") & "' "

            If gParMoedaVenda = "" Then
                If vCodMoe <> "" Then
                    ' StCadProMoe is joined only when a currency code is known: under its own name
                    ' for the main currency and as StCadProAlt for the alternate one. These are
                    ' the names the CASE expressions above refer to.
                    vSQl = vSQl & "     LEFT JOIN StCadProMoe  "
                    vSQl = vSQl & "       ON StCadProMoe.CodPrd = StCadPro.CodPrd AND "
                    vSQl = vSQl & "          StCadProMoe.CodMoe = '" & Replace(vCodMoe, "'", "''") & "' "
                End If


                If vCodMoeAlt <> "" Then
                    vSQl = vSQl & "     LEFT JOIN StCadProMoe StCadProAlt "
                    vSQl = vSQl & "       ON StCadProAlt.CodPrd = StCadPro.CodPrd AND "
                    vSQl = vSQl & "          StCadProAlt.CodMoe = '" & Replace(vCodMoeAlt, "'", "''") & "' "
                End If
            Else
                ' With a fixed sale currency, gParMoedaVenda takes the place of vCodMoe in the
                ' join, and no alternate currency is joined.
                vSQl = vSQl & "     LEFT JOIN StCadProMoe  "
                vSQl = vSQl & "       ON StCadProMoe.CodPrd = StCadPro.CodPrd AND "
                vSQl = vSQl & "          StCadProMoe.CodMoe = '" & Replace(gParMoedaVenda, "'", "''") & "' "
            End If
            vSQl = vSQl & "   LEFT JOIN SysHistorico "
            vSQl = vSQl & "     ON SysHistorico.SeqReg = StCadPro.SeqHis "
            vSQl = vSQl & "   LEFT JOIN SysBudget "
            vSQl = vSQl & "     ON SysBudget.SeqReg = StCadPro.SeqBdg "

            If vCodCfo <> "" Then
                vSQl = vSQl & "   LEFT JOIN StCadProHis "
                vSQl = vSQl & "     ON StCadProHis.CodCfo = '" & Replace(vCodCfo, "'", "''") & "' AND "
                vSQl = vSQl & "        StCadProHis.CodPrd = StCadPro.CodPrd "
                vSQl = vSQl & "   LEFT JOIN SysHistorico SysHistorico2 "
                vSQl = vSQl & "     ON SysHistorico2.SeqReg = StCadProHis.SeqHisVda "
            End If
            ' The stock row is joined for this company, this stock centre and the resolved
            ' variant. Quantities and the variant price therefore belong to that one combination.
            vSQl = vSQl & "   LEFT JOIN StTabQtde  "
            vSQl = vSQl & "     ON StTabQtde.SeqEmp = " & Str(mnSeqEmp) & " AND "
            vSQl = vSQl & "        StTabQtde.SeqLoj = " & Str(mnCodLojCorrente) & " AND "
            vSQl = vSQl & "        StTabQtde.CodPrd = StCadPro.CodPrd AND "
            vSQl = vSQl & "        StTabQtde.CodVar = '" & Replace(vCodVar, "'", "''") & "' "
            vSQl = vSQl & "WHERE "
            vSQl = vSQl & "   StCadPro.CodPrd = '" & Replace(vCodPrd, "'", "''") & "' AND "
            ' Only this query drops deactivated variant rows; both queries drop products with
            ' FlaInt set.
            vSQl = vSQl & "   COALESCE(StTabQtde.FlaDesativo,0) = 0  AND "
            vSQl = vSQl & "   COALESCE(StCadPro.FlaInt, 0) = 0 "

        Else
            ' The plain form runs when neither subproducts nor barcodes are enabled. Its variant
            ' is the all-zero code set above unless one was typed with "|".
            vSQl = ""
            vSQl = vSQl & "SELECT  "
            vSQl = vSQl & "   StCadPro.DESCRICAO, "
            vSQl = vSQl & "   StCadPro.Descr_Det , "
            vSQl = vSQl & "   StCadPro.Descr_Det2 , "
            vSQl = vSQl & "   StCadPro.Descr_Det3 , "
            vSQl = vSQl & "   StCadPro.Descr_Det4 , "
            vSQl = vSQl & "   StTabQtde.Qtde , "
            vSQl = vSQl & "   StTabQtde.QtdeAtu AS QtdeAtu, "
            vSQl = vSQl & "   COALESCE(StTabQtde.Qtde,0) - COALESCE(StTabQtde.QtdePedSai,0) as QtdeDisp, "
            vSQl = vSQl & "   StCadPro.UN, "
            vSQl = vSQl & "   StCadPro.QtdDec, "
            vSQl = vSQl & "   StCadPro.FlaNaoMov, "
            vSQl = vSQl & "   StCadPro.FlaComPreco, "
            vSQl = vSQl & "   StCadPro.NovoCodigo, "
            vSQl = vSQl & "   StCadPro.CodFam, "
            vSQl = vSQl & "   StCadPro.Local, "
            vSQl = vSQl & "   StCadPro.DimAlt, "
            vSQl = vSQl & "   StCadPro.DimLar, "
            vSQl = vSQl & "   StCadPro.DimQtde, "
            vSQl = vSQl & "   StCadPro.FlaServ, "

            If gParMoedaVenda = "" Then

                If vCodMoe <> "" And vCodMoeAlt = "" Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " = 0 THEN 0 "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " <> 0 THEN Math.Round(COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend) / " & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0) <> 0 THEN StCadProMoe.VlrMoeVend "
                    vSQl = vSQl & "END AS Preco_Vend,"
                ElseIf vCodMoe <> "" And vCodMoeAlt <> "" Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " <> 0 AND COALESCE(StCadProAlt.VlrMoeVend, 0) <> 0 THEN Math.Round(StCadProAlt.VlrMoeVend * " & Str(vCotacaoAlt) & " / " & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " <> 0 THEN Math.Round(COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend) / " & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0)  = 0 AND " & Str(vCotacao) & " = 0 THEN 0 "
                    vSQl = vSQl & "   WHEN COALESCE(StCadProMoe.VlrMoeVend, 0) <> 0 THEN StCadProMoe.VlrMoeVend "
                    vSQl = vSQl & "END AS Preco_Vend,"
                ElseIf vCodMoe = "" And vCodMoeAlt <> "" Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProAlt.VlrMoeVend *" & Str(vCotacaoAlt) & ", 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0)  "
                    vSQl = vSQl & "END AS Preco_Vend,"

                Else
                    vSQl = vSQl & "   COALESCE(StTabQtde.Preco_Vend, StCadPro.PRECO_VEND) AS VlrMoeda, "
                    vSQl = vSQl & "   COALESCE(StTabQtde.Preco_Vend, StCadPro.PRECO_VEND) AS PRECO_VEND, "
                End If


            Else

                ' The plain form has no separate gParPrecoCX branch. That setting falls into the
                ' default branch, which builds the same columns.
                If CBool(gParPrecoM2) Then
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProMoe.VlrMoeVend *" & Str(vCotacao) & " * StCadpro.DimAlt * StCadpro.DimLar * StCadpro.DimQtde , 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) "
                    vSQl = vSQl & "END AS Preco_Vend,"
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0 THEN 1 "
                    vSQl = vSQl & "   ELSE 0 "
                    vSQl = vSQl & "END AS VlrConv,"
                Else
                    vSQl = vSQl & "   COALESCE(StCadProMoe.VlrMoeVend, 0) AS VlrMoeda, "
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0  THEN Math.Round(StCadProMoe.VlrMoeVend *" & Str(vCotacao) & ", 2) "
                    vSQl = vSQl & "   ELSE COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) "
                    vSQl = vSQl & "END AS Preco_Vend,"
                    vSQl = vSQl & "CASE "
                    vSQl = vSQl & "   WHEN COALESCE(StTabQtde.Preco_Vend, StCadPro.Preco_Vend, 0) = 0 THEN 1 "
                    vSQl = vSQl & "   ELSE 0 "
                    vSQl = vSQl & "END AS VlrConv,"
                End If
            End If

            vSQl = vSQl & "   StCadPro.Preco_Comp, "
            vSQl = vSQl & "   StCadPro.CustoMedio, "
            ' QtdComp counts the StCadProCom rows that have this product as their origin. The
            ' subproduct query returns a constant 0 instead, so FlaComp stays False in that mode.
            vSQl = vSQl & "   ( "
            vSQl = vSQl & "     SELECT "
            vSQl = vSQl & "        COUNT(*) "
            vSQl = vSQl & "     FROM "
            vSQl = vSQl & "        StCadProCom A"
            vSQl = vSQl & "     WHERE "
            vSQl = vSQl & "        A.CodMatOri = StCadPro.CodPrd "
            vSQl = vSQl & "   ) AS QtdComp, "
            ' FlaCompLock is selected only in this form, the only one whose QtdComp can be above
            ' zero.
            vSQl = vSQl & "   StCadPro.FlaCompLock , "
            vSQl = vSQl & "   COALESCE(SysClasFiscal.AliICMS, StCadPro.AliICMS ) AS AliICMS, "
            vSQl = vSQl & "   COALESCE(SysClasFiscal.AliIPI, StCadPro.AliIPI ) AS AliIPI, "
            vSQl = vSQl & "   SysNatEst.AliIPI as AliIPI2, "
            vSQl = vSQl & "   SysNatoperacao.AliIPI as AliIPI3, "
            vSQl = vSQl & "   SysClasFiscal.IndIBPT_NAC, "
            vSQl = vSQl & "   SysClasFiscal.IndIBPT_EST, "
            vSQl = vSQl & "   SysClasFiscal.IndIBPT_IMP, "
            vSQl = vSQl & "   COALESCE(SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
            vSQl = vSQl & "   StCadPro.PesoUnit, "
            vSQl = vSQl & "   stCadPro.SitTrib, "
            vSQl = vSQl & "   StCadPro.ClasFis, "
            vSQl = vSQl & "   StCadPro.SeqBdg , "
            vSQl = vSQl & "   SysBudget.CodBudget, "
            vSQl = vSQl & "   SysBudget.DesBudget, "
            vSQl = vSQl & "   COALESCE(StTabQtde.FlaDesativo, StCadPro.FlaDesativo, 0) AS FlaDesativo, "
            If vCodCfo <> "" Then
                vSQl = vSQl & "   COALESCE( StCadProHis.SeqHisVda ,SysHistorico.SeqReg ) AS SeqHisCtb, "
                vSQl = vSQl & "   COALESCE( SysHistorico2.CodHis ,SysHistorico.CodHis ) AS CodHis, "
                vSQl = vSQl & "   COALESCE( SysHistorico2.DesHis ,SysHistorico.DesHis ) AS DesHis "
            Else
                vSQl = vSQl & "   SysHistorico.SeqReg AS SeqHisCtb, "
                vSQl = vSQl & "   SysHistorico.CodHis, "
                vSQl = vSQl & "   SysHistorico.DesHis "
            End If



            vSQl = vSQl & "FROM StCadPro "
            vSQl = vSQl & "     LEFT JOIN SysClasFiscal "
            vSQl = vSQl & "       ON SysClasFiscal.CodClas = StCadpro.ClasFis "

            vSQl = vSQl & "     LEFT JOIN SysNatoperacao "
            vSQl = vSQl & "       ON SysNatoperacao.CodCfo = '" & Replace(vCodCfo, "'", "''") & "' "
            vSQl = vSQl & "     LEFT JOIN SysNatEst "
            vSQl = vSQl & "       ON SysNatEst.CodCfo = '" & Replace(vCodCfo, "'", "''") & "' AND "
            vSQl = vSQl & "          SysNatEst.UF     = '" & Replace(vUF, "'", "''") & "' "

            vSQl = vSQl & "     LEFT JOIN SysClasEst "
            vSQl = vSQl & "       ON SysClasEst.CodClas = StCadpro.ClasFis AND "
            vSQl = vSQl & "          SysClasEst.UF     = '" & Replace(vUF, "'", "''") & "' "


            If gParMoedaVenda = "" Then
                If vCodMoe <> "" Then
                    vSQl = vSQl & "     LEFT JOIN StCadProMoe  "
                    vSQl = vSQl & "       ON StCadProMoe.CodPrd = StCadPro.CodPrd AND "
                    vSQl = vSQl & "          StCadProMoe.CodMoe = '" & Replace(vCodMoe, "'", "''") & "' "
                End If


                If vCodMoeAlt <> "" Then

                    vSQl = vSQl & "     LEFT JOIN StCadProMoe StCadProAlt "
                    vSQl = vSQl & "       ON StCadProAlt.CodPrd = StCadPro.CodPrd AND "
                    vSQl = vSQl & "          StCadProAlt.CodMoe = '" & Replace(vCodMoeAlt, "'", "''") & "' "

                End If
            Else
                vSQl = vSQl & "     LEFT JOIN StCadProMoe  "
                vSQl = vSQl & "       ON StCadProMoe.CodPrd = StCadPro.CodPrd AND "
                vSQl = vSQl & "          StCadProMoe.CodMoe = '" & Replace(gParMoedaVenda, "'", "''") & "' "
            End If

            vSQl = vSQl & "   LEFT JOIN SysHistorico "
            vSQl = vSQl & "     ON SysHistorico.SeqReg = StCadPro.SeqHis "

            vSQl = vSQl & "   LEFT JOIN SysBudget "
            vSQl = vSQl & "     ON SysBudget.SeqReg = StCadPro.SeqBdg "

            If vCodCfo <> "" Then
                vSQl = vSQl & "   LEFT JOIN StCadProHis "
                vSQl = vSQl & "     ON StCadProHis.CodCfo = '" & Replace(vCodCfo, "'", "''") & "' AND "
                vSQl = vSQl & "        StCadProHis.CodPrd = StCadPro.CodPrd "
                vSQl = vSQl & "   LEFT JOIN SysHistorico SysHistorico2 "
                vSQl = vSQl & "     ON SysHistorico2.SeqReg = StCadProHis.SeqHisVda "
            End If
            vSQl = vSQl & "   LEFT JOIN StTabQtde  "
            vSQl = vSQl & "     ON StTabQtde.SeqEmp = " & Str(mnSeqEmp) & " AND "
            vSQl = vSQl & "        StTabQtde.SeqLoj = " & Str(mnCodLojCorrente) & " AND "
            vSQl = vSQl & "        StTabQtde.CodPrd = StCadPro.CodPrd AND "
            vSQl = vSQl & "        StTabQtde.CodVar = '" & Replace(vCodVar, "'", "''") & "' "

            vSQl = vSQl & "WHERE "
            vSQl = vSQl & "   StCadPro.CodPrd = '" & Replace(vCodPrd, "'", "''") & "' AND "
            vSQl = vSQl & "   COALESCE(StCadPro.FlaInt, 0) = 0 "

        End If
        ' Only the first row read is used. When the query returns no row, the code is reported as
        ' invalid.
        If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
            If rsQuery.Read() Then
                'Pegando e validando o estoque


                If gParRestricao05 = 2 Then 'Permitir ou não venda com estoque zerado
                    ' Example: Qtde 5 with 5 reserved in QtdePedSai gives 0 available, so the item
                    ' is refused. Other restriction settings skip this check entirely.
                    If gFunMostra(rsQuery, "QtdeDisp", "") <= 0 Then
                        rsQuery.Close()
                        vMSG = "Não disponível em estoque"
                        gFunSprIncluiNovoItemVenda = ""
                        vTextBox.Tag = ""
                        Exit Function
                    End If
                End If

                ' A replaced code only produces a warning in vMSG; the item is still filled with
                ' the code that was typed.
                If gFunMostra(rsQuery, "NovoCodigo", "") <> "" Then
                    vMSG = "Este codigo mudou para " & gFunMostra(rsQuery, "NovoCodigo", "") & " "
                End If

                ' From here mtyNotaItem is filled field by field without being cleared first.
                ' Fields this function does not assign, and FlaComp when no composition rows
                ' exist, keep the values the caller passed in.
                mtyNotaItem.CodPrd = vCodPrd
                mtyNotaItem.CodVar = vCodVar

                mtyNotaItem.CodInt = vCodInt
                ' FlaDesativo becomes True only when the stored value is exactly 1.
                mtyNotaItem.FlaDesativo = IIf(gFunMostra(rsQuery, "FlaDesativo", 0) = 1, True, False)
                ' QtdAtual is the physical quantity, not the available quantity used by the
                ' restriction check above.
                mtyNotaItem.QtdAtual = gFunMostra(rsQuery, "Qtde", 0)
                mtyNotaItem.QtdeAtu = gFunMostra(rsQuery, "QtdeAtu", 0)
                mtyNotaItem.Descricao = gFunMostra(rsQuery, "DESCRICAO", "")
                ' The four detail columns are joined with no separator, so each text must already
                ' carry any spacing it needs between parts.
                mtyNotaItem.Descr_Det = gFunMostra(rsQuery, "Descr_Det", "") + gFunMostra(rsQuery, "Descr_Det2", "") + gFunMostra(rsQuery, "Descr_Det3", "") + gFunMostra(rsQuery, "Descr_Det4", "")

                mtyNotaItem.Un = gFunMostra(rsQuery, "UN", "")

                ' Quantity decimals are the larger of the product setting and the global
                ' gParQtdCasaDec.
                If gFunMostra(rsQuery, "QtdDec", 0) > gParQtdCasaDec Then
                    mtyNotaItem.QtdDec = gFunMostra(rsQuery, "QtdDec", 0)
                Else
                    mtyNotaItem.QtdDec = gParQtdCasaDec
                End If
                mtyNotaItem.VlrTabela = vPreco
                mtyNotaItem.CodFam = gFunMostra(rsQuery, "CodFam", "")
                mtyNotaItem.Local = gFunMostra(rsQuery, "Local", "")
                mtyNotaItem.FlaNaoMov = gFunMostra(rsQuery, "FlaNaoMov", 0)
                mtyNotaItem.FlaComPreco = gFunMostra(rsQuery, "FlaComPreco", 0)

                If gFunMostra(rsQuery, "QtdComp", 0) > 0 Then
                    mtyNotaItem.FlaComp = True
                    mtyNotaItem.FlaCompLock = CBool(Not gFunMostra(rsQuery, "FlaCompLock", 0))
                End If

                mtyNotaItem.SitTrib = gFunMostra(rsQuery, "SitTrib", "")

                ' An AliICMSItem of -1 marks the rate as undetermined, as distinct from a
                ' deliberate zero. It is set when the rate is null, or when it is zero and the CST
                ' is not one of those handled below.
                If VarType(rsQuery("AliICMS")) = vbNull Then
                    mtyNotaItem.AliICMSItem = -1
                Else
                    ' When the stored rate is zero, the last two characters of SitTrib decide.
                    ' "010" ends in 10 and keeps 0, as does exactly "01", while "000" ends in 00
                    ' and gives -1.
                    If gFunMostra(rsQuery, "AliICMS", 0) <> 0 Then
                        mtyNotaItem.AliICMSItem = gFunMostra(rsQuery, "AliICMS", 0)
                    Else
                        'Erro com busca de aliquota de zero
                        If Right(gFunMostra(rsQuery, "SitTrib", ""), 2) = "10" Or gFunMostra(rsQuery, "SitTrib", "") = "01" Then
                            'Tributado e com cobrança ST
                            mtyNotaItem.AliICMSItem = 0
                        ElseIf Right(gFunMostra(rsQuery, "SitTrib", ""), 2) = "30" Or Right(gFunMostra(rsQuery, "SitTrib", ""), 2) = "40" Then
                            mtyNotaItem.AliICMSItem = 0
                        ElseIf Right(gFunMostra(rsQuery, "SitTrib", ""), 2) = "41" Then
                            mtyNotaItem.AliICMSItem = 0
                        ElseIf Right(gFunMostra(rsQuery, "SitTrib", ""), 2) = "60" Then
                            mtyNotaItem.AliICMSItem = 0
                        Else
                            mtyNotaItem.AliICMSItem = -1
                        End If
                    End If
                End If

                ' IPI rate precedence is the classification (or product) rate, then the SysNatEst
                ' rate for the CFOP and UF, then the SysNatoperacao rate for the CFOP alone. A
                ' zero at one level falls to the next, so a stored zero cannot block a lower-level
                ' rate.
                If gFunMostra(rsQuery, "AliIPI", 0) = 0 Then
                    ' Example: classification rate 0, state CFOP rate 0 and CFOP rate 5 give 5. A
                    ' classification rate of 10 would win over both.
                    If gFunMostra(rsQuery, "AliIPI2", 0) = 0 Then
                        mtyNotaItem.AliIPI = gFunMostra(rsQuery, "AliIPI3", 0)
                    Else
                        mtyNotaItem.AliIPI = gFunMostra(rsQuery, "AliIPI2", 0)
                    End If
                Else
                    mtyNotaItem.AliIPI = gFunMostra(rsQuery, "AliIPI", 0)
                End If

                mtyNotaItem.IndIBPT_NAC = gFunMostra(rsQuery, "IndIBPT_NAC", 0)
                mtyNotaItem.IndIBPT_EST = gFunMostra(rsQuery, "IndIBPT_EST", 0)
                mtyNotaItem.IndIBPT_IMP = gFunMostra(rsQuery, "IndIBPT_IMP", 0)

                ' PesoLiq receives the unit weight from StCadPro and is not multiplied by any
                ' quantity here.
                mtyNotaItem.PesoLiq = gFunMostra(rsQuery, "PesoUnit", 0)
                mtyNotaItem.DimAlt = gFunMostra(rsQuery, "DimAlt", 0)
                mtyNotaItem.DimLar = gFunMostra(rsQuery, "DimLar", 0)
                mtyNotaItem.DimQtde = gFunMostra(rsQuery, "DimQtde", 0)

                mtyNotaItem.FlaServ = gFunMostra(rsQuery, "FlaServ", 0)
                mtyNotaItem.ClasFis = gFunMostra(rsQuery, "ClasFis", "")
                ' The MVA for the state in SysClasEst overrides the classification MVA. FlaMVAPro
                ' is True only when a nonzero MVA was found.
                If gFunMostra(rsQuery, "VlrMVA", 0) = 0 Then
                    mtyNotaItem.FlaMVAPro = False
                    mtyNotaItem.VlrMVA = 0
                Else
                    mtyNotaItem.FlaMVAPro = True
                    mtyNotaItem.VlrMVA = gFunMostra(rsQuery, "VlrMVA", 0)
                End If

                ' Average cost is used as the purchase value, falling back to the purchase price
                ' when the average is zero.
                If gFunMostra(rsQuery, "CustoMedio", 0) = 0 Then
                    mtyNotaItem.VlrCompra = gFunMostra(rsQuery, "Preco_Comp", 0)
                Else
                    mtyNotaItem.VlrCompra = gFunMostra(rsQuery, "CustoMedio", 0)
                End If

                ' SeqHis takes SeqHisCtb, the history sequence chosen in the query by the CFOP
                ' rule, and CodHis and DesHis match it.
                mtyNotaItem.SeqHis = gFunMostra(rsQuery, "SeqHisCtb", 0)
                mtyNotaItem.CodHis = gFunMostra(rsQuery, "CodHis", "")
                mtyNotaItem.DesHis = gFunMostra(rsQuery, "DesHis", "")
                mtyNotaItem.SeqBdg = gFunMostra(rsQuery, "SeqBdg", 0)
                mtyNotaItem.CodBdg = gFunMostra(rsQuery, "CodBudget", "")
                mtyNotaItem.DesBdg = gFunMostra(rsQuery, "DesBudget", "")

                'Ajustando a tabela de preços
                If CBool(gParPrecoM2) Then
                    ' Under per-area pricing the base is VlrMoeda, because CarregaPoliticaPreco
                    ' applies the quote and dimensions itself. Otherwise PRECO_VEND, already
                    ' converted by the query, is used.
                    vPreco = gFunMostra(rsQuery, "VlrMoeda", 0)
                Else
                    vPreco = gFunMostra(rsQuery, "PRECO_VEND", 0)
                End If

                rsQuery.Close()

            Else
                rsQuery.Close()
                vMSG = "Código Inválido"
                gFunSprIncluiNovoItemVenda = ""
                vTextBox.Tag = ""
                Exit Function
            End If
        End If

        Dim vSqlPreco As String = ""

        ' The payment-term factor is applied only when gParPagtoValorItem is nonzero. A zero
        ' factor from the caller is taken as 1 so the price is not multiplied down to zero.
        If gParPagtoValorItem = 0 Then
            mtyNotaItem.FatorMulPg = 1
        Else
            If vFatorMulPg <> 0 Then
                mtyNotaItem.FatorMulPg = vFatorMulPg
            Else
                mtyNotaItem.FatorMulPg = 1
            End If
        End If

        'Vendo a política de preços
        vSQl = "SELECT COUNT(*) as Qtd, MAX(FatorMult) as FatorMult, MAX(PerNeg) as PerNeg, MAX(DtaVal) as DtaVal" & " FROM StPreco WHERE StPreco.CodPrd = '" & Replace(vCodPrd, "'", "''") & "' AND StPreco.SeqPre = " & Str(vCodPre) & " "
        ' The price policy is searched from most to least specific for price list vCodPre: the
        ' product's own row, then a row for its family, then a general row with neither set, then
        ' a built-in default. Each query counts its rows with no GROUP BY, so it returns one row
        ' and Qtd decides whether to move on.
        If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
            If rsQuery.Read() Then
                ' With several matching rows each MAX is taken separately, so FatorMult, PerNeg
                ' and DtaVal may come from different rows.
                If gFunMostra(rsQuery, "Qtd", 0) <= 0 Then
                    rsQuery.Close()
                    'Tabela de Precos não definina para produto , vendo para FAMILIA
                    vSQl = "SELECT COUNT(*) as Qtd, MAX(FatorMult) as FatorMult, MAX(PerNeg) as PerNeg, MAX(DtaVal) as DtaVal " & " FROM StPreco WHERE StPreco.CodPrd is null AND StPreco.CodFam = '" & Replace(mtyNotaItem.CodFam, "'", "''") & "' AND StPreco.SeqPre = " & Str(vCodPre) & " "
                    If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                        If rsQuery.Read() Then
                            If gFunMostra(rsQuery, "Qtd", 0) <= 0 Then
                                rsQuery.Close()
                                vSQl = "SELECT COUNT(*) as Qtd, MAX(FatorMult) as FatorMult, MAX(PerNeg) as PerNeg, MAX(DtaVal) as DtaVal " & " FROM StPreco WHERE StPreco.CodPrd is null AND StPreco.CodFam is null AND StPreco.SeqPre = " & Str(vCodPre) & " "
                                If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                                    If rsQuery.Read() Then
                                        If gFunMostra(rsQuery, "Qtd", 0) <= 0 Then
                                            rsQuery.Close()
                                            'Tabela de Precos não definina para produto , vendo PADRAO
                                            vSQl = "SELECT 0 as Qtd, 1 as FatorMult, 0 as PerNeg, null as DtaVal "
                                            If gSubOpenDynaset(SQLConnect, vSQl, rsQuery, 0) Then
                                                If rsQuery.Read() Then
                                                    mtyNotaItem.CodTab = 0
                                                    ' CodTab is set before CarregaPoliticaPreco because
                                                    ' that routine ends by building the help text, whose
                                                    ' label depends on CodTab.
                                                    Call CarregaPoliticaPreco(rsQuery, mtyNotaItem, vPreco, vCotacao)
                                                    rsQuery.Close()
                                                Else
                                                    rsQuery.Close()
                                                End If
                                            End If
                                        Else
                                            mtyNotaItem.CodTab = 1
                                            Call CarregaPoliticaPreco(rsQuery, mtyNotaItem, vPreco, vCotacao)
                                            rsQuery.Close()
                                        End If
                                    Else
                                        rsQuery.Close()
                                    End If
                                End If
                            Else
                                mtyNotaItem.CodTab = 2
                                Call CarregaPoliticaPreco(rsQuery, mtyNotaItem, vPreco, vCotacao)
                                rsQuery.Close()
                            End If
                        Else
                            rsQuery.Close()
                        End If
                    End If
                Else
                    mtyNotaItem.CodTab = 3
                    Call CarregaPoliticaPreco(rsQuery, mtyNotaItem, vPreco, vCotacao)
                    rsQuery.Close()
                End If
            Else
                rsQuery.Close()
            End If
        End If

        rsQuery.Close()

        ' The product code is returned. The text box is rewritten with the internal code when
        ' gParCodMatInt is set and with the product code otherwise, so a padded or short entry is
        ' replaced by the full code.
        gFunSprIncluiNovoItemVenda = mtyNotaItem.CodPrd
        ' The internal code is shown when gParCodMatInt is set even if the product was found by
        ' its product code. In that case CodInt is the internal code stored on the product.
        If gParCodMatInt <> 0 Then
            vTextBox.Text = mtyNotaItem.CodInt
        Else
            vTextBox.Text = mtyNotaItem.CodPrd
        End If

        vTextBox.Tag = ""

        Finally
            SQLConnect.Close()
        End Try

    End Function

    ''' <summary>
    ''' vPreco and vCotacao are passed by value, so the price adjustments here stay local and only
    ''' the item fields carry the results.
    ''' </summary>
    Public Sub CarregaPoliticaPreco(ByVal rsQuery As System.Data.SqlClient.SqlDataReader, ByRef mtyNotaItem As tyMatItemVda, ByVal vPreco As Decimal, ByVal vCotacao As Decimal)

        ' VlrTabela keeps the unadjusted price, rounded to the sale decimals.
        mtyNotaItem.VlrTabela = gFunArredonda(vPreco, gParMatCasaDecVend)

        ' A null FatorMult reads as 0, which makes the adjusted price 0. The built-in default row
        ' supplies 1.
        mtyNotaItem.FatorMult = gFunMostra(rsQuery, "FatorMult", 0)
        mtyNotaItem.PerNeg = gFunMostra(rsQuery, "PerNeg", 0)
        ' DtaValidade receives "" when no date exists; gSubFormaHelpCond prints the validity line
        ' only when IsDate accepts the value.
        mtyNotaItem.DtaValidade = gFunMostra(rsQuery, "DtaVal", "")

        ' Per-area pricing applies the factors to the currency price first, then multiplies by the
        ' quote and the three dimensions. Example: 20.00 per unit of area with factor 1.10 gives
        ' 22.00; with quote 1 and dimensions 2.0 × 1.5 × 1 this becomes 66.00. VlrVenda and
        ' VlrTotal keep the unrounded product, while VlrSemDesc is rounded.
        If gParPrecoM2 Then
            vPreco = gFunArredonda(vPreco * mtyNotaItem.FatorMult * mtyNotaItem.FatorMulPg, gParMatCasaDecVend)
            ' VlrMoeda keeps the adjusted currency price per unit of area before the quote.
            ' VlrMoedaMin is its negotiable minimum under the same rule as VlrMinimo.
            mtyNotaItem.VlrMoeda = vPreco
            mtyNotaItem.VlrMoedaMin = gFunCalcValorMinimoArr(vPreco, mtyNotaItem.PerNeg)
            ' A zero quote or any zero dimension makes the price zero, and the minimum below
            ' becomes zero too.
            vPreco = vPreco * vCotacao * mtyNotaItem.DimAlt * mtyNotaItem.DimLar * mtyNotaItem.DimQtde
            mtyNotaItem.VlrVenda = vPreco
            mtyNotaItem.VlrTotal = vPreco
            mtyNotaItem.VlrSemDesc = gFunArredonda(vPreco, gParMatCasaDecVend)
            ' The minimum is built from the rounded currency minimum with the same quote and
            ' dimensions, so both the minimum and the price scale identically.
            vPreco = mtyNotaItem.VlrMoedaMin * vCotacao * mtyNotaItem.DimAlt * mtyNotaItem.DimLar * mtyNotaItem.DimQtde
            mtyNotaItem.VlrMinimo = vPreco
            ' The help text is built from the fields set above, with both substitution rates
            ' passed as 0.
            gSubFormaHelpCond(mtyNotaItem, 0, 0)
        Else
            ' In ordinary pricing VlrVenda, VlrTotal and VlrSemDesc all equal the adjusted price,
            ' as for a single unit.
            vPreco = gFunArredonda(vPreco * mtyNotaItem.FatorMult * mtyNotaItem.FatorMulPg, gParMatCasaDecVend)

            ' VlrVenda is a Double, so the Decimal price is converted on assignment, while
            ' VlrTotal keeps the Decimal value.
            mtyNotaItem.VlrVenda = vPreco
            mtyNotaItem.VlrTotal = vPreco

            mtyNotaItem.VlrSemDesc = gFunArredonda(vPreco, gParMatCasaDecVend)

            ' The minimum is computed from the adjusted, rounded price, the same figure the help
            ' text uses for its negotiable limit, so both agree.
            mtyNotaItem.VlrMinimo = gFunCalcValorMinimoArr(vPreco, mtyNotaItem.PerNeg)

            gSubFormaHelpCond(mtyNotaItem, 0, 0)
        End If
    End Sub


    ''' <summary>
    ''' A valid subproduct code has exactly the sub mask length and contains only the characters 0
    ''' to 9 (ASCII 48 to 57). Letters, signs and spaces fail.
    ''' </summary>
    Public Function gFunValidaSubProduto(ByVal vCodSub As String) As Boolean
        Dim i As Integer
        ' The length is measured on the trimmed code. With a 3-character mask "012" passes this
        ' test, while " 12" trims to two characters and fails.
        If Len(Trim(vCodSub)) <> Len(gParCodigoSubMatFormato) Then
            gFunValidaSubProduto = False
        Else
            gFunValidaSubProduto = True
            For i = 1 To Len(Trim(vCodSub))
                ' Example: "012" passes, while "01A" fails on its third character because the code
                ' of "A" is above 57.
                If (Asc(Mid(vCodSub, i, 1)) > 57 Or Asc(Mid(vCodSub, i, 1)) < 48) Then
                    gFunValidaSubProduto = False
                    Exit Function
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' The stock report has two sections, and each is printed only when it has rows. Columns are
    ''' padded to fixed widths of 12 and 8 characters by gFunFormataCampoImp.
    ''' </summary>
    Public Function gFunDetalheMaterialEst(ByVal vCodMat As String) As String

        'Monta uma string com os detalhes do estoque(Quantidade e reservas) do item.
        Dim rsQuery As System.Data.SqlClient.SqlDataReader
        Dim vQueryAux As String
        Dim vStr As String
        Dim SQLConnect As New System.Data.SqlClient.SqlConnection

        vStr = ""

        ' If the connection cannot be opened, the error is shown and an empty report is returned.
        Try
            SQLConnect = New System.Data.SqlClient.SqlConnection(gConnectSys)
            SQLConnect.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            gFunDetalheMaterialEst = ""
            Exit Function
        End Try


        ' The first section lists every StTabQtde row of the product with no company, centre or
        ' variant filter, so each centre and variant appears on its own line.
        vQueryAux = ""
        vQueryAux = vQueryAux & "SELECT  "
        vQueryAux = vQueryAux & "  SysContaContabil.Nome, "
        vQueryAux = vQueryAux & "  StTabQtde.Qtde, "
        vQueryAux = vQueryAux & "  StTabQtde.QtdePedSai, "
        vQueryAux = vQueryAux & "  StTabQtde.QtdePedEnt  "
        vQueryAux = vQueryAux & "FROM  "
        vQueryAux = vQueryAux & "   StTabQtde "
        vQueryAux = vQueryAux & "   LEFT JOIN SysContaContabil  "
        ' The stock centre name comes from SysContaContabil keyed by SeqLoj; a missing match gives
        ' a blank name.
        vQueryAux = vQueryAux & "      ON SysContaContabil.SeqReg = StTabQtde.SeqLoj "
        vQueryAux = vQueryAux & "WHERE  "
        vQueryAux = vQueryAux & "   StTabQtde.CodPrd = '" & Replace(vCodMat, "'", "''") & "' "

        If gSubOpenDynaset(SQLConnect, vQueryAux, rsQuery, 0) Then
            If rsQuery.Read() Then
                vStr = vStr & "*******************************************" & vbCrLf
                vStr = vStr & "Posição do Estoque Atual" & vbCrLf
                vStr = vStr & "*******************************************" & vbCrLf
                vStr = vStr & "Estoque      Qtd.Fis  Prev.Ent Prev.Sai" & vbCrLf
                vStr = vStr & "============ ======== ======== ========" & vbCrLf
                ' Do ... Loop While starts from the row already read by the If, so the first row
                ' is printed and each later Read moves to the next row.
                Do
                    ' The centre name fills the 12-character column and quantities fill
                    ' 8-character columns. Text columns pass 1 and numeric columns pass 2 as the
                    ' last argument.
                    vStr = vStr & gFunFormataCampoImp(gFunMostra(rsQuery, "Nome", ""), 12, 1) & " "

                    ' Quantities use gParQtdCasaDec decimals, and whole numbers are printed when
                    ' it is 0.
                    If gParQtdCasaDec = 0 Then
                        vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "Qtde", 0), "0")), 8, 2) & " "
                        vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "QtdePedEnt", 0), "0")), 8, 2) & " "
                        vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "QtdePedSai", 0), "0")), 8, 2)
                    Else
                        ' Example: with gParQtdCasaDec 3 the mask is 0.000, so 12.5 prints with
                        ' three decimals.
                        vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "Qtde", 0), "0." & New String("0", Val(gParQtdCasaDec)))), 8, 2) & " "
                        vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "QtdePedEnt", 0), "0." & New String("0", Val(gParQtdCasaDec)))), 8, 2) & " "
                        vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "QtdePedSai", 0), "0." & New String("0", Val(gParQtdCasaDec)))), 8, 2) & " "
                    End If

                    vStr = vStr & vbCrLf
                Loop While rsQuery.Read()
            End If
            rsQuery.Close()
        End If

        ' The second section reads StMovItem by CodMat, using the same product code the first
        ' section matched on CodPrd.
        vQueryAux = ""
        vQueryAux = vQueryAux & "SELECT "
        vQueryAux = vQueryAux & "  StMovItem.DATA, "
        vQueryAux = vQueryAux & "  StMovItem.Descricao, "
        vQueryAux = vQueryAux & "  StMovItem.QtdePedSai, "
        vQueryAux = vQueryAux & "  StMovItem.QtdePedEnt "
        vQueryAux = vQueryAux & "FROM  "
        vQueryAux = vQueryAux & "  StMovItem "
        vQueryAux = vQueryAux & "WHERE "
        vQueryAux = vQueryAux & "   ( "
        ' Only movements with a pending entry or exit are listed, in date order.
        vQueryAux = vQueryAux & "      StMovItem.QtdePedEnt <> 0 OR "
        vQueryAux = vQueryAux & "      StMovItem.QtdePedSai <> 0 "
        vQueryAux = vQueryAux & "   ) AND "
        vQueryAux = vQueryAux & "   StMovItem.CodMat = '" & Replace(vCodMat, "'", "''") & "' "
        vQueryAux = vQueryAux & "ORDER BY "
        vQueryAux = vQueryAux & "   StMovItem.DATA "

        If gSubOpenDynaset(SQLConnect, vQueryAux, rsQuery, 0) Then
            If rsQuery.Read() Then
                vStr = vStr & "*******************************************" & vbCrLf
                vStr = vStr & "Movimentos Previstos" & vbCrLf
                vStr = vStr & "*******************************************" & vbCrLf
                vStr = vStr & "Data  Descricao                    Previsão" & vbCrLf
                vStr = vStr & "===== ============================ ========" & vbCrLf
                Do
                    ' The date is shown as day and month only.
                    vStr = vStr & gFunFormataCampoImp(Format(gFunMostra(rsQuery, "DATA", ""), "dd/MM"), 5, 1) & " "
                    vStr = vStr & gFunFormataCampoImp(gFunMostra(rsQuery, "Descricao", ""), 28, 1) & " "

                    ' A positive outgoing reservation is printed with a minus sign; otherwise the
                    ' incoming quantity is printed.
                    If gFunMostra(rsQuery, "QtdePedSai", 0) > 0 Then
                        If gParQtdCasaDec = 0 Then
                            vStr = vStr & gFunFormataCampoImp(("-" + Format(gFunMostra(rsQuery, "QtdePedSai", 0), "0")), 8, 2) & " "
                        Else
                            vStr = vStr & gFunFormataCampoImp(("-" + Format(gFunMostra(rsQuery, "QtdePedSai", 0), "0." & New String("0", Val(gParQtdCasaDec)))), 8, 2) & " "
                        End If
                    Else
                        ' This branch also covers a zero or negative QtdePedSai, so such a row
                        ' shows its QtdePedEnt instead.
                        If gParQtdCasaDec = 0 Then
                            vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "QtdePedEnt", 0), "0")), 8, 2) & " "
                        Else
                            vStr = vStr & gFunFormataCampoImp((Format(gFunMostra(rsQuery, "QtdePedEnt", 0), "0." & New String("0", Val(gParQtdCasaDec)))), 8, 2) & " "
                        End If
                    End If

                    vStr = vStr & vbCrLf
                Loop While rsQuery.Read()
            End If
            rsQuery.Close()
        End If
        ' The connection is closed before returning, and the result is empty when neither section
        ' found rows.
        SQLConnect.Close()
        gFunDetalheMaterialEst = vStr

    End Function


    ''' <summary>
    ''' Computes VlrBaseSub and VlrIcmsSub from the item's VlrTotal, AliIPI and VlrMVA, and no other
    ''' field changes. vAliICMSEst multiplies the substitution base and vAliICMSOut the operation
    ''' amount.
    ''' </summary>
    Public Sub mFunCalcSub(ByRef vItemPed As tyMatItemVda, ByVal vAliICMSEst As Decimal, ByVal vAliICMSOut As Decimal, Optional ByVal vFlaCons As Boolean = False)
        ' vVlrIPI holds the total plus IPI, not the IPI alone.
        Dim vVlrIPI As Decimal

        ' The base starts from the total plus its IPI, with the IPI rounded to cents first. The
        ' substitution base is that amount raised by the MVA percentage. Example: total 100.00
        ' with 10% IPI gives 110.00, and an MVA of 40 gives a base of 154.00.
        vVlrIPI = vItemPed.VlrTotal + Math.Round(((vItemPed.AliIPI * vItemPed.VlrTotal) / 100), 2)

        ' Math.Round with no mode given rounds exact halves to the even neighbour, so 0.125
        ' becomes 0.12 and 0.135 becomes 0.14.
        vItemPed.VlrBaseSub = Math.Round((vVlrIPI * (1 + (vItemPed.VlrMVA / 100))), 2)

        ' With vFlaCons the own-operation ICMS is taken on the IPI-inclusive amount; otherwise it
        ' is taken on the total alone. Continuing the example with 18 inside and 12 outside: 27.72
        ' - 12.00 = 15.72, or 27.72 - 13.20 = 14.52 with vFlaCons. A negative difference is stored
        ' as it comes out.
        If vFlaCons Then
            vItemPed.VlrIcmsSub = Math.Round((((vItemPed.VlrBaseSub * vAliICMSEst) / 100) - (vVlrIPI * vAliICMSOut / 100)), 2)
        Else
            vItemPed.VlrIcmsSub = Math.Round((((vItemPed.VlrBaseSub * vAliICMSEst) / 100) - ((vItemPed.VlrTotal * vAliICMSOut) / 100)), 2)
        End If
    End Sub

    ''' <summary>
    ''' This is the same formula as mFunCalcSub but it is built on VlrVenda instead of VlrTotal and
    ''' has no vFlaCons option. VlrVenda is a Double, so it is converted to Decimal in this
    ''' arithmetic.
    ''' </summary>
    Public Sub mFunCalcSubItem(ByRef vItemPed As tyMatItemVda, ByVal vAliICMSEst As Decimal, ByVal vAliICMSOut As Decimal)
        Dim vVlrIPI As Decimal

        ' Example: VlrVenda 50.00 with 5 percent IPI gives 52.50, an MVA of 40 gives a base of
        ' 73.50, and rates 18 and 12 give 13.23 - 6.00 = 7.23.
        vVlrIPI = vItemPed.VlrVenda + Math.Round(((vItemPed.AliIPI * vItemPed.VlrVenda) / 100), 2)

        vItemPed.VlrBaseSub = Math.Round((vVlrIPI * (1 + (vItemPed.VlrMVA / 100))), 2)

        ' The subtracted own-operation amount uses VlrVenda alone, as in the case without vFlaCons
        ' in mFunCalcSub.
        vItemPed.VlrIcmsSub = Math.Round((((vItemPed.VlrBaseSub * vAliICMSEst) / 100) - ((vItemPed.VlrVenda * vAliICMSOut) / 100)), 2)
    End Sub


    ''' <summary>
    ''' Imports the IBPT spreadsheet in semicolon-separated form, upserts SysIndIBPT and copies the
    ''' rates into SysClasFiscal.
    ''' </summary>
    Public Sub gSubCarregaArqIBPT(ByVal vNomArq As String)

        ' vStrSQL gathers one upsert per row and is sent in batches, so many rows reach the
        ' database in a few calls.
        Dim vStrSQL As String = ""
        Dim vLinha As String = ""
        Dim vCodigo As String = ""
        Dim vEX As String = ""
        Dim vTabela As String = ""
        Dim vDescricao As String = ""
        Dim vAliNac As Decimal
        Dim vAliImp As Decimal
        Dim vAliEst As Decimal
        Dim vAliMun As Decimal
        Dim vCodClasExt As String
        Dim vVigencia As String
        Dim vVersao As String = ""
        Dim vChave As String = ""


        ' Dir returns "" when the file does not exist; in that case nothing is imported and no
        ' message is shown.
        If Dir(vNomArq) <> "" Then    'O arquivo foi encontrado

            ' The progress form is shown before reading starts. It is hidden before each Exit Sub
            ' and before the final update finishes.
            FrmMsgBox.showMsgBox("Carregando arquivos de IBPT", "Importando", MsgBoxStyle.OkOnly, False)
            ' File number 1 is fixed, so no other file may be open on that number during the
            ' import.
            FileOpen(1, vNomArq, OpenMode.Input)

            'Ignorando a primeira linha que possui o cabeçalho
            vLinha = LineInput(1)

            vStrSQL = ""
            ' Reading starts after the header line discarded above, so a file whose first line is
            ' data loses that row. Each pass consumes exactly one line.
            Do While Not EOF(1)
                vLinha = LineInput(1)
                ' Each call takes the next field. The order is code, EX, table, description, then
                ' the national, imported, state and municipal rates, then two validity fields, the
                ' key and the version.
                vCodigo = gFunPegaPalDelimitado(vLinha, ";")
                vEX = gFunPegaPalDelimitado(vLinha, ";")
                vTabela = gFunPegaPalDelimitado(vLinha, ";")
                vDescricao = gFunPegaPalDelimitado(vLinha, ";")
                ' Val reads only a period as the decimal separator and stops at any other
                ' character, so a rate written as "4,5" loads as 4.
                vAliNac = Val(gFunPegaPalDelimitado(vLinha, ";"))
                vAliImp = Val(gFunPegaPalDelimitado(vLinha, ";"))
                vAliEst = Val(gFunPegaPalDelimitado(vLinha, ";"))
                vAliMun = Val(gFunPegaPalDelimitado(vLinha, ";"))
                vVigencia = gFunPegaPalDelimitado(vLinha, ";")
                ' Both validity fields are read so the cursor reaches the key column; only the
                ' second one is kept.
                vVigencia = gFunPegaPalDelimitado(vLinha, ";")

                ' The key and version are read from the first data row only and saved as
                ' parameters before any rate is written. An empty key aborts the import.
                If vChave = "" Then
                    vChave = gFunPegaPalDelimitado(vLinha, ";")
                    vVersao = gFunPegaPalDelimitado(vLinha, ";")

                    If vChave = "" Then
                        FileClose(1)
                        FrmMsgBox.Hide()
                        MsgBox("Planilha inválida")
                        Exit Sub
                    End If

                    ' The key and version are stored as soon as the first row supplies them, so
                    ' they stay saved even if a later batch fails.
                    Call gSubGravaParametro("gParIBPT_versao", vVersao)
                    Call gSubGravaParametro("gParIBPT_chave", vChave)
                End If

                ' The code is regrouped into the classification pattern used by CodClasExt, so
                ' "84713012" becomes "8471.30.12".
                vCodClasExt = Mid(vCodigo, 1, 4) & "." & Mid(vCodigo, 5, 2) & "." & Mid(vCodigo, 7, 2)

                ' Rows with an empty table field are skipped.
                If vTabela <> "" Then

                    ' Refresh repaints the label at once inside the loop, so the code shown
                    ' follows the row being read.
                    FrmMsgBox.LblMsgBox.Text = "Impostos: " & vCodigo
                    FrmMsgBox.LblMsgBox.Refresh()

                    ' Rows are upserted by table, code and EX. A re-import updates the four rates
                    ' but keeps the stored description.
                    vStrSQL = vStrSQL & "IF NOT EXISTS (SELECT * FROM SysIndIBPT WHERE tabela = '" & Replace(vTabela, "'", "''") & "' AND codigo = '" & Replace(vCodigo, "'", "''") & "' AND EX = '" & Replace(vEX, "'", "''") & "' ) "
                    vStrSQL = vStrSQL & "   INSERT INTO SysIndIBPT "
                    vStrSQL = vStrSQL & "      ( tabela, codigo, EX, Descricao, AliqNac, AliqImp, AliqEst, AliqMun) "
                    vStrSQL = vStrSQL & "   VALUES "
                    vStrSQL = vStrSQL & "      ( "
                    vStrSQL = vStrSQL & "         '" & Replace(vTabela, "'", "''") & "' , "
                    vStrSQL = vStrSQL & "         '" & Replace(vCodigo, "'", "''") & "' , "
                    vStrSQL = vStrSQL & "         '" & Replace(vEX, "'", "''") & "' , "
                    ' The description goes through gFunTrataAspa while the key columns use Replace
                    ' of single quotes. The rates are written with Str.
                    vStrSQL = vStrSQL & "         '" & gFunTrataAspa(vDescricao) & "' , "
                    vStrSQL = vStrSQL & "          " & Str(vAliNac) & " , "
                    vStrSQL = vStrSQL & "          " & Str(vAliImp) & " , "
                    vStrSQL = vStrSQL & "          " & Str(vAliEst) & " , "
                    vStrSQL = vStrSQL & "          " & Str(vAliMun) & "  "
                    vStrSQL = vStrSQL & "      ) "
                    vStrSQL = vStrSQL & "ELSE "
                    vStrSQL = vStrSQL & "   UPDATE "
                    vStrSQL = vStrSQL & "      SysIndIBPT "
                    vStrSQL = vStrSQL & "   SET "
                    vStrSQL = vStrSQL & "      AliqNac = " & Str(vAliNac) & ", "
                    vStrSQL = vStrSQL & "      AliqImp = " & Str(vAliImp) & ", "
                    vStrSQL = vStrSQL & "      AliqEst = " & Str(vAliEst) & ", "
                    vStrSQL = vStrSQL & "      AliqMun = " & Str(vAliMun) & " "
                    vStrSQL = vStrSQL & "   WHERE "
                    vStrSQL = vStrSQL & "      tabela = '" & Replace(vTabela, "'", "''") & "' AND "
                    vStrSQL = vStrSQL & "      codigo = '" & Replace(vCodigo, "'", "''") & "' AND "
                    vStrSQL = vStrSQL & "      EX = '" & Replace(vEX, "'", "''") & "' "

                    ' Table "0" rows also write their rates straight to the matching SysClasFiscal
                    ' row.
                    If Trim(vTabela) = "0" Then
                        ' The update is guarded by IF EXISTS, so a code with no matching
                        ' classification adds nothing. Several classifications sharing one
                        ' CodClasExt would all be updated.
                        vStrSQL = vStrSQL & "IF EXISTS (SELECT * FROM SysClasFiscal WHERE CodClasExt = '" & Replace(vCodClasExt, "'", "''") & "') "
                        vStrSQL = vStrSQL & "   UPDATE SysClasFiscal SET IndIBPT_NAC = " & Str(vAliNac) & ", IndIBPT_IMP = " & Str(vAliImp) & ", IndIBPT_EST = " & Str(vAliEst) & ", IndIBPT_MUN = " & Str(vAliMun) & "  WHERE CodClasExt = '" & Replace(vCodClasExt, "'", "''") & "' "
                    End If
                End If

                'Executar de 5000 em 5000 bytes
                If Len(vStrSQL) > 5000 Then
                    ' A batch is sent once it passes 5000 characters, so each batch ends on a
                    ' whole row. If execution reports failure, the file is closed and the import
                    ' stops, and batches already sent are not reversed by this routine.
                    If gFunExecutaSQL(vStrSQL, True, "") = False Then
                        FileClose(1)
                        FrmMsgBox.Hide()
                        Exit Sub
                    Else
                        vStrSQL = ""
                    End If
                End If
            Loop

            'Executar o restante das querys
            If Len(vStrSQL) > 0 Then
                ' The remainder holds the last rows, fewer than 5000 characters, and is sent after
                ' the loop ends.
                gFunExecutaSQL(vStrSQL, False, "")
                vStrSQL = ""
            End If
            ' The file is closed before the classification update, which works only from the
            ' stored tables.
            FileClose(1)


            'Atualizando o Sysclassificação a partir da tabela IBPT
            vStrSQL = ""
            ' Classifications still without a national rate take their rates from the IBPT row
            ' with the highest code that shares the first four characters. That comparison ignores
            ' case and accents, and a classification with no match stays null.
            vStrSQL = vStrSQL & "UPDATE "
            vStrSQL = vStrSQL & "   SysClasFiscal "
            vStrSQL = vStrSQL & "SET "
            vStrSQL = vStrSQL & "   IndIBPT_NAC = SysIndIBPT.AliqNac, "
            vStrSQL = vStrSQL & "   IndIBPT_IMP = SysIndIBPT.AliqImp, "
            vStrSQL = vStrSQL & "   IndIBPT_EST = SysIndIBPT.AliqEst, "
            vStrSQL = vStrSQL & "   IndIBPT_MUN = SysIndIBPT.AliqMun "
            vStrSQL = vStrSQL & "from "
            vStrSQL = vStrSQL & "   SysClasFiscal "
            vStrSQL = vStrSQL & "   left join SysIndIBPT "
            vStrSQL = vStrSQL & "      ON SysIndIBPT.codigo = (select max(Y.codigo) from SysIndIBPT Y where substring(Y.codigo,1,4) = substring(CodClasExt COLLATE Latin1_General_CI_AI,1,4) ) "
            vStrSQL = vStrSQL & "WHERE  "
            vStrSQL = vStrSQL & "   IndIBPT_NAC is null "
            ' This update runs after all rows are stored, so the fallback sees the complete
            ' SysIndIBPT table.
            Call gFunExecutaSQL(vStrSQL, False, "")

            FrmMsgBox.Hide()

            ' The first successful import turns tax calculation on, both in the stored parameter
            ' and in the global.
            If CDbl(gFunPegaParametro("gParCalcImposto", "0")) = 0 Then
                ' A missing parameter reads as "0", so the first import also switches tax
                ' calculation on.
                Call gSubGravaParametro("gParCalcImposto", "1")
                gParCalcImposto = 1
            End If
            MsgBox("Planilha importada com sucesso")
        End If

    End Sub

End Module
