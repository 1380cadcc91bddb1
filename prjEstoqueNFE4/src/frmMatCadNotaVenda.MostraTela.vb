Option Strict Off
Option Explicit On
Imports System.Math
Imports prjEstoqueNFE4.clsBoleto
Imports prjEstoqueNFE4.modDBNew
Imports prjEstoqueNFE4.clsNFe_TAG
Imports prjEstoqueNFE4.modVenda
Imports prjEstoqueNFE4.clsSAT
Imports prjEstoqueNFE4.clsWS
Imports prjEstoqueNFE4.clsEventosBD


Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

#Region "Main"

    'Mostrar a tela
    Public Sub mSubMostraTela(ByVal vSeqReg As Integer, Optional ByVal vFlaCopia As Boolean = False)

        ' Shared reader for every single-result query on Cn. Each use is closed before the next
        ' query opens on the same connection, because a SqlConnection by default allows only one
        ' open data reader at a time.
        Dim vPrn As SqlClient.SqlDataReader = Nothing
        ' One SQL text buffer, rebuilt from an empty string before each query so no fragment of
        ' the previous statement survives.
        Dim vSql As String
        ' Row index into the item DataTable. It counts from zero in step with the grid rows added
        ' in the same loop.
        Dim x As Integer
        ' Reference date from which each installment's day offset is measured in the invoice grid.
        ' It is assigned only when a stored note is shown, not for a copy, and it follows
        ' gParFatDtaEmi: either the exit date with the entry date as fallback, or the entry date
        ' cut to midnight.
        Dim vDtaEnt As Date

        'nome tabela ==>   stMovNotaVda
        'nome tabela ==>   StMovItemVda
        'nome tabela ==>   SysHistorico

        ReDim msCodCFOP(0)
        ' The export detail array starts with a single spare slot. Each export row read later
        ' grows it by one and fills the slot just before the new last one, so the highest index is
        ' always an empty spare.
        ReDim mNotaItem_Exp(0)

        ' Running sum of the installment values read into sprFatura. It ends up in txtTotalFat
        ' both as formatted text and, through Str, in its Tag.
        Dim vTotalFat As Decimal
        ' Number of leading installments that must stay in the grid because at least one of them
        ' is deposited, paid or already accounted. It becomes the lower bound of txtQtdParc, so
        ' the user cannot reduce the count below the last locked row.
        Dim vqtdParcela As Integer = 0
        ' Receivable code of the linked sales order, built as "PV" plus the order SeqReg padded to
        ' seven digits, for example 123 gives "PV0000123". Suffix 1 selects collection rows and
        ' suffix 2 selects cheque rows.
        Dim vCodRec As String
        ' Signed financial discount or surcharge amount, derived from the invoice value and the
        ' stored percentage near the end of the method.
        Dim vVlrDesFin As Decimal
        ' SeqReg of the linked sales order taken from the joined StMovPedVenda row. It stays 0
        ' when the note has no order or is being copied, and that turns off the order-based
        ' installment lookup.
        Dim vCodMovOrc As Integer
        ' Sum of item quantities over all grid rows, products and services alike. It feeds
        ' txtQtdTotal and, when gParFreteQtd is set, the freight volume count.
        Dim vQtdTotal As Decimal
        ' Header discount read from the note. It is written into txtVlrDesc only at the end of the
        ' non-copy installment branch.
        Dim vVlrDes As Decimal
        Dim vHorSaiAux As DateTime
        ' Reused as a count of decimal places for the quantity and unit price format masks, not as
        ' a quantity.
        Dim vQtde As Integer
        ' CFOP chosen for the current item row by the item, CST, header fallback chain.
        Dim vCfoOpr As String
        ' CST group of the current item, used only as the key for CFO_mFunSeek.
        Dim vGrupoTrib As String
        ' Index of the item's CFOP entry in msCodCFOP, or negative when no entry matches. A
        ' negative index keeps the item out of the invoice-eligible total.
        Dim vCFO_Seq As Integer
        ' Note type read from the header. It is applied to cboTipNot only after the item grid is
        ' filled.
        Dim vTipoNot As Integer
        ' Operation-nature observation texts for header and body. Each comes with an "Ori" version
        ' that, when present, is kept as the base in mObsNatOper and mObsNatCorp instead of the
        ' edited text.
        Dim vObsNatOpe As String = ""
        Dim vObsNatOpeOri As String = ""
        Dim vObsNatCorp As String = ""
        Dim vObsNatCorpOri As String = ""

        ' Delivery address fields are read from the header but buffered here. They are written to
        ' the screen only after mSubMostraTelaCliente has run, so when a delivery name exists
        ' these stored values are what the delivery fields finally show.
        Dim vEndNum_ent As String
        Dim vEndLog_ent As String
        Dim vEndNom_ent As String
        Dim vEndBai_ent As String
        Dim vEndCid_ent As String
        Dim vEndUF_ent As String
        Dim vEndCEP_ent As String
        Dim vNumTel_ent As String
        Dim vCodReg_ent As String
        Dim vNumFax_ent As String
        Dim vRazSoc_ent As String
        Dim vCodCgcCpf_ent As String

        ' Current grid row index, reused first for sprItens and then for sprFatura rows.
        Dim ca As Integer = 0
        ' Index of the export slot being filled, always the one just below the array's upper
        ' bound.
        Dim vLinha As Integer
        ' Text from which the stored exit time is rebuilt into a DateTime.
        Dim vAlarm As String
        ' Main connection for the whole load. Every query except the per-item export lookup runs
        ' on it, and it is closed on each exit path after it has opened.
        Dim Cn As New SqlClient.SqlConnection

        ' Opening the connection comes first. If it fails, only the message box is shown and
        ' nothing is read, although the two arrays above have already been reset.
        Try
            Cn = New SqlClient.SqlConnection(gConnectSys)
            Cn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        ' The accounting-lock checks run only for a stored note. A copy starts as a new document,
        ' so the closed-period and accounted-entry state of the source does not carry over.
        If Not vFlaCopia Then
            vSql = ""
            vSql = vSql & "SELECT " & vbCrLf
            vSql = vSql & "   count(*) AS Qtde " & vbCrLf
            vSql = vSql & "FROM " & vbCrLf
            vSql = vSql & "   stMovNotaVda " & vbCrLf
            vSql = vSql & "WHERE " & vbCrLf
            vSql = vSql & "   stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " AND " & vbCrLf
            ' CONVERT with style 112 yields yyyyMMdd, and char(6) keeps the year and month, so the
            ' note counts as closed when its entry month is at or before the latest closed AnoMes
            ' of its company. A note dated in a month after the last closed one returns count 0.
            vSql = vSql & "   CONVERT(char(6), stMovNotaVda.DtaEnt, 112) <= (SELECT MAX(AnoMes) FROM CtbFechaBal WHERE SeqEmp = stMovNotaVda.SeqEmp ) " & vbCrLf
            ' COUNT always returns one row, so the flag is set whenever the query runs. If the
            ' query itself fails, mnFlaCtbFec keeps its previous value.
            If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                If vPrn.Read() Then
                    If gFunMostra(vPrn, "Qtde", 0) > 0 Then
                        mnFlaCtbFec = True
                    Else
                        mnFlaCtbFec = False
                    End If
                End If
                vPrn.Close()
            End If
            vSql = ""
            vSql = vSql & "SELECT " & vbCrLf
            ' AVG over a 0/1 flag tells whether all, none or some of the accounting entries for
            ' this note are still editable. For example, three entries flagged 1, 1 and 0 average
            ' about 0.667 and fall into the mixed case.
            vSql = vSql & "   avg(CONVERT(float , FlaCtbAlt)) AS FlaCtbAlt " & vbCrLf
            vSql = vSql & "FROM " & vbCrLf
            vSql = vSql & "   SysMovItem " & vbCrLf
            vSql = vSql & "WHERE " & vbCrLf
            ' The six movement types share CodMov = SeqReg. Str on a positive integer adds a
            ' leading space, which SQL ignores.
            vSql = vSql & "   (TipMov = 'NFFT' AND CodMov = " & Str(vSeqReg) & " ) OR " & vbCrLf
            vSql = vSql & "   (TipMov = 'NFPS' AND CodMov = " & Str(vSeqReg) & " ) OR " & vbCrLf
            vSql = vSql & "   (TipMov = 'NFSF' AND CodMov = " & Str(vSeqReg) & " ) OR " & vbCrLf
            vSql = vSql & "   (TipMov = 'NFSS' AND CodMov = " & Str(vSeqReg) & " ) OR " & vbCrLf
            vSql = vSql & "   (TipMov = 'NFDT' AND CodMov = " & Str(vSeqReg) & " ) OR " & vbCrLf
            vSql = vSql & "   (TipMov = 'NFIC' AND CodMov = " & Str(vSeqReg) & " ) " & vbCrLf
            If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                If vPrn.Read() Then
                    ' AVG over no rows returns NULL, which the default of 1 turns into "all
                    ' editable", so a note without accounting entries is treated as open.
                    If gFunMostra(vPrn, "FlaCtbAlt", 1) = 1 Then
                        vPrn.Close()
                        mFlaFec = False
                    ElseIf gFunMostra(vPrn, "FlaCtbAlt", 1) = 0 Then
                        vPrn.Close()
                        mFlaFec = True
                    Else
                        ' Mixed state: the reader is closed before the UPDATE because the same
                        ' connection cannot run a command while a reader is open. The note is
                        ' treated as open and every remaining accounted entry is reset to
                        ' editable, so later checks see a uniform state.
                        vPrn.Close()
                        mFlaFec = False
                        vSql = ""
                        vSql = vSql & "UPDATE " & vbCrLf
                        vSql = vSql & "   SysMovItem " & vbCrLf
                        vSql = vSql & "SET " & vbCrLf
                        vSql = vSql & "   FlaCtbAlt = 1 " & vbCrLf
                        vSql = vSql & "WHERE " & vbCrLf
                        vSql = vSql & "   (TipMov = 'NFFT' AND CodMov = " & Str(vSeqReg) & " AND FlaCtbAlt = 0 ) OR " & vbCrLf
                        vSql = vSql & "   (TipMov = 'NFPS' AND CodMov = " & Str(vSeqReg) & " AND FlaCtbAlt = 0 ) OR " & vbCrLf
                        vSql = vSql & "   (TipMov = 'NFSF' AND CodMov = " & Str(vSeqReg) & " AND FlaCtbAlt = 0 ) OR " & vbCrLf
                        vSql = vSql & "   (TipMov = 'NFSS' AND CodMov = " & Str(vSeqReg) & " AND FlaCtbAlt = 0 ) OR " & vbCrLf
                        vSql = vSql & "   (TipMov = 'NFDT' AND CodMov = " & Str(vSeqReg) & " AND FlaCtbAlt = 0 ) OR " & vbCrLf
                        vSql = vSql & "   (TipMov = 'NFIC' AND CodMov = " & Str(vSeqReg) & " AND FlaCtbAlt = 0 ) " & vbCrLf
                        ' If the reset fails, the load stops with the connection closed and the
                        ' screen left only partly updated.
                        If Not gFunExeSQL(Cn, vSql, False, "") Then 'Executar o comando SQL
                            Cn.Close()
                            Exit Sub
                        End If
                    End If
                Else
                    ' No row at all from the AVG query still counts as open.
                    vPrn.Close()
                    mFlaFec = False
                End If
            End If
        End If
        ' Header query: one row for the note, enriched with the seller, the issuing company, the
        ' nature-of-operation flags for its CFOP and the linked sales order. Every join is LEFT,
        ' so a missing related record only yields NULL columns, which the gFunMostra defaults
        ' absorb.
        vSql = ""
        vSql = vSql & "SELECT " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqEmp, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodLoj, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodMov, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodNot, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodSerie, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqAlt, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqCli, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.DtaAdi, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodPed, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodMovOrc, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqEmpOrc, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodLojOrc, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodSolSaida, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.DtaEnt, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.DtaSai, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.HorSai, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CfoOpr, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.NatOperacao, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.TipNot, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.indPres, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CNPJ_interm, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.NomFan_Interm, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodPedCli, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqVend, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqLojDest, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrBruVenda, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrSeguro, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrDesc  , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrFrete , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrOutros, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrICMS, " & vbCrLf
        ' When no ICMS base was stored, the gross sale value is shown as the base instead.
        vSql = vSql & "   COALESCE(stMovNotaVda.VlrBaseICM , stMovNotaVda.VlrBruVenda) AS VlrBaseICM , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrIPI, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrBaseISS, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrISS, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrBaseICMSSub, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrICMSSub, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrBaseSubCpa, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrIcmsSubCpa, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vFCPUFDest, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vICMSUFDest, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vICMSUFRemet, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrII, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vFCP, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vFCPST, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vFCPSTRet, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.vIPIDevol, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.TotTrib, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.TotTrib_EST, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.AliISS, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.AliICMSSub, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.PerDesc, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrTotal, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaVlrTotAlt, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrServico, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrPerFin, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodFre, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.modFrete, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreCta, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreNom, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreTel, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreRazSoc, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreCodANTT, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FrePlaca, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreUfPlaca, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreCGCCPF, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreEndNom, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreEndMun, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreEndUf, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreIE, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreQtd, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreEsp, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreMarca, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FreNum, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.PesBru, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.PesLiq, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpNumDI, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpDtaDI, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpLocDes, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpUFDes, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpUFTerceiro, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImptpViaTransp, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpvAFRMM, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImptpIntermedio, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpCNPJAdqui, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpDtaDes, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpCodExp, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ImpCodFab, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndNumPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndLogPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndNomPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndBaiPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndCidPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndUFPEnt      , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.EndCEPPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.NumTelPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodInscEstPEnt , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.NumFaxPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.RazSocPEnt     , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodCgcCpfPEnt  , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodPais  , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.NomPais  , " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ChaveAcesso, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.StatusNFE, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.nRec, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.dtaRec, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.MotivoNFe, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaImpFam, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.refECF_mod, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.refECF_nECF, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.refECF_nCOO, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.refNFe, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaBASDif, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaICMDif, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaISSDif, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaIPIDif, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaIncIPI, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ObsNota, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ObsCorpNota, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ObsNatOpe, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ObsNatOpeOri, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ObsNatCorp, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.ObsNatCorpOri, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.DtaEdt, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaCanc, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaCanCFe, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaDevCFe, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaRemCFe, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaModoVenda, " & vbCrLf
        vSql = vSql & "   SysNatOperacao.FlaSimRem, " & vbCrLf
        vSql = vSql & "   SysNatOperacao.FlaDev, " & vbCrLf
        vSql = vSql & "   SysNatOperacao.FlaCtb, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CodPed, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.VlrFatura, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.FlaNFComp, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.SeqRegNFRef, " & vbCrLf
        ' SeqReg of the order matched through the three Orc key columns. It is what the order
        ' receivable code is built from, not CodMovOrc itself.
        vSql = vSql & "   StMovPedVenda.SeqReg AS SeqRegPed, " & vbCrLf
        vSql = vSql & "   StMovPedVenda.Flag_ML, " & vbCrLf
        vSql = vSql & "   SysFuncionario.CodFunc, " & vbCrLf
        vSql = vSql & "   SysFuncionario.NomFunc, " & vbCrLf
        vSql = vSql & "   SysEmpresa.SeqCtaPri AS SeqCtaPri_EMP, " & vbCrLf
        vSql = vSql & "   SysEmpresa.NomEmp AS NomEmp_EMP, " & vbCrLf
        vSql = vSql & "   SysEmpresa.RazSoc AS RazSoc_EMP, " & vbCrLf
        vSql = vSql & "   SysEmpresa.EndUFE AS EndUFE_EMP, " & vbCrLf
        ' CodCRT, the NF-e tax regime code of the company, is used only when the form switches
        ' companies.
        vSql = vSql & "   SysEmpresa.CodCRT AS CodCRT_EMP " & vbCrLf
        vSql = vSql & "FROM " & vbCrLf
        vSql = vSql & "   stMovNotaVda " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysFuncionario  " & vbCrLf
        vSql = vSql & "      ON SysFuncionario.SeqReg = stMovNotaVda.SeqVend " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysEmpresa  " & vbCrLf
        vSql = vSql & "      ON SysEmpresa.SeqReg = stMovNotaVda.SeqEmp " & vbCrLf
        vSql = vSql & "   LEFT JOIN StCliente  " & vbCrLf
        vSql = vSql & "      ON StCliente.SeqReg = stMovNotaVda.SeqCli " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysNatOperacao " & vbCrLf
        ' The CFOP in CfoOpr links the note to SysNatOperacao, whose FlaSimRem, FlaDev and FlaCtb
        ' flags drive remittance handling and accounting.
        vSql = vSql & "      ON SysNatOperacao.CodCFO = stMovNotaVda.CfoOpr " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysNatEst " & vbCrLf
        vSql = vSql & "      ON SysNatEst.CodCfo = SysNatoperacao.CodCfo AND " & vbCrLf
        vSql = vSql & "         SysNatEst.UF     = stCliente.EndUF " & vbCrLf
        vSql = vSql & "   LEFT JOIN StMovPedVenda " & vbCrLf
        ' The order is identified by company, store and movement of the budget, so an order from
        ' another store still resolves.
        vSql = vSql & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND " & vbCrLf
        vSql = vSql & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND " & vbCrLf
        vSql = vSql & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc " & vbCrLf
        vSql = vSql & "WHERE " & vbCrLf
        ' The note is located only by SeqReg. Company and store come out of the row and are used
        ' to key the item queries.
        vSql = vSql & "   stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " "
        ' If the note row is missing, no header field or module flag below is touched, and the
        ' later steps run with the values already in the form.
        If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
            If vPrn.Read() Then
                ' From here on mnSeqReg identifies the note for the NF-e data, receivable code and
                ' referenced-document lookups.
                mnSeqReg = vSeqReg

                ' In multi-company NF-e mode, a note from another company moves the whole form
                ' context to that company: company, store, UF, issuer name and tax regime flag.
                ' This must happen before the item queries, which filter on mnSeqEmp and mnCodLoj.
                If gParMulEmpresaNFe = 1 And mnSeqEmp <> gFunMostra(vPrn, "SeqEmp", 0) Then

                    mnSeqEmp = gFunMostra(vPrn, "SeqEmp", 0)
                    ' The store code is taken from the company's SeqCtaPri column and becomes the
                    ' CodLoj filter for items.
                    mnCodLoj = gFunMostra(vPrn, "SeqCtaPri_EMP", 0)

                    'Recarregar o UF
                    msUF = gFunMostra(vPrn, "EndUFE_EMP", "")

                    msRazSocEmissor = gFunMostra(vPrn, "RazSoc_EMP", "")
                    lblgen_15.Text = gFunMostra(vPrn, "RazSoc_EMP", "")

                    ' CRT code 1 in the NF-e standard marks the Simples Nacional regime, and
                    ' mnFlaSN records it.
                    If gFunMostra(vPrn, "CodCRT_EMP", 0) = 1 Then
                        mnFlaSN = True
                    Else
                        mnFlaSN = False
                    End If
                End If
                ' Only a stored note keeps its order link, family printing choice and cancellation
                ' state. A copy gets all of them cleared in the Else branch.
                If Not vFlaCopia Then
                    txtCodPed.Text = gFunMostra(vPrn, "CodPed", "")
                    If gParCalFamilia = 0 Then
                        chkFlaImpFam.Checked = False
                    Else
                        ' The family-printing box reflects the stored flag only when family
                        ' calculation is enabled by gParCalFamilia. Otherwise it is always
                        ' unchecked.
                        chkFlaImpFam.Checked = IIf(gFunMostra(vPrn, "FlaImpFam", 0) = 1, True, False)
                    End If
                    ' A note generated from an order keeps the order keys for the receivable
                    ' lookup and disables editing of the order code. Accounting by CFOP is
                    ' switched off through mnCFOFlaCtb for such notes.
                    If gFunMostra(vPrn, "CodMovOrc", 0) <> 0 Then
                        txtCodPed.Enabled = False
                        mFlaPed = True
                        mnCFOFlaCtb = False
                        vCodMovOrc = gFunMostra(vPrn, "SeqRegPed", 0)
                        mnSeqEmpOrc = gFunMostra(vPrn, "SeqEmpOrc", 0)
                        mnCodLojOrc = gFunMostra(vPrn, "CodLojOrc", 0)
                        mnCodMovOrc = gFunMostra(vPrn, "CodMovOrc", 0)
                    Else
                        txtCodPed.Enabled = True
                        mFlaPed = False
                        ' The stored flag is 0 or 1. Negating it gives 0 or -1, and -1 is VB's
                        ' True, so this converts the flag to a Boolean.
                        mnCFOFlaCtb = -gFunMostra(vPrn, "FlaCtb", 0)
                        vCodMovOrc = 0
                        mnSeqEmpOrc = Nothing
                        mnCodLojOrc = Nothing
                        mnCodMovOrc = Nothing
                    End If
                    ' Same 0/1 to Boolean negation for the cancellation flag. mFlaCanc then
                    ' governs whether the remittance flag is refreshed, whether the invoice value
                    ' is recomputed, and whether the cancelled banner is shown.
                    mFlaCanc = -gFunMostra(vPrn, "FlaCanc", 0)
                Else
                    ' A copy loses its order link and is never marked cancelled, so it can be
                    ' edited and issued as a new note.
                    txtCodPed.Text = ""
                    chkFlaImpFam.Checked = False
                    txtCodPed.ReadOnly = False
                    mFlaPed = False
                    mnCFOFlaCtb = -gFunMostra(vPrn, "FlaCtb", 0)
                    vCodMovOrc = 0
                    mnSeqEmpOrc = Nothing
                    mnCodLojOrc = Nothing
                    mnCodMovOrc = Nothing
                    mFlaCanc = False
                End If
                ' CodMov, together with mnSeqEmp and mnCodLoj, is the key every item query below
                ' filters on.
                mnCodDoc = gFunMostra(vPrn, "CodMov", "")
                mnCodVend = gFunMostra(vPrn, "SeqVend", 0)
                mnCodCli = gFunMostra(vPrn, "SeqCli", 0)
                txtCodVend.Text = gFunMostra(vPrn, "CodFunc", "")
                txtNomVend.Text = gFunMostra(vPrn, "NomFunc", "")
                ' Flag_ML comes from the joined order and is False when there is no order.
                mnFlaML = IIf(gFunMostra(vPrn, "Flag_ML", 0) = 1, True, False)
                ' The Tag is "NaoCalcula" only for the duration of this assignment and is reset
                ' right after, marking the index change as coming from the load rather than from
                ' the user.
                cboModoVenda.Tag = "NaoCalcula"
                cboModoVenda.SelectedIndex = gFunMostra(vPrn, "FlaModoVenda", 0)
                cboModoVenda.Tag = ""
                ' A copy keeps whatever number, series and old number the form already holds
                ' instead of the source note's values.
                If Not vFlaCopia Then
                    ' msCodNotOld keeps the number as loaded, so a later change of txtCodNot can
                    ' be compared against it.
                    msCodNotOld = gFunMostra(vPrn, "CodNot", "")
                    txtCodNot.Text = gFunMostra(vPrn, "CodNot", "")
                    txtCodSerie.Text = gFunMostra(vPrn, "CodSerie", "")
                End If
                ' "NaoPreenche" stays on txtNatOperacao for the rest of the load and is cleared
                ' only at the end, after the observation texts are set.
                txtNatOperacao.Tag = "NaoPreenche"
                txtNatOperacao.Text = gFunMostra(vPrn, "NatOperacao", "")

                ' vCodCfoOld is emptied first, so a missing header row leaves no CFOP from an
                ' earlier note. mnFlaNaoCalcula stays True until the CFOP and nature fields have
                ' been filled.
                vCodCfoOld = ""
                mnFlaNaoCalcula = True

                'Preencher demais dados
                txtImpNumDI.Text = gFunMostra(vPrn, "ImpNumDI", "")
                ' Null import dates show as the current moment, because Now is the default.
                txtImpDtaDI.Value = gFunMostra(vPrn, "ImpDtaDI", Now)
                txtImpLocDes_0.Text = gFunMostra(vPrn, "ImpLocDes", "")
                ' The same clearance location and UF columns are mirrored into a second set of
                ' fields further down.
                txtFreEndUf_1.Text = gFunMostra(vPrn, "ImpUFDes", "")            'UF desembaraço
                txtFreEndUf_3.Text = gFunMostra(vPrn, "ImpUFTerceiro", "")
                txtImpDtaDes.Value = gFunMostra(vPrn, "ImpDtaDes", Now)
                txtImpCodExp_0.Text = gFunMostra(vPrn, "ImpCodExp", "")
                txtImpCodExp_1.Text = gFunMostra(vPrn, "ImpCodFab", "")
                ' The combos are selected by value. A null column becomes "0", and Val turns it
                ' into 0.
                Call gSubPreencheCombo(cboImporta_0, Val(gFunMostra(vPrn, "ImptpViaTransp", "0")))
                Call gSubPreencheCombo(cboImporta_1, Val(gFunMostra(vPrn, "ImptpIntermedio", "0")))
                txtFreEndUf_4.Text = gFunMostra(vPrn, "ImpCNPJAdqui", "")
                txtImpLocDes_1.Text = gFunMostra(vPrn, "ImpLocDes", "")
                txtFreEndUf_2.Text = gFunMostra(vPrn, "ImpUFDes", "") 'UF do adquirente ou Encomendante

                ' The reference fields are cleared first, so only returns and ECF remittances show
                ' the ECF and NF-e references stored on the header.
                txtNFRef_3.Text = "" 'ECF
                txtNFRef_4.Text = "" 'nECF
                txtNFRef_5.Text = "" 'nCOO
                txtNFRef_7.Text = "" 'refNF
                ' FlaNFComp selects the adjustment kind: 1 complement, 2 adjust, 3 return, 4 ICMS
                ' adjust. Exactly one of the four module flags is set for those values, and the
                ' flags later decide which columns and joins the item queries use.
                If gFunMostra(vPrn, "FlaNFComp", 0) = 1 Then   'Tipo de Ajuste - Complementar 
                    mnNotFlaCpl = True
                    mnNotFlaAju = False
                    mnNotFlaDev = False
                    mnNotFlaAjuICMS = False
                ElseIf gFunMostra(vPrn, "FlaNFComp", 0) = 2 Then   'Tipo de Ajuste - Ajuste 
                    mnNotFlaCpl = False
                    mnNotFlaAju = True
                    mnNotFlaDev = False
                    mnNotFlaAjuICMS = False
                ElseIf gFunMostra(vPrn, "FlaNFComp", 0) = 3 Then   'Tipo de Ajuste - Devolução  
                    mnNotFlaCpl = False
                    mnNotFlaAju = False
                    mnNotFlaDev = True
                    mnNotFlaAjuICMS = False
                    ' Only a return takes its referenced ECF model, ECF number, COO and NF-e key
                    ' from the header.
                    txtNFRef_3.Text = gFunMostra(vPrn, "refECF_mod", "") 'ECF
                    txtNFRef_4.Text = gFunMostra(vPrn, "refECF_nECF", "") 'nECF
                    txtNFRef_5.Text = gFunMostra(vPrn, "refECF_nCOO", "") 'nCOO
                    txtNFRef_7.Text = gFunMostra(vPrn, "refNFe", "") 'refNF
                ElseIf gFunMostra(vPrn, "FlaNFComp", 0) = 4 Then   'Tipo de Ajuste - Ajuste de ICMS
                    mnNotFlaCpl = False
                    mnNotFlaAju = False
                    mnNotFlaDev = False
                    mnNotFlaAjuICMS = True
                ElseIf gFunMostra(vPrn, "FlaRemCFe", 0) = 1 Then   'Tipo NF-e NT 2020.006 v1.20
                    txtNFRef_3.Text = gFunMostra(vPrn, "refECF_mod", "") 'ECF
                    txtNFRef_4.Text = gFunMostra(vPrn, "refECF_nECF", "") 'nECF
                    txtNFRef_5.Text = gFunMostra(vPrn, "refECF_nCOO", "") 'nCOO
                    txtNFRef_7.Text = gFunMostra(vPrn, "refNFe", "") 'refNF
                Else
                    mnNotFlaCpl = False
                    mnNotFlaAju = False
                    mnNotFlaDev = False
                    mnNotFlaAjuICMS = False
                End If

                ' The header CFOP is kept for the complement and adjust path after the header
                ' reader is closed.
                vCodCfoOld = gFunMostra(vPrn, "CfoOpr", "")
                ' mnSeqRegNFRef keeps the SeqReg of the related note, with 0 when there is none.
                mnSeqRegNFRef = gFunMostra(vPrn, "SeqRegNFRef", 0)

                'mostrar as datas de emissao e saida
                If Not vFlaCopia Then
                    ' With gParFatDtaEmi 0, installment offsets count from the exit date when it
                    ' is set, otherwise from the entry date. With any other value they count from
                    ' the entry date with the time removed, so day differences are whole days.
                    If gParFatDtaEmi = 0 Then
                        ' A database NULL read through the reader gives vbNull from VarType, which
                        ' is how a missing exit date is detected.
                        If VarType(vPrn("DtaSai")) = vbNull Then
                            vDtaEnt = gFunMostra(vPrn, "DtaEnt", Now)
                        Else
                            vDtaEnt = gFunMostra(vPrn, "DtaSai", Now)
                        End If
                    Else
                        vDtaEnt = gFunMostra(vPrn, "DtaEnt", Now)
                        vDtaEnt = DateSerial(vDtaEnt.Year, vDtaEnt.Month, vDtaEnt.Day)
                    End If

                    ' The one DtaEnt value feeds both the date picker and the time picker.
                    txtDtaEnt.Value = gFunMostra(vPrn, "DtaEnt", Now)
                    txtHraEnt.Value = gFunMostra(vPrn, "DtaEnt", Now)
                    vHorSaiAux = gFunMostra(vPrn, "DtaSai", Now)
                    ' With no exit date the picker is unchecked, but it still holds Now, so
                    ' checking it later offers the current moment.
                    If VarType(vPrn("DtaSai")) = vbNull Then
                        txtDtaSai.Value = Now
                        txtDtaSai.Checked = False
                    Else
                        txtDtaSai.Checked = True
                        txtDtaSai.Value = gFunMostra(vPrn, "DtaSai", Now)
                    End If

                    ' HorSai is stored as time text and is prefixed with a fixed day so that CDate
                    ' can build a DateTime whose time part the picker shows. A null time becomes
                    ' midnight. Day and month are both 1, so the prefix reads the same under
                    ' either day-month order.
                    vAlarm = "01/01/1900 " + gFunMostra(vPrn, "HorSai", "00:00")
                    txtHraSai.Value = CDate(vAlarm)
                Else
                    'Se for copia já irá adicionar a data da nota como sendo Now
                    txtDtaSai.Checked = True
                    ' A copy is stamped with the current date and time in every date and time
                    ' picker.
                    txtDtaSai.Value = Now
                    txtHraSai.Value = Now
                    txtDtaEnt.Value = Now
                    txtHraEnt.Value = Now
                End If
                ' The client's order code is kept for both a stored note and a copy.
                txtCodPedCli.Text = gFunMostra(vPrn, "CodPedCli", "")

                'Tipo de nota/emissão (Futura, passagem, venda)

                'cFac12
                'indPres = 0-Não se aplica (por exemplo, Nota Fiscal complementar ou de ajuste);
                '1-Operação presencial;
                '2-Operação não presencial, pela Internet;
                '3-Operação não presencial, Teleatendimento;
                '4-NFC-e em operação com entrega em domicílio;
                '9-Operação não presencial, outros.

                vTipoNot = gFunMostra(vPrn, "TipNot", 0)

                ' A null indPres defaults to 9, the "other non-presential" option listed in the
                ' comment above.
                gSubPreencheCombo(cboindPres, gFunMostra(vPrn, "indPres", 9))
                ' The intermediary CNPJ is written through the mask helper, with its last argument
                ' True, as the carrier CNPJ/CPF is further down.
                gSubSetValor_masked(txtCNPJ_interm, gFunMostra(vPrn, "CNPJ_interm", ""), True)
                txtNomFan_Interm.Text = gFunMostra(vPrn, "NomFan_Interm", "")

                ' The emission type combo is indexed directly by FlaNFComp, so its item order must
                ' stay 0 through 4 as in the branch above.
                cboTipoEmissao.SelectedIndex = gFunMostra(vPrn, "FlaNFComp", 0)
                ' The note type stays locked while showing a stored note. Its value is applied
                ' only after the items are loaded.
                cboTipNot.Enabled = False
                ' The stored gross value is shown for now. For notes other than complement and
                ' adjust it is replaced by the item total after the grid is filled.
                sayVlrBruto.Value = gFunMostra(vPrn, "VlrBruVenda", 0)
                sayVlrServico.Value = gFunMostra(vPrn, "VlrServico", 0)
                txtVlrBaseICM.Value = gFunMostra(vPrn, "VlrBaseICM", 0)
                txtVlrBaseICMSSub.Value = gFunMostra(vPrn, "VlrBaseICMSSub", 0)
                ' The displayed FCP for the destination UF is the sum of two stored FCP amounts.
                ' The module fields below keep each part separately for recalculation.
                txtFCPUFDest.Value = gFunMostra(vPrn, "vFCPUFDest", 0) + gFunMostra(vPrn, "vFCPST", 0)
                txtvICMSUFDest.Value = gFunMostra(vPrn, "vICMSUFDest", 0)
                txtvICMSUFOrig.Value = gFunMostra(vPrn, "vICMSUFRemet", 0)
                txtVlrICMS.Value = gFunMostra(vPrn, "VlrICMS", 0)
                txtVlrICMSSub.Value = gFunMostra(vPrn, "VlrICMSSub", 0)
                ' The ST-on-purchase totals are also reset to 0 before the item loop, and the loop
                ' rebuilds them from the items, so these header values hold only until then.
                mnVlrBaseICMSSubCpa = gFunMostra(vPrn, "VlrBaseSubCpa", 0)
                mnVlrICMSSubCpa = gFunMostra(vPrn, "VlrIcmsSubCpa", 0)
                mnFCPUFDest = gFunMostra(vPrn, "vFCPUFDest", 0)
                mnICMSUFDest = gFunMostra(vPrn, "vICMSUFDest", 0)
                mnICMSUFRemet = gFunMostra(vPrn, "vICMSUFRemet", 0)
                mnVlrFCP = gFunMostra(vPrn, "vFCP", 0)
                mnVlrFCPST = gFunMostra(vPrn, "vFCPST", 0)
                mnVlrFCPSTRet = gFunMostra(vPrn, "vFCPSTRet", 0)
                mnVlrIPIDevol = gFunMostra(vPrn, "vIPIDevol", 0)
                txtVlrISS.Value = gFunMostra(vPrn, "VlrISS", 0)
                txtVlrIPI.Value = gFunMostra(vPrn, "VlrIPI", 0)
                txtVlrII.Value = gFunMostra(vPrn, "VlrII", 0)
                ' The displayed tax burden adds the national and state parts. Each part is also
                ' kept in its own module field.
                txtTotTrib.Value = gFunMostra(vPrn, "TotTrib", 0) + gFunMostra(vPrn, "TotTrib_EST", 0)
                mnTotTrib = gFunMostra(vPrn, "TotTrib", 0)
                mnTotTrib_EST = gFunMostra(vPrn, "TotTrib_EST", 0)
                ' The header discount is only held here and goes into txtVlrDesc later, in the
                ' non-copy installment branch.
                vVlrDes = gFunMostra(vPrn, "VlrDesc", 0)

                'cFac3 - Início
                txtVlrFrete.Value = gFunMostra(vPrn, "VlrFrete", 0)
                ' Freight, insurance and other charges shown here are inputs to the invoice value
                ' formula further down.
                txtVlrSeguro.Value = gFunMostra(vPrn, "VlrSeguro", 0)
                txtVlrOutros.Value = gFunMostra(vPrn, "VlrOutros", 0)
                'cFac3 - Fim

                sayVlrTotal.Value = gFunMostra(vPrn, "VlrTotal", 0)
                ' mnFlaVlrTotAlt records whether the stored total was set by hand.
                If gFunMostra(vPrn, "FlaVlrTotAlt", 0) = 1 Then
                    mnFlaVlrTotAlt = True
                Else
                    mnFlaVlrTotAlt = False
                End If
                ' Notes without modFrete fall back to the older FreCta column, defaulting to
                ' gParCtaFrete, through mSubPreencheFrete. Otherwise the combo is selected by
                ' modFrete.
                If VarType(vPrn("modFrete")) = vbNull Then
                    mSubPreencheFrete(gFunMostra(vPrn, "FreCta", gParCtaFrete))
                Else
                    Call gSubPreencheCombo(cboFreConta, gFunMostra(vPrn, "modFrete", 0))
                End If
                ' A null volume species falls back to the gParFreteEsp default.
                txtFreEsp.Text = gFunMostra(vPrn, "FreEsp", gParFreteEsp)
                txtCodFre.Text = gFunMostra(vPrn, "CodFre", "")
                txtFreNom.Text = gFunMostra(vPrn, "FreNom", "")
                txtFreRazSoc.Text = gFunMostra(vPrn, "FreRazSoc", "")
                txtFreANTT.Text = gFunMostra(vPrn, "FreCodANTT", "")
                txtFreTel.Text = gFunMostra(vPrn, "FreTel", "")
                ' The plate goes through the mask helper with its last argument False, the
                ' CNPJ/CPF with True.
                gSubSetValor_masked(txtFrePlaca, gFunMostra(vPrn, "FrePlaca", ""), False)
                txtFreUfPlaca.Text = gFunMostra(vPrn, "FreUfPlaca", "")
                gSubSetValor_masked(txtFreCGCCPF, gFunMostra(vPrn, "FreCGCCPF", ""), True)
                txtFreEndNom.Text = gFunMostra(vPrn, "FreEndNom", "")
                txtFreEndMun.Text = gFunMostra(vPrn, "FreEndMun", "")
                txtFreEndUf_0.Text = gFunMostra(vPrn, "FreEndUf", "")
                txtFreIE.Text = gFunMostra(vPrn, "FreIE", "")
                txtFreQtd.Value = gFunMostra(vPrn, "FreQtd", 0)
                txtFreMarca.Text = gFunMostra(vPrn, "FreMarca", "")
                txtFreNum.Text = gFunMostra(vPrn, "FreNum", "")
                txtPesBru.Value = gFunMostra(vPrn, "PesBru", 0)
                txtPesLiq.Value = gFunMostra(vPrn, "PesLiq", 0)
                txtObsNota.Text = gFunMostra(vPrn, "ObsNota", "")
                ' The observation texts are only buffered here and are placed on screen at the
                ' end, after client data and totals have been loaded.
                vObsNatOpe = gFunMostra(vPrn, "ObsNatOpe", "")
                vObsNatOpeOri = gFunMostra(vPrn, "ObsNatOpeOri", "")
                txtObsCorpNota.Text = gFunMostra(vPrn, "ObsCorpNota", "")
                vObsNatCorp = gFunMostra(vPrn, "ObsNatCorp", "")
                vObsNatCorpOri = gFunMostra(vPrn, "ObsNatCorpOri", "")

                ' Country code and name matter only when the client UF is "EX", which enables the
                ' country fields below.
                txtCodPai.Text = gFunMostra(vPrn, "CodPais", "")
                txtEndPai.Text = gFunMostra(vPrn, "NomPais", "")

                ' These header columns keep the delivery place. An empty delivery name later means
                ' none was stored.
                vEndNum_ent = gFunMostra(vPrn, "EndNumPEnt", "")
                vEndLog_ent = gFunMostra(vPrn, "EndLogPEnt", "")
                vEndNom_ent = gFunMostra(vPrn, "EndNomPEnt", "")
                vEndBai_ent = gFunMostra(vPrn, "EndBaiPEnt", "")
                vEndCid_ent = gFunMostra(vPrn, "EndCidPEnt", "")
                vEndUF_ent = gFunMostra(vPrn, "EndUFPEnt", "")
                vEndCEP_ent = gFunMostra(vPrn, "EndCEPPEnt", "")
                vNumTel_ent = gFunMostra(vPrn, "NumTelPEnt", "")
                vCodReg_ent = gFunMostra(vPrn, "CodInscEstPEnt", "")
                vNumFax_ent = gFunMostra(vPrn, "NumFaxPEnt", "")
                vRazSoc_ent = gFunMostra(vPrn, "RazSocPEnt", "")
                vCodCgcCpf_ent = gFunMostra(vPrn, "CodCgcCpfPEnt", "")

                ' A stored invoice value of 0 is recomputed further down, unless the note is
                ' cancelled.
                mnVlrFatura = gFunMostra(vPrn, "VlrFatura", 0)

                ' The sign of VlrPerFin selects the direction combo and the magnitude goes to the
                ' percentage box. Index 0 later turns the amount negative, so a stored -2 shows
                ' index 0 with 2 percent.
                If gFunMostra(vPrn, "VlrPerFin", 0) <= 0 Then
                    cboDesFin.SelectedIndex = 0
                Else
                    cboDesFin.SelectedIndex = 1
                End If
                ' Only the absolute value is shown. The sign is carried solely by cboDesFin.
                txtPerDesFin.Value = Math.Abs(gFunMostra(vPrn, "VlrPerFin", 0))
                ' The remittance flag is refreshed only for notes that are not cancelled. A
                ' cancelled note keeps whatever value the form already held, and that value still
                ' shapes the item query and the invoice value.
                If Not mFlaCanc Then
                    ' A CFOP marked as simple remittance or as return makes every item count as
                    ' editable, and makes the invoice equal the service value.
                    If gFunMostra(vPrn, "FlaSimRem", 0) = 1 Or gFunMostra(vPrn, "FlaDev", 0) = 1 Then
                        mnCFOFlaRem = True
                    Else
                        mnCFOFlaRem = False
                    End If
                End If

                'cFac17 -
                vFlaNFeCanCFe = IIf(gFunMostra(vPrn, "FlaCanCFe", 0) = 1, True, False)
                ' The CF-e flags become Booleans through IIf, because only a value of 1 means
                ' True.
                vFlaNFeDevCFe = IIf(gFunMostra(vPrn, "FlaDevCFe", 0) = 1, True, False)
                mnNotFlaECf = IIf(gFunMostra(vPrn, "FlaRemCFe", 0) = 1, True, False)
            End If
            ' The reader is closed whether or not a row was found.
            vPrn.Close()
        End If

        ' For complement and adjust notes the single header CFOP drives the screen. The first four
        ' characters go to the CFOP field, validation runs by hand as if the user had left the
        ' field, and characters five and six pick the nature entry. For example "123405" gives
        ' "1234" and entry 5.
        If mnNotFlaCpl = True Or mnNotFlaAju Then
            Call gSubSetValor_masked(txtCfoOpr, Mid(vCodCfoOld, 1, 4), False)
            ' Calling the Validating handler directly runs the same lookup a user edit would
            ' trigger.
            txtCfoOpr_Validating(txtCfoOpr, New System.ComponentModel.CancelEventArgs)
            Call gSubPreencheCombo(cboNatOper, Val(Mid(vCodCfoOld, 5, 2)))
            ' msCodCFOP grows to two slots and slot 0 receives the full code, so
            ' CFO_mFunPreenche(0) can fill that entry before the item loop searches msCodCFOP.
            ReDim Preserve msCodCFOP(1)
            msCodCFOP(0).CodCFOP = vCodCfoOld
            CFO_mFunPreenche(0)
            ' The held CFOP is cleared once it has been used.
            vCodCfoOld = ""

        Else
            ' For other notes there is no header-level CFOP on screen. Items carry their own CFOP,
            ' and the nature combo is emptied, data source included.
            Call gSubSetValor_masked(txtCfoOpr, "", False)
            cboNatOper.DataSource = Nothing
            cboNatOper.Items.Clear()

        End If

        ' Recalculation is allowed again now that the header fields and CFOP are in place.
        mnFlaNaoCalcula = False

        ' The NF-e data is loaded from the note's SeqReg, which is set only when the header row
        ' was found.
        mSubMostraDadosNFe(mnSeqReg)

        ' mnNaoVerModoVenda is -1 only for the client load, then back to 0, so the sale mode set
        ' above is marked as not to be rechecked during that load.
        mnNaoVerModoVenda = -1
        mSubMostraTelaCliente(mnCodCli, mnSeqAtv, False, False)
        mnNaoVerModoVenda = 0

        ' A foreign client, UF "EX", enables the country fields.
        If txtEndUF.Text = "EX" Then
            mSubHabilitaPais(True)
        Else
            mSubHabilitaPais(False)
        End If

        ' A delivery address is applied only when a delivery name was stored. Otherwise the
        ' delivery fields keep what the client load left in them.
        If vEndNom_ent <> "" Then

            txtEndNum_ent.Text = vEndNum_ent
            txtEndLog_ent.Text = vEndLog_ent
            txtEndNom_ent.Text = vEndNom_ent
            txtEndBai_ent.Text = vEndBai_ent
            txtEndCid_ent.Text = vEndCid_ent
            txtEndUF_ent.Text = vEndUF_ent
            ' CEP and CNPJ/CPF go through the mask helper so their formatting matches the masked
            ' boxes.
            Call gSubSetValor_masked(txtEndCEP_ent, vEndCEP_ent, False)
            txtNumTel_ent.Text = vNumTel_ent
            txtCodReg_ent.Text = vCodReg_ent
            txtNumFax_ent.Text = vNumFax_ent
            txtRazSoc_ent.Text = vRazSoc_ent
            Call gSubSetValor_masked(txtCodCgcCpf_ent, vCodCgcCpf_ent, False)
        End If

        ' Item query: a UNION of two halves that differ only in where product data comes from. The
        ' first half takes catalog items joined to stCadPro and StTabQtde. The second half takes
        ' the items whose CodMat equals gParCodigoMaterialNovo, using their own description and
        ' unit with fixed defaults. Only top-level rows, where CodMovSeq is null or 0, are
        ' selected. Component rows are read by a later query.
        vSql = ""
        vSql = vSql & "SELECT " & vbCrLf
        ' SeqReg is the item key for the export lookup and the complement join.
        vSql = vSql & "   StMovItemVda.SeqReg , " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqOrdDoc , " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMat, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMatSeq , " & vbCrLf
        vSql = vSql & "   stCadPro.CodInt          AS CodInt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodVar, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodSeqInc , " & vbCrLf
        vSql = vSql & "   StTabQtde.DesVar         as DesVar, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrTabela   as VlrTabela, " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerNeg      as PerNeg, " & vbCrLf
        vSql = vSql & "   StMovItemVda.DtaValidade as DtaValidade, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodTab      as CodTab, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FatorMult   as FatorMult, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FatorMulPg  as FatorMulPg, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrUnit     as VlrUnit, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrTotal    as VlrTotal, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrFrete    as VlrFrete, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrSeguro   as VlrSeguro, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrOutro    as VlrOutro, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrDesconto as VlrDesconto, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrSemDesc  as VlrSemDesc, " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerDesc     as PerDesc, " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerIPI      as PerIPI, " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerIcms     as PerIcms, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSST   as AliICMSST, " & vbCrLf
        'FSC - #6
        vSql = vSql & "   StMovItemVda.AliICMSItem AS AliICMSItem, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSEst  as AliICMSEst, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSOut  as AliICMSOut, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSCreSN , " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliII, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrIcmsCreSN , " & vbCrLf
        ' The item's own description wins over the catalog description when it was stored.
        vSql = vSql & "   COALESCE(StMovItemVda.Descricao, stCadPro.Descricao)  as Descricao, " & vbCrLf
        vSql = vSql & "   stCadPro.CodFam          as CodFam, " & vbCrLf
        ' With gParHabUniNFe set, the unit comes from the note item. Otherwise the catalog unit
        ' wins and the item unit is used only when the catalog has none.
        If gParHabUniNFe <> 0 Then
            vSql = vSql & "   StMovItemVda.UN as UN, " & vbCrLf
        Else
            vSql = vSql & "   COALESCE(stCadPro.UN, StMovItemVda.UN) as UN, " & vbCrLf 'permite que a descrição da unidade não seja alterada automaticamente
        End If
        vSql = vSql & "   stCadPro.PesoUnit        as PesoUnit, " & vbCrLf

        vSql = vSql & "   StMovItemVda.ClasFis     as ClasFis, " & vbCrLf
        vSql = vSql & "   StMovItemVda.IndIBPT_NAC as IndIBPT_NAC, " & vbCrLf
        vSql = vSql & "   StMovItemVda.IndIBPT_EST as IndIBPT_EST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.IndIBPT_IMP as IndIBPT_IMP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.TotTrib     as TotTrib, " & vbCrLf
        vSql = vSql & "   StMovItemVda.TotTrib_EST as TotTrib_EST, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SitTrib     as SitTrib, " & vbCrLf
        ' Three CFOP sources are fetched so each row can choose the item CFOP, then the CST
        ' mapping for the note, then the note header.
        vSql = vSql & "   StMovItemVda.codcfo      as CodCfoIte, " & vbCrLf
        vSql = vSql & "   StMovNotaCST.CodCFOP     as CodCfoCST, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CfoOpr      as CodCfoNFE, " & vbCrLf
        vSql = vSql & "   StMovItemVda.Qtde        as Qtde, " & vbCrLf
        ' For remittance or return CFOPs the accounting flag is the constant 1 in both halves, so
        ' every item is treated as editable regardless of SysMovItem.
        If mnCFOFlaRem Then
            vSql = vSql & "1                       as FlaCtbAlt, " & vbCrLf
        Else
            vSql = vSql & "SysMovItem.FlaCtbAlt    as FlaCtbAlt, " & vbCrLf
        End If
        vSql = vSql & "   StMovItemVda.SeqHis       as SeqHis, " & vbCrLf
        ' Accounting history, budget, account and sub-account are joined by the Seq columns stored
        ' on the item. They are copied into mNotaItem only for ordinary notes.
        vSql = vSql & "   SysHistorico.CodHis       as CodHis, " & vbCrLf
        vSql = vSql & "   SysHistorico.DesHis       as DesHis, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SeqBudget    as SeqBdg, " & vbCrLf
        vSql = vSql & "   SysBudget.CodBudget       as CodBdg, " & vbCrLf
        vSql = vSql & "   SysBudget.DesBudget       as DesBdg, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SeqCodCta    as SeqCta, " & vbCrLf
        vSql = vSql & "   SysContaContabil.Codigo   as CodCta, " & vbCrLf
        vSql = vSql & "   SysContaContabil.Nome     as DesCta, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SeqCodSubCta as SeqSub, " & vbCrLf
        vSql = vSql & "   SysSubContaContabil.CodSubCta as CodSub, " & vbCrLf
        vSql = vSql & "   SysSubContaContabil.NomSubCta as DesSub, " & vbCrLf

        vSql = vSql & "   StMovItemVda.ImpNumAdi, " & vbCrLf
        vSql = vSql & "   StMovItemVda.ImpNumSeq, " & vbCrLf
        vSql = vSql & "   StMovItemVda.ImpDesDI, " & vbCrLf
        vSql = vSql & "   StMovItemVda.ImpCodFab, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vAFRMM, " & vbCrLf
        vSql = vSql & "   StMovItemVda.xPed, " & vbCrLf
        vSql = vSql & "   StMovItemVda.nItemPed, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrBase, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrICMSDeson, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaNaoTot, " & vbCrLf

        vSql = vSql & "   StMovItemVda.FlaBasAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaICMSAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaBasSTAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaICMSSTAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaAliICMSEstAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaAliICMSOutAlt, " & vbCrLf

        'cFac41 - Bases

        vSql = vSql & "   StMovItemVda.VlrIcms, " & vbCrLf
        ' VlrIPI is read into the item only in the complement branch of the loop.
        vSql = vSql & "   StMovItemVda.VlrIPI, " & vbCrLf

        vSql = vSql & "   StMovItemVda.VlrMVA, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrBaseSub, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrIcmsSub, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrBaseSubCpa, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrIcmsSubCpa, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vBCUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCPUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pICMSUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pICMSInter, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pICMSInterPart, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCPUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSUFRemet, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vBCFCP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vBCFCPST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCPST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCPST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vBCFCPSTRet, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCPSTRet, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCPSTRet, " & vbCrLf

        vSql = vSql & "   StMovItemVda.pST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vBCFCPUFDest, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vICMSOp, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pDif, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSDif, " & vbCrLf

        vSql = vSql & "   StMovItemVda.VlrII, " & vbCrLf

        vSql = vSql & "   StMovItemVda.xPed, " & vbCrLf
        vSql = vSql & "   StMovItemVda.nItemPed, " & vbCrLf

        ' For complement notes the original item is joined through SeqHis, so its stored values
        ' can serve as the "old" side of the difference.
        If mnNotFlaCpl = True Then
            vSql = vSql & "   StMovItemRel.VlrTotal AS VlrTotalOld, " & vbCrLf
            vSql = vSql & "   StMovItemRel.VlrBase AS VlrBaseOld, " & vbCrLf
            ' Old ICMS is base times rate, for example 1000 at 18 percent gives 180. Nulls count
            ' as 0.
            vSql = vSql & "   COALESCE(StMovItemRel.VlrBase,0) * COALESCE(StMovItemRel.PerICMS,0) / 100 AS VlrIcmsOld, " & vbCrLf
            ' Old IPI is (total + IPI freight) times rate, rounded to cents, for example (500 +
            ' 20) at 10 percent gives 52.00.
            vSql = vSql & "   ROUND((COALESCE(StMovItemRel.VlrTotal,0) + COALESCE(StMovItemRel.VlrFreteIPI,0)) * COALESCE(StMovItemRel.PerIPI,0) / 100, 2) AS VlrIPIOld, " & vbCrLf
            vSql = vSql & "   StMovItemRel.VlrBaseSub AS VlrBaseSubOld, " & vbCrLf
            vSql = vSql & "   StMovItemRel.VlrIcmsSub AS VlrIcmsSubOld, " & vbCrLf
        End If


        ' FlaServ splits product rows from service rows in the loop.
        vSql = vSql & "   StMovItemVda.FlaServ, " & vbCrLf
        ' QtdExp only counts the export detail rows. A count above zero makes the loop fetch them.
        vSql = vSql & "   (SELECT COUNT(*) FROM StMovItemVda_Exp Y WHERE Y.SeqReg = StMovItemVda.SeqReg) AS QtdExp " & vbCrLf
        ' Both halves must keep the same column list in the same order, including the conditional
        ' complement columns, or the UNION fails.
        vSql = vSql & "FROM " & vbCrLf
        vSql = vSql & "   StMovItemVda " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysMovItem " & vbCrLf
        vSql = vSql & "      ON SysMovItem.TipMov = 'NFVD' AND " & vbCrLf
        vSql = vSql & "         SysMovItem.CodMov = StMovItemVda.SeqReg " & vbCrLf
        ' The self-join exists for complement and adjust notes, but only complement notes select
        ' columns from it.
        If mnNotFlaCpl = True Or mnNotFlaAju Then
            vSql = vSql & "   LEFT JOIN StmovItemVda StMovItemRel " & vbCrLf
            vSql = vSql & "      ON StMovItemRel.SeqReg = StMovItemVda.SeqHis " & vbCrLf
        End If
        vSql = vSql & "   LEFT JOIN stCadPro " & vbCrLf
        vSql = vSql & "      ON stCadPro.CodPrd = StMovItemVda.CodMat  " & vbCrLf
        vSql = vSql & "   LEFT JOIN StTabQtde " & vbCrLf
        vSql = vSql & "      ON StTabQtde.SeqEmp =  StMovItemVda.SeqEmp AND " & vbCrLf
        vSql = vSql & "         StTabQtde.SeqLoj =  StMovItemVda.CodLoj AND " & vbCrLf
        vSql = vSql & "         StTabQtde.CodPrd =  StMovItemVda.CodMat AND " & vbCrLf
        vSql = vSql & "         StTabQtde.CodVar =  StMovItemVda.CodVar " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysHistorico   " & vbCrLf
        vSql = vSql & "      ON SysHistorico.SeqReg = StMovItemVda.SeqHis " & vbCrLf

        vSql = vSql & "   LEFT JOIN SysBudget   " & vbCrLf
        vSql = vSql & "      ON SysBudget.SeqReg = StMovItemVda.SeqBudget " & vbCrLf

        vSql = vSql & "   LEFT JOIN SysContaContabil   " & vbCrLf
        vSql = vSql & "      ON SysContaContabil.SeqReg = StMovItemVda.SeqCodCta " & vbCrLf

        vSql = vSql & "   LEFT JOIN SysSubContaContabil   " & vbCrLf
        vSql = vSql & "      ON SysSubContaContabil.SeqReg = StMovItemVda.SeqCodSubCta " & vbCrLf

        ' The note is joined back by company, store and movement so the CST mapping can use its
        ' SeqReg and the header CFOP can act as fallback.
        vSql = vSql & "    LEFT JOIN stMovNotaVda " & vbCrLf
        vSql = vSql & "      ON stMovNotaVda.SeqEmp = StMovItemVda.SeqEmp  AND " & vbCrLf
        vSql = vSql & "         stMovNotaVda.CodLoj = StMovItemVda.CodLoj AND " & vbCrLf
        vSql = vSql & "         stMovNotaVda.CodMov = StMovItemVda.CodMov " & vbCrLf
        vSql = vSql & "    LEFT JOIN StMovNotaCST  " & vbCrLf
        vSql = vSql & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND " & vbCrLf
        ' SitTrib is mapped to a two-character CST to find the note's CFOP for that CST. Three
        ' characters keep the last two, so "060" gives "60". Blank gives "00". "01" gives "10".
        ' Two characters are used as they are. Anything else gives "00".
        vSql = vSql & "         StMovNotaCST.CodCST = CASE " & vbCrLf
        vSql = vSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) " & vbCrLf
        vSql = vSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' " & vbCrLf
        vSql = vSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' " & vbCrLf
        vSql = vSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib " & vbCrLf
        vSql = vSql & "                                    ELSE '00' " & vbCrLf
        vSql = vSql & "                                  END " & vbCrLf

        ' Only sale items (TipMov 'VEND') of this note's company, store and movement are listed.
        vSql = vSql & "WHERE " & vbCrLf
        vSql = vSql & "   StMovItemVda.TipMov = 'VEND' AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqEmp = " & Str(mnSeqEmp) & " AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodLoj = " & Str(mnCodLoj) & " AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMov = " & Str(mnCodDoc) & " AND " & vbCrLf
        ' Null CodMovSeq counts as 0, so top-level rows without the column set are included.
        vSql = vSql & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND " & vbCrLf
        ' Quotes in the parameter are doubled so the code can be placed inside a SQL literal. This
        ' half excludes that code and the second half selects only it.
        vSql = vSql & "   StMovItemVda.CodMat <> '" & Trim(Replace(gParCodigoMaterialNovo, "'", "''")) & "' " & vbCrLf
        vSql = vSql & vbCrLf
        ' UNION also removes duplicate rows. The halves cannot overlap, because one requires
        ' CodMat to differ from the code and the other requires it to match.
        vSql = vSql & "UNION " & vbCrLf
        vSql = vSql & vbCrLf
        vSql = vSql & "SELECT " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqReg , " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqOrdDoc , " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMat , " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMatSeq , " & vbCrLf
        ' Items with the gParCodigoMaterialNovo code have no catalog row, so their code doubles as
        ' the internal code.
        vSql = vSql & "   StMovItemVda.CodMat AS CodInt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodVar , " & vbCrLf
        ' Fixed defaults stand in for the pricing-table columns: no table, negotiation 100
        ' percent, payment factor 1, validity the current server time.
        vSql = vSql & "   0           AS CodSeqInc , " & vbCrLf
        vSql = vSql & "   ''          AS DesVar, " & vbCrLf
        vSql = vSql & "   0           AS VlrTabela, " & vbCrLf
        vSql = vSql & "   100         AS PerNeg, " & vbCrLf
        vSql = vSql & "   getdate()   AS DtaValidade , " & vbCrLf
        vSql = vSql & "   0           AS CodTab, " & vbCrLf
        vSql = vSql & "   0           AS FatorMult, " & vbCrLf
        vSql = vSql & "   1           AS FatorMulPg, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrUnit  , " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrTotal  , " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrFrete    as VlrFrete, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrSeguro   as VlrSeguro, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrOutro    as VlrOutro, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrDesconto as VlrDesconto, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrSemDesc , " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerDesc , " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerIPI , " & vbCrLf
        vSql = vSql & "   StMovItemVda.PerIcms , " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSST   as AliICMSST, " & vbCrLf
        'FSC - #6
        vSql = vSql & "   StMovItemVda.AliICMSItem, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSEst  as AliICMSEst, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSOut  as AliICMSOut, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliICMSCreSN, " & vbCrLf
        vSql = vSql & "   StMovItemVda.AliII, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrIcmsCreSN , " & vbCrLf
        vSql = vSql & "   StMovItemVda.Descricao       as Descricao, " & vbCrLf
        ' No family and zero unit weight for these items, so they add nothing to the net weight.
        vSql = vSql & "   ''            as CodFam, " & vbCrLf
        vSql = vSql & "   StMovItemVda.UN , " & vbCrLf
        vSql = vSql & "   0             as PesoUnit, " & vbCrLf

        vSql = vSql & "   StMovItemVda.ClasFis , " & vbCrLf
        vSql = vSql & "   StMovItemVda.IndIBPT_NAC as IndIBPT_NAC, " & vbCrLf
        vSql = vSql & "   StMovItemVda.IndIBPT_EST as IndIBPT_EST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.IndIBPT_IMP as IndIBPT_IMP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.TotTrib     as TotTrib, " & vbCrLf
        vSql = vSql & "   StMovItemVda.TotTrib_EST as TotTrib_EST, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SitTrib     as SitTrib, " & vbCrLf
        vSql = vSql & "   StMovItemVda.codcfo      as CodCfoIte, " & vbCrLf
        vSql = vSql & "   StMovNotaCST.CodCFOP     as CodCfoCST, " & vbCrLf
        vSql = vSql & "   stMovNotaVda.CfoOpr      as CodCfoNFE, " & vbCrLf
        vSql = vSql & "   StMovItemVda.Qtde        as Qtde, " & vbCrLf
        If mnCFOFlaRem Then
            vSql = vSql & "1     as FlaCtbAlt, " & vbCrLf
        Else
            vSql = vSql & "SysMovItem.FlaCtbAlt      as FlaCtbAlt, " & vbCrLf
        End If
        vSql = vSql & "   StMovItemVda.SeqHis       as SeqHis, " & vbCrLf
        vSql = vSql & "   SysHistorico.CodHis       as CodHis, " & vbCrLf
        vSql = vSql & "   SysHistorico.DesHis       as DesHis, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SeqBudget    as SeqBdg, " & vbCrLf
        vSql = vSql & "   SysBudget.CodBudget       as CodBdg, " & vbCrLf
        vSql = vSql & "   SysBudget.DesBudget       as DesBdg, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SeqCodCta    as SeqCta, " & vbCrLf
        vSql = vSql & "   SysContaContabil.Codigo   as CodCta, " & vbCrLf
        vSql = vSql & "   SysContaContabil.Nome     as DesCta, " & vbCrLf

        vSql = vSql & "   StMovItemVda.SeqCodSubCta as SeqSub, " & vbCrLf
        vSql = vSql & "   SysSubContaContabil.CodSubCta as CodSub, " & vbCrLf
        vSql = vSql & "   SysSubContaContabil.NomSubCta as DesSub, " & vbCrLf

        vSql = vSql & "   StMovItemVda.ImpNumAdi, " & vbCrLf
        vSql = vSql & "   StMovItemVda.ImpNumSeq, " & vbCrLf
        vSql = vSql & "   StMovItemVda.ImpDesDI, " & vbCrLf
        vSql = vSql & "   StMovItemVda.ImpCodFab, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vAFRMM, " & vbCrLf
        vSql = vSql & "   StMovItemVda.xPed, " & vbCrLf
        vSql = vSql & "   StMovItemVda.nItemPed, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrBase, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrICMSDeson, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaNaoTot, " & vbCrLf

        vSql = vSql & "   StMovItemVda.FlaBasAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaICMSAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaBasSTAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaICMSSTAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaAliICMSEstAlt, " & vbCrLf
        vSql = vSql & "   StMovItemVda.FlaAliICMSOutAlt, " & vbCrLf

        'cFac41 - Bases
        vSql = vSql & "   StMovItemVda.VlrIcms, " & vbCrLf

        ' The tax columns match the first half one for one, so the UNION stays aligned.
        vSql = vSql & "   StMovItemVda.VlrIPI, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrMVA, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrBaseSub, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrIcmsSub, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrBaseSubCpa, " & vbCrLf
        vSql = vSql & "   StMovItemVda.VlrIcmsSubCpa, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vBCUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCPUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pICMSUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pICMSInter, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pICMSInterPart, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCPUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSUFRemet, " & vbCrLf

        vSql = vSql & "   StMovItemVda.vBCFCP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCP, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vBCFCPST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCPST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCPST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vBCFCPSTRet, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pFCPSTRet, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vFCPSTRet, " & vbCrLf

        vSql = vSql & "   StMovItemVda.pST, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vBCFCPUFDest, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSOp, " & vbCrLf
        vSql = vSql & "   StMovItemVda.pDif, " & vbCrLf
        vSql = vSql & "   StMovItemVda.vICMSDif, " & vbCrLf

        vSql = vSql & "   StMovItemVda.VlrII, " & vbCrLf

        vSql = vSql & "   StMovItemVda.xPed, " & vbCrLf
        vSql = vSql & "   StMovItemVda.nItemPed, " & vbCrLf

        ' Complement columns are added under the same condition as in the first half, keeping the
        ' two column lists equal.
        If mnNotFlaCpl = True Then
            vSql = vSql & "   StMovItemRel.VlrTotal AS VlrTotalOld, " & vbCrLf
            vSql = vSql & "   StMovItemRel.VlrBase AS VlrBaseOld, " & vbCrLf
            vSql = vSql & "   COALESCE(StMovItemRel.VlrBase,0) * COALESCE(StMovItemRel.PerICMS,0) / 100 AS VlrIcmsOld, " & vbCrLf
            vSql = vSql & "   ROUND((COALESCE(StMovItemRel.VlrTotal,0) + COALESCE(StMovItemRel.VlrFreteIPI,0)) * COALESCE(StMovItemRel.PerIPI,0) / 100, 2) AS VlrIPIOld, " & vbCrLf
            vSql = vSql & "   StMovItemRel.VlrBaseSub AS VlrBaseSubOld, " & vbCrLf
            vSql = vSql & "   StMovItemRel.VlrIcmsSub AS VlrIcmsSubOld, " & vbCrLf
        End If

        vSql = vSql & "   StMovItemVda.FlaServ, " & vbCrLf
        vSql = vSql & "   (SELECT COUNT(*) FROM StMovItemVda_Exp Y WHERE Y.SeqReg = StMovItemVda.SeqReg) AS QtdExp " & vbCrLf
        vSql = vSql & "FROM " & vbCrLf
        vSql = vSql & "   StMovItemVda " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysMovItem " & vbCrLf
        vSql = vSql & "      ON SysMovItem.TipMov = 'NFVD' AND " & vbCrLf
        vSql = vSql & "         SysMovItem.CodMov = StMovItemVda.SeqReg " & vbCrLf

        ' The self-join is repeated here for the same reason as in the first half.
        If mnNotFlaCpl = True Or mnNotFlaAju Then
            vSql = vSql & "   LEFT JOIN StmovItemVda StMovItemRel " & vbCrLf
            vSql = vSql & "      ON StMovItemRel.SeqReg = StMovItemVda.SeqHis " & vbCrLf
        End If
        vSql = vSql & "   LEFT JOIN SysHistorico   " & vbCrLf
        vSql = vSql & "      ON SysHistorico.SeqReg = StMovItemVda.SeqHis " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysBudget   " & vbCrLf
        vSql = vSql & "      ON SysBudget.SeqReg = StMovItemVda.SeqBudget " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysContaContabil   " & vbCrLf
        vSql = vSql & "      ON SysContaContabil.SeqReg = StMovItemVda.SeqCodCta " & vbCrLf
        vSql = vSql & "   LEFT JOIN SysSubContaContabil   " & vbCrLf
        vSql = vSql & "      ON SysSubContaContabil.SeqReg = StMovItemVda.SeqCodSubCta " & vbCrLf
        vSql = vSql & "    LEFT JOIN stMovNotaVda " & vbCrLf
        vSql = vSql & "      ON stMovNotaVda.SeqEmp = StMovItemVda.SeqEmp  AND " & vbCrLf
        vSql = vSql & "         stMovNotaVda.CodLoj = StMovItemVda.CodLoj AND " & vbCrLf
        vSql = vSql & "         stMovNotaVda.CodMov = StMovItemVda.CodMov " & vbCrLf
        vSql = vSql & "    LEFT JOIN StMovNotaCST  " & vbCrLf
        vSql = vSql & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND " & vbCrLf
        vSql = vSql & "         StMovNotaCST.CodCST = CASE " & vbCrLf
        vSql = vSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) " & vbCrLf
        vSql = vSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' " & vbCrLf
        vSql = vSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' " & vbCrLf
        vSql = vSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib " & vbCrLf
        vSql = vSql & "                                    ELSE '00' " & vbCrLf
        vSql = vSql & "                                  END " & vbCrLf

        ' This half keeps the same company, store, movement and top-level filters and selects only
        ' the gParCodigoMaterialNovo code.
        vSql = vSql & "WHERE " & vbCrLf
        vSql = vSql & "   StMovItemVda.TipMov = 'VEND' AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqEmp = " & Str(mnSeqEmp) & " AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodLoj = " & Str(mnCodLoj) & " AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMov = " & Str(mnCodDoc) & " AND " & vbCrLf
        vSql = vSql & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMat = '" & Trim(Replace(gParCodigoMaterialNovo, "'", "''")) & "' " & vbCrLf
        ' ORDER BY applies to the combined result, so both kinds of item interleave by document
        ' order, then code, then variant.
        vSql = vSql & "ORDER BY " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqOrdDoc, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMat, " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodVar " & vbCrLf

        ' The whole item list is loaded into a DataTable up front, so no reader stays open on Cn
        ' while the loop works.
        Dim vTabela As New DataTable
        gSubOpenSnapshot(Cn, vSql, vTabela)
        ' The grid and edit panel are hidden while rows are added, and the grid is shown again at
        ' the end of the loop and on its error exit.
        pnlLinha.Visible = False
        sprItens.Visible = False

        ' The grid is cleared, so each load starts from row 0.
        sprItens.Rows.Clear()

        ' Every running total the loop adds to is reset here. Any total not listed would keep
        ' values from the previously shown note.
        mnDescTotal = 0
        mnVlrTotal = 0
        mnVlrTotalNFe = 0
        mnVlrFaturaItem = 0
        mnVlrProduto = 0
        mnVlrBaseICMSSub = 0
        mnVlrICMSSub = 0
        mnVlrBaseICMSSubCpa = 0
        mnVlrICMSSubCpa = 0
        mnVlrServico = 0
        mnVlrDescServ = 0
        'dFac7 - inicio
        mnVlrIPIItem = 0
        'dFac7 - fim
        'dFac8
        mnPesoLiq = 0
        '/dFac8
        mnVlrMenor = 0
        ' mnVlrII is rebuilt from the item import taxes.
        mnVlrII = 0

        ' mNotaItem always holds one slot more than the grid row count. After each row is added it
        ' is resized to Rows.Count, so index ca = Count - 1 is filled and one spare remains.
        ReDim mNotaItem(0)
        ' ca starts at 0 and is recomputed from the grid count on each pass.
        ca = 0
        For x = 0 To vTabela.Rows.Count - 1
            ' A row is added to the grid before its values are written, because the cells are
            ' addressed by that row's index.
            sprItens.Rows.Add()
            ReDim Preserve mNotaItem(sprItens.Rows.Count)
            ca = sprItens.Rows.Count - 1

            ' Row headers are numbered from 1.
            sprItens.Rows(ca).HeaderCell.Value = Trim(ca + 1)

            ' With gParCodMatInt set, the grid shows the internal code. The real code is stored in
            ' mNotaItem either way.
            If gParCodMatInt <> 0 Then
                sprItens(0, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("CodInt"), "")
            Else
                sprItens(0, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("CodMat"), "")
            End If
            sprItens(1, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("DESCRICAO"), "")
            sprItens.Rows(ca).Cells(5).Value = gFunMostraTbl(vTabela.Rows(x).Item("UN"), "")

            'cFac9 = Inicio
            vQtde = gFunCheckDec(gFunMostraTbl(vTabela.Rows(x).Item("Qtde"), 0), 4, Val(gParQtdCasaDec))
            ' With zero decimals the quantity format is "0". Otherwise it is "0." followed by that
            ' many zeros, so 3 decimals show 2.5 as "2.500".
            If vQtde = 0 Then
                sprItens(6, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("Qtde"), 0), "0")
            Else
                sprItens(6, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("Qtde"), 0), "0." & New String("0", vQtde))
            End If

            'cFac9 = Fim

            vQtde = gFunCheckDec(gFunMostraTbl(vTabela.Rows(x).Item("VlrUnit"), 0), mColICM, Val(gParMatCasaDecVend))
            ' The unit price mask is built the same way, from the decimal count gFunCheckDec
            ' returns for this value.
            sprItens(7, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrUnit"), 0), "0." & New String("0", vQtde))
            sprItens(8, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("PerDesc"), 0), "0.00")
            ' The item total always uses gParVenCasaDec decimals, applied through Val.
            sprItens(9, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0), "0." & New String("0", Val(gParVenCasaDec)))

            ' FlaServ is stored before the CFOP and tax cells, because the branches below depend
            ' on it.
            mNotaItem(ca).FlaServ = gFunMostraTbl(vTabela.Rows(x).Item("FlaServ"), 0)

            ' CFOP priority: the item's own code, then the code mapped for its CST on this note,
            ' then the note header. For example an item with no code and CST "60" takes the CFOP
            ' recorded for CST "60".
            If gFunMostraTbl(vTabela.Rows(x).Item("CodCfoIte"), "") <> "" Then
                vCfoOpr = gFunMostraTbl(vTabela.Rows(x).Item("CodCfoIte"), "")
            Else
                If gFunMostraTbl(vTabela.Rows(x).Item("CodCfoCST"), "") <> "" Then
                    vCfoOpr = gFunMostraTbl(vTabela.Rows(x).Item("CodCfoCST"), "")
                Else
                    vCfoOpr = gFunMostraTbl(vTabela.Rows(x).Item("CodCfoNFE"), "")
                End If
            End If
            ' The chosen CFOP is shown in the grid and copied into mNotaItem below.
            sprItens(4, ca).Value = vCfoOpr

            'faFac5

            If mNotaItem(ca).FlaServ = 0 Then
                ' Product rows show black text with their tax rates, bases and values.
                sprItens.Rows(ca).DefaultCellStyle.ForeColor = Color.Black
                ' gParICMCasaDec sets the ICMS rate decimals, with 0 giving a whole number.
                If gParICMCasaDec = 0 Then
                    sprItens(mColICM, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("PerICMS"), 0), "0")
                Else
                    sprItens(mColICM, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("PerICMS"), 0), "0." & New String("0", gParICMCasaDec))
                End If
                sprItens(mColIPI, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("PerIPI"), 0), "0.00")
                sprItens(2, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("ClasFis"), "") 'faMat9
                sprItens(3, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("SitTrib"), "")
                ' The base is formatted to two decimals and shown in the mColBAS column.
                sprItens(mColBAS, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrBase"), 0), "0.00")
                sprItens(mColBAS, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrBase"), 0), "0.00")
                sprItens(mColVlrICMS, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrICms"), 0), "0.00")
                ' A hand-edited base (FlaBasAlt 1) is shown in italics on the normal background.
                ' An automatic base uses the grey control colour.
                If gFunMostraTbl(vTabela.Rows(x).Item("FlaBasAlt"), 0) = 1 Then
                    sprItens(mColBAS, ca).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                    sprItens(mColBAS, ca).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                Else
                    sprItens(mColBAS, ca).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColBAS, ca).Style.BackColor = System.Drawing.SystemColors.Control
                End If

                ' A null MVA is read as the sentinel -1, shown blank on grey. The same sentinel is
                ' stored in mNotaItem for products.
                If gFunMostraTbl(vTabela.Rows(x).Item("VlrMVA"), -1) = -1 Then
                    sprItens(mColIVA, ca).Value = ""
                    sprItens(mColIVA, ca).Style.BackColor = System.Drawing.SystemColors.Control
                Else
                    sprItens(mColIVA, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrMVA"), 0), "0.00")
                    sprItens(mColIVA, ca).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                End If

                ' Columns 16 and 20 are fixed indices, while the other tax columns use the
                ' m-prefixed column constants.
                sprItens(16, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("AliICMSOut"), 0), "0.00")
                sprItens(mColIra, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("AliICMSEst"), 0), "0.00")
                sprItens(mColBasST, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrBaseSub"), 0), "0.00")
                sprItens(mColICMST, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsSub"), 0), "0.00")

                sprItens(20, ca).Value = Format(gFunMostraTbl(vTabela.Rows(x).Item("pFCP"), 0), "0.00")
            Else
                ' Service rows show navy text, zero in every ICMS, IPI and ST cell, a blank MVA,
                ' and the value 3 in the situation column.
                sprItens.Rows(ca).DefaultCellStyle.ForeColor = Color.Navy
                sprItens(mColICM, ca).Value = 0
                sprItens(mColIPI, ca).Value = 0
                sprItens(2, ca).Value = 0
                sprItens(mColBAS, ca).Value = 0
                sprItens(mColVlrICMS, ca).Value = 0
                sprItens(mColIDS, ca).Value = 0
                sprItens(mColIVA, ca).Value = "" 'dFac7 - 06/06/2011
                sprItens(mColIVA, ca).Style.BackColor = System.Drawing.SystemColors.Control
                sprItens(3, ca).Value = 3
                'DFac7 - Inicio
                sprItens(16, ca).Value = 0
                sprItens(mColIra, ca).Value = 0
                sprItens(mColBasST, ca).Value = 0
                sprItens(mColICMST, ca).Value = 0
                sprItens(20, ca).Value = 0
                'DFac7 - Fim
            End If
            ' The client order number and item number are shown for every row, products and
            ' services alike.
            sprItens(mColPDN, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("xPed"), "")
            sprItens(22, ca).Value = gFunMostraTbl(vTabela.Rows(x).Item("nItemPed"), "")
            ' The quantity total adds every row, products and services alike.
            vQtdTotal = vQtdTotal + gFunMostraTbl(vTabela.Rows(x).Item("Qtde"), 0)
            ' The real material code is stored even when the grid shows the internal code.
            mNotaItem(ca).CodPrd = gFunMostraTbl(vTabela.Rows(x).Item("CodMat"), "")
            mNotaItem(ca).CodVar = gFunMostraTbl(vTabela.Rows(x).Item("CodVar"), "")
            mNotaItem(ca).CodInt = gFunMostraTbl(vTabela.Rows(x).Item("CodInt"), "")
            mNotaItem(ca).CodMatSeq = gFunMostraTbl(vTabela.Rows(x).Item("CodMatSeq"), 0)
            mNotaItem(ca).CodSeqInc = gFunMostraTbl(vTabela.Rows(x).Item("CodSeqInc"), 0)
            mNotaItem(ca).Descricao = gFunMostraTbl(vTabela.Rows(x).Item("DESCRICAO"), "")
            mNotaItem(ca).Un = gFunMostraTbl(vTabela.Rows(x).Item("UN"), "")
            mNotaItem(ca).ClasFis = gFunMostraTbl(vTabela.Rows(x).Item("ClasFis"), "")
            mNotaItem(ca).IndIBPT_NAC = gFunMostraTbl(vTabela.Rows(x).Item("IndIBPT_NAC"), 0)
            mNotaItem(ca).IndIBPT_EST = gFunMostraTbl(vTabela.Rows(x).Item("IndIBPT_EST"), 0)
            mNotaItem(ca).IndIBPT_IMP = gFunMostraTbl(vTabela.Rows(x).Item("IndIBPT_IMP"), 0)
            mNotaItem(ca).TotTrib = gFunMostraTbl(vTabela.Rows(x).Item("TotTrib"), 0)
            mNotaItem(ca).TotTrib_EST = gFunMostraTbl(vTabela.Rows(x).Item("TotTrib_EST"), 0)
            mNotaItem(ca).SitTrib = gFunMostraTbl(vTabela.Rows(x).Item("SitTrib"), "")
            mNotaItem(ca).CodCfo = vCfoOpr 'faFac5
            ' Quantity is stored unrounded. Only the grid text is formatted.
            mNotaItem(ca).Qtde = gFunMostraTbl(vTabela.Rows(x).Item("Qtde"), 0)
            mNotaItem(ca).VlrTabela = gFunMostraTbl(vTabela.Rows(x).Item("VlrTabela"), 0)
            mNotaItem(ca).PerNeg = gFunMostraTbl(vTabela.Rows(x).Item("PerNeg"), 0)
            ' A null validity date is stored as an empty string.
            If VarType(vTabela.Rows(x).Item("DtaValidade")) = vbNull Then
                mNotaItem(ca).DtaValidade = ""
            Else
                mNotaItem(ca).DtaValidade = vTabela.Rows(x).Item("DtaValidade")
            End If
            ' A null payment factor defaults to 1, so it does not scale values.
            mNotaItem(ca).CodTab = gFunMostraTbl(vTabela.Rows(x).Item("CodTab"), 0)
            mNotaItem(ca).FatorMult = gFunMostraTbl(vTabela.Rows(x).Item("FatorMult"), 0)
            mNotaItem(ca).FatorMulPg = gFunMostraTbl(vTabela.Rows(x).Item("FatorMulPg"), 1)
            ' gSubFormaHelpCond is called after the pricing-table fields above are set on the
            ' item.
            gSubFormaHelpCond(mNotaItem(ca), 0, 0)
            ' VlrVenda carries the unit price as stored on the note.
            mNotaItem(ca).VlrVenda = gFunMostraTbl(vTabela.Rows(x).Item("VlrUnit"), 0)
            mNotaItem(ca).VlrTotal = gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0)
            mNotaItem(ca).VlrDesconto = gFunMostraTbl(vTabela.Rows(x).Item("VlrDesconto"), 0)
            mNotaItem(ca).VlrFrete = gFunMostraTbl(vTabela.Rows(x).Item("VlrFrete"), 0)
            mNotaItem(ca).VlrSeguro = gFunMostraTbl(vTabela.Rows(x).Item("VlrSeguro"), 0)
            mNotaItem(ca).VlrOutro = gFunMostraTbl(vTabela.Rows(x).Item("VlrOutro"), 0)
            mNotaItem(ca).VlrSemDesc = gFunMostraTbl(vTabela.Rows(x).Item("VlrSemDesc"), 0)
            mNotaItem(ca).PerDesc = gFunMostraTbl(vTabela.Rows(x).Item("PerDesc"), 0)
            mNotaItem(ca).CodFam = gFunMostraTbl(vTabela.Rows(x).Item("CodFam"), "")
            mNotaItem(ca).PesoLiq = gFunMostraTbl(vTabela.Rows(x).Item("PesoUnit"), 0)
            mNotaItem(ca).AliIPI = gFunMostraTbl(vTabela.Rows(x).Item("PerIPI"), 0)
            'FSC-#2
            'FSC - #6 - Inicio
            mNotaItem(ca).AliICMSItem = gFunMostraTbl(vTabela.Rows(x).Item("AliICMSItem"), -1)
            'FSC - #6 - Fim

            mNotaItem(ca).AliICMSEst = gFunMostraTbl(vTabela.Rows(x).Item("AliICMSEst"), 0)
            ' A null AliICMSItem, in the line just above, is stored as -1, while the other rates
            ' default to 0.
            mNotaItem(ca).AliICMSOut = gFunMostraTbl(vTabela.Rows(x).Item("AliICMSOut"), 0)
            mNotaItem(ca).AliICMS = gFunMostraTbl(vTabela.Rows(x).Item("PerICMS"), 0)
            mNotaItem(ca).AliICMSST = gFunMostraTbl(vTabela.Rows(x).Item("AliICMSST"), 0)
            'FSC-#2
            mNotaItem(ca).AliICMSCreSN = gFunMostraTbl(vTabela.Rows(x).Item("AliICMSCreSN"), 0)
            ' VlrMinimo is fixed at 0 here.
            mNotaItem(ca).VlrIcmsCreSN = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsCreSN"), 0)
            mNotaItem(ca).VlrMinimo = 0

            ' The import adition, sequence, DI discount and manufacturer are kept per item.
            mNotaItem(ca).ImpNumAdi = gFunMostraTbl(vTabela.Rows(x).Item("ImpNumAdi"), "")
            mNotaItem(ca).ImpNumSeq = gFunMostraTbl(vTabela.Rows(x).Item("ImpNumSeq"), "")
            mNotaItem(ca).ImpDesDI = gFunMostraTbl(vTabela.Rows(x).Item("ImpDesDI"), 0)
            mNotaItem(ca).ImpCodFab = gFunMostraTbl(vTabela.Rows(x).Item("ImpCodFab"), "")


            ' The FCP, ST and deferral values are copied as stored, with null read as 0.
            mNotaItem(ca).vAFRMM = gFunMostraTbl(vTabela.Rows(x).Item("vAFRMM"), 0)
            mNotaItem(ca).vBCFCP = gFunMostraTbl(vTabela.Rows(x).Item("vBCFCP"), 0)
            mNotaItem(ca).pFCP = gFunMostraTbl(vTabela.Rows(x).Item("pFCP"), 0)
            mNotaItem(ca).vFCP = gFunMostraTbl(vTabela.Rows(x).Item("vFCP"), 0)
            mNotaItem(ca).vBCFCPST = gFunMostraTbl(vTabela.Rows(x).Item("vBCFCPST"), 0)
            mNotaItem(ca).pFCPST = gFunMostraTbl(vTabela.Rows(x).Item("pFCPST"), 0)
            mNotaItem(ca).vFCPST = gFunMostraTbl(vTabela.Rows(x).Item("vFCPST"), 0)
            mNotaItem(ca).vBCFCPSTRet = gFunMostraTbl(vTabela.Rows(x).Item("vBCFCPSTRet"), 0)

            mNotaItem(ca).pFCPSTRet = gFunMostraTbl(vTabela.Rows(x).Item("pFCPSTRet"), 0)
            mNotaItem(ca).vFCPSTRet = gFunMostraTbl(vTabela.Rows(x).Item("vFCPSTRet"), 0)

            mNotaItem(ca).pST = gFunMostraTbl(vTabela.Rows(x).Item("pST"), 0)

            mNotaItem(ca).vICMSOp = gFunMostraTbl(vTabela.Rows(x).Item("vICMSOp"), 0)
            mNotaItem(ca).pDif = gFunMostraTbl(vTabela.Rows(x).Item("pDif"), 0)
            mNotaItem(ca).vICMSDif = gFunMostraTbl(vTabela.Rows(x).Item("vICMSDif"), 0)

            mNotaItem(ca).xPed = gFunMostraTbl(vTabela.Rows(x).Item("xPed"), "")
            mNotaItem(ca).nItemPed = gFunMostraTbl(vTabela.Rows(x).Item("nItemPed"), "")



            ' With VlrMinimo just set to 0, each row adds 0 × quantity, so mnVlrMenor stays 0
            ' through this loop.
            mnVlrMenor = mnVlrMenor + (mNotaItem(ca).VlrMinimo * gFunMostraTbl(vTabela.Rows(x).Item("QTDE"), 0))


            ' Accounting history, budget, account and sub-account are copied only for ordinary
            ' notes. The four adjustment kinds leave those fields as initialised.
            If Not (mnNotFlaCpl Or mnNotFlaAju Or mnNotFlaDev Or mnNotFlaAjuICMS) Then
                mNotaItem(ca).SeqHis = gFunMostraTbl(vTabela.Rows(x).Item("SeqHis"), 0)
                mNotaItem(ca).CodHis = gFunMostraTbl(vTabela.Rows(x).Item("CodHis"), "")
                mNotaItem(ca).DesHis = gFunMostraTbl(vTabela.Rows(x).Item("DesHis"), "")
                mNotaItem(ca).SeqBdg = gFunMostraTbl(vTabela.Rows(x).Item("SeqBdg"), 0)
                mNotaItem(ca).CodBdg = gFunMostraTbl(vTabela.Rows(x).Item("CodBdg"), "")
                mNotaItem(ca).DesBdg = gFunMostraTbl(vTabela.Rows(x).Item("DesBdg"), "")
                mNotaItem(ca).SeqCtb = gFunMostraTbl(vTabela.Rows(x).Item("SeqCta"), 0)
                mNotaItem(ca).CodCtb = gFunMostraTbl(vTabela.Rows(x).Item("CodCta"), "")
                mNotaItem(ca).DesCtb = gFunMostraTbl(vTabela.Rows(x).Item("DesCta"), "")
                mNotaItem(ca).SeqSub = gFunMostraTbl(vTabela.Rows(x).Item("SeqSub"), 0)
                mNotaItem(ca).CodSub = gFunMostraTbl(vTabela.Rows(x).Item("CodSub"), "")
                mNotaItem(ca).DesSub = gFunMostraTbl(vTabela.Rows(x).Item("DesSub"), "")

                ' Hab is the text of 1 minus the accounting flag: "0" when the entry is editable
                ' or absent, since null defaults to 1, and "1" when it is already accounted. For
                ' remittance CFOPs it is always "0".
                mNotaItem(ca).Hab = Trim((1 - gFunMostraTbl(vTabela.Rows(x).Item("FlaCtbAlt"), 1)))

            End If

            'dFac7 - Ínicio
            vGrupoTrib = mFunGetCST(mNotaItem(ca).SitTrib)
            ' The CFOP entry is looked up by CST group and code. A result below 0 means no entry,
            ' and that item is not added to the invoice-eligible total.
            vCFO_Seq = CFO_mFunSeek(vGrupoTrib, mNotaItem(ca).CodCfo)

            ' The ICMS cell looks editable only for a product row where mFunTemIcms reports ICMS
            ' for this row. Services and products without ICMS get the grey control colour.
            If mNotaItem(ca).FlaServ = 0 Then
                If mFunTemIcms(ca) Then
                    sprItens(mColICM, ca).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                Else
                    sprItens(mColICM, ca).Style.BackColor = System.Drawing.SystemColors.Control
                End If
            Else
                sprItens(mColICM, ca).Style.BackColor = System.Drawing.SystemColors.Control
            End If

            'dFac7 - Fim

            mnVlrTotal = mnVlrTotal + gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0)

            ' The NF-e total skips rows flagged FlaNaoTot, while mnVlrTotal adds every row. For
            ' items of 100, 200 and 50 with the 50 flagged, mnVlrTotal is 350 and mnVlrTotalNFe is
            ' 300.
            If gFunMostraTbl(vTabela.Rows(x).Item("FlaNaoTot"), 0) = 0 Then
                mnVlrTotalNFe = mnVlrTotalNFe + gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0)
            End If

            ' Only items whose CFOP entry exists and is not marked FlaNaoFat add to
            ' mnVlrFaturaItem, the basis of the computed invoice value.
            If vCFO_Seq >= 0 Then
                If Not msCodCFOP(vCFO_Seq).FlaNaoFat Then
                    mnVlrFaturaItem = mnVlrFaturaItem + gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0)
                End If
            End If

            ' A complement keeps both the original item's values and its own, and SeqHis is stored
            ' as SeqRegDev. This branch does not add to the product, service, ST or IPI
            ' accumulators.
            If mnNotFlaCpl = True Then
                ' The "Old" columns exist only in complement queries. Reading them outside this
                ' branch would fail because the columns are absent.
                mNotaItem(ca).VlrTotalOld = gFunMostraTbl(vTabela.Rows(x).Item("VlrTotalOld"), 0)
                mNotaItem(ca).VlrBaseOld = gFunMostraTbl(vTabela.Rows(x).Item("VlrBaseOld"), 0)
                mNotaItem(ca).VlrIcmsOld = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsOld"), 0)
                mNotaItem(ca).VlrIPIOld = gFunMostraTbl(vTabela.Rows(x).Item("VlrIpiOld"), 0)

                mNotaItem(ca).VlrBaseSubOld = gFunMostraTbl(vTabela.Rows(x).Item("VlrBaseSubOld"), 0)
                mNotaItem(ca).VlrIcmsSubOld = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsSubOld"), 0)
                mNotaItem(ca).VlrIPI = gFunMostraTbl(vTabela.Rows(x).Item("VlrIPI"), 0)

                mNotaItem(ca).SeqRegDev = gFunMostraTbl(vTabela.Rows(x).Item("SeqHis"), 0)

                mNotaItem(ca).VlrBaseSub = gFunMostraTbl(vTabela.Rows(x).Item("VlrBaseSub"), 0)
                mNotaItem(ca).VlrIcmsSub = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsSub"), 0)
                mNotaItem(ca).VlrBase = gFunMostraTbl(vTabela.Rows(x).Item("VlrBase"), 0)

                ' The hand-edit flags are kept per item so automatic recalculation can leave
                ' edited values alone.
                mNotaItem(ca).FlaBasAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaBasAlt"), 0)
                mNotaItem(ca).FlaICMSAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaICMSAlt"), 0)
                mNotaItem(ca).FlaBasSTAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaBasSTAlt"), 0)
                mNotaItem(ca).FlaICMSSTAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaICMSSTAlt"), 0)
                mNotaItem(ca).FlaAliICMSEstAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaAliICMSEstAlt"), 0)
                mNotaItem(ca).FlaAliICMSOutAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaAliICMSOutAlt"), 0)

                mNotaItem(ca).VlrICms = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcms"), 0)
            Else
                ' Products keep their ST, destination-UF and import values and add to the product
                ' totals. Services are counted separately.
                If mNotaItem(ca).FlaServ = 0 Then

                    ' A null MVA is stored as -1 and FlaMVAPro is set True for every product row.
                    mNotaItem(ca).VlrMVA = gFunMostraTbl(vTabela.Rows(x).Item("VlrMVA"), -1)
                    mNotaItem(ca).FlaMVAPro = True
                    mNotaItem(ca).VlrBaseSub = gFunMostraTbl(vTabela.Rows(x).Item("VlrBaseSub"), 0)
                    mNotaItem(ca).VlrIcmsSub = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsSub"), 0)
                    mNotaItem(ca).VlrBaseSubCpa = gFunMostraTbl(vTabela.Rows(x).Item("VlrBaseSubCpa"), 0)
                    mNotaItem(ca).VlrIcmsSubCpa = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcmsSubCpa"), 0)

                    mNotaItem(ca).vBCUFDest = gFunMostraTbl(vTabela.Rows(x).Item("vBCUFDest"), 0)
                    mNotaItem(ca).pFCPUFDest = gFunMostraTbl(vTabela.Rows(x).Item("pFCPUFDest"), 0)
                    mNotaItem(ca).pICMSUFDest = gFunMostraTbl(vTabela.Rows(x).Item("pICMSUFDest"), 0)
                    mNotaItem(ca).pICMSInter = gFunMostraTbl(vTabela.Rows(x).Item("pICMSInter"), 0)
                    mNotaItem(ca).pICMSInterPart = gFunMostraTbl(vTabela.Rows(x).Item("pICMSInterPart"), 0)
                    mNotaItem(ca).vFCPUFDest = gFunMostraTbl(vTabela.Rows(x).Item("vFCPUFDest"), 0)
                    mNotaItem(ca).vICMSUFDest = gFunMostraTbl(vTabela.Rows(x).Item("vICMSUFDest"), 0)
                    mNotaItem(ca).vICMSUFRemet = gFunMostraTbl(vTabela.Rows(x).Item("vICMSUFRemet"), 0)

                    ' The ICMS base and its hand-edit flags are copied in the same way as in the
                    ' complement branch.
                    mNotaItem(ca).VlrBase = gFunMostraTbl(vTabela.Rows(x).Item("VlrBase"), 0)

                    mNotaItem(ca).FlaBasAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaBasAlt"), 0)
                    mNotaItem(ca).FlaICMSAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaICMSAlt"), 0)
                    mNotaItem(ca).FlaBasSTAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaBasSTAlt"), 0)
                    mNotaItem(ca).FlaICMSSTAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaICMSSTAlt"), 0)
                    mNotaItem(ca).FlaAliICMSEstAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaAliICMSEstAlt"), 0)
                    mNotaItem(ca).FlaAliICMSOutAlt = gFunMostraTbl(vTabela.Rows(x).Item("FlaAliICMSOutAlt"), 0)

                    mNotaItem(ca).VlrICms = gFunMostraTbl(vTabela.Rows(x).Item("VlrIcms"), 0)
                    mNotaItem(ca).AliII = gFunMostraTbl(vTabela.Rows(x).Item("AliII"), 0)
                    mNotaItem(ca).VlrII = gFunMostraTbl(vTabela.Rows(x).Item("VlrII"), 0)
                    ' The product total adds only non-service rows. mnVlrTotal above adds
                    ' everything.
                    mnVlrProduto = mnVlrProduto + gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0)

                    ' ST, import tax and ST-on-purchase totals are rebuilt item by item, replacing
                    ' the header values read earlier.
                    mnVlrBaseICMSSub = mnVlrBaseICMSSub + mNotaItem(ca).VlrBaseSub
                    mnVlrICMSSub = mnVlrICMSSub + mNotaItem(ca).VlrIcmsSub
                    mnVlrII = mnVlrII + mNotaItem(ca).VlrII
                    mnVlrBaseICMSSubCpa = mnVlrBaseICMSSubCpa + mNotaItem(ca).VlrBaseSubCpa
                    mnVlrICMSSubCpa = mnVlrICMSSubCpa + mNotaItem(ca).VlrIcmsSubCpa
                    ' Item IPI is total × rate / 100 rounded to cents, for example 250 at 5
                    ' percent adds 12.50.
                    mnVlrIPIItem = mnVlrIPIItem + Round((gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0) * mNotaItem(x).AliIPI) / 100, 2)
                Else
                    ' Services carry no ST base and the MVA sentinel -1. Their totals and
                    ' discounts go to the service accumulators.
                    mNotaItem(ca).VlrBaseSub = 0
                    mNotaItem(ca).VlrMVA = -1
                    ' mnVlrServico becomes the invoice value for remittance CFOPs further down.
                    mnVlrServico = mnVlrServico + gFunMostraTbl(vTabela.Rows(x).Item("VlrTotal"), 0)
                    mnVlrDescServ = mnVlrDescServ + mNotaItem(ca).VlrDesconto
                End If
            End If
            ' Export details are fetched only for items whose subquery count is positive.
            If gFunMostraTbl(vTabela.Rows(x).Item("QtdExp"), 0) > 0 Then
                Dim vTabela_Exp As SqlClient.SqlDataReader = Nothing
                ' A separate connection is opened and closed for each such item.
                Dim vCn_Exp As New SqlClient.SqlConnection
                Dim vSQL_Exp As String
                ' If this connection fails, the load stops: the table is released, the main
                ' connection closed and the grid shown again with the rows added so far.
                Try
                    vCn_Exp = New SqlClient.SqlConnection(gConnectSys)
                    vCn_Exp.Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    vTabela.Dispose()
                    Cn.Close()
                    sprItens.Visible = True
                    Exit Sub
                End Try
                ' The item SeqReg ties the detail rows to this item.
                vSQL_Exp = "SELECT * FROM StMovItemVda_Exp WHERE SeqReg = " & Trim(gFunMostraTbl(vTabela.Rows(x).Item("SeqReg"), 0))
                If gSubOpenDynaset(vCn_Exp, vSQL_Exp, vTabela_Exp, 0) Then
                    Do While vTabela_Exp.Read
                        ' The array grows by one and the slot just below the new upper bound is
                        ' filled, which keeps the last slot as a spare. Starting from the single
                        ' slot 0, the first row resizes to upper bound 1 and fills slot 0.
                        ReDim Preserve mNotaItem_Exp(UBound(mNotaItem_Exp) + 1)
                        vLinha = UBound(mNotaItem_Exp) - 1
                        ' vRow links each export detail to its grid row.
                        mNotaItem_Exp(vLinha).vRow = ca
                        mNotaItem_Exp(vLinha).nDraw = gFunMostra(vTabela_Exp, "nDraw", "")
                        mNotaItem_Exp(vLinha).nRE = gFunMostra(vTabela_Exp, "nRE", "")
                        mNotaItem_Exp(vLinha).chNFe = gFunMostra(vTabela_Exp, "chNFe", "")
                        mNotaItem_Exp(vLinha).qExport = gFunMostra(vTabela_Exp, "qExport", 0)
                    Loop
                    vTabela_Exp.Close()
                End If
                ' The item's connection is closed after its detail rows are read.
                vCn_Exp.Close()
            End If
        Next

        ' The item table is released once every row has been copied into the grid and mNotaItem.
        vTabela.Dispose()

        sprItens.Visible = True
        ' The note type is applied after the grid is filled, and the combo stays disabled.
        cboTipNot.SelectedIndex = vTipoNot

        ' Component rows: items with a non-zero CodMovSeq on the same note, excluding the
        ' gParCodigoMaterialNovo code, read into mNotaItemComp rather than the grid.
        vSql = ""
        vSql = vSql & "" & vbCrLf
        vSql = vSql & "    SELECT " & vbCrLf
        vSql = vSql & "       StMovItemVda.SeqOrdDoc , " & vbCrLf
        vSql = vSql & "       StMovItemVda.CodMat , " & vbCrLf
        vSql = vSql & "       StMovItemVda.CodMovSeq , " & vbCrLf
        vSql = vSql & "       stCadPro.CodInt     , " & vbCrLf
        vSql = vSql & "       StTabQtde.DesVar    , " & vbCrLf
        vSql = vSql & "       StMovItemVda.CodVar ,"
        vSql = vSql & "       StMovItemVda.CodSeqInc , " & vbCrLf
        vSql = vSql & "       StMovItemVda.VlrUnit     as VlrUnit, " & vbCrLf
        vSql = vSql & "       StMovItemVda.VlrTotal    as VlrTotal, " & vbCrLf
        vSql = vSql & "       StMovItemVda.Descricao   as Descricao, " & vbCrLf
        vSql = vSql & "       stCadPro.CodFam          as CodFam, " & vbCrLf
        vSql = vSql & "       stCadPro.UN              as UN, " & vbCrLf
        vSql = vSql & "       StCadPro.FlaNaoMov       as FlaNaoMov, " & vbCrLf
        vSql = vSql & "       StMovItemVda.QtdePai     as QtdePai, " & vbCrLf
        vSql = vSql & "       StMovItemVda.QtdeComp    as QtdeComp, " & vbCrLf
        vSql = vSql & "       StMovItemVda.Qtde        as Qtde " & vbCrLf
        vSql = vSql & "FROM StMovItemVda " & vbCrLf
        vSql = vSql & "   LEFT JOIN stCadPro " & vbCrLf
        vSql = vSql & "     ON stCadPro.CodPrd = StMovItemVda.CodMat " & vbCrLf
        vSql = vSql & "   LEFT JOIN StTabQtde " & vbCrLf
        vSql = vSql & "     ON StTabQtde.SeqEmp =  StMovItemVda.SeqEmp AND " & vbCrLf
        vSql = vSql & "        StTabQtde.SeqLoj =  StMovItemVda.CodLoj AND " & vbCrLf
        vSql = vSql & "        StTabQtde.CodPrd =  StMovItemVda.CodMat AND " & vbCrLf
        vSql = vSql & "        StTabQtde.CodVar =  StMovItemVda.CodVar " & vbCrLf
        vSql = vSql & "WHERE " & vbCrLf
        vSql = vSql & "   StMovItemVda.TipMov       = 'VEND' AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.SeqEmp       = " & Str(mnSeqEmp) & " AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodLoj       = " & Str(mnCodLoj) & " AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMov       = " & Str(mnCodDoc) & " AND " & vbCrLf
        vSql = vSql & "   COALESCE(StMovItemVda.CodMovSeq, 0) <> 0 AND " & vbCrLf
        vSql = vSql & "   StMovItemVda.CodMat       <> '" & Trim(Replace(gParCodigoMaterialNovo, "'", "''")) & "' "
        ' mNotaItemComp is reset only when this query runs. If it fails, the components of the
        ' previous note stay in the array.
        If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
            ReDim mNotaItemComp(0)
            Do While vPrn.Read()
                ' Same growth pattern as the export array: each row fills the slot just below the
                ' new upper bound, leaving one spare.
                ReDim Preserve mNotaItemComp(UBound(mNotaItemComp) + 1)
                mNotaItemComp(UBound(mNotaItemComp) - 1).CodPrd = gFunMostra(vPrn, "CodMat", "")
                mNotaItemComp(UBound(mNotaItemComp) - 1).CodVar = gFunMostra(vPrn, "CodVar", "")
                mNotaItemComp(UBound(mNotaItemComp) - 1).CodSeqInc = gFunMostra(vPrn, "CodSeqInc", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).CodInt = gFunMostra(vPrn, "CodInt", "")
                mNotaItemComp(UBound(mNotaItemComp) - 1).CodFam = gFunMostra(vPrn, "CodFam", "")
                mNotaItemComp(UBound(mNotaItemComp) - 1).CodMovSeq = gFunMostra(vPrn, "CodMovSeq", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).Descricao = gFunMostra(vPrn, "DESCRICAO", "")
                mNotaItemComp(UBound(mNotaItemComp) - 1).Un = gFunMostra(vPrn, "UN", "")
                mNotaItemComp(UBound(mNotaItemComp) - 1).QtdePai = gFunMostra(vPrn, "QtdePai", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).QtdeComp = gFunMostra(vPrn, "QtdeComp", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).Qtde = gFunMostra(vPrn, "Qtde", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).VlrVenda = gFunMostra(vPrn, "VlrUnit", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).VlrTotal = gFunMostra(vPrn, "VlrTotal", 0)
                mNotaItemComp(UBound(mNotaItemComp) - 1).FlaNaoMov = gFunMostra(vPrn, "FlaNaoMov", 0)

            Loop
            vPrn.Close()
        End If
        ' mFunVerificaCobr runs after items and totals are loaded and before the invoice value is
        ' derived.
        mFunVerificaCobr()
        ' A cancelled note keeps its stored invoice value. For an active note, a stored value of 0
        ' is replaced by a computed one.
        If Not mFlaCanc Then
            If mnVlrFatura = 0 Then
                ' Remittance CFOPs invoice only the services. Otherwise the value is the eligible
                ' item total rounded to cents, plus freight, insurance, other charges, IPI and ST,
                ' minus the discount box. For example 1000 + 50 + 0 + 0 + 30 + 0 − 20 gives 1060.
                If mnCFOFlaRem Then
                    mnVlrFatura = mnVlrServico
                Else
                    mnVlrFatura = Round(mnVlrFaturaItem, 2) + txtVlrFrete.Value + txtVlrSeguro.Value + txtVlrOutros.Value + txtVlrIPI.Value + txtVlrICMSSub.Value - txtVlrDesc.Value
                End If
            End If
        End If

        ' Only a stored note loads its existing installments. A copy gets a single fresh
        ' installment in the Else branch.
        If Not vFlaCopia Then
            ' With an order link, gParOrcaVenda other than 2, and either no multi-note mode
            ' (gParNFeMult 0) or a single order (mnCodMovOrcArr upper bound 0), the installments
            ' come from the order's receivable.
            If vCodMovOrc <> 0 And gParOrcaVenda <> 2 And (gParNFeMult = 0 Or UBound(mnCodMovOrcArr) = 0) Then
                ' Seven-digit padding of the order SeqReg, for example 123 gives "PV0000123".
                vCodRec = "PV" & Format(vCodMovOrc, "0000000")
                vSql = ""
                vSql = vSql & "SELECT " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.CodMov, " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.CodSeq, " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.Data, " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.Valor, " & vbCrLf
                vSql = vSql & "   '' AS CodCheque, " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.FlaTipo , " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.DtaDep " & vbCrLf
                vSql = vSql & "FROM " & vbCrLf
                vSql = vSql & "   FinOprRecCobr " & vbCrLf
                vSql = vSql & "WHERE " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.SeqEmp = " & Str(mnSeqEmpOrc) & " AND " & vbCrLf
                vSql = vSql & "   FinOprRecCobr.CodLoj = " & Str(mnCodLojOrc) & " AND " & vbCrLf
                ' Suffix "1" selects the collection rows of the order receivable.
                vSql = vSql & "   FinOprRecCobr.CodRec = '" & vCodRec & "1' " & vbCrLf
                ' Cheques are merged in as type 1 with CodMov 0, ordered with the collections by
                ' CodSeq.
                vSql = vSql & "UNION " & vbCrLf
                vSql = vSql & "SELECT " & vbCrLf
                vSql = vSql & "   0 AS CodMov, " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.CodSeq, " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.Data, " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.Valor, " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.CodCheque, " & vbCrLf
                vSql = vSql & "   1 AS FlaTipo, " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.DtaDep " & vbCrLf
                vSql = vSql & "FROM " & vbCrLf
                vSql = vSql & "   FinOprRecCheque " & vbCrLf
                vSql = vSql & "WHERE " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.SeqEmp = " & Str(mnSeqEmpOrc) & " AND " & vbCrLf
                vSql = vSql & "   FinOprRecCheque.CodLoj = " & Str(mnCodLojOrc) & " AND " & vbCrLf
                ' Suffix "2" selects the cheque rows of the same receivable.
                vSql = vSql & "   FinOprRecCheque.CodRec = '" & vCodRec & "2' " & vbCrLf
                vSql = vSql & "ORDER BY " & vbCrLf
                vSql = vSql & "   CodSeq "

                ' The grid is cleared only when the query runs, so a failed query leaves the
                ' previous installments on screen.
                If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                    sprFatura.Rows.Clear()
                    'Ajeita as datas
                    Do While vPrn.Read()
                        sprFatura.Rows.Add()
                        ca = sprFatura.Rows.Count - 1
                        ' Column 0 holds the days from the reference date to the due date, for
                        ' example a due date 30 days after vDtaEnt shows 30.
                        sprFatura.Rows(ca).Cells(0).Value = DateDiff("d", vDtaEnt.Date, gFunMostra(vPrn, "Data", ""))
                        sprFatura.Rows(ca).Cells(1).Value = Format(gFunMostra(vPrn, "Data", ""), "dd/MM/yyyy")
                        sprFatura.Rows(ca).Cells(2).Value = Format(gFunMostra(vPrn, "Valor", 0), "#,##0.00")
                        ' FlaTipo 1 takes the first text of cboTipFat, 2 the third, and any other
                        ' value the second.
                        If gFunMostra(vPrn, "FlaTipo", 0) = 1 Then
                            sprFatura.Rows(ca).Cells(3).Value = cboTipFat.Items(0).ToString
                        ElseIf gFunMostra(vPrn, "FlaTipo", 0) = 2 Then
                            sprFatura.Rows(ca).Cells(3).Value = cboTipFat.Items(2).ToString
                        Else
                            sprFatura.Rows(ca).Cells(3).Value = cboTipFat.Items(1).ToString
                        End If
                        ' Column 4 keeps the raw amount for calculations, while column 2 holds the
                        ' formatted text.
                        sprFatura.Rows(ca).Cells(4).Value = gFunMostra(vPrn, "Valor", 0)
                        vTotalFat = vTotalFat + gFunMostra(vPrn, "Valor", 0)
                        ' Type and movement code are stored as text through Str, with its leading
                        ' space.
                        sprFatura.Rows(ca).Cells(6).Value = Str(gFunMostra(vPrn, "FlaTipo", 0))
                        sprFatura.Rows(ca).Cells(7).Value = Str(gFunMostra(vPrn, "CodMov", 0))
                        'dFat5
                        If VarType(vPrn("DtaDep")) <> vbNull Then
                            ' A deposited installment is marked in column 8 and raises vqtdParcela
                            ' to its row number plus one, so rows 0 and 2 deposited give 3.
                            sprFatura.Rows(ca).Cells(8).Value = Trim(1)
                            vqtdParcela = ca + 1
                        End If
                        'dFat5
                    Loop
                    vPrn.Close()
                End If

            Else
                ' With gParOrcaVenda 0 the installments come from the note's own receivable. Any
                ' other value reads them from StMovFatura.
                If gParOrcaVenda = 0 Then
                    vSql = ""
                    vSql = vSql & "SELECT " & vbCrLf
                    vSql = vSql & "   CodRec " & vbCrLf
                    vSql = vSql & "FROM " & vbCrLf
                    vSql = vSql & "   FinOprRecibo " & vbCrLf
                    vSql = vSql & "WHERE " & vbCrLf
                    vSql = vSql & "   SeqEmp = " & Str(mnSeqEmp) & " AND " & vbCrLf
                    vSql = vSql & "   CodLoj = " & Str(mnCodLoj) & " AND " & vbCrLf
                    ' The receivable code is first searched as "NF" plus the note SeqReg padded to
                    ' eight digits, for example 42 gives "NF00000042".
                    vSql = vSql & "   CodRec = 'NF" & Format(mnSeqReg, "00000000") & "' "
                    If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                        If vPrn.Read() Then
                            ' The first lookup found the receivable, so its code is used directly.
                            mnCodRec = "NF" & Format(mnSeqReg, "00000000")
                            vPrn.Close()
                        Else
                            ' The fallback looks for "NF" plus the printed note number. If that is
                            ' not found either, the SeqReg-based code is used, even though no
                            ' receivable exists under it yet.
                            vPrn.Close()
                            vSql = ""
                            vSql = vSql & "SELECT " & vbCrLf
                            vSql = vSql & "   CodRec " & vbCrLf
                            vSql = vSql & "FROM " & vbCrLf
                            vSql = vSql & "   FinOprRecibo " & vbCrLf
                            vSql = vSql & "WHERE " & vbCrLf
                            vSql = vSql & "   SeqEmp = " & Str(mnSeqEmp) & " AND " & vbCrLf
                            vSql = vSql & "   CodLoj = " & Str(mnCodLoj) & " AND " & vbCrLf
                            ' Quotes in the typed note number are doubled before it is placed in
                            ' the SQL literal.
                            vSql = vSql & "   CodRec = 'NF" & Replace(txtCodNot.Text, "'", "''") & "' "
                            If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                                If vPrn.Read() Then
                                    mnCodRec = gFunMostra(vPrn, "CodRec", "NF" & Format(mnSeqReg, "00000000"))
                                Else
                                    mnCodRec = "NF" & Format(mnSeqReg, "00000000")
                                End If
                                vPrn.Close()
                            End If
                        End If
                    End If
                    ' Collection rows of the receivable are read with their accounting state
                    ' (SysMovItem 'COBP') and payment link (SysMovItem 'CODP'), ordered by due
                    ' date.
                    vSql = ""
                    vSql = vSql & "SELECT " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.CodMov, " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.Data, " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.Valor, " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.SeuNum, " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.FlaTipo, " & vbCrLf
                    ' CodMovPag is non-zero only when a payment entry exists for the collection.
                    vSql = vSql & "   SysMovItemPag.CodMov AS CodMovPag, " & vbCrLf
                    vSql = vSql & "   SysMovItem.FlaCtbAlt " & vbCrLf
                    vSql = vSql & "FROM " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr " & vbCrLf
                    vSql = vSql & "   LEFT JOIN SysMovItem " & vbCrLf
                    vSql = vSql & "     ON " & vbCrLf
                    vSql = vSql & "        ( " & vbCrLf
                    vSql = vSql & "        SysMovItem.TipMov = 'COBP' AND " & vbCrLf
                    vSql = vSql & "        SysMovItem.CodMov = FinOprRecCobr.CodMov " & vbCrLf
                    vSql = vSql & "        )         " & vbCrLf
                    vSql = vSql & "   LEFT JOIN SysMovItem SysMovItemPag " & vbCrLf
                    vSql = vSql & "     ON " & vbCrLf
                    vSql = vSql & "        SysMovItemPag.TipMov = 'CODP' AND " & vbCrLf
                    vSql = vSql & "        SysMovItemPag.CodMov = FinOprRecCobr.CodMov " & vbCrLf
                    vSql = vSql & "WHERE " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.SeqEmp = " & Str(mnSeqEmp) & " AND " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.CodLoj = " & Str(mnCodLoj) & " AND " & vbCrLf
                    vSql = vSql & "   FinOprRecCobr.CodRec = '" & Replace(mnCodRec, "'", "''") & "' " & vbCrLf
                    vSql = vSql & "ORDER BY " & vbCrLf
                    vSql = vSql & "   Data "
                Else
                    ' Without financial integration, installments come from StMovFatura by note
                    ' SeqReg. NULL payment and accounting columns keep the UNION-free shape the
                    ' loop expects and make every row unlocked.
                    vSql = ""
                    vSql = vSql & "SELECT " & vbCrLf
                    vSql = vSql & "   0 AS CodMov, " & vbCrLf
                    vSql = vSql & "   StMovFatura.Data, " & vbCrLf
                    vSql = vSql & "   StMovFatura.Valor, " & vbCrLf
                    vSql = vSql & "   StMovFatura.SeuNum, " & vbCrLf
                    vSql = vSql & "   StMovFatura.FlaTipo, " & vbCrLf
                    vSql = vSql & "   NULL AS CodMovPag, " & vbCrLf
                    vSql = vSql & "   NULL AS FlaCtbAlt " & vbCrLf
                    vSql = vSql & "FROM " & vbCrLf
                    vSql = vSql & "   StMovFatura " & vbCrLf
                    vSql = vSql & "WHERE " & vbCrLf
                    vSql = vSql & "   SeqNot = " & Trim(vSeqReg) & " " & vbCrLf
                    vSql = vSql & "ORDER BY " & vbCrLf
                    vSql = vSql & "   CodSeq "
                End If
                ' One loop serves both sources, because the two queries expose the same column
                ' names.
                If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                    sprFatura.Rows.Clear()
                    Do While vPrn.Read()
                        sprFatura.Rows.Add()
                        ca = sprFatura.Rows.Count - 1
                        sprFatura.Rows(ca).Cells(0).Value = DateDiff("d", vDtaEnt.Date, gFunMostra(vPrn, "Data", ""))
                        sprFatura.Rows(ca).Cells(1).Value = Format(gFunMostra(vPrn, "Data", ""), "dd/MM/yyyy")
                        sprFatura.Rows(ca).Cells(2).Value = Format(gFunMostra(vPrn, "Valor", 0), "#,##0.00")
                        If gFunMostra(vPrn, "FlaTipo", 0) = 1 Then
                            sprFatura.Rows(ca).Cells(3).Value = cboTipFat.Items(0).ToString
                        ElseIf gFunMostra(vPrn, "FlaTipo", 0) = 2 Then
                            sprFatura.Rows(ca).Cells(3).Value = cboTipFat.Items(2).ToString
                        Else
                            sprFatura.Rows(ca).Cells(3).Value = cboTipFat.Items(1).ToString
                        End If
                        sprFatura.Rows(ca).Cells(4).Value = gFunMostra(vPrn, "Valor", 0)
                        vTotalFat = vTotalFat + gFunMostra(vPrn, "Valor", 0)
                        sprFatura.Rows(ca).Cells(6).Value = Str(gFunMostra(vPrn, "FlaTipo", 0))
                        sprFatura.Rows(ca).Cells(7).Value = Str(gFunMostra(vPrn, "CodMov", 0))
                        ' An installment is locked when it was paid or already accounted, that is
                        ' FlaCtbAlt 0. A null flag defaults to 1 and does not lock it.
                        If gFunMostra(vPrn, "CodMovPag", 0) <> 0 Then
                            sprFatura.Rows(ca).Cells(8).Value = Trim(1)
                            vqtdParcela = ca + 1
                        Else
                            If gFunMostra(vPrn, "FlaCtbAlt", 1) = 0 Then
                                sprFatura.Rows(ca).Cells(8).Value = Trim(1)
                                vqtdParcela = ca + 1
                            End If
                        End If
                    Loop
                    vPrn.Close()
                End If
            End If
            ' At least one installment is always required.
            If vqtdParcela < 1 Then vqtdParcela = 1
            ' "NaoProcura" marks the quantity changes below as coming from the load. The Tag is
            ' cleared once they are done.
            txtQtdParc.Tag = "NaoProcura"
            ' A complement note may have no installments, so its minimum is 0. Other notes cannot
            ' go below the last locked installment.
            If mnNotFlaCpl = True Then
                txtQtdParc.Minimum = 0
            Else
                txtQtdParc.Minimum = vqtdParcela
            End If
            ' The value is set only when the grid row count is not below the minimum, since a
            ' NumericUpDown rejects a value under its Minimum with an exception.
            If sprFatura.Rows.Count >= txtQtdParc.Minimum Then
                txtQtdParc.Value = sprFatura.Rows.Count
            End If
            txtQtdParc.Tag = ""
            ' The Tag keeps the unformatted total through Str for later comparison.
            txtTotalFat.Value = Format(vTotalFat, "#,##0.00")
            txtTotalFat.Tag = Str(vTotalFat)
            ' The stored header discount reaches the screen only here, after the installments.
            txtVlrDesc.Value = vVlrDes
        Else
            ' A copy recalculates its totals and starts with a single empty installment.
            mSubRecalculoTotal()
            txtQtdParc.Tag = "NaoProcura"
            ' Setting RowCount to 0 and then 1 leaves exactly one fresh row.
            sprFatura.RowCount = 0
            sprFatura.RowCount = 1
            txtQtdParc.Value = 1
            txtQtdParc.Tag = ""
            ' FAT_mSubAcertaValorSpread runs after the copy's single installment row is set up.
            FAT_mSubAcertaValorSpread()
        End If

        ' Except for complement and adjust notes, the gross value shown is the NF-e item total
        ' from the loop rather than the stored header value.
        If Not mnNotFlaCpl And Not mnNotFlaAju Then
            sayVlrBruto.Value = mnVlrTotalNFe
        End If
        ' The service value always comes from the item loop.
        sayVlrServico.Value = mnVlrServico
        txtQtdTotal.Value = vQtdTotal
        ' With gParFreteQtd set, the freight volume count follows the total item quantity.
        If gParFreteQtd <> 0 Then
            txtFreQtd.Value = vQtdTotal
        End If


        ' The invoice value is derived again by the same rules, now for stored and copied notes
        ' alike. A complement keeps the value it already had.
        If mnCFOFlaRem Then
            mnVlrFatura = mnVlrServico
        Else
            If mnNotFlaCpl = False Then mnVlrFatura = Round(mnVlrFaturaItem, 2) + txtVlrFrete.Value + txtVlrSeguro.Value + txtVlrOutros.Value + txtVlrIPI.Value + txtVlrICMSSub.Value - txtVlrDesc.Value
        End If
        ' The financial discount is invoice × percentage / 100, rounded to cents. Index 0 makes it
        ' negative, so 1000 at 2 percent gives -20 and a charged value of 980.
        vVlrDesFin = Round((mnVlrFatura * txtPerDesFin.Value) / 100, 2)

        If cboDesFin.SelectedIndex = 0 Then vVlrDesFin = -vVlrDesFin
        txtVlrDesFin.Value = vVlrDesFin

        ' The charged value is the invoice plus the signed discount or surcharge.
        txtVlrCobrado.Value = mnVlrFatura + txtVlrDesFin.Value

        'obsevações da natureza de operação
        txtObsNatOpe.Text = vObsNatOpe
        ' When an "Ori" text exists, it is kept as the base nature text. Otherwise the current
        ' text serves as its own base.
        If vObsNatOpeOri = "" Then
            mObsNatOper = vObsNatOpe
        Else
            mObsNatOper = vObsNatOpeOri
        End If
        ' The body observation follows the same rule as the header observation.
        txtObsNatCorp.Text = vObsNatCorp
        If vObsNatCorpOri = "" Then
            mObsNatCorp = vObsNatCorp
        Else
            mObsNatCorp = vObsNatCorpOri
        End If
        ' The nature Tag set at the start of the load is cleared here, once all nature-related
        ' fields are filled.
        txtNatOperacao.Tag = ""
        'cFac5
        If Not mnNotFlaDev Then
            ' For every note except a return, the first referenced document (SeqInc 1) fills the
            ' reference fields. Returns keep the ECF and NF-e references taken from the header.
            vSql = ""
            vSql = vSql & "SELECT " & vbCrLf
            vSql = vSql & "   * " & vbCrLf
            vSql = vSql & "FROM " & vbCrLf
            vSql = vSql & "   StMovNotaVdaNFeRef " & vbCrLf
            vSql = vSql & "WHERE " & vbCrLf
            vSql = vSql & "   SeqRegNFe = " & Str(mnSeqReg) & " AND " & vbCrLf
            ' Only SeqInc 1 is read, so a single referenced document is shown.
            vSql = vSql & "   SeqInc = 1 "
            ' If the query fails, the reference fields keep what the header step left in them.
            If gSubOpenDynaset(Cn, vSql, vPrn, 0) Then
                If vPrn.Read() Then
                    txtNFRef_0.Text = gFunMostra(vPrn, "cUF", "")
                    txtNFRef_1.Text = gFunMostra(vPrn, "AAMM", "")
                    txtNFRef_2.Text = gFunMostra(vPrn, "CodCgcCpf", "")
                    ' Fields 3 to 5 are reused for state registration, model and series,
                    ' overwriting any ECF references put there for an ECF remittance.
                    txtNFRef_3.Text = gFunMostra(vPrn, "InscEst", "")
                    txtNFRef_4.Text = gFunMostra(vPrn, "mod", "")
                    txtNFRef_5.Text = gFunMostra(vPrn, "serie", "")
                    txtNFRef_6.Text = gFunMostra(vPrn, "nNF", "")
                    txtNFRef_7.Text = gFunMostra(vPrn, "refCTe", "")
                Else
                    ' With no referenced row, fields 0 to 6 are cleared except for ECF
                    ' remittances, whose references from the header stay. Field 7 is not cleared
                    ' here.
                    If Not mnNotFlaECf Then
                        txtNFRef_0.Text = ""
                        txtNFRef_1.Text = ""
                        txtNFRef_2.Text = ""
                        txtNFRef_3.Text = ""
                        txtNFRef_4.Text = ""
                        txtNFRef_5.Text = ""
                        txtNFRef_6.Text = ""
                    End If
                End If
                vPrn.Close()
            End If
        End If

        'cFac17
        If Not vFlaCopia Then
            ' A cancelled stored note shows the banner and hides the NF-e tab.
            ' mSubHabilitaBotaoNFE is called in every branch so the NF-e buttons match the new
            ' state.
            If mFlaCanc Then
                ' The banner is moved into the header panel before it is centred in it.
                SayCancelado.Parent = pnlHeaderExt
                ' Centring uses half the free space, so a 600-pixel panel and a 200-pixel label
                ' give a left offset of 200.
                SayCancelado.Left = (pnlHeaderExt.Width - SayCancelado.Width) / 2
                SayCancelado.Top = (pnlHeaderExt.Height - SayCancelado.Height) / 2
                SayCancelado.Visible = True
                tabExtNFe.Visible = False
                mSubHabilitaBotaoNFE()
            Else
                SayCancelado.Visible = False
                tabExtNFe.Visible = True
                mSubHabilitaBotaoNFE()
            End If
        Else
            ' A copy is never shown as cancelled, since mFlaCanc was cleared for it above.
            SayCancelado.Visible = False
            tabExtNFe.Visible = True
            mSubHabilitaBotaoNFE()
        End If

        ' The main connection is closed here once all lookups are finished.
        Cn.Close()

    End Sub

#End Region

    End Class
