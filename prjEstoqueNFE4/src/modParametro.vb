''' <summary>
''' Holds the project-wide settings and code tables that the rest of the program reads by bare name:
''' string constants for account, account-type, movement and document codes, plus public fields for
''' directories, colors, credentials and many numeric and text switches. As a Module, each member is
''' shared, so there is one copy per running process and every reader sees the last value written.
''' Fields have no initializers, so until some code assigns them they hold their type defaults: 0
''' for Integer and Decimal, False for Boolean, Nothing for String. Nothing here computes or checks
''' a value. Several code constants in different groups share the same text, so a stored code alone
''' does not say which constant produced it.
''' </summary>
Module modParametro
    ''' <summary>
    ''' The three gAppPrj fields are independent Integers that read 0 until assigned; nothing here
    ''' ties their values to one another or limits their range.
    ''' </summary>
    Public gAppPrjConta           As Integer
    Public gAppPrjVenda           As Integer
    Public gAppPrjEstoque         As Integer

    ''' <summary>
    ''' These constants have no As clause, so each takes the type of its literal, here String.
    ''' Account codes are compared as text, so "01" and "1" are different codes and the leading zero
    ''' must be kept. The set mixes digit-only codes with letter-led ones such as "C2" and "A1", so
    ''' converting a code with CInt would throw for those.
    ''' </summary>
    Public Const gCtaCtaBanco         = "01"
    Public Const gCtaPoupanca         = "C2"
    Public Const gCtaInvestimento     = "C3"
    Public Const gCtaFornec           = "03"
    Public Const gCtaProfis           = "04"
    Public Const gCtaLoja             = "05"
    Public Const gCtaCtaCartaoCredito = "06"
    Public Const gCtaEstoque          = "07"
    Public Const gCtaCaixaPeq         = "08"
    ''' <summary>
    ''' Numeric-looking codes are not contiguous ("13", "18", "09", "15", "99"), so code cannot walk
    ''' a numeric range to visit them; each must be named.
    ''' </summary>
    Public Const gCtaPermuta          = "13"
    Public Const gCtaCaixaPeqUS       = "18"
    Public Const gCtaCliente          = "09"
    Public Const gCtaSubCta           = "15"
    Public Const gCtaOutro            = "99"
    Public Const gCtaAdiantamento    = "A1"
    ''' <summary>
    ''' Among the gCta constants, exactly the eleven gCtaDoc ones begin with "D", so a first-letter
    ''' test on "D" picks out this document group and nothing else in this block.
    ''' </summary>
    Public Const gCtaDocCobServico   = "D2"
    Public Const gCtaDocSaiEstoque   = "D3"
    Public Const gCtaDocCompDiverso  = "D4"
    Public Const gCtaDocFatOperacao  = "D5"
    Public Const gCtaDocVendDiverso  = "D6"
    Public Const gCtaDocDiferenca    = "D9"
    Public Const gCtaDocEntEstoque   = "D1"
    ''' <summary>
    ''' In an ordinal text sort, digits come before uppercase letters, so "DA" and "DB" sort after
    ''' "D9". Ordering by code gives D1…D9, then DA, then DB, not the declaration order.
    ''' </summary>
    Public Const gCtaDocNFCompra     = "DB"
    Public Const gCtaDocPedVenda     = "D7"
    Public Const gCtaDocNFVenda      = "D8"
    Public Const gCtaDocNFVendaOrca  = "DA"

    ' TIPO DE CONTAS
    Public Const gTipCtaResultado     = "RS"
    ''' <summary>
    ''' The seven account-type codes are distinct two-letter strings. They form a separate set from
    ''' the gCta account codes: "ES" is the type code, while gCtaEstoque is "07".
    ''' </summary>
    Public Const gTipCtaCaixaReal     = "CX"
    Public Const gTipCtaContaPag      = "CP"
    Public Const gTipCtaContaRec      = "CR"
    Public Const gTipCtaCaixaDolar    = "CD"
    Public Const gTipCtaOperacao      = "OP"
    Public Const gTipCtaEstoque       = "ES"

    ' CONSTANTES DE MOVIMENTAÇÕES
    Public Const gMovEntraMat       = "ENTR"
    ''' <summary>
    ''' gMovComprMat ("COMP") and gMovComprDiv ("CPRA") are different codes. "CPRA" is also the
    ''' value of gDocMovPagar, so a record holding "CPRA" compares equal to both constants.
    ''' </summary>
    Public Const gMovComprMat       = "COMP"
    Public Const gMovComprDif       = "CPDF"
    Public Const gMovComprDiv       = "CPRA"
    Public Const gMovComprDivDif    = "CRDF"
    Public Const gMovSaidaMat       = "SAID"
    Public Const gMovVendaMat       = "VEND"
    Public Const gMovVendaDif       = "VDDF"
    ''' <summary>
    ''' "TRAN" is shared by gMovTransMat, gMovContaTransfere and gMovContaTransfBanco. A stored
    ''' "TRAN" tests True against all three, so only context can tell which one a writer meant.
    ''' </summary>
    Public Const gMovTransMat       = "TRAN"
    Public Const gMovTraVdMat       = "TRVD"
    ''' <summary>
    ''' "ACER" is also gDocMovAcerto. In the same way, gMovEntraMat and gDocMovEntrada are both
    ''' "ENTR", and gMovVendaMat and gDocMovVenda are both "VEND". A movement code and its document
    ''' code can therefore be used interchangeably in comparisons.
    ''' </summary>
    Public Const gMovAcertMat       = "ACER"
    Public Const gMovComisVda       = "COVD"
    Public Const gMovComisRes       = "COV1"
    Public Const gMovContaPagItem   = "CPIT"

    ''' <summary>
    ''' The four account-payable codes all begin with "CP", and so does gMovComprDif ("CPDF"). A
    ''' StartsWith("CP") test therefore also matches "CPRA", "CPIT" and "CPDF", not just this group.
    ''' </summary>
    Public Const gMovContaPag       = "CPAG"
    Public Const gMovContaPagPago   = "CPPG"
    Public Const gMovContaPagCheq   = "CPCH"
    Public Const gMovContaPagTran   = "CPTR"

    Public Const gMovContaTransfere = "TRAN"
    ''' <summary>
    ''' Movement codes are not all four characters: "CV" has two and "DEP" and "FAT" have three.
    ''' Fixed-width handling must pad or trim. An equality test on "CV" does not match "BDCV", but a
    ''' Contains or EndsWith test on "CV" would.
    ''' </summary>
    Public Const gMovCartaoCredito   = "CV"
    Public Const gMovCartaoCreditoTaxa = "BDTX"  'Relativo aos documentos FAT BDCV, TRFB
    ''' <summary>
    ''' "FAT" is also the value of gDocFatura, and gMovChequePre's "CHPR" equals gDocChequeReceb, so
    ''' these movement and document constants compare equal to each other.
    ''' </summary>
    Public Const gMovFatura         = "FAT"
    Public Const gMovChequePre      = "CHPR"
    Public Const gMovChequeRea      =  "CHD1"
    Public Const gMovChequeDev      = "CHDV"
    Public Const gMovDeposito       = "DEP"
    Public Const gMovCash           = "CASH"

    ''' <summary>
    ''' The three receipt movement codes ("RJUR", "TROC", "REPQ") do not collide with any other
    ''' constant in this module.
    ''' </summary>
    Public Const gMovJurosRecibo    = "RJUR"
    Public Const gMovTrocoRecibo    = "TROC"
    Public Const gMovCaixinhaRecibo = "REPQ"

    ' CONSTANTES DE DOCUMENTOS
    Public Const gDocMovAcerto      = "ACER"
    Public Const gDocMovEntrada     = "ENTR"
    Public Const gDocMovVenda       = "VEND"
    Public Const gDocMovPagar       = "CPRA"
    ''' <summary>
    ''' gDocChequeEmit ("CHEQ") and gDocChequeRecebido ("CH") differ under "=". A StartsWith("CH")
    ''' test would match CHEQ, CHPR, CHDP, CHD1 and CHDV as well as CH itself.
    ''' </summary>
    Public Const gDocChequeEmit     = "CHEQ"
    Public Const gDocChequeReceb    = "CHPR"
    Public Const gDocChequeDepos    = "CHDP"
    Public Const gDocFatReceb       = "COBR"
    Public Const gDocFatDepos       = "CODP"
    Public Const gDocBordNegCheque  = "BDCH"
    Public Const gDocBordNegCartao  = "BDCV"
    ''' <summary>
    ''' gDocBordNegCartaoTaxa repeats the "BDTX" of gMovCartaoCreditoTaxa, so the movement constant
    ''' and the document constant are one value.
    ''' </summary>
    Public Const gDocBordNegCartaoTaxa = "BDTX"
    Public Const gDocFicDepChequeEfet  = "FDCH"
    ''' <summary>
    ''' "F1" is two characters and shares no prefix with "FDCH", so the two cheque-deposit document
    ''' codes cannot be grouped by a common leading text.
    ''' </summary>
    Public Const gDocFicDepChequeNaoEfet = "F1"
    Public Const gDocFatura         = "FAT"
    Public Const gDocTransfBancaria = "TRFB"
    Public Const gDocRecibo         = "RC"
    Public Const gDocChequeRecebido = "CH"
    Public Const gDocMovFinanceiro  = "MVFI"

    ' TIPO DE PEDIDO
    Public Const gMovContaTransfBanco = "TRAN"

    '********************************************************************
    'CONSTANTES DE IDENTIFICACAO DE BANCO DE DADOS
    Public Const gBdgEstoque               = 1
    '********************************************************************
    'CONSTANTES DE IDENTIFICACAO DE HISTORICOS DE COMPRA E VENDA
    Public Const gHisEstoqueCompra         = 6
     '********************************************************************
    'DIRETÓRIO DO BIB_IMAG
    Public gsDirBibImag                    As String
    ''' <summary>
    ''' These directory strings start as Nothing. VB's &amp; operator treats Nothing as an empty
    ''' string, so gsDirDOC &amp; "a.xml" before assignment yields just "a.xml", a path resolved
    ''' against the current directory. If a separator is added in code, it must match what the
    ''' assigned value already ends with.
    ''' </summary>
    Public gsDirPV                         As String
    Public gsDirDOC                        As String

    '********************************************************************
    'Busca Dominio da Empresa
    Public gParDominio                     As String
    '********************************************************************
    'SINCRONISMO TOTAL
    Public gParSyncTotal                   As Integer
    '********************************************************************
    'CORES DO PADRAO WINDOWS
    Public gCorFundoLbl                    As Integer
    ''' <summary>
    ''' Colors are stored as plain Integers and read 0 until assigned; nothing here converts them to
    ''' a color type.
    ''' </summary>
    Public gCorLetraLbl                    As Integer
    Public gCorLetraInc                    As Integer
    '********************************************************************
    'CORES DE ITENS DE CAIXA
    Public gCorCxaBack                     As Integer
    Public gCorCxaLista1                   As Integer
    Public gCorCxaLista2                   As Integer
    '********************************************************************
    'IDENTIFICADOR DE FILIAL
     Public gParFilialCentral              As Integer
    '********************************************************************
    'PARAMETROS DE DESENVOLVIMENTO
    Public gNumSerialImpCheque         As Integer
    '********************************************************************
    'PARAMETROS DE IMPRESSAO DE CODIGO DE BARRA
    Public gPrintBarCodeName       As String
    '********************************************************************
     'PARAMETRO DE USO DE CONTA CONTABIL
    Public gModoContaContabil               As Integer
    ''' <summary>
    ''' gsFormatoCodExt is Nothing until assigned, so code that formats with it before loading gets
    ''' no pattern at all.
    ''' </summary>
    Public gsFormatoCodExt                  As String            'FORMATO DO CODIGO EXTERNO
    '********************************************************************
    'PARAMETROS ADICIONAIS DA CONTABILIDADE
    Public gModoDCInv                         As Integer
    ''' <summary>
    ''' The switches in this and the following blocks are Integers, not Booleans, so any value fits.
    ''' This module does not define what the values mean or limit them, and each reads 0 when unset.
    ''' </summary>
    Public gDigVerCodRed                      As Integer
    Public gCodRedFree                        As Integer
    Public gModoContabDiar                    As Integer
    Public gCtbExportaArq                     As Integer
    Public gExpArqSADIC                       As Integer
    Public gQtdDiaEfetiv                      As Integer
    Public gMultiEmpresa                      As Integer
    Public gUnificaEstoque                    As Integer
    Public gMultiEstoque                      As Integer
    ''' <summary>
    ''' Holds a single current value for the whole process; every part of the program that reads it
    ''' sees the same number, 0 when unset.
    ''' </summary>
    Public gCodLojaCorrente                   As Integer
    Public gParGrupo                          As Integer
    Public gParMultMoeda                      As Integer
    Public gParCheckPV                        As Integer
    Public gParCodigoDocEntObrig              As Integer
    Public gParProcDinMatEnt                  As Integer
    Public gParRecalcVlrVenda                 As Integer
    Public gParEntViaNF                       As Integer
    '********************************************************************
    'PARAMETROS DO NUMERO INVESTIMENTO
    Public gParPedCompraSimples               As Integer
    Public gParBaixaNF                        As Integer
    Public gParProcDinMatSai                  As Integer
    Public gParAutoIncMatSai                  As Integer
    Public gParVerificaQtde                   As Integer
    Public gParVerificaQtdePed                As Integer
    Public gParGeraNF                         As Integer
    Public gParBaixaVenda                     As Integer
    Public gParBaixaAutoPV                    As Integer
    Public gParBaixaAutoNF                    As Integer
    Public gParBaixaAutoNFCe                  As Integer
    Public gParShowObsCom                     As Integer
    Public gParFatorNota                      As Integer
    Public gParMulEmpresaNFe                  As Integer
    Public gParFuncNota                      As Integer
    Public gParVlrUniLockDev                  As Integer
    ''' <summary>
    ''' Decimal rather than Double, so base-ten fractions such as 0.1 are held exactly and sums of
    ''' them do not drift; default 0.
    ''' </summary>
    Public gParCoefErroSaida                  As Decimal
    Public gParEstoqueTmp                     As Integer
    Public gParProdFrac                       As Integer
    Public gParTipoFavorPF                    As Integer
   '********************************************************************
    'PARAMETROS DE CONTA
    Public gParCodSubCtaLigCta                As Integer
    Public gParCPCodContObr                   As Integer
    Public gParCPCodSubcObr                   As Integer
    Public gParCPCodHistObr                   As Integer
    Public gParCPCodBudgObr                   As Integer
    Public gParCPCodFornObr                   As Integer
    Public gParCodAtvObr                      As Integer
    Public gParCPCodContCad                   As Integer
    Public gParCPCodSubcCad                   As Integer
    Public gParCPCodHistCad                   As Integer
    Public gParCPCodBudgCad                   As Integer
    Public gParCPCodFornCad                   As Integer
    Public gParCodAtvCad                      As Integer
    Public gParFlaTIARA                       As Integer
    Public gParCPDigBudgObr                   As Integer
    Public gParCPDigHisgObr                   As Integer
    Public gParCPDigCtagObr                   As Integer
    Public gParCPContProcura                  As Integer
    Public gParCPSubcProcura                  As Integer
    Public gParCPDescProcura                  As Integer
    Public gParCPHistProcura                  As Integer
    Public gParCPBudgProcura                  As Integer
    Public gParCPFornProcura                  As Integer
    Public gParCPFornObriga                   As Integer
    Public gParAtvProcura                     As Integer
    ''' <summary>
    ''' Decimal, default 0. Any arithmetic that multiplies by this field yields 0 until it is
    ''' loaded.
    ''' </summary>
    Public gParAliCPMF                        As Decimal
    Public gParConciliaAuto                   As Integer
    '********************************************************************
    'PARAMETROS DE CLIENTE E FORNECEDOR
    Public gParModoExtrato                   As Integer
    Public gParPreencheValorAuto             As Integer
    Public gParCodigoClienteCGC              As Integer
    Public gParCodigoCGCDuplicado            As Integer
    Public gParNomeFantDuplicado             As Integer
    ''' <summary>
    ''' Format and name fields in this block are Strings that start as Nothing, not as an empty
    ''' string. A comparison such as gParCodigoClienteFormato = "" is still True in VB, but
    ''' IsNothing or String.IsNullOrEmpty must be used when the difference matters.
    ''' </summary>
    Public gParCodigoClienteFormato          As String
    Public gParCodigoClienteAutoInc          As Integer
    Public gParGravaEventoSys                As Integer
    Public gParLockClienteVend               As Integer
    Public gParClientePedVdaAll              As Integer
    Public gParCodigoFornecedorObrig         As Integer
    Public gParCodigoFornecedorCGC           As Integer
    Public gParCodigoFornecedorFormato       As String
    Public gParCodigoFreteFormato            As String
    Public gParNomeCustomizado               As Integer
    Public gParNomeConta                     As String
    Public gParNomeSubConta                  As String
    Public gParNomeClasse                    As String
    Public gParNomeSubClasse                 As String
    Public gParNomeContaAbrev                As String
    Public gParNomeSubContaAbrev             As String
    Public gParNomeClasseAbrev               As String
    Public gParNomeSubClasseAbrev            As String
    Public gParCodigoMaterialFormato         As String
    Public gParCodigoSubMatFormato           As String
    Public gParCodigoMaterialNovo            As String
    Public gParDigVerCodMaterial             As Integer
    Public gParCodMatCodFam                  As Integer
    Public gParCodMatInt                     As Integer 'Define se o codigo do material é interno
    Public gParSubProduto                    As Integer
    Public gParCodigoMaterialAuto            As Integer
    Public gParCompProduto                   As Integer
    Public gParCompProdutoAdv                As Integer
    Public gParSepMaterial                   As Integer
    Public gParCompraContabil                As Integer
    Public gParPrecoM2                       As Integer
    Public gParPrecoCX                       As Integer
    Public gParMoedaVenda                    As String
    Public gParVendaMoeda                    As Integer
    Public gParEntraCotacao                  As Integer
    Public gParPrecoSubProd                  As Integer
    Public gParSubProdutoInc                 As Integer
    Public gParSubProdutoLote                As Integer
    Public gParLoteAuto                      As Integer
    Public gParMostraEstqMin                 As Integer
    Public gParMostraEstFis                  As Integer
    Public gParOrcaVenda                     As Integer
    Public gParEmpPedDef                     As Integer
    Public gParConsMovNF                     As Integer
    Public gParConsMovNFData                 As String
    Public gParDescEspecial                  As Integer
    ''' <summary>
    ''' gParDescMax and gParValorFixoOutros are Decimal. Both are 0 when unset, so a limit taken
    ''' from gParDescMax allows no discount until it is loaded.
    ''' </summary>
    Public gParDescMax                       As Decimal
    Public gParValorFixoOutros               As Decimal
    Public gParMatCasaDecComp                As Integer
    Public gParMatCasaDecCompUS              As Integer
    Public gParMatCasaDecVend                As Integer
    Public gParMatCasaDecFunc                As Integer
    Public gParMatMinZero                    As Integer
    Public gParVenCasaDec                    As Integer
    Public gParQtdCasaDec                    As Integer
    Public gParQtdCasaDecECF                 As Integer
    '********************************************************************
    'PARAMETROS DE PRODUTOS
    Public gParQtdComCasaDec                 As Integer
    Public gParICMCasaDec                    As Integer
    Public gParCodBarra                      As Integer

    'PARAMETROS DE DESPESAS
    Public gParCodigoHistorico               As String
    Public gParCodigoCentroCusto             As String
    Public gParCodigoSubCentroCusto          As String
    Public gParCentroConta                   As Integer
    Public gParSubConta                      As Integer
    Public gParCodigoFamilia                 As String
    ''' <summary>
    ''' The only Boolean switch among these Integer flags, default False. CInt(True) is -1 in VB, so
    ''' comparing a converted value with 1 does not match; it must be tested as a Boolean.
    ''' </summary>
    Public gParCodigoFamiliaAuto             As Boolean
    Public gParChequePreConc                 As Integer
    Public gParQtdLinNF                      As Integer
    Public gParCalFamilia                    As Integer
    Public gParFatBanco                      As Integer
    '********************************************************************
    'PARAMETROS DO PED.VENDA 
    Public gParModoVenda                     As Integer
    Public gParAutoCalcVlrMed                As Integer
    Public gParCalcImposto                   As Integer
    Public gParRecModoSimples                As Integer
    Public gParCondPagFree                   As Integer
    Public gParCupomFiscal                   As Integer
    Public gParNFe                           As Integer
    Public gParNFeMult                       As Integer
    Public gParPortaCupon                    As String
    Public gParFatDtaEmi                     As Integer
    Public gParCodTraFormato                 As String
    Public gParCodTraAuto                    As Integer
    Public gParGeraFatExc                    As Integer
    Public gPagOrcHidden                     As Integer
    Public gParPedVendaFormato               As String
    Public gParVendedorAuto                  As Integer
    ''' <summary>
    ''' A constant, not a field: it is fixed to True when compiled, cannot be assigned at run time,
    ''' and every test of it sees True.
    ''' </summary>
    Public Const gParFinanceiro              As Boolean = True
    Public gParMultVendedor                  As Integer
    Public gParQtdVendedor                   As Integer
    Public gParComissItem                    As Integer
    Public gParLockVendedor                  As Integer
    Public gParComissPed                     As Integer
    Public gParVerComissPed                  As Integer
    Public gParPedParcela                    As Integer
    Public gParIPIPedVenda                   As Integer
    Public gParDelPedVenda                   As Integer
    Public gParLockPedVenda                  As Integer
    Public gParLblVendedor1                  As String
    Public gParLblVendedor2                  As String
    Public gParLblVendedor3                  As String
    Public gParLockIPI                       As Integer
    Public gParCodRepetido                   As Integer
    Public gParVlrUnitLock                   As Integer
    Public gParPedVendaDepto                 As Integer
    Public gParPedVendaSimples               As Integer
    ''' <summary>
    ''' Declared As Integer despite the s in its prefix, so it holds a number and defaults to 0, not
    ''' Nothing.
    ''' </summary>
    Public gsTipoEtiqueta                    As Integer
    Public gParPagtoValorItem                As Integer
    Public gParVlrMaxUnlock                  As Integer
    Public gParFinTAC                        As Integer
    Public gParStPriParcela                  As Integer
    Public gParVendUnico                     As Integer
    Public gParNomeVend                      As String                    
    Public gParFrasVend                      As String          
    Public gParContaCliAuto                  As Integer
    Public gParCtaFrete                      As String
    Public gParFreteEsp                      As String
    Public gParFreteQtd                      As Integer
    ''' <summary>
    ''' Eight numbered Integer slots, 01 through 08, declared alike. Each is independent and reads 0
    ''' until assigned.
    ''' </summary>
    Public gParRestricao01                   As Integer
    Public gParRestricao02                   As Integer
    Public gParRestricao03                   As Integer
    Public gParRestricao04                   As Integer
    Public gParRestricao05                   As Integer
    Public gParRestricao06                   As Integer
    Public gParRestricao07                   As Integer
    Public gParRestricao08                   As Integer
    Public gParPedVdaAutor                   As Integer
    Public gParDesFinVenda                   As Integer
    Public gParNosNumSer                     As Integer
    Public gParQtdDiaVal                     As Integer
    Public gParModoFat                       As Integer
    Public gParCodBarraSeq                   As Integer
    Public gParCalcSubstTrib                 As Integer
    Public gParSTConsumidor                  As Integer
    ''' <summary>
    ''' Decimal factor with default 0. A value multiplied by it before it is loaded becomes 0.
    ''' </summary>
    Public gParCalcSTFator                   As Decimal
    Public gParColLocal                      As Integer
    Public gParObsCfop                       As Integer
    Public gParNaoRatDesc                    As Integer
    Public gParEmailAutoNFe                  As Integer
    Public gParHabUniNFe                     As Integer
    Public gParPedCompraContab               As Integer
    Public gParPedCompraGrade                As Integer
    Public gParQtdMesDev                     As Integer
    ''' <summary>
    ''' Like the other directory fields, this is Nothing until set, and concatenation then treats it
    ''' as empty.
    ''' </summary>
    Public gsDirDocCentral                   As String
    Public gParNFeCasaDecQtd                 As Integer
    Public gParSPEDPisCofins                 As Integer
    Public gParSPEDEstTemp                   As Integer
    Public gParSintegra                      As Integer
    Public gParNFeCpaImpForn                 As Integer
    Public gParNFeCpaEntAuto                 As Integer
    Public gParGrupoEmp                      As String
    Public gParPerSenhaLoja                  As String
    Public gParPrisarelTravel                   As Integer
    Public gParFlaNORDATOR                        As Integer
    Public gnFlaHI                           As Integer

    '***********************Omie************************************
    Public gsOmie_app_key                    As String
    ''' <summary>
    ''' Both credential fields are public Strings that start as Nothing. Any code in the project can
    ''' read or overwrite them, and nothing here gives them a value.
    ''' </summary>
    Public gsOmie_app_secret                 As String

    '********************************************************************
    'PARAMETROS DA NOTA FISCAL DE SAIDA
    Public gParHidCodRefLisProd As Integer
    '********************************************************************

End Module
