/*
   Banco de dados do programa, no estado da versao 100647 (SysParametro gVersaoDB).
   No primeiro login do sa, gSUB_TrataVersao aplica as atualizacoes seguintes
   (mSubAtualizaDB14, mSubAtualizaDB15, mSubAtualizaDB16), que criam as demais tabelas,
   colunas, visoes, procedimentos e gatilhos.
*/

CREATE TABLE CtbFechaBal (
   AnoMes varchar(6) NULL,
   SeqEmp int NULL
)
GO

CREATE TABLE EveClasse (
   SeqReg int IDENTITY(1,1) NOT NULL,
   DesCla varchar(255) NULL,
   CONSTRAINT PK_EveClasse PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE EveEvento (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodEve varchar(20) NULL,
   CodEveAnt varchar(20) NULL,
   CodMov int NULL,
   CodPri varchar(20) NULL,
   CodSol int NULL,
   CodUsuFec varchar(20) NULL,
   CodUsuRet varchar(20) NULL,
   Data datetime NULL,
   DtaEve datetime NULL,
   DtaRet datetime NULL,
   FlaAbe int NULL,
   FlaFec int NULL,
   NomArq varchar(255) NULL,
   Obs varchar(8000) NULL,
   TipAte varchar(10) NULL,
   TipMov varchar(10) NULL,
   UserID varchar(128) NULL,
   UserIDAdd int NULL,
   CONSTRAINT PK_EveEvento PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE EveProcesso (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodDoc int NULL,
   CodMov int NULL,
   CodPro varchar(20) NULL,
   DesPro varchar(255) NULL,
   DtaAbe datetime NULL,
   DtaFec datetime NULL,
   FlaFec int NULL,
   TipDoc varchar(10) NULL,
   TipMov varchar(10) NULL,
   CONSTRAINT PK_EveProcesso PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE EveTipo (
   SeqReg int IDENTITY(1,1) NOT NULL,
   DesTip varchar(255) NULL,
   CONSTRAINT PK_EveTipo PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE FinBorderoCV (
   CodMov int NULL,
   VlrTotal money NULL
)
GO

CREATE TABLE FinBorderoCVItem (
   CodDocDep varchar(20) NULL,
   CodMov int NULL,
   CodMovBordero varchar(20) NULL,
   VlrBruto money NULL,
   VlrTx money NULL
)
GO

CREATE TABLE FinCtaCedente (
   SeqReg int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE FinMovFinanceiro (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodCta int NULL,
   CodDoc varchar(20) NULL,
   CodGrpCta varchar(20) NULL,
   CodMov int NULL,
   CodSeq int NULL,
   DtaEfet datetime NULL,
   DtaOpr datetime NULL,
   FlaConciliado int NULL,
   FlaDC varchar(1) NULL,
   ObsComp varchar(8000) NULL,
   Observacao varchar(8000) NULL,
   TipDoc varchar(10) NULL,
   TipMov varchar(10) NULL,
   VlrTotal money NULL,
   CONSTRAINT PK_FinMovFinanceiro PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE FinMovItem (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodCta int NULL,
   CodGrpCta varchar(20) NULL,
   CodGrpSubCta varchar(20) NULL,
   CodSubCta int NULL,
   FlaDC varchar(1) NULL,
   NumPar int NULL,
   ObsComp varchar(8000) NULL,
   Observacao varchar(8000) NULL,
   SeqBudget int NULL,
   SeqDoc int NULL,
   SeqHis int NULL,
   SeqRegPag int NULL,
   TipCta varchar(10) NULL,
   TipMov varchar(4) NULL,
   VlrTotal money NULL,
   CONSTRAINT PK_FinMovItem PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE FinMovPagamento (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodCtaCR int NULL,
   CodCtaDB int NULL,
   CodCtaPag int NULL,
   CodDoc varchar(20) NULL,
   CodDocDep varchar(20) NULL,
   CodGrpCtaCR varchar(20) NULL,
   CodGrpCtaDB varchar(20) NULL,
   CodGrpCtaPag varchar(20) NULL,
   CodMoe varchar(20) NULL,
   CodSubCtaDB varchar(20) NULL,
   DtaEnt datetime NULL,
   DtaPrePag datetime NULL,
   DtaVenc datetime NULL,
   FlaConciliado int NULL,
   FlaDC varchar(1) NULL,
   FlaMovCaixa int NULL,
   FlaMultiplo int NULL,
   FlaPag int NULL,
   FlaSys int NULL,
   NumPar int NULL,
   ObsComp varchar(8000) NULL,
   Observacao varchar(8000) NULL,
   SeqBudget int NULL,
   SeqDoc int NULL,
   SeqEmp int NULL,
   SeqHis int NULL,
   TipCtaCR varchar(10) NULL,
   TipCtaDB varchar(10) NULL,
   TipMov varchar(10) NULL,
   TipPag int NULL,
   VlrTotal money NULL,
   VlrTotalGeral money NULL,
   CONSTRAINT PK_FinMovPagamento PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE FinMovPagamento_temp (
   CodCtaCR int NULL,
   CodCtaDB int NULL,
   CodDoc varchar(20) NULL,
   CodGrpCtaCR varchar(20) NULL,
   CodGrpCtaDB varchar(20) NULL,
   DtaEnt datetime NULL,
   DtaPrePag datetime NULL,
   DtaVenc datetime NULL,
   FlaConciliado int NULL,
   FlaDC varchar(1) NULL,
   FlaMultiplo int NULL,
   FlaPag int NULL,
   FlaSys int NULL,
   NumPar int NULL,
   ObsComp varchar(8000) NULL,
   Observacao varchar(8000) NULL,
   SeqBudget int NULL,
   SeqDoc int NULL,
   SeqEmp int NULL,
   SeqHis int NULL,
   TipCtaCR varchar(10) NULL,
   TipCtaDB varchar(10) NULL,
   TipMov varchar(10) NULL,
   TipPag int NULL,
   VlrTotal money NULL
)
GO

CREATE TABLE FinOprRecCheque (
   CodBco varchar(20) NULL,
   CodCheque varchar(20) NULL,
   CodDocDep varchar(20) NULL,
   CodLoj int NULL,
   CodMov int NULL,
   CodRec varchar(20) NULL,
   CodSeq int NULL,
   Data datetime NULL,
   DtaDep datetime NULL,
   SeqEmp int NULL,
   Valor money NULL
)
GO

CREATE TABLE FinOprRecCobr (
   AutzVale varchar(255) NULL,
   CodCli int NULL,
   CodCtaDep int NULL,
   CodDocDep varchar(20) NULL,
   CodGrpDep varchar(20) NULL,
   CodLoj int NULL,
   CodMov int NULL,
   CodNot varchar(20) NULL,
   CodRec varchar(20) NULL,
   CodSeq int NULL,
   Data datetime NULL,
   DtaDep datetime NULL,
   DtaEnt datetime NULL,
   FlaTipo int NULL,
   SeqEmp int NULL,
   SeuNum varchar(255) NULL,
   TipCtaDep varchar(20) NULL,
   TipDocDep varchar(20) NULL,
   Valor money NULL,
   VlrDesc money NULL,
   VlrMora money NULL,
   VlrMulta money NULL,
   VlrTaxa money NULL
)
GO

CREATE TABLE FinOprRecCV (
   Autoriz varchar(255) NULL,
   CodCart varchar(20) NULL,
   CodDocDep varchar(20) NULL,
   CodLoj int NULL,
   CodRec varchar(20) NULL,
   FlaTEF int NULL,
   NomeCartao varchar(255) NULL,
   SeqEmp int NULL,
   VlrTotal money NULL
)
GO

CREATE TABLE FinOprRecibo (
   CodCli varchar(20) NULL,
   CodDoc varchar(20) NULL,
   CodLoj int NULL,
   CodMoe varchar(20) NULL,
   CodMov int NULL,
   CodRec varchar(20) NULL,
   DtaPag datetime NULL,
   FlaCanc int NULL,
   IdeUsu int NULL,
   MeioPagto varchar(255) NULL,
   SeqEmp int NULL,
   TipDoc varchar(10) NULL,
   VlrCash money NULL,
   VlrRec money NULL,
   VlrTroco money NULL
)
GO

CREATE TABLE FinTipPagamento (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodCtaCR int NULL,
   CodGrpCtaCR varchar(20) NULL,
   FlaDC varchar(1) NULL,
   Observacao varchar(8000) NULL,
   SeqBudget int NULL,
   SeqHis int NULL,
   VlrTotal money NULL,
   CONSTRAINT PK_FinTipPagamento PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE LogOperacao (
   SeqReg int NULL,
   CodDoc varchar(20) NULL,
   CodOpr varchar(5) NULL,
   CodTab varchar(50) NULL,
   Data datetime NULL,
   Descricao varchar(1000) NULL,
   IdeUsu varchar(128) NULL,
   MachineName varchar(128) NULL
)
GO

CREATE TABLE SegAtividade (
   SeqReg int NOT NULL,
   CodAtv varchar(20) NULL,
   NomAtv varchar(60) NULL,
   TabRel varchar(255) NULL,
   CONSTRAINT PK_SegAtividade PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SegHabilitacao (
   SeqEmp int NULL,
   SeqSer int NULL,
   SeqUsu int NULL
)
GO

CREATE TABLE StCadPro (
   AliICMS money NULL,
   AliIPI money NULL,
   ClasFis varchar(20) NULL,
   CodFam varchar(20) NULL,
   CodInt varchar(30) NULL,
   CodPrd varchar(20) NULL,
   CodRef varchar(60) NULL,
   CustoMedio money NULL,
   Descr_Det varchar(8000) NULL,
   Descr_Det2 varchar(8000) NULL,
   Descr_Det3 varchar(8000) NULL,
   Descr_Det4 varchar(8000) NULL,
   Descricao varchar(255) NULL,
   DimAlt money NULL,
   DimLar money NULL,
   DimQtde money NULL,
   DT_INC datetime NULL,
   DtaEdt datetime NULL,
   DtPreco_Vend datetime NULL,
   FatorConvTrib money NULL,
   FlaCompLock int NULL,
   FlaComPreco int NULL,
   FlaDesativo int NULL,
   FlaInt int NULL,
   FlaLote int NULL,
   FlaNaoMov int NULL,
   FlaServ int NULL,
   Local varchar(255) NULL,
   NovoCodigo varchar(255) NULL,
   PesoUnit money NULL,
   Preco_Comp money NULL,
   Preco_Func money NULL,
   Preco_Vend money NULL,
   QtdDec int NULL,
   SeqBdg int NULL,
   SeqFor int NULL,
   SeqHis int NULL,
   SeqHisCpa int NULL,
   SitTrib varchar(5) NULL,
   UN varchar(6) NULL,
   UNtrib varchar(6) NULL
)
GO

CREATE TABLE StCadproCom (
   CodMat varchar(20) NULL,
   CodMatOri varchar(20) NULL,
   FlaDel int NULL,
   PercDesc money NULL,
   Qtde money NULL
)
GO

CREATE TABLE StCadProHis (
   CodCfo varchar(10) NULL,
   CodPrd varchar(20) NULL,
   SeqHisCpa int NULL,
   SeqHisVda int NULL
)
GO

CREATE TABLE StCadProMoe (
   CodMoe varchar(20) NULL,
   CodPrd varchar(20) NULL,
   VlrMoeVend money NULL
)
GO

CREATE TABLE StCliente (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodAtv varchar(20) NULL,
   CodCgcCpf varchar(20) NULL,
   CodCli varchar(20) NULL,
   CodCliRef varchar(20) NULL,
   CodFre varchar(20) NULL,
   CodLoj int NULL,
   CodOri varchar(20) NULL,
   CodPais varchar(10) NULL,
   CodReg varchar(20) NULL,
   DDD varchar(5) NULL,
   DtaAdt datetime NULL,
   DtaEdt datetime NULL,
   Email varchar(128) NULL,
   EndBai varchar(60) NULL,
   EndCEP varchar(10) NULL,
   EndCid varchar(60) NULL,
   EndLog varchar(20) NULL,
   EndNom varchar(60) NULL,
   EndNum varchar(20) NULL,
   EndPai varchar(255) NULL,
   EndUF varchar(2) NULL,
   FlaRegTrib int NULL,
   FlaRest int NULL,
   HomePage varchar(128) NULL,
   NomCli varchar(255) NULL,
   NumFax varchar(50) NULL,
   NumTel varchar(50) NULL,
   Obs varchar(8000) NULL,
   ObsCom varchar(8000) NULL,
   RazSoc varchar(255) NULL,
   SeqAtv int NULL,
   SeqHis int NULL,
   SeqPre int NULL,
   SeqVend int NULL,
   SeqVend1 int NULL,
   SeqVend2 int NULL,
   UniKey varchar(255) NULL,
   UserID varchar(128) NULL,
   UserIDAdd varchar(255) NULL,
   VlrDesCta money NULL,
   VlrLimite money NULL,
   CONSTRAINT PK_StCliente PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StClienteEnd (
   CodCgcCpf varchar(20) NULL,
   CodInscEst varchar(20) NULL,
   EndBai varchar(60) NULL,
   EndCEP varchar(10) NULL,
   EndCid varchar(60) NULL,
   EndLog varchar(20) NULL,
   EndNom varchar(60) NULL,
   EndNum varchar(20) NULL,
   EndUF varchar(2) NULL,
   NumFax varchar(50) NULL,
   NumTel varchar(50) NULL,
   RazSoc varchar(255) NULL,
   SeqCli int NULL,
   TipEnd varchar(10) NULL
)
GO

CREATE TABLE StContato (
   Nome varchar(255) NULL,
   RelCli varchar(255) NULL,
   RelCon varchar(255) NULL,
   SeqCli int NULL,
   SeqCon int NULL,
   Telefone varchar(255) NULL,
   Telefone1 varchar(255) NULL,
   Telefone2 varchar(255) NULL,
   Telefone3 varchar(255) NULL,
   Telefone4 varchar(255) NULL,
   Telefone5 varchar(255) NULL,
   Cargo varchar(255) NULL,
   Depto varchar(255) NULL,
   Fax varchar(255) NULL,
   EMail varchar(255) NULL,
   Obs varchar(8000) NULL
)
GO

CREATE TABLE StDisNFe_NSU (
   DtaSol datetime NULL,
   maxNSU varchar(20) NULL,
   SeqEmp int NULL,
   ultNSU varchar(20) NULL
)
GO

CREATE TABLE StFamilia (
   CodFam varchar(20) NULL,
   Descricao varchar(255) NULL
)
GO

CREATE TABLE StFamiliaParam (
   Despar varchar(128) NULL
)
GO

CREATE TABLE StFornec (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodCgcCpf varchar(20) NULL,
   CodInscEst varchar(20) NULL,
   DtaAdt datetime NULL,
   ENDBAI varchar(60) NULL,
   ENDCEP varchar(10) NULL,
   ENDCID varchar(60) NULL,
   ENDNOM varchar(60) NULL,
   EndPai varchar(255) NULL,
   ENDUF varchar(2) NULL,
   FlaIntegraNFe int NULL,
   ModuloAdd varchar(255) NULL,
   NomFor varchar(255) NULL,
   NUMTEL varchar(50) NULL,
   RazSoc varchar(255) NULL,
   SeqBdgCpa int NULL,
   SeqHisCpa int NULL,
   UserIDAdd varchar(255) NULL,
   CONSTRAINT PK_StFornec PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovFatura (
   CodCli int NULL,
   CodSeq int NULL,
   Data datetime NULL,
   FlaTipo int NULL,
   SeqNot int NULL,
   SeuNum varchar(255) NULL,
   Valor money NULL
)
GO

CREATE TABLE StMovInutilizaNFe (
   SeqReg int IDENTITY(1,1) NOT NULL,
   ano varchar(4) NULL,
   ArqXML text NULL,
   CNPJ varchar(20) NULL,
   cUF varchar(2) NULL,
   DtaEnt datetime NULL,
   ModNFe varchar(5) NULL,
   nNFFin varchar(10) NULL,
   nNFIni varchar(10) NULL,
   SeqEmp int NULL,
   serie varchar(5) NULL,
   xJust varchar(255) NULL,
   CONSTRAINT PK_StMovInutilizaNFe PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovItem (
   CodMat varchar(20) NULL,
   DATA datetime NULL,
   Descricao varchar(255) NULL,
   QtdePedEnt money NULL,
   QtdePedSai money NULL
)
GO

CREATE TABLE StMovItemPed (
   SeqReg int IDENTITY(1,1) NOT NULL,
   AliCofins money NULL,
   AliPIS money NULL,
   ClasFis varchar(20) NULL,
   CodCfeDev varchar(20) NULL,
   CodCfo varchar(10) NULL,
   CodLoj int NULL,
   CodMat varchar(20) NULL,
   CodMatSeq int NULL,
   CodMov int NULL,
   CodMovSeq int NULL,
   CodSeqInc int NULL,
   CodTab varchar(20) NULL,
   CodVar varchar(20) NULL,
   Descricao varchar(255) NULL,
   DtaValidade datetime NULL,
   FatorMult money NULL,
   FlaCompLock int NULL,
   FlaServ int NULL,
   PerDesc money NULL,
   PerICMS money NULL,
   PerIPI money NULL,
   PerNeg money NULL,
   Qtde money NULL,
   QtdeAte money NULL,
   QtdeComp money NULL,
   QtdePai money NULL,
   QtdeVend money NULL,
   SeqBudget int NULL,
   SeqCodCta int NULL,
   SeqCodSubCta int NULL,
   SeqEmp int NULL,
   SeqHis int NULL,
   SeqOrdDoc int NULL,
   SeqRegDev int NULL,
   SitTrib varchar(5) NULL,
   TipMov varchar(10) NULL,
   UN varchar(6) NULL,
   VlrFrete money NULL,
   VlrMinimo money NULL,
   VlrMVA money NULL,
   VlrSemDesc money NULL,
   VlrTabela money NULL,
   VlrTotal money NULL,
   VlrUnit money NULL,
   CONSTRAINT PK_StMovItemPed PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovItemSol (
   CodLoj int NULL,
   CodMat varchar(20) NULL,
   CodMatSeq int NULL,
   CodMov int NULL,
   CodMovSeq int NULL,
   CodVar varchar(20) NULL,
   Qtde money NULL,
   SeqEmp int NULL
)
GO

CREATE TABLE StMovItemVda (
   SeqReg int IDENTITY(1,1) NOT NULL,
   AliICMSEst money NULL,
   AliICMSItem money NULL,
   AliICMSOut money NULL,
   AliICMSST money NULL,
   ClasFis varchar(20) NULL,
   CodLoj int NULL,
   CodLojPed int NULL,
   CodMat varchar(20) NULL,
   CodMatSeq int NULL,
   CodMov int NULL,
   CodMovSeq int NULL,
   CodPed int NULL,
   CodSeqInc int NULL,
   CodTab int NULL,
   CodVar varchar(20) NULL,
   CSTCOFINS varchar(20) NULL,
   Descricao varchar(255) NULL,
   DtaAdi datetime NULL,
   DtaValidade datetime NULL,
   FatorMult money NULL,
   FlaAliICMSEstAlt int NULL,
   FlaAliICMSOutAlt int NULL,
   FlaBasAlt int NULL,
   FlaBasSTAlt int NULL,
   FlaDesLiv int NULL,
   FlaICMSAlt int NULL,
   FlaICMSSTAlt int NULL,
   FlaServ int NULL,
   IndIBPT_EST money NULL,
   IndIBPT_IMP money NULL,
   IndIBPT_NAC money NULL,
   pCOFINS money NULL,
   pDif money NULL,
   PerDesc money NULL,
   PerIcms money NULL,
   PerIPI money NULL,
   PerNeg money NULL,
   pFCP money NULL,
   pFCPST money NULL,
   pFCPSTRet money NULL,
   pFCPUFDest money NULL,
   pICMSInter money NULL,
   pICMSInterPart money NULL,
   pICMSUFDest money NULL,
   pPIS money NULL,
   pST money NULL,
   Qtde money NULL,
   QtdeComp money NULL,
   QtdePai money NULL,
   QtdeTrib money NULL,
   SeqAlt int NULL,
   SeqBudget int NULL,
   SeqCodCta int NULL,
   SeqCodSubCta int NULL,
   SeqEmp int NULL,
   SeqEmpPed int NULL,
   SeqHis int NULL,
   SeqOrdDoc int NULL,
   SitTrib varchar(5) NULL,
   TipMov varchar(10) NULL,
   TotTrib money NULL,
   TotTrib_EST money NULL,
   UN varchar(6) NULL,
   UNTrib varchar(6) NULL,
   UserID varchar(128) NULL,
   vAFRMM money NULL,
   vBCFCP money NULL,
   vBCFCPST money NULL,
   vBCFCPSTRet money NULL,
   vBCFCPUFDest money NULL,
   vBCUFDest money NULL,
   vFCP money NULL,
   vFCPST money NULL,
   vFCPSTRet money NULL,
   vFCPUFDest money NULL,
   vICMSDif money NULL,
   vICMSOp money NULL,
   vICMSUFDest money NULL,
   vICMSUFRemet money NULL,
   VlrBase money NULL,
   VlrBaseCOFINS money NULL,
   VlrBasePIS money NULL,
   VlrBaseSub money NULL,
   VlrBaseSubCpa money NULL,
   VlrDesconto money NULL,
   VlrFrete money NULL,
   VlrFreteIPI money NULL,
   VlrIcms money NULL,
   VlrICMSDeson money NULL,
   VlrIcmsSub money NULL,
   VlrIcmsSubCpa money NULL,
   VlrIPI money NULL,
   VlrMVA money NULL,
   VlrSeguro money NULL,
   VlrSemDesc money NULL,
   VlrTabela money NULL,
   VlrTotal money NULL,
   VlrUnit money NULL,
   VlrUnitTrib money NULL,
   CONSTRAINT PK_StMovItemVda PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovItemVda_Exp (
   SeqReg int NULL,
   chNFe varchar(255) NULL,
   CodSeq int NULL,
   nDraw varchar(255) NULL,
   nRE varchar(255) NULL,
   qExport money NULL
)
GO

CREATE TABLE StMovNotaCpa (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CfoOpr varchar(10) NULL,
   CodLoj int NULL,
   CodMov int NULL,
   CodNot varchar(20) NULL,
   DtaAdi datetime NULL,
   DtaEdt datetime NULL,
   DtaEnt datetime NULL,
   FlaExporta int NULL,
   FlaTemp int NULL,
   ObsNota varchar(8000) NULL,
   SeqAlt int NULL,
   SeqEmp int NULL,
   SeqFor int NULL,
   SeqLojDest int NULL,
   SeqRegSol int NULL,
   UserID varchar(128) NULL,
   VlrBaseICMSSub money NULL,
   VlrDesc money NULL,
   VlrFrete money NULL,
   VlrICMS money NULL,
   VlrICMSSub money NULL,
   VlrIPI money NULL,
   VlrOutros money NULL,
   VlrProduto money NULL,
   VlrSeguro money NULL,
   VlrTotal money NULL,
   CONSTRAINT PK_StMovNotaCpa PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovNotaCpaEvento (
   SeqReg int IDENTITY(1,1) NOT NULL,
   ArqXML text NULL,
   ChaveAcesso varchar(50) NULL,
   cStat varchar(10) NULL,
   descEvento varchar(60) NULL,
   dhEvento datetime NULL,
   dhRegEvento datetime NULL,
   FlaOK int NULL,
   nProt varchar(20) NULL,
   nSeqEvento int NULL,
   tpEvento varchar(10) NULL,
   xCorrecao varchar(8000) NULL,
   xMotivo varchar(255) NULL,
   CONSTRAINT PK_StMovNotaCpaEvento PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovNotaCST (
   CodCFOP varchar(10) NULL,
   CodCST varchar(5) NULL,
   SeqRegNot int NULL
)
GO

CREATE TABLE StMovNotaVda (
   SeqReg int IDENTITY(1,1) NOT NULL,
   AliICMSNF money NULL,
   AliICMSSub money NULL,
   AliISS money NULL,
   CfoOpr varchar(10) NULL,
   ChaveAcesso varchar(50) NULL,
   cNF varchar(10) NULL,
   CNPJ_interm varchar(20) NULL,
   CodCgcCpfPEnt varchar(20) NULL,
   CodFre varchar(20) NULL,
   CodGrpDB varchar(20) NULL,
   CodInscEstPEnt varchar(20) NULL,
   CodLoj int NULL,
   CodLojOrc int NULL,
   CodMov int NULL,
   CodMovOrc int NULL,
   CodNot varchar(20) NULL,
   CodPais varchar(10) NULL,
   CodPed varchar(20) NULL,
   CodPedCli varchar(15) NULL,
   CodSerie varchar(10) NULL,
   CodSolSaida varchar(20) NULL,
   dhRecbto datetime NULL,
   DigVal varchar(60) NULL,
   DtaAdi datetime NULL,
   DtaEdt datetime NULL,
   DtaEnt datetime NULL,
   dtaRec datetime NULL,
   DtaSai datetime NULL,
   EndBaiPEnt varchar(60) NULL,
   EndCEPPEnt varchar(10) NULL,
   EndCidPEnt varchar(60) NULL,
   EndLogPEnt varchar(20) NULL,
   EndNomPEnt varchar(60) NULL,
   EndNumPEnt varchar(20) NULL,
   EndUFPEnt varchar(2) NULL,
   FlaBASDif int NULL,
   FlaCanc int NULL,
   FlaCanCFe int NULL,
   FlaDevCFe int NULL,
   FlaDisp int NULL,
   FlaExporta int NULL,
   FlaICMDif int NULL,
   FlaImpFam int NULL,
   FlaIncIPI int NULL,
   FlaInut int NULL,
   FlaIPIDif int NULL,
   FlaISSDif int NULL,
   FlaModoVenda int NULL,
   FlaNFComp int NULL,
   FlaNFe int NULL,
   FlaRemCFe int NULL,
   FlaVlrTotAlt int NULL,
   FreCGCCPF varchar(20) NULL,
   FreCodANTT varchar(255) NULL,
   FreCta varchar(255) NULL,
   FreEndMun varchar(255) NULL,
   FreEndNom varchar(255) NULL,
   FreEndUf varchar(2) NULL,
   FreEsp varchar(255) NULL,
   FreIE varchar(20) NULL,
   FreMarca varchar(255) NULL,
   FreNom varchar(255) NULL,
   FreNum varchar(255) NULL,
   FrePlaca varchar(255) NULL,
   FreQtd money NULL,
   FreRazSoc varchar(255) NULL,
   Fretel varchar(255) NULL,
   FreUfPlaca varchar(2) NULL,
   HorSai varchar(8) NULL,
   idLote varchar(20) NULL,
   ImpCNPJAdqui varchar(255) NULL,
   ImptpIntermedio varchar(255) NULL,
   ImptpViaTransp varchar(255) NULL,
   ImpUFTerceiro varchar(255) NULL,
   ImpvAFRMM money NULL,
   IndIBPT_CHV varchar(20) NULL,
   IndIBPT_VER varchar(20) NULL,
   indPres int NULL,
   modFrete int NULL,
   MotivoNFe varchar(255) NULL,
   NomFan_Interm varchar(255) NULL,
   NomPais varchar(60) NULL,
   nRec varchar(20) NULL,
   NumFaxPEnt varchar(20) NULL,
   NumTelPEnt varchar(20) NULL,
   ObsCorpNota varchar(8000) NULL,
   ObsNatCorp varchar(8000) NULL,
   ObsNatCorpOri varchar(8000) NULL,
   ObsNatOpe varchar(8000) NULL,
   ObsNatOpeOri varchar(8000) NULL,
   ObsNota varchar(8000) NULL,
   PerDesc money NULL,
   PesBru money NULL,
   PesLiq money NULL,
   RazSocPEnt varchar(255) NULL,
   refECF_mod varchar(255) NULL,
   refECF_nCOO varchar(255) NULL,
   refECF_nECF varchar(255) NULL,
   refNFe varchar(255) NULL,
   SeqAlt int NULL,
   SeqCli int NULL,
   SeqEmp int NULL,
   SeqEmpOrc int NULL,
   SeqLojDest int NULL,
   SeqRegNFRef int NULL,
   SeqVend int NULL,
   StatusNFE int NULL,
   TipNot varchar(10) NULL,
   tMed int NULL,
   TotTrib money NULL,
   TotTrib_EST money NULL,
   tpEmis varchar(10) NULL,
   UserID varchar(128) NULL,
   vFCP money NULL,
   vFCPST money NULL,
   vFCPSTRet money NULL,
   vFCPUFDest money NULL,
   vICMSUFDest money NULL,
   vICMSUFRemet money NULL,
   vIPIDevol money NULL,
   VlrAcrDesFin money NULL,
   VlrBaseICM money NULL,
   VlrBaseICMSSub money NULL,
   VlrBaseISS money NULL,
   VlrBaseSubCpa money NULL,
   VlrBruVenda money NULL,
   VlrCusto money NULL,
   VlrDesc money NULL,
   VlrFatura money NULL,
   VlrFrete money NULL,
   VlrICMS money NULL,
   VlrICMSDeson money NULL,
   VlrICMSSub money NULL,
   VlrIcmsSubCpa money NULL,
   VlrIPI money NULL,
   VlrISS money NULL,
   VlrOutros money NULL,
   VlrPerFin money NULL,
   VlrProduto money NULL,
   VlrSeguro money NULL,
   VlrServico money NULL,
   VlrTotal money NULL,
   vnProt varchar(255) NULL,
   CONSTRAINT PK_StMovNotaVda PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovNotaVdaPed (
   CodMovOrc int NULL,
   SeqNotVda int NULL
)
GO

CREATE TABLE StMovPedCompra (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodDoc varchar(20) NULL,
   CodLoj int NULL,
   CodMov int NULL,
   DtaEnt datetime NULL,
   SeqEmp int NULL,
   SeqFor int NULL,
   VlrDesc money NULL,
   VlrFrete money NULL,
   VlrIPI money NULL,
   VlrOutros money NULL,
   VlrTotal money NULL,
   CONSTRAINT PK_StMovPedCompra PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovPedMeio (
   SeqReg int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE StMovPedVdaNFCe (
   SeqReg int NULL,
   ArqNFCeAut text NULL
)
GO

CREATE TABLE StMovPedVenda (
   SeqReg int IDENTITY(1,1) NOT NULL,
   ChaveAcesso varchar(50) NULL,
   cNF varchar(10) NULL,
   COD_CLI varchar(20) NULL,
   COD_RET_SEFAZ varchar(20) NULL,
   COD_SESSAO_ENV varchar(20) NULL,
   CodCgcCpfPEnt varchar(20) NULL,
   CodCupFis varchar(20) NULL,
   CodCupFis_CANC varchar(20) NULL,
   CodFre varchar(20) NULL,
   CodInscEstPEnt varchar(20) NULL,
   CodLoj int NULL,
   CodModNF varchar(20) NULL,
   CodMov int NULL,
   CodNF varchar(20) NULL,
   CodOrc varchar(20) NULL,
   CodPed varchar(20) NULL,
   CodPedCli varchar(15) NULL,
   CodSerieNF varchar(20) NULL,
   ContdhCont varchar(255) NULL,
   ContxJust varchar(255) NULL,
   dhEmi datetime NULL,
   dhRecbto datetime NULL,
   dhSaiEnt datetime NULL,
   DigVal varchar(60) NULL,
   DtaEnt datetime NULL,
   DtaEntrega datetime NULL,
   DtaFec datetime NULL,
   dtaRec datetime NULL,
   EndBaiPEnt varchar(60) NULL,
   EndCEPPEnt varchar(10) NULL,
   EndCidPEnt varchar(60) NULL,
   EndLogPEnt varchar(20) NULL,
   EndNomPEnt varchar(60) NULL,
   EndNumPEnt varchar(20) NULL,
   EndUFPEnt varchar(2) NULL,
   FlaAdt int NULL,
   FlaAutz int NULL,
   FlaCancelado int NULL,
   FlaCPFNFe int NULL,
   Flag_ML int NULL,
   FlaModoVenda int NULL,
   FlaOrc int NULL,
   FlaOrcApro int NULL,
   FlaOrcRecu int NULL,
   FlaRest int NULL,
   FlaStatVend int NULL,
   FreCGCCPF varchar(20) NULL,
   FreCodANTT varchar(255) NULL,
   FreCta varchar(255) NULL,
   FreEndMun varchar(255) NULL,
   FreEndNom varchar(255) NULL,
   FreEndUf varchar(2) NULL,
   FreIE varchar(20) NULL,
   FreNom varchar(255) NULL,
   FreRazSoc varchar(255) NULL,
   FreTel varchar(255) NULL,
   IdeDep int NULL,
   idLote varchar(20) NULL,
   MotivoNFe varchar(255) NULL,
   MSG_RET_SEFAZ varchar(255) NULL,
   nRec varchar(20) NULL,
   nserieSAT varchar(255) NULL,
   NumFaxPEnt varchar(20) NULL,
   NumTelPEnt varchar(20) NULL,
   Obs varchar(8000) NULL,
   PerProp money NULL,
   QRCode varchar(255) NULL,
   RazSocPEnt varchar(255) NULL,
   SAT_assinaturaQRCODE varchar(500) NULL,
   SAT_chaveConsulta varchar(255) NULL,
   SAT_chaveConsulta_CANC varchar(255) NULL,
   SAT_CPFCNPJValue varchar(255) NULL,
   SAT_Status int NULL,
   SAT_timestamp varchar(255) NULL,
   SAT_valorTotalCFe varchar(255) NULL,
   SeqCli int NULL,
   SeqCon int NULL,
   SeqEmp int NULL,
   SeqLojDest int NULL,
   SeqNF int NULL,
   SeqSitPed int NULL,
   SeqStaPed int NULL,
   SeqVend int NULL,
   SeqVend1 int NULL,
   SeqVend2 int NULL,
   StatusNFE int NULL,
   TipCPF int NULL,
   Tipo_Envio_ECF int NULL,
   tMed int NULL,
   tpEmis varchar(10) NULL,
   VersaoXML varchar(10) NULL,
   VlrAcrDesFin money NULL,
   VlrCtaCli money NULL,
   VlrDesc money NULL,
   VlrDevol money NULL,
   VlrFinAD money NULL,
   VlrFrete money NULL,
   VlrIPI money NULL,
   VlrOutro money NULL,
   VlrSeguro money NULL,
   VlrTotal money NULL,
   VlrTotPed money NULL,
   vnProt varchar(255) NULL,
   CONSTRAINT PK_StMovPedVenda PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovPedVenda_Evento (
   SeqReg int IDENTITY(1,1) NOT NULL,
   ArqXML text NULL,
   cStat varchar(10) NULL,
   descEvento varchar(60) NULL,
   dhEvento datetime NULL,
   dhRegEvento datetime NULL,
   FlaOK int NULL,
   nProt varchar(20) NULL,
   nSeqEvento int NULL,
   SeqRegPed int NULL,
   tpEvento varchar(10) NULL,
   xCorrecao varchar(8000) NULL,
   xMotivo varchar(255) NULL,
   CONSTRAINT PK_StMovPedVenda_Evento PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovPedVendaCFe (
   SeqReg int IDENTITY(1,1) NOT NULL,
   ArqNFeAut text NULL,
   ArqNFeCan text NULL,
   CONSTRAINT PK_StMovPedVendaCFe PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StMovSaida (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodLoj int NULL,
   CodMov int NULL,
   CodMovPedCpa varchar(20) NULL,
   CodPed varchar(20) NULL,
   DtaEnt datetime NULL,
   SeqEmp int NULL,
   TipMov varchar(10) NULL,
   CONSTRAINT PK_StMovSaida PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StPreco (
   CodFam varchar(20) NULL,
   CodPrd varchar(20) NULL,
   DtaVal datetime NULL,
   FatorMult decimal(12,4) NULL CONSTRAINT DF_StPreco_FatorMult_1__10 DEFAULT (1),
   PerNeg money NULL CONSTRAINT DF_StPreco_PerNeg DEFAULT (0),
   SeqPre int NULL
)
GO

CREATE TABLE StSubproduto (
   CodFam varchar(20) NULL,
   CodSeq int NULL,
   CodVar varchar(20) NULL
)
GO

CREATE TABLE StTabQtde (
   CodPrd varchar(20) NULL,
   CodVar varchar(20) NULL,
   DESCRICAO varchar(255) NULL,
   DesVar varchar(255) NULL,
   DesVarCom varchar(255) NULL,
   FlaDesativo int NULL,
   Preco_Vend money NULL,
   Qtde money NULL,
   QtdeAtu money NULL,
   QtdePedEnt money NULL,
   QtdePedSai money NULL,
   SeqEmp int NULL,
   SeqLoj int NULL
)
GO

CREATE TABLE StTipMovto (
   SeqReg int IDENTITY(1,1) NOT NULL,
   FlaCPVD varchar(1) NULL,
   Observacao varchar(8000) NULL,
   UN varchar(6) NULL,
   VlrTotal money NULL,
   CONSTRAINT PK_StTipMovto PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE StTipPreco (
   SeqReg int IDENTITY(1,1) NOT NULL,
   NomPre varchar(255) NULL,
   CONSTRAINT PK_StTipPreco PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysAtividade (
   NomAtv varchar(60) NULL
)
GO

CREATE TABLE SysBudget (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodBudget varchar(20) NULL,
   CodSys varchar(20) NULL,
   DesBudget varchar(255) NULL,
   CONSTRAINT PK_SysBudget PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysCampanha (
   SeqReg int IDENTITY(1,1) NOT NULL,
   DATA datetime NULL,
   Descricao varchar(255) NULL,
   CONSTRAINT PK_SysCampanha PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysClasEst (
   CodClas varchar(20) NULL,
   UF varchar(2) NULL,
   VlrMVA money NULL
)
GO

CREATE TABLE SysClasFiscal (
   AliCofins money NULL,
   AliICMS money NULL,
   AliIPI money NULL,
   AliPIS money NULL,
   cEnqIPI varchar(255) NULL,
   CEST varchar(255) NULL,
   CodANP varchar(20) NULL,
   CodClas varchar(20) NULL,
   CodClasExt varchar(20) NULL,
   comp varchar(255) NULL,
   IndIBPT_EST money NULL,
   IndIBPT_IMP money NULL,
   IndIBPT_MUN money NULL,
   IndIBPT_NAC money NULL,
   VlrMVA money NULL
)
GO

CREATE TABLE SysCondicoes (
   Descricao varchar(8000) NULL
)
GO

CREATE TABLE SysContaContabil (
   SeqReg int IDENTITY(1,1) NOT NULL,
   Codigo varchar(20) NULL,
   Nome varchar(255) NULL,
   CONSTRAINT PK_SysContaContabil PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysContas (
   CodCta int NULL,
   CodGrp varchar(10) NULL,
   DescCta varchar(255) NULL,
   SaldoIni money NULL,
   SeqEmp int NULL,
   SeqHis int NULL,
   SldConsolidado money NULL,
   SldTotal money NULL
)
GO

CREATE TABLE SysControle (
   Identidade int NULL,
   SPID int NULL
)
GO

CREATE TABLE SysDadosAdic (
   Comp money NULL,
   Descricao varchar(255) NULL,
   NomCampo varchar(255) NULL,
   NomTab varchar(255) NULL,
   Seq int NULL,
   SQL varchar(8000) NULL,
   Tipo varchar(20) NULL
)
GO

CREATE TABLE SysEmpInsEstST (
   CodInsST varchar(20) NULL,
   SeqEmp int NULL,
   UF varchar(2) NULL
)
GO

CREATE TABLE SysEmpresa (
   SeqReg int IDENTITY(1,1) NOT NULL,
   AliCofins money NULL,
   AliISS money NULL,
   AliPIS money NULL,
   ChaveProd varchar(255) NULL,
   CodEmp varchar(10) NULL,
   CodSerCupFis varchar(20) NULL,
   CodSerie varchar(10) NULL,
   CodUltCupFis varchar(20) NULL,
   CodUltNot varchar(20) NULL,
   CodUltNotSer varchar(20) NULL,
   Contato varchar(255) NULL,
   DadAdiCFe varchar(8000) NULL,
   DadAdiNot varchar(8000) NULL,
   DocCGC varchar(20) NULL,
   DocIES varchar(20) NULL,
   EMailNFe varchar(128) NULL,
   EndBai varchar(60) NULL,
   EndCEP varchar(10) NULL,
   EndCid varchar(60) NULL,
   EndCpl varchar(255) NULL,
   EndNom varchar(60) NULL,
   EndNum varchar(20) NULL,
   EndUFE varchar(2) NULL,
   FlaCreSN int NULL,
   FlaIsentoICMS_PisCofins int NULL,
   InsMun varchar(20) NULL,
   NomEmp varchar(255) NULL,
   NumFaxEmp varchar(20) NULL,
   NumTelEmp varchar(20) NULL,
   ObsCorNot varchar(8000) NULL,
   RazSoc varchar(255) NULL,
   SeqCtaPri int NULL,
   SeqGrp int NULL,
   SiteNFe varchar(128) NULL,
   CONSTRAINT PK_SysEmpresa PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysEmpresa_loja (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodLoj int NULL,
   DocCGC varchar(20) NULL,
   EMailNFe varchar(128) NULL,
   EndCid varchar(60) NULL,
   EndUFE varchar(2) NULL,
   NumTelEmp varchar(20) NULL,
   RazSoc varchar(255) NULL,
   CONSTRAINT PK_SysEmpresa_loja PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysEstado (
   CodIBGE varchar(2) NULL,
   FlaNFAna int NULL,
   UF varchar(2) NOT NULL,
   CONSTRAINT PK_SysEstado PRIMARY KEY (UF)
)
GO

CREATE TABLE SysFiltro (
   SeqReg int IDENTITY(1,1) NOT NULL,
   Descricao varchar(255) NULL,
   Filtro varchar(8000) NULL,
   SQL varchar(8000) NULL,
   SQLCon varchar(8000) NULL,
   SQLEve varchar(8000) NULL,
   SQLOrc varchar(8000) NULL,
   SQLVen varchar(8000) NULL,
   Tipo varchar(3) NULL,
   CONSTRAINT PK_SysFiltro PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysFrete (
   CodFre varchar(20) NULL,
   FreCGCCPF varchar(20) NULL,
   FreCodANTT varchar(255) NULL,
   FreEndMun varchar(60) NULL,
   FreEndNom varchar(60) NULL,
   FreEndUf varchar(2) NULL,
   FreIE varchar(20) NULL,
   FreNom varchar(255) NULL,
   FreRazSoc varchar(60) NULL,
   FreTel varchar(255) NULL,
   VlrFrete money NULL
)
GO

CREATE TABLE SysFuncionario (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodFunc varchar(20) NULL,
   EMailCom varchar(255) NULL,
   FlaEveCli int NULL,
   IdeDep int NULL,
   NomeComp varchar(255) NULL,
   NomFunc varchar(255) NULL,
   NumTelCom varchar(20) NULL,
   SeqContaCont int NULL,
   USERID int NULL,
   CONSTRAINT PK_SysFuncionario PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysGrupoEconomico (
   CodGrp varchar(10) NULL,
   NomGrp varchar(255) NULL
)
GO

CREATE TABLE SysHistorico (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodExt varchar(20) NULL,
   CodHis varchar(20) NULL,
   CodSys varchar(20) NULL,
   DesHis varchar(255) NULL,
   FlaCliente int NULL,
   FlaDesativo int NULL,
   SeqBudget int NULL,
   CONSTRAINT PK_SysHistorico PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysIndIBPT (
   AliqEst money NULL,
   AliqImp money NULL,
   AliqMun money NULL,
   AliqNac money NULL,
   codigo varchar(20) NULL,
   Descricao varchar(255) NULL,
   EX varchar(10) NULL,
   tabela varchar(10) NULL
)
GO

CREATE TABLE SysListagem (
   SeqReg int IDENTITY(8101,1) NOT NULL, -- a listing's right is the SegAtividade row of its SeqReg, 8101-8499 (gSubCarregaArqImpressao)
   Descricao varchar(255) NULL,
   DtaFile datetime NULL,
   Hab varchar(50) NULL,
   NomFile varchar(255) NULL,
   Seq varchar(10) NULL,
   TAG varchar(50) NULL,
   CONSTRAINT PK_SysListagem PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysListConf (
   SeqReg int NOT NULL,
   SeqLis int NOT NULL,
   Texto varchar(8000) NULL,
   CONSTRAINT PK_SysListConf PRIMARY KEY (SeqLis, SeqReg)
)
GO

CREATE TABLE SysLogAcesso (
   DtaEnt datetime NULL,
   DtaSai datetime NULL,
   MachineName varchar(128) NULL,
   PathName varchar(255) NULL,
   UserID varchar(128) NULL,
   versao varchar(30) NULL
)
GO

CREATE TABLE SysMovConfigura (
   CodMov varchar(10) NULL,
   DesCR varchar(255) NULL,
   DesDB varchar(255) NULL,
   DesMov varchar(255) NULL,
   DtaIni datetime NULL,
   SeqBudget int NULL,
   SeqCtbCR int NULL,
   SeqHis int NULL
)
GO

CREATE TABLE SysMovCta (
   CodCta int NULL,
   CodDoc varchar(20) NULL,
   CodFor int NULL,
   CodGrpCta varchar(20) NULL,
   CodMov int NULL,
   CodSubCta int NULL,
   DtaOpr datetime NULL,
   FlaDC varchar(1) NULL,
   SeqBudget int NULL,
   SeqEmp int NULL,
   SeqHis int NULL,
   TipCta varchar(10) NULL,
   TipMov varchar(10) NULL
)
GO

CREATE TABLE SysMovItem (
   CodMoe varchar(20) NULL,
   CodMov int NULL,
   Descricao varchar(255) NULL,
   FlaCtbAlt int NULL,
   TipMov varchar(10) NULL,
   ValorMoe money NULL
)
GO

CREATE TABLE SysMunicipio (
   CodMun varchar(5) NULL,
   CodUF varchar(2) NULL,
   NomMun varchar(60) NULL
)
GO

CREATE TABLE SysNatEst (
   AliFCP money NULL,
   AliICMS money NULL,
   AliICMSIntra money NULL,
   AliIPI money NULL,
   CodCfo varchar(10) NULL,
   ObsCorNot varchar(8000) NULL,
   Observacao varchar(8000) NULL,
   RedMVA money NULL,
   UF varchar(2) NULL
)
GO

CREATE TABLE SysNatOperacao (
   AliFCP money NULL,
   AliICMS money NULL,
   AliIPI money NULL,
   cEnqIPI varchar(255) NULL,
   CodCfo varchar(10) NULL,
   ComNat varchar(255) NULL,
   CST varchar(5) NULL,
   FlaComp int NULL,
   FlaCtb int NULL,
   FlaDev int NULL,
   FlaDifAliq int NULL,
   FlaDifDup int NULL,
   FlaECF int NULL,
   FlaEnt int NULL,
   FlaFreteIPI int NULL,
   FlaICMS52 int NULL,
   FlaICMSUFDest int NULL,
   FlaImp int NULL,
   FlaIncIPI int NULL,
   FlaModoVenda int NULL,
   FlaMovEst int NULL,
   FlaNaoICMS int NULL,
   FlaOutUF int NULL,
   FlaPadrao int NULL,
   FlaRegTrib int NULL,
   FlaServ int NULL,
   FlaSimRem int NULL,
   FlaSubTrib int NULL,
   FlaTipICMS int NULL,
   NomCfo varchar(255) NULL,
   ObsCorNot varchar(8000) NULL,
   Observacao varchar(8000) NULL,
   pDif money NULL,
   RedICMS money NULL,
   RedICMSST money NULL,
   vlrMVA money NULL
)
GO

CREATE TABLE SysOpCartao (
   SeqReg int IDENTITY(1,1) NOT NULL,
   FlaTipo varchar(10) NULL,
   CONSTRAINT PK_SysOpCartao PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysOrigem (
   NomOri varchar(255) NULL
)
GO

CREATE TABLE SysPais (
   CodPais varchar(5) NULL,
   NomPais varchar(60) NULL
)
GO

CREATE TABLE SysParametro (
   Parametro varchar(50) NOT NULL,
   Valor varchar(255) NULL,
   Descricao varchar(255) NULL,
   CONSTRAINT PK_SysParametro PRIMARY KEY (Parametro)
)
GO

CREATE TABLE SysStatusPed (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CONSTRAINT PK_SysStatusPed PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysSubContaContabil (
   SeqReg int IDENTITY(1,1) NOT NULL,
   CodSubCta varchar(20) NULL,
   NomSubCta varchar(255) NULL,
   CONSTRAINT PK_SysSubContaContabil PRIMARY KEY (SeqReg)
)
GO

CREATE TABLE SysTranCont (
   Campo varchar(255) NULL,
   CodTab varchar(20) NULL,
   UniKey varchar(255) NULL
)
GO

CREATE TABLE SysTranDel (
   CodPrd varchar(20) NULL,
   CodTab varchar(20) NULL,
   CodVar varchar(20) NULL,
   SeqEmp int NULL,
   SeqLoj int NULL,
   UniKey varchar(255) NULL
)
GO

CREATE TABLE TabExtend (
   SeqReg int IDENTITY(1,1) NOT NULL,
   Descricao varchar(255) NULL,
   NomCampo varchar(255) NULL,
   CONSTRAINT PK_TabExtend PRIMARY KEY (SeqReg)
)
GO

/* Indice que a atualizacao 100684 apaga e recria ao alargar StCliente.CodCliRef. */
CREATE INDEX CodCliRef ON StCliente (CodCliRef)
GO

/* Numero com zeros a esquerda: dbo.gFunPreencheZero(123, 6) = '000123'. Um numero com mais
   digitos que @Digitos volta inteiro. Fracao e descartada (RAND() * 100000000). */
CREATE FUNCTION dbo.gFunPreencheZero (@Codigo numeric(18,4), @Digitos integer)
RETURNS varchar(20)
AS
BEGIN
   DECLARE @Texto varchar(20)
   SELECT @Texto = CONVERT(varchar(20), CONVERT(bigint, FLOOR(@Codigo)))
   IF LEN(@Texto) < @Digitos
      SELECT @Texto = REPLICATE('0', @Digitos - LEN(@Texto)) + @Texto
   RETURN(@Texto)
END
GO

/* Texto sem os zeros a esquerda: dbo.gFunTiraZero('000123') = '123'; so zeros da '0'. */
CREATE FUNCTION dbo.gFunTiraZero (@Texto varchar(20))
RETURNS varchar(20)
AS
BEGIN
   DECLARE @Pos integer
   SELECT @Texto = LTRIM(RTRIM(@Texto))
   SELECT @Pos = PATINDEX('%[^0]%', @Texto)
   IF @Pos = 0
      RETURN('0')
   RETURN(SUBSTRING(@Texto, @Pos, 20))
END
GO

/* Mesmo resultado de gFunPreencheZero, devolvido em @Retorno (OUTPUT). */
CREATE PROCEDURE PreencheZero
   @Codigo   integer,
   @Digitos  integer,
   @Retorno  varchar(20) OUTPUT
AS
SELECT @Retorno = dbo.gFunPreencheZero(@Codigo, @Digitos)
GO

/* Guarda a identidade gravada por esta conexao; lida depois com
   SELECT Identidade FROM SysControle WHERE SPID = @@SPID. */
CREATE PROCEDURE GravaControle
   @Identidade integer
AS
DELETE SysControle WHERE SPID = @@SPID
INSERT INTO SysControle (SPID, Identidade) VALUES (@@SPID, @Identidade)
GO

/* Lancamento contabil de um movimento (TipMov, CodMov): um SysMovItem com o valor e duas
   SysMovCta, debito ('D') e credito ('C'). Um novo lancamento do mesmo movimento substitui o
   anterior. Os parametros de cada lado que nao vierem usam os gerais (@TipDoc, @CodDoc, @SeqHis). */
CREATE PROCEDURE GravaMovItem
   @TipMov      char(4),
   @CodMov      integer,
   @TipDoc      char(4)      = NULL,
   @CodDoc      varchar(20)  = NULL,
   @Descricao   varchar(255) = NULL,
   @DtaOpr      datetime     = NULL,
   @DtaEfet     datetime     = NULL,
   @CodMoe      char(2)      = NULL,
   @ValorMoe    money        = NULL,
   @CodEmpCR    integer      = NULL,
   @TipCtaCR    char(2)      = NULL,
   @CodGrpCR    char(2)      = NULL,
   @CodCtaCR    integer      = NULL,
   @CodGrpSubCR char(2)      = NULL,
   @CodSubCtaCR integer      = NULL,
   @SeqHisCR    integer      = NULL,
   @TipDocCR    char(4)      = NULL,
   @CodDocCR    varchar(20)  = NULL,
   @CodEmpDB    integer      = NULL,
   @TipCtaDB    char(2)      = NULL,
   @CodGrpDB    char(2)      = NULL,
   @CodCtaDB    integer      = NULL,
   @CodGrpSubDB char(2)      = NULL,
   @CodSubCtaDB integer      = NULL,
   @SeqHisDB    integer      = NULL,
   @TipDocDB    char(4)      = NULL,
   @CodDocDB    varchar(20)  = NULL,
   @SeqBudget   integer      = NULL,
   @SeqHis      integer      = NULL
AS
DELETE SysMovCta  WHERE TipMov = @TipMov AND CodMov = @CodMov
DELETE SysMovItem WHERE TipMov = @TipMov AND CodMov = @CodMov

INSERT INTO SysMovItem (TipMov, CodMov, Descricao, CodMoe, ValorMoe, FlaCtbAlt)
VALUES (@TipMov, @CodMov, @Descricao, COALESCE(@CodMoe, 'R'), @ValorMoe, 1)

INSERT INTO SysMovCta (TipMov, CodMov, SeqEmp, TipCta, CodGrpCta, CodCta, CodSubCta, FlaDC, SeqHis, SeqBudget, CodDoc, DtaOpr)
VALUES (@TipMov, @CodMov, @CodEmpDB, @TipCtaDB, @CodGrpDB, @CodCtaDB, @CodSubCtaDB, 'D',
        COALESCE(@SeqHisDB, @SeqHis), @SeqBudget, COALESCE(@CodDocDB, @CodDoc), COALESCE(@DtaOpr, @DtaEfet))

INSERT INTO SysMovCta (TipMov, CodMov, SeqEmp, TipCta, CodGrpCta, CodCta, CodSubCta, FlaDC, SeqHis, SeqBudget, CodDoc, DtaOpr)
VALUES (@TipMov, @CodMov, @CodEmpCR, @TipCtaCR, @CodGrpCR, @CodCtaCR, @CodSubCtaCR, 'C',
        COALESCE(@SeqHisCR, @SeqHis), @SeqBudget, COALESCE(@CodDocCR, @CodDoc), COALESCE(@DtaOpr, @DtaEfet))
GO

/* Rateia a parcela @NumPar da nota de compra (@TipMov, @SeqDoc) entre os pedidos de compra
   dos seus itens, na proporcao do valor dos itens de cada pedido: um FinMovItem 'ENTR' por
   pedido (SeqDoc = StMovPedCompra.SeqReg), lido por AcertaPagtoPedCpa como o valor pago pela NFe. */
CREATE PROCEDURE ProcRateiaPedCpa
   @TipMov  char(4),
   @SeqDoc  integer,
   @NumPar  integer
AS
DECLARE
   @SeqRegPag integer,
   @VlrPag    money,
   @VlrNota   money

SELECT @SeqRegPag = MAX(SeqReg) FROM FinMovPagamento WHERE TipMov = @TipMov AND SeqDoc = @SeqDoc AND NumPar = @NumPar
SELECT @VlrPag = VlrTotal FROM FinMovPagamento WHERE SeqReg = @SeqRegPag

DELETE FinMovItem WHERE SeqRegPag = @SeqRegPag

SELECT @VlrNota = SUM(B.VlrTotal)
FROM StMovNotaCpa A
   JOIN StMovItemVda B ON B.TipMov = 'COMP' AND B.SeqEmp = A.SeqEmp AND B.CodLoj = A.CodLoj AND B.CodMov = A.CodMov
WHERE A.SeqReg = @SeqDoc

IF @SeqRegPag IS NOT NULL AND @VlrNota <> 0
   INSERT INTO FinMovItem (SeqRegPag, TipMov, SeqDoc, NumPar, VlrTotal, FlaDC, Observacao)
   SELECT @SeqRegPag, 'ENTR', C.SeqReg, @NumPar, ROUND(@VlrPag * SUM(B.VlrTotal) / @VlrNota, 2), 'D',
          'Rateio NFe de compra ' + RTRIM(MAX(A.CodNot)) + ' parcela ' + CONVERT(varchar(10), @NumPar)
   FROM StMovNotaCpa A
      JOIN StMovItemVda B ON B.TipMov = 'COMP' AND B.SeqEmp = A.SeqEmp AND B.CodLoj = A.CodLoj AND B.CodMov = A.CodMov
      JOIN StMovPedCompra C ON C.SeqEmp = B.SeqEmpPed AND C.CodLoj = B.CodLojPed AND C.CodMov = B.CodPed
   WHERE A.SeqReg = @SeqDoc
   GROUP BY C.SeqReg
GO

/* Nomes para a pesquisa do cadastro de clientes: o cliente (SeqCon 0) e os seus contatos. */
CREATE VIEW tmpNome
AS
SELECT SeqReg AS CodMov, 0 AS SeqCon, NomCli AS Nome FROM StCliente
UNION ALL
SELECT SeqCli, SeqCon, Nome FROM StContato
GO

/* Gatilhos no estado da versao 100647 (criados pela etapa 100647 de mSubAtualizaDB14). */
CREATE TRIGGER FinMovItemUpd ON dbo.FinMovItem 
FOR INSERT,UPDATE
AS
DECLARE 
   @SeqReg     integer,
   @SeqEmp     integer,
   @TipMov     char(4) ,
   @CodDoc     char(10) ,  
   @SeqDoc     integer,
   @DtaOpr     datetime ,
   @Descricao  varchar(255),
   @DescTemp   char(40),
   @CodMoe     char(2),
   @ValorMoe   money,
   @FlaDC      char(1) , 
   @TipCta     char(2),
   @CodGrp     char(2) ,
   @CodCta     integer ,
   @CodGrpSub  char(2) ,
   @CodSubCta  integer ,
   @SeqBudget  integer ,
   @CodCtbCR   integer,  
   @FlaPag     integer,     
   @FlaMovCaixa integer,     
   @SeqHis     integer ,
   @CodCtbPag  integer ,
   @FlaGeraMov1   integer,
   @FlaConciliado integer,
   @SeqFor        integer   

SELECT  
   @SeqReg     = Inserted.SeqReg ,
   @CodMoe     = COALESCE(FinMovPagamento.CodMoe, 'R') ,
   @ValorMoe   = Inserted.VlrTotal,
   @FlaDC      = Inserted.FlaDC, 
   @Descricao  = Inserted.Observacao,
   @TipCta     = Inserted.TipCta,
   @CodGrp     = Inserted.CodGrpCta ,
   @CodCta     = Inserted.CodCta ,
   @CodGrpSub  = Inserted.CodGrpSubCta ,
   @CodSubCta  = Inserted.CodSubCta ,
   @SeqBudget  = Inserted.SeqBudget ,
   @SeqHis     = Inserted.SeqHis, 
   @CodDoc     = FinMovPagamento.CodDoc, 
   @DtaOpr     = FinMovPagamento.DtaEnt,
   @TipMov     = FinMovPagamento.TipMov,
   @SeqDoc     = FinMovPagamento.SeqDoc,
   @SeqEmp     = FinMovPagamento.SeqEmp,
   @CodCtbCR   = SysContasCR.SeqHis   ,
   @CodCtbPag  = SysContasPag.SeqHis ,     
   @FlaPag     = FinMovPagamento.FlaPag, 
   @FlaMovCaixa = FinMovPagamento.FlaMovCaixa,
   @SeqFor        = FinMovPagamento.CodCtaCR ,     
   @FlaConciliado = FinMovPagamento.FlaConciliado 
FROM 
   Inserted
   LEFT JOIN FinMovPagamento 
     ON FinMovPagamento.SeqReg = Inserted.SeqRegPag
   LEFT JOIN SysContas SysContasCR  
     ON SysContasCR.CodGrp = FinMovPagamento.CodGrpCtaCR AND   
        SysContasCR.CodCta = FinMovPagamento.CodCtaCR   
   LEFT JOIN SysContas SysContasPag  
     ON SysContasPag.CodGrp = FinMovPagamento.CodGrpCtaPag AND   
        SysContasPag.CodCta = FinMovPagamento.CodCtaPag           


/********************************************************************
 * Cria movimentos padroes de acordo com a observacao inserida      *
 ********************************************************************/
IF @Descricao IS NOT NULL 
   IF LTRIM(@Descricao) <> ''
      BEGIN 
      SELECT @DescTemp = substring(@Descricao,1,40)

      IF CHARINDEX('-', @DescTemp) >0 
         SELECT @DescTemp = substring( @DescTemp , 1, CHARINDEX('-', @DescTemp) - 1 )  

      SELECT @DescTemp = RTRIM(@DescTemp)
 
      IF EXISTS(SELECT SeqReg FROM FinTipPagamento WHERE Observacao = @DescTemp )
         UPDATE 
            FinTipPagamento 
         SET 
            CodGrpCtaCR = @CodGrp,
            CodCtaCR = @CodCta,
            SeqBudget = @SeqBudget, 
            SeqHis = @SeqHis,
            FlaDC = @FlaDC,
            VlrTotal = @ValorMoe
         WHERE 
            Observacao = @DescTemp
       ELSE
         INSERT 
            FinTipPagamento 
           ( Observacao,
             CodGrpCtaCR ,
             CodCtaCR ,
             SeqBudget , 
             SeqHis ,
             FlaDC ,
             VlrTotal 
           ) 
             VALUES
           ( @DescTemp,
             @CodGrp,
             @CodCta,  
             @SeqBudget, 
             @SeqHis, 
             @FlaDC,
             @ValorMoe
           ) 

      END


IF COALESCE(@FlaPag,0) = 1 AND COALESCE(@FlaConciliado,0) = 0
   SELECT @FlaMovCaixa = 1      

IF COALESCE(@FlaMovCaixa,0) = 1
   SELECT 
      @FlaGeraMov1 = 1,
      @CodCtbCR    = @CodCtbPag
ELSE 
   IF COALESCE(@FlaConciliado,0) = 1 
      SELECT 
         @FlaGeraMov1 = 1   
      

IF @FlaGeraMov1 = 1 
   BEGIN 
   IF @Descricao IS NULL
      SELECT @Descricao =  'Compras diversas. Doc Num: ' + LTRIM(RTRIM(@CodDoc)) 

   IF @FlaDC = 'D' 
      EXEC GravaMovItem 
         @TipMov     = 'CPIT',
         @CodMov     = @SeqReg ,
         @TipDoc     = @TipMov,
         @CodDoc     = @CodDoc,
         @Descricao  = @Descricao,
         @DtaOpr     = @DtaOpr,
         @CodMoe     = @CodMoe,
         @ValorMoe   = @ValorMoe,
         @CodEmpCR   = @SeqEmp ,
         @TipCtaCR   = 'OP',
         @CodGrpCR   = 'D2',
         @CodCtaCR   = @SeqDoc,
         @SeqHisCR   = @CodCtbCR,
      /*Parametros da conta Debito   */
         @CodEmpDB   = @SeqEmp ,
         @TipCtaDB   = @TipCta,
         @CodGrpDB   = @CodGrp,
         @CodCtaDB   = @CodCta,
         @CodGrpSubDB = @CodGrpSub,
         @CodSubCtaDB = @CodSubCta ,
         @SeqHisDB   = @SeqHis , 
      /* Parametros de Historico     */
         @SeqBudget  = @SeqBudget ,
         @SeqHis     = @SeqHis 
   ELSE
      EXEC GravaMovItem 
         @TipMov     = 'CPIT',
         @CodMov     = @SeqReg ,
         @TipDoc     = @TipMov,
         @CodDoc     = @CodDoc,
         @Descricao  = @Descricao,
         @DtaOpr     = @DtaOpr,
         @CodMoe     = @CodMoe,
         @ValorMoe   = @ValorMoe,
         @CodEmpCR   = @SeqEmp ,
         @TipCtaCR   = @TipCta,
         @CodGrpCR   = @CodGrp,
         @CodCtaCR   = @CodCta,
         @CodGrpSubCR = @CodGrpSub,
         @CodSubCtaCR = @CodSubCta ,
         @SeqHisCR   = @SeqHis ,
      /*Parametros da conta Debito   */
         @CodEmpDB   = @SeqEmp ,
         @TipCtaDB   = 'OP',
         @CodGrpDB   = 'D2',
         @CodCtaDB   = @SeqDoc ,
         @SeqHisDB   = @CodCtbCR,
      /* Parametros de Historico     */       
         @SeqBudget  = @SeqBudget ,
         @SeqHis     = @SeqHis
   
   UPDATE 
      SysMovCta 
   SET 
      CodFor = @SeqFor
   WHERE 
      TipMov = 'CPIT' AND 
      CodMov = @SeqReg 
   
   END   
ELSE 
   DELETE SysMovItem WHERE TipMov = 'CPIT' AND CodMov = @SeqReg
GO

CREATE TRIGGER StMovItemVdaUpd ON dbo.StMovItemVda 
FOR UPDATE , INSERT
AS
DECLARE 
   @SeqReg       integer,
   @TipMov       char(4) ,
   @SeqEmp       integer,  
   @SeqRegPed    integer,  
   @CodGrpDB     char(2),
   @TipCtaCR     char(2),
   @CodCtaCR     integer,
   @SeqHisCR     integer,
   @SeqBudget    integer,
   @SeqCodSubCta integer,
   @CodDoc       char(10), 
   @FlaCtb       integer,
   @DtaOpr       datetime ,
   @DescMat      varchar(128),
   @Descricao    varchar(255),
   @VlrTotal     money,
   @FlaCPVD      char(1),
   @FlaDesLiv    integer,
   @UN           char(3),
   @VlrUnit      money,
   @SeqForCli    integer

SELECT 
   @SeqReg           = Inserted.SeqReg,
   @TipMov           = Inserted.TipMov,
   @SeqEmp           = Inserted.SeqEmp,
   @VlrTotal         = Inserted.VlrTotal ,
   @CodCtaCR         = Inserted.SeqCodCta, 
   @SeqBudget        = Inserted.SeqBudget,
   @SeqCodSubCta     = Inserted.SeqCodSubCta,
   @DescMat          = COALESCE(Inserted.Descricao, stCadPro.Descricao), 
   @SeqHisCR         = COALESCE(Inserted.SeqHis , 
                       CASE 
                          WHEN Inserted.TipMov = 'VEND' THEN StCadPro.SeqHis
                          WHEN Inserted.TipMov = 'COMP' THEN StCadPro.SeqHisCpa
                       END ), 
   @FlaDesLiv        = Inserted.FlaDesLiv, 
   @VlrUnit          = Inserted.VlrUnit, 
   @UN               = Inserted.UN 
FROM 
   Inserted
   LEFT JOIN StCadPro   
      ON CodPrd = Inserted.CodMat


IF @TipMov = 'VEND' 
   BEGIN
   SELECT 
     @CodCtaCR  = COALESCE(@CodCtaCR , StMovNotaVda.SeqLojDest) ,
     @SeqRegPed = StMovPedVenda.SeqReg, 
     @CodDoc    = StMovNotaVda.CodNot, 
     @DtaOpr    = StMovNotaVda.DtaSai,
     @FlaCtb    = COALESCE(SysNatOperacao.FlaCtb, 0) ,
     @SeqForCli = StMovNotaVda.SeqCli 
   FROM 
     Inserted
     LEFT JOIN StMovNotaVda
        ON StMovNotaVda.SeqEmp = Inserted.SeqEmp AND
           StMovNotaVda.CodLoj = Inserted.CodLoj AND
           StMovNotaVda.CodMov = Inserted.CodMov
     LEFT JOIN StMovPedVenda
        ON StMovPedVenda.SeqEmp = Inserted.SeqEmpPed AND
           StMovPedVenda.CodLoj = Inserted.CodLojPed AND
           StMovPedVenda.CodMov = Inserted.CodPed
     LEFT JOIN SysNatOperacao
        ON  SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr
   SELECT @FlaCPVD = 'V' 
   END

IF @TipMov = 'COMP' 
   BEGIN
   SELECT 
     @CodCtaCR  = COALESCE(@CodCtaCR , StMovNotaCpa.SeqLojDest ),
     @SeqRegPed = StMovPedCompra.SeqReg,      
     @CodDoc    = StMovNotaCpa.CodNot, 
     @DtaOpr    = StMovNotaCpa.DtaEnt,
     @FlaCtb    = COALESCE(SysNatOperacao.FlaCtb, 0) , 
     @SeqForCli = StMovNotaCpa.SeqFor 
   FROM 
     Inserted
     LEFT JOIN StMovNotaCpa
        ON StMovNotaCpa.SeqEmp = Inserted.SeqEmp AND
           StMovNotaCpa.CodLoj = Inserted.CodLoj AND
           StMovNotaCpa.CodMov = Inserted.CodMov     
     LEFT JOIN StMovPedCompra
        ON StMovPedCompra.SeqEmp = Inserted.SeqEmpPed AND
           StMovPedCompra.CodLoj = Inserted.CodLojPed AND
           StMovPedCompra.CodMov = Inserted.CodPed
     LEFT JOIN SysNatOperacao
        ON  SysNatOperacao.CodCfo = StMovNotaCpa.CfoOpr
   SELECT @FlaCPVD = 'C'  
   END
/***************************************************************************
 *   Procedure de criacao de tipos de movimentos
 ***************************************************************************/
IF @FlaDesLiv = 1
   IF @DescMat IS NOT NULL
     IF LTRIM(@DescMat) <> ''
        BEGIN
        IF EXISTS(SELECT SeqReg
                  From StTipMovto
                  Where
                     Observacao = @DescMat AND
                     FlaCPVD = @FlaCPVD)
           Update
              StTipMovto
           SET
              UN        = @UN,
              VlrTotal  = @VlrUnit
           Where
              Observacao = @DescMat AND
              FlaCPVD    = @FlaCPVD         Else
           Insert StTipMovto
             ( FlaCPVD,
               Observacao,
               UN,
               VlrTotal
             ) VALUES (
               @FlaCPVD,
               @DescMat,
               @UN,
               @VlrUnit
             )
        End
/******************************************   
 * Area de gravacao do movimento contabil *
 ******************************************/   
IF @TipMov = 'VEND' AND @FlaCtb = 1 
   BEGIN 
   /* CONTA NOTA FISCAL DE VENDA */ 
   IF @SeqRegPed IS NULL OR @SeqRegPed = 0      
      SELECT @CodGrpDB  = 'D8',
             @TipCtaCR  = 'RS' 
   /* CONTA PEDIDO DE VENDA  */
   ELSE
      SELECT @CodGrpDB  = 'D7',
             @TipCtaCR  = 'OP' 

   SELECT @Descricao =  'Nota Fiscal de Venda [' + ltrim(rtrim(@CodDoc)) + '] - ' + ltrim(rtrim(@DescMat)) 

   EXEC GravaMovItem 
      @TipMov       = 'NFVD', 
      @CodMov       = @SeqReg ,
      @TipDoc       = 'NFVD',
      @CodDoc       = @CodDoc,
      @Descricao    = @Descricao,
      @DtaOpr       = @DtaOpr, 
      @CodMoe       = 'R',      
      @ValorMoe     = @VlrTotal,
   /*Parametros da conta credito (Resultado)  */
      @CodEmpCR     = @SeqEmp,
      @TipCtaCR     = @TipCtaCR, 
      @CodGrpCR     = '05',
      @CodCtaCR     = @CodCtaCR,
      @CodGrpSubCR  = '15',
      @CodSubCtaCR  = @SeqCodSubCta,
      @SeqHisCR     = @SeqHisCR,
   /*Parametros da conta Debito (Cliente) */
      @CodEmpDB     = @SeqEmp,      
      @TipCtaDB     = 'OP', 
      @CodGrpDB     = '09',
      @CodCtaDB     = @SeqForCli  ,
      @SeqBudget    = @SeqBudget,
      @SeqHis       = @SeqHisCR   

   UPDATE 
      SysMovCta 
   SET 
      CodFor = @SeqForCli
   WHERE 
      TipMov = 'NFVD' AND 
      CodMov = @SeqReg

   END
ELSE 
   DELETE SysMovItem WHERE TipMov = 'NFVD' AND CodMov = @SeqReg

IF @TipMov = 'COMP' AND @FlaCtb = 1 
   BEGIN 
   /* CONTA NOTA FISCAL DE VENDA */ 
   IF @SeqRegPed IS NULL OR @SeqRegPed = 0
      SELECT @CodGrpDB  = 'DB',
             @TipCtaCR  = 'RS' 
   /* CONTA PEDIDO DE VENDA  */
   ELSE
      SELECT @CodGrpDB  = 'D1',
             @TipCtaCR  = 'OP' 

   SELECT @Descricao =  'Nota fiscal de Compra Doc Num: ' + ltrim(rtrim(@CodDoc)) 

   EXEC GravaMovItem 
      @TipMov       = 'NFCP', 
      @CodMov       = @SeqReg ,
      @TipDoc       = 'NFCP',
      @CodDoc       = @CodDoc, 
      @Descricao    = @Descricao,
      @DtaOpr       = @DtaOpr, 
      @CodMoe       = 'R',
      @ValorMoe     = @VlrTotal,
   /*Parametros da conta debito (Resultado)  */
      @CodEmpDB     = @SeqEmp,
      @TipCtaDB     = 'RS', 
      @CodGrpDB     = @TipCtaCR,
      @CodCtaDB     = @CodCtaCR,
      @CodGrpSubDB  = '15',
      @CodSubCtaDB  = @SeqCodSubCta,      
      @SeqHisDB     = @SeqHisCR,
   /*Parametros da conta credito (Fornecedor)  */
      @CodEmpCR     = @SeqEmp,
      @TipCtaCR     = 'OP',
      @CodGrpCR     = '03',
      @CodCtaCR     = @SeqForCli,
      @SeqBudget    = @SeqBudget,
      @SeqHis       = @SeqHisCR   

   UPDATE 
      SysMovCta 
   SET 
      CodFor = @SeqForCli
   WHERE 
      TipMov = 'NFCP' AND 
      CodMov = @SeqReg
   END
ELSE 
   DELETE SysMovItem WHERE TipMov = 'NFCP' AND CodMov = @SeqReg
GO

/* StMovPedVendaUpd: a etapa 100704 apenas o altera (ALTER TRIGGER); este e o mesmo lancamento do pedido. */
CREATE TRIGGER StMovPedVendaUpd ON dbo.StMovPedVenda FOR INSERT,UPDATE
AS
DECLARE   
   @CodMov     integer,
   @SeqEmp     integer,
   @TipDoc     char(4) ,
   @CodDoc     char(10) ,
   @DtaOpr     datetime ,
   @Descricao  varchar(255),
   @CodMoe     char(2),

   @VlrTotal   money,

   @VlrDesc    money,
   @VlrFrete   money,
   @VlrOutro   money,
   @VlrSeguro  money,
   @VlrIPI     money,
   @VlrDesFin  money,
   @VlrCtaCli  money,

   @TipCtaCR   char(2),
   @CodGrpCR   char(2),
   @CodCtaCR   integer,
   @TipCtaDB   char(2),
   @CodGrpDB   char(2),
   @CodCtaDB   integer,
   @SeqCtb     integer, 
   @FlaCanc    integer 
   
SELECT  
   @CodMov     = Inserted.SeqReg,
   @SeqEmp     = Inserted.SeqEmp,
   @TipDoc     = 'PDVD' ,
   @CodDoc     = Inserted.CodPed ,
   @DtaOpr     = Inserted.DtaEnt ,
   @CodMoe     = 'R' ,
   @VlrTotal   = Inserted.VlrTotal ,
   @VlrDesc    = COALESCE(Inserted.VlrDesc, 0),
   @VlrFrete   = COALESCE(Inserted.VlrFrete, 0) ,
   @VlrOutro   = COALESCE(Inserted.VlrOutro, 0),
   @VlrSeguro  = COALESCE(Inserted.VlrSeguro, 0),
   @VlrIPI     = COALESCE(Inserted.VlrIPI, 0),
   @VlrDesFin  = COALESCE(Inserted.VlrAcrDesFin, 0 ),
   @VlrCtaCli  = COALESCE(Inserted.VlrCtaCli, 0 ),

   /*Parametros da conta Debito  */
   @TipCtaDB   = 'OP',
   @CodGrpDB   = 'D7',
   @CodCtaDB   = Inserted.SeqReg ,
   /*Parametros da conta Credito   */
   @TipCtaCR   = 'RS' ,
   @CodGrpCR   = '05' ,
   @CodCtaCR   = Inserted.SeqLojDest,
   /* Conta Contabil do cliente */
   @SeqCtb     = StCliente.SeqHis,
   @FlaCanc    = COALESCE(Inserted.FlaCancelado,0) 
FROM  
   Inserted
   LEFT JOIN StCliente 
     ON StCliente.SeqReg = Inserted.SeqCli

IF CONVERT(char(6), @DtaOpr, 112) <= (SELECT MAX(AnoMes) FROM CtbFechaBal WHERE SeqEmp = @SeqEmp )
   BEGIN
   ROLLBACK TRANSACTION
   RAISERROR('MOVIMENTO INVALIDO POIS JA FOI EFETUADO O FECHAMENTO NESTE PERIODO',16,1)
   GOTO FIM
   END

IF @FlaCanc = 1
   BEGIN
   DELETE SysMovItem WHERE TipMov = 'PDDT' AND CodMov = @CodMov 
   DELETE SysMovItem WHERE TipMov = 'PDFT' AND CodMov = @CodMov
   DELETE SysMovItem WHERE TipMov = 'PDOU' AND CodMov = @CodMov
   DELETE SysMovItem WHERE TipMov = 'PDIP' AND CodMov = @CodMov
   DELETE SysMovItem WHERE TipMov = 'PDSG' AND CodMov = @CodMov
   DELETE SysMovItem WHERE TipMov = 'PDFA' AND CodMov = @CodMov
   DELETE SysMovItem WHERE TipMov = 'PDFD' AND CodMov = @CodMov
   DELETE SysMovItem WHERE TipMov = 'PVCC' AND CodMov = @CodMov
   GOTO FIM
   END        
IF @VlrDesc > 0    
   BEGIN
   SELECT @Descricao =  'Desconto - Pedido de venda Num: ' + LTRIM(RTRIM(@CodDoc)) 
   
   EXEC GravaMovItem 
      @TipMov = 'PDDT', 
      @CodMov = @CodMov ,
      @TipDoc = @TipDoc,
      @CodDoc = @CodDoc,
      @Descricao = @Descricao,      @DtaOpr = @DtaOpr,
      @CodMoe = @CodMoe,
      @ValorMoe = @VlrDesc,
      @CodEmpCR = @SeqEmp,
      @TipCtaCR = @TipCtaDB, 
      @CodGrpCR = @CodGrpDB,
      @CodCtaCR = @CodCtaDB,
      @SeqHisCR = @SeqCtb,
   /*Parametros da conta credito   */
      @CodEmpDB = @SeqEmp,
      @TipCtaDB = @TipCtaCR,
      @CodGrpDB = @CodGrpCR,
      @CodCtaDB = @CodCtaCR
  END
ELSE
  DELETE SysMovItem WHERE TipMov = 'PDDT' AND CodMov = @CodMov


IF @VlrFrete > 0    
   BEGIN
   SELECT @Descricao =  'Frete - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
   
   EXEC GravaMovItem 
      @TipMov = 'PDFT', 
      @CodMov = @CodMov ,
      @TipDoc = @TipDoc,
      @CodDoc = @CodDoc,
      @Descricao = @Descricao,
      @DtaOpr = @DtaOpr,
      @CodMoe = @CodMoe,
      @ValorMoe = @VlrFrete,
      @CodEmpCR = @SeqEmp,
      @TipCtaCR = @TipCtaCR, 
      @CodGrpCR = @CodGrpCR,
      @CodCtaCR = @CodCtaCR,
   /*Parametros da conta debito   */
      @CodEmpDB = @SeqEmp,
      @TipCtaDB = @TipCtaDB,
      @CodGrpDB = @CodGrpDB,
      @CodCtaDB = @CodCtaDB,
      @SeqHisCR = @SeqCtb
  END
ELSE
  DELETE SysMovItem WHERE TipMov = 'PDFT' AND CodMov = @CodMov

IF @VlrOutro > 0    
   BEGIN
   SELECT @Descricao =  'Outros - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
   
   EXEC GravaMovItem 
      @TipMov = 'PDOU', 
      @CodMov = @CodMov ,
      @TipDoc = @TipDoc,
      @CodDoc = @CodDoc,
      @Descricao = @Descricao,
      @DtaOpr = @DtaOpr,
      @CodMoe = @CodMoe,
      @ValorMoe = @VlrOutro,
      @CodEmpCR = @SeqEmp,
      @TipCtaCR = @TipCtaCR, 
      @CodGrpCR = @CodGrpCR,
      @CodCtaCR = @CodCtaCR,
   /*Parametros da conta debito   */
      @CodEmpDB = @SeqEmp,
      @TipCtaDB = @TipCtaDB,
      @CodGrpDB = @CodGrpDB,
      @CodCtaDB = @CodCtaDB,
      @SeqHisCR = @SeqCtb
  END
ELSE
  DELETE SysMovItem WHERE TipMov = 'PDOU' AND CodMov = @CodMov

IF @VlrIPI > 0    
   BEGIN
   SELECT @Descricao =  'IPI - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
   
   EXEC GravaMovItem 
      @TipMov = 'PDIP', 
      @CodMov = @CodMov ,
      @TipDoc = @TipDoc,
      @CodDoc = @CodDoc,
      @Descricao = @Descricao, 
      @DtaOpr = @DtaOpr,
      @CodMoe = @CodMoe,
      @ValorMoe = @VlrIPI,
      @CodEmpCR = @SeqEmp,
      @TipCtaCR = @TipCtaCR, 
      @CodGrpCR = @CodGrpCR,
      @CodCtaCR = @CodCtaCR,
   /*Parametros da conta debito   */  
      @CodEmpDB = @SeqEmp,
      @TipCtaDB = @TipCtaDB,
      @CodGrpDB = @CodGrpDB,
      @CodCtaDB = @CodCtaDB,
      @SeqHisCR = @SeqCtb
  END
ELSE
  DELETE SysMovItem WHERE TipMov = 'PDIP' AND CodMov = @CodMov


IF @VlrSeguro > 0    
   BEGIN
   SELECT @Descricao =  'Seguro - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
   
   EXEC GravaMovItem 
      @TipMov = 'PDSG', 
      @CodMov = @CodMov ,
      @TipDoc = @TipDoc,
      @CodDoc = @CodDoc,
      @Descricao = @Descricao,      
      @DtaOpr = @DtaOpr,
      @CodMoe = @CodMoe,
      @ValorMoe = @VlrSeguro,
      @CodEmpCR = @SeqEmp,
      @TipCtaCR = @TipCtaCR, 
      @CodGrpCR = @CodGrpCR,
      @CodCtaCR = @CodCtaCR,
   /*Parametros da conta debito   */ 
      @CodEmpDB = @SeqEmp,
      @TipCtaDB = @TipCtaDB,
      @CodGrpDB = @CodGrpDB,
      @CodCtaDB = @CodCtaDB,
      @SeqHisCR = @SeqCtb
  END
ELSE
  DELETE SysMovItem WHERE TipMov = 'PDSG' AND CodMov = @CodMov


IF @VlrDesFin = 0 
  BEGIN 
  DELETE SysMovItem WHERE TipMov = 'PDFA' AND CodMov = @CodMov
  DELETE SysMovItem WHERE TipMov = 'PDFD' AND CodMov = @CodMov
  END 
ELSE 
  BEGIN
  IF @VlrDesFin > 0    
     BEGIN
     SELECT @Descricao =  'Acrescimo Financeiro - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
   
     EXEC GravaMovItem 
        @TipMov = 'PDFA', 
        @CodMov = @CodMov ,
        @TipDoc = @TipDoc,
        @CodDoc = @CodDoc,
        @Descricao = @Descricao,     
        @DtaOpr = @DtaOpr,
        @CodMoe = @CodMoe,
        @ValorMoe = @VlrDesFin,
        @CodEmpCR = @SeqEmp,
        @TipCtaCR = @TipCtaCR, 
        @CodGrpCR = @CodGrpCR,
        @CodCtaCR = @CodCtaCR,
     /*Parametros da conta debito   */        
        @CodEmpDB = @SeqEmp,
        @TipCtaDB = @TipCtaDB,
        @CodGrpDB = @CodGrpDB,
        @CodCtaDB = @CodCtaDB,
        @SeqHisCR = @SeqCtb
    END
  ELSE
    DELETE SysMovItem WHERE TipMov = 'PDFA' AND CodMov = @CodMov

  IF @VlrDesFin < 0    
     BEGIN
     SELECT @Descricao =  'Desconto Financeiro - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
     SELECT @VlrDesFin = -@VlrDesFin
     EXEC GravaMovItem 
        @TipMov = 'PDFD', 
        @CodMov = @CodMov ,
        @TipDoc = @TipDoc,
        @CodDoc = @CodDoc,
        @Descricao = @Descricao,        
        @DtaOpr = @DtaOpr,
        @CodMoe = @CodMoe,
        @ValorMoe = @VlrDesFin,
        @CodEmpCR = @SeqEmp,
        @TipCtaCR = @TipCtaDB, 
        @CodGrpCR = @CodGrpDB,
        @CodCtaCR = @CodCtaDB,
     /*Parametros da conta debito   */  
        @CodEmpDB = @SeqEmp,
        @TipCtaDB = @TipCtaCR,
        @CodGrpDB = @CodGrpCR,
        @CodCtaDB = @CodCtaCR,
        @SeqHisCR = @SeqCtb
    END
  ELSE
    DELETE SysMovItem WHERE TipMov = 'PDFD' AND CodMov = @CodMov


  END    
IF @VlrCtaCli = 0 
  BEGIN 
  DELETE SysMovItem WHERE TipMov = 'PVCC' AND CodMov = @CodMov
  END 
ELSE 
  BEGIN
  IF @VlrCtaCli > 0 
     BEGIN
     SELECT @Descricao =  'Conta Cliente - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
   
     EXEC GravaMovItem 
        @TipMov = 'PVCC', 
        @CodMov = @CodMov ,
        @TipDoc = @TipDoc,
        @CodDoc = @CodDoc,
        @Descricao = @Descricao,     
        @DtaOpr = @DtaOpr,
        @CodMoe = @CodMoe,
        @ValorMoe = @VlrCtaCli,
        @CodEmpCR = @SeqEmp,
        @TipCtaCR = @TipCtaCR, 
        @CodGrpCR = @CodGrpCR,
        @CodCtaCR = @CodCtaCR,
     /*Parametros da conta debito   */        
        @CodEmpDB = @SeqEmp,
        @TipCtaDB = @TipCtaDB,
        @CodGrpDB = @CodGrpDB,
        @CodCtaDB = @CodCtaDB,
        @SeqHisCR = @SeqCtb
    END

  IF @VlrCtaCli < 0    
     BEGIN
     SELECT @Descricao =  'Conta Cliente - Pedido de venda num: ' + LTRIM(RTRIM(@CodDoc)) 
     SELECT @VlrCtaCli = -@VlrCtaCli
     EXEC GravaMovItem 
        @TipMov = 'PVCC', 
        @CodMov = @CodMov ,
        @TipDoc = @TipDoc,
        @CodDoc = @CodDoc,
        @Descricao = @Descricao,        
        @DtaOpr = @DtaOpr,
        @CodMoe = @CodMoe,
        @ValorMoe = @VlrCtaCli,
        @CodEmpCR = @SeqEmp,
        @TipCtaCR = @TipCtaDB, 
        @CodGrpCR = @CodGrpDB,
        @CodCtaCR = @CodCtaDB,
     /*Parametros da conta debito   */  
        @CodEmpDB = @SeqEmp,
        @TipCtaDB = @TipCtaCR,
        @CodGrpDB = @CodGrpCR,
        @CodCtaDB = @CodCtaCR,
        @SeqHisCR = @SeqCtb
    END
  END        

EXEC GravaControle @Identidade = @CodMov


FIM:
GO

/* Linhas que o programa espera encontrar: versao do banco (mSubAtualizaDB14 termina o programa
   abaixo de 100647), grupo e empresa, estados com o codigo IBGE da UF e as atividades
   (SegAtividade.CodAtv) que os menus e as telas consultam em gFunPegaHabilitacao. */
INSERT INTO SysParametro (Parametro, Valor, Descricao) VALUES ('gVersaoDB', '100647', 'Versao do banco de dados')
INSERT INTO SysGrupoEconomico (CodGrp, NomGrp) VALUES ('0001', 'Grupo Economico')
INSERT INTO SysEmpresa (CodEmp, SeqGrp, NomEmp) VALUES ('0001', 1, 'Empresa')

INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('RO', '11', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('AC', '12', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('AM', '13', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('RR', '14', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('PA', '15', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('AP', '16', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('TO', '17', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('MA', '21', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('PI', '22', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('CE', '23', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('RN', '24', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('PB', '25', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('PE', '26', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('AL', '27', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('SE', '28', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('BA', '29', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('MG', '31', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('ES', '32', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('RJ', '33', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('SP', '35', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('PR', '41', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('SC', '42', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('RS', '43', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('MS', '50', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('MT', '51', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('GO', '52', 0)
INSERT INTO SysEstado (UF, CodIBGE, FlaNFAna) VALUES ('DF', '53', 0)

INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (1, 'Nota Fiscal de Venda', 'VDA', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (2, 'Usuarios', 'HAB', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3, 'Administrador', 'ADM', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3690, 'Clientes', 'CLI', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3691, '     Incluir', 'CLIINC', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3692, '     Alterar', 'CLIALT', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3693, '     Excluir', 'CLIEXC', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3694, '     Vendedor 2', 'CLIVD2', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3695, '     Vendedor 1', 'CLIVD1', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3698, '     Vendedor', 'CLIVD0', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3699, '     Eventos', 'CLIEVE', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3700, '     Limite de credito', 'CLILIM', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3701, '     Tabela de preco', 'CLIPRE', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3702, '     Imprimir', 'CLIPRT', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (3703, '     Log de alteracoes', 'LOGCLI', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4000, 'Produtos', 'MAT', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4001, '     Incluir', 'MATINC', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4002, '     Alterar', 'MATALT', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4003, '     Excluir', 'MATEXC', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4160, 'Pedido de Venda', 'PEDVDA', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4161, '     Todos os pedidos', 'PEDVDAALL', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (4162, '     Pedidos do departamento', 'PEDVDADEP', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5000, 'Tabelas', 'TAB', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5001, '     Atividades', 'TABATV', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5002, '     Budget', 'TABBDG', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5003, '     Dados extendidos', 'TABEXT', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5004, '     Historicos', 'TABHIS', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5005, '     Log', 'TABLOG', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5006, '     Origens', 'TABORI', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5007, '     Sub-contas', 'TABSUB', NULL)
INSERT INTO SegAtividade (SeqReg, NomAtv, CodAtv, TabRel) VALUES (5008, '     Transportadoras', 'TABTRA', NULL)
GO
