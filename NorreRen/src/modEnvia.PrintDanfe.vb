' Draws one page of a DANFE, the printed form of an NF-e sales note, each time the print engine
' raises PrintPage, reading the note chosen by mnSeqRegImp from the database. On the call where
' mnQtdPag is 0, it sizes the item-table columns from the widest values and runs a simulated item
' layout to count pages, adding one page per accepted correction letter. Every page then draws the
' form mask, header, emitter and page number; the first page also prints recipient, totals,
' transport, additional data and installments. Listed items resume from mnSeqOrdImp and grouped
' items from msDescComp. Once items and observations are done, pages switch to correction letters
' resumed by mnSeqEvento, and each exit sets e.HasMorePages.
Option Compare Text

Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Imports System
Imports System.IO.Compression
Imports Ionic.Zip

Partial Public Class modEnvia

    ''' <summary>
    ''' Each call draws exactly one page and leaves e.HasMorePages set, True when more must follow.
    ''' No local survives between calls, so position and state are carried in class fields: mnIndPag
    ''' counts pages drawn, mnQtdPag stays 0 until the sizing block runs, the mnPrtLar and mnPrtIni
    ''' fields hold column geometry, and mnSeqOrdImp, msDescComp, mnFlaImpCCe, mnTemCCe and
    ''' mnSeqEvento mark where the next page resumes. The method only advances these fields, so they
    ''' have to be back at their starting values before another print job begins.
    ''' </summary>
    Sub mSubPrintDanfe(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '------------------------------------------------------------------------------
        Dim oDynPag1 As SqlClient.SqlDataReader = Nothing
        Dim lSQL As String = ""
        '
        'Numeração da NF-e
        Dim lModNot As String = "55"
        ' Fixed at "1" and used only inside the contingency control string, right after the state
        ' code taken from SysEstado.
        Dim cVerNot As String = "1"
        '
        'Fonte padrão
        Dim cFonteGrd As String = "Arial"
        '
        'Valores da fatura
        Dim lVlrTot As Single = 0
        ' lValDup receives the note's VlrFatura and lQtdFat the QtdFat count from the main query,
        ' both only on page 1; the installment block compares lValDup with the sum of the listed
        ' titles to choose between stored amounts and an even split.
        Dim lValDup As Single = 0
        Dim lQtdFat As Integer = 0
        '
        'Dados do emitente
        Dim lPrtDocCGC As String = ""
        ' Emitter fields are filled from SysEmpresa on every page and drawn in the header box;
        ' lPrtIscMun receives CodIBGE from the joined SysEstado row.
        Dim lPrtEstUFE As String = ""
        Dim lPrtEndCid As String = ""
        Dim lPrtRazSoc As String = ""
        Dim lPrtNomEmp As String = ""
        Dim lPrtEndNom As String = ""
        Dim lPrtEndNum As String = ""
        Dim lPrtEndCpl As String = ""
        Dim lPrtEndBai As String = ""
        Dim lPrtDocCEP As String = ""
        Dim lPrtNumCel As String = ""
        Dim lPrtNumFax As String = ""
        ' lPrtSitEnt receives EmailNFe and lNOBSCPL receives SiteNFe; each produces its own header
        ' line only when it is not empty.
        Dim lPrtSitEnt As String = ""
        Dim lNOBSCPL As String = ""
        Dim lPrtDocIES As String = ""
        Dim lPrtIscMun As String = ""
        Dim lPrtCfoOpr As String = ""
        '
        Dim lVlrSRF As Single = 0
        'Soma dos itens agrupados (nota complementar)
        Dim lVlrTotCon As Single = 0
        ' lUFClie is the recipient's EndUF. The item print queries use it, with quotes doubled, to
        ' join SysClasEst for the state-specific MVA. lAliICM comes from the note's AliICMSNF and
        ' is printed as the ICMS-ST rate in each item's additional-data line.
        Dim lUFClie As String = ""
        Dim lAliICM As Single = 0
        '
        Dim lPrtNumNot As String
        Dim lPrtNumcNF As String = ""
        ' Receives DtaEnt from the main query; its two-digit day of month is the last part of the
        ' contingency control string before the check digit.
        Dim lPrtDtaDoc As Date
        Dim lPrtSerie As String = ""
        Dim lPrtEndEnt As String = ""
        '
        'Variaveis da Tabela dos Totais
        Dim lVlrTotTrib As Single = 0
        Dim lVlrTotTrEst As Single = 0
        Dim lVlrFCPTT As Single = 0
        ' vICMSUFDest and vICMSUFRemet land in these two; when either is nonzero the
        ' additional-data box gains an Emenda Constitucional 87/2015 line showing both amounts.
        Dim lVlrICMSDest As Single = 0 'Icms UF DEST e Remetente.
        Dim lVlrICMS As Single = 0 'Icms UF DEST e Remetente.
        ' Set only in the totals branch taken when lFlaNotRef is not 1, and there to 0 when
        ' lFlaImpCon is 2, otherwise to the note's VlrTotal. Everywhere else it stays 0. The IBPT
        ' tax line is printed only when this is nonzero, because it is also the divisor of the
        ' IBPT percentage.
        Dim lVlrTotProd As Single = 0
        '
        Dim lObsCorpNota As String = ""
        ' Collects the note-level FCP, FCP-ST and FCP-UF Destino totals as text; when not empty it
        ' is appended at the end of the additional data behind an "Inf. Fisco:" prefix.
        Dim lNOBSFCO As String = ""
        '
        Dim lFlaImpFam As Integer = 0
        Dim lFlaNotCnc As Boolean = False
        ' Chooses which item sets print: 0 prints only the listed items; 1 prints the listed items
        ' followed by items summed per product; 2 prints only the summed items, whose total then
        ' replaces both the note total and the product total. FlaNFComp values 1 and 4 force 0;
        ' otherwise the value is FlaComp of the note's operation.
        Dim lFlaImpCon As Integer = 0
        ' Taken from FlaImp of the operation. It is handed to gSubmImprimeMascaraDanfe and, when
        ' 1, switches the second totals row to the layout that starts with a VlrII field and
        ' shifts every other amount.
        Dim lFlaNotRef As Integer = 0
        ' True when FlaNFComp is 4. It replaces the QtdFat subquery with a constant 0, so no
        ' installments are printed for such a note.
        Dim lNFComp4 As Boolean = False
        '
        Dim lNotChavAce As String
        Dim lDigContig As String = ""
        ' Check digit returned by mFunDigVerMod11 for the contingency string; it is appended to
        ' the string before the string is printed and encoded as a second barcode.
        Dim lDigVerMod11 As String
        '
        'Variáveis Auxiliares
        Dim cPrtVerAux As Single = 0
        'Pequeno ajuste na margem superior e esquerda
        Dim cPrtVerLin As Integer = CInt(-0.25 * gCen2Pix() + (gMargTop * gCen2Pix()))
        ' Top and left offsets are the configured margins minus 0.25 multiples of gCen2Pix(),
        ' called units in the comments below. CInt rounds the top offset to a whole value while
        ' the left one stays fractional. Every position on the page is added to one of these, so
        ' changing either moves the whole form.
        Dim cPrtHorLin As Single = (-0.25 * gCen2Pix() + (gMargEsq * gCen2Pix()))
        Dim cPrtIniPro As Single = 0
        Dim lPrtVerLin As Single = 0
        '
        Dim oFonte As System.Drawing.Font
        ' Reused for every text call. After gfunPrintTexto or gfunPrintTextoDum returns, the code
        ' reads oPonto.Y as the bottom of what was laid out, which is how row heights are found;
        ' that is why Y and X are set again before each call.
        Dim oPonto As New System.Drawing.PointF
        Dim lPrtTexto As String
        Dim lPrtCodMat As String
        '
        Dim lRepInd As Integer

        Dim lPrtLinTit As Integer = 4
        Dim lPrtLinEnd As Integer = 4

        Dim lPrtNumLin As Integer = 0
        ' Never changed in this method, so the correction-letter pages are always added to the
        ' page count.
        Dim lPrtSaltPg As Integer = 1

        Dim lIndIBPTChv As String

        ' True when the note has rows in StMovNotaVdaPed. Together with a nonzero gParNFeMult, it
        ' narrows installment matching to titles coded 'NF' plus this note's SeqReg.
        Dim lPrtPedVen As Boolean = False
        'Retornar o código do material ou o código interno (0 = Código Material, 1 = Código Interno)
        lRepInd = gFunPegaParametro("gParCodMatInt", "1")
        ' Passed as the last argument to gFunCheckDec for every quantity, both when sizing the
        ' quantity column and when printing, so the two passes format quantities alike.
        Dim gParCodQtdDecItens As Integer = Val(gFunPegaRegistro("DecQtde", "2", 1))
        Dim gParQtdCasaDec As Integer = Val(gFunPegaParametro("gParQtdCasaDec", "2"))

        Dim gParMatCasaDecVend As Integer = Val(gFunPegaParametro("gParMatCasaDecVend", "2"))

        Dim gParCalcImposto As Integer = Val(gFunPegaParametro("gParCalcImposto", "0"))

        Dim gParNFeMult As Integer = Val(gFunPegaParametro("gParNFeMult", "0"))
        '
        msContdhCont = ""
        msContxJust = ""
        mnContig2 = False
        '
        lSQL = ""
        ' Reads the note's status and printing flags, together with the operation flags from
        ' SysNatOperacao. QtdPed counts the note's order links in StMovNotaVdaPed. The query runs
        ' on every page, so the flags are recomputed on each call rather than cached. If no row
        ' comes back, every flag keeps its initial value.
        lSQL = lSQL & "SELECT "
        lSQL = lSQL & "   A.StatusNFE,  "
        lSQL = lSQL & "   A.FlaImpFam,  "
        lSQL = lSQL & "   A.ContxJust,  "
        lSQL = lSQL & "   A.ContdhCont,  "
        lSQL = lSQL & "   A.FlaNFComp, "
        lSQL = lSQL & "   B.FlaComp, "
        lSQL = lSQL & "   B.FlaImp, "
        lSQL = lSQL & "   (SELECT COUNT(*) FROM StMovNotaVdaPed Y WHERE Y.SeqNotVda = A.SeqReg) AS QtdPed "
        lSQL = lSQL & "FROM "
        lSQL = lSQL & "   StMovNotaVda A "
        lSQL = lSQL & "   LEFT JOIN SysNatOperacao B "
        lSQL = lSQL & "      ON B.CodCFO = A.CfoOpr  "
        lSQL = lSQL & "WHERE "
        lSQL = lSQL & "   A.SeqReg = " & Trim(mnSeqRegImp) & " "
        '
        If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
            If oDynPag1.Read Then
                'Salva para imprimir cancelada se pode imprimir
                If gFunMostra(oDynPag1, "StatusNFE", 0) < 5 Then
                    lFlaNotCnc = True
                Else
                    lFlaNotCnc = False
                End If
                If gFunMostra(oDynPag1, "QtdPed", 0) > 0 Then lPrtPedVen = True
                '
                lFlaImpFam = gFunMostra(oDynPag1, "FlaImpFam", 0)
                'Tratar Não Fiscal Comp.
                If gFunMostra(oDynPag1, "FlaNFComp", 0) = 1 Then
                    ' FlaNFComp overrides the operation: 1 and 4 both print only the listed items,
                    ' and 4 also drops installments through lNFComp4. Any other FlaNFComp uses
                    ' FlaComp from the joined operation.
                    lFlaImpCon = 0
                ElseIf gFunMostra(oDynPag1, "FlaNFComp", 0) = 4 Then
                    lFlaImpCon = 0
                    lNFComp4 = True
                Else
                    lFlaImpCon = gFunMostra(oDynPag1, "FlaComp", 0)
                End If
                lFlaNotRef = gFunMostra(oDynPag1, "FlaImp", 0)
                '
                msContdhCont = gFunMostra(oDynPag1, "ContdhCont", "")
                msContxJust = gFunMostra(oDynPag1, "ContxJust", "")
                If gFunMostra(oDynPag1, "ContdhCont", "") <> "" Then
                    mnContig2 = True
                End If

            End If
            oDynPag1.Close()
        End If

        '------------------------------
        'Incializa o Número de Paginas
        mnIndPag = mnIndPag + 1
        ' The whole sizing block runs only while mnQtdPag is 0, which is the first page of the
        ' job. It fixes the item-table columns and the page count once. Later pages reuse the mn
        ' fields, so columns line up from page to page and the "page of" total stays constant.
        If mnQtdPag = 0 Then
            ' Starting widths in units; the loop below only widens them. With these defaults the
            ' thirteen fixed columns take 13.5 units, which leaves 20.1 - 13.5 - 0.25 = 6.35 units
            ' for the description. Cfo, AIc and AIp are never measured and keep these widths.
            mnPrtLarCod = 1.2 * gCen2Pix()
            mnPrtLarCFi = 1.0 * gCen2Pix()
            mnPrtLarCst = 0.6 * gCen2Pix()
            mnPrtLarCfo = 0.8 * gCen2Pix()
            mnPrtLarUND = 0.7 * gCen2Pix()
            mnPrtLarQtd = 1.0 * gCen2Pix()
            mnPrtLarVUn = 1.3 * gCen2Pix()
            mnPrtLarVTo = 1.5 * gCen2Pix()
            mnPrtLarBIc = 1.5 * gCen2Pix()
            mnPrtLarIcm = 1.3 * gCen2Pix()
            mnPrtLarVIP = 1.0 * gCen2Pix()
            mnPrtLarAIc = 0.7 * gCen2Pix()
            mnPrtLarAIp = 0.9 * gCen2Pix()

            'Pega o formato do Produto
            If lFlaImpFam <> 0 Then
                '
                'Mascara Garantindo a ordem de digitação
                '------------------------------------------
                lSQL = ""
                ' Family mode takes the rows of movement type VDAF straight from StMovItemVda,
                ' with CodInt equal to CodMat and no product-table join, so codes and descriptions
                ' are those stored on the items. Its rows are ordered by SeqOrdDoc, the order in
                ' which they were entered.
                lSQL = lSQL & "SELECT  "
                lSQL = lSQL & "    StMovItemVda.SeqOrdDoc       AS SeqOrdDoc,"
                lSQL = lSQL & "    StMovItemVda.CodMat          AS CodMat,"
                lSQL = lSQL & "    StMovItemVda.CodMat          AS CodInt,"
                lSQL = lSQL & "    StMovItemVda.Descricao       AS Descricao, "
                lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt,"
                lSQL = lSQL & "    StMovItemVda.SitTrib   AS SitTrib,"
                lSQL = lSQL & "    StMovItemVda.UN        AS UN, "
                lSQL = lSQL & "    StMovItemVda.Qtde      AS Qtde, "
                lSQL = lSQL & "    StMovItemVda.VlrUnit   AS VlrUnit, "
                lSQL = lSQL & "    StMovItemVda.VlrTotal  AS VlrTotal, "
                lSQL = lSQL & "    StMovItemVda.VlrICMS   AS VlrICMS, "
                lSQL = lSQL & "    StMovItemVda.PerIcms   AS PerIcms, "
                lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.pICMSUFDest, "
                lSQL = lSQL & "    StMovItemVda.pICMSInter, "
                lSQL = lSQL & "    StMovItemVda.pICMSInterPart, "
                lSQL = lSQL & "    StMovItemVda.vICMSUFDest, "
                lSQL = lSQL & "    StMovItemVda.vICMSUFRemet, "
                lSQL = lSQL & "    StMovItemVda.VlrIPI    AS VlrIPI, "
                lSQL = lSQL & "    StMovItemVda.PerIPI    AS PerIPI, "
                lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                ' The IPI value per row is (VlrTotal + VlrFreteIPI + VlrII) * PerIPI / 100, with
                ' absent freight and II counted as 0. For VlrTotal 100, VlrFreteIPI 10, no VlrII
                ' and PerIPI 5, this gives 110 * 5 / 100 = 5.50.
                lSQL = lSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0))* StMovItemVda.PerIPI / 100 AS VlrTotalIPI  "
                lSQL = lSQL & " FROM  "
                lSQL = lSQL & "    stMovNotaVda  "
                lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                lSQL = lSQL & "   LEFT JOIN SysClasFiscal "
                lSQL = lSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                lSQL = lSQL & " WHERE  "
                lSQL = lSQL & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqRegImp) & " "
                lSQL = lSQL & " ORDER BY "
                lSQL = lSQL & "     SeqOrdDoc"

            Else
                '
                'Mascara Garantindo a ordem de digitação
                '------------------------------------------
                lSQL = ""
                ' Normal mode reads movement type VEND and joins the product table for code,
                ' internal code and, optionally, description and unit. The first branch keeps
                ' items that are not 9999, have no CodMovSeq and are not services. The UNION
                ' branch adds the 9999 rows, taking code and description from the item row itself.
                lSQL = lSQL & "SELECT  "
                lSQL = lSQL & "    StMovItemVda.SeqOrdDoc, "
                lSQL = lSQL & "    StCadPro.CodPrd AS CodMat, "
                lSQL = lSQL & "    StCadPro.CodInt , "
                ' mnFlaImpDescricao = 1 prefers the catalogue description and falls back to the
                ' item's own text; any other value prefers the item's text. The print query builds
                ' the same choice, so measured widths and printed text agree.
                If mnFlaImpDescricao = 1 Then
                    lSQL = lSQL & "    COALESCE(StCadPro.Descricao, StMovItemVda.Descricao)  AS Descricao, "
                Else
                    lSQL = lSQL & "    COALESCE(StMovItemVda.Descricao, StCadPro.Descricao)  AS Descricao, "
                End If
                lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                lSQL = lSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                ' A nonzero gParHabUniNFe takes the unit stored on the item, otherwise the
                ' catalogue unit; the print query repeats the same switch.
                If gParHabUniNFe <> 0 Then
                    lSQL = lSQL & "    StMovItemVda.UN,  "
                Else
                    lSQL = lSQL & "    StCadPro.UN,  "
                End If
                lSQL = lSQL & "    StMovItemVda.Qtde,  "
                lSQL = lSQL & "    StMovItemVda.VlrUnit, "
                lSQL = lSQL & "    StMovItemVda.VlrTotal, "
                lSQL = lSQL & "    StMovItemVda.VlrICMS, "
                lSQL = lSQL & "    StMovItemVda.PerIcms, "
                lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.pICMSUFDest, "
                lSQL = lSQL & "    StMovItemVda.pICMSInter, "
                lSQL = lSQL & "    StMovItemVda.pICMSInterPart, "
                lSQL = lSQL & "    StMovItemVda.vICMSUFDest, "
                lSQL = lSQL & "    StMovItemVda.vICMSUFRemet, "
                lSQL = lSQL & "    StMovItemVda.VlrIPI, "
                lSQL = lSQL & "    StMovItemVda.PerIPI, "
                lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                lSQL = lSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                lSQL = lSQL & " FROM  "
                lSQL = lSQL & "    stMovNotaVda  "
                lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                lSQL = lSQL & "    LEFT JOIN StCadPro "
                lSQL = lSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                lSQL = lSQL & "    LEFT JOIN SysClasFiscal "
                lSQL = lSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                lSQL = lSQL & " WHERE  "
                lSQL = lSQL & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqRegImp) & " AND "
                ' Rows with a nonzero CodMovSeq are left out here; they are the ones summed per
                ' product later when lFlaImpCon is 1 or 2. Service rows (FlaServ not 0) are
                ' excluded from every normal-mode and grouped item query in this method.
                lSQL = lSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                lSQL = lSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                lSQL = lSQL & "  "
                lSQL = lSQL & " UNION "
                lSQL = lSQL & "  "
                lSQL = lSQL & " SELECT  "
                lSQL = lSQL & "    StMovItemVda.SeqOrdDoc, "
                lSQL = lSQL & "    StMovItemVda.CodMat, "
                lSQL = lSQL & "    StMovItemVda.CodMat AS CodInt, "
                lSQL = lSQL & "    StMovItemVda.Descricao, "
                lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                lSQL = lSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                lSQL = lSQL & "    StMovItemVda.UN, "
                lSQL = lSQL & "    StMovItemVda.Qtde, "
                lSQL = lSQL & "    StMovItemVda.VlrUnit, "
                lSQL = lSQL & "    StMovItemVda.VlrTotal, "
                lSQL = lSQL & "    StMovItemVda.VlrICMS, "
                lSQL = lSQL & "    StMovItemVda.PerIcms, "
                lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.pICMSUFDest, "
                lSQL = lSQL & "    StMovItemVda.pICMSInter, "
                lSQL = lSQL & "    StMovItemVda.pICMSInterPart, "
                lSQL = lSQL & "    StMovItemVda.vICMSUFDest, "
                lSQL = lSQL & "    StMovItemVda.vICMSUFRemet, "
                lSQL = lSQL & "    StMovItemVda.VlrIPI, "
                lSQL = lSQL & "    StMovItemVda.PerIPI, "
                lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                lSQL = lSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                lSQL = lSQL & " FROM  "
                lSQL = lSQL & "    stMovNotaVda  "
                lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                lSQL = lSQL & "    LEFT JOIN SysClasFiscal "
                lSQL = lSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                lSQL = lSQL & " WHERE  "
                lSQL = lSQL & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqRegImp) & " AND "
                ' Rows coded 9999 come in whatever their CodMovSeq is, and the grouped queries
                ' exclude 9999, so these rows never move into the grouped section.
                lSQL = lSQL & "     StMovItemVda.CodMat = '9999' AND       "
                lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                lSQL = lSQL & " ORDER BY "
                lSQL = lSQL & "     StMovItemVda.SeqOrdDoc            "

            End If
            If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                Dim oTamCod As System.Drawing.SizeF
                oTamCod = New System.Drawing.SizeF
                ' Measured with the same 7-point regular face in which the item rows start
                ' printing, so a measured width matches the printed width.
                oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)

                Do While oDynPag1.Read
                    '----------
                    'Trata Codigo
                    If lRepInd = 0 Then
                        lPrtCodMat = Trim(gFunMostra(oDynPag1, "CodMat", ""))
                    Else
                        lPrtCodMat = Trim(gFunMostra(oDynPag1, "CodInt", ""))
                    End If
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    ' Each column grows to the widest text plus 0.2 units of padding. The code
                    ' column is capped: a code whose padded width reaches 2.5 units is ignored.
                    ' For a code measuring 1.5 units, the padded 1.7 exceeds the 1.2 default and
                    ' stays under 2.5, so the column becomes 1.7 and the description loses 0.5.
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarCod And (oTamCod.Width + (0.2 * gCen2Pix()) < (2.5 * gCen2Pix())) Then
                        mnPrtLarCod = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '
                    lPrtCodMat = Trim(gFunMostra(oDynPag1, "CodClasExt", ""))
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    ' The classification, CST, unit, quantity and money columns have no cap, so
                    ' one very long value here narrows the description for the whole document.
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarCFi Then
                        mnPrtLarCFi = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '
                    lPrtCodMat = Trim(gFunMostra(oDynPag1, "SitTrib", ""))
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarCst Then
                        mnPrtLarCst = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata UND
                    lPrtCodMat = Trim(gFunMostra(oDynPag1, "UN", ""))
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarUND Then
                        mnPrtLarUND = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata Quantidade
                    Dim vFlaDec As Integer
                    ' The decimal count comes from gFunCheckDec. A count of 0 prints a whole
                    ' number; any other count builds a mask such as 0.000 for 3. The print pass
                    ' formats the same way, so the width measured is the width printed.
                    vFlaDec = gFunCheckDec(gFunMostra(oDynPag1, "Qtde", 0), 4, gParCodQtdDecItens)
                    If vFlaDec <> 0 Then
                        lPrtCodMat = Trim(Format(gFunMostra(oDynPag1, "Qtde", 0), "0." & gFunString("0", vFlaDec)))
                    Else
                        lPrtCodMat = Trim(Format(gFunMostra(oDynPag1, "Qtde", 0), "0"))
                    End If
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarQtd Then
                        mnPrtLarQtd = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata Valor Unitário
                    Dim vFlaVUn As Integer = gFunCheckDec(gFunMostra(oDynPag1, "VlrUnit", 0), 10, gParNfeDecVlrUnit)
                    ' The unit value uses a grouped mask with as many decimals as gFunCheckDec
                    ' returns for VlrUnit, 10 and gParNfeDecVlrUnit, exactly as the print pass
                    ' does.
                    lPrtCodMat = Trim(Format(gFunMostra(oDynPag1, "VlrUnit", 0), "#,##0." & gFunString("0", vFlaVUn)))
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarVUn Then
                        mnPrtLarVUn = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata Valor Total
                    lPrtCodMat = Trim(Format(gFunMostra(oDynPag1, "VlrTotal", 0), "#,##0.00"))
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarVTo Then
                        mnPrtLarVTo = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata Valor da Base
                    lPrtCodMat = Trim(Format(gFunMostra(oDynPag1, "VlrTotal", 0), "#,##0.00"))
                    ' The ICMS base column is sized from VlrTotal, although the print pass writes
                    ' vlrBase into it.
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarBIc Then
                        mnPrtLarBIc = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata Valor VlrICMs
                    If gFunMostra(oDynPag1, "PerIcms", 0) = 0 And gFunMostra(oDynPag1, "VlrIcms", 0) <> 0 Then
                        ' This is the same choice the print pass makes: a stored VlrIcms is
                        ' measured when PerIcms is 0 and VlrIcms is not; otherwise a computed
                        ' amount is measured. Here the computation uses VlrTotal times PerIcms,
                        ' while printing uses vlrBase.
                        lPrtCodMat = Trim(Format(gFunMostra(oDynPag1, "VlrIcms", 0), "#,##0.00"))
                    Else
                        lPrtCodMat = Trim(Format((gFunMostra(oDynPag1, "VlrTotal", 0) * gFunMostra(oDynPag1, "PerIcms", 0)) / 100, "#,##0.00"))
                    End If
                    '
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarIcm Then
                        mnPrtLarIcm = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------

                    '----------
                    'Trata Valor VlrIPI
                    lPrtCodMat = Trim(Format(Math.Round(gFunMostra(oDynPag1, "VlrTotalIPI", 0), 2), "#,##0.00"))
                    ' The IPI width is measured from the rounded VlrTotalIPI for every row,
                    ' including rows whose PerIPI is 0.
                    oTamCod = e.Graphics.MeasureString(lPrtCodMat, oFonte)
                    If oTamCod.Width + (0.2 * gCen2Pix()) > mnPrtLarVIP Then
                        mnPrtLarVIP = oTamCod.Width + (0.2 * gCen2Pix())
                    End If
                    '----------
                Loop
                oDynPag1.Close()
            End If

            ' The description width is whatever the page leaves: 20.1 units minus every other
            ' column minus the 0.25 left inset. It is not clamped, so wide measured columns shrink
            ' it directly.
            mnPrtLarVDe = (20.1 * gCen2Pix()) - mnPrtLarCod - mnPrtLarCFi _
                - mnPrtLarCst - mnPrtLarCfo - mnPrtLarUND - mnPrtLarQtd - mnPrtLarVUn _
                - mnPrtLarVTo - mnPrtLarIcm - mnPrtLarBIc - mnPrtLarVIP - mnPrtLarAIc _
                - mnPrtLarAIp - (0.25 * gCen2Pix())
            '
            mnPrtIniVDe = (0.25 * gCen2Pix()) + mnPrtLarCod
            ' Each start is the previous start plus that column's width. With the defaults:
            ' description 1.45, CFi 7.8, Cst 8.8, Cfo 9.4, UND 10.2, Qtd 10.9, VUn 11.9, VTo 13.2,
            ' BIc 14.7, Icm 16.2, VIP 17.5, AIc 18.5 and AIp 19.2, whose 0.9 width ends exactly at
            ' 20.1.
            mnPrtIniCFi = mnPrtIniVDe + mnPrtLarVDe
            mnPrtIniCst = mnPrtIniCFi + mnPrtLarCFi
            mnPrtIniCfo = mnPrtIniCst + mnPrtLarCst
            mnPrtIniUND = mnPrtIniCfo + mnPrtLarCfo
            mnPrtIniQtd = mnPrtIniUND + mnPrtLarUND
            mnPrtIniVUn = mnPrtIniQtd + mnPrtLarQtd
            mnPrtIniVTo = mnPrtIniVUn + mnPrtLarVUn
            mnPrtIniBIc = mnPrtIniVTo + mnPrtLarVTo
            mnPrtIniIcm = mnPrtIniBIc + mnPrtLarBIc
            mnPrtIniVIP = mnPrtIniIcm + mnPrtLarIcm
            mnPrtIniAIc = mnPrtIniVIP + mnPrtLarVIP
            mnPrtIniAIp = mnPrtIniAIc + mnPrtLarAIc
            '
            mnQtdPag = 1

            'Verificar o Número de Páginas (Já começa com pelo menos 1)
            '----------------------------------------------------------------------

            lSQL = ""
            ' The observation text is built here only to size it for the page count. The main
            ' query rebuilds it the same way on every page: ObsNatCorp through gFunTrataObs first,
            ' then ObsCorpNota on a new line, or ObsCorpNota alone when the first part is empty.
            lSQL = lSQL & "SELECT "
            lSQL = lSQL & "   A.ObsCorpNota,  "
            lSQL = lSQL & "   A.ObsNatCorp  "
            lSQL = lSQL & "FROM "
            lSQL = lSQL & "   StMovNotaVda A "
            lSQL = lSQL & "WHERE "
            lSQL = lSQL & "   A.SeqReg = " & Trim(mnSeqRegImp) & " "
            '
            If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                If oDynPag1.Read Then
                    lObsCorpNota = gFunTrataObs(gFunMostra(oDynPag1, "ObsNatCorp", ""))
                    If gFunMostra(oDynPag1, "ObsCorpNota", "") <> "" Then
                        If lObsCorpNota <> "" Then
                            lObsCorpNota = lObsCorpNota + vbCrLf + gFunMostra(oDynPag1, "ObsCorpNota", "")
                        Else
                            lObsCorpNota = gFunMostra(oDynPag1, "ObsCorpNota", "")
                        End If
                    End If
                End If
                oDynPag1.Close()
            End If

            ' vamos determinar a quantidade de paginas necessárias para impressão deste documento fiscal.
            If lFlaImpFam <> 0 Then
                ' Tratar impressão de familia de produtos
                lSQL = ""
                ' The counting pass reruns the print pass's item selection, keeping only the
                ' columns that affect height: codes, description, and the ICMS-ST and FCP fields
                ' that add an extra line under an item.
                lSQL = lSQL & "SELECT  "
                lSQL = lSQL & "    StMovItemVda.SeqOrdDoc AS SeqOrdDoc,"
                lSQL = lSQL & "    StMovItemVda.CodMat    AS CodMat,"
                lSQL = lSQL & "    StMovItemVda.CodMat    AS CodInt,"
                lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                'Inclusão dos novos campos de ICMS -ST
                lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.pFCP, "
                lSQL = lSQL & "    StMovItemVda.vFCP, "
                lSQL = lSQL & "    StMovItemVda.pFCPST, "
                lSQL = lSQL & "    StMovItemVda.vFCPST, "
                lSQL = lSQL & "    StMovItemVda.pFCPSTRet, "
                lSQL = lSQL & "    StMovItemVda.vFCPSTRet, "
                lSQL = lSQL & "    StMovItemVda.Descricao AS Descricao  "
                lSQL = lSQL & " FROM  "
                lSQL = lSQL & "    stMovNotaVda  "
                lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                lSQL = lSQL & " WHERE  "
                lSQL = lSQL & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqRegImp) & " "
                lSQL = lSQL & " ORDER BY "
                lSQL = lSQL & "     SeqOrdDoc"
            Else
                'Mascara Garantindo a ordem de digitação
                '------------------------------------------
                lSQL = ""
                ' Normal-mode counting keeps the same filters and UNION as the print query but has
                ' no SeqOrdDoc lower bound, so it walks the whole note from its first item.
                lSQL = lSQL & "SELECT  "
                lSQL = lSQL & "    StMovItemVda.SeqOrdDoc, "
                lSQL = lSQL & "    StCadPro.CodPrd AS CodMat, "
                lSQL = lSQL & "    StCadPro.CodInt , "
                'Inclusão dos novos campos de ICMS -ST
                lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.pFCP, "
                lSQL = lSQL & "    StMovItemVda.vFCP, "
                lSQL = lSQL & "    StMovItemVda.pFCPST, "
                lSQL = lSQL & "    StMovItemVda.vFCPST, "
                lSQL = lSQL & "    StMovItemVda.pFCPSTRet, "
                lSQL = lSQL & "    StMovItemVda.vFCPSTRet, "
                lSQL = lSQL & "    StMovItemVda.Descricao AS Descricao "
                lSQL = lSQL & " FROM  "
                lSQL = lSQL & "    stMovNotaVda  "
                lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                lSQL = lSQL & "    LEFT JOIN StCadPro "
                lSQL = lSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                lSQL = lSQL & " WHERE  "
                lSQL = lSQL & "     stMovNotaVda.SeqReg     =  " & Trim(mnSeqRegImp) & " AND "
                lSQL = lSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                lSQL = lSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                lSQL = lSQL & " UNION "
                lSQL = lSQL & " SELECT  "
                lSQL = lSQL & "    StMovItemVda.SeqOrdDoc, "
                lSQL = lSQL & "    StMovItemVda.CodMat, "
                lSQL = lSQL & "    StMovItemVda.CodMat AS CodInt, "
                'Inclusão dos novos campos de ICMS -ST
                lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                lSQL = lSQL & "    StMovItemVda.pFCP, "
                lSQL = lSQL & "    StMovItemVda.vFCP, "
                lSQL = lSQL & "    StMovItemVda.pFCPST, "
                lSQL = lSQL & "    StMovItemVda.vFCPST, "
                lSQL = lSQL & "    StMovItemVda.pFCPSTRet, "
                lSQL = lSQL & "    StMovItemVda.vFCPSTRet, "
                lSQL = lSQL & "    StMovItemVda.Descricao "
                lSQL = lSQL & " FROM  "
                lSQL = lSQL & "    stMovNotaVda  "
                lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                lSQL = lSQL & "    LEFT JOIN StCadPro "
                lSQL = lSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                lSQL = lSQL & " WHERE  "
                lSQL = lSQL & "     stMovNotaVda.SeqReg    =  " & Trim(mnSeqRegImp) & " AND "
                lSQL = lSQL & "     StMovItemVda.CodMat = '9999' AND       "
                lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                lSQL = lSQL & " ORDER BY "
                lSQL = lSQL & "     StMovItemVda.SeqOrdDoc "
            End If
            If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                ' The counting pass simulates printing. Page 1 items start at mnTopQuadProd below
                ' the top offset, and a row that would pass mnBotQuadProd opens a new page at
                ' mnTopQuadProd2. These limits have to stay the same as in the print pass, or the
                ' printed "page of" total disagrees with the pages actually produced.
                Dim lPrtVerSUB As Single = cPrtVerLin + (mnTopQuadProd * gCen2Pix())
                Dim cPrtVerUsa As Single = 0
                '
                oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)
                ' With lFlaImpCon 2 no listed items are printed, so none are counted.
                If lFlaImpCon <> 2 Then
                    Do While oDynPag1.Read
                        '----------
                        'Testa se deve usar o codigo interno
                        If lRepInd = 0 Then
                            lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                        Else
                            lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                        End If
                        '
                        cPrtVerAux = lPrtVerSUB
                        ' A row's height is the taller of its description and its code, both
                        ' wrapped to the description width.
                        If gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) > _
                           gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) Then
                            cPrtVerAux = cPrtVerAux + gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                        Else
                            cPrtVerAux = cPrtVerAux + gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                        End If

                        'inclusão da informação sobre o icms st
                        Dim lPrtVerLinAux As Single = 0
                        ' VB's And binds tighter than Or, so mnFlaPrtDadAdic gates only the
                        ' ICMS-ST test, and a nonzero pFCP, pFCPST or pFCPUFDest adds the
                        ' allowance on its own. The print loop groups its own test the same way.
                        If mnFlaPrtDadAdic <> 0 And gFunMostra(oDynPag1, "VlrIcmsSub", 0) <> 0 Or gFunMostra(oDynPag1, "pFCP", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPUFDest", 0) <> 0 Then
                            lPrtVerLinAux = 0.4 * gCen2Pix()
                        End If
                        '
                        If cPrtVerAux > cPrtVerLin + (mnBotQuadProd * gCen2Pix()) Then
                            ' The row that overflowed is counted on the new page: its layout
                            ' continues from mnTopQuadProd2, just as the print pass reprints that
                            ' same row at the top of the next page.
                            mnQtdPag = mnQtdPag + 1
                            lPrtVerSUB = cPrtVerLin + (mnTopQuadProd2 * gCen2Pix())
                        End If
                        '
                        If lRepInd = 0 Then
                            lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                        Else
                            lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                        End If
                        '
                        oPonto.Y = lPrtVerSUB
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        'CodMat
                        gfunPrintTextoDum(lPrtCodMat, oPonto, mnPrtLarCod, oFonte, Brushes.Black, "L", e, False)
                        cPrtVerUsa = oPonto.Y
                        ' Trace written to the debug output; it has no effect on the count.
                        Debug.Print("<CALCFOLHA>vY:" & Trim(lPrtVerSUB) & " vHeight:" & Trim(cPrtVerUsa) & " Codigo:" & lPrtCodMat)
                        '
                        ' imprimir a descrição do produto ou serviço
                        '
                        lPrtTexto = gFunMostra(oDynPag1, "Descricao", "")
                        oPonto.Y = lPrtVerSUB
                        ' The description starts 0.1 units inside its column. The lower of the
                        ' code's bottom and the description's bottom becomes the row's used
                        ' height.
                        oPonto.X = cPrtHorLin + mnPrtIniVDe + (0.1 * gCen2Pix())
                        gfunPrintTextoDum(lPrtTexto, oPonto, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                        'Calcula a Altura usada para imprimir a Linha
                        If cPrtVerUsa < oPonto.Y Then cPrtVerUsa = oPonto.Y
                        ' Rows with ICMS-ST or FCP data get 0.4 units more, the room the print
                        ' pass uses for its small extra line under the item.
                        If mnFlaPrtDadAdic <> 0 And gFunMostra(oDynPag1, "VlrIcmsSub", 0) <> 0 Or gFunMostra(oDynPag1, "pFCP", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPUFDest", 0) <> 0 Then
                            cPrtVerUsa = cPrtVerUsa + (0.4 * gCen2Pix())
                        End If
                        'inclusão de mais espaço após um registro.
                        lPrtVerSUB = cPrtVerUsa + (0.3 * gCen2Pix()) 'Incremento da próxima linha
                        'Linha que antecede os itens
                        cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                        lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())
                        '
                        lPrtVerSUB = cPrtVerUsa + (0.4 * gCen2Pix())
                    Loop
                End If
                oDynPag1.Close()

                If lFlaImpCon = 1 Or lFlaImpCon = 2 Then
                    ' Grouped rows continue 0.4 units below the last listed row's used height, as
                    ' in the print pass; the earlier 0.3 assignment is overwritten.
                    lPrtVerSUB = cPrtVerUsa + (0.3 * gCen2Pix())
                    'Linha que antecede os itens
                    cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                    lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())
                    lPrtVerSUB = cPrtVerUsa + (0.4 * gCen2Pix())
                    lSQL = ""
                    lSQL = lSQL & "SELECT  "
                    lSQL = lSQL & "    StCadPro.CodPrd AS CodMat, "
                    lSQL = lSQL & "    StCadPro.CodInt , "
                    lSQL = lSQL & "    StCadPro.Descricao  AS Descricao, "
                    lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                    lSQL = lSQL & "    '050' AS SitTrib, "
                    lSQL = lSQL & "    StCadPro.UN,  "
                    ' Rows are summed per product: quantity is the SUM rounded to 1 decimal, unit
                    ' price is the MAX rounded to 3, and the total is their product. Lines of 2.25
                    ' and 1.30 at prices 10.1234 and 9.50 give 3.6 × 10.123 = 36.4428. Every tax
                    ' amount is a constant 0.
                    lSQL = lSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) AS Qtde,  "
                    lSQL = lSQL & "    ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrUnit, "
                    lSQL = lSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) * ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrTotal, "
                    lSQL = lSQL & "    0        AS PerIcms, "
                    lSQL = lSQL & "    0        AS PerIPI, "
                    lSQL = lSQL & "    0        AS vlrMVA, "
                    lSQL = lSQL & "    0        AS vlrBase, "
                    lSQL = lSQL & "    0        AS vlrICMS, "

                    lSQL = lSQL & "    0        AS vlrBaseSub, "
                    lSQL = lSQL & "    0        AS vlrICMSSub, "
                    lSQL = lSQL & "    0        AS vlrBaseSubCpa, "
                    lSQL = lSQL & "    0        AS vlrICMSSubCpa, "
                    lSQL = lSQL & "    0        AS vlrDesconto, "
                    lSQL = lSQL & "    0        AS vlrFrete, "
                    lSQL = lSQL & "    0        AS vlrSeguro, "
                    lSQL = lSQL & "    0        AS vlrOutro, "
                    lSQL = lSQL & "    0        AS FlaNaoTot, "
                    ' The CFOP of grouped rows is the note's own CfoOpr when lFlaImpCon is 2.
                    ' Otherwise it is the CfoOpr's first character followed by 902, so a note
                    ' CfoOpr of 5102 becomes 5902.
                    If lFlaImpCon = 2 Then
                        lSQL = lSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOprNot,"
                        lSQL = lSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOpr, "
                    Else
                        lSQL = lSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOprNot,"
                        lSQL = lSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOpr, "
                    End If
                    lSQL = lSQL & "    0        AS VlrTotalIPI "
                    lSQL = lSQL & " FROM  "
                    lSQL = lSQL & "    stMovNotaVda  "
                    lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                    lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                    lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    lSQL = lSQL & "    LEFT JOIN StCadPro "
                    lSQL = lSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                    lSQL = lSQL & "    LEFT JOIN SysClasFiscal "
                    lSQL = lSQL & "      ON SysClasFiscal.CodClas = StCadPro.ClasFis "
                    lSQL = lSQL & " WHERE  "
                    lSQL = lSQL & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqRegImp) & " AND "
                    lSQL = lSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                    ' Only rows with a nonzero CodMovSeq are grouped, the exact complement of the
                    ' listed-item filter, so no row can appear in both sections. With lFlaImpCon
                    ' 0, rows that have a CodMovSeq print in neither section.
                    lSQL = lSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) <> 0 AND  "
                    lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                    lSQL = lSQL & "GROUP BY "
                    lSQL = lSQL & "     StCadPro.CodPrd, "
                    lSQL = lSQL & "     StCadPro.CodInt, "
                    lSQL = lSQL & "     StCadPro.Descricao, "
                    lSQL = lSQL & "     SysClasFiscal.CodClasExt, "
                    lSQL = lSQL & "     StCadPro.SitTrib, "
                    lSQL = lSQL & "     StCadPro.UN "
                    '
                    If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                        Do While oDynPag1.Read
                            'Verifica se precisa contar uma nova página
                            '-----------------------------------------------------------
                            'Testa se deve usar o codigo interno
                            If lRepInd = 0 Then
                                lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                            Else
                                lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                            End If
                            '
                            cPrtVerAux = lPrtVerSUB
                            If gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) > _
                               gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) Then
                                cPrtVerAux = cPrtVerAux + gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                            Else
                                cPrtVerAux = cPrtVerAux + gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                            End If
                            '
                            If cPrtVerAux > cPrtVerLin + (mnBotQuadProd * gCen2Pix()) Then
                                mnQtdPag = mnQtdPag + 1
                                lPrtVerSUB = cPrtVerLin + (mnTopQuadProd2 * gCen2Pix())
                            End If
                            'Reseta o tamanho de VerSub
                            '-----------------------------------------------------------
                            If lRepInd = 0 Then
                                lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                            Else
                                lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                            End If
                            '
                            oPonto.Y = lPrtVerSUB
                            oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                            'CodMat
                            gfunPrintTextoDum(lPrtCodMat, oPonto, mnPrtLarCod, oFonte, Brushes.Black, "L", e, False)
                            cPrtVerUsa = oPonto.Y
                            Debug.Print("<CALCFOLHA>vY:" & Trim(lPrtVerSUB) & " vHeight:" & Trim(cPrtVerUsa) & " Codigo:" & lPrtCodMat)
                            '
                            ' imprimir a descrição do produto ou serviço
                            '
                            lPrtTexto = gFunMostra(oDynPag1, "Descricao", "")
                            oPonto.Y = lPrtVerSUB
                            oPonto.X = cPrtHorLin + mnPrtIniVDe + (0.1 * gCen2Pix())
                            gfunPrintTextoDum(lPrtTexto, oPonto, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                            'Calcula a Altura usada para imprimir a Linha
                            If cPrtVerUsa < oPonto.Y Then cPrtVerUsa = oPonto.Y
                            lPrtVerSUB = cPrtVerUsa + (0.3 * gCen2Pix())

                            'Linha que antecede os itens
                            cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                            lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())

                            lPrtVerSUB = cPrtVerUsa + (0.4 * gCen2Pix())

                            ' lVlrTotCon sums the grouped totals only here, inside the sizing
                            ' block. The totals box that uses it is drawn only on page 1, which is
                            ' the same call that runs this block as long as mnQtdPag was 0 then;
                            ' on later pages it stays 0.
                            lVlrTotCon = lVlrTotCon + gFunMostra(oDynPag1, "VlrTotal", 0)
                        Loop
                        oDynPag1.Close()
                    End If
                End If
                If lObsCorpNota <> "" Then
                    cPrtVerAux = lPrtVerSUB
                    cPrtVerAux = cPrtVerAux + gfunGetHeight(lObsCorpNota, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                    ' Observations need 0.3 units more clearance than items. If they would cross
                    ' mnBotQuadProd - 0.3, one extra page is counted, matching the print pass,
                    ' which moves them to a new page by the same test.
                    If cPrtVerAux > cPrtVerLin + ((mnBotQuadProd - 0.3) * gCen2Pix()) Then
                        mnQtdPag = mnQtdPag + 1
                    End If
                End If
            End If

            If lPrtSaltPg = 1 Then
                ' Each accepted correction letter (event 110110 with FlaOK = 1) prints on a page
                ' of its own after the items, so their count is added straight to the total.
                lSQL = "SELECT COUNT(*) AS Qtde FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Trim(mnSeqRegImp) & " AND tpEvento = '110110' AND FlaOK = 1 "
                If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                    If oDynPag1.Read Then
                        mnQtdPag = mnQtdPag + (gFunMostra(oDynPag1, "Qtde", 0))
                        ' mnTemCCe tells the item pass to switch to correction letters once the
                        ' last item page is finished.
                        If gFunMostra(oDynPag1, "Qtde", 0) > 0 Then mnTemCCe = True
                    End If
                    oDynPag1.Close()
                End If
            End If
        End If

        '------------------
        'Imprime os Quadros
        If mnFlaImpCCe Then
            ' The form mask is drawn before any data so that values land on top of it. Its second
            ' argument is False only for the first page of the note itself; correction-letter
            ' pages also pass True as the last argument.
            gSubmImprimeMascaraDanfe(e, True, lFlaNotRef, True)
        Else
            ' mnIndPag começa com 0 DANFE
            If mnIndPag = 1 Then
                gSubmImprimeMascaraDanfe(e, False, lFlaNotRef, False)
            Else
                gSubmImprimeMascaraDanfe(e, True, lFlaNotRef, False)
            End If
        End If

        '------------------
        'Acessa os Dados do Sistema
        lSQL = ""
        ' Emitter data comes from the SysEmpresa row of gnSeqEmp. The LEFT JOIN adds the IBGE code
        ' of the emitter's state, which opens the contingency control string.
        lSQL = lSQL & "SELECT "
        lSQL = lSQL & "   SysEmpresa.*, "
        lSQL = lSQL & "   SysEstado.CodIBGE "
        lSQL = lSQL & "FROM "
        lSQL = lSQL & "   SysEmpresa "
        lSQL = lSQL & "   LEFT JOIN SysEstado  "
        lSQL = lSQL & "      ON SysEstado.UF = SysEmpresa.EndUFE "
        lSQL = lSQL & "WHERE "
        lSQL = lSQL & "   SysEmpresa.SeqReg = " & Str(gnSeqEmp) & " "

        If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
            If oDynPag1.Read Then
                lPrtDocCGC = gFunMostra(oDynPag1, "DocCGC", "")
                ' The state is upper-cased because the IE layout below tests it against "SP".
                lPrtEstUFE = UCase(gFunMostra(oDynPag1, "EndUFE", ""))
                lPrtEndCid = gFunMostra(oDynPag1, "EndCid", "")
                lPrtRazSoc = gFunMostra(oDynPag1, "RazSoc", "")
                lPrtNomEmp = gFunMostra(oDynPag1, "NomEmp", "")
                lPrtEndNom = gFunMostra(oDynPag1, "EndNom", "")
                lPrtEndNum = gFunMostra(oDynPag1, "EndNum", "")
                lPrtEndCpl = gFunMostra(oDynPag1, "EndCpl", "")
                lPrtEndBai = gFunMostra(oDynPag1, "EndBai", "")
                lPrtDocCEP = gFunMostra(oDynPag1, "EndCEP", "")
                lPrtNumCel = gFunMostra(oDynPag1, "NumTelEmp", "")
                lPrtNumFax = gFunMostra(oDynPag1, "NumFaxEmp", "")
                lPrtDocIES = gFunMostra(oDynPag1, "DocIES", "")
                lPrtSitEnt = gFunMostra(oDynPag1, "EmailNFe", "")
                lNOBSCPL = gFunMostra(oDynPag1, "SiteNFe", "")
                '
                lPrtIscMun = gFunMostra(oDynPag1, "CodIBGE", "")
            End If
            oDynPag1.Close()
        End If

        'Dados da nota, do destinatário e da fatura
        '------------------------------------------
        lSQL = ""
        ' The main note query fetches header, recipient, totals, transport, observations, protocol
        ' and the installment count in one row. It runs on every page because header and emitter
        ' are drawn on each one, while recipient, totals and transport are drawn only when
        ' mnIndPag is 1.
        lSQL = lSQL & "SELECT "
        lSQL = lSQL & "   A.ChaveAcesso, "
        lSQL = lSQL & "   A.CodNot, "
        lSQL = lSQL & "   A.cNF, "
        lSQL = lSQL & "   A.DtaEnt, "
        lSQL = lSQL & "   A.DtaSai, "
        lSQL = lSQL & "   A.HorSai, "
        lSQL = lSQL & "   A.TipNot, "
        lSQL = lSQL & "   A.CodSerie, "
        lSQL = lSQL & "   A.CfoOpr, "
        lSQL = lSQL & "   A.nRec, "
        lSQL = lSQL & "   A.tMed, "
        lSQL = lSQL & "   A.idLote, "
        lSQL = lSQL & "   A.NatOperacao, "
        lSQL = lSQL & "   A.AliICMSNF, "
        lSQL = lSQL & "   B.NomCFO, "
        lSQL = lSQL & "   C.CodCgcCpf, "
        lSQL = lSQL & "   C.RazSoc, "
        ' The recipient street is type, name and number, each trimmed and joined with single
        ' spaces, with absent parts as empty strings.
        lSQL = lSQL & "   RTRIM(COALESCE(C.EndLog,'')) + ' ' + RTRIM(COALESCE(C.EndNom,'')) + ' ' + RTRIM(COALESCE(C.EndNum,'')) As EndNom ,  "
        lSQL = lSQL & "   C.EndBai, "
        lSQL = lSQL & "   C.EndCid, "
        lSQL = lSQL & "   C.EndUF, "
        lSQL = lSQL & "   C.EndCEP, "
        lSQL = lSQL & "   C.DDD, "
        lSQL = lSQL & "   C.NumTel, "
        lSQL = lSQL & "   C.CodReg, "
        lSQL = lSQL & "   A.FlaRetira , "
        ' Delivery address: a NULL EndNomPEnt falls back to the client's EN address from
        ' StClienteEnd, prefixed with '.: '. A non-blank one uses the note's own delivery fields.
        ' A blank but non-NULL value gives an empty string, so no "End. Entrega" line is printed.
        lSQL = lSQL & "   CASE "
        lSQL = lSQL & "       WHEN A.EndNomPEnt IS NULL THEN " ' Se não tem endereço de entrega o sistema não joga nulo e sim vazio
        lSQL = lSQL & "           '.: ' + RTRIM(COALESCE(D.EndLog,'')) + ' ' + RTRIM(COALESCE(D.EndNom,'')) + ' ' + RTRIM(COALESCE(D.EndNum,'')) + '-' + "
        lSQL = lSQL & "           RTRIM(COALESCE(D.EndBai,'')) + "
        ' The CEP is cut into its first five and next three characters around a hyphen. A shorter
        ' value gives shorter pieces rather than an error.
        lSQL = lSQL & "           ' C.E.P ' +  substring(COALESCE(D.EndCEP,''),1,5) + '-' + substring(COALESCE(D.EndCEP,''),6,3) + '-' + "
        lSQL = lSQL & "           RTRIM(COALESCE(D.EndCid,'')) + '-' + "
        lSQL = lSQL & "           RTRIM(COALESCE(D.EndUF,''))"
        lSQL = lSQL & "       WHEN RTRIM(COALESCE(A.EndNomPEnt,'')) <> '' THEN "
        lSQL = lSQL & "           RTRIM(COALESCE(A.EndLogPEnt,'')) + ' ' + RTRIM(COALESCE(A.EndNomPEnt,'')) + ' ' + RTRIM(COALESCE(A.EndNumPEnt,'')) + '-' + "
        lSQL = lSQL & "           RTRIM(COALESCE(A.EndBaiPEnt,''))    + "
        lSQL = lSQL & "           ' C.E.P ' +  SUBSTRING(COALESCE(A.EndCEPPEnt,'') ,1 ,5) + '-' + SUBSTRING(COALESCE(A.EndCEPPEnt,''),6,3) + '-' + "
        lSQL = lSQL & "           RTRIM(COALESCE(A.EndCidPEnt,'')) + '-' +  "
        lSQL = lSQL & "           RTRIM(COALESCE(A.EndUFPEnt,'')) "
        lSQL = lSQL & "       ELSE '' "
        lSQL = lSQL & "   END AS EndNomEnt, "
        lSQL = lSQL & "   A.VlrBaseICM AS ValorBaseICMS,      "
        lSQL = lSQL & "   COALESCE(A.VlrBruVenda,0) AS ValorTotalProd,"
        lSQL = lSQL & "   A.VlrTotal,  "
        lSQL = lSQL & "   A.VlrFatura,  "
        lSQL = lSQL & "   A.VlrICMS,  "
        lSQL = lSQL & "   A.VlrBaseICMSSub,  "
        lSQL = lSQL & "   A.VlrICMSSub,  "
        lSQL = lSQL & "   A.VlrFrete,  "
        lSQL = lSQL & "   A.VlrServico,"
        lSQL = lSQL & "   A.VlrSeguro,  "
        lSQL = lSQL & "   A.VlrOutros,  "
        lSQL = lSQL & "   A.VlrDesc,  "
        lSQL = lSQL & "   A.vFCP,  "
        lSQL = lSQL & "   A.vFCPST,  "
        lSQL = lSQL & "   A.vFCPSTRet,  "
        lSQL = lSQL & "   A.VlrIPI,  "
        lSQL = lSQL & "   A.VlrII,  "
        lSQL = lSQL & "   A.VlrISS,  "
        lSQL = lSQL & "   A.TotTrib, "
        lSQL = lSQL & "   A.TotTrib_EST, "
        lSQL = lSQL & "   A.IndIBPT_CHV, "
        'Partilha do ICMS UF destino e remetente
        lSQL = lSQL & "   A.vFCPUFDest, "
        lSQL = lSQL & "   A.vICMSUFDest, "
        lSQL = lSQL & "   A.vICMSUFRemet, "
        '
        lSQL = lSQL & "   CASE "
        lSQL = lSQL & "      WHEN COALESCE(A.VlrServico,0) = 0 THEN ''"
        lSQL = lSQL & "      ELSE '5%'"
        lSQL = lSQL & "   END AS AliqISS,           "
        lSQL = lSQL & "   A.FreRazSoc AS FreNom,"
        lSQL = lSQL & "   A.modFrete,"   ' Alterado para mostrar o codigo informado
        lSQL = lSQL & "   A.FreCta,"
        lSQL = lSQL & "   A.FrePlaca, "
        lSQL = lSQL & "   A.FreCodANTT, "
        lSQL = lSQL & "   A.FreUfPlaca,"
        lSQL = lSQL & "   A.FreCGCCPF,"
        lSQL = lSQL & "   A.FreEndNom,"
        lSQL = lSQL & "   A.FreEndMun,"
        lSQL = lSQL & "   A.FreEndUf,"
        lSQL = lSQL & "   A.FreIE,"
        lSQL = lSQL & "   A.FreQtd,"
        lSQL = lSQL & "   A.FreEsp,"
        lSQL = lSQL & "   A.FreMarca,"
        lSQL = lSQL & "   A.FreNum,"
        lSQL = lSQL & "   A.PesBru,"
        lSQL = lSQL & "   A.PesLiq,"
        lSQL = lSQL & "   A.ObsCorpNota , "
        lSQL = lSQL & "   A.ObsNatCorp,  "
        lSQL = lSQL & "   A.ObsNatOpe, "
        lSQL = lSQL & "   A.ObsNota, "
        lSQL = lSQL & "   A.vnProt, "
        lSQL = lSQL & "   A.dhRecbto, "
        'Verifica se precisa imprimir fatura
        If mnFlaImpFatura And Not lNFComp4 Then
            ' QtdFat counts receivable titles tied to this note plus rows of StMovFatura. It stays
            ' 0 unless mnFlaImpFatura is set and the note is not a FlaNFComp 4 note, and a 0 skips
            ' the installment block.
            lSQL = lSQL & "   ( "
            lSQL = lSQL & "   SELECT "
            lSQL = lSQL & "      COUNT(*) "
            lSQL = lSQL & "   FROM "
            lSQL = lSQL & "      stMovNotaVda X "
            lSQL = lSQL & "      LEFT JOIN StMovPedVenda Y "
            lSQL = lSQL & "         ON Y.SeqEmp = X.SeqEmpOrc AND "
            lSQL = lSQL & "            Y.CodLoj = X.CodLojOrc AND "
            lSQL = lSQL & "            Y.CodMov = X.CodMovOrc "
            lSQL = lSQL & "      LEFT JOIN FinOprRecCobr Z "
            lSQL = lSQL & "        ON Z.SeqEmp = X.SeqEmp AND "
            lSQL = lSQL & "           Z.CodLoj = X.CodLoj AND "
            ' With gParNFeMult on and the note linked to orders, only titles whose CodRec is 'NF'
            ' plus this note's SeqReg are counted.
            If gParNFeMult <> 0 And lPrtPedVen Then
                lSQL = lSQL & "           SUBSTRING(Z.CodRec,1,2) = 'NF' AND "
                lSQL = lSQL & "           CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg "
            Else
                ' Otherwise the link depends on whether the note came from a sales order. With no
                ' order, CodRec must be 'NF' followed by the note's SeqReg in characters 3 to 10.
                ' With an order, it must be 'PV' followed by the order's SeqReg in characters 3 to
                ' 9. CONVERT to int ignores leading zeros, so 'NF00001234' matches SeqReg 1234.
                lSQL = lSQL & "           ( "
                lSQL = lSQL & "             ( "
                lSQL = lSQL & "               Y.SeqReg IS NULL AND "
                lSQL = lSQL & "               SUBSTRING(Z.CodRec,1,2) = 'NF' AND "
                lSQL = lSQL & "               CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg "
                lSQL = lSQL & "             ) OR ( "
                lSQL = lSQL & "               Y.SeqReg IS NOT NULL AND "
                lSQL = lSQL & "               SUBSTRING(Z.CodRec,1,2) = 'PV' AND "
                lSQL = lSQL & "               CONVERT(int, SUBSTRING(Z.CodRec,3,7)) = Y.SeqReg "
                lSQL = lSQL & "             ) "
                lSQL = lSQL & "           ) "
            End If
            lSQL = lSQL & "    WHERE "
            lSQL = lSQL & "       X.SeqReg = A.SeqReg AND "
            ' When mnFlaFaturaVista is 0, only titles dated after the note's DtaEnt count, so a
            ' title due on the issue date itself is left out. The StMovFatura count applies the
            ' same rule.
            If mnFlaFaturaVista = 0 Then
                lSQL = lSQL & "       Z.Data > A.DtaEnt AND "
            End If
            lSQL = lSQL & "       COALESCE(Z.Valor,0) <> 0 "
            lSQL = lSQL & "   ) + "
            'Adiciona faturamento de Notas Modo NF-e
            lSQL = lSQL & "   ( "
            lSQL = lSQL & "   SELECT "
            lSQL = lSQL & "      COUNT(*) "
            lSQL = lSQL & "   FROM "
            lSQL = lSQL & "      StMovFatura X "
            lSQL = lSQL & "    WHERE "
            lSQL = lSQL & "       X.SeqNot = A.SeqReg AND "
            If mnFlaFaturaVista = 0 Then
                lSQL = lSQL & "       X.Data > A.DtaEnt AND "
            End If
            lSQL = lSQL & "       COALESCE(X.Valor,0) <> 0 "
            lSQL = lSQL & "   ) AS QtdFat "
        Else
            ' Without installment printing the column is a constant 0, so the installment block
            ' never runs.
            lSQL = lSQL & "   0 AS QtdFat "
        End If
        lSQL = lSQL & "FROM "
        lSQL = lSQL & "   StMovNotaVda A "
        lSQL = lSQL & "   LEFT JOIN SysNatOperacao B "
        lSQL = lSQL & "      ON B.CodCFO = A.CfoOpr "
        lSQL = lSQL & "   LEFT JOIN StCliente C "
        lSQL = lSQL & "      ON C.SeqReg = A.SeqCli "
        ' Client addresses are filtered to type EN. If a client has more than one EN row, the
        ' query returns several rows and only the first one read is used.
        lSQL = lSQL & "   LEFT JOIN StClienteEnd D "
        lSQL = lSQL & "      ON D.SeqCli = C.SeqReg AND  "
        lSQL = lSQL & "         D.TipEnd = 'EN'  "
        '------------------------------------------------------
        lSQL = lSQL & "WHERE "
        lSQL = lSQL & "   A.SeqReg = " & Trim(mnSeqRegImp) & " "
        '
        If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
            If oDynPag1.Read Then
                lPrtDtaDoc = gFunMostra(oDynPag1, "DtaEnt", "")
                lPrtSerie = gFunMostra(oDynPag1, "CodSerie", "")
                lPrtNumNot = gFunMostra(oDynPag1, "CodNot", "")
                lPrtNumcNF = gFunMostra(oDynPag1, "cNF", "")
                '
                lVlrSRF = gFunMostra(oDynPag1, "VlrDesc", 0)
                '
                lPrtCfoOpr = Mid(gFunMostra(oDynPag1, "CfoOpr", ""), 1, 4)
                '
                lObsCorpNota = gFunTrataObs(gFunMostra(oDynPag1, "ObsNatCorp", ""))
                'Calculo do valor aproximado baseado no FCP, FCP_ST
                If gFunMostra(oDynPag1, "vFCP", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPUFDest", 0) <> 0 Then
                    ' Each nonzero note-level FCP amount adds a labelled phrase with two decimals
                    ' and a trailing space, and all three phrases can appear together in one line.
                    If gFunMostra(oDynPag1, "vFCP", 0) <> 0 Then
                        lNOBSFCO = lNOBSFCO & "Total FCP: R$" & Format(gFunMostra(oDynPag1, "vFCP", 0), "0.00") & " "
                    End If
                    If gFunMostra(oDynPag1, "vFCPST", 0) <> 0 Then
                        lNOBSFCO = lNOBSFCO & "Total FCP-ST: R$" & Format(gFunMostra(oDynPag1, "vFCPST", 0), "0.00") & " "
                    End If
                    If gFunMostra(oDynPag1, "vFCPUFDest", 0) <> 0 Then
                        lNOBSFCO = lNOBSFCO & "Total FCP-UF Destino: R$" & Format(gFunMostra(oDynPag1, "vFCPUFDest", 0), "0.00") & " "
                    End If

                End If

                '
                lPrtEndEnt = gFunMostra(oDynPag1, "EndNomEnt", "")
                '
                lUFClie = gFunMostra(oDynPag1, "EndUF", "")
                lAliICM = gFunMostra(oDynPag1, "AliICMSNF", 0)
                'Calculo do IBPT da nota fiscal.
                lVlrTotTrib = gFunMostra(oDynPag1, "TotTrib", 0)
                lVlrTotTrEst = gFunMostra(oDynPag1, "TotTrib_EST", 0)
                lIndIBPTChv = gFunMostra(oDynPag1, "IndIBPT_CHV", "")
                'Variaveis do ICMSDEST
                lVlrICMSDest = gFunMostra(oDynPag1, "vICMSUFDest", 0)
                lVlrICMS = gFunMostra(oDynPag1, "vICMSUFRemet", 0)
                'Tratamento: ObsNatCorp e Obs Corp
                If gFunMostra(oDynPag1, "ObsCorpNota", "") <> "" Then
                    ' The observation text is rebuilt here on every page by the same rule as in
                    ' the sizing block, because the locals filled on the first page do not survive
                    ' to later calls.
                    If lObsCorpNota <> "" Then
                        lObsCorpNota = lObsCorpNota + vbCrLf + gFunMostra(oDynPag1, "ObsCorpNota", "")
                    Else
                        lObsCorpNota = gFunMostra(oDynPag1, "ObsCorpNota", "")
                    End If
                End If
                ' The access key as stored is both printed in blocks of four and encoded as the
                ' main barcode.
                lNotChavAce = gFunMostra(oDynPag1, "ChaveAcesso", "")
                'Calcula o Digito de Controle de Contingencia
                If mnContig = True Then
                    lDigContig = ""
                    lDigContig = lDigContig & lPrtIscMun
                    lDigContig = lDigContig & cVerNot
                    lDigContig = lDigContig & lPrtDocCGC
                    ' The contingency control string is built only when mnContig is True. It is
                    ' the state IBGE code, cVerNot, the emitter's DocCGC, the note total in cents
                    ' padded to 14 digits, two fixed characters, and the two-digit day of DtaEnt.
                    ' A total of 1234.56 becomes 00000000123456.
                    lDigContig = lDigContig & Format(Math.Round(gFunMostra(oDynPag1, "VlrTotal", 0) * 100, 0), "00000000000000")
                    lDigContig = lDigContig & "2"
                    lDigContig = lDigContig & "2"
                    lDigContig = lDigContig & Format(lPrtDtaDoc, "dd")
                    '
                    lDigVerMod11 = mFunDigVerMod11(lDigContig)
                    ' mFunDigVerMod11 receives the string built so far, and its result is appended
                    ' to the end.
                    lDigContig = lDigContig & lDigVerMod11
                End If
                'Imprime o Cabeçalho das NF-e
                '
                If mnIndPag = 1 Then
                    ' On page 1 with mnFlaPrtFreCanh set, number and series are printed twice, at
                    ' 8.05 and 18.1 units, 2 units wide and centred. Otherwise they are printed
                    ' once at 16.1 units, 4.5 wide. Later pages skip this block.
                    If mnFlaPrtFreCanh <> 0 Then
                        'Imprime Rosto
                        oFonte = New System.Drawing.Font("Arial", 7, System.Drawing.FontStyle.Bold)
                        ' Val of the series is 0 for "0", for blank text and for non-numeric text,
                        ' and each of those prints as ÚNICA; any other series prints as stored.
                        If Val(gFunMostra(oDynPag1, "CodSerie", "")) = 0 Then
                            lPrtTexto = "Série: ÚNICA"
                        Else
                            lPrtTexto = "Série: " + gFunMostra(oDynPag1, "CodSerie", "")
                        End If
                        oPonto.Y = cPrtVerLin + (1.25 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (8.05 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (2 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        oPonto.Y = cPrtVerLin + (1.25 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (18.1 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (2 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        '
                        '
                        oFonte = New System.Drawing.Font(cFonteGrd, 10, System.Drawing.FontStyle.Bold)
                        lPrtTexto = gFunMostra(oDynPag1, "CodNot", "")
                        oPonto.Y = cPrtVerLin + (1.6 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (8.05 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (2 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        oPonto.Y = cPrtVerLin + (1.6 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (18.1 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (2 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                    Else
                        oFonte = New System.Drawing.Font(cFonteGrd, 10, System.Drawing.FontStyle.Bold)
                        lPrtTexto = gFunMostra(oDynPag1, "CodNot", "")
                        oPonto.Y = cPrtVerLin + (0.9 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (16.1 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (4.5 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        '
                        oFonte = New System.Drawing.Font("Arial", 8, System.Drawing.FontStyle.Bold)
                        If Val(gFunMostra(oDynPag1, "CodSerie", "")) = 0 Then
                            lPrtTexto = "ÚNICA"
                        Else
                            lPrtTexto = gFunMostra(oDynPag1, "CodSerie", "")
                        End If
                        oPonto.Y = cPrtVerLin + (1.4 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (16.1 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (4.5 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                    End If
                End If
                '
                'Número da NFe
                oFonte = New System.Drawing.Font(cFonteGrd, 10, System.Drawing.FontStyle.Bold)
                lPrtTexto = gFunMostra(oDynPag1, "CodNot", "")
                ' Number and series in the central box, and the page count below them, are drawn
                ' on every page, unlike the block above.
                oPonto.Y = cPrtVerLin + (5.2 * gCen2Pix())
                oPonto.X = cPrtHorLin + (10.45 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (4.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                '
                oFonte = New System.Drawing.Font(cFonteGrd, 8, System.Drawing.FontStyle.Bold)
                If Val(gFunMostra(oDynPag1, "CodSerie", "")) = 0 Then
                    lPrtTexto = "ÚNICA"
                Else
                    lPrtTexto = gFunMostra(oDynPag1, "CodSerie", "")
                End If
                oPonto.Y = cPrtVerLin + (5.6 * gCen2Pix())
                oPonto.X = cPrtHorLin + (10.65 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (4.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                'Página <xx/xxx>
                oFonte = New System.Drawing.Font(cFonteGrd, 9, System.Drawing.FontStyle.Bold)
                ' The page label appears only when the document has more than one page, with three
                ' digits on each side: page 2 of 5 prints 002/005. mnQtdPag already includes the
                ' correction-letter pages.
                If mnQtdPag > 1 Then
                    lPrtTexto = Format(mnIndPag, "000") & "/" & Format(mnQtdPag, "000")
                    oPonto.Y = cPrtVerLin + (5.95 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (10.65 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (4.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                End If
                '
                '
                'Flag de identificação da tipo de operação
                If gFunMostra(oDynPag1, "TipNot", "") = "1" Then
                    ' The printed flag is the inverse of TipNot: "1" prints 0, and any other
                    ' value, including empty, prints 1.
                    lPrtTexto = "0"
                Else
                    lPrtTexto = "1"
                End If
                oPonto.Y = cPrtVerLin + (4.27 * gCen2Pix())
                oPonto.X = cPrtHorLin + (11.7 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (15.3 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                'Impressão do Código de Barra
                'Chave de Acesso
                If gParImpRasc = False Then
                    ' Access key, authenticity text, protocol and barcodes are all skipped when
                    ' gParImpRasc is True.
                    oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)
                    ' The key is shown as eleven groups of four characters separated by spaces,
                    ' with a double space after the second group. Characters past the 44th are not
                    ' shown, and a shorter key leaves the trailing groups empty.
                    lPrtTexto = Mid(lNotChavAce, 1, 4) & " " & Mid(lNotChavAce, 5, 4) & "  " & Mid(lNotChavAce, 9, 4) & " " & Mid(lNotChavAce, 13, 4) & " " & Mid(lNotChavAce, 17, 4) & " " & Mid(lNotChavAce, 21, 4) & " " & Mid(lNotChavAce, 25, 4) & " " & Mid(lNotChavAce, 29, 4) & " " & Mid(lNotChavAce, 33, 4) & " " & Mid(lNotChavAce, 37, 4) & " " & Mid(lNotChavAce, 41, 4)
                    oPonto.Y = cPrtVerLin + (4.45 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (12.52 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.3 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    If mnContig = True Then
                        ' In contingency, the control string replaces the protocol line, shown as
                        ' its first 36 characters in nine groups of four with the same double
                        ' space after the second group.
                        lPrtTexto = Mid(lDigContig, 1, 4) & " " & Mid(lDigContig, 5, 4) & "  " & Mid(lDigContig, 9, 4) & " " & Mid(lDigContig, 13, 4) & " " & Mid(lDigContig, 17, 4) & " " & Mid(lDigContig, 21, 4) & " " & Mid(lDigContig, 25, 4) & " " & Mid(lDigContig, 29, 4) & " " & Mid(lDigContig, 33, 4)
                        oPonto.Y = cPrtVerLin + (6.9 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (13.22 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (15.3 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    Else
                        ' Outside contingency, the box shows the national portal notice and then
                        ' the protocol number with dhRecbto, formatted as dd/MM/yyyy HH:mm.ss with
                        ' a dot before the seconds.
                        lPrtTexto = "Consulta de autenticidade no portal nacional da NF-e"
                        oPonto.Y = cPrtVerLin + (5.3 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (12.32 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (8.14 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        '
                        lPrtTexto = "www.nfe.fazenda.gov.br/portal ou no site da Sefaz Autorizadora"
                        oPonto.Y = cPrtVerLin + (5.7 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (12.32 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (8.14 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        'Protocolo de recebimento.
                        lPrtTexto = gFunMostra(oDynPag1, "vnProt", "") + " " + Format(gFunMostra(oDynPag1, "dhRecbto", ""), "dd/MM/yyyy HH:mm.ss")
                        oPonto.Y = cPrtVerLin + (6.9 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (13.22 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (15.3 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    End If
                    ' The key barcode is drawn at 12.52/2.7 units with 290 as the last argument.
                    ' In contingency, a second barcode for the control string is drawn lower in
                    ' the box with 250.
                    mSubPrintCodBar128C_new(lNotChavAce, e, cPrtHorLin + (12.52 * gCen2Pix()), cPrtVerLin + (2.7 * gCen2Pix()), 290)
                    If mnContig = True Then
                        'Codigo de Barras da Contingencia
                        mSubPrintCodBar128C_new(lDigContig, e, cPrtHorLin + (12.92 * gCen2Pix()), cPrtVerLin + (5.1 * gCen2Pix()), 250)
                    End If
                End If
                '
                '
                'Imprime os Dados do Emitente
                '
                oFonte = New System.Drawing.Font(cFonteGrd, 8, System.Drawing.FontStyle.Bold)
                lPrtTexto = lPrtRazSoc
                ' The razão social is placed at 2.77 units. Each following emitter line starts a
                ' fixed step below where the previous one ended, 0.4 after the name and 0.3 after
                ' that, so the block closes up when optional lines are absent.
                oPonto.Y = cPrtVerLin + (2.77 * gCen2Pix())   ' Razão Social
                oPonto.X = cPrtHorLin + (3.8 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (5.7 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                'Imprime o Endereço da Empresa
                oFonte = New System.Drawing.Font(cFonteGrd, 6, System.Drawing.FontStyle.Bold)
                ' Street, number, complement, district and a CEP split 5 + 3 share one line; empty
                ' parts still leave their separators.
                lPrtTexto = lPrtEndNom & " " & lPrtEndNum & " " & lPrtEndCpl & " - " & lPrtEndBai & " - CEP:" & Mid(lPrtDocCEP, 1, 5) & "-" & Mid(lPrtDocCEP, 6, 3)
                oPonto.Y = oPonto.Y + (0.4 * gCen2Pix())        ' Logradouro
                oPonto.X = cPrtHorLin + (3.8 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (5.7 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                cPrtIniPro = cPrtIniPro + 0.3
                lPrtTexto = "MUNICÍPIO:" & lPrtEndCid & " - " & lPrtEstUFE
                oPonto.Y = oPonto.Y + (0.3 * gCen2Pix())        ' Municipio
                oPonto.X = cPrtHorLin + (3.8 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (5.7 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                cPrtIniPro = cPrtIniPro + 0.3
                'Ajustando a impressão da Linha.
                lPrtTexto = ""
                lPrtTexto = lPrtTexto & "FONE:" & lPrtNumCel
                ' FAX is appended only when present, while FONE is always printed, even when
                ' empty.
                If lPrtNumFax <> "" Then lPrtTexto = lPrtTexto & " FAX:" & lPrtNumFax
                oPonto.Y = oPonto.Y + (0.3 * gCen2Pix())      ' Telefone
                oPonto.X = cPrtHorLin + (3.8 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (5.7 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                If lPrtSitEnt <> "" Then
                    ' The e-mail and site lines are printed only when present, each 0.3 units
                    ' below the line before.
                    cPrtIniPro = cPrtIniPro + 0.3
                    lPrtTexto = "EMail:" & lPrtSitEnt
                    oPonto.Y = oPonto.Y + (0.3 * gCen2Pix())        ' EMail
                    oPonto.X = cPrtHorLin + (3.8 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (5.7 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                End If
                '
                '
                If lNOBSCPL <> "" Then
                    cPrtIniPro = cPrtIniPro + 0.3
                    lPrtTexto = "Site:" & lNOBSCPL
                    oPonto.Y = oPonto.Y + (0.3 * gCen2Pix())        ' Site
                    oPonto.X = cPrtHorLin + (3.8 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (5.7 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                End If

                oFonte = New System.Drawing.Font(cFonteGrd, 8, System.Drawing.FontStyle.Regular)
                ' The nature of operation prefers the text stored on the note and falls back to
                ' the operation's NomCFO.
                If gFunMostra(oDynPag1, "NatOperacao", "") <> "" Then
                    'Imprime a Natureza da Operação
                    lPrtTexto = gFunMostra(oDynPag1, "NatOperacao", "")
                Else
                    lPrtTexto = gFunMostra(oDynPag1, "NomCFO", "")
                End If
                '
                oPonto.Y = cPrtVerLin + (6.79 * gCen2Pix())
                oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)

                '
                If UCase(Trim(lPrtEstUFE)) = "SP" Then
                    'Imprime Inscrição Estadual
                    lPrtTexto = Mid(lPrtDocIES, 1, 3) & "." & Mid(lPrtDocIES, 4, 3) & "." & Mid(lPrtDocIES, 7, 3) & "." & Mid(lPrtDocIES, 10, 3)
                Else
                    lPrtTexto = lPrtDocIES
                End If
                ' For an SP emitter the IE has been split into four dot-separated groups of three
                ' characters, so 123456789012 prints as 123.456.789.012. Other states print it as
                ' stored.
                oPonto.Y = cPrtVerLin + (7.64 * gCen2Pix())
                oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                'Imprime CGC
                lPrtTexto = gFunFormataCGCCPF(lPrtDocCGC)
                ' The emitter number goes through gFunFormataCGCCPF, the same formatter used below
                ' for the recipient and the carrier.
                oPonto.Y = cPrtVerLin + (7.64 * gCen2Pix())
                'Pois as posições fixas ficam deslocadas
                oPonto.X = cPrtHorLin + (14 * gCen2Pix())
                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                '
                'Imprime Dados do Destinatário Quando for a primeira página.
                If mnIndPag = 1 Then
                    'Imprime Razão Social do Cliente
                    lPrtTexto = gFunMostra(oDynPag1, "RazSoc", "")
                    ' Recipient, totals, transport and additional data are drawn only on page 1;
                    ' later pages of the note show only header, emitter and items.
                    oPonto.Y = cPrtVerLin + (8.91 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Cgc Cpf do Cliente
                    lPrtTexto = gFunFormataCGCCPF(gFunMostra(oDynPag1, "CodCgcCpf", ""))
                    oPonto.Y = cPrtVerLin + (8.91 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (12.6 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)

                    'Data de Emissão
                    lPrtTexto = Format(gFunMostra(oDynPag1, "DtaEnt", ""), "dd/MM/yyyy")
                    oPonto.Y = cPrtVerLin + (8.91 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (17.93 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Endereço
                    lPrtTexto = gFunMostra(oDynPag1, "EndNom", "")
                    Dim oTamCod As System.Drawing.SizeF
                    oTamCod = New System.Drawing.SizeF
                    oTamCod = e.Graphics.MeasureString(lPrtTexto, oFonte)
                    ' An address that fits in 9.9 units is printed at 9.76, level with the other
                    ' fields of the row. A longer one starts 0.16 units higher at 9.6, which gives
                    ' its wrapped text room inside the box.
                    If oTamCod.Width <= (9.9 * gCen2Pix()) Then
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        oPonto.Y = cPrtVerLin + (9.76 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (9.9 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    Else
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        oPonto.Y = cPrtVerLin + (9.6 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (9.9 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    End If
                    'Bairro
                    lPrtTexto = gFunMostra(oDynPag1, "EndBai", "")
                    oPonto.Y = cPrtVerLin + (9.76 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (10.44 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'CEP
                    lPrtTexto = Mid(gFunMostra(oDynPag1, "EndCep", ""), 1, 5) & "-" & Mid(gFunMostra(oDynPag1, "EndCep", ""), 6, 3)
                    oPonto.Y = cPrtVerLin + (9.76 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (15.27 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    'Parâmetro para quem decidiu não imprimir a data de saída.
                    If mnFlaPrtDtaSai <> 0 Then
                        ' The exit date prints only when mnFlaPrtDtaSai is set and DtaSai is not
                        ' database NULL; VarType reports a DBNull value as vbNull.
                        If VarType(oDynPag1("DtaSai")) <> vbNull Then
                            'Data de Saida
                            lPrtTexto = Format(gFunMostra(oDynPag1, "DtaSai", ""), "dd/MM/yyyy")
                            oPonto.Y = cPrtVerLin + (9.76 * gCen2Pix())
                            oPonto.X = cPrtHorLin + (17.93 * gCen2Pix())
                            gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                        End If
                    End If
                    '
                    'Município
                    lPrtTexto = gFunMostra(oDynPag1, "EndCid", "")
                    oPonto.Y = cPrtVerLin + (10.61 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Fone/Fax do Cliente
                    If Trim(gFunMostra(oDynPag1, "DDD", "")) <> "" Then
                        ' The phone shows the DDD in parentheses in front of the number when a DDD
                        ' is present.
                        lPrtTexto = ("(" & Trim(gFunMostra(oDynPag1, "DDD", "")) & ")") + gFunMostra(oDynPag1, "NumTel", "")
                    Else
                        lPrtTexto = gFunMostra(oDynPag1, "NumTel", "")
                    End If
                    oPonto.Y = cPrtVerLin + (10.61 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (7.39 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'UF
                    lPrtTexto = gFunMostra(oDynPag1, "EndUF", "")
                    oPonto.Y = cPrtVerLin + (10.61 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (11.45 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Regional
                    lPrtTexto = gFunMostra(oDynPag1, "CodReg", "")
                    oPonto.Y = cPrtVerLin + (10.61 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (12.59 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    'Parâmetro para quem decidiu não imprimir a hora de saída.
                    If mnFlaPrtDtaSai And gFunMostra(oDynPag1, "HorSai", "") <> "" Then
                        'Hora de Saida
                        lPrtTexto = gFunMostra(oDynPag1, "HorSai", "") + ":00"
                        ' The exit time is printed with ":00" appended, so a stored 14:30 prints
                        ' as 14:30:00; an empty HorSai prints nothing.
                        oPonto.Y = cPrtVerLin + (10.61 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (17.93 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    End If
                    '
                    'Base Calculo do ICM
                    lPrtTexto = Format(gFunMostra(oDynPag1, "ValorBaseICMS", 0), "#,##0.00")
                    ' Amounts in both totals rows are drawn with alignment "R" and zero width at
                    ' fixed X positions, the last one at 19.9 units.
                    oPonto.Y = cPrtVerLin + (13.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (4.01 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    'Valor do ICMs NF-e
                    lPrtTexto = Format(gFunMostra(oDynPag1, "VlrICMS", 0), "#,##0.00")
                    '
                    oPonto.Y = cPrtVerLin + (13.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (8.07 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    'Base do ICMS ST
                    lPrtTexto = Format(gFunMostra(oDynPag1, "VlrBaseICMSSub", 0), "#,##0.00")
                    oPonto.Y = cPrtVerLin + (13.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (12.13 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    'Valor do ICMS ST
                    lPrtTexto = Format(gFunMostra(oDynPag1, "VlrICMSSub", 0), "#,##0.00")
                    oPonto.Y = cPrtVerLin + (13.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (16.19 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    'Total dos Produtos
                    If lFlaImpCon = 2 Then
                        lPrtTexto = Format(lVlrTotCon, "#,##0.00")
                    Else
                        ' The product total is the sum of the grouped items when lFlaImpCon is 2,
                        ' and otherwise VlrBruVenda from the note.
                        lPrtTexto = Format(gFunMostra(oDynPag1, "ValorTotalProd", 0), "#,##0.00")
                    End If
                    oPonto.Y = cPrtVerLin + (13.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (19.9 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    'Linha 13,93
                    If lFlaNotRef = 1 Then
                        'Valor do II
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrII", 0), "#,##0.00")
                        ' lFlaNotRef 1 uses a seven-field second row that starts with VlrII.
                        ' Otherwise the row has six fields with wider spacing. Both layouts end
                        ' with the note total at 19.9.
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (2.98 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do Frete
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrFrete", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (5.81 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do Seguro
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrSeguro", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (8.64 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do Desconto
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrDesc", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (11.47 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor de Outras Despesas
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrOutros", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (14.3 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do IPI
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrIPI", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (17.13 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        '
                        'Valor Total da Nota
                        If lFlaImpCon = 2 Then
                            lPrtTexto = Format(lVlrTotCon, "#,##0.00")
                        Else
                            If lVlrTotCon = 0 Then
                                lPrtTexto = Format(gFunMostra(oDynPag1, "VlrTotal", 0), "#,##0.00")
                            Else
                                ' Unless only grouped items print, the grouped sum is added to the
                                ' note's VlrTotal, so a note total of 500.00 with 120.00 of
                                ' grouped items prints 620.00. With lFlaImpCon 2, the grouped sum
                                ' alone is the total.
                                lPrtTexto = Format(gFunMostra(oDynPag1, "VlrTotal", 0) + lVlrTotCon, "#,##0.00")
                            End If
                        End If
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (19.9 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    Else
                        'Valor do Frete
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrFrete", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (3.25 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do Seguro
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrSeguro", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (6.55 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do Desconto
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrDesc", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (9.85 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor de Outras Despesas
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrOutros", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (13.15 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        'Valor do IPI
                        lPrtTexto = Format(gFunMostra(oDynPag1, "VlrIPI", 0), "#,##0.00")
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (16.45 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                        '
                        'Valor Total da Nota
                        If lFlaImpCon = 2 Then
                            lPrtTexto = Format(lVlrTotCon, "#,##0.00")
                            lVlrTotProd = 0
                        Else
                            If lVlrTotCon = 0 Then
                                lPrtTexto = Format(gFunMostra(oDynPag1, "VlrTotal", 0), "#,##0.00")
                                lVlrTotProd = gFunMostra(oDynPag1, "VlrTotal", 0)
                            Else
                                lPrtTexto = Format(gFunMostra(oDynPag1, "VlrTotal", 0) + lVlrTotCon, "#,##0.00")
                                lVlrTotProd = gFunMostra(oDynPag1, "VlrTotal", 0)
                            End If
                        End If
                        oPonto.Y = cPrtVerLin + (13.93 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (19.9 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    End If
                    '
                    'Carrega o Valor da Fatura.
                    lValDup = gFunMostra(oDynPag1, "VlrFatura", 0)
                    ' The installment inputs are kept in locals for use after the reader closes:
                    ' the invoice value to split, the note total and the title count.
                    lVlrTot = gFunMostra(oDynPag1, "VlrTotal", 0)
                    lQtdFat = gFunMostra(oDynPag1, "QtdFat", 0)
                    '
                    'Imprime o Nome da Transportadora
                    lPrtTexto = gFunMostra(oDynPag1, "FreNom", "")
                    oPonto.Y = cPrtVerLin + (15.23 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a Modalidade de Frete
                    'O valor digitado no parâmetro gParModFrtNFe está sendo passado para a nota fiscal.
                    If VarType(oDynPag1("modFrete")) = vbNull Then
                        ' Freight mode: a NULL modFrete is derived from FreCta, where an empty
                        ' FreCta or 1 gives 0 and 2 gives 1. A non-NULL modFrete is printed
                        ' exactly as stored, trimmed.
                        If gFunMostra(oDynPag1, "FreCta", "") = "" Then
                            lPrtTexto = "0"
                        ElseIf gFunMostra(oDynPag1, "FreCta", "") = 1 Then
                            lPrtTexto = "0"
                        ElseIf gFunMostra(oDynPag1, "FreCta", "") = 2 Then
                            lPrtTexto = "1"
                        End If
                    Else
                        'Imprime o valor digitado direto sem qualquer conversão
                        lPrtTexto = Trim(oDynPag1("modFrete"))
                    End If
                    oPonto.Y = cPrtVerLin + (15.11 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (11.55 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime o Código ANTT
                    lPrtTexto = gFunMostra(oDynPag1, "FreCodANTT", "")
                    oPonto.Y = cPrtVerLin + (15.23 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (12.09 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a Placa do Veículo
                    lPrtTexto = gFunMostra(oDynPag1, "FrePlaca", "")
                    oPonto.Y = cPrtVerLin + (15.23 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (13.87 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a UF da Placa do Veículo
                    lPrtTexto = gFunMostra(oDynPag1, "FreUfPlaca", "")
                    oPonto.Y = cPrtVerLin + (15.23 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (16.16 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Impressão do CGC ou CPF
                    lPrtTexto = gFunFormataCGCCPF(gFunMostra(oDynPag1, "FreCGCCPF", ""))
                    oPonto.Y = cPrtVerLin + (15.23 * gCen2Pix())
                    '
                    oPonto.X = cPrtHorLin + (17.22 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime o Endereço do Transportador
                    lPrtTexto = gFunMostra(oDynPag1, "FreEndNom", "")
                    oPonto.Y = cPrtVerLin + (16.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime o Município do Transportador
                    lPrtTexto = gFunMostra(oDynPag1, "FreEndMun", "")
                    oPonto.Y = cPrtVerLin + (16.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (9.33 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime o Estado do Transportador
                    lPrtTexto = gFunMostra(oDynPag1, "FreEndUf", "")
                    oPonto.Y = cPrtVerLin + (16.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (16.16 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a IE do Transportador
                    lPrtTexto = gFunMostra(oDynPag1, "FreIE", "")
                    oPonto.Y = cPrtVerLin + (16.08 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (17.22 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a quantidade de Volume
                    lPrtTexto = Format(gFunMostra(oDynPag1, "FreQtd", 0), "0.00")
                    oPonto.Y = cPrtVerLin + (16.93 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (2.67 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)

                    '
                    'Imprime a Espécie do Volume
                    lPrtTexto = gFunMostra(oDynPag1, "FreEsp", "")
                    oPonto.Y = cPrtVerLin + (16.93 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (3.23 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a Marca
                    lPrtTexto = gFunMostra(oDynPag1, "FreMarca", "")
                    oPonto.Y = cPrtVerLin + (16.93 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (6.28 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Imprime a Numeração
                    If mnFlaPrtNfFrete = 1 Then
                        ' mnFlaPrtNfFrete = 1 prints the note number in the volume-numbering field
                        ' in place of FreNum.
                        lPrtTexto = lPrtNumNot
                    Else
                        lPrtTexto = gFunMostra(oDynPag1, "FreNum", "")
                    End If
                    oPonto.Y = cPrtVerLin + (16.93 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (9.33 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                    '
                    'Peso Bruto
                    lPrtTexto = Format(gFunMostra(oDynPag1, "PesBru", 0), "0.000")
                    oPonto.Y = cPrtVerLin + (16.93 * gCen2Pix())
                    oPonto.X = cPrtVerLin + (16.95 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    '
                    'Peso Líquido
                    lPrtTexto = Format(gFunMostra(oDynPag1, "PesLiq", 0), "0.000")
                    oPonto.Y = cPrtVerLin + (16.93 * gCen2Pix())
                    oPonto.X = cPrtHorLin + (19.9 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                    '
                    '
                    oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)
                    '
                    If gFunTrataObs(gFunMostra(oDynPag1, "ObsNatOpe", "")) <> "" Then
                        ' Additional data starts with ObsNatOpe after gFunTrataObs. ObsNota is
                        ' added on the next line only when gParNfeImpDadAdic is nonzero, and it
                        ' stands alone when ObsNatOpe is empty.
                        If gParNfeImpDadAdic <> 0 Then
                            lPrtTexto = gFunTrataObs(gFunMostra(oDynPag1, "ObsNatOpe", "")) & vbCrLf & gFunTrataObs(gFunMostra(oDynPag1, "ObsNota", ""))
                        Else
                            lPrtTexto = gFunTrataObs(gFunMostra(oDynPag1, "ObsNatOpe", ""))
                        End If
                    Else
                        If gParNfeImpDadAdic <> 0 Then
                            lPrtTexto = gFunMostra(oDynPag1, "ObsNota", "")
                        Else
                            lPrtTexto = ""
                        End If
                    End If
                    '
                    If lPrtEndEnt <> "" Then
                        ' The delivery address, when present, goes first, ahead of the
                        ' observations.
                        lPrtTexto = "End. Entrega: " & lPrtEndEnt & vbCrLf & lPrtTexto
                    End If
                    'Emenda Constitucional 87/2015 - Icms UF Dest e Remet.
                    If lVlrICMSDest <> 0 Or lVlrICMS <> 0 Then
                        ' Lines are added in a fixed order: delivery address, observations, EC
                        ' 87/2015 ICMS sharing, IBPT taxes, and finally the FCP fiscal
                        ' information.
                        lPrtTexto = lPrtTexto & vbCrLf & "Emenda Constitucional 87/2015. Icms UF Dest R$ " & Format(lVlrICMSDest, "#,##0.00") & " UF Remet R$ " & Format(lVlrICMS, "#,##0.00") & " "
                    End If
                    'Imprime totais do IBPT ao final do DANFE
                    If (lVlrTotTrib <> 0 Or lVlrTotTrEst <> 0) And lVlrTotProd <> 0 Then
                        ' se não tem valores de tributos estaduais
                        If lVlrTotTrEst = 0 Then
                            ' With no state tax amount, the line shows the federal amount and its
                            ' share of lVlrTotProd, so 31.50 on 150.00 prints 21.00%. With a state
                            ' amount, both values print and a second line names IBPT followed by
                            ' IndIBPT_CHV.
                            lPrtTexto = lPrtTexto & (vbCrLf & "Val Aprox Tributos R$" & Format(lVlrTotTrib, "#,##0.00")) & " (" & Format(CType((lVlrTotTrib / lVlrTotProd * 100), Decimal), "0.00") & "%) Fonte: IBPT"
                        Else
                            Dim lAliFed As Decimal = CType((lVlrTotTrib / lVlrTotProd * 100), Decimal)
                            lPrtTexto = lPrtTexto & (vbCrLf & "Trib aprox R$: " & Format(lVlrTotTrib, "#,##0.00") & " Federal e " & "R$ " & Format(lVlrTotTrEst, "#,##0.00")) & " Estadual"
                            lPrtTexto = lPrtTexto & vbCrLf & "Fonte: IBPT" & " " & lIndIBPTChv
                        End If
                    End If
                    If lNOBSFCO <> "" Then
                        If lPrtTexto <> "" Then
                            ' The FCP text gets a line break in front only when something comes
                            ' before it.
                            lPrtTexto = lPrtTexto & vbCrLf & "Inf. Fisco: " & lNOBSFCO
                        Else
                            lPrtTexto = "Inf. Fisco: " & lNOBSFCO
                        End If
                    End If
                    '
                    oPonto.Y = cPrtVerLin + (25.66 * gCen2Pix())
                    ' The additional-data box starts at 25.66 units, and its text wraps at 12
                    ' units wide.
                    oPonto.X = cPrtHorLin + (0.31 * gCen2Pix())
                    gfunPrintTexto(lPrtTexto, oPonto, (12 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                End If
            End If
            ' Everything from the header down to the additional data reads this row, so the reader
            ' is closed only after the whole block.
            oDynPag1.Close()

            '
            'Impressão das duplicatas na primeira página
            If mnIndPag = 1 Then
                ' Installments print only on page 1, only with mnFlaImpFatura set and at least one
                ' counted title, and only when lFlaImpCon is not 2.
                If mnFlaImpFatura And lQtdFat >= 1 And Not lFlaImpCon = 2 Then
                    lSQL = ""
                    ' Titles come from the same two sources QtdFat counted: linked receivables,
                    ' matched by the same 'NF' and 'PV' rules, and StMovFatura rows. They are
                    ' ordered by due date.
                    lSQL = lSQL & "SELECT "
                    lSQL = lSQL & "   FinOprRecCobr.SeuNum , "
                    lSQL = lSQL & "   FinOprRecCobr.Data, "
                    lSQL = lSQL & "   FinOprRecCobr.Valor "
                    lSQL = lSQL & "FROM "
                    lSQL = lSQL & "   stMovNotaVda "
                    lSQL = lSQL & "   LEFT JOIN StMovPedVenda "
                    lSQL = lSQL & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND "
                    lSQL = lSQL & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND "
                    lSQL = lSQL & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc "
                    lSQL = lSQL & "   LEFT JOIN FinOprRecCobr "
                    lSQL = lSQL & "     ON FinOprRecCobr.SeqEmp = stMovNotaVda.SeqEmp AND "
                    lSQL = lSQL & "        FinOprRecCobr.CodLoj = stMovNotaVda.CodLoj AND "
                    If gParNFeMult <> 0 And lPrtPedVen Then
                        lSQL = lSQL & "        SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'NF' AND "
                        lSQL = lSQL & "        CONVERT(int,SUBSTRING(FinOprRecCobr.CodRec,3,8)) = stMovNotaVda.SeqReg "
                    Else
                        lSQL = lSQL & "        ( "
                        lSQL = lSQL & "          ( "
                        lSQL = lSQL & "            StMovPedVenda.SeqReg IS NULL AND "
                        lSQL = lSQL & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'NF' AND "
                        lSQL = lSQL & "            CONVERT(int,SUBSTRING(FinOprRecCobr.CodRec,3,8)) = stMovNotaVda.SeqReg "
                        lSQL = lSQL & "          ) OR ( "
                        lSQL = lSQL & "            StMovPedVenda.SeqReg IS NOT NULL AND "
                        lSQL = lSQL & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'PV' AND "
                        lSQL = lSQL & "            CONVERT(int, SUBSTRING(FinOprRecCobr.CodRec,3,7)) = StMovPedVenda.SeqReg "
                        lSQL = lSQL & "          ) "
                        lSQL = lSQL & "        ) "
                    End If
                    lSQL = lSQL & "WHERE "
                    lSQL = lSQL & "    stMovNotaVda.SeqReg = " & Trim(mnSeqRegImp) & " AND "
                    lSQL = lSQL & "    COALESCE(FinOprRecCobr.Valor,0) <> 0 "
                    lSQL = lSQL & " "
                    ' This is UNION, not UNION ALL, so two titles that are identical in number,
                    ' date and value appear once.
                    lSQL = lSQL & "UNION "
                    lSQL = lSQL & " "
                    lSQL = lSQL & "SELECT  "
                    lSQL = lSQL & "   StMovFatura.SeuNum,  "
                    lSQL = lSQL & "   StMovFatura.Data,  "
                    lSQL = lSQL & "   StMovFatura.Valor  "
                    lSQL = lSQL & "FROM "
                    lSQL = lSQL & "   StMovFatura "
                    lSQL = lSQL & "WHERE "
                    lSQL = lSQL & "   StMovFatura.SeqNot = " & Trim(mnSeqRegImp) & "  "

                    lSQL = lSQL & "ORDER BY "
                    lSQL = lSQL & "   Data "
                    '
                    If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                        ' lDupRon accumulates the evenly split amounts already printed, so the
                        ' last installment can take the remainder.
                        Dim lDupCont As Integer = 1
                        Dim lDupVal As Single = 0
                        Dim lTotVal As Single = 0
                        Dim lQtdDup As Integer = 0
                        Dim lDupRon As Single = 0
                        'Passa por todos os itens para carregar o valor total das faturas
                        Do While oDynPag1.Read
                            ' The first pass only totals and counts the titles; the same SQL is
                            ' then opened again for printing.
                            lTotVal = lTotVal + gFunMostra(oDynPag1, "Valor", 0)
                            lQtdDup += 1
                        Loop
                        oDynPag1.Close()
                        'Varre todas as faturas para localizar os titulos
                        gSubOpenDynaset(gDbSys, lSQL, oDynPag1)
                        ' Titles fill columns of three. Rows are 0.26 units apart starting at
                        ' 11.51. After the third title the next position, 12.29, passes 12.2, so
                        ' the row resets to 11.51 and the column moves 5 units right: 0.5, then
                        ' 5.5, 10.5 and so on.
                        Dim lPrtVerAtu As Single = cPrtVerLin + (11.51 * gCen2Pix()) 'Posição Inicial
                        Dim lPrtHorAtu As Single = cPrtHorLin + (0.5 * gCen2Pix()) 'Posição Inicial
                        oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)
                        Do While oDynPag1.Read

                            'Numeração da Fatura
                            lPrtTexto = gFunMostra(oDynPag1, "SeuNum", "")
                            oPonto.Y = lPrtVerAtu
                            oPonto.X = lPrtHorAtu
                            gfunPrintTexto(lPrtTexto, oPonto, (2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                            'Data Vencimento
                            lPrtTexto = Format(gFunMostra(oDynPag1, "Data", ""), "dd/MM/yyyy")
                            oPonto.Y = lPrtVerAtu
                            oPonto.X = lPrtHorAtu + (1.3 * gCen2Pix())
                            gfunPrintTexto(lPrtTexto, oPonto, (2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                            'Valor da Fatura
                            If Math.Round(lTotVal, 1) <> Math.Round(lValDup, 1) Then
                                ' When the titles' sum differs from the invoice value at one
                                ' decimal, the printed amounts ignore the stored ones and split
                                ' VlrFatura evenly, rounded to cents, with the last title taking
                                ' the remainder. For example, 100.00 over three titles prints
                                ' 33.33, 33.33 and 33.34. Numbers and dates still come from the
                                ' titles.
                                lDupVal = Math.Round(lValDup / lQtdDup, 2)
                                If lDupCont = lQtdDup Then
                                    lDupVal = lValDup - lDupRon
                                Else
                                    lDupRon = lDupRon + lDupVal
                                End If
                                lPrtTexto = "R$" & Format(lDupVal, "#,##0.00")
                            Else
                                lPrtTexto = "R$" & Format(gFunMostra(oDynPag1, "Valor", 0), "#,##0.00")
                            End If
                            oPonto.Y = lPrtVerAtu
                            oPonto.X = lPrtHorAtu + (4.5 * gCen2Pix())
                            gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                            'Testa se a próxima linha é um novo grupo
                            lPrtVerAtu = lPrtVerAtu + (0.26 * gCen2Pix())
                            If lPrtVerAtu > (cPrtVerLin + (12.2 * gCen2Pix())) Then
                                lPrtVerAtu = cPrtVerLin + (11.51 * gCen2Pix()) 'Posição Inicial
                                lPrtHorAtu = lPrtHorAtu + (5 * gCen2Pix())
                            End If
                            'Incrementador
                            lDupCont = lDupCont + 1
                        Loop
                        oDynPag1.Close()
                    End If
                End If
            End If
            ' ----------------------------------------------------------------
            ' imprimir os itens da nota fiscal
            ' ----------------------------------------------------------------
            If mnFlaImpCCe = False Then
                '---------------------------------------------------------------
                If lFlaImpFam <> 0 Then
                    'Imprimir Codigo de Família e Nome do produto concatenado,
                    'foram abandonadas a impressão de descrição e código interno nesta opção.
                    lSQL = ""
                    ' This is the family-mode print query. It adds the columns needed for CFOP,
                    ' MVA and ST data, and it starts from mnSeqOrdImp so that continuation pages
                    ' resume where the previous page stopped.
                    lSQL = lSQL & "SELECT  "
                    lSQL = lSQL & "    StMovItemVda.SeqOrdDoc AS SeqOrdDoc,"
                    lSQL = lSQL & "    StMovItemVda.CodMat    AS CodMat,"
                    lSQL = lSQL & "    StMovItemVda.CodMat    AS CodInt,"
                    lSQL = lSQL & "    StMovItemVda.Descricao AS Descricao, "
                    lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt,"
                    lSQL = lSQL & "    StMovItemVda.SitTrib   AS SitTrib,"
                    lSQL = lSQL & "    StMovItemVda.UN        AS UN, "
                    lSQL = lSQL & "    StMovItemVda.Qtde      AS Qtde, "
                    lSQL = lSQL & "    StMovItemVda.VlrUnit   AS VlrUnit, "
                    lSQL = lSQL & "    StMovItemVda.VlrTotal  AS VlrTotal, "
                    lSQL = lSQL & "    StMovItemVda.vlrBase   AS vlrBase, "
                    lSQL = lSQL & "    StMovItemVda.VlrIcms   AS VlrIcms, "
                    lSQL = lSQL & "    StMovItemVda.PerIcms   AS PerIcms, "
                    'Inclusão dos novos campos de ICMS -ST
                    lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                    lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                    lSQL = lSQL & "    StMovItemVda.pICMSUFDest, "
                    lSQL = lSQL & "    StMovItemVda.pICMSInter, "
                    lSQL = lSQL & "    StMovItemVda.pICMSInterPart, "
                    lSQL = lSQL & "    StMovItemVda.vICMSUFDest, "
                    lSQL = lSQL & "    StMovItemVda.vICMSUFRemet, "
                    '
                    lSQL = lSQL & "    StMovItemVda.pFCP, "
                    lSQL = lSQL & "    StMovItemVda.vFCP, "
                    lSQL = lSQL & "    StMovItemVda.pFCPST, "
                    lSQL = lSQL & "    StMovItemVda.vFCPST, "
                    lSQL = lSQL & "    StMovItemVda.pFCPSTRet, "
                    lSQL = lSQL & "    StMovItemVda.vFCPSTRet, "
                    '
                    lSQL = lSQL & "    StMovItemVda.VlrIPI    AS VlrIPI, "
                    lSQL = lSQL & "    StMovItemVda.PerIPI    AS PerIPI, "
                    ' MVA falls back from the item's own value to the rule for the client's state
                    ' in SysClasEst, and then to the general SysClasFiscal value.
                    lSQL = lSQL & "    COALESCE(StMovItemVda.VlrMVA, SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
                    '
                    lSQL = lSQL & "    StMovItemVda.AliICMSST, "
                    lSQL = lSQL & "    StMovItemVda.VlrBaseSub, "
                    lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                    '
                    lSQL = lSQL & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                    lSQL = lSQL & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                    lSQL = lSQL & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                    '
                    lSQL = lSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI  "
                    lSQL = lSQL & " FROM  "
                    lSQL = lSQL & "    stMovNotaVda  "
                    lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                    lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                    lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    lSQL = lSQL & "   LEFT JOIN SysClasFiscal "
                    lSQL = lSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                    lSQL = lSQL & "   LEFT JOIN SysClasEst "
                    lSQL = lSQL & "      ON SysClasEst.CodClas = StMovItemVda.ClasFis AND "
                    lSQL = lSQL & "         SysClasEst.UF = '" & Replace(lUFClie, "'", "''") & "' "
                    lSQL = lSQL & "    LEFT JOIN StMovNotaCST  "
                    lSQL = lSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                    ' StMovNotaCST is matched by a two-character CST derived from SitTrib. A
                    ' three-character code drops its first character (060 gives 60), a blank gives
                    ' 00, 01 gives 10 because its test comes before the two-character rule, any
                    ' other two-character code is kept, and everything else maps to 00.
                    lSQL = lSQL & "         StMovNotaCST.CodCST = CASE "
                    lSQL = lSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                    lSQL = lSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                    lSQL = lSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                    lSQL = lSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                    lSQL = lSQL & "                                    ELSE '00' "
                    lSQL = lSQL & "                                  END "
                    '
                    lSQL = lSQL & " WHERE  "
                    lSQL = lSQL & "     stMovNotaVda.SeqReg     =  " & Trim(mnSeqRegImp) & " AND "
                    ' mnSeqOrdImp holds the SeqOrdDoc of the first item not yet printed; the >=
                    ' test makes the row that failed to fit on the previous page the first row of
                    ' this one.
                    lSQL = lSQL & "     StMovItemVda.SeqOrdDoc >=  " & mnSeqOrdImp & " "
                    '
                    lSQL = lSQL & " ORDER BY "
                    lSQL = lSQL & "     SeqOrdDoc"
                Else
                    'Mascara Garantindo a ordem de digitação
                    '------------------------------------------
                    lSQL = ""
                    lSQL = lSQL & "SELECT  "
                    lSQL = lSQL & "    StMovItemVda.SeqOrdDoc, "
                    lSQL = lSQL & "    StCadPro.CodPrd AS CodMat, "
                    lSQL = lSQL & "    StCadPro.CodInt , "
                    If mnFlaImpDescricao = 1 Then
                        lSQL = lSQL & "    COALESCE(StCadPro.Descricao, StMovItemVda.Descricao)  AS Descricao, "
                    Else
                        lSQL = lSQL & "    COALESCE(StMovItemVda.Descricao, StCadPro.Descricao)  AS Descricao, "
                    End If
                    lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                    lSQL = lSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                    If gParHabUniNFe <> 0 Then
                        lSQL = lSQL & "    StMovItemVda.UN,  "
                    Else
                        lSQL = lSQL & "    StCadPro.UN,  "
                    End If
                    lSQL = lSQL & "    StMovItemVda.Qtde,  "
                    lSQL = lSQL & "    StMovItemVda.VlrUnit, "
                    lSQL = lSQL & "    StMovItemVda.VlrTotal, "
                    lSQL = lSQL & "    StMovItemVda.vlrBase, "
                    lSQL = lSQL & "    StMovItemVda.VlrIcms, "
                    lSQL = lSQL & "    StMovItemVda.PerIcms, "
                    lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                    lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "

                    lSQL = lSQL & "    StMovItemVda.pICMSUFDest, "
                    lSQL = lSQL & "    StMovItemVda.pICMSInter, "
                    lSQL = lSQL & "    StMovItemVda.pICMSInterPart, "
                    lSQL = lSQL & "    StMovItemVda.vICMSUFDest, "
                    lSQL = lSQL & "    StMovItemVda.vICMSUFRemet, "
                    'Inclusão dos novos campos de ICMS -ST
                    lSQL = lSQL & "    StMovItemVda.pFCP, "
                    lSQL = lSQL & "    StMovItemVda.vFCP, "
                    lSQL = lSQL & "    StMovItemVda.pFCPST, "
                    lSQL = lSQL & "    StMovItemVda.vFCPST, "
                    lSQL = lSQL & "    StMovItemVda.pFCPSTRet, "
                    lSQL = lSQL & "    StMovItemVda.vFCPSTRet, "
                    '
                    lSQL = lSQL & "    StMovItemVda.VlrIPI, "
                    lSQL = lSQL & "    StMovItemVda.PerIPI, "
                    lSQL = lSQL & "    COALESCE(StMovItemVda.VlrMVA, SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
                    '
                    lSQL = lSQL & "    StMovItemVda.AliICMSST, "
                    lSQL = lSQL & "    StMovItemVda.VlrBaseSub, "
                    lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                    '
                    lSQL = lSQL & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                    lSQL = lSQL & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                    lSQL = lSQL & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                    '
                    lSQL = lSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                    lSQL = lSQL & " FROM  "
                    lSQL = lSQL & "    stMovNotaVda  "
                    lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                    lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                    lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    lSQL = lSQL & "    LEFT JOIN StCadPro "
                    lSQL = lSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                    lSQL = lSQL & "    LEFT JOIN SysClasFiscal "
                    ' In the normal print query, the fiscal class comes from the item, or from the
                    ' product when the item has none, for both SysClasFiscal and SysClasEst.
                    lSQL = lSQL & "      ON SysClasFiscal.CodClas = COALESCE(StMovItemVda.ClasFis, StCadPro.ClasFis) "
                    lSQL = lSQL & "   LEFT JOIN SysClasEst "
                    lSQL = lSQL & "      ON SysClasEst.CodClas = COALESCE(StMovItemVda.ClasFis, StCadPro.ClasFis) AND "
                    lSQL = lSQL & "         SysClasEst.UF = '" & Replace(lUFClie, "'", "''") & "' "
                    lSQL = lSQL & "    LEFT JOIN StMovNotaCST  "
                    lSQL = lSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                    lSQL = lSQL & "         StMovNotaCST.CodCST = CASE "
                    lSQL = lSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                    lSQL = lSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                    lSQL = lSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                    lSQL = lSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                    lSQL = lSQL & "                                    ELSE '00' "
                    lSQL = lSQL & "                                  END "
                    '
                    lSQL = lSQL & " WHERE  "
                    lSQL = lSQL & "     stMovNotaVda.SeqReg     =  " & Trim(mnSeqRegImp) & " AND "
                    lSQL = lSQL & "     StMovItemVda.SeqOrdDoc >=  " & mnSeqOrdImp & " AND "
                    lSQL = lSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                    lSQL = lSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                    lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                    lSQL = lSQL & "  "
                    lSQL = lSQL & " UNION "
                    lSQL = lSQL & "  "
                    lSQL = lSQL & " SELECT  "
                    lSQL = lSQL & "    StMovItemVda.SeqOrdDoc, "
                    lSQL = lSQL & "    StMovItemVda.CodMat, "
                    lSQL = lSQL & "    StMovItemVda.CodMat AS CodInt, "
                    lSQL = lSQL & "    StMovItemVda.Descricao, "
                    lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                    lSQL = lSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                    lSQL = lSQL & "    StMovItemVda.UN, "
                    lSQL = lSQL & "    StMovItemVda.Qtde, "
                    lSQL = lSQL & "    StMovItemVda.VlrUnit, "
                    lSQL = lSQL & "    StMovItemVda.VlrTotal, "
                    lSQL = lSQL & "    StMovItemVda.vlrBase, "
                    lSQL = lSQL & "    StMovItemVda.VlrIcms, "
                    lSQL = lSQL & "    StMovItemVda.PerIcms, "
                    'Inclusão dos novos campos de ICMS -ST
                    lSQL = lSQL & "    StMovItemVda.pFCPUFDest, "
                    lSQL = lSQL & "    StMovItemVda.vFCPUFDest, "
                    lSQL = lSQL & "    StMovItemVda.pICMSUFDest, "
                    lSQL = lSQL & "    StMovItemVda.pICMSInter, "
                    lSQL = lSQL & "    StMovItemVda.pICMSInterPart, "
                    lSQL = lSQL & "    StMovItemVda.vICMSUFDest, "
                    lSQL = lSQL & "    StMovItemVda.vICMSUFRemet, "
                    '
                    lSQL = lSQL & "    StMovItemVda.pFCP, "
                    lSQL = lSQL & "    StMovItemVda.vFCP, "
                    lSQL = lSQL & "    StMovItemVda.pFCPST, "
                    lSQL = lSQL & "    StMovItemVda.vFCPST, "
                    lSQL = lSQL & "    StMovItemVda.pFCPSTRet, "
                    lSQL = lSQL & "    StMovItemVda.vFCPSTRet, "

                    lSQL = lSQL & "    StMovItemVda.VlrIPI, "
                    lSQL = lSQL & "    StMovItemVda.PerIPI, "
                    'Tratamento da MVA
                    lSQL = lSQL & "    COALESCE(StMovItemVda.VlrMVA, SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
                    '
                    lSQL = lSQL & "    StMovItemVda.AliICMSST, "
                    lSQL = lSQL & "    StMovItemVda.VlrBaseSub, "
                    lSQL = lSQL & "    StMovItemVda.VlrIcmsSub, "
                    '
                    lSQL = lSQL & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                    lSQL = lSQL & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                    lSQL = lSQL & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                    '
                    lSQL = lSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                    lSQL = lSQL & " FROM  "
                    lSQL = lSQL & "    stMovNotaVda  "
                    lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                    lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                    lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    lSQL = lSQL & "    LEFT JOIN SysClasFiscal "
                    lSQL = lSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                    lSQL = lSQL & "   LEFT JOIN SysClasEst "
                    lSQL = lSQL & "      ON SysClasEst.CodClas = StMovItemVda.ClasFis AND "
                    lSQL = lSQL & "         SysClasEst.UF = '" & Replace(lUFClie, "'", "''") & "' "
                    lSQL = lSQL & "    LEFT JOIN StMovNotaCST  "
                    lSQL = lSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                    lSQL = lSQL & "         StMovNotaCST.CodCST = CASE "
                    lSQL = lSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                    lSQL = lSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                    lSQL = lSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                    lSQL = lSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                    lSQL = lSQL & "                                    ELSE '00' "
                    lSQL = lSQL & "                                  END "
                    lSQL = lSQL & " WHERE  "
                    lSQL = lSQL & "     stMovNotaVda.SeqReg    =  " & Trim(mnSeqRegImp) & " AND "
                    lSQL = lSQL & "     StMovItemVda.SeqOrdDoc >=  " & mnSeqOrdImp & " AND "
                    ' The 9999 branch gets the same lower bound, so the resume point holds across
                    ' both halves of the UNION.
                    lSQL = lSQL & "     StMovItemVda.CodMat = '9999' AND       "
                    lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                    lSQL = lSQL & " ORDER BY "
                    lSQL = lSQL & "     StMovItemVda.SeqOrdDoc            "
                End If

                '
                If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                    Dim lPrtVerSUB As Single
                    If mnIndPag = 1 Then
                        ' Items start at mnTopQuadProd on page 1 and at mnTopQuadProd2 on later
                        ' pages, the same limits the counting pass used.
                        lPrtVerSUB = cPrtVerLin + (mnTopQuadProd * gCen2Pix())
                    Else
                        lPrtVerSUB = cPrtVerLin + (mnTopQuadProd2 * gCen2Pix())
                    End If
                    '
                    Dim lPrtVerAtu As Single = 0
                    '
                    oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)
                    If lFlaImpCon <> 2 Then
                        ' Before any test, mnSeqOrdImp is set to this row's SeqOrdDoc, so if the
                        ' row does not fit, the next page's query starts from it.
                        Do While oDynPag1.Read
                            '-----------------------------------------------------------
                            ' guardar o ultimo item impresso para continuar o loop
                            ' durante a próxima DANFE
                            '-----------------------------------------------------------
                            mnSeqOrdImp = Trim(gFunMostra(oDynPag1, "SeqOrdDoc", 0))
                            '----------
                            'Testa se deve usar o codigo interno
                            If lRepInd = 0 Then
                                lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                            Else
                                lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                            End If
                            '
                            cPrtVerAux = lPrtVerSUB
                            If gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) > _
                               gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) Then
                                cPrtVerAux = cPrtVerAux + gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                            Else
                                cPrtVerAux = cPrtVerAux + gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                            End If

                            'inclusão da informação sobre o icms st
                            Dim lPrtVerLinAux As Single = 0
                            ' The 0.4-unit extra line for ST or FCP data is included in the fit
                            ' test, so an item and its extra line move to the next page together.
                            If mnFlaPrtDadAdic <> 0 And gFunMostra(oDynPag1, "VlrIcmsSub", 0) <> 0 Or gFunMostra(oDynPag1, "pFCP", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPUFDest", 0) <> 0 Then
                                lPrtVerLinAux = 0.4 * gCen2Pix()
                            End If
                            '
                            If cPrtVerAux + lPrtVerLinAux > cPrtVerLin + (mnBotQuadProd * gCen2Pix()) Then
                                ' On overflow the page ends at once: the reader is closed,
                                ' e.HasMorePages is set, and the next call redraws header and
                                ' emitter before resuming at mnSeqOrdImp.
                                e.HasMorePages = True
                                oDynPag1.Close()
                                Exit Sub
                            End If
                            '
                            If Not ((gFunMostra(oDynPag1, "CodMat", "") = "9999") And (gFunMostra(oDynPag1, "VlrTotal", 0) = 0)) Then
                                ' A 9999 row with a zero total prints only its description. Its
                                ' code and every numeric column are skipped, so the row shows as a
                                ' plain text line inside the table.
                                If lRepInd = 0 Then
                                    lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                                Else
                                    lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                                End If
                                '
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                                'CodMat
                                gfunPrintTexto(lPrtCodMat, oPonto, mnPrtLarCod, oFonte, Brushes.Black, "L", e, False)
                                ' lPrtVerAtu tracks the lowest point the row reaches. For
                                ' text-only rows it keeps its earlier value until the
                                ' description's bottom replaces it.
                                lPrtVerAtu = oPonto.Y
                                Debug.Print("<IMPRIME>vY:" & Trim(lPrtVerSUB) & " vHeight:" & Trim(lPrtVerAtu) & " Codigo:" & lPrtCodMat)
                            End If
                            '
                            'Imprime a Descrição do Produto ou Serviço
                            lPrtTexto = gFunMostra(oDynPag1, "Descricao", "")
                            oPonto.Y = lPrtVerSUB
                            oPonto.X = cPrtHorLin + mnPrtIniVDe + (0.1 * gCen2Pix())
                            gfunPrintTexto(lPrtTexto, oPonto, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                            If lPrtVerAtu < oPonto.Y Then lPrtVerAtu = oPonto.Y
                            '
                            Dim lVlrCod As System.Drawing.Pen
                            Dim lVlrVer As Single
                            Dim lVlrHor As Single
                            '
                            If Not ((gFunMostra(oDynPag1, "CodMat", "") = "9999") And (gFunMostra(oDynPag1, "VlrTotal", 0) = 0)) Then
                                'Imprime a Classificação Fiscal
                                lPrtTexto = gFunMostra(oDynPag1, "CodClasExt", "")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniCFi + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)

                                'Imprime a Situação Tributária
                                If gFunMostra(oDynPag1, "SitTrib", "") = "" Then
                                    ' A blank SitTrib prints as 000.
                                    lPrtTexto = "000"
                                Else
                                    lPrtTexto = gFunMostra(oDynPag1, "SitTrib", "")
                                End If
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniCst + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime o CFOP
                                'Pode ser cfo do item, CFOP pela CST ou o CFOP da nota
                                '
                                If gFunMostra(oDynPag1, "CodCfoIte", "") <> "" Then
                                    ' The CFOP falls back in this order: the item's own CFO, the
                                    ' CFOP of the note's matching CST row, the note's CfoOpr, and
                                    ' finally lPrtCfoOpr, each cut to four characters.
                                    lPrtTexto = gFunMostra(oDynPag1, "CodCfoIte", "")
                                Else
                                    If gFunMostra(oDynPag1, "CodCfoCST", "") <> "" Then
                                        lPrtTexto = gFunMostra(oDynPag1, "CodCfoCST", "")
                                    Else
                                        If gFunMostra(oDynPag1, "CodCfoNFE", "") <> "" Then
                                            lPrtTexto = gFunMostra(oDynPag1, "CodCfoNFE", "")
                                        Else
                                            lPrtTexto = lPrtCfoOpr
                                        End If
                                    End If
                                End If
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniCfo + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime a Unidade
                                lPrtTexto = gFunMostra(oDynPag1, "UN", "")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniUND + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime a Quantidade
                                Dim vFlaDec As Integer
                                vFlaDec = gFunCheckDec(gFunMostra(oDynPag1, "Qtde", 0), 4, gParCodQtdDecItens)
                                If vFlaDec <> 0 Then
                                    lPrtTexto = Trim(Format(gFunMostra(oDynPag1, "Qtde", 0), "0." & gFunString("0", vFlaDec)))
                                Else
                                    lPrtTexto = Trim(Format(gFunMostra(oDynPag1, "Qtde", 0), "0"))
                                End If
                                oPonto.Y = lPrtVerSUB
                                ' Numbers are right-aligned 0.1 units before the start of the next
                                ' column, so each value ends just inside its own column: quantity
                                ' before VUn, unit value before VTo, total before BIc, and so on
                                ' across the row.
                                oPonto.X = cPrtHorLin + mnPrtIniVUn - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor Unitário
                                Dim vFlaVUn As Integer = gFunCheckDec(gFunMostra(oDynPag1, "VlrUnit", 0), 10, gParNfeDecVlrUnit)
                                lPrtTexto = Trim(Format(gFunMostra(oDynPag1, "VlrUnit", 0), "#,##0." & gFunString("0", vFlaVUn)))
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniVTo - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor Total
                                lPrtTexto = Format(gFunMostra(oDynPag1, "VlrTotal", 0), "#,##0.00")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniBIc - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor da Base ICMS
                                lPrtTexto = Format(gFunMostra(oDynPag1, "vlrBase", 0), "#,##0.00")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniIcm - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor do Icms
                                If gFunMostra(oDynPag1, "PerIcms", 0) = 0 And gFunMostra(oDynPag1, "VlrIcms", 0) <> 0 Then
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "vlrIcms", 0), "#,##0.00")
                                Else
                                    ' The printed ICMS is the stored VlrIcms when PerIcms is 0 but
                                    ' an amount exists. Otherwise it is vlrBase × PerIcms / 100
                                    ' rounded to cents, so a base of 200.00 at 18 gives 36.00.
                                    lPrtTexto = Format(Math.Round(gFunMostra(oDynPag1, "vlrBase", 0) * gFunMostra(oDynPag1, "PerIcms", 0) / 100, 2), "#,##0.00")
                                End If
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniVIP - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor do IPI
                                If gFunMostra(oDynPag1, "PerIPI", 0) <> 0 Then
                                    ' The IPI amount is the computed VlrTotalIPI when the row has
                                    ' a rate. Without a rate, a stored VlrIPI is printed if
                                    ' nonzero; otherwise the cell is left blank.
                                    lPrtTexto = Format(Math.Round(gFunMostra(oDynPag1, "VlrTotalIPI", 0), 2), "#,##0.00")
                                    oPonto.Y = lPrtVerSUB
                                    oPonto.X = cPrtHorLin + mnPrtIniAIc - (0.1 * gCen2Pix())
                                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                ElseIf gFunMostra(oDynPag1, "VlrIPI", 0) <> 0 Then
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "VlrIPI", 0), "#,##0.00")
                                    oPonto.Y = lPrtVerSUB
                                    oPonto.X = cPrtHorLin + mnPrtIniAIc - (0.1 * gCen2Pix())
                                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                End If
                                '
                                'Avalia a Flag de Decimalidade do ICMs
                                oPonto.Y = lPrtVerSUB
                                If gParNfeDecICMS = 0 Then
                                    ' ICMS rate: with gParNfeDecICMS 0 it prints as a whole
                                    ' number, right-aligned 0.1 units inside its column. With
                                    ' decimals, for example 2 giving 12.00, it is aligned on the
                                    ' column start itself.
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "PerIcms", 0), "0")
                                    oPonto.X = cPrtHorLin + mnPrtIniAIp - (0.1 * gCen2Pix())
                                Else
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "PerIcms", 0), "0." & gFunString("0", gParNfeDecICMS))
                                    oPonto.X = cPrtHorLin + mnPrtIniAIp
                                End If
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)

                                '
                                'Imprime o Percentual do IPI
                                If gFunMostra(oDynPag1, "PerIPI", 0) <> 0 Then
                                    ' The IPI rate prints with two decimals, only when nonzero,
                                    ' ending 0.1 units inside the table's right edge at 20.1.
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "PerIPI", 0), "0.00")
                                    oPonto.Y = lPrtVerSUB
                                    oPonto.X = cPrtHorLin + ((20.1) * gCen2Pix()) - (0.1 * gCen2Pix())
                                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                End If
                            End If
                            '
                            'Linhas verticais separando as colunas do item
                            lVlrCod = New System.Drawing.Pen(System.Drawing.Color.FromArgb(96, 0, 0, 0), 1)
                            ' Column separators are drawn for each row, from 0.1 units above its
                            ' top to 0.3 units below its lowest text, at every column start. The
                            ' pen is black at alpha 96.
                            lVlrVer = lPrtVerSUB - (0.1 * gCen2Pix())
                            lVlrHor = lPrtVerAtu + (0.3 * gCen2Pix())
                            cPrtIniPro = cPrtHorLin + mnPrtIniVDe
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniCFi
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniCst
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniCfo
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniUND
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniQtd
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniVUn
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniVTo
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniBIc
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniIcm
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniVIP
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniAIc
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            cPrtIniPro = cPrtHorLin + mnPrtIniAIp
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lVlrVer, cPrtIniPro, lVlrHor)
                            '
                            'inclusão de Dados adicionais da nota sobre o item.
                            If mnFlaPrtDadAdic <> 0 And gFunMostra(oDynPag1, "VlrIcmsSub", 0) <> 0 Or (gFunMostra(oDynPag1, "pFCP", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPUFDest", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPUFDest", 0) <> 0) Then
                                ' The extra line under the item is printed in 6-point text. It
                                ' holds the ST data (MVA, ST base, lAliICM as the rate, ST amount)
                                ' when mnFlaPrtDadAdic is on and VlrIcmsSub is nonzero. That is
                                ' followed either by FCP-UF Dest when present, or else by FCP and
                                ' FCP-ST.
                                oFonte = New System.Drawing.Font(cFonteGrd, 6, System.Drawing.FontStyle.Regular)
                                lPrtTexto = ""
                                If mnFlaPrtDadAdic <> 0 And gFunMostra(oDynPag1, "VlrIcmsSub", 0) <> 0 Then
                                    lPrtTexto = lPrtTexto & "Dados Adicionais: MVA: " & Format(gFunMostra(oDynPag1, "VlrMVA", 0), "0.00") & "% Valor Base ST: R$" & Format(gFunMostra(oDynPag1, "VlrBaseSub", 0), "#,##0.00") & " ICMS-ST(%) " & Format(lAliICM, "0.00") & "% Valor ICMS ST: R$" & Format(gFunMostra(oDynPag1, "VlrIcmsSub", 0), "#,##0.00")
                                End If
                                If gFunMostra(oDynPag1, "pFCP", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "pFCPUFDest", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPUFDest", 0) <> 0 Then
                                    If gFunMostra(oDynPag1, "pFCPUFDest", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPUFDest", 0) <> 0 Then
                                        lPrtTexto = lPrtTexto & "FCP-UF Dest: " & Format(gFunMostra(oDynPag1, "pFCPUFDest", 0), "0.00") & "% R$" & Format(gFunMostra(oDynPag1, "vFCPUFDest", 0), "0.00")
                                    Else
                                        If gFunMostra(oDynPag1, "pFCP", 0) <> 0 Or gFunMostra(oDynPag1, "vFCP", 0) <> 0 Then
                                            lPrtTexto = lPrtTexto & "FCP: " & Format(gFunMostra(oDynPag1, "pFCP", 0), "0.00") & "% R$" & Format(gFunMostra(oDynPag1, "vFCP", 0), "0.00")
                                        End If
                                        If gFunMostra(oDynPag1, "pFCPST", 0) <> 0 Or gFunMostra(oDynPag1, "vFCPST", 0) <> 0 Then
                                            lPrtTexto = lPrtTexto & "FCP-ST: " & Format(gFunMostra(oDynPag1, "pFCPST", 0), "0.00") & "% R$" & Format(gFunMostra(oDynPag1, "vFCPST", 0), "0.00")
                                        End If
                                    End If
                                End If
                                ' The extra line sits 0.37 units below the row and spans the first
                                ' 12.73 units. A rule is drawn 0.3 below the row, and lPrtVerAtu
                                ' moves 0.4 down so that the item's closing rule falls below the
                                ' extra line.
                                oPonto.Y = lPrtVerAtu + (0.37 * gCen2Pix())
                                oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (12.73 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                lPrtVerSUB = lPrtVerAtu + (0.3 * gCen2Pix())
                                cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                                lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())
                                e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lPrtVerSUB, lPrtVerLin, lPrtVerSUB)
                                lPrtVerAtu = lPrtVerAtu + (0.4 * gCen2Pix())
                            End If
                            '
                            'Linha simples separando os itens, antes do próximo item
                            lPrtVerSUB = lPrtVerAtu + (0.3 * gCen2Pix())
                            ' Each item ends with a rule 0.3 units below its lowest point, running
                            ' across the table from 0.25 to 20.1 units, and the next item starts
                            ' 0.4 units below that point.
                            cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                            lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())
                            e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lPrtVerSUB, lPrtVerLin, lPrtVerSUB)
                            '
                            'Não permite o próximo item antes da linha simples
                            lPrtVerSUB = lPrtVerAtu + (0.4 * gCen2Pix())
                        Loop
                    End If

                    '------------------------------------------------------------------------------
                    ' agora vamos imprimir os itens agrupados
                    '------------------------------------------------------------------------------
                    mnSeqOrdImp = "10000"
                    ' Once the listed-item loop has run to the end, mnSeqOrdImp has just been set
                    ' to 10000. Later pages of the same note then re-read only item rows with
                    ' SeqOrdDoc of 10000 or more, and they go straight to grouped items and
                    ' observations.
                    If lFlaImpCon = 1 Or lFlaImpCon = 2 Then
                        ' monta a consulta que irá trazer os itens agrupados
                        ' da nota fiscal de venda
                        '--------------------------------------------------------------
                        lSQL = ""
                        ' This print query returns one row per product for the grouped items, with
                        ' the same sums as the counting pass. Rows are ordered by description and
                        ' then product code, starting from msDescComp so that a continued page
                        ' resumes at the first product not yet printed.
                        lSQL = lSQL & "SELECT  "
                        lSQL = lSQL & "    StCadPro.CodPrd AS CodMat, "
                        lSQL = lSQL & "    StCadPro.CodInt , "
                        lSQL = lSQL & "    StCadPro.Descricao  AS Descricao, "
                        lSQL = lSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                        lSQL = lSQL & "    StCadPro.SitTrib AS SitTrib, "
                        lSQL = lSQL & "    StCadPro.UN,  "
                        lSQL = lSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) AS Qtde,  "
                        lSQL = lSQL & "    ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrUnit, "
                        lSQL = lSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) * ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrTotal, "
                        lSQL = lSQL & "    0        AS PerIcms, "
                        lSQL = lSQL & "    0        AS PerIPI, "
                        lSQL = lSQL & "    0        AS vlrMVA, "
                        lSQL = lSQL & "    0        AS vlrBase, "
                        lSQL = lSQL & "    0        AS vlrICMS, "

                        lSQL = lSQL & "    0        AS vlrBaseSub, "
                        lSQL = lSQL & "    0        AS vlrICMSSub, "
                        lSQL = lSQL & "    0        AS vlrBaseSubCpa, "
                        lSQL = lSQL & "    0        AS vlrICMSSubCpa, "
                        lSQL = lSQL & "    0        AS vlrDesconto, "
                        lSQL = lSQL & "    0        AS vlrFrete, "
                        lSQL = lSQL & "    0        AS vlrSeguro, "
                        lSQL = lSQL & "    0        AS vlrOutro, "
                        lSQL = lSQL & "    0        AS FlaNaoTot, "
                        If lFlaImpCon = 2 Then
                            lSQL = lSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOprNot,"
                            lSQL = lSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOpr, "
                        Else
                            lSQL = lSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOprNot,"
                            lSQL = lSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOpr, "
                        End If
                        lSQL = lSQL & "    0         AS VlrTotalIPI "
                        lSQL = lSQL & " FROM  "
                        lSQL = lSQL & "    stMovNotaVda  "
                        lSQL = lSQL & "    LEFT JOIN StMovItemVda "
                        lSQL = lSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                        lSQL = lSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                        lSQL = lSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                        lSQL = lSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                        lSQL = lSQL & "    LEFT JOIN StCadPro "
                        lSQL = lSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                        lSQL = lSQL & "    LEFT JOIN SysClasFiscal "
                        lSQL = lSQL & "      ON SysClasFiscal.CodClas = StCadPro.ClasFis "
                        lSQL = lSQL & " WHERE  "
                        lSQL = lSQL & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqRegImp) & " AND "
                        ' The resume key is the trimmed description followed by the trimmed code,
                        ' compared as text with >=, so the product that failed to fit is printed
                        ' first on the next page.
                        lSQL = lSQL & "     RTRIM(StCadPro.Descricao) + RTRIM(StCadPro.CodPrd) >= '" & Replace(Trim(msDescComp), "'", "''") & "' AND "
                        lSQL = lSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                        lSQL = lSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) <> 0 AND  "
                        lSQL = lSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                        lSQL = lSQL & "GROUP BY "
                        lSQL = lSQL & "     StCadPro.CodPrd, "
                        lSQL = lSQL & "     StCadPro.CodInt, "
                        lSQL = lSQL & "     StCadPro.Descricao, "
                        lSQL = lSQL & "     SysClasFiscal.CodClasExt, "
                        lSQL = lSQL & "     StCadPro.SitTrib, "
                        lSQL = lSQL & "     StCadPro.UN "
                        lSQL = lSQL & "ORDER BY "
                        lSQL = lSQL & "     StCadPro.Descricao, "
                        lSQL = lSQL & "     StCadPro.CodPrd "
                        '
                        If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                            If mnIndPag = 1 Then
                                ' On page 1 the grouped section follows the listed items,
                                ' separated by an extra rule 0.3 units further down. On later
                                ' pages it starts at the top of the product box.
                                lPrtVerSUB = lPrtVerSUB + (0.3 * gCen2Pix())
                                cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                                lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())
                                Dim lVlrCod As New System.Drawing.Pen(System.Drawing.Color.FromArgb(96, 0, 0, 0), 1)
                                e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lPrtVerSUB, lPrtVerLin, lPrtVerSUB)
                                'Inclusão da linha de separação do item, antes do próximo item
                                lPrtVerSUB = lPrtVerSUB + (0.1 * gCen2Pix())
                            Else
                                lPrtVerSUB = cPrtVerLin + (mnTopQuadProd2 * gCen2Pix())
                            End If
                            '
                            oFonte = New System.Drawing.Font(cFonteGrd, 7, System.Drawing.FontStyle.Regular)
                            ' msDescComp is set from each row before the fit test, serving the
                            ' same resume purpose for grouped items that mnSeqOrdImp serves for
                            ' listed ones.
                            Do While oDynPag1.Read
                                '-----------------------------------------------------------
                                'Inicializa o Conteudo da Variavel de Ordenação de Descrição
                                msDescComp = Trim(gFunMostra(oDynPag1, "Descricao", "")) & Trim(gFunMostra(oDynPag1, "CodMat", ""))

                                'Verifica se precisa de uma nova página
                                '-----------------------------------------------------------
                                'Testa se deve usar o codigo interno
                                If lRepInd = 0 Then
                                    lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                                Else
                                    lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                                End If
                                '
                                cPrtVerAux = lPrtVerSUB
                                If gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) > _
                                   gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False) Then
                                    cPrtVerAux = cPrtVerAux + gfunGetHeight(gFunMostra(oDynPag1, "Descricao", ""), mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                                Else
                                    cPrtVerAux = cPrtVerAux + gfunGetHeight(lPrtCodMat, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                                End If
                                '
                                If cPrtVerAux > cPrtVerLin + (mnBotQuadProd * gCen2Pix()) Then
                                    ' An overflowing grouped row ends the page the same way a
                                    ' listed row does.
                                    e.HasMorePages = True
                                    oDynPag1.Close()
                                    Exit Sub
                                End If

                                '-----------------------------------------------------------
                                'Testa se deve usar o codigo interno
                                If lRepInd = 0 Then
                                    lPrtCodMat = gFunMostra(oDynPag1, "CodMat", "")
                                Else
                                    lPrtCodMat = gFunMostra(oDynPag1, "CodInt", "")
                                End If
                                '
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                                'CodMat
                                gfunPrintTexto(lPrtCodMat, oPonto, mnPrtLarCod, oFonte, Brushes.Black, "L", e, False)
                                lPrtVerAtu = oPonto.Y
                                Debug.Print("<IMPRIME>vY:" & Trim(lPrtVerSUB) & " vHeight:" & Trim(lPrtVerAtu) & " Codigo:" & lPrtCodMat)
                                '
                                'Imprime a Descrição do Produto ou Serviço
                                '
                                lPrtTexto = gFunMostra(oDynPag1, "Descricao", "")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniVDe + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                                If lPrtVerAtu < oPonto.Y Then lPrtVerAtu = oPonto.Y
                                '
                                'Imprime a Classificação Fiscal
                                '
                                lPrtTexto = gFunMostra(oDynPag1, "CodClasExt", "")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniCFi + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime a Situação Tributária
                                '
                                If gFunMostra(oDynPag1, "SitTrib", "") = "" Then
                                    ' A blank product SitTrib prints as 0400 here, unlike the 000
                                    ' used for listed items.
                                    lPrtTexto = "0400"
                                Else
                                    lPrtTexto = gFunMostra(oDynPag1, "SitTrib", "")
                                End If
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniCst + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime o CFOP
                                '
                                lPrtTexto = Mid(gFunMostra(oDynPag1, "CfoOpr", ""), 1, 4)
                                ' The CFOP comes from the query's CfoOpr, which is either the
                                ' note's own code or its first character followed by 902.
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniCfo + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime a Unidade
                                lPrtTexto = gFunMostra(oDynPag1, "UN", "")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniUND + (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, (15.2 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                                '
                                'Imprime a Quantidade
                                Dim vFlaDec As Integer
                                vFlaDec = gFunCheckDec(gFunMostra(oDynPag1, "Qtde", 0), 4, gParCodQtdDecItens)
                                If vFlaDec <> 0 Then
                                    lPrtTexto = Trim(Format(gFunMostra(oDynPag1, "Qtde", 0), "0." & gFunString("0", vFlaDec)))
                                Else
                                    lPrtTexto = Trim(Format(gFunMostra(oDynPag1, "Qtde", 0), "0"))
                                End If
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniVUn - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)

                                '
                                'Imprime o Valor Unitário
                                Dim vFlaVUn As Integer = gFunCheckDec(gFunMostra(oDynPag1, "VlrUnit", 0), 10, gParNfeDecVlrUnit)
                                lPrtTexto = Trim(Format(gFunMostra(oDynPag1, "VlrUnit", 0), "#,##0." & gFunString("0", vFlaVUn)))
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniVTo - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor Total
                                lPrtTexto = Format(gFunMostra(oDynPag1, "VlrTotal", 0), "#,##0.00")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniBIc - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor da Base ICMS
                                lPrtTexto = Format(gFunMostra(oDynPag1, "vlrBase", 0), "#,##0.00")
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniIcm - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor do Icms
                                lPrtTexto = Format(Math.Round(gFunMostra(oDynPag1, "vlrBase", 0) * gFunMostra(oDynPag1, "PerIcms", 0) / 100, 2), "#,##0.00")
                                ' Grouped rows have a vlrBase and PerIcms of 0, so this prints
                                ' 0.00, and a PerIPI of 0 leaves both IPI cells blank.
                                oPonto.Y = lPrtVerSUB
                                oPonto.X = cPrtHorLin + mnPrtIniVIP - (0.1 * gCen2Pix())
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Valor do IPI
                                If gFunMostra(oDynPag1, "PerIPI", 0) <> 0 Then
                                    lPrtTexto = Format(Math.Round(gFunMostra(oDynPag1, "VlrTotalIPI", 0), 2), "#,##0.00")
                                    oPonto.Y = lPrtVerSUB
                                    oPonto.X = cPrtHorLin + mnPrtIniAIc - (0.1 * gCen2Pix())
                                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                End If
                                '
                                'Avalia a Flag de Decimalidade do ICMs
                                oPonto.Y = lPrtVerSUB
                                If gParNfeDecICMS = 0 Then
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "PerIcms", 0), "0")
                                    oPonto.X = cPrtHorLin + mnPrtIniAIp - (0.1 * gCen2Pix())
                                Else
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "PerIcms", 0), "0." & gFunString("0", gParNfeDecICMS))
                                    oPonto.X = cPrtHorLin + mnPrtIniAIp
                                End If
                                gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                '
                                'Imprime o Percentual do IPI
                                If gFunMostra(oDynPag1, "PerIPI", 0) <> 0 Then
                                    lPrtTexto = Format(gFunMostra(oDynPag1, "PerIPI", 0), "0.00")
                                    oPonto.Y = lPrtVerSUB
                                    oPonto.X = cPrtHorLin + ((20.1) * gCen2Pix()) - (0.1 * gCen2Pix())
                                    gfunPrintTexto(lPrtTexto, oPonto, 0, oFonte, Brushes.Black, "R", e, False)
                                End If
                                '
                                Dim lVlrCod As New System.Drawing.Pen(System.Drawing.Color.FromArgb(96, 0, 0, 0), 1)
                                'Inclusão da linha simples separando os itens, antes do próximo item
                                '
                                lPrtVerSUB = lPrtVerAtu + (0.3 * gCen2Pix())
                                'Linha que antecede os itens
                                cPrtIniPro = cPrtHorLin + (0.25 * gCen2Pix())
                                lPrtVerLin = cPrtHorLin + (20.1 * gCen2Pix())
                                e.Graphics.DrawLine(lVlrCod, cPrtIniPro, lPrtVerSUB, lPrtVerLin, lPrtVerSUB)
                                '
                                'Não permite o próximo item antes da linha simples
                                lPrtVerSUB = lPrtVerAtu + (0.4 * gCen2Pix())
                            Loop
                            ' Every grouped row is printed: the key moves past the last one, so notes that
                            ' go to the next page do not bring that row back.
                            msDescComp = msDescComp & ChrW(255)
                            oDynPag1.Close()
                        End If
                    End If
                    'fim da impressão dos itens
                    '------------------------------------------------------------------------------
                    'Mostra as Observações da Nota
                    If lObsCorpNota <> "" Then
                        ' Observations are printed under the last item inside the description
                        ' column, but only if they fit above mnBotQuadProd - 0.3. Otherwise the
                        ' page ends, and the next call finds no items left and prints them at the
                        ' top of the product box.
                        cPrtVerAux = lPrtVerSUB
                        cPrtVerAux = cPrtVerAux + gfunGetHeight(lObsCorpNota, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                        If cPrtVerAux > cPrtVerLin + ((mnBotQuadProd - 0.3) * gCen2Pix()) Then
                            e.HasMorePages = True
                            oDynPag1.Close()
                            Exit Sub
                        End If
                        ' The text is wrapped at the description width, the same width used to
                        ' measure its height above.
                        lPrtTexto = lObsCorpNota
                        oPonto.Y = lPrtVerSUB
                        oPonto.X = cPrtHorLin + mnPrtIniVDe + (0.1 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, mnPrtLarVDe, oFonte, Brushes.Black, "L", e, False)
                    End If
                    oDynPag1.Close()
                End If

                'Salvo para validar quando imprimir cartas de correção.
                If mnTemCCe Then
                    ' After the last item page, a note with correction letters asks for another
                    ' page and sets mnFlaImpCCe; from then on every call takes the
                    ' correction-letter branch.
                    mnFlaImpCCe = True
                    e.HasMorePages = True
                    Exit Sub
                End If

            Else
                'Imprimir CCe
                lSQL = ""
                ' ProxEvento is 1 when another accepted letter with a higher nSeqEvento exists,
                ' and that decides whether another page follows this one.
                lSQL = lSQL & "SELECT "
                lSQL = lSQL & "   A.*, "
                lSQL = lSQL & "   CASE "
                lSQL = lSQL & "      WHEN EXISTS (SELECT * FROM StMovNotaVdaEvento Y  "
                lSQL = lSQL & "                   WHERE "
                lSQL = lSQL & "                       Y.SeqRegNFe = " & Trim(mnSeqRegImp) & " AND "
                lSQL = lSQL & "                       Y.nSeqEvento > A.nSeqEvento AND "
                lSQL = lSQL & "                       Y.tpEvento = '110110' AND "
                lSQL = lSQL & "                       Y.FlaOK = 1) THEN 1 "
                lSQL = lSQL & "     ELSE 0 "
                lSQL = lSQL & "  END as ProxEvento "
                lSQL = lSQL & "FROM "
                lSQL = lSQL & "   StMovNotaVdaEvento A "
                lSQL = lSQL & "WHERE "
                lSQL = lSQL & "   A.SeqRegNFe = " & Trim(mnSeqRegImp) & " AND "
                ' Correction letters print one per page. Each page reads the lowest-numbered
                ' accepted letter whose nSeqEvento is above mnSeqEvento, the number of the last
                ' one printed. mnSeqEvento must start below the first letter's number.
                lSQL = lSQL & "   A.nSeqEvento > " & Trim(mnSeqEvento) & " AND "
                lSQL = lSQL & "   A.tpEvento = '110110' AND "
                lSQL = lSQL & "   A.FlaOK = 1 "
                lSQL = lSQL & "ORDER BY A.nSeqEvento "
                '
                If gSubOpenDynaset(gDbSys, lSQL, oDynPag1) Then
                    ' The letter printed is recorded in mnSeqEvento, with 99999 passed as the
                    ' third argument to gFunMostra, so the next call's > filter moves on to the
                    ' following letter.
                    If oDynPag1.Read Then
                        'Guarda o evento impresso
                        mnSeqEvento = gFunMostra(oDynPag1, "nSeqEvento", 99999)

                        oFonte = New System.Drawing.Font(cFonteGrd, 8, System.Drawing.FontStyle.Bold)
                        ' The heading shows the event code, sequence number and event date, with
                        ' Now passed as the date's fallback argument. The protocol, registration
                        ' time and xMotivo are centred beside it.
                        lPrtTexto = "110110" & "-" & Trim(gFunMostra(oDynPag1, "nSeqEvento", 0)) & " - " & "Carta de Correção - " & Format(gFunMostra(oDynPag1, "dhEvento", Now), "dd/MM/yyyy HH:mm.ss")
                        oPonto.Y = cPrtVerLin + (9.78 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (8 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                        '
                        lPrtTexto = (Trim(gFunMostra(oDynPag1, "nProt", "")) & " - " & Format(gFunMostra(oDynPag1, "dhRegEvento", ""), "dd/MM/yyyy HH:mm.ss") & " - ") + gFunMostra(oDynPag1, "xMotivo", "")
                        ' Only X changes here, so the protocol text shares the heading's height of
                        ' 9.78 units.
                        oPonto.X = cPrtHorLin + (7.78 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (12 * gCen2Pix()), oFonte, Brushes.Black, "C", e, False)
                        '
                        lPrtTexto = "A Carta de Correcao e disciplinada pelo paragrafo 1o-A do art. 7o do Convenio S/N, de 15 de dezembro de 1970 e pode ser utilizada para regularizacao de erro ocorrido na emissao de documento fiscal, desde que o erro nao esteja relacionado com: "
                        ' Fixed legal text on the scope of correction letters is printed in three
                        ' further items at set heights; only xCorrecao below changes from letter
                        ' to letter.
                        oPonto.Y = cPrtVerLin + (10.75 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (19.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)

                        lPrtTexto = "I - as variaveis que determinam o valor do imposto tais como: base de calculo, aliquota, diferenca de preco, quantidade, valor da operacao ou da prestacao; "
                        oPonto.Y = cPrtVerLin + (11.55 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (19.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                        '
                        lPrtTexto = "II - a correcao de dados cadastrais que implique mudanca do remetente ou do destinatario; "
                        oPonto.Y = cPrtVerLin + (12.35 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (19.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                        '
                        lPrtTexto = "III - a data de emissao ou de saida."
                        oPonto.Y = cPrtVerLin + (12.95 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (19.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)
                        '
                        'Texto da Correção
                        lPrtTexto = gFunMostra(oDynPag1, "xCorrecao", "")
                        ' The correction text starts at 14.07 units and wraps within 19.5 units,
                        ' the full printable width.
                        oPonto.Y = cPrtVerLin + (14.07 * gCen2Pix())
                        oPonto.X = cPrtHorLin + (0.28 * gCen2Pix())
                        gfunPrintTexto(lPrtTexto, oPonto, (19.5 * gCen2Pix()), oFonte, Brushes.Black, "L", e, False)

                        'Caso exista um próximo evento, ele é impresso na próxima página.
                        If gFunMostra(oDynPag1, "ProxEvento", 0) = 1 Then
                            ' If more letters remain, the reader is closed, another page is
                            ' requested and the method stops; otherwise control falls through to
                            ' the final HasMorePages = False.
                            oDynPag1.Close()
                            e.HasMorePages = True
                            Exit Sub
                        End If
                    End If
                    oDynPag1.Close()
                End If
            End If
        End If
        ' Reached when items, observations and letters are all done, or when a query returned no
        ' row; this ends the print job.
        e.HasMorePages = False
    End Sub
End Class
