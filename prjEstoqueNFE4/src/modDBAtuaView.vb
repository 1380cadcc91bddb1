''' <summary>
''' Rebuilds, through ExecutaSQL, the database objects behind the accounting balance and the SPED
''' Fiscal note listing. Each of the four subs works the same way: it drops one object, assembles
''' the whole CREATE statement in a local String, and sends it in a single call.
''' mSubAtualizaViewCtb01 first calls gFunAddCampo on HIMVITEM and StMovpedVenda when those tables
''' exist, then rebuilds VwMovContabilCaixa; mSubAtualizaViewCtb02 rebuilds VwMovContabilComp.
''' mSubAtualizaProcCtb rebuilds ProcBalancoGeral, which reads one of those two views through
''' dynamic SQL, so both views must exist when the procedure runs, though not when it is created.
''' mSubAtualizaViewSPEDFISCAL rebuilds VW_NFE, and the module keeps no shared state between calls.
''' </summary>
Module modDBAtuaView

    ''' <summary>
    ''' Atualiza View de Lançamento Contábeis
    ''' </summary>
    Public Sub mSubAtualizaViewCtb01()

        Dim vSQL As String

        ' gFunAddCampo runs only for tables that gFunVerificaTable reports as present, so a
        ' database without HIMVITEM or StMovpedVenda passes these steps untouched. These calls
        ' come before On Error Resume Next, so an error raised in them still leaves the method
        ' before any view is touched. The numeric arguments are passed as they stand.
        If gFunVerificaTable(gdbsys, "HIMVITEM") = True Then
            gFunAddCampo(gdbsys, "HIMVITEM", "AliPis", 40, 4)
            gFunAddCampo(gdbsys, "HIMVITEM", "AliCofins", 40, 4)
        End If

        If gFunVerificaTable(gdbsys, "StMovpedVenda") = True Then
            gFunAddCampo(gdbsys, "StMovpedVenda", "FlaNFComp", 40, 50)
            gFunAddCampo(gdbsys, "StMovpedVenda", "FrePort", 4, 50)
            gFunAddCampo(gdbsys, "StMovpedVenda", "IndFinNFe", 4, 50)
        End If

        ' From here on, an error raised by ExecutaSQL does not stop the method. A DROP of a view
        ' that does not exist yet is passed over; a failure of the CREATE is too, but it keeps the
        ' step's version from being written (ExecutaSQL).
        On Error Resume Next

        ' CREATE VIEW must be the first statement in its batch and fails when the name already
        ' exists, so the DROP is sent in a separate ExecutaSQL call before the CREATE text is
        ' built.
        vSQL = "DROP VIEW VwMovContabilCaixa "
        Call ExecutaSQL(vSQL)

        vSQL = ""
        ' The view is one CREATE VIEW over eleven SELECTs joined by UNION. SQL Server takes column
        ' names from the first SELECT, so every later branch must list its values in the same
        ' order and number, and aliases written in later branches have no effect. UNION, not UNION
        ' ALL, merges rows that are identical in every column. ProcBalancoGeral reads SeqEmp,
        ' DtaOpr, FlaConciliado, CodMoe, the Seq/Cod/Nom groups, FlaDC, ValorPag, ValorRat and
        ' ValorIte by name, so those names must stay as they are.
        vSQL = vSQL & "CREATE VIEW VwMovContabilCaixa " & vbCrLf
        vSQL = vSQL & "AS" & vbCrLf
        vSQL = vSQL & "SELECT  " & vbCrLf
        ' First branch: payments with FlaMultiplo = 0, one row per payment. TipMov becomes CPCH
        ' when FlaMovCaixa is 1 and CPAG otherwise. CodMov and CodMovSec both carry the payment's
        ' SeqReg.
        vSQL = vSQL & " Pag.SeqEmp AS SeqEmp, CASE WHEN Pag.FlaMovCaixa = 1 THEN 'CPCH'ELSE 'CPAG'END AS TipMov, Pag.SeqReg AS CodMov, " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr,  Fin.FlaConciliado, '' AS CodMoe," & vbCrLf
        ' Every branch wraps the lookup columns in COALESCE. A missing account, sub-account,
        ' budget or history row therefore shows key 0, an empty code and '(Desconhecido)' instead
        ' of NULL. The balance groups on these columns.
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " Pag.FlaDC,  " & vbCrLf
        ' ValorPag, ValorRat and ValorIte all carry the same amount, preferring VlrTotalGeral when
        ' it is not NULL. ProcBalancoGeral's cash formula ValorPag / ValorRat * ValorIte then
        ' returns the full amount: with 300 in each, 300 / 300 * 300 = 300.
        vSQL = vSQL & " COALESCE(Pag.VlrTotalGeral, Pag.VlrTotal) AS ValorPag," & vbCrLf
        vSQL = vSQL & " COALESCE(Pag.VlrTotalGeral, Pag.VlrTotal) AS ValorRat," & vbCrLf
        vSQL = vSQL & " COALESCE(Pag.VlrTotalGeral, Pag.VlrTotal) AS ValorIte," & vbCrLf
        ' Observacao joins the trimmed Observacao with '-' and the trimmed ObsComp, but only when
        ' ObsComp is non-blank. Under SQL Server's default NULL concatenation, a NULL
        ' Fin.Observacao makes the whole text NULL.
        vSQL = vSQL & " RTRIM(Fin.Observacao) + CASE WHEN COALESCE(RTRIM(Fin.ObsComp),'') <> ''THEN + '-'+ RTRIM(Fin.ObsComp) ELSE ''END  AS Observacao,  " & vbCrLf
        vSQL = vSQL & " Fin.TipDoc AS TipDocFin, " & vbCrLf
        vSQL = vSQL & " Fin.CodDoc AS CodDocFin," & vbCrLf
        vSQL = vSQL & " Pag.SeqReg AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM  " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin" & vbCrLf
        ' Payments reach the financial movement through Pag.CodDocDep = Fin.SeqReg. These are
        ' written as LEFT JOINs, but the WHERE clause tests Pag columns. A movement with no
        ' matching payment therefore drops out, because NULL never equals 0 or 'CPAG'.
        vSQL = vSQL & " LEFT JOIN dbo.FinMovPagamento Pag ON Pag.CodDocDep = Fin.SeqReg  " & vbCrLf
        ' The account is looked up only when the payment's CodGrpCtaDB is '05'. For any other
        ' group, the COALESCEs above give SeqCta 0 and '(Desconhecido)'.
        vSQL = vSQL & " LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Pag.CodCtaDB AND Pag.CodGrpCtaDB = '05'" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = Pag.CodSubCtaDB  " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = Pag.SeqBudget   " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = Pag.SeqHis " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & " Pag.FlaMultiplo = 0 AND  " & vbCrLf
        vSQL = vSQL & " Pag.TipMov = 'CPAG'" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION  " & vbCrLf
        vSQL = vSQL & "/* +------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "   | Movimentos Financeiro - Conta Dividida" & vbCrLf
        vSQL = vSQL & "   +------------------------------------------------------------------------ */" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Second branch: payments split over several items (FlaMultiplo = 1), one row per
        ' FinMovItem, with account, sub-account, budget, history and sign taken from the item.
        ' CodMov is the item's SeqReg, and CodMovSec keeps the parent payment's SeqReg.
        vSQL = vSQL & " Pag.SeqEmp, 'CPIT' AS TipMov, PagIt.SeqReg AS CodMov," & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr, Fin.FlaConciliado, '' AS CodMoe," & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " PagIt.FlaDC, " & vbCrLf
        ' ValorPag and ValorRat both hold the payment total and ValorIte holds the item total, so
        ' the cash formula reduces to the item amount. A payment of 1000 split 600/400 gives 1000
        ' / 1000 * 600 = 600 and 1000 / 1000 * 400 = 400. The VlrTotal aliases are ignored because
        ' the first SELECT names these columns.
        vSQL = vSQL & " COALESCE(Pag.VlrTotalGeral, Pag.VlrTotal) AS VlrTotal, " & vbCrLf
        vSQL = vSQL & " COALESCE(Pag.VlrTotalGeral, Pag.VlrTotal) AS VlrTotal, " & vbCrLf
        vSQL = vSQL & " PagIt.VlrTotal AS VlrTotal, " & vbCrLf
        vSQL = vSQL & " RTRIM(PagIt.Observacao) + CASE WHEN COALESCE(RTRIM(PagIt.ObsComp),'') <> ''THEN + '-'+ RTRIM(PagIt.ObsComp) ELSE ''END  AS Observacao,  " & vbCrLf
        vSQL = vSQL & " Fin.TipDoc ," & vbCrLf
        vSQL = vSQL & " Fin.CodDoc," & vbCrLf
        vSQL = vSQL & " Pag.SeqReg AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinMovPagamento Pag ON Pag.CodDocDep = Fin.SeqReg " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinMovItem PagIt ON PagIt.SeqRegPag = Pag.SeqReg  " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = PagIt.CodCta    " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = PagIt.CodSubCta  " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = PagIt.SeqBudget " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = PagIt.SeqHis " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & " Pag.FlaMultiplo = 1 AND  " & vbCrLf
        vSQL = vSQL & " Pag.TipMov = 'CPAG' AND " & vbCrLf
        ' Items with a zero total are left out, so a split payment contributes only its nonzero
        ' parts.
        vSQL = vSQL & " PagIt.VlrTotal <> 0" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION     " & vbCrLf
        vSQL = vSQL & "/*+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & " | Movimentos de Nota de Venda" & vbCrLf
        vSQL = vSQL & " +------------------------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Third branch: receipts of sales invoices, one row per invoice item, always credited
        ' ('C'). The receipt must be an 'FDCB' movement with a collection whose CodRec starts with
        ' 'NF'.
        vSQL = vSQL & "  Vend.SeqEmp, 'VEND' as TipMov, Cobr.CodMov, " & vbCrLf
        vSQL = vSQL & "  Fin.DtaEfet, Fin.FlaConciliado, '' AS CodMoe," & vbCrLf
        vSQL = vSQL & "  COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & "  COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & "  COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & "  COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & "  'C' AS FlaDC," & vbCrLf
        ' ValorPag is the collected amount, ValorRat the sum of all the invoice's 'VEND' item
        ' totals, and ValorIte this item's total. The cash formula therefore spreads the receipt
        ' over the items by weight: 600 collected on an invoice of 1000 gives an item of 250 a
        ' share of 600 / 1000 * 250 = 150. A missing collection value counts as 0.
        vSQL = vSQL & "  COALESCE(Cobr.Valor, 0) AS ValorPag," & vbCrLf
        vSQL = vSQL & "  (SELECT SUM(A.VlrTotal) FROM dbo.stMovItemVda A " & vbCrLf
        vSQL = vSQL & "   WHERE A.TipMov = 'VEND'AND A.SeqEmp = Vend.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "      A.CodLoj = Vend.CodLoj AND A.CodMov = Vend.CodMov " & vbCrLf
        vSQL = vSQL & "   ) AS ValorRat," & vbCrLf
        vSQL = vSQL & "  Item.VlrTotal as ValorIte, " & vbCrLf
        vSQL = vSQL & "  RTRIM(Fin.Observacao) + CASE WHEN COALESCE(RTRIM(Fin.ObsComp),'') <> ''THEN + '-'+ RTRIM(Fin.ObsComp) ELSE ''END  AS Observacao," & vbCrLf
        vSQL = vSQL & "  Fin.TipDoc  ," & vbCrLf
        vSQL = vSQL & "  Fin.CodDoc  ," & vbCrLf
        vSQL = vSQL & "  Item.SeqReg AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & "   dbo.FinMovFinanceiro Fin " & vbCrLf
        ' The collection's CodDocDep text is converted to int before comparing, so leading zeros
        ' do not matter: '0000001234' matches Fin.SeqReg 1234.
        vSQL = vSQL & "   LEFT JOIN dbo.FinOprRecCobr Cobr ON CONVERT(int, Cobr.CodDocDep) = Fin.SeqReg " & vbCrLf
        ' The invoice key is read from CodRec as characters 3 to 10 converted to int, so CodRec
        ' 'NF00001234' points at StMovNotaVda.SeqReg 1234. The 'NF' prefix itself is checked in
        ' the WHERE clause below.
        vSQL = vSQL & "   LEFT JOIN dbo.StMovNotaVda Vend ON Vend.SeqReg = CONVERT(int, SUBSTRING(Cobr.CodRec,3,8))" & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.stMovItemVda Item ON Item.TipMov = 'VEND'AND Item.SeqEmp = Vend.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "             Item.CodLoj = Vend.CodLoj AND Item.CodMov = Vend.CodMov " & vbCrLf
        ' The SysMovConfigura row for 'NFVD' supplies default budget and history. Because of the
        ' COALESCE order, the item's SeqBudget and SeqHis win whenever they are set.
        vSQL = vSQL & "   LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = 'NFVD'" & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Item.SeqCodCta " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = Item.SeqCodSubCta " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = COALESCE(Item.SeqBudget , Conf.SeqBudget) " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = COALESCE(Item.SeqHis  , Conf.SeqHis) " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        ' Only collections coded 'NF' and only 'FDCB' movements qualify. These tests also drop the
        ' NULL rows that the LEFT JOINs yield for unrelated movements.
        vSQL = vSQL & "   SUBSTRING(Cobr.CodRec ,1,2) = 'NF' AND" & vbCrLf
        vSQL = vSQL & "   Fin.TipMov = 'FDCB'" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & "/*******************************************************************" & vbCrLf
        vSQL = vSQL & "   Pedido de Venda (Fatura e Cheque)" & vbCrLf
        vSQL = vSQL & "*******************************************************************/" & vbCrLf
        vSQL = vSQL & "/* Itens do Pedido */" & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Fourth branch: sales-order receipts paid by invoice (FDCB, through FinOprRecCobr) or by
        ' cheque (FDCH, through FinOprRecCheque). There is one row per order item with CodMovSeq =
        ' 0. CodMoe is fixed to 'R', which matters when the procedure filters by @CodMoe.
        vSQL = vSQL & " Ped.SeqEmp, 'PDVD' AS TipMov, Item.SeqReg as CodMov, " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr, Fin.FlaConciliado, 'R' AS CodMoe," & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " 'C' AS FlaDC," & vbCrLf
        ' ValorPag is whichever of collection value or cheque value matched. ValorRat is the order
        ' total plus VlrAcrDesFin plus VlrCtaCli, with NULL parts counted as 0. Example: order
        ' 900, VlrAcrDesFin 50, VlrCtaCli 50 and 500 received give an item of 300 a share of 500 /
        ' 1000 * 300 = 150.
        vSQL = vSQL & " COALESCE(Cobr.Valor, Cheq.Valor) AS ValorPag," & vbCrLf
        vSQL = vSQL & " COALESCE(Ped.VlrTotPed,0) + COALESCE(Ped.VlrAcrDesFin,0) + COALESCE(Ped.VlrCtaCli,0) AS ValorRat," & vbCrLf
        vSQL = vSQL & " /*Rec.VlrRec AS ValorRat, */" & vbCrLf
        vSQL = vSQL & " Item.VlrTotal as ValorIte," & vbCrLf
        ' The text starts with the order code, then the invoice's SeuNum for FDCB or the cheque
        ' number otherwise. The item description follows.
        vSQL = vSQL & " CASE " & vbCrLf
        vSQL = vSQL & "    WHEN Fin.TipMov = 'FDCB' THEN " & vbCrLf
        vSQL = vSQL & "       '[PV:'+ COALESCE(Ped.CodPed,'') + ' - Fatura:' + rtrim(COALESCE(Cobr.SeuNum,'')) + ']' + RTRIM(Item.Descricao) " & vbCrLf
        vSQL = vSQL & "    ELSE " & vbCrLf
        vSQL = vSQL & "       '[PV:'+ COALESCE(Ped.CodPed,'') + ' - Cheque:' + rtrim(COALESCE(Cheq.CodCheque,'')) + ']' + RTRIM(Item.Descricao) " & vbCrLf
        vSQL = vSQL & " END AS Observacao," & vbCrLf
        vSQL = vSQL & " Fin.TipMov AS TipDoc," & vbCrLf
        vSQL = vSQL & " Fin.CodDoc ," & vbCrLf
        vSQL = vSQL & " COALESCE(Cobr.CodMov, Cheq.CodMov) AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin" & vbCrLf
        ' Collections and cheques store CodDocDep as text left-padded with zeros to 10 characters,
        ' so Fin.SeqReg is padded the same way before comparing. SeqReg 1234 trims to '1234' (4
        ' characters), takes 10 - 4 = 6 zeros and becomes '0000001234'. The Fin.TipMov test inside
        ' each ON clause lets only one of the two joins match a given movement.
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecCobr Cobr ON Fin.TipMov = 'FDCB' and Cobr.CodDocDep = substring('000000000000000000' , 1, 10 - DATALENGTH(RTRIM(Fin.SeqReg)) ) + RTRIM(Fin.SeqReg) /*JallaNex.dbo.gFunPreencheZero(Fin.SeqReg, 10) */" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecCheque Cheq ON Fin.TipMov = 'FDCH' and Cheq.CodDocDep = substring('000000000000000000' , 1, 10 - DATALENGTH(RTRIM(Fin.SeqReg)) ) + RTRIM(Fin.SeqReg) /*JallaNex.dbo.gFunPreencheZero(Fin.SeqReg, 10)*/" & vbCrLf
        ' The receipt header is found from whichever of collection or cheque matched, by COALESCE
        ' over company, store and CodRec.
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecibo Rec ON Rec.SeqEmp = COALESCE(Cobr.SeqEmp, Cheq.SeqEmp) and " & vbCrLf
        vSQL = vSQL & "           Rec.CodLoj = COALESCE(Cobr.CodLoj, Cheq.CodLoj) and Rec.CodRec = COALESCE(Cobr.CodRec, Cheq.CodRec)" & vbCrLf
        ' Orders use a 7-digit key after the two-letter prefix: 'PV0000567' gives '0000567', which
        ' converts to 567. The 'NF' invoice branches read 8 digits instead.
        vSQL = vSQL & " LEFT JOIN dbo.StMovPedVenda Ped ON Ped.SeqReg = CONVERT(int, SUBSTRING(Rec.CodRec,3,7))" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.StMovItemPed Item ON Item.TipMov = 'VEND'AND Item.SeqEmp = Ped.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "           Item.CodLoj = Ped.CodLoj AND Item.CodMov = Ped.CodMov AND Item.CodMovSeq = 0 " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = 'PDVD'" & vbCrLf
        ' Here the account row is matched to Ped.CodLoj. Sub-account, budget and history come from
        ' the order item, with the 'PDVD' configuration as fallback for budget and history.
        vSQL = vSQL & " LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Ped.CodLoj " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = Item.SeqCodSubCta " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = COALESCE(Item.SeqBudget , Conf.SeqBudget) " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = COALESCE(Item.SeqHis  , Conf.SeqHis) " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   (Fin.TipMov = 'FDCB' or Fin.TipMov = 'FDCH') and " & vbCrLf
        vSQL = vSQL & "   SUBSTRING(Rec.CodRec ,1,2) = 'PV' " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/* IPI, Outros, Descontos, Fretes, Seguro, Conta Cliente... */   " & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Fifth branch: the extra amounts of the same orders, one row per SysMovItem of the listed
        ' types. The sign comes from the extra's SysMovCta line with TipCta 'RS', and the
        ' sub-account is fixed to 0 and '(Desconhecido)'. ValorIte is the extra's ValorMoe, so it
        ' is prorated by the same receipt-to-order-total ratio as the items.
        vSQL = vSQL & " Ped.SeqEmp, Mov.TipMov AS TipMov, mov.CodMov AS CodMov, " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr, Fin.FlaConciliado, mov.CodMoe AS CodMoe," & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " 0 AS SeqSub, '' AS CodSub, '(Desconhecido)' AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " MovCta.FlaDC AS FlaDC," & vbCrLf
        vSQL = vSQL & " COALESCE(Cobr.Valor, Cheq.Valor) AS ValorPag," & vbCrLf
        vSQL = vSQL & " COALESCE(Ped.VlrTotPed,0) + COALESCE(Ped.VlrAcrDesFin,0) + COALESCE(Ped.VlrCtaCli,0) AS ValorRat," & vbCrLf
        vSQL = vSQL & " mov.ValorMoe as ValorIte," & vbCrLf
        vSQL = vSQL & " CASE " & vbCrLf
        vSQL = vSQL & "    WHEN Fin.TipMov = 'FDCB' THEN " & vbCrLf
        vSQL = vSQL & "       '[PV:'+ COALESCE(Ped.CodPed,'') + ' - Fatura:' + rtrim(COALESCE(Cobr.SeuNum,'')) + ']' + RTRIM(mov.Descricao) " & vbCrLf
        vSQL = vSQL & "    ELSE " & vbCrLf
        vSQL = vSQL & "       '[PV:'+ COALESCE(Ped.CodPed,'') + ' - Cheque:' + rtrim(COALESCE(Cheq.CodCheque,'')) + ']' + RTRIM(mov.Descricao) " & vbCrLf
        vSQL = vSQL & " END AS Observacao," & vbCrLf
        vSQL = vSQL & " Fin.TipMov  ," & vbCrLf
        vSQL = vSQL & " Fin.CodDoc  ," & vbCrLf
        vSQL = vSQL & " COALESCE(Cobr.CodMov, Cheq.CodMov) AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecCobr Cobr ON Fin.TipMov = 'FDCB' and Cobr.CodDocDep = substring('000000000000000000' , 1, 10 - DATALENGTH(RTRIM(Fin.SeqReg)) ) + RTRIM(Fin.SeqReg) /*JallaNex.dbo.gFunPreencheZero(Fin.SeqReg, 10) */" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecCheque Cheq ON Fin.TipMov = 'FDCH' and Cheq.CodDocDep = substring('000000000000000000' , 1, 10 - DATALENGTH(RTRIM(Fin.SeqReg)) ) + RTRIM(Fin.SeqReg) /* JallaNex.dbo.gFunPreencheZero(Fin.SeqReg, 10) */" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecibo Rec ON Rec.SeqEmp = COALESCE(Cobr.SeqEmp, Cheq.SeqEmp) and " & vbCrLf
        vSQL = vSQL & "           Rec.CodLoj = COALESCE(Cobr.CodLoj, Cheq.CodLoj) and Rec.CodRec = COALESCE(Cobr.CodRec, Cheq.CodRec)" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.StMovPedVenda Ped ON Ped.SeqReg = CONVERT(int, SUBSTRING(Rec.CodRec,3,7)) " & vbCrLf
        ' An extra belongs to an order when its CodMov equals the order's SeqReg and its TipMov is
        ' one of the nine listed codes. A new kind of extra needs its code added here and in the
        ' CASH/DEP branch below.
        vSQL = vSQL & " LEFT JOIN dbo.SysMovItem Mov ON " & vbCrLf
        vSQL = vSQL & "           (Mov.TipMov = 'PDDT' OR Mov.TipMov = 'PDFT' OR Mov.TipMov = 'PDOU' OR Mov.TipMov = 'PDIP' OR " & vbCrLf
        vSQL = vSQL & "            Mov.TipMov = 'PDSG' OR Mov.TipMov = 'PDFA' OR Mov.TipMov = 'PDFD' OR Mov.TipMov = 'PVCC' OR Mov.TipMov = 'PVST') AND " & vbCrLf
        vSQL = vSQL & "            Mov.CodMov = Ped.SeqReg" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovCta MovCta ON MovCta.TipMov = Mov.TipMov and MovCta.CodMov = Mov.CodMov and MovCta.TipCta = 'RS' " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = Mov.TipMov" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Ped.CodLoj" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = Conf.SeqBudget" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = Conf.SeqHis " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   (Fin.TipMov = 'FDCB' or Fin.TipMov = 'FDCH') and " & vbCrLf
        vSQL = vSQL & "   SUBSTRING(Rec.CodRec ,1,2) = 'PV' and " & vbCrLf
        ' An order with no extra yields one Mov row of NULLs from the LEFT JOIN; this test removes
        ' it.
        vSQL = vSQL & "   Mov.TipMov is not null " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*******************************************************************" & vbCrLf
        vSQL = vSQL & "   Pedido de Venda (Deposito e Cash )" & vbCrLf
        vSQL = vSQL & "*******************************************************************/" & vbCrLf
        vSQL = vSQL & "/* Itens do Pedido */" & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Sixth branch: the same per-item rows for orders paid by 'CASH' or 'DEP' movements. The
        ' receipt is found directly by Rec.CodMov = Fin.CodMov instead of through a collection or
        ' cheque. ValorPag is the receipt's VlrRec, and CodMovSec is the movement's CodMov.
        vSQL = vSQL & " Ped.SeqEmp, 'PDVD' AS TipMov, Item.SeqReg as CodMov, " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr, Fin.FlaConciliado, 'R' AS CodMoe," & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " 'C' AS FlaDC," & vbCrLf
        vSQL = vSQL & " Rec.VlrRec AS ValorPag," & vbCrLf
        vSQL = vSQL & " COALESCE(Ped.VlrTotPed,0) + COALESCE(Ped.VlrAcrDesFin,0) + COALESCE(Ped.VlrCtaCli,0) AS ValorRat," & vbCrLf
        vSQL = vSQL & " Item.VlrTotal as ValorIte," & vbCrLf
        ' Observacao tags the order code and the movement type (CASH or DEP) before the item
        ' description.
        vSQL = vSQL & " '[PV:'+ COALESCE(Ped.CodPed,'') + ' - ' + Fin.TipMov + ' ]' + RTRIM(Item.Descricao) AS Observacao," & vbCrLf
        vSQL = vSQL & " Fin.TipMov ," & vbCrLf
        vSQL = vSQL & " Fin.CodDoc ," & vbCrLf
        vSQL = vSQL & " Fin.CodMov AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecibo Rec ON Rec.CodMov = Fin.CodMov " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.StMovPedVenda Ped ON Ped.SeqReg = CONVERT(int, SUBSTRING(Rec.CodRec,3,7))" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.StMovItemPed Item ON Item.TipMov = 'VEND'AND Item.SeqEmp = Ped.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "           Item.CodLoj = Ped.CodLoj AND Item.CodMov = Ped.CodMov AND Item.CodMovSeq = 0 " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = 'PDVD'" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Ped.CodLoj " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = Item.SeqCodSubCta " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = COALESCE(Item.SeqBudget , Conf.SeqBudget) " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = COALESCE(Item.SeqHis  , Conf.SeqHis) " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   (Fin.TipMov = 'CASH' OR Fin.TipMov = 'DEP') and " & vbCrLf
        vSQL = vSQL & "   SUBSTRING(Rec.CodRec ,1,2) = 'PV' " & vbCrLf
        vSQL = vSQL & "/* IPI, Outros, Descontos, Fretes, Seguro, Conta Cliente... */   " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Seventh branch: the extras of CASH/DEP orders. It is built like the fifth branch, but
        ' the receipt comes through Rec.CodMov and ValorPag is Rec.VlrRec.
        vSQL = vSQL & " Ped.SeqEmp, mov.TipMov AS TipMov, mov.CodMov AS CodMov, " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr, Fin.FlaConciliado, mov.CodMoe AS CodMoe," & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " 0 AS SeqSub, '' AS CodSub, '(Desconhecido)' AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " MovCta.FlaDC AS FlaDC," & vbCrLf
        vSQL = vSQL & " Rec.VlrRec AS ValorPag," & vbCrLf
        vSQL = vSQL & " COALESCE(Ped.VlrTotPed,0) + COALESCE(Ped.VlrAcrDesFin,0) + COALESCE(Ped.VlrCtaCli,0) AS ValorRat," & vbCrLf
        vSQL = vSQL & " mov.ValorMoe as ValorIte," & vbCrLf
        vSQL = vSQL & " '[PV:'+ COALESCE(Ped.CodPed,'') + ' - ' + Fin.TipMov + ']' + RTRIM(mov.Descricao) AS Observacao," & vbCrLf
        vSQL = vSQL & " Fin.TipMov  ," & vbCrLf
        vSQL = vSQL & " Fin.CodDoc  ," & vbCrLf
        vSQL = vSQL & " Fin.CodMov AS CodMovSec" & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecibo Rec ON Rec.CodMov = Fin.CodMov " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.StMovPedVenda Ped ON Ped.SeqReg = CONVERT(int, SUBSTRING(Rec.CodRec,3,7)) " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovItem Mov ON " & vbCrLf
        vSQL = vSQL & "           (Mov.TipMov = 'PDDT' OR Mov.TipMov = 'PDFT' OR Mov.TipMov = 'PDOU' OR Mov.TipMov = 'PDIP' OR " & vbCrLf
        vSQL = vSQL & "            Mov.TipMov = 'PDSG' OR Mov.TipMov = 'PDFA' OR Mov.TipMov = 'PDFD' OR Mov.TipMov = 'PVCC' OR Mov.TipMov = 'PVST') AND " & vbCrLf
        vSQL = vSQL & "            Mov.CodMov = Ped.SeqReg" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovCta MovCta ON MovCta.TipMov = Mov.TipMov and MovCta.CodMov = Mov.CodMov and MovCta.TipCta = 'RS' " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = Mov.TipMov" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Ped.CodLoj" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = Conf.SeqBudget" & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = Conf.SeqHis " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   (Fin.TipMov = 'CASH' OR Fin.TipMov = 'DEP') and " & vbCrLf
        vSQL = vSQL & "   SUBSTRING(Rec.CodRec ,1,2) = 'PV' and " & vbCrLf
        vSQL = vSQL & "   Mov.TipMov is not null    " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*'+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "  '| Movimentos de Pedido de Venda" & vbCrLf
        vSQL = vSQL & "  '|    Cartão de Crédito" & vbCrLf
        vSQL = vSQL & "  '+------------------------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Eighth branch: credit-card settlements (Fin.TipMov 'FDCV'). These columns have no
        ' aliases and take their names from the first SELECT, so only their position counts.
        ' 'PVCV' lands in TipMov, and the three values after FlaDC land in ValorPag, ValorRat and
        ' ValorIte.
        vSQL = vSQL & " Ped.SeqEmp, " & vbCrLf
        vSQL = vSQL & " 'PVCV', " & vbCrLf
        vSQL = vSQL & " CVItem.CodMov, " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet , " & vbCrLf
        vSQL = vSQL & " Fin.FlaConciliado, " & vbCrLf
        vSQL = vSQL & " '' AS CodMoe," & vbCrLf
        vSQL = vSQL & "    " & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud,COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & "" & vbCrLf
        vSQL = vSQL & " 'C'AS FlaDC," & vbCrLf
        ' ValorPag is the card receipt total, ValorRat the BorCV total, and ValorIte the card
        ' item's gross minus its fee. Example: gross 100 and fee 3 give 97; with a receipt of 970
        ' and a BorCV total of 1000, the cash formula yields 970 / 1000 * 97 = 94.09.
        vSQL = vSQL & " RecCV.VlrTotal," & vbCrLf
        vSQL = vSQL & " BorCV.VlrTotal," & vbCrLf
        vSQL = vSQL & " COALESCE(CVItem.VlrBruto,0) - COALESCE(CVItem.VlrTx,0) , " & vbCrLf
        vSQL = vSQL & " RTRIM(Fin.Observacao) + '(PV'+ COALESCE(Ped.CodPed,'') + ')'," & vbCrLf
        vSQL = vSQL & " Fin.TipMov  ," & vbCrLf
        vSQL = vSQL & " Fin.CodDoc ," & vbCrLf
        vSQL = vSQL & " Item.SeqReg " & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & "   dbo.FinMovFinanceiro Fin" & vbCrLf
        ' Card items reach the movement through CodDocDep read as int. The BorCV CodMov is then
        ' zero-padded to 10 characters to find the card receipt: CodMov 42 becomes '42' after
        ' CONVERT and RTRIM, takes 8 zeros, and reads '0000000042'.
        vSQL = vSQL & "   LEFT JOIN dbo.FinBorderoCVItem CVItem ON CONVERT(int, CVItem.CodDocDep) = Fin.SeqReg " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.FinBorderoCV BorCV ON BorCV.CodMov = CVItem.CodMovBordero " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.FinOprRecCV RecCV ON RecCV.CodDocDep = SUBSTRING('00000000000', 1, 10 - DATALENGTH(RTRIM(CONVERT(char(10),BorCV.CodMov))))+RTRIM(CONVERT(char(10),BorCV.CodMov)) " & vbCrLf
        ' The receipt's CodRec yields the order key (7 digits after the prefix). The order's
        ' CodMovSeq = 0 items supply account, sub-account, budget and history, with the 'PDVD'
        ' configuration as fallback. Unlike the earlier order branches, the account here comes
        ' from Item.SeqCodCta.
        vSQL = vSQL & "   LEFT JOIN dbo.StMovPedVenda Ped ON Ped.SeqReg = CONVERT(int, SUBSTRING(RecCV.CodRec,3,7)) " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.StMovItemPed Item ON Item.TipMov = 'VEND'AND Item.SeqEmp = Ped.SeqEmp AND Item.CodLoj = Ped.CodLoj AND " & vbCrLf
        vSQL = vSQL & "         Item.CodMov = Ped.CodMov AND Item.CodMovSeq = 0 " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = 'PDVD'" & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Item.SeqCodCta " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = Item.SeqCodSubCta " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = COALESCE(Item.SeqBudget , Conf.SeqBudget) " & vbCrLf
        vSQL = vSQL & "   LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = COALESCE(Item.SeqHis  , Conf.SeqHis) " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   Fin.TipMov = 'FDCV'" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION  " & vbCrLf
        vSQL = vSQL & "/*'+------------------------------------------------------------------------ " & vbCrLf
        vSQL = vSQL & "  '| Taxas Multas e outros de cobrança " & vbCrLf
        vSQL = vSQL & "  '+------------------------------------------------------------------------*/ " & vbCrLf
        vSQL = vSQL & "SELECT  " & vbCrLf
        ' Ninth branch: charges of types COBD, COBJ, COBM and CBTX attached to the collection of
        ' an 'FDCB' movement. ValorPag, ValorRat and ValorIte are all ValorMoe, so the cash
        ' formula keeps the full amount. The sign comes from the SysMovCta line with TipCta 'CX'
        ' rather than 'RS'.
        vSQL = vSQL & " Cobr.SeqEmp,  " & vbCrLf
        vSQL = vSQL & " Mov.TipMov AS TipMov,  " & vbCrLf
        vSQL = vSQL & " mov.CodMov AS CodMov,  " & vbCrLf
        vSQL = vSQL & " Fin.DtaEfet AS DtaOpr, Fin.FlaConciliado, mov.CodMoe AS CodMoe, " & vbCrLf
        vSQL = vSQL & " COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,   " & vbCrLf
        vSQL = vSQL & " 0 AS SeqSub, '' AS CodSub, '(Desconhecido)' AS NomSub,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud,  " & vbCrLf
        vSQL = vSQL & " COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis, " & vbCrLf
        vSQL = vSQL & " MovCta.FlaDC AS FlaDC, " & vbCrLf
        vSQL = vSQL & " mov.ValorMoe AS ValorPag, " & vbCrLf
        vSQL = vSQL & " mov.ValorMoe AS ValorRat, " & vbCrLf
        vSQL = vSQL & " mov.ValorMoe as ValorIte, " & vbCrLf
        vSQL = vSQL & " mov.Descricao AS Observacao, " & vbCrLf
        vSQL = vSQL & " Fin.TipDoc AS TipDocFin, " & vbCrLf
        vSQL = vSQL & " Fin.CodDoc AS CodDocFin, " & vbCrLf
        vSQL = vSQL & " Mov.CodMov AS CodMovSec " & vbCrLf
        vSQL = vSQL & "FROM  " & vbCrLf
        vSQL = vSQL & " dbo.FinMovFinanceiro Fin " & vbCrLf
        ' This join does not test Fin.TipMov itself; the WHERE clause limits rows to 'FDCB'
        ' afterwards. Mov.TipMov IS NOT NULL drops collections that have no charges. The account
        ' is matched to Cobr.CodLoj.
        vSQL = vSQL & " LEFT JOIN dbo.FinOprRecCobr Cobr ON Cobr.CodDocDep = substring('000000000000000000' , 1, 10 - DATALENGTH(RTRIM(Fin.SeqReg)) ) + RTRIM(Fin.SeqReg) /*JallaNex.dbo.gFunPreencheZero(Fin.SeqReg, 10) */ " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovItem Mov ON  " & vbCrLf
        vSQL = vSQL & "           (Mov.TipMov = 'COBD' OR Mov.TipMov = 'COBJ' OR Mov.TipMov = 'COBM' OR Mov.TipMov = 'CBTX') AND  " & vbCrLf
        vSQL = vSQL & "            Mov.CodMov = Cobr.CodMov " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovCta MovCta ON MovCta.TipMov = Mov.TipMov and MovCta.CodMov = Mov.CodMov and MovCta.TipCta = 'CX'  " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysMovConfigura Conf ON Conf.CodMov = Mov.TipMov " & vbCrLf
        vSQL = vSQL & " LEFT JOIN SysContaContabil Cta ON Cta.SeqReg = Cobr.CodLoj " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = Conf.SeqBudget " & vbCrLf
        vSQL = vSQL & " LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = Conf.SeqHis  " & vbCrLf
        vSQL = vSQL & "WHERE  " & vbCrLf
        vSQL = vSQL & "   Fin.TipMov = 'FDCB' and  " & vbCrLf
        vSQL = vSQL & "   Mov.TipMov is not null  " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & "/*'+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "  '| Movimentos de Pedido de Compra" & vbCrLf
        vSQL = vSQL & "  '+------------------------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & "SELECT     " & vbCrLf
        ' Tenth branch: payments of purchase orders (Pag.TipMov 'ENTR'), one row per order item.
        ' TipMov is fixed to 'ENTR', CodMov is the payment's SeqReg, and the sign comes from the
        ' payment's FlaDC.
        vSQL = vSQL & "  Pag.SeqEmp," & vbCrLf
        vSQL = vSQL & "  'ENTR', " & vbCrLf
        vSQL = vSQL & "  Pag.SeqReg, " & vbCrLf
        vSQL = vSQL & "  Fin.DtaEfet , " & vbCrLf
        vSQL = vSQL & "  Fin.FlaConciliado, " & vbCrLf
        vSQL = vSQL & "  '' AS CodMoe," & vbCrLf
        vSQL = vSQL & "    " & vbCrLf
        vSQL = vSQL & "  COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & "  COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & "  COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & "  COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & " " & vbCrLf
        vSQL = vSQL & "  Pag.FlaDC," & vbCrLf
        ' ValorPag is the payment total and ValorRat the sum of the order's 'COMP' items, so a
        ' partial payment is prorated. Paying 400 of an order of 1000 counts an item of 250 as 400
        ' / 1000 * 250 = 100.
        vSQL = vSQL & "  Pag.VlrTotal," & vbCrLf
        vSQL = vSQL & "  (SELECT SUM(A.VlrTotal) FROM dbo.stMovItemPed A" & vbCrLf
        vSQL = vSQL & "   WHERE A.TipMov = 'COMP'AND A.SeqEmp = Comp.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "         A.CodLoj = Comp.CodLoj AND " & vbCrLf
        vSQL = vSQL & "         A.CodMov = Comp.CodMov " & vbCrLf
        vSQL = vSQL & "     ) ,   " & vbCrLf
        vSQL = vSQL & "  Item.VlrTotal, " & vbCrLf
        vSQL = vSQL & "  RTRIM(Pag.Observacao) + CASE WHEN COALESCE(RTRIM(Pag.ObsComp),'') <> ''THEN + '-'+ RTRIM(Pag.ObsComp) ELSE ''END  AS Observacao," & vbCrLf
        vSQL = vSQL & "  Fin.TipDoc  ," & vbCrLf
        vSQL = vSQL & "  Fin.CodDoc  ," & vbCrLf
        vSQL = vSQL & "  Item.SeqReg " & vbCrLf
        vSQL = vSQL & "FROM       " & vbCrLf
        vSQL = vSQL & "  dbo.FinMovFinanceiro Fin" & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.FinMovPagamento Pag ON Pag.CodDocDep = Fin.SeqReg " & vbCrLf
        ' The order is found through Pag.SeqDoc. Account, sub-account, budget and history come
        ' from each order item, with no configuration fallback.
        vSQL = vSQL & "  LEFT JOIN dbo.stMovPedCompra Comp ON Comp.SeqReg = Pag.SeqDoc" & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.stMovItemPed Item ON Item.TipMov = 'COMP'AND Item.SeqEmp = Comp.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "         Item.CodLoj = Comp.CodLoj AND Item.CodMov = Comp.CodMov " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = Item.SeqCodCta " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = Item.SeqCodSubCta " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = Item.SeqBudget " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = Item.SeqHis " & vbCrLf
        vSQL = vSQL & "WHERE      " & vbCrLf
        vSQL = vSQL & "   Pag.TipMov = 'ENTR'" & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & "/*'+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "  '| Movimentos de NFe de compra" & vbCrLf
        vSQL = vSQL & "  '+------------------------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & "SELECT     " & vbCrLf
        ' Eleventh branch: payments of purchase invoices (Pag.TipMov 'NFCP'). Invoice items are
        ' the stMovItemVda rows with TipMov 'COMP'. Their classification comes from the linked
        ' order item (Item.SeqRegIteCpa to stMovItemPed), whose SeqReg is also reported as
        ' CodMovSec.
        vSQL = vSQL & "  Pag.SeqEmp," & vbCrLf
        vSQL = vSQL & "  'ENTR', " & vbCrLf
        vSQL = vSQL & "  Pag.SeqReg, " & vbCrLf
        vSQL = vSQL & "  Fin.DtaEfet , " & vbCrLf
        vSQL = vSQL & "  Fin.FlaConciliado, " & vbCrLf
        vSQL = vSQL & "  '' AS CodMoe," & vbCrLf
        vSQL = vSQL & "  COALESCE(Cta.SeqReg,0) AS SeqCta, COALESCE(Cta.Codigo,'') AS CodCta, COALESCE(Cta.Nome,'(Desconhecido)') AS NomCta,  " & vbCrLf
        vSQL = vSQL & "  COALESCE(Sub.SeqReg,0) AS SeqSub, COALESCE(Sub.CodSubCta,'') AS CodSub, COALESCE(Sub.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & "  COALESCE(Budg.SeqReg,0) AS SeqBud, COALESCE(Budg.CodBudget,'') AS CodBud, COALESCE(Budg.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & "  COALESCE(Hist.SeqReg,0) AS SeqHis, COALESCE(Hist.CodHis,'') AS CodHis, COALESCE(Hist.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & "  Pag.FlaDC," & vbCrLf
        vSQL = vSQL & "  Pag.VlrTotal," & vbCrLf
        ' Proration works as in the purchase-order branch, except that ValorRat sums the invoice's
        ' own items in stMovItemVda.
        vSQL = vSQL & "  (SELECT SUM(A.VlrTotal) FROM dbo.stMovItemVda A" & vbCrLf
        vSQL = vSQL & "   WHERE A.TipMov = 'COMP'AND A.SeqEmp = Comp.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "         A.CodLoj = Comp.CodLoj AND " & vbCrLf
        vSQL = vSQL & "         A.CodMov = Comp.CodMov " & vbCrLf
        vSQL = vSQL & "     ) ,   " & vbCrLf
        vSQL = vSQL & "  Item.VlrTotal, " & vbCrLf
        vSQL = vSQL & "  RTRIM(Pag.Observacao) + CASE WHEN COALESCE(RTRIM(Pag.ObsComp),'') <> ''THEN + '-'+ RTRIM(Pag.ObsComp) ELSE ''END  AS Observacao," & vbCrLf
        vSQL = vSQL & "  Fin.TipDoc  ," & vbCrLf
        vSQL = vSQL & "  Fin.CodDoc  , " & vbCrLf
        vSQL = vSQL & "  ItPed.SeqReg " & vbCrLf
        vSQL = vSQL & "FROM       " & vbCrLf
        vSQL = vSQL & "  dbo.FinMovFinanceiro Fin" & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.FinMovPagamento Pag ON Pag.CodDocDep = Fin.SeqReg " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.StMovNotaCpa Comp ON Comp.SeqReg = Pag.SeqDoc" & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.stMovItemVda Item ON Item.TipMov = 'COMP'AND Item.SeqEmp = Comp.SeqEmp AND " & vbCrLf
        vSQL = vSQL & "         Item.CodLoj = Comp.CodLoj AND Item.CodMov = Comp.CodMov " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.stMovItemPed ItPed ON ItPed.SeqReg = Item.SeqRegIteCpa" & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysContaContabil Cta ON Cta.SeqReg = ItPed.SeqCodCta " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysSubContaContabil Sub ON Sub.SeqReg = ItPed.SeqCodSubCta " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysBudget Budg ON Budg.SeqReg = ItPed.SeqBudget " & vbCrLf
        vSQL = vSQL & "  LEFT JOIN dbo.SysHistorico Hist ON Hist.SeqReg = ItPed.SeqHis" & vbCrLf
        vSQL = vSQL & "WHERE      " & vbCrLf
        vSQL = vSQL & "   Pag.TipMov = 'NFCP'     " & vbCrLf

        ' The whole view goes out in one call. The DROP has already run, so a failure anywhere in
        ' this text leaves the database without VwMovContabilCaixa.
        ExecutaSQL(vSQL)

    End Sub

    ''' <summary>
    ''' Atualiza View de Lançamento Contábeis de Comptencia
    ''' </summary>
    Sub mSubAtualizaViewCtb02()

        Dim vSQL As String
        Dim vSQLCRLF As String

        vSQLCRLF = vbCrLf

        On Error Resume Next

        ' Same drop-then-create order as the cash view. On Error Resume Next lets the DROP fail on
        ' a database where the view does not exist yet and carries on.
        vSQL = "DROP VIEW VwMovContabilComp "
        Call ExecutaSQL(vSQL)

        vSQL = ""
        ' Accrual rows come only from SysMovCta lines with TipCta 'RS', each joined to its
        ' SysMovItem by TipMov and CodMov. ProcBalancoGeral reads this view with the same column
        ' names it uses for VwMovContabilCaixa, so the names here must keep matching.
        vSQL = vSQL & "CREATE VIEW VwMovContabilComp " & vbCrLf
        vSQL = vSQL & "AS " & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        vSQL = vSQL & "  SysMovCta.SeqEmp, " & vbCrLf
        vSQL = vSQL & "  SysMovCta.TipMov," & vbCrLf
        vSQL = vSQL & "  SysMovItem.CodMov," & vbCrLf
        vSQL = vSQL & "  SysMovCta.DtaOpr, " & vbCrLf
        ' FlaConciliado and TipDocFin are NULL here. ProcBalancoGeral adds its FlaConciliado = 1
        ' test only when it reads the cash view, so these NULLs do not hide accrual rows.
        vSQL = vSQL & "  NULL AS FlaConciliado," & vbCrLf
        vSQL = vSQL & "  SysMovItem.CodMoe," & vbCrLf
        vSQL = vSQL & "  COALESCE(SysContaContabil.SeqReg,0) AS SeqCta, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysContaContabil.Codigo,'') AS CodCta, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysContaContabil.Nome,'(Desconhecido)') AS NomCta, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysSubContaContabil.SeqReg,0) AS SeqSub, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysSubContaContabil.CodSubCta,'') AS CodSub, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysSubContaContabil.NomSubCta,'(Desconhecido)') AS NomSub, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysBudget.SeqReg,0) AS SeqBud, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysBudget.CodBudget,'') AS CodBud, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysBudget.DesBudget,'(Desconhecido)') AS NomBud, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysHistorico.SeqReg,0) AS SeqHis, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysHistorico.CodHis,'') AS CodHis, " & vbCrLf
        vSQL = vSQL & "  COALESCE(SysHistorico.DesHis,'(Desconhecido)') AS NomHis," & vbCrLf
        vSQL = vSQL & "  SysMovCta.FlaDC, " & vbCrLf
        ' All three value columns carry ValorMoe. The accrual part of ProcBalancoGeral sums only
        ' ValorIte, signed by FlaDC.
        vSQL = vSQL & "  SysMovItem.ValorMoe AS ValorPag, " & vbCrLf
        vSQL = vSQL & "  SysMovItem.ValorMoe AS ValorRat, " & vbCrLf
        vSQL = vSQL & "  SysMovItem.ValorMoe AS ValorIte, " & vbCrLf
        vSQL = vSQL & "  SysMovItem.Descricao AS Observacao," & vbCrLf
        vSQL = vSQL & "  NULL AS TipDocFin, " & vbCrLf
        vSQL = vSQL & "  SysMovCta.CodDoc AS CodDocFin " & vbCrLf
        vSQL = vSQL & "FROM " & vbCrLf
        vSQL = vSQL & " SysMovCta " & vbCrLf
        vSQL = vSQL & " LEFT JOIN SysMovItem " & vbCrLf
        vSQL = vSQL & "   ON SysMovCta.TipMov = SysMovItem.TipMov AND " & vbCrLf
        vSQL = vSQL & "      SysMovCta.CodMov = SysMovItem.CodMov " & vbCrLf
        vSQL = vSQL & " LEFT JOIN SysContaContabil " & vbCrLf
        ' As in the single-payment cash branch, the account is looked up only when CodGrpCta is
        ' '05'.
        vSQL = vSQL & "   ON SysContaContabil.SeqReg = SysMovCta.CodCta AND SysMovCta.CodGrpCta = '05' " & vbCrLf
        vSQL = vSQL & " LEFT JOIN SysSubContaContabil " & vbCrLf
        vSQL = vSQL & "   ON SysSubContaContabil.SeqReg = SysMovCta.CodSubCta " & vbCrLf
        vSQL = vSQL & " LEFT JOIN SysBudget " & vbCrLf
        vSQL = vSQL & "   ON SysBudget.SeqReg = SysMovCta.SeqBudget " & vbCrLf
        vSQL = vSQL & " LEFT JOIN SysHistorico " & vbCrLf
        vSQL = vSQL & "   ON SysHistorico.SeqReg = SysMovCta.SeqHis  " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   SysMovCta.TipCta = 'RS' " & vbCrLf

        ExecutaSQL(vSQL)

    End Sub

    Sub mSubAtualizaProcCtb()

        ' From here on errors are ignored. This lets the DROP PROCEDURE pass when the procedure is
        ' absent, but a failed CREATE is passed over too and leaves no procedure.
        On Error Resume Next

        Dim vSQL As String

        ' CREATE PROCEDURE must be the first statement of its batch, so the DROP travels in its
        ' own call.
        vSQL = "DROP PROCEDURE [dbo].[ProcBalancoGeral]  "
        Call ExecutaSQL(vSQL)

        vSQL = ""
        vSQL = vSQL & "CREATE PROCEDURE [dbo].[ProcBalancoGeral] " & vbCrLf
        ' @NomView names the output table. Month mode takes @AnoMesIni/@AnoMesFim as YYYYMM text.
        ' Day mode takes @DtaPerIni/@DtaPerFim as YYYYMMDD text and applies only when @AnoMesIni
        ' is NULL. @SeqCta, @SeqSub and @SeqBud take an id as text, '-1' to add a consolidation
        ' level and '-2' to neither filter nor consolidate. @SeqHis is only checked for '-1'.
        vSQL = vSQL & "   @NomView as varchar(50),  " & vbCrLf
        vSQL = vSQL & "   @AnoMesIni as char(6) = NULL," & vbCrLf
        vSQL = vSQL & "   @AnoMesFim as char(6) = NULL," & vbCrLf
        vSQL = vSQL & "   @DtaPerIni as char(8) = NULL," & vbCrLf
        vSQL = vSQL & "   @DtaPerFim as char(8) = NULL," & vbCrLf
        vSQL = vSQL & "   @FlaDC as char(1) = NULL," & vbCrLf
        vSQL = vSQL & "   @SeqEmp as varchar(5) = NULL," & vbCrLf
        vSQL = vSQL & "   @CodMoe as varchar(5) = NULL," & vbCrLf
        vSQL = vSQL & "   @SeqCta as varchar(20) = NULL," & vbCrLf
        vSQL = vSQL & "   @SeqSub as varchar(20) = NULL," & vbCrLf
        vSQL = vSQL & "   @SeqBud as varchar(20) = NULL," & vbCrLf
        vSQL = vSQL & "   @SeqHis as varchar(20) = NULL," & vbCrLf
        vSQL = vSQL & "   @FlaVinculo INT = NULL," & vbCrLf
        vSQL = vSQL & "   @FlaRegCaixa as int = 0," & vbCrLf
        vSQL = vSQL & "   @FlaComparativo as int = 0" & vbCrLf
        vSQL = vSQL & "AS" & vbCrLf
        vSQL = vSQL & "DECLARE " & vbCrLf
        vSQL = vSQL & "   @DtaTmp as datetime," & vbCrLf
        vSQL = vSQL & "   @vNivel as integer," & vbCrLf
        vSQL = vSQL & "   @vSqlCod as varchar(5000)," & vbCrLf
        vSQL = vSQL & "   @vSqlGroup as varchar(5000)," & vbCrLf
        vSQL = vSQL & "   @vFiltro as varchar(5000)," & vbCrLf
        vSQL = vSQL & "   @vSQLCond as varchar(5000)," & vbCrLf
        vSQL = vSQL & "   " & vbCrLf
        vSQL = vSQL & "   @vSQL as varchar(5000)," & vbCrLf
        vSQL = vSQL & "   @vWHERE as varchar(5000)," & vbCrLf
        vSQL = vSQL & "   @DtaIniTmp as datetime," & vbCrLf
        vSQL = vSQL & "   @DtaFimTmp as datetime," & vbCrLf
        vSQL = vSQL & "   @DtaIniTmp2 as datetime," & vbCrLf
        vSQL = vSQL & "   @DtaFimTmp2 as datetime,   " & vbCrLf
        vSQL = vSQL & "   @ColMes as varchar(100)," & vbCrLf
        vSQL = vSQL & "   @ColMesIni as varchar(100)," & vbCrLf
        vSQL = vSQL & "   @NumCtr as int " & vbCrLf
        vSQL = vSQL & vbCrLf
        ' The level counter starts at 0; the key expression, group list and condition text start
        ' empty, and the filter text starts with one space. Each '-1' level below appends to all
        ' of them.
        vSQL = vSQL & "SELECT @vNivel = 0, @vSqlCod = '', @vSqlGroup = '', @vSQLCond='', @vFiltro = ' '" & vbCrLf
        vSQL = vSQL & vbCrLf
        ' Numeric text goes through int or bigint and back, so '007' becomes '7' before it is
        ' spliced into dynamic SQL. Text that is not a number raises a conversion error at this
        ' point.
        vSQL = vSQL & "IF @SeqEmp IS NOT NULL " & vbCrLf
        vSQL = vSQL & "   SELECT @SeqEmp = CONVERT(varchar(5), CONVERT(int, @SeqEmp))" & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqCta,'') <> '' and COALESCE(@SeqCta,'') <> '-1' and COALESCE(@SeqCta,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   SELECT @SeqCta = CONVERT(varchar(20), CONVERT(bigint, @SeqCta))" & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqSub,'') <> '' and COALESCE(@SeqSub,'') <> '-1' and COALESCE(@SeqSub,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   SELECT @SeqSub = CONVERT(varchar(20), CONVERT(bigint, @SeqSub))" & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqBud,'') <> '' and COALESCE(@SeqBud,'') <> '-1' and COALESCE(@SeqBud,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   SELECT @SeqBud = CONVERT(varchar(20), CONVERT(bigint, @SeqBud))" & vbCrLf
        vSQL = vSQL & "   " & vbCrLf
        ' Sets half-open date windows. Month mode starts on day 01 of @AnoMesIni and stops before
        ' the month after @AnoMesFim, so a three-month range covers exactly those months.
        ' Comparative mode keeps one one-month window for each bound. Day mode adds a day to
        ' @DtaPerFim so that the whole last day is included.
        vSQL = vSQL & "IF @AnoMesIni IS NOT NULL " & vbCrLf
        vSQL = vSQL & "   IF @FlaComparativo = 1 " & vbCrLf
        vSQL = vSQL & "      SELECT @DtaIniTmp = @AnoMesIni + '01', @DtaFimTmp = DATEADD(mm,1,@AnoMesIni + '01')," & vbCrLf
        vSQL = vSQL & "             @DtaIniTmp2 = @AnoMesFim + '01', @DtaFimTmp2 = DATEADD(mm,1,@AnoMesFim + '01')" & vbCrLf
        vSQL = vSQL & "   ELSE" & vbCrLf
        vSQL = vSQL & "      SELECT @DtaIniTmp = @AnoMesIni + '01', @DtaFimTmp = DATEADD(mm,1,@AnoMesFim + '01')" & vbCrLf
        vSQL = vSQL & "ELSE " & vbCrLf
        vSQL = vSQL & "   SELECT @DtaIniTmp = @DtaPerIni, @DtaFimTmp = DATEADD(dd,1,@DtaPerFim)" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/* Cria tabela de Meses */" & vbCrLf
        ' #TabAnoMes lists every month column the report must show. Any copy left in the session
        ' is dropped first.
        vSQL = vSQL & "IF OBJECT_ID('tempdb..#TabAnoMes') IS NOT NULL DROP TABLE #TabAnoMes" & vbCrLf
        vSQL = vSQL & "CREATE TABLE #TabAnoMes" & vbCrLf
        vSQL = vSQL & "( " & vbCrLf
        vSQL = vSQL & "  AnoMes char(6) NULL " & vbCrLf
        vSQL = vSQL & ")" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "IF @AnoMesIni IS NOT NULL " & vbCrLf
        vSQL = vSQL & "   BEGIN" & vbCrLf
        ' @ColMes is the month expression for SELECT and GROUP BY: CONVERT style 112 gives
        ' YYYYMMDD, and char(6) keeps YYYYMM.
        vSQL = vSQL & "   select @ColMes = 'CONVERT(char(6), mov.DtaOpr,112)', " & vbCrLf
        vSQL = vSQL & "          @ColMesIni = @AnoMesIni," & vbCrLf
        ' @vFiltro is later placed inside a quoted literal of another dynamic INSERT, hence the
        ' doubled doubling. Once embedded, each quote pair closes and reopens that literal, so the
        ' bare word ANOMES becomes a reference to the AnoMes column of #LstInclusaoTmp. Each
        ' stored row then gets its own month, e.g. mov.DtaOpr >= 'YYYYMM01' and mov.DtaOpr <
        ' dateadd(mm,1,'YYYYMM01').
        vSQL = vSQL & "          @vFiltro = @vFiltro + 'mov.DtaOpr >= ''''''+ANOMES+''01''+'''''' and mov.DtaOpr < dateadd(mm,1, ''''''+ANOMES+''01''+'''''' ) ', " & vbCrLf
        ' The condition text uses the same splice to show each row's month as MM/YYYY, taking
        ' characters 5–6 and 1–4 of AnoMes.
        vSQL = vSQL & "          @vSQLCond=@vSQLCond+'>>Incluido(Ano/Mes):''+substring(ANOMES,5,2)+''/''+substring(ANOMES,1,4)+'' '   " & vbCrLf
        vSQL = vSQL & "   IF @FlaComparativo = 1 " & vbCrLf
        vSQL = vSQL & "      BEGIN" & vbCrLf
        ' Comparative mode lists only the two bound months. Otherwise the loop lists each month
        ' from @AnoMesIni through @AnoMesFim, and it inserts nothing when @AnoMesFim is earlier
        ' than @AnoMesIni.
        vSQL = vSQL & "      INSERT INTO #TabAnoMes (AnoMes) VALUES (@AnoMesIni)" & vbCrLf
        vSQL = vSQL & "      INSERT INTO #TabAnoMes (AnoMes) VALUES (@AnoMesFim)" & vbCrLf
        vSQL = vSQL & "      END" & vbCrLf
        vSQL = vSQL & "   ELSE" & vbCrLf
        vSQL = vSQL & "      BEGIN" & vbCrLf
        vSQL = vSQL & "      SELECT @DtaTmp = @AnoMesIni + '01'" & vbCrLf
        ' The loop compares YYYYMM text, which sorts the same way as the dates, and advances one
        ' month per pass.
        vSQL = vSQL & "      WHILE (CONVERT(char(6), @DtaTmp, 112) <= @AnoMesFim)" & vbCrLf
        vSQL = vSQL & "         BEGIN" & vbCrLf
        vSQL = vSQL & "         INSERT INTO #TabAnoMes" & vbCrLf
        vSQL = vSQL & "           (AnoMes)" & vbCrLf
        vSQL = vSQL & "         VALUES " & vbCrLf
        vSQL = vSQL & "           (CONVERT(char(6), @DtaTmp, 112))" & vbCrLf
        vSQL = vSQL & "         SELECT " & vbCrLf
        vSQL = vSQL & "            @DtaTmp = DATEADD(mm, 1, @DtaTmp )" & vbCrLf
        vSQL = vSQL & "         END  " & vbCrLf
        vSQL = vSQL & "      END " & vbCrLf
        vSQL = vSQL & "   END " & vbCrLf
        vSQL = vSQL & "ELSE" & vbCrLf
        vSQL = vSQL & "   BEGIN" & vbCrLf
        ' Day mode uses a constant month column. The tripled quotes make @ColMes hold the quoted
        ' literal 'TOTAL', which is also the value the later tests against '''TOTAL''' compare
        ' with.
        vSQL = vSQL & "   select @ColMes = '''TOTAL''', " & vbCrLf
        vSQL = vSQL & "          @ColMesIni = '''TOTAL'''," & vbCrLf
        ' Dates are written as YYYYMMDD with doubled quotes for the later embedding. Under default
        ' settings a NULL bound makes its concatenation NULL. COALESCE then puts '1 = 1 ' in place
        ' of a missing start and nothing in place of a missing end.
        vSQL = vSQL & "          @vFiltro = @vFiltro + COALESCE('mov.DtaOpr >= ''''' + convert(char(8),@DtaIniTmp,112) + ''''' ', '1 = 1 ') + COALESCE('and mov.DtaOpr < '''''+convert(char(8),@DtaFimTmp,112)+''''' ', ''), " & vbCrLf
        ' The condition text shows the period as DD/MM/YYYY; a NULL bound leaves its side empty.
        vSQL = vSQL & "          @vSQLCond=@vSQLCond+'>>Periodo de :'+COALESCE(substring(@DtaPerIni,7,2)+'/'+substring(@DtaPerIni,5,2)+'/'+substring(@DtaPerIni,1,4), '')+' a '+COALESCE(substring(@DtaPerFim,7,2)+'/'+substring(@DtaPerFim,5,2)+'/'+substring(@DtaPerFim,1,4), '')" & vbCrLf
        vSQL = vSQL & "   END " & vbCrLf
        vSQL = vSQL & vbCrLf
        ' Outside comparative mode, 'TOTAL' is also listed as a month column. The fill step at the
        ' end then gives each line a TOTAL row if none exists.
        vSQL = vSQL & "IF @FlaComparativo = 0 " & vbCrLf
        vSQL = vSQL & "   INSERT INTO #TabAnoMes (AnoMes) VALUES ('TOTAL')" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "  | DEFINE FILTROS" & vbCrLf
        vSQL = vSQL & "  +------------------------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & "/* Regime de Caixa somente os conciliados */" & vbCrLf
        ' These @vFiltro additions do not restrict the query run here. They build the filter text
        ' stored in vQuery for each consolidated row; the real WHERE is assembled separately in
        ' @vWHERE.
        vSQL = vSQL & "IF @FlaRegCaixa = 1 " & vbCrLf
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.FlaConciliado = 1 ' " & vbCrLf
        vSQL = vSQL & "/* Filtro de Debito & Credito */" & vbCrLf
        vSQL = vSQL & "IF @FlaDC IS NOT NULL " & vbCrLf
        ' REPLACE turns each quote in @FlaDC into four. The filter text passes through two levels
        ' of quoting, and this keeps the value quoted correctly at both.
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.FlaDC = ''''' + REPLACE(@FlaDC, '''', '''''''''') + ''''' '" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/* Filtro de Empresa */" & vbCrLf
        vSQL = vSQL & "IF @SeqEmp IS NOT NULL " & vbCrLf
        ' @SeqEmp was normalized to digits above, so it is appended without quotes.
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.SeqEmp = ' + @SeqEmp + ' '" & vbCrLf
        vSQL = vSQL & "/* Filtro de Moeda */" & vbCrLf
        vSQL = vSQL & "IF @CodMoe IS NOT NULL " & vbCrLf
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.CodMoe = ''''' + REPLACE(@CodMoe, '''', '''''''''') + ''''' '" & vbCrLf
        vSQL = vSQL & "/* Conta */" & vbCrLf
        ' Only concrete ids filter; blank, '-1' and '-2' add nothing here.
        vSQL = vSQL & "IF COALESCE(@SeqCta,'') <> '' and COALESCE(@SeqCta,'') <> '-1' and COALESCE(@SeqCta,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.SeqCta = ' + @SeqCta + ' '" & vbCrLf
        vSQL = vSQL & "/* Sub-Conta */   " & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqSub,'') <> '' and COALESCE(@SeqSub,'') <> '-1' and COALESCE(@SeqSub,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.SeqSub = ' + @SeqSub + ' '" & vbCrLf
        vSQL = vSQL & "/* Budget */      " & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqBud,'') <> '' and COALESCE(@SeqBud,'') <> '-1' and COALESCE(@SeqBud,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   select @vFiltro = @vFiltro + 'and mov.SeqBud = ' + @SeqBud + ' '" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*************************************************************************" & vbCrLf
        vSQL = vSQL & "CRIA UMA TABELA DE TEMPORÁRIA" & vbCrLf
        vSQL = vSQL & "*************************************************************************/" & vbCrLf
        ' #LstInclusaoTmp receives the detail sums read from the chosen view. There is one row per
        ' month (or 'TOTAL') and per combination of account, sub-account, budget and history.
        vSQL = vSQL & "IF OBJECT_ID('tempdb..#LstInclusaoTmp') IS NOT NULL DROP TABLE #LstInclusaoTmp" & vbCrLf
        vSQL = vSQL & "CREATE TABLE #LstInclusaoTmp" & vbCrLf
        vSQL = vSQL & "( " & vbCrLf
        vSQL = vSQL & "   AnoMes           VARCHAR(10) NULL, " & vbCrLf
        vSQL = vSQL & "   SeqCta        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   CodCta        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   NomCta        varchar(50) NULL," & vbCrLf
        vSQL = vSQL & "   SeqSub        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   CodSub        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   NomSub        varchar(50) NULL," & vbCrLf
        vSQL = vSQL & "   SeqBud        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   CodBud        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   NomBud        varchar(50) NULL," & vbCrLf
        vSQL = vSQL & "   SeqHis        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   CodHis        varchar(10) NULL," & vbCrLf
        vSQL = vSQL & "   NomHis        varchar(50) NULL," & vbCrLf
        vSQL = vSQL & "   VlrTotal      money NULL," & vbCrLf
        vSQL = vSQL & "   VlrTotalCR    money NULL," & vbCrLf
        vSQL = vSQL & "   VlrTotalDB    money NULL" & vbCrLf
        vSQL = vSQL & ") " & vbCrLf
        ' The cash part reads VwMovContabilCaixa and prorates each row as ValorPag / ValorRat *
        ' ValorIte in decimal(20,6) when ValorRat is nonzero. VlrTotal is credits minus debits,
        ' VlrTotalCR the credits and VlrTotalDB the debits. Example: 500 paid on a total of 1000
        ' with an item of 200 gives 100; as 'D' that row adds -100 to VlrTotal, 0 to VlrTotalCR
        ' and 100 to VlrTotalDB.
        vSQL = vSQL & "IF @FlaRegCaixa = 1" & vbCrLf
        vSQL = vSQL & "  /*+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "    | TRATAMENTO - REGIME DE CAIXA" & vbCrLf
        vSQL = vSQL & "    +------------------------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & "    BEGIN " & vbCrLf
        vSQL = vSQL & "    select @vSQL ='INSERT INTO #LstInclusaoTmp (AnoMes, SeqCta, CodCta, NomCta, SeqSub, CodSub, NomSub, SeqBud, CodBud, NomBud, SeqHis, CodHis, NomHis, VlrTotal, VlrTotalCR, VlrTotalDB) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'SELECT '+@ColMes+', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqCta, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodCta, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomCta, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqSub, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodSub, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomSub, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqBud, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodBud , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomBud, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqHis, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodHis, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomHis,'" & vbCrLf
        ' When ValorRat is 0 or NULL, the fallback varies by case: a debit takes ValorIte, a
        ' credit takes ValorPag in VlrTotal and ValorIte in VlrTotalCR. Rows whose FlaDC is
        ' neither 'D' nor 'C' give NULL, which SUM skips.
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(CASE mov.FlaDC WHEN ''D'' THEN -(CASE WHEN COALESCE(convert(decimal(20,6),mov.ValorRat),0) <> 0 THEN convert(decimal(20,6),mov.ValorPag) / convert(decimal(20,6),mov.ValorRat) * convert(decimal(20,6),mov.ValorIte) ELSE convert(decimal(20,6),mov.ValorIte) END) WHEN ''C'' THEN (CASE WHEN COALESCE(convert(decimal(20,6),mov.ValorRat),0) <> 0 THEN convert(decimal(20,6),mov.ValorPag) / convert(decimal(20,6),mov.ValorRat) * convert(decimal(20,6),mov.ValorIte) ELSE convert(decimal(20,6),mov.ValorPag) END) END ), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(CASE mov.FlaDC WHEN ''D'' THEN 0 WHEN ''C'' THEN (CASE WHEN COALESCE(convert(decimal(20,6),mov.ValorRat),0) <> 0 THEN convert(decimal(20,6),mov.ValorPag) / convert(decimal(20,6),mov.ValorRat) * convert(decimal(20,6),mov.ValorIte) ELSE convert(decimal(20,6),mov.ValorIte) END) END ), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(CASE mov.FlaDC WHEN ''D'' THEN (CASE WHEN COALESCE(convert(decimal(20,6),mov.ValorRat),0) <> 0 THEN convert(decimal(20,6),mov.ValorPag) / convert(decimal(20,6),mov.ValorRat) * convert(decimal(20,6),mov.ValorIte) ELSE convert(decimal(20,6),mov.ValorIte) END) WHEN ''C'' THEN 0 END ) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'FROM '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  VwMovContabilCaixa mov '  " & vbCrLf
        vSQL = vSQL & "    END " & vbCrLf
        vSQL = vSQL & "ELSE" & vbCrLf
        vSQL = vSQL & "  /*+------------------------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "    | TRATAMENTO - REGIME DE COMPETÊNCIA" & vbCrLf
        vSQL = vSQL & "    +------------------------------------------------------------------------*/ " & vbCrLf
        ' The accrual part reads VwMovContabilComp and sums ValorIte directly, negated for 'D'. A
        ' 'D' row of 200 adds -200 to VlrTotal and 200 to VlrTotalDB.
        vSQL = vSQL & "    BEGIN" & vbCrLf
        vSQL = vSQL & "    select @vSQL ='INSERT INTO #LstInclusaoTmp (AnoMes, SeqCta, CodCta, NomCta, SeqSub, CodSub, NomSub, SeqBud, CodBud, NomBud, SeqHis, CodHis, NomHis, VlrTotal, VlrTotalCR, VlrTotalDB) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'SELECT '+@ColMes+', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqCta, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodCta, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomCta, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqSub, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodSub, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomSub, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqBud, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodBud , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomBud, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.SeqHis, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.CodHis, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   mov.NomHis,'" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(CASE mov.FlaDC WHEN ''D'' THEN -mov.ValorIte WHEN ''C'' THEN mov.ValorIte END ), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(CASE mov.FlaDC WHEN ''D'' THEN 0 WHEN ''C'' THEN mov.ValorIte END ), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(CASE mov.FlaDC WHEN ''D'' THEN mov.ValorIte WHEN ''C'' THEN 0 END ) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'FROM '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  VwMovContabilComp mov '" & vbCrLf
        vSQL = vSQL & "  END" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & " " & vbCrLf
        ' @vWHERE holds the real filter of the detail INSERT. Every condition ends with ' AND ',
        ' so conditions can be appended in any order and the tail is cut once at the end.
        vSQL = vSQL & "SELECT @vWHERE = ''  " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/* Filtro de somente os movimentos conciliados */" & vbCrLf
        ' These two pieces carry no line break, so the IF, its select and the following block
        ' comment share one line of the procedure; T-SQL reads them as it would separate lines.
        vSQL = vSQL & "IF @FlaRegCaixa = 1 "
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.FlaConciliado = 1 AND ' "
        vSQL = vSQL & "/* Filtro de Debito & Credito */" & vbCrLf
        vSQL = vSQL & "IF @FlaDC IS NOT NULL " & vbCrLf
        ' This text is embedded only once, so each quote in @FlaDC is doubled just once.
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.FlaDC = ''' + REPLACE(@FlaDC, '''', '''''') + ''' AND ' " & vbCrLf
        vSQL = vSQL & "/* Filtro de Empresa */" & vbCrLf
        vSQL = vSQL & "IF @SeqEmp IS NOT NULL " & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.SeqEmp = ' + @SeqEmp + ' AND ' " & vbCrLf
        vSQL = vSQL & "/* Filtro de Moeda */" & vbCrLf
        vSQL = vSQL & "IF @CodMoe IS NOT NULL " & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.CodMoe = ''' + REPLACE(@CodMoe, '''', '''''') + ''' AND '" & vbCrLf
        ' Comparative mode accepts rows in either of its two one-month windows. Otherwise the
        ' start and end tests are added only when their date is known, so a NULL bound leaves that
        ' side open.
        vSQL = vSQL & "IF @FlaComparativo = 1 " & vbCrLf
        vSQL = vSQL & "   BEGIN" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + '((mov.DtaOpr >= ''' + convert(char(8),@DtaIniTmp,112) + ''' AND '" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + '  mov.DtaOpr <  ''' + convert(char(8),@DtaFimTmp,112) + ''') OR '" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + ' (mov.DtaOpr >= ''' + convert(char(8),@DtaIniTmp2,112) + ''' AND '" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + '  mov.DtaOpr <  ''' + convert(char(8),@DtaFimTmp2,112) + ''' )) AND '   " & vbCrLf
        vSQL = vSQL & "   END" & vbCrLf
        vSQL = vSQL & "ELSE" & vbCrLf
        vSQL = vSQL & "   BEGIN" & vbCrLf
        vSQL = vSQL & "   /* Data Inicial */" & vbCrLf
        vSQL = vSQL & "   IF @DtaIniTmp IS NOT NULL " & vbCrLf
        vSQL = vSQL & "      select @vWHERE = @vWHERE + 'mov.DtaOpr >= ''' + convert(char(8),@DtaIniTmp,112) + ''' AND '" & vbCrLf
        vSQL = vSQL & "   /* Data Final */" & vbCrLf
        vSQL = vSQL & "   IF @DtaFimTmp IS NOT NULL " & vbCrLf
        vSQL = vSQL & "      select @vWHERE = @vWHERE + 'mov.DtaOpr <  ''' + convert(char(8),@DtaFimTmp,112) + ''' AND '" & vbCrLf
        vSQL = vSQL & "   END" & vbCrLf
        vSQL = vSQL & "/* Conta */" & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqCta,'') <> '' and COALESCE(@SeqCta,'') <> '-1' and COALESCE(@SeqCta,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.SeqCta =  ' + @SeqCta + ' AND '" & vbCrLf
        vSQL = vSQL & "/* Sub-Conta */   " & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqSub,'') <> '' and COALESCE(@SeqSub,'') <> '-1' and COALESCE(@SeqSub,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.SeqSub =  ' + @SeqSub + ' AND '" & vbCrLf
        vSQL = vSQL & "/* Budget */      " & vbCrLf
        vSQL = vSQL & "IF COALESCE(@SeqBud,'') <> '' and COALESCE(@SeqBud,'') <> '-1' and COALESCE(@SeqBud,'') <> '-2'" & vbCrLf
        vSQL = vSQL & "   select @vWHERE = @vWHERE + 'mov.SeqBud =  ' + @SeqBud + ' AND '" & vbCrLf
        ' Cutting four characters removes 'AND ' from the trailing ' AND ' and leaves a space:
        ' 'mov.SeqEmp = 7 AND ' becomes 'mov.SeqEmp = 7 '. With no condition at all, no WHERE is
        ' added.
        vSQL = vSQL & "IF LTRIM(COALESCE(@vWHERE,'')) <> ''" & vbCrLf
        vSQL = vSQL & "   select @vSQL =@vSQL + ' WHERE ' + SUBSTRING(@vWHERE,1,datalength(@vWHERE)-4)" & vbCrLf
        vSQL = vSQL & vbCrLf
        ' In 'TOTAL' mode the month column is a constant and stays out of GROUP BY; in month mode
        ' the CONVERT expression is grouped as well.
        vSQL = vSQL & "IF @ColMes= '''TOTAL'''" & vbCrLf
        vSQL = vSQL & "   BEGIN" & vbCrLf
        vSQL = vSQL & "   select @vSQL =@vSQL + 'group by mov.SeqCta, mov.CodCta, mov.NomCta, mov.SeqSub, mov.CodSub, mov.NomSub, mov.SeqBud, mov.CodBud, mov.NomBud, mov.SeqHis, mov.CodHis, mov.NomHis '" & vbCrLf
        vSQL = vSQL & "   END" & vbCrLf
        vSQL = vSQL & "ELSE" & vbCrLf
        vSQL = vSQL & "   BEGIN" & vbCrLf
        vSQL = vSQL & "   select @vSQL =@vSQL + 'group by '+@ColMes+', mov.SeqCta, mov.CodCta, mov.NomCta, mov.SeqSub, mov.CodSub, mov.NomSub, mov.SeqBud, mov.CodBud, mov.NomBud, mov.SeqHis, mov.CodHis, mov.NomHis '" & vbCrLf
        vSQL = vSQL & "   END" & vbCrLf
        vSQL = vSQL & vbCrLf
        ' Runs the detail INSERT. The dynamic SQL can see #LstInclusaoTmp because a temporary
        ' table created in a procedure is visible to EXEC statements called from it.
        vSQL = vSQL & "EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & vbCrLf

        vSQL = vSQL & "/*************************************************************************" & vbCrLf
        vSQL = vSQL & "CRIA UMA TABELA DE TEMPORÁIA" & vbCrLf
        vSQL = vSQL & "*************************************************************************/" & vbCrLf
        ' #LstTemp is the result table. CodNiv is the level, '00' for the grand total, and Codigo
        ' is a key with one segment per level. AnoMes is the month column, and vQuery and Condicao
        ' hold each consolidated row's filter and description text. The index on Codigo serves the
        ' NOT EXISTS lookups below.
        vSQL = vSQL & "IF OBJECT_ID('tempdb..#LstTemp') IS NOT NULL DROP TABLE #LstTemp" & vbCrLf
        vSQL = vSQL & "CREATE TABLE #LstTemp" & vbCrLf
        vSQL = vSQL & "(    " & vbCrLf
        vSQL = vSQL & "   CodNiv      CHAR(2) NULL, " & vbCrLf
        vSQL = vSQL & "   Codigo      CHAR(255) NULL,  " & vbCrLf
        vSQL = vSQL & "   AnoMes      CHAR(8) NULL, " & vbCrLf
        vSQL = vSQL & "   CodigoStr   VARCHAR(10) NULL, " & vbCrLf
        vSQL = vSQL & "   Nome        VARCHAR(255) NULL,  " & vbCrLf
        vSQL = vSQL & "   VlrTotal    MONEY NULL,  " & vbCrLf
        vSQL = vSQL & "   VlrTotalCR  MONEY NULL,     " & vbCrLf
        vSQL = vSQL & "   VlrTotalDB  MONEY NULL,     " & vbCrLf
        vSQL = vSQL & "   CodHie      CHAR(255) NULL,  " & vbCrLf
        vSQL = vSQL & "   vOrder      CHAR(255) NULL,  " & vbCrLf
        vSQL = vSQL & "   vQuery      VARCHAR(2048) NULL," & vbCrLf
        vSQL = vSQL & "   Condicao    VARCHAR(2048) NULL," & vbCrLf
        vSQL = vSQL & "   vSeq        INT NULL" & vbCrLf
        vSQL = vSQL & ")" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "CREATE INDEX NDX_Temp ON #LstTemp (CODIGO)  " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*+----------------------------------------------------------" & vbCrLf
        vSQL = vSQL & "'| Popula a tabela temporária" & vbCrLf
        vSQL = vSQL & "'+----------------------------------------------------------*/" & vbCrLf
        vSQL = vSQL & vbCrLf
        ' @vSqlCod starts with the grand-total segment. Each level appends one more
        ' gFunPreencheZero(...,7) segment, so every row's Codigo begins with its parent level's
        ' Codigo.
        vSQL = vSQL & "SELECT @vSqlCod = 'rtrim(dbo.gFunPreencheZero(0,7))'" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*'----> Total Geral*/  " & vbCrLf
        ' Grand total: level '00', one row per AnoMes, summed over all detail rows.
        vSQL = vSQL & "select @vSQL ='INSERT INTO #LstTemp ( CodNiv, Codigo, AnoMes, Nome, vQuery, vlrTotal, vlrTotalCR, vlrTotalDB )'" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + 'SELECT  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   ''00''  AS CodNiv,  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   RTRIM(dbo.gFunPreencheZero(0,7)) AS Codigo,'" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   AnoMes , '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   ''TOTAL GERAL'' AS Nome,  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   '''' AS vQuery,  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   SUM(vlrTotal),  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   SUM(vlrTotalCR), '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   SUM(vlrTotalDB)  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + 'FROM  '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   #LstInclusaoTmp '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + 'GROUP BY AnoMes '" & vbCrLf
        vSQL = vSQL & "EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*'----> Consolidado Conta*/ " & vbCrLf
        ' Account level, added only when @SeqCta is '-1'. The counter is raised before the INSERT,
        ' so with only this level active its rows get CodNiv gFunPreencheZero(1,2).
        ' COALESCE(...,0) in the group list puts rows without an account together under 0.
        vSQL = vSQL & "If coalesce(@SeqCta,'') = '-1'" & vbCrLf
        vSQL = vSQL & "    BEGIN" & vbCrLf
        vSQL = vSQL & "    select @vNivel = @vNivel + 1" & vbCrLf
        vSQL = vSQL & "    select @vSqlCod = @vSqlCod + '+RTRIM(dbo.gFunPreencheZero(COALESCE(SeqCta,0),7))'" & vbCrLf
        ' @vSqlGroup always ends with a comma at this point; the ' AnoMes' appended in the INSERT
        ' completes the GROUP BY.
        vSQL = vSQL & "    select @vSqlGroup = @vSqlGroup + 'COALESCE(SeqCta,0),'" & vbCrLf
        ' The filter and condition pieces splice Max(SeqCta) and Max(NomCta) of each group into
        ' the stored text, as ANOMES is spliced, so each row's vQuery names its own account.
        vSQL = vSQL & "    select @vFiltro = @vFiltro + 'AND mov.SeqCta = ''+convert(char(6), Max(SeqCta))+'' '" & vbCrLf
        vSQL = vSQL & "    select @vSQLCond=@vSQLCond+'>>Conta:''+rtrim(Max(NomCta))+'' ' " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "    /* popula tabela temporária com dados existentes*/" & vbCrLf
        vSQL = vSQL & "    select @vSQL ='INSERT INTO #LstTemp  (CodNiv, Codigo, AnoMes, CodigoStr, Nome, vQuery, Condicao, VlrTotal, vlrTotalCR, vlrTotalDB ) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'SELECT '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + dbo.gFunPreencheZero(@vNivel,2) + ''' ,'" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlCod + ', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(CodCta), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(NomCta) AS Nome, '" & vbCrLf
        ' @vFiltro and @vSQLCond sit between quotes here. That placement turns their doubled
        ' quotes into the splice points described above.
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vFiltro + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vSQLCond + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotal),  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalCR), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalDB) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'FROM '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  #LstInclusaoTmp  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'GROUP BY '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlGroup " & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes '" & vbCrLf
        vSQL = vSQL & "    EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & "   END" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*'----> Consolidado Sub Conta*/" & vbCrLf
        ' Sub-account level, same pattern. Levels accumulate: with both keys at '-1', sub-account
        ' rows group by account and sub-account, and their Codigo extends the account row's
        ' Codigo.
        vSQL = vSQL & "If coalesce(@SeqSub,'') = '-1'" & vbCrLf
        vSQL = vSQL & "    BEGIN" & vbCrLf
        vSQL = vSQL & "    /* variáveis de controle */" & vbCrLf
        vSQL = vSQL & "    select @vNivel = @vNivel + 1" & vbCrLf
        vSQL = vSQL & "    select @vSqlCod = @vSqlCod + '+RTRIM(dbo.gFunPreencheZero(COALESCE(SeqSub,0),7))'" & vbCrLf
        vSQL = vSQL & "    select @vSqlGroup = @vSqlGroup + 'COALESCE(SeqSub,0),'" & vbCrLf
        vSQL = vSQL & "    select @vFiltro = @vFiltro + 'AND mov.SeqSub = ''+convert(char(6), Max(SeqSub))+'' '" & vbCrLf
        vSQL = vSQL & "    select @vSQLCond=@vSQLCond+'>>Sub-Conta:''+rtrim(Max(NomSub))+'' ' " & vbCrLf
        vSQL = vSQL & "    " & vbCrLf
        vSQL = vSQL & "    /* popula tabela temporária com dados existentes*/" & vbCrLf
        vSQL = vSQL & "    select @vSQL ='INSERT INTO #LstTemp  (CodNiv, Codigo, AnoMes, CodigoStr, Nome, vQuery, Condicao, VlrTotal, vlrTotalCR, vlrTotalDB ) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'SELECT '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + dbo.gFunPreencheZero(@vNivel,2) + ''' ,'" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlCod + ', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(CodSub), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(NomSub) AS Nome, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vFiltro + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vSQLCond + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotal),  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalCR), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalDB)  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'FROM '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  #LstInclusaoTmp  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'GROUP BY '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlGroup " & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes '" & vbCrLf
        vSQL = vSQL & "    EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & "    END" & vbCrLf
        vSQL = vSQL & " " & vbCrLf
        vSQL = vSQL & "/*'----> Consolidado Budget*/" & vbCrLf
        ' Budget level, same pattern, with the condition labelled 'Classe'.
        vSQL = vSQL & "If coalesce(@SeqBud,'') = '-1'" & vbCrLf
        vSQL = vSQL & "    BEGIN" & vbCrLf
        vSQL = vSQL & "    /* variáveis de controle */" & vbCrLf
        vSQL = vSQL & "    select @vNivel = @vNivel + 1" & vbCrLf
        vSQL = vSQL & "    select @vSqlCod = @vSqlCod + '+RTRIM(dbo.gFunPreencheZero(COALESCE(SeqBud,0),7))'" & vbCrLf
        vSQL = vSQL & "    select @vSqlGroup = @vSqlGroup + 'COALESCE(SeqBud,0),'" & vbCrLf
        vSQL = vSQL & "    select @vFiltro = @vFiltro + 'AND mov.SeqBud = ''+convert(char(6), Max(SeqBud))+'' '" & vbCrLf
        vSQL = vSQL & "    select @vSQLCond=@vSQLCond+'>>Classe:''+rtrim(Max(NomBud))+'' ' " & vbCrLf
        vSQL = vSQL & "    " & vbCrLf
        vSQL = vSQL & "    /* popula tabela temporária com dados existentes*/" & vbCrLf
        vSQL = vSQL & "    select @vSQL ='INSERT INTO #LstTemp  (CodNiv, Codigo, AnoMes, CodigoStr, Nome, vQuery, Condicao, VlrTotal, vlrTotalCR, vlrTotalDB ) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'SELECT '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + dbo.gFunPreencheZero(@vNivel,2) + ''' ,'" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlCod + ', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(CodBud), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(NomBud) AS Nome, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vFiltro + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vSQLCond + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotal),  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalCR), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalDB)  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'FROM '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  #LstInclusaoTmp  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'GROUP BY '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlGroup " & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes '" & vbCrLf
        vSQL = vSQL & "    EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & "    END" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/*'----> Consolidado officer*/   " & vbCrLf
        ' History level, same pattern, labelled 'Sub-Classe'. @SeqHis has no plain filter, so only
        ' '-1' changes the result.
        vSQL = vSQL & "If coalesce(@SeqHis,'') = '-1'" & vbCrLf
        vSQL = vSQL & "    BEGIN" & vbCrLf
        vSQL = vSQL & "    /* variáveis de controle */" & vbCrLf
        vSQL = vSQL & "    select @vNivel = @vNivel + 1" & vbCrLf
        vSQL = vSQL & "    select @vSqlCod = @vSqlCod + '+RTRIM(dbo.gFunPreencheZero(COALESCE(SeqHis,0),7))'" & vbCrLf
        vSQL = vSQL & "    select @vSqlGroup = @vSqlGroup + 'COALESCE(SeqHis,0),'" & vbCrLf
        vSQL = vSQL & "    select @vFiltro = @vFiltro + 'AND mov.SeqHis = ''+convert(char(6), Max(SeqHis))+'' '" & vbCrLf
        vSQL = vSQL & "    select @vSQLCond=@vSQLCond+'>>Sub-Classe:''+rtrim(Max(NomHis))+'' ' " & vbCrLf
        vSQL = vSQL & "    " & vbCrLf
        vSQL = vSQL & "    /* popula tabela temporária com dados existentes*/" & vbCrLf
        vSQL = vSQL & "    select @vSQL ='INSERT INTO #LstTemp  (CodNiv, Codigo, AnoMes, CodigoStr, Nome, vQuery, Condicao, VlrTotal, vlrTotalCR, vlrTotalDB ) '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'SELECT '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + dbo.gFunPreencheZero(@vNivel,2) + ''' ,'" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlCod + ', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(CodHis) , '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  Max(NomHis) AS Nome, '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vFiltro + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ''' + @vSQLCond + ''', '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotal),  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalCR), '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '   SUM(vlrTotalDB)  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'FROM '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  #LstInclusaoTmp  '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + 'GROUP BY '" & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  ' + @vSqlGroup " & vbCrLf
        vSQL = vSQL & "    select @vSQL =@vSQL + '  AnoMes '" & vbCrLf
        vSQL = vSQL & "    EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & "    END" & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/****************************************************************" & vbCrLf
        vSQL = vSQL & "   PREENCHE COM O MES ZERO Caso não haja incidência do mesmo" & vbCrLf
        vSQL = vSQL & "****************************************************************/" & vbCrLf
        ' Gives every Codigo a row in the first month column (@ColMesIni), with NULL values, when
        ' it had none. In month mode @ColMesIni is bare YYYYMM text and enters the dynamic SQL as
        ' a number literal; in day mode it is the quoted 'TOTAL'.
        vSQL = vSQL & "select @vSQL ='INSERT INTO #LstTemp  (CodNiv, Codigo, AnoMes, CodigoStr, Nome) '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + 'select distinct '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   CodNiv,Codigo, '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   ' + @ColMesIni + ', '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   CodigoStr, '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   Nome '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + 'from '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   #LstTemp '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + 'where '" & vbCrLf
        vSQL = vSQL & "select @vSQL =@vSQL + '   not exists (select * from #LstTemp Y where Y.AnoMes = ' + @ColMesIni + ' and Y.Codigo = #LstTemp.Codigo) ' " & vbCrLf
        vSQL = vSQL & "EXEC(@vSQL) " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "IF OBJECT_ID('tempdb..#TmpPeriodo') IS NOT NULL DROP TABLE #TmpPeriodo" & vbCrLf
        vSQL = vSQL & "SELECT DISTINCT AnoMes INTO #TmpPeriodo FROM #LstTemp ORDER BY AnoMes " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "/* INSERE A TOTALIZAÇÃO */" & vbCrLf
        ' In month mode outside comparative mode, adds one 'TOTAL' row per level and Codigo that
        ' sums its months. Day-mode rows already carry 'TOTAL', and comparative mode has no total
        ' column.
        vSQL = vSQL & "IF @ColMes<> '''TOTAL''' AND @FlaComparativo = 0 " & vbCrLf
        vSQL = vSQL & "   INSERT INTO #LstTemp (CodNiv, Codigo, CodigoStr, AnoMes, Nome, VlrTotal, vlrTotalCR, vlrTotalDB )" & vbCrLf
        vSQL = vSQL & "   SELECT CodNiv, Codigo, MAX(CodigoStr), 'TOTAL', MAX(nome), SUM(VlrTotal), SUM(VlrTotalCR), SUM(VlrTotalDB) FROM #LstTemp GROUP BY CodNiv, Codigo" & vbCrLf
        vSQL = vSQL & vbCrLf

        ' Completes the grid: every Codigo gets a row with NULL values for each month of
        ' #TabAnoMes it still lacks. A line with amounts in only the first of three listed months
        ' gains rows for the other two, plus 'TOTAL' when that is listed and still missing.
        vSQL = vSQL & "/* INSERE COM TODOS OS MESES QUE FALTAM */" & vbCrLf
        vSQL = vSQL & "INSERT INTO #LstTemp (CodNiv,Codigo, CodigoStr, AnoMes,Nome)" & vbCrLf
        vSQL = vSQL & "SELECT DISTINCT B.CodNiv, B.Codigo, MAX(B.CodigoStr), A.AnoMes, MAX(B.nome)" & vbCrLf
        vSQL = vSQL & "FROM" & vbCrLf
        vSQL = vSQL & "   #TabAnoMes A, " & vbCrLf
        vSQL = vSQL & "   #LstTemp B " & vbCrLf
        vSQL = vSQL & "WHERE " & vbCrLf
        vSQL = vSQL & "   NOT EXISTS (SELECT * FROM #LstTemp Y WHERE Y.Codigo = B.Codigo AND Y.AnoMes = A.AnoMes) " & vbCrLf
        vSQL = vSQL & "GROUP BY" & vbCrLf
        vSQL = vSQL & "   B.CodNiv, B.Codigo, A.AnoMes" & vbCrLf
        vSQL = vSQL & vbCrLf

        vSQL = vSQL & "/****************************************************************" & vbCrLf
        vSQL = vSQL & "   GRAVA A TABELA TEMPORÁRIA E FINALIZA" & vbCrLf
        vSQL = vSQL & "****************************************************************/" & vbCrLf
        ' The result goes to the table named by @NomView. A table of that name found in tempdb is
        ' dropped first, then SELECT INTO copies #LstTemp. QUOTENAME brackets the name, so it is
        ' used as one identifier.
        vSQL = vSQL & "   IF OBJECT_ID('tempdb..' + @NomView) IS NOT NULL " & vbCrLf
        vSQL = vSQL & "      BEGIN" & vbCrLf
        vSQL = vSQL & "      SELECT @vSQL = 'DROP TABLE ' + QUOTENAME(@NomView)" & vbCrLf
        vSQL = vSQL & "      EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & "      END" & vbCrLf
        vSQL = vSQL & "   SELECT @vSQL = 'SELECT * INTO ' + QUOTENAME(@NomView) + ' FROM #LstTemp '" & vbCrLf
        vSQL = vSQL & "   EXEC(@vSQL)" & vbCrLf
        vSQL = vSQL & "   " & vbCrLf
        vSQL = vSQL & "FIM:" & vbCrLf

        ' The procedure's text goes out in one call. The two views are named only inside EXEC
        ' strings, so they are resolved when the procedure runs and need not exist at creation.
        ExecutaSQL(vSQL)

    End Sub

    ''' <summary>
    ''' Rebuilds VW_NFE: one row per invoice item for sales notes (TipNFe 'VDA') and purchase notes
    ''' ('CPA'), with header fields repeated on each item row. Column names come from the first
    ''' SELECT.
    ''' </summary>
    Public Sub mSubAtualizaViewSPEDFISCAL()
        Dim vSQL As String

        On Error Resume Next

        ' Dropped first for the same batch reason as the other objects; errors are ignored, so a
        ' missing view does not stop the method.
        vSQL = "DROP VIEW VW_NFE "
        Call ExecutaSQL(vSQL)

        vSQL = ""
        vSQL = vSQL & "CREATE VIEW [dbo].[VW_NFE] AS " & vbCrLf
        vSQL = vSQL & "select " & vbCrLf
        vSQL = vSQL & "   'VDA' as TipNFe," & vbCrLf
        vSQL = vSQL & "   Nota.SeqReg," & vbCrLf
        vSQL = vSQL & "   Nota.DtaEnt," & vbCrLf
        vSQL = vSQL & "   Cli.EndUF," & vbCrLf
        ' A sales note with TipNot 0 is reported as '1' and any other value as '0'; the emitter
        ' indicator is always '0' in this branch.
        vSQL = vSQL & "   case when Nota.TipNot = 0 then '1' else '0' end as IND_OPER, " & vbCrLf
        vSQL = vSQL & "   '0' as IND_EMIT, " & vbCrLf
        vSQL = vSQL & "   Nota.SeqCli, " & vbCrLf
        vSQL = vSQL & "   CASE " & vbCrLf
        ' COD_MOD is '55' only when FlaNFe is 1; NULL counts as 0 and gives '01'.
        vSQL = vSQL & "      WHEN COALESCE(Nota.FlaNFe,0) = 1 THEN '55' " & vbCrLf
        vSQL = vSQL & "      ELSE '01' " & vbCrLf
        vSQL = vSQL & "   END COD_MOD, " & vbCrLf
        ' Cancellation is tested first, so a note that is both cancelled and complementary gets
        ' '02'.
        vSQL = vSQL & "   CASE " & vbCrLf
        vSQL = vSQL & "      WHEN COALESCE(Nota.FlaCanc,0) = 1 THEN '02' " & vbCrLf
        vSQL = vSQL & "      WHEN COALESCE(Nota.FlaNFComp,0) = 1 THEN '06' " & vbCrLf
        vSQL = vSQL & "      ELSE '00' " & vbCrLf
        vSQL = vSQL & "   END COD_SIT, " & vbCrLf
        vSQL = vSQL & "   Nota.CodSerie as SER, " & vbCrLf
        vSQL = vSQL & "   Nota.CodNot as NUM_DOC, " & vbCrLf
        vSQL = vSQL & "   Nota.ChaveAcesso AS CHV_NFE, " & vbCrLf
        vSQL = vSQL & "   Nota.DtaEnt AS DT_DOC, " & vbCrLf
        vSQL = vSQL & "   Nota.DtaSai AS DT_E_S, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrTotal AS VL_DOC, " & vbCrLf
        ' QtdFat adds two counts: receivables of the note and StMovFatura rows of the note.
        vSQL = vSQL & "   ( SELECT COUNT(*) FROM stMovNotaVda X  " & vbCrLf
        vSQL = vSQL & "     LEFT JOIN StMovPedVenda Y ON Y.SeqEmp = X.SeqEmpOrc AND Y.CodLoj = X.CodLojOrc AND Y.CodMov = X.CodMovOrc  " & vbCrLf
        vSQL = vSQL & "     LEFT JOIN FinOprRecCobr Z ON Z.SeqEmp = X.SeqEmp AND  " & vbCrLf
        vSQL = vSQL & "           Z.CodLoj = X.CodLoj AND  " & vbCrLf
        ' A receivable belongs to the note in one of two ways. If no order is linked (Y.SeqReg
        ' NULL), CodRec must be 'NF' plus the note's SeqReg in 8 digits. If an order is linked,
        ' CodRec must be 'PV' plus the order's SeqReg in 7 digits.
        vSQL = vSQL & "           ( ( Y.SeqReg IS NULL AND SUBSTRING(Z.CodRec,1,2) = 'NF' AND CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg  " & vbCrLf
        vSQL = vSQL & "             ) OR ( " & vbCrLf
        vSQL = vSQL & "               Y.SeqReg IS NOT NULL AND SUBSTRING(Z.CodRec,1,2) = 'PV' AND CONVERT(int, SUBSTRING(Z.CodRec,3,7)) = Y.SeqReg " & vbCrLf
        vSQL = vSQL & "             ) " & vbCrLf
        vSQL = vSQL & "           ) " & vbCrLf
        ' Only entries dated strictly after the note's DtaEnt and with a nonzero value count; one
        ' dated the same day does not.
        vSQL = vSQL & "    WHERE X.SeqReg = Nota.SeqReg AND Z.Data > Nota.DtaEnt AND COALESCE(Z.Valor,0) <> 0 " & vbCrLf
        vSQL = vSQL & "   ) + ( " & vbCrLf
        vSQL = vSQL & "   SELECT COUNT(*) FROM StMovFatura X " & vbCrLf
        vSQL = vSQL & "   WHERE X.SeqNot = Nota.SeqReg AND X.Data > Nota.DtaEnt AND COALESCE(X.Valor,0) <> 0 " & vbCrLf
        vSQL = vSQL & "   ) AS QtdFat ," & vbCrLf
        vSQL = vSQL & "   Nota.VlrDesc as VL_DESC, " & vbCrLf
        vSQL = vSQL & "   0 as VL_ABAT_NT, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrProduto as VL_MERC, " & vbCrLf
        vSQL = vSQL & "   CASE " & vbCrLf
        ' No freight (0 or NULL) gives '9'. Otherwise FreCta '1' gives '0', '2' gives '1', and any
        ' other value gives '0'.
        vSQL = vSQL & "      WHEN COALESCE(Nota.VlrFrete,0) = 0 THEN '9' " & vbCrLf
        vSQL = vSQL & "      WHEN Nota.FreCta = '1' THEN '0' " & vbCrLf
        vSQL = vSQL & "      WHEN Nota.FreCta = '2' THEN '1' " & vbCrLf
        vSQL = vSQL & "      ELSE '0' " & vbCrLf
        vSQL = vSQL & "   END AS IND_FRT, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrFrete as VL_FRT, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrSeguro as VL_SEG, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrOutros as VL_OUT_DA, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrBaseICM as VL_BC_ICMS, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrICMS as VL_ICMS, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrBaseICMSSub as VL_BC_ICMS_ST, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrICMSSub as VL_ICMS_ST, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrIPI as VL_IPI, " & vbCrLf
        ' VL_PIS sums, over the note's 'VEND' items, rate × item total / 100. The rate comes from
        ' the item, then its SysClasFiscal row, then the company. A negative item or
        ' classification rate counts as 0. Example: rate 1.65 on an item of 1000 gives 16.5.
        vSQL = vSQL & "   (select SUM(CASE WHEN COALESCE(Y.AliPIS, Z.AliPIS,0) >= 0 THEN COALESCE(Y.AliPIS, Z.AliPIS, X.AliPIS ) * Y.VlrTotal / 100 ELSE 0 END) " & vbCrLf
        vSQL = vSQL & "    from StmovItemVda Y " & vbCrLf
        vSQL = vSQL & "         LEFT JOIN SysClasFiscal Z ON Z.CodClas = Y.ClasFis " & vbCrLf
        vSQL = vSQL & "         LEFT JOIN SysEmpresa X ON X.SeqReg = Nota.SeqEmp" & vbCrLf
        vSQL = vSQL & "    where Y.TipMov =  'VEND' AND Y.SeqEmp = Nota.SeqEmp AND Y.CodLoj = Nota.CodLoj AND Y.CodMov = Nota.CodMov) AS VL_PIS, " & vbCrLf
        ' VL_COFINS is computed the same way from the AliCofins columns.
        vSQL = vSQL & "   (select SUM(CASE WHEN COALESCE(Y.AliCofins, Z.AliCofins,0) >= 0 THEN COALESCE(Y.AliCofins, Z.AliCofins, X.AliCofins ) * Y.VlrTotal / 100 ELSE 0 END) " & vbCrLf
        vSQL = vSQL & "    from StmovItemVda Y  " & vbCrLf
        vSQL = vSQL & "         LEFT JOIN SysClasFiscal Z ON Z.CodClas = Y.ClasFis  " & vbCrLf
        vSQL = vSQL & "         LEFT JOIN SysEmpresa X ON X.SeqReg = Nota.SeqEmp" & vbCrLf
        vSQL = vSQL & "    where Y.TipMov =  'VEND' AND Y.SeqEmp = Nota.SeqEmp AND Y.CodLoj = Nota.CodLoj AND Y.CodMov = Nota.CodMov) AS VL_COFINS," & vbCrLf
        vSQL = vSQL & "    /* ITENS DA NFe */" & vbCrLf
        vSQL = vSQL & "    Item.SeqOrdDoc AS NUM_ITEM," & vbCrLf
        vSQL = vSQL & "    RTRIM(COALESCE(Item.CodMat,'')) + RTRIM(COALESCE(Item.CodVar,'')) AS COD_ITEM," & vbCrLf
        vSQL = vSQL & "    Item.Descricao AS DESCR_COMPL," & vbCrLf
        ' COD_NCM keeps characters 1–4, 6–7 and 9–10 of CodClasExt, dropping the separators at
        ' positions 5 and 8: 'AAAA.BB.CC' becomes 'AAAABBCC'.
        vSQL = vSQL & "    SUBSTRING(Clas.CodClasExt,1,4)+SUBSTRING(Clas.CodClasExt,6,2)+SUBSTRING(Clas.CodClasExt,9,2) AS COD_NCM," & vbCrLf
        vSQL = vSQL & "    Item.Qtde AS QTD," & vbCrLf
        vSQL = vSQL & "    Prod.UN AS UNID," & vbCrLf
        vSQL = vSQL & "    Item.VlrUnit AS VL_ITEM," & vbCrLf
        vSQL = vSQL & "    CASE " & vbCrLf
        ' The operation code is the item's codcfo, else the CST table's, else the note's. When it
        ' starts with '3', the item total is the ICMS base. Otherwise it is item total plus IPI
        ' rounded to 2 places, minus discount, plus freight, insurance, other costs and ICMS ST.
        ' Example: 1000 with IPI 10 %, discount 50 and freight 20 gives 1000 + 100 - 50 + 20 =
        ' 1070.
        vSQL = vSQL & "       WHEN SUBSTRING(COALESCE(Item.codcfo, CSTN.CodCFOP, Nota.CfoOpr),1,1) = '3' THEN Item.vlrBase" & vbCrLf
        vSQL = vSQL & "       ELSE " & vbCrLf
        vSQL = vSQL & "         Item.VlrTotal + round((Item.VlrTotal * Item.PerIPI / 100),2) - " & vbCrLf
        vSQL = vSQL & "            COALESCE(Item.vlrDesconto,0) + " & vbCrLf
        vSQL = vSQL & "            COALESCE(Item.vlrFrete,0) + " & vbCrLf
        vSQL = vSQL & "            COALESCE(Item.vlrSeguro,0) + " & vbCrLf
        vSQL = vSQL & "            COALESCE(Item.vlrOutro,0) +" & vbCrLf
        vSQL = vSQL & "            COALESCE(Item.vlrICMSSub,0) " & vbCrLf
        vSQL = vSQL & "    END AS VL_TOTAL_ITEM," & vbCrLf
        vSQL = vSQL & "    Item.VlrDesconto AS VL_DESC_ITEM," & vbCrLf
        vSQL = vSQL & "    '0' AS IND_MOV, " & vbCrLf
        vSQL = vSQL & "    CASE " & vbCrLf
        ' CST_ICMS keeps 3- or 4-character codes, turns blank into '000' and '01' into '010', and
        ' prefixes '0' to other 2-character codes, so '20' becomes '020'. Anything else, such as a
        ' 1-character code, becomes '000'.
        vSQL = vSQL & "       WHEN DATALENGTH(RTRIM(Item.SitTrib)) = 4 THEN Item.SitTrib" & vbCrLf
        vSQL = vSQL & "       WHEN DATALENGTH(RTRIM(Item.SitTrib)) = 3 THEN Item.SitTrib" & vbCrLf
        vSQL = vSQL & "       WHEN RTRIM(Item.SitTrib) = '' THEN '000' " & vbCrLf
        vSQL = vSQL & "       WHEN RTRIM(Item.SitTrib) = '01' THEN '010' " & vbCrLf
        vSQL = vSQL & "       WHEN DATALENGTH(RTRIM(Item.SitTrib)) = 2 THEN '0' + Item.SitTrib " & vbCrLf
        vSQL = vSQL & "       ELSE '000' " & vbCrLf
        vSQL = vSQL & "    END AS CST_ICMS," & vbCrLf
        ' CFOP takes the first four characters of the first non-NULL among the item, CST-table and
        ' note operation codes; COD_NAT keeps that value whole.
        vSQL = vSQL & "    SUBSTRING(COALESCE(Item.codcfo, CSTN.CodCFOP, Nota.CfoOpr),1,4) AS CFOP," & vbCrLf
        vSQL = vSQL & "    COALESCE(Item.codcfo, CSTN.CodCFOP, Nota.CfoOpr) AS COD_NAT," & vbCrLf
        vSQL = vSQL & "    Item.vlrBase AS VL_BC_ICMS_ITEM," & vbCrLf
        vSQL = vSQL & "    Item.PerIcms AS ALIQ_ICMS," & vbCrLf
        vSQL = vSQL & "    Item.vlrICMS AS VL_ICMS_ITEM," & vbCrLf
        vSQL = vSQL & "    Item.vlrBaseSub AS VL_BC_ICMS_ST_ITEM," & vbCrLf
        ' The ST rate is reported, as the note's AliICMSNF, only for items with a nonzero ST base.
        vSQL = vSQL & "    CASE WHEN COALESCE(Item.vlrBaseSub,0) <> 0 THEN Nota.AliICMSNF ELSE NULL END AS ALIQ_ST," & vbCrLf
        vSQL = vSQL & "    Item.vlrICMSSub AS VL_ICMS_ST_ITEM," & vbCrLf
        vSQL = vSQL & "    '0' AS IND_APUR," & vbCrLf
        ' CST_IPI is '00' when the operation code's first character compares as text at or below
        ' '3', and '50' otherwise. A NULL code also gives '50'.
        vSQL = vSQL & "    CASE WHEN SUBSTRING(COALESCE(Item.codcfo, CSTN.CodCFOP, Nota.CfoOpr),1,1) <= '3' THEN '00' ELSE '50' END CST_IPI," & vbCrLf
        vSQL = vSQL & "    Item.VlrTotal AS VL_BC_IPI," & vbCrLf
        vSQL = vSQL & "    Item.PerIPI AS ALIQ_IPI," & vbCrLf
        vSQL = vSQL & "    round((Item.VlrTotal * Item.PerIPI / 100),2) AS VL_IPI_ITEM," & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "    CASE " & vbCrLf
        ' CST_PIS treats the classification's AliPIS as a code when it is 0 or one of -4, -6, -8,
        ' -9. A NULL becomes -1 and matches none of them. The item → classification → company rate
        ' chain then chooses between '07' (rate 0) and '01'.
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliPIS, -1) = 0 THEN '07' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliPIS, -1) = -4 THEN '04' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliPIS, -1) = -6 THEN '06' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliPIS, -1) = -8 THEN '08' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliPIS, -1) = -9 THEN '09' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Item.AliPIS, Clas.AliPIS, Emp.AliPIS) = 0 THEN '07' " & vbCrLf
        vSQL = vSQL & "       ELSE '01' " & vbCrLf
        vSQL = vSQL & "    END AS CST_PIS," & vbCrLf
        vSQL = vSQL & "    Item.VlrTotal AS VL_BC_PIS," & vbCrLf
        ' Rate and value follow the same chain. When the item or classification rate is negative,
        ' both become 0; a missing rate in the value formula counts as 0.
        vSQL = vSQL & "    CASE WHEN COALESCE(Item.AliPIS, Clas.AliPIS, 0) >= 0 THEN COALESCE(Item.AliPIS, Clas.AliPIS, Emp.AliPIS) ELSE 0 END AS ALIQ_PIS," & vbCrLf
        vSQL = vSQL & "    CASE WHEN COALESCE(Item.AliPIS, Clas.AliPIS, 0) >= 0 THEN COALESCE(Item.AliPIS, Clas.AliPIS, Emp.AliPIS, 0) * Item.VlrTotal / 100 ELSE 0 END AS VL_PIS_ITEM," & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "    CASE " & vbCrLf
        ' CST_COFINS and the COFINS rate and value mirror the PIS columns on the AliCofins fields.
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliCofins, -1) = 0 THEN '07' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliCofins, -1) = -4 THEN '04' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliCofins, -1) = -6 THEN '06' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliCofins, -1) = -8 THEN '08' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Clas.AliCofins, -1) = -9 THEN '09' " & vbCrLf
        vSQL = vSQL & "       WHEN COALESCE(Item.AliCofins, Clas.AliCofins, Emp.AliCofins) = 0 THEN '07' " & vbCrLf
        vSQL = vSQL & "       ELSE '01' " & vbCrLf
        vSQL = vSQL & "    END AS CST_COFINS," & vbCrLf
        vSQL = vSQL & "    Item.VlrTotal AS VL_BC_COFINS," & vbCrLf
        vSQL = vSQL & "    CASE WHEN COALESCE(Item.AliCofins, Clas.AliCofins, 0) >= 0 THEN COALESCE(Item.AliCofins, Clas.AliCofins, Emp.AliCofins) ELSE 0 END AS ALIQ_COFINS," & vbCrLf
        vSQL = vSQL & "    CASE WHEN COALESCE(Item.AliCofins, Clas.AliCofins, 0) >= 0 THEN COALESCE(Item.AliCofins, Clas.AliCofins, Emp.AliCofins, 0) * Item.VlrTotal / 100 ELSE 0 END AS VL_COFINS_ITEM" & vbCrLf
        vSQL = vSQL & "from " & vbCrLf
        vSQL = vSQL & "   stMovNotaVda Nota" & vbCrLf
        vSQL = vSQL & "   left join StCliente Cli on Cli.SeqReg = Nota.SeqCli" & vbCrLf
        vSQL = vSQL & "   left join SysEmpresa Emp ON Emp.SeqReg = Nota.SeqEmp" & vbCrLf
        ' Items are joined only for notes that are neither cancelled nor complementary. Other
        ' notes still appear once, with NULL item columns, because this is a LEFT JOIN.
        vSQL = vSQL & "   left join StmovItemVda Item" & vbCrLf
        vSQL = vSQL & "     on Item.TipMov =  'VEND' AND Item.SeqEmp = Nota.SeqEmp AND Item.CodLoj = Nota.CodLoj AND " & vbCrLf
        vSQL = vSQL & "        Item.CodMov = Nota.CodMov AND COALESCE(Nota.FlaCanc,0) = 0 AND COALESCE(Nota.FlaNFComp,0) = 0" & vbCrLf
        vSQL = vSQL & "   left join StCadpro Prod" & vbCrLf
        ' The item's product supplies the unit, and the product's classification (Clas) drives
        ' NCM, CST and the rate chain. The header sums above use the classification named on the
        ' item instead.
        vSQL = vSQL & "     on Prod.CodPrd = Item.CodMat" & vbCrLf
        vSQL = vSQL & "   left join SysClasFiscal Clas " & vbCrLf
        vSQL = vSQL & "     on Clas.CodClas = Prod.ClasFis" & vbCrLf
        vSQL = vSQL & "   left join StMovNotaCST CSTN" & vbCrLf
        vSQL = vSQL & "     on CSTN.SeqRegNot = Nota.SeqReg AND " & vbCrLf
        ' The CST table row is matched by a 2-character code derived from SitTrib. A 3-character
        ' code gives its last two characters, blank gives '00', '01' gives '10', other 2-character
        ' codes stay as they are, and anything else gives '00'. The row's CodCFOP is the second
        ' choice for the operation code.
        vSQL = vSQL & "        CSTN.CodCST = " & vbCrLf
        vSQL = vSQL & "        CASE " & vbCrLf
        vSQL = vSQL & "           WHEN DATALENGTH(RTRIM(Item.SitTrib)) = 3 THEN SUBSTRING(Item.SitTrib,2,2) " & vbCrLf
        vSQL = vSQL & "           WHEN RTRIM(Item.SitTrib) = '' THEN '00' " & vbCrLf
        vSQL = vSQL & "           WHEN RTRIM(Item.SitTrib) = '01' THEN '10' " & vbCrLf
        vSQL = vSQL & "           WHEN DATALENGTH(RTRIM(Item.SitTrib)) = 2 THEN Item.SitTrib " & vbCrLf
        vSQL = vSQL & "           ELSE '00' " & vbCrLf
        vSQL = vSQL & "        END " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "UNION " & vbCrLf
        vSQL = vSQL & vbCrLf
        vSQL = vSQL & "SELECT " & vbCrLf
        ' Purchase branch: supplier notes from stMovNotaCpa, always entries ('0') issued by third
        ' parties ('1'), with model '55'.
        vSQL = vSQL & "   'CPA' as TipNFe," & vbCrLf
        vSQL = vSQL & "   Nota.SeqReg," & vbCrLf
        vSQL = vSQL & "   Nota.DtaEnt," & vbCrLf
        vSQL = vSQL & "   Cli.EndUF," & vbCrLf
        vSQL = vSQL & "   '0' as IND_OPER, /* 0 - Entrada */" & vbCrLf
        vSQL = vSQL & "   '1' as IND_EMIT, /* 1 - Emitido por terceiros */" & vbCrLf
        vSQL = vSQL & "   Nota.SeqFor AS SeqCli, " & vbCrLf
        vSQL = vSQL & "   '55' AS COD_MOD, " & vbCrLf
        vSQL = vSQL & "   CASE " & vbCrLf
        vSQL = vSQL & "      WHEN COALESCE(Nota.FlaCanc,0) = 1 THEN '02' " & vbCrLf
        vSQL = vSQL & "      WHEN COALESCE(Nota.FlaNFComp,0) = 1 THEN '06' " & vbCrLf
        vSQL = vSQL & "      ELSE '00' " & vbCrLf
        vSQL = vSQL & "   END COD_SIT, " & vbCrLf
        vSQL = vSQL & "   Nota.CodSerie as SER, " & vbCrLf
        vSQL = vSQL & "   Nota.CodNot as NUM_DOC, " & vbCrLf
        vSQL = vSQL & "   Nota.ChaveAcesso AS CHV_NFE, " & vbCrLf
        vSQL = vSQL & "   Nota.DtaEnt AS DT_DOC, " & vbCrLf
        ' DT_E_S falls back to DtaEnt when DtaSai is NULL.
        vSQL = vSQL & "   COALESCE(Nota.DtaSai, Nota.DtaEnt) AS DT_E_S, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrTotal AS VL_DOC, " & vbCrLf
        vSQL = vSQL & "   ( " & vbCrLf
        ' QtdFat counts the 'NFCP' payments recorded against this note.
        vSQL = vSQL & "      SELECT COUNT(*) FROM FinMovPagamento X " & vbCrLf
        vSQL = vSQL & "      WHERE X.TipMov = 'NFCP' and X.SeqDoc = Nota.SeqReg " & vbCrLf
        vSQL = vSQL & "   ) AS QtdFat ," & vbCrLf
        vSQL = vSQL & "   Nota.VlrDesc as VL_DESC, " & vbCrLf
        vSQL = vSQL & "   0 as VL_ABAT_NT, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrProduto as VL_MERC, " & vbCrLf
        vSQL = vSQL & "   CASE " & vbCrLf
        vSQL = vSQL & "      WHEN COALESCE(Nota.VlrFrete,0) = 0 THEN '9' /* Sem cobrança do Frete */" & vbCrLf
        vSQL = vSQL & "      ELSE '0'                                    /* Por conta do emitente */" & vbCrLf
        vSQL = vSQL & "   END AS IND_FRT, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrFrete as VL_FRT, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrSeguro as VL_SEG, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrOutros as VL_OUT_DA, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrBaseICMS as VL_BC_ICMS, " & vbCrLf
        vSQL = vSQL & "   Nota.VlrICMS as VL_ICMS, " & vbCrLf
        ' ST, IPI, PIS and COFINS are reported as 0 or empty in this branch, at header and item
        ' level alike.
        vSQL = vSQL & "   0 as VL_BC_ICMS_ST, " & vbCrLf
        vSQL = vSQL & "   0 as VL_ICMS_ST, " & vbCrLf
        vSQL = vSQL & "   0 as VL_IPI, " & vbCrLf
        vSQL = vSQL & "   0 AS VL_PIS, " & vbCrLf
        vSQL = vSQL & "   0 AS VL_COFINS," & vbCrLf
        vSQL = vSQL & "   /* ITENS DA NFe */" & vbCrLf
        vSQL = vSQL & "   Item.SeqOrdDoc AS NUM_ITEM," & vbCrLf
        vSQL = vSQL & "   RTRIM(COALESCE(Item.CodMat,'')) + RTRIM(COALESCE(Item.CodVar,'')) AS COD_ITEM," & vbCrLf
        vSQL = vSQL & "   Item.Descricao AS DESCR_COMPL," & vbCrLf
        ' NCM comes from the item's own ClaFisExt, with the same character selection as in the
        ' sales branch.
        vSQL = vSQL & "   SUBSTRING(Item.ClaFisExt,1,4)+SUBSTRING(Item.ClaFisExt,6,2)+SUBSTRING(Item.ClaFisExt,9,2) AS COD_NCM," & vbCrLf
        vSQL = vSQL & "   Item.Qtde AS QTD," & vbCrLf
        vSQL = vSQL & "   Item.UN AS UNID," & vbCrLf
        vSQL = vSQL & "   Item.VlrUnit AS VL_ITEM," & vbCrLf
        ' The item total uses the sales branch's formula for codes not starting with '3', with no
        ' CFOP test.
        vSQL = vSQL & "      Item.VlrTotal + " & vbCrLf
        vSQL = vSQL & "       round((Item.VlrTotal * Item.PerIPI / 100),2) - " & vbCrLf
        vSQL = vSQL & "       COALESCE(Item.vlrDesconto,0) + " & vbCrLf
        vSQL = vSQL & "       COALESCE(Item.vlrFrete,0) + " & vbCrLf
        vSQL = vSQL & "       COALESCE(Item.vlrSeguro,0) + " & vbCrLf
        vSQL = vSQL & "       COALESCE(Item.vlrOutro,0) +" & vbCrLf
        vSQL = vSQL & "       COALESCE(Item.vlrICMSSub,0) " & vbCrLf
        vSQL = vSQL & "   AS VL_TOTAL_ITEM," & vbCrLf
        vSQL = vSQL & "   Item.VlrDesconto AS VL_DESC_ITEM," & vbCrLf
        vSQL = vSQL & "   '0' AS IND_MOV, " & vbCrLf
        vSQL = vSQL & "   Item.SitTrib AS CST_ICMS," & vbCrLf
        vSQL = vSQL & "   SUBSTRING(Item.codcfo,1,4) AS CFOP," & vbCrLf
        vSQL = vSQL & "   '' AS COD_NAT," & vbCrLf
        vSQL = vSQL & "   Item.vlrBase AS VL_BC_ICMS_ITEM," & vbCrLf
        vSQL = vSQL & "   Item.PerIcms AS ALIQ_ICMS," & vbCrLf
        vSQL = vSQL & "   Item.vlrICMS AS VL_ICMS_ITEM," & vbCrLf
        vSQL = vSQL & "   0 AS VL_BC_ICMS_ST_ITEM," & vbCrLf
        vSQL = vSQL & "   0 AS ALIQ_ST," & vbCrLf
        vSQL = vSQL & "   0 AS VL_ICMS_ST_ITEM," & vbCrLf
        vSQL = vSQL & "   '0' AS IND_APUR,  /* Indice de apuração 0-Mensal */" & vbCrLf
        vSQL = vSQL & "   '' AS CST_IPI," & vbCrLf
        vSQL = vSQL & "   0 AS VL_BC_IPI," & vbCrLf
        vSQL = vSQL & "   0 AS ALIQ_IPI," & vbCrLf
        vSQL = vSQL & "   0 AS VL_IPI_ITEM," & vbCrLf
        vSQL = vSQL & "   '' AS CST_PIS, " & vbCrLf
        vSQL = vSQL & "   0 AS VL_BC_PIS," & vbCrLf
        vSQL = vSQL & "   0 AS ALIQ_PIS," & vbCrLf
        vSQL = vSQL & "   0 AS VL_PIS_ITEM," & vbCrLf
        vSQL = vSQL & "   '' AS CST_COFINS,  /* Ver com o contador */" & vbCrLf
        vSQL = vSQL & "   0 AS VL_BC_COFINS," & vbCrLf
        vSQL = vSQL & "   0 AS ALIQ_COFINS," & vbCrLf
        vSQL = vSQL & "   0 AS VL_COFINS_ITEM" & vbCrLf
        vSQL = vSQL & "from " & vbCrLf
        vSQL = vSQL & "   stMovNotaCpa Nota" & vbCrLf
        vSQL = vSQL & "   left join StFornec Cli on Cli.SeqReg = Nota.SeqFor" & vbCrLf
        ' Items are matched on company, store and CodMov. The WHERE on Item.TipMov = 'COMP' then
        ' drops notes without such items, so unlike the sales branch, a purchase note never
        ' appears without item columns.
        vSQL = vSQL & "   left join StmovItemVda Item" & vbCrLf
        vSQL = vSQL & "     on  Item.SeqEmp = Nota.SeqEmp AND Item.CodLoj = Nota.CodLoj AND " & vbCrLf
        vSQL = vSQL & "        Item.CodMov = Nota.CodMov " & vbCrLf
        vSQL = vSQL & "   left join StCadpro Prod" & vbCrLf
        vSQL = vSQL & "     on Prod.CodPrd = Item.CodMat" & vbCrLf
        vSQL = vSQL & "where " & vbCrLf
        vSQL = vSQL & "   Item.TipMov =  'COMP' " & vbCrLf

        ' The whole view goes out in one call. The DROP has already run, so a failed CREATE leaves
        ' the database without VW_NFE.
        ExecutaSQL(vSQL)

    End Sub

End Module
