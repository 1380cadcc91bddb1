Option Compare Text


Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Imports System.Security.Cryptography

Imports Gma.QrCodeNet.Encoding
Imports Ionic.Zip

Imports BarcodeLib.Barcode

Partial Public Class modEnvia

#Const HabDtaEntr02 = True

    ''' <summary>
    ''' Draws one page of the printable invoice for the note in mnSeqRegImp on a new A4 page added
    ''' to vDocumento. Returns True when the caller must call again for another page, and False when
    ''' the note is finished. State between calls lives in module fields. mnIndPag counts the pages
    ''' drawn. mnQtdPag is 0 until the first call measures the layout. mnSeqOrdImp and msDescComp
    ''' mark where item rows resume. mnFlaImpCCe, mnTemCCe and mnSeqEvento drive the
    ''' correction-letter pages. Before the first page of a note, mnIndPag and mnQtdPag must both be
    ''' 0.
    ''' </summary>
    Public Function mSubPrintDanfe_PDF(ByVal vDocumento As PdfDocument) As Boolean

        Dim vRect As XRect

        FontesPDF.gSubIniciaFontesPDF()
        ' The title is set again on every call with the same text. The document title therefore
        ' does not depend on which page is drawn last.
        vDocumento.Info.Title = "Created with PDFsharp"

        ' Every call adds exactly one page before it decides anything else. This includes the last
        ' call, which returns False. A note that needs n pages therefore takes n calls, and the
        ' caller never gets an empty trailing page from this method.
        Dim vPage As PdfPage = vDocumento.AddPage()
        vPage.Size = PdfSharp.PageSize.A4
        vPage.Orientation = PdfSharp.PageOrientation.Portrait

        ' Each call creates one XGraphics for its page. It draws that page, and on the first call
        ' it is also the surface the layout pass measures text on. The widths fixed there
        ' therefore come from the same graphics settings as page 1's drawing.
        Dim vGraph As XGraphics = XGraphics.FromPdfPage(vPage)

        ' Points per centimetre, used to turn every centimetre position below into XGraphics
        ' units. PDFsharp gives page width in points, so this is 72 / 2.54 ≈ 28.35 whatever the
        ' page size.
        gCen2Pix_PDF = vPage.Width.Value / vPage.Width.Centimeter

        ' A scale of 1 keeps one drawing unit equal to one point. The centimetre conversion above
        ' assumes exactly that.
        vGraph.ScaleTransform(1)

        ' One reader variable serves every query in turn. Each block closes it before the next
        ' gSubOpenDynaset call puts a new reader into the same variable.
        Dim rsTmp As System.Data.SqlClient.SqlDataReader = Nothing
        Dim msSQL As String = ""
        Dim msModelo As String = "55"
        ' This is the emission-type digit. It is written into the contingency data string right
        ' after the IBGE state code.
        Dim msTipEmis As String = "1"
        ' This font family is used for most text. A few stub labels name Arial directly instead.
        Dim msFonte As String = "Arial"
        Dim meVlrTotal As Single = 0
        Dim meVlrFatura As Single = 0
        Dim mnQtdFat As Integer = 0
        Dim msCgcEmp As String = ""
        Dim msUFEmp As String = ""
        Dim msCidEmp As String = ""
        Dim msRazSocEmp As String = ""
        Dim msNomEmp As String = ""
        Dim msEndNomEmp As String = ""
        Dim msEndNumEmp As String = ""
        Dim msEndCplEmp As String = ""
        Dim msBairroEmp As String = ""
        Dim msCepEmp As String = ""
        Dim msTelEmp As String = ""
        Dim msFaxEmp As String = ""
        Dim msEmailEmp As String = ""
        Dim msSiteEmp As String = ""
        Dim msInsEstEmp As String = ""
        Dim msCodIBGE As String = ""
        Dim msCfoNot As String = ""
        Dim meVlrDesc As Single = 0
        Dim meVlrTotalComp As Single = 0
        Dim msUFCli As String = ""
        Dim meAliIcmsNF As Single = 0
        Dim msNumNot As String
        Dim msCodNF As String = ""
        Dim mdDtaEnt As Date
        Dim msSerie As String = ""
        Dim msEndNomEnt As String = ""
        Dim meTotTrib As Single = 0
        Dim meTotTribEst As Single = 0
        Dim meVlrAux As Single = 0
        Dim meVlrIcmsUFDest As Single = 0
        Dim meVlrIcmsUFRemet As Single = 0
        Dim meVlrBaseTrib As Single = 0
        Dim msObsCorpo As String = ""
        Dim msInfFisco As String = ""
        Dim mnFlaImpFam As Integer = 0
        Dim mlPendente As Boolean = False
        Dim mnFlaComp As Integer = 0
        Dim mnFlaImp As Integer = 0
        Dim mlNFComp4 As Boolean = False
        Dim msChaveAcesso As String
        Dim msDadosContig As String = ""
        Dim msDigVer As String
        Dim meAltura As Single = 0
        ' Top origin in points: 0.25 cm above the gMargTop margin, rounded by CInt to a whole
        ' point. Example: gMargTop 1 cm gives 0.75 × 28.35 ≈ 21.26, stored as 21. Every vertical
        ' position below is this value plus a centimetre offset times gCen2Pix_PDF.
        Dim mnPrtTopo As Integer = CInt(-0.25 * gCen2Pix_PDF + gMargTop * gCen2Pix_PDF)
        ' Left origin in points: 0.25 cm left of the gMargEsq margin, kept as a Single without
        ' rounding. Example: gMargEsq 0.5 cm gives 0.25 × 28.35 ≈ 7.09. Every x position below is
        ' this origin plus a centimetre offset converted with gCen2Pix_PDF.
        Dim mePrtEsq As Single = -0.25 * gCen2Pix_PDF + gMargEsq * gCen2Pix_PDF
        ' mePrtX1 and mePrtX2 hold the left and right x of the horizontal separators. mePrtX1
        ' alone also carries the x of each vertical grid line in the item rows.
        Dim mePrtX1 As Single = 0
        Dim mePrtX2 As Single = 0
        Dim vFonte As XFont
        Dim msTexto As String
        Dim mnCodMatInt, mnQtdDecQtde As Integer
        Dim mnCasDecQtde As Integer = 4
        Dim mnCasDecVUn As Integer = 4
        Dim mnCalcImposto As Integer = 0
        ' It is fixed at 1, so the layout pass always counts authorised correction letters into
        ' mnQtdPag.
        Dim mnImpCCe As Integer = 1
        ' It is read from gParNFeMult below. Together with mlTemPed it decides which receivable
        ' codes count as this note's instalments, both in QtdFat and in the instalment list.
        Dim mnNFeMult As Integer
        Dim msChaveIBPT As String
        ' It becomes True only when the first query finds at least one order linked to the note.
        ' Nothing below resets it within the call.
        Dim mlTemPed As Boolean = False

        ' Read on every call. mnCodMatInt = 0 prints the product code and any other value prints
        ' CodInt, in both passes.
        mnCodMatInt = CInt(gFunPegaParametro("gParCodMatInt", "1"))
        ' This is the upper bound for quantity decimals, passed to gFunCheckDec in both the layout
        ' and the print pass. Val turns a missing or non-numeric setting into 0 before CInt, so
        ' the conversion never fails.
        mnQtdDecQtde = CInt(Val(gFunPegaRegistro("DecQtde", "2", 1)))
        ' Val before CInt means a parameter that does not start with a number becomes 0 instead of
        ' raising a conversion error. The same holds for the next three settings.
        mnCasDecQtde = CInt(Val(gFunPegaParametro("gParQtdCasaDec", "2")))
        mnCasDecVUn = CInt(Val(gFunPegaParametro("gParMatCasaDecVend", "2")))
        mnCalcImposto = CInt(Val(gFunPegaParametro("gParCalcImposto", "0")))
        ' Only zero versus non-zero matters for mnNFeMult. It is tested once in the QtdFat count
        ' and once in the instalment query.
        mnNFeMult = CInt(Val(gFunPegaParametro("gParNFeMult", "0")))

        ' Cleared before the lookup, so values from a previous note never remain if the row is not
        ' found.
        msContdhCont = ""
        msContxJust = ""
        mnContig2 = False

        ' The first query returns one row for the note. It carries two flags from the note's
        ' operation, matched in SysNatOperacao by CFOP, and a count of linked orders. The LEFT
        ' JOIN keeps the note even when its CFOP has no operation row; FlaComp and FlaImp then
        ' come back NULL.
        msSQL = ""
        msSQL = msSQL & "SELECT "
        msSQL = msSQL & "   A.StatusNFE,  "
        msSQL = msSQL & "   A.FlaImpFam,  "
        msSQL = msSQL & "   A.ContxJust,  "
        msSQL = msSQL & "   A.ContdhCont,  "
        msSQL = msSQL & "   A.FlaNFComp, "
        msSQL = msSQL & "   B.FlaComp, "
        msSQL = msSQL & "   B.FlaImp, "
        ' Number of orders linked to the note. A non-zero count together with gParNFeMult changes
        ' how instalments are matched to receivables.
        msSQL = msSQL & "   (SELECT COUNT(*) FROM StMovNotaVdaPed Y WHERE Y.SeqNotVda = A.SeqReg) AS QtdPed "
        msSQL = msSQL & "FROM "
        msSQL = msSQL & "   StMovNotaVda A "
        msSQL = msSQL & "   LEFT JOIN SysNatOperacao B "
        msSQL = msSQL & "      ON B.CodCFO = A.CfoOpr  "
        msSQL = msSQL & "WHERE "
        ' mnSeqRegImp is written straight into the SQL text, as in every query of this method. It
        ' is converted with CStr and trimmed.
        msSQL = msSQL & "   A.SeqReg = " & Trim(CStr(mnSeqRegImp)) & " "

        ' Reads the note's status, complement and contingency flags first. The layout and print
        ' queries depend on mnFlaImpFam and mnFlaComp, which are set here.
        If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
            If rsTmp.Read() Then
                ' A StatusNFE below 5 sets mlPendente. A value of 5 or more clears it.
                If gFunMostra(rsTmp, "StatusNFE", 0) < 5 Then
                    mlPendente = True
                Else
                    mlPendente = False
                End If
                If gFunMostra(rsTmp, "QtdPed", 0) > 0 Then
                    mlTemPed = True
                End If
                ' A non-zero FlaImpFam switches every item query to 'VDAF' items read without the
                ' product catalogue. Otherwise the queries use 'VEND' items joined to StCadPro and
                ' split by the '9999', CodMovSeq and FlaServ filters.
                mnFlaImpFam = CInt(gFunMostra(rsTmp, "FlaImpFam", 0))
                ' FlaNFComp 1 and 4 override the operation's FlaComp and turn the complement rows
                ' off. Value 4 also makes the main query return QtdFat as 0, so no instalments
                ' print.
                If gFunMostra(rsTmp, "FlaNFComp", 0) = 1 Then
                    mnFlaComp = 0
                ElseIf gFunMostra(rsTmp, "FlaNFComp", 0) = 4 Then
                    mnFlaComp = 0
                    mlNFComp4 = True
                Else
                    mnFlaComp = CInt(gFunMostra(rsTmp, "FlaComp", 0))
                End If
                ' FlaImp chooses between the two totals layouts further down. It is also passed to
                ' the page mask routine on every page.
                mnFlaImp = CInt(gFunMostra(rsTmp, "FlaImp", 0))
                msContdhCont = CStr(gFunMostra(rsTmp, "ContdhCont", ""))
                msContxJust = CStr(gFunMostra(rsTmp, "ContxJust", ""))
                ' mnContig2 follows only ContdhCont. The contingency data string and its barcode
                ' further down test mnContig instead.
                If gFunMostra(rsTmp, "ContdhCont", "") <> "" Then
                    mnContig2 = True
                End If
            End If
            ' The reader is closed only when the open succeeded. If the row is missing, the flags
            ' keep the defaults declared above: mnFlaComp 0, mnFlaImp 0 and mnFlaImpFam 0.
            rsTmp.Close()
        End If

        ' Advanced before anything is drawn, so the first call is page 1. Every test on mnIndPag =
        ' 1 below applies to that call only: stub, recipient, totals, carrier, additional data and
        ' instalments.
        mnIndPag = mnIndPag + 1

        ' Layout pass, run once per note. It fixes the item column widths and positions in module
        ' fields so every page uses the same grid, and it estimates mnQtdPag for the page counter.
        ' It walks the same rows the print pass draws, sending them through gfunPrintTextoDum_PDF
        ' and reading the updated vRect.Y back as the row bottom.
        If mnQtdPag = 0 Then

            ' Minimum widths in centimetres. The measuring loop below only ever widens them. With
            ' all defaults they add up to 13.5 cm.
            mnPrtLarCod = 1.2 * gCen2Pix_PDF
            mnPrtLarCFi = 1.0 * gCen2Pix_PDF
            mnPrtLarCst = 0.6 * gCen2Pix_PDF
            mnPrtLarCfo = 0.8 * gCen2Pix_PDF
            mnPrtLarUND = 0.7 * gCen2Pix_PDF
            mnPrtLarQtd = 1.0 * gCen2Pix_PDF
            mnPrtLarVUn = 1.3 * gCen2Pix_PDF
            mnPrtLarVTo = 1.5 * gCen2Pix_PDF
            mnPrtLarBIc = 1.5 * gCen2Pix_PDF
            mnPrtLarIcm = 1.3 * gCen2Pix_PDF
            mnPrtLarVIP = 1.0 * gCen2Pix_PDF
            mnPrtLarAIc = 0.7 * gCen2Pix_PDF
            mnPrtLarAIp = 0.9 * gCen2Pix_PDF

            ' In this branch CodMat fills both the CodMat and the CodInt columns, so either
            ' mnCodMatInt setting prints the same code. The branch also has none of the '9999',
            ' CodMovSeq or FlaServ filters, so every 'VDAF' item of the note is measured.
            If mnFlaImpFam <> 0 Then
                msSQL = ""
                msSQL = msSQL & "SELECT  "
                msSQL = msSQL & "    StMovItemVda.SeqOrdDoc       AS SeqOrdDoc,"
                msSQL = msSQL & "    StMovItemVda.CodMat          AS CodMat,"
                msSQL = msSQL & "    StMovItemVda.CodMat          AS CodInt,"
                msSQL = msSQL & "    StMovItemVda.Descricao       AS Descricao, "
                msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt,"
                msSQL = msSQL & "    StMovItemVda.SitTrib   AS SitTrib,"
                msSQL = msSQL & "    StMovItemVda.UN        AS UN, "
                msSQL = msSQL & "    StMovItemVda.Qtde      AS Qtde, "
                msSQL = msSQL & "    StMovItemVda.VlrUnit   AS VlrUnit, "
                msSQL = msSQL & "    StMovItemVda.VlrTotal  AS VlrTotal, "
                msSQL = msSQL & "    StMovItemVda.VlrICMS   AS VlrICMS, "
                msSQL = msSQL & "    StMovItemVda.PerIcms   AS PerIcms, "
                msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.pICMSUFDest, "
                msSQL = msSQL & "    StMovItemVda.pICMSInter, "
                msSQL = msSQL & "    StMovItemVda.pICMSInterPart, "
                msSQL = msSQL & "    StMovItemVda.vICMSUFDest, "
                msSQL = msSQL & "    StMovItemVda.vICMSUFRemet, "
                msSQL = msSQL & "    StMovItemVda.VlrIPI    AS VlrIPI, "
                msSQL = msSQL & "    StMovItemVda.PerIPI    AS PerIPI, "
                msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                msSQL = msSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0))* StMovItemVda.PerIPI / 100 AS VlrTotalIPI  "
                msSQL = msSQL & " FROM  "
                msSQL = msSQL & "    stMovNotaVda  "
                msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                ' The join is a LEFT JOIN and the WHERE tests only the note. A note without 'VDAF'
                ' items therefore still yields one row with NULL item columns, and that row is
                ' measured as empty text.
                msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                msSQL = msSQL & "   LEFT JOIN SysClasFiscal "
                msSQL = msSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                msSQL = msSQL & " WHERE  "
                msSQL = msSQL & "     stMovNotaVda.SeqReg =  " & Trim(CStr(mnSeqRegImp)) & " "
                msSQL = msSQL & " ORDER BY "
                ' The order is the same as the print query's. The widths therefore come from the
                ' same rows in the same sequence that will later be drawn.
                msSQL = msSQL & "     SeqOrdDoc"
            Else
                msSQL = ""
                msSQL = msSQL & "SELECT  "
                msSQL = msSQL & "    StMovItemVda.SeqOrdDoc, "
                ' In this branch the code and CodInt come from the catalogue row matched on
                ' CodMat. An item whose product is missing from StCadPro gets NULL for both and
                ' measures as empty.
                msSQL = msSQL & "    StCadPro.CodPrd AS CodMat, "
                msSQL = msSQL & "    StCadPro.CodInt , "
                ' mnFlaImpDescricao = 1 prefers the catalogue description, otherwise the item's
                ' own. The print query makes the same choice, so the measured heights match the
                ' printed text.
                If mnFlaImpDescricao = 1 Then
                    msSQL = msSQL & "    COALESCE(StCadPro.Descricao, StMovItemVda.Descricao)  AS Descricao, "
                Else
                    msSQL = msSQL & "    COALESCE(StMovItemVda.Descricao, StCadPro.Descricao)  AS Descricao, "
                End If
                msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                msSQL = msSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                msSQL = msSQL & "    StCadPro.UN,  "
                msSQL = msSQL & "    StMovItemVda.Qtde,  "
                msSQL = msSQL & "    StMovItemVda.VlrUnit, "
                msSQL = msSQL & "    StMovItemVda.VlrTotal, "
                msSQL = msSQL & "    StMovItemVda.VlrICMS, "
                msSQL = msSQL & "    StMovItemVda.PerIcms, "
                msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.pICMSUFDest, "
                msSQL = msSQL & "    StMovItemVda.pICMSInter, "
                msSQL = msSQL & "    StMovItemVda.pICMSInterPart, "
                msSQL = msSQL & "    StMovItemVda.vICMSUFDest, "
                msSQL = msSQL & "    StMovItemVda.vICMSUFRemet, "
                msSQL = msSQL & "    StMovItemVda.VlrIPI, "
                msSQL = msSQL & "    StMovItemVda.PerIPI, "
                msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                msSQL = msSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                msSQL = msSQL & " FROM  "
                msSQL = msSQL & "    stMovNotaVda  "
                msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                msSQL = msSQL & "    LEFT JOIN StCadPro "
                msSQL = msSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                msSQL = msSQL & "    LEFT JOIN SysClasFiscal "
                msSQL = msSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                msSQL = msSQL & " WHERE  "
                msSQL = msSQL & "     stMovNotaVda.SeqReg =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                ' Three filters split the items. CodMat '9999' rows come from the second half of
                ' the UNION, without the product join. Rows with CodMovSeq set are left to the
                ' grouped complement query. Rows with FlaServ set are never listed.
                msSQL = msSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                msSQL = msSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                msSQL = msSQL & "  "
                ' UNION, unlike UNION ALL, drops rows identical in every column. The two halves
                ' cannot overlap, because one takes CodMat '9999' and the other excludes it.
                msSQL = msSQL & " UNION "
                msSQL = msSQL & "  "
                msSQL = msSQL & " SELECT  "
                msSQL = msSQL & "    StMovItemVda.SeqOrdDoc, "
                msSQL = msSQL & "    StMovItemVda.CodMat, "
                msSQL = msSQL & "    StMovItemVda.CodMat AS CodInt, "
                msSQL = msSQL & "    StMovItemVda.Descricao, "
                msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                msSQL = msSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                msSQL = msSQL & "    StMovItemVda.UN, "
                msSQL = msSQL & "    StMovItemVda.Qtde, "
                msSQL = msSQL & "    StMovItemVda.VlrUnit, "
                msSQL = msSQL & "    StMovItemVda.VlrTotal, "
                msSQL = msSQL & "    StMovItemVda.VlrICMS, "
                msSQL = msSQL & "    StMovItemVda.PerIcms, "
                msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.pICMSUFDest, "
                msSQL = msSQL & "    StMovItemVda.pICMSInter, "
                msSQL = msSQL & "    StMovItemVda.pICMSInterPart, "
                msSQL = msSQL & "    StMovItemVda.vICMSUFDest, "
                msSQL = msSQL & "    StMovItemVda.vICMSUFRemet, "
                msSQL = msSQL & "    StMovItemVda.VlrIPI, "
                msSQL = msSQL & "    StMovItemVda.PerIPI, "
                msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                msSQL = msSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                msSQL = msSQL & " FROM  "
                msSQL = msSQL & "    stMovNotaVda  "
                msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                msSQL = msSQL & "    LEFT JOIN SysClasFiscal "
                msSQL = msSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                msSQL = msSQL & " WHERE  "
                msSQL = msSQL & "     stMovNotaVda.SeqReg =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                msSQL = msSQL & "     StMovItemVda.CodMat = '9999' AND       "
                msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                msSQL = msSQL & " ORDER BY "
                ' The ORDER BY applies to the whole UNION. '9999' rows are therefore interleaved
                ' with the other items by SeqOrdDoc, not listed after them.
                msSQL = msSQL & "     StMovItemVda.SeqOrdDoc            "
            End If

            If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                Dim vTamanho As XSize
                ' The font is 7-point regular, the same one the print pass uses for item rows.
                ' Widths measured here therefore hold when the text is drawn.
                vFonte = New XFont(msFonte, 7, XFontStyle.Regular)
                While rsTmp.Read()
                    If mnCodMatInt = 0 Then
                        msTexto = Trim(CStr(gFunMostra(rsTmp, "CodMat", "")))
                    Else
                        msTexto = Trim(CStr(gFunMostra(rsTmp, "CodInt", "")))
                    End If
                    ' MeasureString gives the width in the same point units as the gCen2Pix_PDF
                    ' offsets, so it can be compared with column widths directly.
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    ' The code column grows to fit the text plus 0.2 cm of padding. A code needing
                    ' 2.5 cm or more leaves the width unchanged.
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarCod And vTamanho.Width + 0.2 * gCen2Pix_PDF < 2.5 * gCen2Pix_PDF Then
                        mnPrtLarCod = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    msTexto = Trim(CStr(gFunMostra(rsTmp, "CodClasExt", "")))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    ' This column, like the ones below, only grows. Its width becomes the widest
                    ' value seen plus 0.2 cm of padding, never less than the default set above.
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarCFi Then
                        mnPrtLarCFi = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    msTexto = Trim(CStr(gFunMostra(rsTmp, "SitTrib", "")))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarCst Then
                        mnPrtLarCst = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    msTexto = Trim(CStr(gFunMostra(rsTmp, "UN", "")))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarUND Then
                        mnPrtLarUND = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    ' Quantity decimals come from gFunCheckDec with the DecQtde setting. The print
                    ' pass uses the same call and format, so the measured width matches the
                    ' printed text.
                    Dim mnDecQtde As Integer = gFunCheckDec(CDec(gFunMostra(rsTmp, "Qtde", 0)), 4, mnQtdDecQtde)
                    If mnDecQtde <> 0 Then
                        ' The pattern has one zero for each decimal. Example: mnDecQtde 3 gives
                        ' "0.000", so a quantity of 2.5 is measured as "2.500".
                        msTexto = Trim(Format(gFunMostra(rsTmp, "Qtde", 0), "0." & gFunString("0", mnDecQtde)))
                    Else
                        msTexto = Trim(Format(gFunMostra(rsTmp, "Qtde", 0), "0"))
                    End If
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarQtd Then
                        mnPrtLarQtd = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    ' Unit-price decimals come from gFunCheckDec with 10 and gParNfeDecVlrUnit,
                    ' the same call the print pass makes. The pattern also groups thousands, so
                    ' two decimals give "#,##0.00" and 1234.5 is measured as 1,234.50.
                    Dim mnDecVUn As Integer = gFunCheckDec(CDec(gFunMostra(rsTmp, "VlrUnit", 0)), 10, gParNfeDecVlrUnit)
                    msTexto = Trim(Format(gFunMostra(rsTmp, "VlrUnit", 0), "#,##0." & gFunString("0", mnDecVUn)))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarVUn Then
                        mnPrtLarVUn = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    msTexto = Trim(Format(gFunMostra(rsTmp, "VlrTotal", 0), "#,##0.00"))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarVTo Then
                        mnPrtLarVTo = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    ' The base column is sized from VlrTotal here, although the print pass fills
                    ' it with vlrBase.
                    msTexto = Trim(Format(gFunMostra(rsTmp, "VlrTotal", 0), "#,##0.00"))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarBIc Then
                        mnPrtLarBIc = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    ' Mirrors the print rule: a stored VlrIcms when the rate is 0, otherwise
                    ' amount times rate. Here the amount is VlrTotal, while the print pass uses
                    ' vlrBase.
                    If gFunMostra(rsTmp, "PerIcms", 0) = 0 And gFunMostra(rsTmp, "VlrIcms", 0) <> 0 Then
                        msTexto = Trim(Format(gFunMostra(rsTmp, "VlrIcms", 0), "#,##0.00"))
                    Else
                        msTexto = Trim(Format(gFunMostra(rsTmp, "VlrTotal", 0) * gFunMostra(rsTmp, "PerIcms", 0) / 100, "#,##0.00"))
                    End If
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarIcm Then
                        mnPrtLarIcm = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If

                    ' The value is rounded to two places before formatting, exactly as the print
                    ' pass does for the IPI-value column.
                    msTexto = Trim(Format(Math.Round(gFunMostra(rsTmp, "VlrTotalIPI", 0), 2), "#,##0.00"))
                    vTamanho = vGraph.MeasureString(msTexto, vFonte)
                    If vTamanho.Width + 0.2 * gCen2Pix_PDF > mnPrtLarVIP Then
                        mnPrtLarVIP = vTamanho.Width + 0.2 * gCen2Pix_PDF
                    End If
                End While
                ' The reader is closed only inside the successful open. When the open fails, every
                ' column keeps its default width from above.
                rsTmp.Close()
            End If

            ' The description column gets whatever the other thirteen columns leave of the 20.1 cm
            ' grid after the 0.25 cm left inset. With the defaults: 20.1 - 13.5 - 0.25 = 6.35 cm.
            ' Every centimetre another column grows is taken from this one.
            mnPrtLarVDe = 20.1 * gCen2Pix_PDF - mnPrtLarCod - mnPrtLarCFi - mnPrtLarCst - mnPrtLarCfo - mnPrtLarUND - mnPrtLarQtd - mnPrtLarVUn - mnPrtLarVTo - mnPrtLarIcm - mnPrtLarBIc - mnPrtLarVIP - mnPrtLarAIc - mnPrtLarAIp - 0.25 * gCen2Pix_PDF

            ' Each column starts where the previous one ends, measured from the margin mePrtEsq.
            ' With the defaults the description starts at 1.45 cm and the fiscal class at 7.8 cm.
            ' The last column ends at exactly 20.1 cm (0.25 + 13.5 + 6.35), the x used as the
            ' right edge of the IPI-rate column.
            mnPrtIniVDe = 0.25 * gCen2Pix_PDF + mnPrtLarCod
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

            ' Setting mnQtdPag to a non-zero value also marks the layout as done. Later calls for
            ' this note skip this whole pass and reuse the column fields it fixed.
            mnQtdPag = 1

            ' This reads the body observation texts only for the overflow estimate at the end of
            ' this pass. The print pass rebuilds msObsCorpo from the main note query.
            msSQL = ""
            msSQL = msSQL & "SELECT "
            msSQL = msSQL & "   A.ObsCorpNota,  "
            msSQL = msSQL & "   A.ObsNatCorp  "
            msSQL = msSQL & "FROM "
            msSQL = msSQL & "   StMovNotaVda A "
            msSQL = msSQL & "WHERE "
            msSQL = msSQL & "   A.SeqReg = " & Trim(CStr(mnSeqRegImp)) & " "

            If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                If rsTmp.Read() Then
                    ' Only ObsNatCorp goes through gFunTrataObs; ObsCorpNota is appended as
                    ' stored. When ObsNatCorp is empty, ObsCorpNota stands alone without a leading
                    ' line break. Otherwise it follows on its own line after a CRLF.
                    msObsCorpo = gFunTrataObs(gFunMostra(rsTmp, "ObsNatCorp", ""))
                    If gFunMostra(rsTmp, "ObsCorpNota", "") <> "" Then
                        If msObsCorpo <> "" Then
                            msObsCorpo = msObsCorpo + vbCrLf + gFunMostra(rsTmp, "ObsCorpNota", "")
                        Else
                            msObsCorpo = CStr(gFunMostra(rsTmp, "ObsCorpNota", ""))
                        End If
                    End If
                End If
                rsTmp.Close()
            End If

            ' Second read of the items, for the page estimate. It keeps the same filters and order
            ' as the print query and reads only the fields that decide a row's height.
            If mnFlaImpFam <> 0 Then
                msSQL = ""
                msSQL = msSQL & "SELECT  "
                msSQL = msSQL & "    StMovItemVda.SeqOrdDoc AS SeqOrdDoc,"
                msSQL = msSQL & "    StMovItemVda.CodMat    AS CodMat,"
                msSQL = msSQL & "    StMovItemVda.CodMat    AS CodInt,"
                msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.pFCP, "
                msSQL = msSQL & "    StMovItemVda.vFCP, "
                msSQL = msSQL & "    StMovItemVda.pFCPST, "
                msSQL = msSQL & "    StMovItemVda.vFCPST, "
                msSQL = msSQL & "    StMovItemVda.Descricao AS Descricao  "
                msSQL = msSQL & " FROM  "
                msSQL = msSQL & "    stMovNotaVda  "
                msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                msSQL = msSQL & " WHERE  "
                msSQL = msSQL & "     stMovNotaVda.SeqReg =  " & Trim(CStr(mnSeqRegImp)) & " "
                msSQL = msSQL & " ORDER BY "
                msSQL = msSQL & "     SeqOrdDoc"
            Else
                msSQL = ""
                msSQL = msSQL & "SELECT  "
                msSQL = msSQL & "    StMovItemVda.SeqOrdDoc, "
                msSQL = msSQL & "    StCadPro.CodPrd AS CodMat, "
                msSQL = msSQL & "    StCadPro.CodInt , "
                msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.pFCP, "
                msSQL = msSQL & "    StMovItemVda.vFCP, "
                msSQL = msSQL & "    StMovItemVda.pFCPST, "
                msSQL = msSQL & "    StMovItemVda.vFCPST, "
                msSQL = msSQL & "    StMovItemVda.Descricao AS Descricao "
                msSQL = msSQL & " FROM  "
                msSQL = msSQL & "    stMovNotaVda  "
                msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                msSQL = msSQL & "    LEFT JOIN StCadPro "
                msSQL = msSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                msSQL = msSQL & " WHERE  "
                msSQL = msSQL & "     stMovNotaVda.SeqReg     =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                msSQL = msSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                msSQL = msSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                msSQL = msSQL & " UNION "
                msSQL = msSQL & " SELECT  "
                msSQL = msSQL & "    StMovItemVda.SeqOrdDoc, "
                msSQL = msSQL & "    StMovItemVda.CodMat, "
                msSQL = msSQL & "    StMovItemVda.CodMat AS CodInt, "
                msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                msSQL = msSQL & "    StMovItemVda.pFCP, "
                msSQL = msSQL & "    StMovItemVda.vFCP, "
                msSQL = msSQL & "    StMovItemVda.pFCPST, "
                msSQL = msSQL & "    StMovItemVda.vFCPST, "
                msSQL = msSQL & "    StMovItemVda.Descricao "
                msSQL = msSQL & " FROM  "
                msSQL = msSQL & "    stMovNotaVda  "
                msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                msSQL = msSQL & "    LEFT JOIN StCadPro "
                msSQL = msSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                msSQL = msSQL & " WHERE  "
                msSQL = msSQL & "     stMovNotaVda.SeqReg    =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                msSQL = msSQL & "     StMovItemVda.CodMat = '9999' AND       "
                msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                msSQL = msSQL & " ORDER BY "
                msSQL = msSQL & "     StMovItemVda.SeqOrdDoc "
            End If

            If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                ' The estimate starts at the top of page 1's product box. Rows that overflow
                ' restart at the continuation-page top.
                Dim meLinCalc As Single = mnPrtTopo + mnTopQuadProd * gCen2Pix_PDF
                ' This holds the bottom of the last measured row. It stays 0 when no regular row
                ' is read, for example when mnFlaComp is 2 and the regular loop is skipped.
                Dim meFimCalc As Single = 0
                vFonte = New XFont(msFonte, 7, XFontStyle.Regular)

                ' With mnFlaComp = 2 only the grouped complement rows are listed, so regular items
                ' are neither counted here nor printed later.
                If Not (mnFlaComp = 2) Then
                    While rsTmp.Read()
                        If mnCodMatInt = 0 Then
                            msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                        Else
                            msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                        End If

                        ' The row height is added to the row's starting y to give its bottom, and
                        ' that bottom is compared with the box bottom below.
                        meAltura = meLinCalc
                        ' A row is as tall as the taller of its code and its description, both
                        ' measured at the description width.
                        If gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) > gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) Then
                            meAltura += gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                        Else
                            meAltura += gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                        End If

                        Dim meAltAdic As Single = 0
                        If (mnFlaPrtDadAdic <> 0 And gFunMostra(rsTmp, "VlrIcmsSub", 0) <> 0) Or (gFunMostra(rsTmp, "pFCP", 0) <> 0 Or gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "pFCPUFDest", 0) <> 0) Then
                            meAltAdic = 0.4 * gCen2Pix_PDF
                        End If

                        ' Overflow counts another page, and the row is placed at the top of that
                        ' page, as the print pass will draw it after returning True.
                        If meAltura > mnPrtTopo + mnBotQuadProd * gCen2Pix_PDF Then
                            mnQtdPag = mnQtdPag + 1
                            meLinCalc = mnPrtTopo + mnTopQuadProd2 * gCen2Pix_PDF
                        End If

                        If mnCodMatInt = 0 Then
                            msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                        Else
                            msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                        End If
                        vRect.Y = meLinCalc
                        ' This is the same x the print pass gives the code column, 0.28 cm right
                        ' of the margin. The code is wrapped at the code column width.
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        gfunPrintTextoDum_PDF(msTexto, vRect, CInt(mnPrtLarCod), vFonte, XBrushes.Black, "L", vGraph, False)
                        ' The row's bottom starts as the code text's bottom, read back from the Y
                        ' that the helper updated.
                        meFimCalc = vRect.Y

                        ' Debug.Print is compiled only into builds with DEBUG defined. It traces
                        ' each row's estimated position.
                        Debug.Print("<CALCFOLHA>vY:" & Trim(CStr(meLinCalc)) & " vHeight:" & Trim(CStr(meFimCalc)) & " Codigo:" & msTexto)

                        msTexto = CStr(gFunMostra(rsTmp, "Descricao", ""))
                        vRect.Y = meLinCalc
                        ' The description starts 0.1 cm right of its column start, matching the
                        ' print pass. It wraps at the description width fixed above.
                        vRect.X = mePrtEsq + mnPrtIniVDe + 0.1 * gCen2Pix_PDF
                        gfunPrintTextoDum_PDF(msTexto, vRect, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                        ' Only the lower of the two bottoms is kept, so a description that wraps
                        ' onto several lines sets the row height.
                        If meFimCalc < vRect.Y Then
                            meFimCalc = vRect.Y
                        End If

                        ' Reserves the 0.4 cm extra line that the print pass adds for ST or FCP
                        ' details.
                        If (mnFlaPrtDadAdic <> 0 And gFunMostra(rsTmp, "VlrIcmsSub", 0) <> 0) Or (gFunMostra(rsTmp, "pFCP", 0) <> 0 Or gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "pFCPUFDest", 0) <> 0) Then
                            meFimCalc = meFimCalc + 0.4 * gCen2Pix_PDF
                        End If

                        meLinCalc = meFimCalc + 0.3 * gCen2Pix_PDF
                        mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                        mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                        ' The next row starts 0.4 cm below this row's bottom, the same step the
                        ' print pass uses.
                        meLinCalc = meFimCalc + 0.4 * gCen2Pix_PDF
                    End While
                End If
                rsTmp.Close()

                ' Complement rows are measured after the regular ones and continue from the last
                ' regular row's bottom. mnFlaComp 1 lists both kinds, and 2 lists only the
                ' complement rows.
                If mnFlaComp = 1 Or mnFlaComp = 2 Then
                    meLinCalc = meFimCalc + 0.3 * gCen2Pix_PDF
                    mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                    mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                    meLinCalc = meFimCalc + 0.4 * gCen2Pix_PDF

                    ' This is the same grouping as the print query for complement rows. It has no
                    ' resume filter and no ORDER BY, because this pass always reads all the
                    ' groups.
                    msSQL = ""
                    msSQL = msSQL & "SELECT  "
                    msSQL = msSQL & "    StCadPro.CodPrd AS CodMat, "
                    msSQL = msSQL & "    StCadPro.CodInt , "
                    msSQL = msSQL & "    StCadPro.Descricao  AS Descricao, "
                    msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                    ' SitTrib is a constant here, while the print query reads the catalogue value.
                    ' Neither the row height nor the complement total measured here depends on it.
                    msSQL = msSQL & "    '050' AS SitTrib, "
                    msSQL = msSQL & "    StCadPro.UN,  "
                    msSQL = msSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) AS Qtde,  "
                    msSQL = msSQL & "    ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrUnit, "
                    ' Complement rows group the items linked by CodMovSeq, one row per product.
                    ' Quantity is summed and rounded to 1 decimal, unit price is the highest one
                    ' rounded to 3, and the total is their product. Example: quantities 2.34 and
                    ' 1.00 with unit prices 10.1234 and 9.5 give 3.3 × 10.123 = 33.4059.
                    msSQL = msSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) * ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrTotal, "
                    msSQL = msSQL & "    0        AS PerIcms, "
                    msSQL = msSQL & "    0        AS PerIPI, "
                    msSQL = msSQL & "    0        AS vlrMVA, "
                    msSQL = msSQL & "    0        AS vlrBase, "
                    msSQL = msSQL & "    0        AS vlrICMS, "
                    msSQL = msSQL & "    0        AS vlrBaseSub, "
                    msSQL = msSQL & "    0        AS vlrICMSSub, "
                    msSQL = msSQL & "    0        AS vlrBaseSubCpa, "
                    msSQL = msSQL & "    0        AS vlrICMSSubCpa, "
                    msSQL = msSQL & "    0        AS vlrDesconto, "
                    msSQL = msSQL & "    0        AS vlrFrete, "
                    msSQL = msSQL & "    0        AS vlrSeguro, "
                    msSQL = msSQL & "    0        AS vlrOutro, "
                    msSQL = msSQL & "    0        AS FlaNaoTot, "
                    If mnFlaComp = 2 Then
                        msSQL = msSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOprNot,"
                        msSQL = msSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOpr, "
                    Else
                        ' For mnFlaComp = 1 the CFOP keeps the first digit of the note CFOP and
                        ' puts '902' after it, so 5102 becomes 5902. For mnFlaComp = 2 the note
                        ' CFOP is used unchanged.
                        msSQL = msSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOprNot,"
                        msSQL = msSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOpr, "
                    End If
                    msSQL = msSQL & "    0        AS VlrTotalIPI "
                    msSQL = msSQL & " FROM  "
                    msSQL = msSQL & "    stMovNotaVda  "
                    msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                    msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                    msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    msSQL = msSQL & "    LEFT JOIN StCadPro "
                    msSQL = msSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                    msSQL = msSQL & "    LEFT JOIN SysClasFiscal "
                    msSQL = msSQL & "      ON SysClasFiscal.CodClas = StCadPro.ClasFis "
                    msSQL = msSQL & " WHERE  "
                    msSQL = msSQL & "     stMovNotaVda.SeqReg =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                    msSQL = msSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                    ' CodMovSeq <> 0 selects exactly the items that the regular-item queries leave
                    ' out.
                    msSQL = msSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) <> 0 AND  "
                    msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                    ' The query returns one row per product, so items of the same product linked
                    ' by CodMovSeq collapse into one line. Items whose product is absent from
                    ' StCadPro have NULL in every grouping column, so they all fall into a single
                    ' row.
                    msSQL = msSQL & "GROUP BY "
                    msSQL = msSQL & "     StCadPro.CodPrd, "
                    msSQL = msSQL & "     StCadPro.CodInt, "
                    msSQL = msSQL & "     StCadPro.Descricao, "
                    msSQL = msSQL & "     SysClasFiscal.CodClasExt, "
                    msSQL = msSQL & "     StCadPro.SitTrib, "
                    msSQL = msSQL & "     StCadPro.UN "

                    If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                        While rsTmp.Read()
                            If mnCodMatInt = 0 Then
                                msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                            Else
                                msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                            End If

                            meAltura = meLinCalc
                            If gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) > gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) Then
                                meAltura += gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                            Else
                                meAltura += gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                            End If

                            ' This is the same page test as for regular rows. Complement rows
                            ' reserve no extra detail line, so only the text height counts.
                            If meAltura > mnPrtTopo + mnBotQuadProd * gCen2Pix_PDF Then
                                mnQtdPag = mnQtdPag + 1
                                meLinCalc = mnPrtTopo + mnTopQuadProd2 * gCen2Pix_PDF
                            End If

                            If mnCodMatInt = 0 Then
                                msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                            Else
                                msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                            End If
                            vRect.Y = meLinCalc
                            vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                            gfunPrintTextoDum_PDF(msTexto, vRect, CInt(mnPrtLarCod), vFonte, XBrushes.Black, "L", vGraph, False)
                            meFimCalc = vRect.Y

                            Debug.Print("<CALCFOLHA>vY:" & Trim(CStr(meLinCalc)) & " vHeight:" & Trim(CStr(meFimCalc)) & " Codigo:" & msTexto)

                            msTexto = CStr(gFunMostra(rsTmp, "Descricao", ""))
                            vRect.Y = meLinCalc
                            vRect.X = mePrtEsq + mnPrtIniVDe + 0.1 * gCen2Pix_PDF
                            gfunPrintTextoDum_PDF(msTexto, vRect, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                            If meFimCalc < vRect.Y Then
                                meFimCalc = vRect.Y
                            End If

                            meLinCalc = meFimCalc + 0.3 * gCen2Pix_PDF
                            mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                            mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                            meLinCalc = meFimCalc + 0.4 * gCen2Pix_PDF

                            ' meVlrTotalComp is summed only here, in the layout pass that runs on
                            ' the first call. Page 1's totals read it, and they are printed in
                            ' that same call.
                            meVlrTotalComp = meVlrTotalComp + gFunMostra(rsTmp, "VlrTotal", 0)
                        End While
                        rsTmp.Close()
                    End If
                End If

                ' Body observations follow the last row. 0.3 cm is held back from the box bottom,
                ' the same margin the print pass tests.
                If msObsCorpo <> "" Then
                    meAltura = meLinCalc
                    meAltura += gfunGetHeight_PDF(msObsCorpo, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                    ' The 0.3 cm taken from the box bottom is the same margin the print pass uses
                    ' for the observations. An estimate that agrees here keeps the page counter
                    ' consistent with the pages actually drawn.
                    If meAltura > mnPrtTopo + (mnBotQuadProd - 0.3) * gCen2Pix_PDF Then
                        mnQtdPag = mnQtdPag + 1
                    End If
                End If
            End If

            ' Each authorised correction letter (event 110110 with FlaOK = 1) adds one page after
            ' the items.
            If mnImpCCe = 1 Then
                msSQL = "SELECT COUNT(*) AS Qtde FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Trim(CStr(mnSeqRegImp)) & " AND tpEvento = '110110' AND FlaOK = 1 "
                If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                    If rsTmp.Read() Then
                        ' Each authorised letter adds one page to the estimate. The page counter
                        ' on every page therefore includes the correction-letter pages that follow
                        ' the items.
                        mnQtdPag = mnQtdPag + gFunMostra(rsTmp, "Qtde", 0)
                        If gFunMostra(rsTmp, "Qtde", 0) > 0 Then
                            mnTemCCe = True
                        End If
                    End If
                    rsTmp.Close()
                End If
            End If
        End If

        ' Correction-letter pages and continuation pages pass True as the second argument. Only
        ' page 1 of the items passes False.
        If mnFlaImpCCe Then
            ' mnFlaImp is passed to the mask on every page. The last argument is True only on
            ' correction-letter pages, which is how the mask routine is told which variant to
            ' draw.
            gSubmImprimeMascaraDanfe_PDF(vGraph, True, mnFlaImp, True)
        ElseIf mnIndPag = 1 Then
            gSubmImprimeMascaraDanfe_PDF(vGraph, False, mnFlaImp, False)
        Else
            gSubmImprimeMascaraDanfe_PDF(vGraph, True, mnFlaImp, False)
        End If

        ' The issuer data is read on every page, because the header block below is drawn on every
        ' page, not only on the first.
        msSQL = ""
        msSQL = msSQL & "SELECT "
        msSQL = msSQL & "   SysEmpresa.*, "
        msSQL = msSQL & "   SysEstado.CodIBGE "
        msSQL = msSQL & "FROM "
        msSQL = msSQL & "   SysEmpresa "
        msSQL = msSQL & "   LEFT JOIN SysEstado  "
        msSQL = msSQL & "      ON SysEstado.UF = SysEmpresa.EndUFE "
        msSQL = msSQL & "WHERE "
        ' Str puts a leading space before a non-negative number, and the SQL text accepts that
        ' space.
        msSQL = msSQL & "   SysEmpresa.SeqReg = " & Str(gnSeqEmp) & " "

        If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
            If rsTmp.Read() Then
                msCgcEmp = CStr(gFunMostra(rsTmp, "DocCGC", ""))
                ' The UF is upper-cased here, and the SP test on the state registration further
                ' down trims and upper-cases it again.
                msUFEmp = UCase(gFunMostra(rsTmp, "EndUFE", ""))
                msCidEmp = CStr(gFunMostra(rsTmp, "EndCid", ""))
                msRazSocEmp = CStr(gFunMostra(rsTmp, "RazSoc", ""))
                msNomEmp = CStr(gFunMostra(rsTmp, "NomEmp", ""))
                msEndNomEmp = CStr(gFunMostra(rsTmp, "EndNom", ""))
                msEndNumEmp = CStr(gFunMostra(rsTmp, "EndNum", ""))
                msEndCplEmp = CStr(gFunMostra(rsTmp, "EndCpl", ""))
                msBairroEmp = CStr(gFunMostra(rsTmp, "EndBai", ""))
                msCepEmp = CStr(gFunMostra(rsTmp, "EndCEP", ""))
                msTelEmp = CStr(gFunMostra(rsTmp, "NumTelEmp", ""))
                msFaxEmp = CStr(gFunMostra(rsTmp, "NumFaxEmp", ""))
                msInsEstEmp = CStr(gFunMostra(rsTmp, "DocIES", ""))
                msEmailEmp = CStr(gFunMostra(rsTmp, "EmailNFe", ""))
                msSiteEmp = CStr(gFunMostra(rsTmp, "SiteNFe", ""))
                ' The state code comes from SysEstado through the issuer's UF. It opens the
                ' contingency data string.
                msCodIBGE = CStr(gFunMostra(rsTmp, "CodIBGE", ""))
            End If
            rsTmp.Close()
        End If

        ' This is the main note query. Its single row feeds the header on every page and, on page
        ' 1, the recipient, totals, carrier, instalment count and additional data. The row also
        ' decides whether any header text is drawn at all.
        msSQL = ""
        msSQL = msSQL & "SELECT "
        msSQL = msSQL & "   A.ChaveAcesso, "
        msSQL = msSQL & "   A.CodNot, "
        msSQL = msSQL & "   A.cNF, "
        msSQL = msSQL & "   A.DtaEnt, "
        msSQL = msSQL & "   A.DtaSai, "
        msSQL = msSQL & "   A.HorSai, "
        msSQL = msSQL & "   A.TipNot, "
        msSQL = msSQL & "   A.CodSerie, "
        msSQL = msSQL & "   A.CfoOpr, "
        msSQL = msSQL & "   A.nRec, "
        msSQL = msSQL & "   A.tMed, "
        msSQL = msSQL & "   A.idLote, "
        msSQL = msSQL & "   A.NatOperacao, "
        msSQL = msSQL & "   A.AliICMSNF, "
        msSQL = msSQL & "   B.NomCFO, "
        msSQL = msSQL & "   C.CodCgcCpf, "
        msSQL = msSQL & "   C.RazSoc, "
        ' Each address part is trimmed and NULL becomes empty, but the separating spaces stay.
        ' Example: 'Rua', 'Alfa' and NULL give 'Rua Alfa '.
        msSQL = msSQL & "   RTRIM(COALESCE(C.EndLog,'')) + ' ' + RTRIM(COALESCE(C.EndNom,'')) + ' ' + RTRIM(COALESCE(C.EndNum,'')) As EndNom ,  "
        msSQL = msSQL & "   C.EndBai, "
        msSQL = msSQL & "   C.EndCid, "
        msSQL = msSQL & "   C.EndUF, "
        msSQL = msSQL & "   C.EndCEP, "
        msSQL = msSQL & "   C.NumTel, "
        msSQL = msSQL & "   C.CodReg, "
        msSQL = msSQL & "   A.FlaRetira , "
        ' Delivery address. A NULL EndNomPEnt takes the customer's 'EN' address with a '.: '
        ' prefix. A filled one takes the note's own delivery fields. One that is present but blank
        ' gives '', and no delivery text is added. CEPs are split 5-3.
        msSQL = msSQL & "   CASE "
        msSQL = msSQL & "       WHEN A.EndNomPEnt IS NULL THEN "
        msSQL = msSQL & "           '.: ' + RTRIM(COALESCE(D.EndLog,'')) + ' ' + RTRIM(COALESCE(D.EndNom,'')) + ' ' + RTRIM(COALESCE(D.EndNum,'')) + '-' + "
        msSQL = msSQL & "           RTRIM(COALESCE(D.EndBai,'')) + "
        msSQL = msSQL & "           ' C.E.P ' +  substring(COALESCE(D.EndCEP,''),1,5) + '-' + substring(COALESCE(D.EndCEP,''),6,3) + '-' + "
        msSQL = msSQL & "           RTRIM(COALESCE(D.EndCid,'')) + '-' + "
        msSQL = msSQL & "           RTRIM(COALESCE(D.EndUF,''))"
        msSQL = msSQL & "       WHEN RTRIM(COALESCE(A.EndNomPEnt,'')) <> '' THEN "
        msSQL = msSQL & "           RTRIM(COALESCE(A.EndLogPEnt,'')) + ' ' + RTRIM(COALESCE(A.EndNomPEnt,'')) + ' ' + RTRIM(COALESCE(A.EndNumPEnt,'')) + '-' + "
        msSQL = msSQL & "           RTRIM(COALESCE(A.EndBaiPEnt,''))    + "
        msSQL = msSQL & "           ' C.E.P ' +  SUBSTRING(COALESCE(A.EndCEPPEnt,'') ,1 ,5) + '-' + SUBSTRING(COALESCE(A.EndCEPPEnt,''),6,3) + '-' + "
        msSQL = msSQL & "           RTRIM(COALESCE(A.EndCidPEnt,'')) + '-' +  "
        msSQL = msSQL & "           RTRIM(COALESCE(A.EndUFPEnt,'')) "
        msSQL = msSQL & "       ELSE '' "
        msSQL = msSQL & "   END AS EndNomEnt, "
        msSQL = msSQL & "   A.VlrBaseICM AS ValorBaseICMS,      "
        ' A NULL VlrBruVenda reads as 0, so the product total prints 0.00.
        msSQL = msSQL & "   COALESCE(A.VlrBruVenda,0) AS ValorTotalProd,"
        msSQL = msSQL & "   A.VlrTotal,  "
        msSQL = msSQL & "   A.VlrFatura,  "
        msSQL = msSQL & "   A.VlrICMS,  "
        msSQL = msSQL & "   A.VlrBaseICMSSub,  "
        msSQL = msSQL & "   A.VlrICMSSub,  "
        msSQL = msSQL & "   A.VlrFrete,  "
        msSQL = msSQL & "   A.VlrServico,"
        msSQL = msSQL & "   A.VlrSeguro,  "
        msSQL = msSQL & "   A.VlrOutros,  "
        msSQL = msSQL & "   A.VlrDesc,  "
        msSQL = msSQL & "   A.vFCP,  "
        msSQL = msSQL & "   A.vFCPST,  "
        msSQL = msSQL & "   A.vFCPSTRet,  "
        msSQL = msSQL & "   A.VlrIPI,  "
        msSQL = msSQL & "   A.VlrII,  "
        msSQL = msSQL & "   A.VlrISS,  "
        msSQL = msSQL & "   A.TotTrib, "
        msSQL = msSQL & "   A.TotTrib_EST, "
        msSQL = msSQL & "   A.IndIBPT_CHV, "
        msSQL = msSQL & "   A.vFCPUFDest, "
        msSQL = msSQL & "   A.vICMSUFDest, "
        msSQL = msSQL & "   A.vICMSUFRemet, "
        ' AliqISS is '' when VlrServico is 0 or NULL, and otherwise the fixed text '5%'.
        msSQL = msSQL & "   CASE "
        msSQL = msSQL & "      WHEN COALESCE(A.VlrServico,0) = 0 THEN ''"
        msSQL = msSQL & "      ELSE '5%'"
        msSQL = msSQL & "   END AS AliqISS,           "
        msSQL = msSQL & "   A.FreRazSoc AS FreNom,"
        msSQL = msSQL & "   A.modFrete,"
        msSQL = msSQL & "   A.FreCta,"
        msSQL = msSQL & "   A.FrePlaca, "
        msSQL = msSQL & "   A.FreCodANTT, "
        msSQL = msSQL & "   A.FreUfPlaca,"
        msSQL = msSQL & "   A.FreCGCCPF,"
        msSQL = msSQL & "   A.FreEndNom,"
        msSQL = msSQL & "   A.FreEndMun,"
        msSQL = msSQL & "   A.FreEndUf,"
        msSQL = msSQL & "   A.FreIE,"
        msSQL = msSQL & "   A.FreQtd,"
        msSQL = msSQL & "   A.FreEsp,"
        msSQL = msSQL & "   A.FreMarca,"
        msSQL = msSQL & "   A.FreNum,"
        msSQL = msSQL & "   A.PesBru,"
        msSQL = msSQL & "   A.PesLiq,"
        msSQL = msSQL & "   A.ObsCorpNota , "
        msSQL = msSQL & "   A.ObsNatCorp,  "
        msSQL = msSQL & "   A.ObsNatOpe, "
        msSQL = msSQL & "   A.ObsNota, "
        msSQL = msSQL & "   A.vnProt, "
        msSQL = msSQL & "   A.dhRecbto, "
        ' QtdFat counts the instalments that will be printed: the note's receivable rows plus its
        ' StMovFatura rows, non-zero values only. It is 0 when instalments are switched off or
        ' when FlaNFComp is 4.
        If mnFlaImpFatura And Not mlNFComp4 Then
            msSQL = msSQL & "   ( "
            msSQL = msSQL & "   SELECT "
            msSQL = msSQL & "      COUNT(*) "
            msSQL = msSQL & "   FROM "
            msSQL = msSQL & "      stMovNotaVda X "
            msSQL = msSQL & "      LEFT JOIN StMovPedVenda Y "
            msSQL = msSQL & "         ON Y.SeqEmp = X.SeqEmpOrc AND "
            msSQL = msSQL & "            Y.CodLoj = X.CodLojOrc AND "
            msSQL = msSQL & "            Y.CodMov = X.CodMovOrc "
            msSQL = msSQL & "      LEFT JOIN FinOprRecCobr Z "
            msSQL = msSQL & "        ON Z.SeqEmp = X.SeqEmp AND "
            msSQL = msSQL & "           Z.CodLoj = X.CodLoj AND "
            ' Receivables are matched by CodRec in one of two forms. The first is 'NF' followed by
            ' the note SeqReg in characters 3-10. The second, used when the note has a linked
            ' order, is 'PV' followed by the order SeqReg in characters 3-9. With gParNFeMult set
            ' and orders on the note, only the 'NF' form counts. The instalment query further down
            ' repeats this rule, and the two must agree for QtdFat to match what is printed.
            If mnNFeMult <> 0 And mlTemPed Then
                msSQL = msSQL & "           SUBSTRING(Z.CodRec,1,2) = 'NF' AND "
                msSQL = msSQL & "           CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg "
            Else
                msSQL = msSQL & "           ( "
                msSQL = msSQL & "             ( "
                msSQL = msSQL & "               Y.SeqReg IS NULL AND "
                msSQL = msSQL & "               SUBSTRING(Z.CodRec,1,2) = 'NF' AND "
                msSQL = msSQL & "               CONVERT(int,SUBSTRING(Z.CodRec,3,8)) = X.SeqReg "
                msSQL = msSQL & "             ) OR ( "
                msSQL = msSQL & "               Y.SeqReg IS NOT NULL AND "
                msSQL = msSQL & "               SUBSTRING(Z.CodRec,1,2) = 'PV' AND "
                msSQL = msSQL & "               CONVERT(int, SUBSTRING(Z.CodRec,3,7)) = Y.SeqReg "
                msSQL = msSQL & "             ) "
                msSQL = msSQL & "           ) "
            End If
            msSQL = msSQL & "    WHERE "
            msSQL = msSQL & "       X.SeqReg = A.SeqReg AND "
            ' With mnFlaFaturaVista = 0, only instalments dated after the entry date are counted.
            If mnFlaFaturaVista = 0 Then
                msSQL = msSQL & "       Z.Data > A.DtaEnt AND "
            End If
            msSQL = msSQL & "       COALESCE(Z.Valor,0) <> 0 "
            msSQL = msSQL & "   ) + "
            msSQL = msSQL & "   ( "
            msSQL = msSQL & "   SELECT "
            msSQL = msSQL & "      COUNT(*) "
            msSQL = msSQL & "   FROM "
            msSQL = msSQL & "      StMovFatura X "
            msSQL = msSQL & "    WHERE "
            msSQL = msSQL & "       X.SeqNot = A.SeqReg AND "
            If mnFlaFaturaVista = 0 Then
                msSQL = msSQL & "       X.Data > A.DtaEnt AND "
            End If
            msSQL = msSQL & "       COALESCE(X.Valor,0) <> 0 "
            msSQL = msSQL & "   ) AS QtdFat "
        Else
            msSQL = msSQL & "   0 AS QtdFat "
        End If
        msSQL = msSQL & "FROM "
        msSQL = msSQL & "   StMovNotaVda A "
        msSQL = msSQL & "   LEFT JOIN SysNatOperacao B "
        msSQL = msSQL & "      ON B.CodCFO = A.CfoOpr "
        msSQL = msSQL & "   LEFT JOIN StCliente C "
        msSQL = msSQL & "      ON C.SeqReg = A.SeqCli "
        ' This join can return several rows for one customer. Only the first row read is used.
        msSQL = msSQL & "   LEFT JOIN StClienteEnd D "
        msSQL = msSQL & "      ON D.SeqCli = C.SeqReg AND  "
        msSQL = msSQL & "         D.TipEnd = 'EN'  "
        msSQL = msSQL & "WHERE "
        msSQL = msSQL & "   A.SeqReg = " & Trim(CStr(mnSeqRegImp)) & " "

        ' Everything from here up to the close below, header fields included, is drawn only when
        ' this query returns its row. The mask drawn above is not affected.
        If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
            If rsTmp.Read() Then
                ' The entry date is kept as a Date. Its day gives the last two digits of the
                ' contingency data before the check digit.
                mdDtaEnt = CDate(gFunMostra(rsTmp, "DtaEnt", ""))
                msSerie = CStr(gFunMostra(rsTmp, "CodSerie", ""))
                ' The note number is kept for the freight volume number, used when mnFlaPrtNfFrete
                ' is 1.
                msNumNot = CStr(gFunMostra(rsTmp, "CodNot", ""))
                msCodNF = CStr(gFunMostra(rsTmp, "cNF", ""))
                meVlrDesc = CSng(gFunMostra(rsTmp, "VlrDesc", 0))
                ' The first four characters of the note CFOP are kept. They are the last fallback
                ' when an item row has no CFOP of its own.
                msCfoNot = Mid(CStr(gFunMostra(rsTmp, "CfoOpr", "")), 1, 4)
                ' Reassigned here, not appended, so the observation text built during the layout
                ' pass is not doubled.
                msObsCorpo = gFunTrataObs(gFunMostra(rsTmp, "ObsNatCorp", ""))

                ' Each non-zero note-level FCP total adds its own labelled amount, with two
                ' decimals, to the fiscal info.
                If gFunMostra(rsTmp, "vFCP", 0) <> 0 Or gFunMostra(rsTmp, "vFCPST", 0) <> 0 Or gFunMostra(rsTmp, "vFCPUFDest", 0) <> 0 Then
                    If gFunMostra(rsTmp, "vFCP", 0) <> 0 Then
                        msInfFisco = msInfFisco & "Total FCP: R$" & Format(gFunMostra(rsTmp, "vFCP", 0), "0.00") & " "
                    End If
                    If gFunMostra(rsTmp, "vFCPST", 0) <> 0 Then
                        msInfFisco = msInfFisco & "Total FCP-ST: R$" & Format(gFunMostra(rsTmp, "vFCPST", 0), "0.00") & " "
                    End If
                    If gFunMostra(rsTmp, "vFCPUFDest", 0) <> 0 Then
                        msInfFisco = msInfFisco & "Total FCP-UF Destino: R$" & Format(gFunMostra(rsTmp, "vFCPUFDest", 0), "0.00") & " "
                    End If
                End If

                ' The delivery text comes ready from the query. An empty value means the
                ' additional data gets no delivery line.
                msEndNomEnt = CStr(gFunMostra(rsTmp, "EndNomEnt", ""))
                msUFCli = CStr(gFunMostra(rsTmp, "EndUF", ""))
                ' This note-level rate is shown as the ICMS-ST percentage in every item's detail
                ' line, not a per-item rate.
                meAliIcmsNF = CSng(gFunMostra(rsTmp, "AliICMSNF", 0))
                meTotTrib = CSng(gFunMostra(rsTmp, "TotTrib", 0))
                meTotTribEst = CSng(gFunMostra(rsTmp, "TotTrib_EST", 0))
                ' It is appended after the tax source name only in the branch where TotTrib_EST is
                ' non-zero.
                msChaveIBPT = CStr(gFunMostra(rsTmp, "IndIBPT_CHV", ""))
                meVlrIcmsUFDest = CSng(gFunMostra(rsTmp, "vICMSUFDest", 0))
                meVlrIcmsUFRemet = CSng(gFunMostra(rsTmp, "vICMSUFRemet", 0))

                If gFunMostra(rsTmp, "ObsCorpNota", "") <> "" Then
                    If msObsCorpo <> "" Then
                        msObsCorpo = msObsCorpo + vbCrLf + gFunMostra(rsTmp, "ObsCorpNota", "")
                    Else
                        msObsCorpo = CStr(gFunMostra(rsTmp, "ObsCorpNota", ""))
                    End If
                End If

                ' The full access key is printed in groups of four and also encoded as the main
                ' barcode.
                msChaveAcesso = CStr(gFunMostra(rsTmp, "ChaveAcesso", ""))

                ' Contingency data, in this order: IBGE state code, emission type, issuer CNPJ,
                ' total in cents padded to 14 digits, two fixed '2' digits, and the day of the
                ' entry date. mFunDigVerMod11 then adds a check digit computed over everything
                ' before it.
                If mnContig Then
                    msDadosContig = ""
                    msDadosContig = msDadosContig & msCodIBGE
                    msDadosContig = msDadosContig & msTipEmis
                    msDadosContig = msDadosContig & msCgcEmp
                    ' Example: a VlrTotal of 1234.56 becomes 123456, written as 00000000123456.
                    msDadosContig = msDadosContig & Format(Math.Round(gFunMostra(rsTmp, "VlrTotal", 0) * 100, 0), "00000000000000")
                    msDadosContig = msDadosContig & "2"
                    msDadosContig = msDadosContig & "2"
                    ' Format "dd" gives two digits, so the 5th of the month adds "05".
                    msDadosContig = msDadosContig & Format(mdDtaEnt, "dd")
                    msDigVer = mFunDigVerMod11(msDadosContig)
                    msDadosContig = msDadosContig & msDigVer
                End If

                ' Stub fields, page 1 only. With mnFlaPrtFreCanh set, series and number are
                ' printed twice, at 8.05 cm and 18.1 cm. Otherwise they are printed once at 16.1
                ' cm.
                If mnIndPag = 1 Then
                    If mnFlaPrtFreCanh <> 0 Then
                        vFonte = New XFont("Arial", 7, XFontStyle.Bold)
                        ' Val of an empty or non-numeric series is 0, so those also print as
                        ' 'ÚNICA'.
                        If Val(gFunMostra(rsTmp, "CodSerie", "")) = 0 Then
                            msTexto = "Série: ÚNICA"
                        Else
                            msTexto = "Série: " + gFunMostra(rsTmp, "CodSerie", "")
                        End If
                        vRect.Y = mnPrtTopo + 1.25 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 8.05 * gCen2Pix_PDF
                        ' The series is centred in a 2 cm box. The same text is drawn at both stub
                        ' positions.
                        gfunPrintTexto_PDF(msTexto, vRect, 2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        vRect.Y = mnPrtTopo + 1.25 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 18.1 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        vFonte = New XFont(msFonte, 10, XFontStyle.Bold)
                        ' The number is 10-point bold and centred 0.35 cm below the series at both
                        ' positions.
                        msTexto = CStr(gFunMostra(rsTmp, "CodNot", ""))
                        vRect.Y = mnPrtTopo + 1.6 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 8.05 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        vRect.Y = mnPrtTopo + 1.6 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 18.1 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)
                    Else
                        vFonte = New XFont(msFonte, 10, XFontStyle.Bold)
                        msTexto = CStr(gFunMostra(rsTmp, "CodNot", ""))
                        vRect.Y = mnPrtTopo + 0.9 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 16.1 * gCen2Pix_PDF
                        ' Without the freight-stub option, the number is centred in a 4.5 cm box.
                        ' The series sits 0.5 cm below it.
                        gfunPrintTexto_PDF(msTexto, vRect, 4.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        vFonte = New XFont("Arial", 8, XFontStyle.Bold)
                        If Val(gFunMostra(rsTmp, "CodSerie", "")) = 0 Then
                            msTexto = "ÚNICA"
                        Else
                            msTexto = CStr(gFunMostra(rsTmp, "CodSerie", ""))
                        End If
                        vRect.Y = mnPrtTopo + 1.4 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 16.1 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 4.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)
                    End If
                End If

                ' From here on, header fields print on every page, continuation and
                ' correction-letter pages included: number, series, page counter, entry type,
                ' access key, issuer data and the operation line.
                vFonte = New XFont(msFonte, 10, XFontStyle.Bold)
                msTexto = CStr(gFunMostra(rsTmp, "CodNot", ""))
                vRect.Y = mnPrtTopo + 5.2 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 10.45 * gCen2Pix_PDF
                ' The number is left-aligned at 10.45 cm. The series sits 0.4 cm lower and 0.2 cm
                ' further right, and the page counter another 0.35 cm below that.
                gfunPrintTexto_PDF(msTexto, vRect, 4.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                vFonte = New XFont(msFonte, 8, XFontStyle.Bold)
                If Val(gFunMostra(rsTmp, "CodSerie", "")) = 0 Then
                    msTexto = "ÚNICA"
                Else
                    msTexto = CStr(gFunMostra(rsTmp, "CodSerie", ""))
                End If
                vRect.Y = mnPrtTopo + 5.6 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 10.65 * gCen2Pix_PDF
                gfunPrintTexto_PDF(msTexto, vRect, 4.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                vFonte = New XFont(msFonte, 9, XFontStyle.Bold)
                ' The page counter appears only for multi-page notes, zero-padded, so page 2 of 3
                ' prints 002/003. mnQtdPag is the layout estimate and includes correction-letter
                ' pages.
                If mnQtdPag > 1 Then
                    msTexto = Format(mnIndPag, "000") & "/" & Format(mnQtdPag, "000")
                    vRect.Y = mnPrtTopo + 5.95 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 10.65 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 4.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                End If

                ' A TipNot of '1' prints 0. Any other value, empty included, prints 1.
                If gFunMostra(rsTmp, "TipNot", "") = "1" Then
                    msTexto = "0"
                Else
                    msTexto = "1"
                End If
                vRect.Y = mnPrtTopo + 4.27 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 11.7 * gCen2Pix_PDF
                ' The entry-type digit is drawn at 11.7 cm in the 9-point bold font set just
                ' above.
                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                ' With gParImpRasc set, the access key, the protocol or contingency text and both
                ' barcodes are all left off.
                If Not gParImpRasc Then
                    vFonte = New XFont(msFonte, 7, XFontStyle.Regular)
                    ' The 44-character key is shown as eleven groups of four, with a double space
                    ' after the second group. Mid past the end of a string returns an empty
                    ' string, so a shorter key just prints fewer groups.
                    msTexto = Mid(msChaveAcesso, 1, 4) & " " & Mid(msChaveAcesso, 5, 4) & "  " & Mid(msChaveAcesso, 9, 4) & " " & Mid(msChaveAcesso, 13, 4) & " " & Mid(msChaveAcesso, 17, 4) & " " & Mid(msChaveAcesso, 21, 4) & " " & Mid(msChaveAcesso, 25, 4) & " " & Mid(msChaveAcesso, 29, 4) & " " & Mid(msChaveAcesso, 33, 4) & " " & Mid(msChaveAcesso, 37, 4) & " " & Mid(msChaveAcesso, 41, 4)
                    vRect.Y = mnPrtTopo + 4.45 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 12.52 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.3 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' In contingency, the contingency data and its second barcode replace the
                    ' portal notice and the protocol text.
                    If mnContig Then
                        ' Contingency data is grouped the same way, but only nine groups are
                        ' taken, covering its first 36 characters.
                        msTexto = Mid(msDadosContig, 1, 4) & " " & Mid(msDadosContig, 5, 4) & "  " & Mid(msDadosContig, 9, 4) & " " & Mid(msDadosContig, 13, 4) & " " & Mid(msDadosContig, 17, 4) & " " & Mid(msDadosContig, 21, 4) & " " & Mid(msDadosContig, 25, 4) & " " & Mid(msDadosContig, 29, 4) & " " & Mid(msDadosContig, 33, 4)
                        vRect.Y = mnPrtTopo + 6.9 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 13.22 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 15.3 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                    Else
                        msTexto = "Consulta de autenticidade no portal nacional da NF-e"
                        vRect.Y = mnPrtTopo + 5.3 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 12.32 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 8.14 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        msTexto = "www.nfe.fazenda.gov.br/portal ou no site da Sefaz Autorizadora"
                        vRect.Y = mnPrtTopo + 5.7 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 12.32 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 8.14 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        msTexto = gFunMostra(rsTmp, "vnProt", "") + " " + Format(gFunMostra(rsTmp, "dhRecbto", ""), "dd/MM/yyyy HH:mm.ss")
                        vRect.Y = mnPrtTopo + 6.9 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 13.22 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 15.3 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                    End If

                    ' The key barcode prints in both normal and contingency modes. Only
                    ' gParImpRasc leaves it off.
                    mSubPrintCodBar128C_PDF(msChaveAcesso, vGraph, mePrtEsq + 12.52 * gCen2Pix_PDF, mnPrtTopo + 2.7 * gCen2Pix_PDF, 290)

                    If mnContig Then
                        ' In contingency, a second barcode of msDadosContig is drawn lower down,
                        ' 0.4 cm further right than the key's barcode.
                        mSubPrintCodBar128C_PDF(msDadosContig, vGraph, mePrtEsq + 12.92 * gCen2Pix_PDF, mnPrtTopo + 5.1 * gCen2Pix_PDF, 250)
                    End If
                End If

                vFonte = New XFont(msFonte, 8, XFontStyle.Bold)
                msTexto = msRazSocEmp
                vRect.Y = mnPrtTopo + 2.77 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 3.8 * gCen2Pix_PDF
                ' The company name is 8-point bold in a 5.7 cm column starting at 3.8 cm. The
                ' address, city, phone, e-mail and site lines stack under it in 6-point bold.
                gfunPrintTexto_PDF(msTexto, vRect, 5.7 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                vFonte = New XFont(msFonte, 6, XFontStyle.Bold)
                ' The issuer CEP is split 5-3 with Mid, so '01234567' prints as '01234-567'. A
                ' shorter CEP just gives shorter parts, because Mid past the end returns ''.
                msTexto = msEndNomEmp & " " & msEndNumEmp & " " & msEndCplEmp & " - " & msBairroEmp & " - CEP:" & Mid(msCepEmp, 1, 5) & "-" & Mid(msCepEmp, 6, 3)
                ' Issuer lines stack downward from vRect.Y. The e-mail and site lines are added
                ' only when present, so no gap is left.
                vRect.Y = vRect.Y + 0.4 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 3.8 * gCen2Pix_PDF
                gfunPrintTexto_PDF(msTexto, vRect, 5.7 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                mePrtX1 = mePrtX1 + 0.3
                msTexto = "MUNICÍPIO:" & msCidEmp & " - " & msUFEmp
                vRect.Y = vRect.Y + 0.3 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 3.8 * gCen2Pix_PDF
                gfunPrintTexto_PDF(msTexto, vRect, 5.7 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                mePrtX1 = mePrtX1 + 0.3
                msTexto = ""
                msTexto = msTexto & "FONE:" & msTelEmp
                ' The fax is appended only when one is stored.
                If msFaxEmp <> "" Then
                    msTexto = msTexto & " FAX:" & msFaxEmp
                End If
                vRect.Y = vRect.Y + 0.3 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 3.8 * gCen2Pix_PDF
                gfunPrintTexto_PDF(msTexto, vRect, 5.7 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                If msEmailEmp <> "" Then
                    mePrtX1 = mePrtX1 + 0.3
                    msTexto = "EMail:" & msEmailEmp
                    vRect.Y = vRect.Y + 0.3 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 3.8 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 5.7 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                End If

                If msSiteEmp <> "" Then
                    mePrtX1 = mePrtX1 + 0.3
                    msTexto = "Site:" & msSiteEmp
                    vRect.Y = vRect.Y + 0.3 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 3.8 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 5.7 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                End If

                vFonte = New XFont(msFonte, 8, XFontStyle.Regular)
                ' NatOperacao stored on the note takes precedence over the operation name from
                ' SysNatOperacao.
                If gFunMostra(rsTmp, "NatOperacao", "") <> "" Then
                    msTexto = CStr(gFunMostra(rsTmp, "NatOperacao", ""))
                Else
                    msTexto = CStr(gFunMostra(rsTmp, "NomCFO", ""))
                End If
                vRect.Y = mnPrtTopo + 6.79 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                ' The operation line is at 6.79 cm in 8-point regular. The same font stays in use
                ' for the registration, CNPJ, recipient, totals and carrier fields.
                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                ' For SP the state registration is grouped in threes, so 123456789012 prints as
                ' 123.456.789.012. Other states print it as stored.
                If UCase(Trim(msUFEmp)) = "SP" Then
                    ' Mid past the end returns '', so a shorter registration still prints with all
                    ' three dots. Example: a 9-digit value gives '123.456.789.'.
                    msTexto = Mid(msInsEstEmp, 1, 3) & "." & Mid(msInsEstEmp, 4, 3) & "." & Mid(msInsEstEmp, 7, 3) & "." & Mid(msInsEstEmp, 10, 3)
                Else
                    msTexto = msInsEstEmp
                End If
                vRect.Y = mnPrtTopo + 7.64 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                ' The issuer's CNPJ/CPF is formatted by gFunFormataCGCCPF and printed on the same
                ' line as the state registration, at 14 cm.
                msTexto = gFunFormataCGCCPF(msCgcEmp)
                vRect.Y = mnPrtTopo + 7.64 * gCen2Pix_PDF
                vRect.X = mePrtEsq + 14 * gCen2Pix_PDF
                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                ' Recipient, totals, carrier and additional data are printed on page 1 only.
                If mnIndPag = 1 Then
                    msTexto = CStr(gFunMostra(rsTmp, "RazSoc", ""))
                    vRect.Y = mnPrtTopo + 8.91 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = gFunFormataCGCCPF(CStr(gFunMostra(rsTmp, "CodCgcCpf", "")))
                    vRect.Y = mnPrtTopo + 8.91 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 12.6 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' The entry date on the recipient line is printed day first, as dd/MM/yyyy.
                    msTexto = Format(gFunMostra(rsTmp, "DtaEnt", ""), "dd/MM/yyyy")
                    vRect.Y = mnPrtTopo + 8.91 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 17.93 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "EndNom", ""))
                    Dim vTamEnd As XSize
                    vTamEnd = vGraph.MeasureString(msTexto, vFonte)
                    ' An address wider than 9.9 cm starts at 9.6 cm instead of 9.76 cm.
                    If vTamEnd.Width <= 9.9 * gCen2Pix_PDF Then
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        vRect.Y = mnPrtTopo + 9.76 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 9.9 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                    Else
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        vRect.Y = mnPrtTopo + 9.6 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 9.9 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                    End If

                    msTexto = CStr(gFunMostra(rsTmp, "EndBai", ""))
                    vRect.Y = mnPrtTopo + 9.76 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 10.44 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' The customer CEP is split 5-3 the same way as the issuer's, with Mid
                    ' tolerating shorter values.
                    msTexto = Mid(CStr(gFunMostra(rsTmp, "EndCep", "")), 1, 5) & "-" & Mid(CStr(gFunMostra(rsTmp, "EndCep", "")), 6, 3)
                    vRect.Y = mnPrtTopo + 9.76 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 15.27 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' The exit date prints only when enabled and DtaSai is not NULL. VarType of a
                    ' DBNull field is VariantType.Null.
                    If mnFlaPrtDtaSai <> 0 Then
                        If Not VarType(rsTmp("DtaSai")) = VariantType.Null Then
                            msTexto = Format(gFunMostra(rsTmp, "DtaSai", ""), "dd/MM/yyyy")
                            vRect.Y = mnPrtTopo + 9.76 * gCen2Pix_PDF
                            vRect.X = mePrtEsq + 17.93 * gCen2Pix_PDF
                            gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                        End If
                    End If

                    msTexto = CStr(gFunMostra(rsTmp, "EndCid", ""))
                    vRect.Y = mnPrtTopo + 10.61 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "NumTel", ""))
                    vRect.Y = mnPrtTopo + 10.61 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 7.39 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "EndUF", ""))
                    vRect.Y = mnPrtTopo + 10.61 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 11.45 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "CodReg", ""))
                    vRect.Y = mnPrtTopo + 10.61 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 12.59 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' Seconds are appended, so 14:30 prints as 14:30:00.
                    If mnFlaPrtDtaSai And gFunMostra(rsTmp, "HorSai", "") <> "" Then
                        msTexto = gFunMostra(rsTmp, "HorSai", "") + ":00"
                        vRect.Y = mnPrtTopo + 10.61 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 17.93 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                    End If

                    ' Totals are right-aligned with a width of 0, so each X is where the figure
                    ' ends. The five fields on this line end at 4.01, 8.07, 12.13, 16.19 and 19.9
                    ' cm.
                    msTexto = Format(gFunMostra(rsTmp, "ValorBaseICMS", 0), "#,##0.00")
                    vRect.Y = mnPrtTopo + 13.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 4.01 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    msTexto = Format(gFunMostra(rsTmp, "VlrICMS", 0), "#,##0.00")
                    vRect.Y = mnPrtTopo + 13.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 8.07 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    msTexto = Format(gFunMostra(rsTmp, "VlrBaseICMSSub", 0), "#,##0.00")
                    vRect.Y = mnPrtTopo + 13.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 12.13 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    msTexto = Format(gFunMostra(rsTmp, "VlrICMSSub", 0), "#,##0.00")
                    vRect.Y = mnPrtTopo + 13.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 16.19 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    ' Product total. For mnFlaComp = 2 it is the sum of the grouped complement
                    ' rows from the layout pass. Otherwise it is the note's VlrBruVenda, or 0 when
                    ' that is NULL.
                    If mnFlaComp = 2 Then
                        msTexto = Format(meVlrTotalComp, "#,##0.00")
                    Else
                        msTexto = Format(gFunMostra(rsTmp, "ValorTotalProd", 0), "#,##0.00")
                    End If
                    vRect.Y = mnPrtTopo + 13.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 19.9 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    ' FlaImp = 1 uses a seven-field layout with VlrII first. Any other value uses
                    ' six fields at other x positions.
                    If mnFlaImp = 1 Then
                        msTexto = Format(gFunMostra(rsTmp, "VlrII", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 2.98 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrFrete", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 5.81 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrSeguro", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 8.64 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrDesc", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 11.47 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrOutros", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 14.3 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrIPI", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 17.13 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        ' Note total. For mnFlaComp = 2 it is the complement total alone.
                        ' Otherwise it is VlrTotal plus any complement total.
                        If mnFlaComp = 2 Then
                            msTexto = Format(meVlrTotalComp, "#,##0.00")
                        Else
                            If meVlrTotalComp = 0 Then
                                msTexto = Format(gFunMostra(rsTmp, "VlrTotal", 0), "#,##0.00")
                            Else
                                msTexto = Format(gFunMostra(rsTmp, "VlrTotal", 0) + meVlrTotalComp, "#,##0.00")
                            End If
                        End If
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 19.9 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                    Else
                        msTexto = Format(gFunMostra(rsTmp, "VlrFrete", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 3.25 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrSeguro", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 6.55 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrDesc", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 9.85 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrOutros", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 13.15 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        msTexto = Format(gFunMostra(rsTmp, "VlrIPI", 0), "#,##0.00")
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 16.45 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                        ' meVlrBaseTrib, the base for the tax percentage, is set only in this
                        ' layout. It holds the note VlrTotal, or 0 for mnFlaComp = 2.
                        If mnFlaComp = 2 Then
                            msTexto = Format(meVlrTotalComp, "#,##0.00")
                            meVlrBaseTrib = 0
                        Else
                            If meVlrTotalComp = 0 Then
                                msTexto = Format(gFunMostra(rsTmp, "VlrTotal", 0), "#,##0.00")
                                meVlrBaseTrib = CSng(gFunMostra(rsTmp, "VlrTotal", 0))
                            Else
                                msTexto = Format(gFunMostra(rsTmp, "VlrTotal", 0) + meVlrTotalComp, "#,##0.00")
                                meVlrBaseTrib = CSng(gFunMostra(rsTmp, "VlrTotal", 0))
                            End If
                        End If
                        vRect.Y = mnPrtTopo + 13.93 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 19.9 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                    End If

                    ' Captured for the instalment block, which runs right after this on page 1.
                    meVlrFatura = CSng(gFunMostra(rsTmp, "VlrFatura", 0))
                    meVlrTotal = CSng(gFunMostra(rsTmp, "VlrTotal", 0))
                    mnQtdFat = CInt(gFunMostra(rsTmp, "QtdFat", 0))

                    ' The carrier block is three lines at 15.23, 16.08 and 16.93 cm below the top.
                    ' The freight-mode digit alone sits at 15.11 cm.
                    msTexto = CStr(gFunMostra(rsTmp, "FreNom", ""))
                    vRect.Y = mnPrtTopo + 15.23 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' With modFrete NULL, the freight mode comes from FreCta: empty or 1 prints 0,
                    ' and 2 prints 1.
                    If VarType(rsTmp("modFrete")) = VariantType.Null Then
                        If gFunMostra(rsTmp, "FreCta", "") = "" Then
                            msTexto = "0"
                        Else
                            If gFunMostra(rsTmp, "FreCta", "") = 1 Then
                                msTexto = "0"
                            ElseIf gFunMostra(rsTmp, "FreCta", "") = 2 Then
                                msTexto = "1"
                            End If
                        End If
                    Else
                        ' A stored modFrete prints as is, trimmed.
                        msTexto = Trim(CStr(rsTmp("modFrete")))
                    End If
                    vRect.Y = mnPrtTopo + 15.11 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 11.55 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreCodANTT", ""))
                    vRect.Y = mnPrtTopo + 15.23 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 12.09 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FrePlaca", ""))
                    vRect.Y = mnPrtTopo + 15.23 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 13.87 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreUfPlaca", ""))
                    vRect.Y = mnPrtTopo + 15.23 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 16.16 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = gFunFormataCGCCPF(CStr(gFunMostra(rsTmp, "FreCGCCPF", "")))
                    vRect.Y = mnPrtTopo + 15.23 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 17.22 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreEndNom", ""))
                    vRect.Y = mnPrtTopo + 16.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreEndMun", ""))
                    vRect.Y = mnPrtTopo + 16.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 9.33 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreEndUf", ""))
                    vRect.Y = mnPrtTopo + 16.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 16.16 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreIE", ""))
                    vRect.Y = mnPrtTopo + 16.08 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 17.22 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' The volume quantity prints with two decimals and ends at 2.67 cm.
                    msTexto = Format(gFunMostra(rsTmp, "FreQtd", 0), "0.00")
                    vRect.Y = mnPrtTopo + 16.93 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 2.67 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreEsp", ""))
                    vRect.Y = mnPrtTopo + 16.93 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 3.23 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    msTexto = CStr(gFunMostra(rsTmp, "FreMarca", ""))
                    vRect.Y = mnPrtTopo + 16.93 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 6.28 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' With mnFlaPrtNfFrete = 1, the note number is printed where FreNum would go.
                    If mnFlaPrtNfFrete = 1 Then
                        msTexto = msNumNot
                    Else
                        msTexto = CStr(gFunMostra(rsTmp, "FreNum", ""))
                    End If
                    vRect.Y = mnPrtTopo + 16.93 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 9.33 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                    ' Weights print with three decimals, so 12.5 becomes 12.500. Gross weight ends
                    ' at 16.95 cm and net weight at 19.9 cm.
                    msTexto = Format(gFunMostra(rsTmp, "PesBru", 0), "0.000")
                    vRect.Y = mnPrtTopo + 16.93 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 16.95 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    msTexto = Format(gFunMostra(rsTmp, "PesLiq", 0), "0.000")
                    vRect.Y = mnPrtTopo + 16.93 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 19.9 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                    vFonte = New XFont(msFonte, 7, XFontStyle.Regular)
                    ' ObsNatOpe goes through gFunTrataObs, while ObsNota is used as stored. The
                    ' delivery, ICMS-split, tax and fiscal lines are then wrapped around this text
                    ' in that order.
                    If gFunTrataObs(gFunMostra(rsTmp, "ObsNatOpe", "")) <> "" Then
                        ' ObsNota is added only when gParNfeImpDadAdic is non-zero, after
                        ' ObsNatOpe when that is present.
                        If gParNfeImpDadAdic <> 0 Then
                            msTexto = gFunTrataObs(gFunMostra(rsTmp, "ObsNatOpe", "")) & vbCrLf & gFunTrataObs(gFunMostra(rsTmp, "ObsNota", ""))
                        Else
                            msTexto = gFunTrataObs(gFunMostra(rsTmp, "ObsNatOpe", ""))
                        End If
                    Else
                        If gParNfeImpDadAdic <> 0 Then
                            msTexto = CStr(gFunMostra(rsTmp, "ObsNota", ""))
                        Else
                            msTexto = ""
                        End If
                    End If

                    ' The delivery address goes first, above the operation and note texts.
                    If msEndNomEnt <> "" Then
                        msTexto = "End. Entrega: " & msEndNomEnt & vbCrLf & msTexto
                    End If

                    ' The interstate ICMS split text appears only when either share is non-zero.
                    If meVlrIcmsUFDest <> 0 Or meVlrIcmsUFRemet <> 0 Then
                        msTexto = msTexto & vbCrLf & "Emenda Constitucional 87/2015. Icms UF Dest R$ " & Format(meVlrIcmsUFDest, "#,##0.00") & " UF Remet R$ " & Format(meVlrIcmsUFRemet, "#,##0.00") & " "
                    End If

                    ' The tax approximation prints only when there is a non-zero tax total and a
                    ' non-zero meVlrBaseTrib. meVlrBaseTrib stays 0 in the FlaImp = 1 totals
                    ' layout and for mnFlaComp = 2, so the text is left off there and the
                    ' percentage never divides by zero.
                    If (meTotTrib <> 0 Or meTotTribEst <> 0) And meVlrBaseTrib <> 0 Then
                        If meTotTribEst = 0 Then
                            ' Example: TotTrib 150 over a base of 1000 shows 15.00%.
                            Dim mePercTrib As Decimal = meTotTrib / meVlrBaseTrib * 100
                            msTexto = msTexto & vbCrLf & "Val Aprox Tributos R$" & Format(meTotTrib, "#,##0.00") & " (" & Format(mePercTrib, "0.00") & "%) Fonte: IBPT"
                        Else
                            Dim mePercTrib2 As Decimal = meTotTrib / meVlrBaseTrib * 100
                            msTexto = msTexto & vbCrLf & "Trib aprox R$: " & Format(meTotTrib, "#,##0.00") & " Federal e R$ " & Format(meTotTribEst, "#,##0.00") & " Estadual"
                            msTexto = msTexto & vbCrLf & "Fonte: IBPT " & msChaveIBPT
                        End If
                    End If

                    ' Fiscal info always comes last. With no other text it stands alone, without a
                    ' leading line break.
                    If msInfFisco <> "" Then
                        If msTexto <> "" Then
                            msTexto = msTexto & vbCrLf & "Inf. Fisco: " & msInfFisco
                        Else
                            msTexto = "Inf. Fisco: " & msInfFisco
                        End If
                    End If

                    ' The additional-data block sits at 25.66 cm and is 12 cm wide, in the 7-point
                    ' font set above.
                    vRect.Y = mnPrtTopo + 25.66 * gCen2Pix_PDF
                    vRect.X = mePrtEsq + 0.31 * gCen2Pix_PDF
                    gfunPrintTexto_PDF(msTexto, vRect, 12 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)
                End If
            End If
            ' This closes the main note reader once all page-1 blocks that read from it are drawn.
            ' The instalment query below opens its own reader.
            rsTmp.Close()

            ' The instalment list is drawn after the totals so that meVlrFatura and mnQtdFat,
            ' captured above on this same page, are available.
            If mnIndPag = 1 Then
                ' Instalments print on page 1 only, when enabled, when QtdFat found at least one,
                ' and never for mnFlaComp = 2.
                If mnFlaImpFatura And mnQtdFat >= 1 And Not (mnFlaComp = 2) Then
                    msSQL = ""
                    msSQL = msSQL & "SELECT "
                    msSQL = msSQL & "   FinOprRecCobr.SeuNum , "
                    msSQL = msSQL & "   FinOprRecCobr.Data, "
                    msSQL = msSQL & "   FinOprRecCobr.Valor "
                    msSQL = msSQL & "FROM "
                    msSQL = msSQL & "   stMovNotaVda "
                    msSQL = msSQL & "   LEFT JOIN StMovPedVenda "
                    msSQL = msSQL & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND "
                    msSQL = msSQL & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND "
                    msSQL = msSQL & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc "
                    msSQL = msSQL & "   LEFT JOIN FinOprRecCobr "
                    msSQL = msSQL & "     ON FinOprRecCobr.SeqEmp = stMovNotaVda.SeqEmp AND "
                    msSQL = msSQL & "        FinOprRecCobr.CodLoj = stMovNotaVda.CodLoj AND "
                    If mnNFeMult <> 0 And mlTemPed Then
                        msSQL = msSQL & "        SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'NF' AND "
                        msSQL = msSQL & "        CONVERT(int,SUBSTRING(FinOprRecCobr.CodRec,3,8)) = stMovNotaVda.SeqReg "
                    Else
                        msSQL = msSQL & "        ( "
                        msSQL = msSQL & "          ( "
                        msSQL = msSQL & "            StMovPedVenda.SeqReg IS NULL AND "
                        msSQL = msSQL & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'NF' AND "
                        msSQL = msSQL & "            CONVERT(int,SUBSTRING(FinOprRecCobr.CodRec,3,8)) = stMovNotaVda.SeqReg "
                        msSQL = msSQL & "          ) OR ( "
                        msSQL = msSQL & "            StMovPedVenda.SeqReg IS NOT NULL AND "
                        msSQL = msSQL & "            SUBSTRING(FinOprRecCobr.CodRec,1,2) = 'PV' AND "
                        msSQL = msSQL & "            CONVERT(int, SUBSTRING(FinOprRecCobr.CodRec,3,7)) = StMovPedVenda.SeqReg "
                        msSQL = msSQL & "          ) "
                        msSQL = msSQL & "        ) "
                    End If
                    msSQL = msSQL & "WHERE "
                    msSQL = msSQL & "    stMovNotaVda.SeqReg = " & Trim(CStr(mnSeqRegImp)) & " AND "
                    msSQL = msSQL & "    COALESCE(FinOprRecCobr.Valor,0) <> 0 "
                    msSQL = msSQL & " "
                    ' Receivables and StMovFatura rows are merged into one list sorted by date.
                    msSQL = msSQL & "UNION "
                    msSQL = msSQL & " "
                    msSQL = msSQL & "SELECT  "
                    msSQL = msSQL & "   StMovFatura.SeuNum,  "
                    msSQL = msSQL & "   StMovFatura.Data,  "
                    msSQL = msSQL & "   StMovFatura.Valor  "
                    msSQL = msSQL & "FROM "
                    msSQL = msSQL & "   StMovFatura "
                    msSQL = msSQL & "WHERE "
                    msSQL = msSQL & "   StMovFatura.SeqNot = " & Trim(CStr(mnSeqRegImp)) & "  "
                    msSQL = msSQL & "ORDER BY "
                    ' The rows are sorted by date across both sources together.
                    msSQL = msSQL & "   Data "

                    If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                        ' mnParcela is the 1-based position of the instalment being printed. It is
                        ' compared with mnQtdParc to find the last one.
                        Dim mnParcela As Integer = 1
                        Dim meVlrParcela As Single = 0
                        ' This is the sum of the stored values from the first pass, checked
                        ' against VlrFatura below.
                        Dim meSomaParc As Single = 0
                        Dim mnQtdParc As Integer = 0
                        ' This holds the running total of the even shares already printed. The
                        ' last instalment takes VlrFatura minus this, so the shares always add up
                        ' exactly.
                        Dim meAcumParc As Single = 0

                        ' The first pass only counts rows and sums Valor; nothing is drawn yet.
                        While rsTmp.Read()
                            meSomaParc = meSomaParc + gFunMostra(rsTmp, "Valor", 0)
                            mnQtdParc = mnQtdParc + 1
                        End While
                        rsTmp.Close()

                        ' A SqlDataReader reads forward only once, so the same query is opened
                        ' again after the first pass has counted the rows and summed their values.
                        gSubOpenDynaset(gDbSys, msSQL, rsTmp)

                        ' The first row is at 11.51 cm and the first column 0.5 cm from the
                        ' margin. Both move as instalments are drawn.
                        Dim meLinFat As Single = mnPrtTopo + 11.51 * gCen2Pix_PDF
                        Dim meColFat As Single = mePrtEsq + 0.5 * gCen2Pix_PDF

                        vFonte = New XFont(msFonte, 7, XFontStyle.Regular)
                        While rsTmp.Read()
                            msTexto = CStr(gFunMostra(rsTmp, "SeuNum", ""))
                            vRect.Y = meLinFat
                            vRect.X = meColFat
                            ' The instalment number goes in a 2 cm box at the column start, and
                            ' the date starts 1.3 cm further right.
                            gfunPrintTexto_PDF(msTexto, vRect, 2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                            msTexto = Format(gFunMostra(rsTmp, "Data", ""), "dd/MM/yyyy")
                            vRect.Y = meLinFat
                            vRect.X = meColFat + 1.3 * gCen2Pix_PDF
                            gfunPrintTexto_PDF(msTexto, vRect, 2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                            ' If the stored values do not add up to VlrFatura (compared at one
                            ' decimal), VlrFatura is split evenly instead. Each share is rounded
                            ' to cents, and the last instalment takes the remainder. Example:
                            ' 100.00 over 3 instalments gives 33.33, 33.33 and 33.34.
                            If Not Math.Round(meSomaParc, 1) = Math.Round(meVlrFatura, 1) Then
                                ' mnQtdParc counts the rows of this same query, so it is at least
                                ' 1 whenever this division runs. If no rows were found, the loop
                                ' body never executes.
                                meVlrParcela = Math.Round(meVlrFatura / mnQtdParc, 2)
                                If mnParcela = mnQtdParc Then
                                    meVlrParcela = meVlrFatura - meAcumParc
                                Else
                                    ' Only shares before the last are accumulated. The last one is
                                    ' derived from the remainder and is not added.
                                    meAcumParc = meAcumParc + meVlrParcela
                                End If
                                msTexto = "R$" & Format(meVlrParcela, "#,##0.00")
                            Else
                                msTexto = "R$" & Format(gFunMostra(rsTmp, "Valor", 0), "#,##0.00")
                            End If
                            vRect.Y = meLinFat
                            vRect.X = meColFat + 4.5 * gCen2Pix_PDF
                            ' The value ends 4.5 cm right of the column start, right-aligned.
                            gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                            meLinFat = meLinFat + 0.26 * gCen2Pix_PDF
                            ' Rows step down 0.26 cm from 11.51 cm. Past 12.2 cm the next row
                            ' opens a new column 5 cm to the right, so each column holds three
                            ' instalments (at 11.51, 11.77 and 12.03 cm).
                            If meLinFat > mnPrtTopo + 12.2 * gCen2Pix_PDF Then
                                meLinFat = mnPrtTopo + 11.51 * gCen2Pix_PDF
                                meColFat = meColFat + 5 * gCen2Pix_PDF
                            End If
                            ' The instalment position advances after each row, including rows
                            ' whose stored value was printed unchanged.
                            mnParcela = mnParcela + 1
                        End While
                        rsTmp.Close()
                    End If
                End If
            End If

            ' Item pages. The Else branch further down draws one correction letter per call
            ' instead.
            If Not mnFlaImpCCe Then

                ' The print query mirrors the layout queries. It adds the ICMS base, MVA, ST, FCP
                ' and three CFOP sources, and resumes from mnSeqOrdImp.
                If mnFlaImpFam <> 0 Then
                    msSQL = ""
                    msSQL = msSQL & "SELECT  "
                    msSQL = msSQL & "    StMovItemVda.SeqOrdDoc AS SeqOrdDoc,"
                    msSQL = msSQL & "    StMovItemVda.CodMat    AS CodMat,"
                    msSQL = msSQL & "    StMovItemVda.CodMat    AS CodInt,"
                    msSQL = msSQL & "    StMovItemVda.Descricao AS Descricao, "
                    msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt,"
                    msSQL = msSQL & "    StMovItemVda.SitTrib   AS SitTrib,"
                    msSQL = msSQL & "    StMovItemVda.UN        AS UN, "
                    msSQL = msSQL & "    StMovItemVda.Qtde      AS Qtde, "
                    msSQL = msSQL & "    StMovItemVda.VlrUnit   AS VlrUnit, "
                    msSQL = msSQL & "    StMovItemVda.VlrTotal  AS VlrTotal, "
                    msSQL = msSQL & "    StMovItemVda.vlrBase   AS vlrBase, "
                    msSQL = msSQL & "    StMovItemVda.VlrIcms   AS VlrIcms, "
                    msSQL = msSQL & "    StMovItemVda.PerIcms   AS PerIcms, "
                    msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                    msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                    msSQL = msSQL & "    StMovItemVda.pICMSUFDest, "
                    msSQL = msSQL & "    StMovItemVda.pICMSInter, "
                    msSQL = msSQL & "    StMovItemVda.pICMSInterPart, "
                    msSQL = msSQL & "    StMovItemVda.vICMSUFDest, "
                    msSQL = msSQL & "    StMovItemVda.vICMSUFRemet, "
                    msSQL = msSQL & "    StMovItemVda.VlrIPI    AS VlrIPI, "
                    msSQL = msSQL & "    StMovItemVda.PerIPI    AS PerIPI, "
                    ' MVA prefers the item's own value, then the class for the customer's state,
                    ' then the general class.
                    msSQL = msSQL & "    COALESCE(StMovItemVda.VlrMVA, SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
                    msSQL = msSQL & "    StMovItemVda.AliICMSST, "
                    msSQL = msSQL & "    StMovItemVda.VlrBaseSub, "
                    msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                    msSQL = msSQL & "    StMovItemVda.pFCP, "
                    msSQL = msSQL & "    StMovItemVda.vFCP, "
                    msSQL = msSQL & "    StMovItemVda.pFCPST, "
                    msSQL = msSQL & "    StMovItemVda.vFCPST, "
                    ' The item's own CFOP, cut to four characters, is preferred whenever it is
                    ' filled.
                    msSQL = msSQL & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                    ' This is the CFOP stored on the note for the item's mapped CST, found through
                    ' the StMovNotaCST join below.
                    msSQL = msSQL & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                    msSQL = msSQL & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                    msSQL = msSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI  "
                    msSQL = msSQL & " FROM  "
                    msSQL = msSQL & "    stMovNotaVda  "
                    msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                    msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
                    msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    msSQL = msSQL & "   LEFT JOIN SysClasFiscal "
                    msSQL = msSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                    msSQL = msSQL & "   LEFT JOIN SysClasEst "
                    msSQL = msSQL & "      ON SysClasEst.CodClas = StMovItemVda.ClasFis AND "
                    ' Single quotes in the customer UF are doubled so the value stays inside the
                    ' SQL literal.
                    msSQL = msSQL & "         SysClasEst.UF = '" & Replace(msUFCli, "'", "''") & "' "
                    msSQL = msSQL & "    LEFT JOIN StMovNotaCST  "
                    msSQL = msSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                    ' SitTrib is mapped to a two-character CST to find the CFOP stored for it on
                    ' the note. Three characters keep the last two ('060' gives '60'). Blank gives
                    ' '00', '01' gives '10', two characters stay as they are, and anything else
                    ' gives '00'. DATALENGTH counts bytes, so these length tests count characters
                    ' only for single-byte column types.
                    msSQL = msSQL & "         StMovNotaCST.CodCST = CASE "
                    msSQL = msSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                    msSQL = msSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                    msSQL = msSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                    msSQL = msSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                    msSQL = msSQL & "                                    ELSE '00' "
                    msSQL = msSQL & "                                  END "
                    msSQL = msSQL & " WHERE  "
                    msSQL = msSQL & "     stMovNotaVda.SeqReg     =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                    ' Resumes at mnSeqOrdImp. The >= includes the row that did not fit on the
                    ' previous page.
                    msSQL = msSQL & "     StMovItemVda.SeqOrdDoc >=  " & Val(mnSeqOrdImp) & " "
                    msSQL = msSQL & " ORDER BY "
                    msSQL = msSQL & "     SeqOrdDoc"
                Else
                    msSQL = ""
                    msSQL = msSQL & "SELECT  "
                    msSQL = msSQL & "    StMovItemVda.SeqOrdDoc, "
                    msSQL = msSQL & "    StCadPro.CodPrd AS CodMat, "
                    msSQL = msSQL & "    StCadPro.CodInt , "
                    If mnFlaImpDescricao = 1 Then
                        msSQL = msSQL & "    COALESCE(StCadPro.Descricao, StMovItemVda.Descricao)  AS Descricao, "
                    Else
                        msSQL = msSQL & "    COALESCE(StMovItemVda.Descricao, StCadPro.Descricao)  AS Descricao, "
                    End If
                    msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                    msSQL = msSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                    msSQL = msSQL & "    StCadPro.UN,  "
                    msSQL = msSQL & "    StMovItemVda.Qtde,  "
                    msSQL = msSQL & "    StMovItemVda.VlrUnit, "
                    msSQL = msSQL & "    StMovItemVda.VlrTotal, "
                    msSQL = msSQL & "    StMovItemVda.vlrBase, "
                    msSQL = msSQL & "    StMovItemVda.VlrIcms, "
                    msSQL = msSQL & "    StMovItemVda.PerIcms, "
                    msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                    msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                    msSQL = msSQL & "    StMovItemVda.pICMSUFDest, "
                    msSQL = msSQL & "    StMovItemVda.pICMSInter, "
                    msSQL = msSQL & "    StMovItemVda.pICMSInterPart, "
                    msSQL = msSQL & "    StMovItemVda.vICMSUFDest, "
                    msSQL = msSQL & "    StMovItemVda.vICMSUFRemet, "
                    msSQL = msSQL & "    StMovItemVda.VlrIPI, "
                    msSQL = msSQL & "    StMovItemVda.PerIPI, "
                    msSQL = msSQL & "    COALESCE(StMovItemVda.VlrMVA, SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
                    msSQL = msSQL & "    StMovItemVda.AliICMSST, "
                    msSQL = msSQL & "    StMovItemVda.VlrBaseSub, "
                    msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                    msSQL = msSQL & "    StMovItemVda.pFCP, "
                    msSQL = msSQL & "    StMovItemVda.vFCP, "
                    msSQL = msSQL & "    StMovItemVda.pFCPST, "
                    msSQL = msSQL & "    StMovItemVda.vFCPST, "
                    msSQL = msSQL & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                    msSQL = msSQL & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                    msSQL = msSQL & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                    msSQL = msSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                    msSQL = msSQL & " FROM  "
                    msSQL = msSQL & "    stMovNotaVda  "
                    msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                    msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                    msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    msSQL = msSQL & "    LEFT JOIN StCadPro "
                    msSQL = msSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                    msSQL = msSQL & "    LEFT JOIN SysClasFiscal "
                    ' The fiscal class prefers the product's ClasFis, while the state class below
                    ' prefers the item's.
                    msSQL = msSQL & "      ON SysClasFiscal.CodClas = COALESCE(StCadPro.ClasFis, StMovItemVda.ClasFis) "
                    msSQL = msSQL & "   LEFT JOIN SysClasEst "
                    msSQL = msSQL & "      ON SysClasEst.CodClas = COALESCE(StMovItemVda.ClasFis, StCadPro.ClasFis) AND "
                    msSQL = msSQL & "         SysClasEst.UF = '" & Replace(msUFCli, "'", "''") & "' "
                    msSQL = msSQL & "    LEFT JOIN StMovNotaCST  "
                    msSQL = msSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                    msSQL = msSQL & "         StMovNotaCST.CodCST = CASE "
                    msSQL = msSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                    msSQL = msSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                    msSQL = msSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                    msSQL = msSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                    msSQL = msSQL & "                                    ELSE '00' "
                    msSQL = msSQL & "                                  END "
                    msSQL = msSQL & " WHERE  "
                    msSQL = msSQL & "     stMovNotaVda.SeqReg     =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                    ' Both halves of the UNION carry the same resume filter, so '9999' rows resume
                    ' from the same SeqOrdDoc as the others.
                    msSQL = msSQL & "     StMovItemVda.SeqOrdDoc >=  " & Val(mnSeqOrdImp) & " AND "
                    msSQL = msSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND  "
                    msSQL = msSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                    msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                    msSQL = msSQL & "  "
                    msSQL = msSQL & " UNION "
                    msSQL = msSQL & "  "
                    msSQL = msSQL & " SELECT  "
                    msSQL = msSQL & "    StMovItemVda.SeqOrdDoc, "
                    msSQL = msSQL & "    StMovItemVda.CodMat, "
                    msSQL = msSQL & "    StMovItemVda.CodMat AS CodInt, "
                    msSQL = msSQL & "    StMovItemVda.Descricao, "
                    msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                    msSQL = msSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                    msSQL = msSQL & "    StMovItemVda.UN, "
                    msSQL = msSQL & "    StMovItemVda.Qtde, "
                    msSQL = msSQL & "    StMovItemVda.VlrUnit, "
                    msSQL = msSQL & "    StMovItemVda.VlrTotal, "
                    msSQL = msSQL & "    StMovItemVda.vlrBase, "
                    msSQL = msSQL & "    StMovItemVda.VlrIcms, "
                    msSQL = msSQL & "    StMovItemVda.PerIcms, "
                    msSQL = msSQL & "    StMovItemVda.pFCPUFDest, "
                    msSQL = msSQL & "    StMovItemVda.vFCPUFDest, "
                    msSQL = msSQL & "    StMovItemVda.pICMSUFDest, "
                    msSQL = msSQL & "    StMovItemVda.pICMSInter, "
                    msSQL = msSQL & "    StMovItemVda.pICMSInterPart, "
                    msSQL = msSQL & "    StMovItemVda.vICMSUFDest, "
                    msSQL = msSQL & "    StMovItemVda.vICMSUFRemet, "
                    msSQL = msSQL & "    StMovItemVda.VlrIPI, "
                    msSQL = msSQL & "    StMovItemVda.PerIPI, "
                    msSQL = msSQL & "    COALESCE(StMovItemVda.VlrMVA, SysClasEst.VlrMVA, SysClasFiscal.VlrMVA) AS VlrMVA, "
                    msSQL = msSQL & "    StMovItemVda.AliICMSST, "
                    msSQL = msSQL & "    StMovItemVda.VlrBaseSub, "
                    msSQL = msSQL & "    StMovItemVda.VlrIcmsSub, "
                    msSQL = msSQL & "    StMovItemVda.pFCP, "
                    msSQL = msSQL & "    StMovItemVda.vFCP, "
                    msSQL = msSQL & "    StMovItemVda.pFCPST, "
                    msSQL = msSQL & "    StMovItemVda.vFCPST, "
                    msSQL = msSQL & "    SUBSTRING(StMovItemVda.codcfo,1,4)      as CodCfoIte, "
                    msSQL = msSQL & "    SUBSTRING(StMovNotaCST.CodCFOP,1,4)     as CodCfoCST, "
                    msSQL = msSQL & "    SUBSTRING(stMovNotaVda.CfoOpr,1,4)      as CodCfoNFE, "
                    msSQL = msSQL & "    (StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0) + COALESCE(StMovItemVda.VlrII,0)) * StMovItemVda.PerIPI / 100 AS VlrTotalIPI "
                    msSQL = msSQL & " FROM  "
                    msSQL = msSQL & "    stMovNotaVda  "
                    msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                    msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                    msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                    msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                    msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                    msSQL = msSQL & "    LEFT JOIN SysClasFiscal "
                    msSQL = msSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
                    msSQL = msSQL & "   LEFT JOIN SysClasEst "
                    msSQL = msSQL & "      ON SysClasEst.CodClas = StMovItemVda.ClasFis AND "
                    msSQL = msSQL & "         SysClasEst.UF = '" & Replace(msUFCli, "'", "''") & "' "
                    msSQL = msSQL & "    LEFT JOIN StMovNotaCST  "
                    msSQL = msSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                    msSQL = msSQL & "         StMovNotaCST.CodCST = CASE "
                    msSQL = msSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                    msSQL = msSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                    msSQL = msSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                    msSQL = msSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
                    msSQL = msSQL & "                                    ELSE '00' "
                    msSQL = msSQL & "                                  END "
                    msSQL = msSQL & " WHERE  "
                    msSQL = msSQL & "     stMovNotaVda.SeqReg    =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                    msSQL = msSQL & "     StMovItemVda.SeqOrdDoc >=  " & Val(mnSeqOrdImp) & " AND "
                    msSQL = msSQL & "     StMovItemVda.CodMat = '9999' AND       "
                    msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                    msSQL = msSQL & " ORDER BY "
                    msSQL = msSQL & "     StMovItemVda.SeqOrdDoc            "
                End If

                ' If the open fails, nothing is drawn in the product box. mnSeqOrdImp keeps its
                ' value, and the correction-letter check below still runs.
                If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                    Dim meLinY As Single
                    ' Page 1 starts the rows at mnTopQuadProd and later pages at mnTopQuadProd2,
                    ' matching the layout estimate.
                    If mnIndPag = 1 Then
                        meLinY = mnPrtTopo + mnTopQuadProd * gCen2Pix_PDF
                    Else
                        meLinY = mnPrtTopo + mnTopQuadProd2 * gCen2Pix_PDF
                    End If
                    Dim meFimY As Single = 0
                    ' The font is 7-point regular, the size the layout pass measured with.
                    vFonte = New XFont(msFonte, 7, XFontStyle.Regular)

                    ' With mnFlaComp 2 the regular rows are skipped here too, so the box holds
                    ' only the grouped complement rows below.
                    If Not (mnFlaComp = 2) Then
                        While rsTmp.Read()
                            ' Set before the fit test below. When this row overflows and the call
                            ' returns True, the next call's query starts again from this same row,
                            ' so no item is skipped or drawn twice.
                            mnSeqOrdImp = Trim(CStr(gFunMostra(rsTmp, "SeqOrdDoc", 0)))

                            If mnCodMatInt = 0 Then
                                msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                            Else
                                msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                            End If

                            ' Both texts are measured at the description width, as in the layout
                            ' pass, so this fit test and the page estimate agree.
                            meAltura = meLinY
                            If gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) > gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) Then
                                meAltura += gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                            Else
                                meAltura += gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                            End If

                            Dim meAltAdicImp As Single = 0
                            If (mnFlaPrtDadAdic <> 0 And gFunMostra(rsTmp, "VlrIcmsSub", 0) <> 0) Or (gFunMostra(rsTmp, "pFCP", 0) <> 0 Or gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "pFCPUFDest", 0) <> 0) Then
                                meAltAdicImp = 0.4 * gCen2Pix_PDF
                            End If

                            ' A row that would pass the bottom of the product box, including its
                            ' extra detail line, is not drawn. The call returns True and the row
                            ' goes to the next page.
                            If meAltura + meAltAdicImp > mnPrtTopo + mnBotQuadProd * gCen2Pix_PDF Then
                                ' The reader is closed before returning, so the next call starts
                                ' with a fresh query from mnSeqOrdImp.
                                rsTmp.Close()
                                Return True
                            End If

                            ' A '9999' row with zero value prints its description only. The code,
                            ' tax and value columns stay blank.
                            If Not (gFunMostra(rsTmp, "CodMat", "") = "9999" And gFunMostra(rsTmp, "VlrTotal", 0) = 0) Then
                                If mnCodMatInt = 0 Then
                                    msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                                Else
                                    msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                                ' The code wraps at its column width. vRect.Y after the call is
                                ' read as the code's bottom.
                                gfunPrintTexto_PDF(msTexto, vRect, mnPrtLarCod, vFonte, XBrushes.Black, "L", vGraph, False)
                                meFimY = vRect.Y

                                Debug.Print("<IMPRIME>vY:" & Trim(CStr(meLinY)) & " vHeight:" & Trim(CStr(meFimY)) & " Codigo:" & msTexto)
                            End If

                            msTexto = CStr(gFunMostra(rsTmp, "Descricao", ""))
                            vRect.Y = meLinY
                            vRect.X = mePrtEsq + mnPrtIniVDe + 0.1 * gCen2Pix_PDF
                            gfunPrintTexto_PDF(msTexto, vRect, mnPrtLarVDe, vFonte, XBrushes.Black, "L", vGraph, False)
                            If meFimY < vRect.Y Then
                                meFimY = vRect.Y
                            End If

                            Dim vPen As XPen
                            Dim meLinTopo, meLinBase As Single

                            If Not (gFunMostra(rsTmp, "CodMat", "") = "9999" And gFunMostra(rsTmp, "VlrTotal", 0) = 0) Then
                                msTexto = CStr(gFunMostra(rsTmp, "CodClasExt", ""))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniCFi + 0.1 * gCen2Pix_PDF
                                ' Fiscal class, CST, CFOP and unit each start 0.1 cm right of
                                ' their column line and are left-aligned. The 15.2 cm width is
                                ' only a wrapping limit.
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                ' A blank SitTrib prints as 000.
                                If gFunMostra(rsTmp, "SitTrib", "") = "" Then
                                    msTexto = "000"
                                Else
                                    msTexto = CStr(gFunMostra(rsTmp, "SitTrib", ""))
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniCst + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                ' CFOP order: the item's own, then the one stored on the note for
                                ' its CST, then the note's, then msCfoNot read earlier from the
                                ' same note.
                                If gFunMostra(rsTmp, "CodCfoIte", "") <> "" Then
                                    msTexto = CStr(gFunMostra(rsTmp, "CodCfoIte", ""))
                                ElseIf gFunMostra(rsTmp, "CodCfoCST", "") <> "" Then
                                    msTexto = CStr(gFunMostra(rsTmp, "CodCfoCST", ""))
                                ElseIf gFunMostra(rsTmp, "CodCfoNFE", "") <> "" Then
                                    msTexto = CStr(gFunMostra(rsTmp, "CodCfoNFE", ""))
                                Else
                                    msTexto = msCfoNot
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniCfo + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                msTexto = CStr(gFunMostra(rsTmp, "UN", ""))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniUND + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                ' This uses the same decimals rule as the layout pass, so the
                                ' printed quantity fits the measured column width.
                                Dim mnDecQtdeIte As Integer = gFunCheckDec(CDec(gFunMostra(rsTmp, "Qtde", 0)), 4, mnQtdDecQtde)
                                If mnDecQtdeIte <> 0 Then
                                    msTexto = Trim(Format(gFunMostra(rsTmp, "Qtde", 0), "0." & gFunString("0", mnDecQtdeIte)))
                                Else
                                    msTexto = Trim(Format(gFunMostra(rsTmp, "Qtde", 0), "0"))
                                End If
                                vRect.Y = meLinY
                                ' Right-aligned values end 0.1 cm left of the next column's start.
                                ' Quantity ends just before the unit-price column, unit price
                                ' before the total column, and so on across the row.
                                vRect.X = mePrtEsq + mnPrtIniVUn - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                Dim mnDecVUnIte As Integer = gFunCheckDec(CDec(gFunMostra(rsTmp, "VlrUnit", 0)), 10, gParNfeDecVlrUnit)
                                msTexto = Trim(Format(gFunMostra(rsTmp, "VlrUnit", 0), "#,##0." & gFunString("0", mnDecVUnIte)))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniVTo - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                msTexto = Format(gFunMostra(rsTmp, "VlrTotal", 0), "#,##0.00")
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniBIc - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                msTexto = Format(gFunMostra(rsTmp, "vlrBase", 0), "#,##0.00")
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniIcm - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                ' ICMS value is the stored amount when the rate is 0, otherwise
                                ' base × rate rounded to cents. Example: a base of 1000 at 18
                                ' gives 180.00.
                                If gFunMostra(rsTmp, "PerIcms", 0) = 0 And gFunMostra(rsTmp, "VlrIcms", 0) <> 0 Then
                                    msTexto = Format(gFunMostra(rsTmp, "vlrIcms", 0), "#,##0.00")
                                Else
                                    msTexto = Format(Math.Round(gFunMostra(rsTmp, "vlrBase", 0) * gFunMostra(rsTmp, "PerIcms", 0) / 100, 2), "#,##0.00")
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniVIP - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                ' IPI value comes from VlrTotalIPI, computed in SQL as (VlrTotal +
                                ' VlrFreteIPI + VlrII) × PerIPI / 100. Example: 1000 + 50 + 0 at
                                ' 10% gives 105.00. Without a rate, a stored VlrIPI is printed
                                ' instead. With neither, the cell stays empty.
                                If gFunMostra(rsTmp, "PerIPI", 0) <> 0 Then
                                    msTexto = Format(Math.Round(gFunMostra(rsTmp, "VlrTotalIPI", 0), 2), "#,##0.00")
                                    vRect.Y = meLinY
                                    vRect.X = mePrtEsq + mnPrtIniAIc - 0.1 * gCen2Pix_PDF
                                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                                ElseIf gFunMostra(rsTmp, "VlrIPI", 0) <> 0 Then
                                    msTexto = Format(gFunMostra(rsTmp, "VlrIPI", 0), "#,##0.00")
                                    vRect.Y = meLinY
                                    vRect.X = mePrtEsq + mnPrtIniAIc - 0.1 * gCen2Pix_PDF
                                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                                End If

                                vRect.Y = meLinY
                                ' With no ICMS decimals the rate moves 0.1 cm left like the other
                                ' values. With decimals it ends on the column line.
                                If gParNfeDecICMS = 0 Then
                                    msTexto = Format(gFunMostra(rsTmp, "PerIcms", 0), "0")
                                    vRect.X = mePrtEsq + mnPrtIniAIp - 0.1 * gCen2Pix_PDF
                                Else
                                    msTexto = Format(gFunMostra(rsTmp, "PerIcms", 0), "0." & gFunString("0", gParNfeDecICMS))
                                    vRect.X = mePrtEsq + mnPrtIniAIp
                                End If
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                ' The IPI rate ends 0.1 cm left of the grid's 20.1 cm right edge
                                ' and is printed only when a rate is set.
                                If gFunMostra(rsTmp, "PerIPI", 0) <> 0 Then
                                    msTexto = Format(gFunMostra(rsTmp, "PerIPI", 0), "0.00")
                                    vRect.Y = meLinY
                                    vRect.X = mePrtEsq + 20.1 * gCen2Pix_PDF - 0.1 * gCen2Pix_PDF
                                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                                End If
                            End If

                            ' Semi-transparent black (alpha 96 of 255), 0.5 wide, used for the row
                            ' grid.
                            vPen = New XPen(XColor.FromArgb(96, 0, 0, 0), 0.5)
                            ' Vertical grid lines run from 0.1 cm above the row to 0.3 cm below
                            ' its bottom, one at each column start from the description on.
                            meLinTopo = meLinY - 0.1 * gCen2Pix_PDF
                            meLinBase = meFimY + 0.3 * gCen2Pix_PDF

                            ' Thirteen vertical lines are drawn, one at each column start from the
                            ' description to the IPI rate. None is drawn at 0.25 cm or at 20.1 cm.
                            mePrtX1 = mePrtEsq + mnPrtIniVDe
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniCFi
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniCst
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniCfo
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniUND
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniQtd
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniVUn
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniVTo
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniBIc
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniIcm
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniVIP
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniAIc
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)
                            mePrtX1 = mePrtEsq + mnPrtIniAIp
                            vGraph.DrawLine(vPen, mePrtX1, meLinTopo, mePrtX1, meLinBase)

                            ' Extra 6-point line below the row. ST details appear only when
                            ' mnFlaPrtDadAdic is on and the item has ST. FCP details appear
                            ' whenever any FCP rate is set. The same test adds the 0.4 cm to the
                            ' fit check above and to the layout estimate.
                            If (mnFlaPrtDadAdic <> 0 And gFunMostra(rsTmp, "VlrIcmsSub", 0) <> 0) Or (gFunMostra(rsTmp, "pFCP", 0) <> 0 Or gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "pFCPUFDest", 0) <> 0) Then
                                msTexto = ""
                                vFonte = New XFont(msFonte, 6, XFontStyle.Regular)

                                ' The ST text is assembled first. The FCP text is appended right
                                ' after it with no separator.
                                If mnFlaPrtDadAdic <> 0 And gFunMostra(rsTmp, "VlrIcmsSub", 0) <> 0 Then
                                    ' The ICMS-ST rate shown is the note-level AliICMSNF, the same
                                    ' for every item.
                                    msTexto = "Dados Adicionais: MVA: " & Format(gFunMostra(rsTmp, "VlrMVA", 0), "0.00") & "% Valor Base ST: R$" & Format(gFunMostra(rsTmp, "VlrBaseSub", 0), "#,##0.00") & " ICMS-ST(%) " & Format(meAliIcmsNF, "0.00") & "% Valor ICMS ST: R$" & Format(gFunMostra(rsTmp, "VlrIcmsSub", 0), "#,##0.00")
                                End If

                                If gFunMostra(rsTmp, "pFCP", 0) <> 0 Or gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "vFCPST", 0) <> 0 Or gFunMostra(rsTmp, "pFCPUFDest", 0) <> 0 Or gFunMostra(rsTmp, "vFCPUFDest", 0) <> 0 Then
                                    ' Destination-state FCP takes precedence. Ordinary FCP and
                                    ' FCP-ST print only when it is zero.
                                    If gFunMostra(rsTmp, "pFCPUFDest", 0) <> 0 Or gFunMostra(rsTmp, "vFCPUFDest", 0) <> 0 Then
                                        msTexto = msTexto & "FCP-UF Dest: " & Format(gFunMostra(rsTmp, "pFCPUFDest", 0), "0.00") & "% R$" & Format(gFunMostra(rsTmp, "vFCPUFDest", 0), "0.00")
                                    Else
                                        If gFunMostra(rsTmp, "pFCP", 0) <> 0 Or gFunMostra(rsTmp, "vFCP", 0) <> 0 Then
                                            msTexto = msTexto & "FCP: " & Format(gFunMostra(rsTmp, "pFCP", 0), "0.00") & "% R$" & Format(gFunMostra(rsTmp, "vFCP", 0), "0.00")
                                        End If
                                        If gFunMostra(rsTmp, "pFCPST", 0) <> 0 Or gFunMostra(rsTmp, "vFCPST", 0) <> 0 Then
                                            msTexto = msTexto & "FCP-ST: " & Format(gFunMostra(rsTmp, "pFCPST", 0), "0.00") & "% R$" & Format(gFunMostra(rsTmp, "vFCPST", 0), "0.00")
                                        End If
                                    End If
                                End If

                                ' The detail line starts 0.37 cm below the row bottom at the code
                                ' column's x. It is 12.73 cm wide, in 6-point.
                                vRect.Y = meFimY + 0.37 * gCen2Pix_PDF
                                vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 12.73 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                ' Separator between the row and its detail line. The row bottom
                                ' then moves 0.4 cm down to include the detail line.
                                meLinY = meFimY + 0.3 * gCen2Pix_PDF
                                mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                                mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                                vGraph.DrawLine(vPen, mePrtX1, meLinY, mePrtX2, meLinY)
                                ' The row bottom moves down by the detail line's 0.4 cm, matching
                                ' the space the fit test and the layout estimate reserved.
                                meFimY = meFimY + 0.4 * gCen2Pix_PDF

                                ' The font is restored to 7 points for the next row's text.
                                vFonte = New XFont(msFonte, 7, XFontStyle.Regular)
                            End If

                            ' Row separator 0.3 cm below the row bottom. The next row starts 0.4
                            ' cm below that bottom, the same step the layout pass used.
                            meLinY = meFimY + 0.3 * gCen2Pix_PDF
                            mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                            mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                            vGraph.DrawLine(vPen, mePrtX1, meLinY, mePrtX2, meLinY)
                            meLinY = meFimY + 0.4 * gCen2Pix_PDF
                        End While
                    End If

                    ' All regular items are now placed. From here on, calls read only items with
                    ' SeqOrdDoc of 10000 or more. This keeps complement rows and observations that
                    ' spill onto another page from repeating the regular items.
                    mnSeqOrdImp = "10000"

                    ' Complement rows print after the regular items, on whichever page they reach.
                    ' Each call resumes them from msDescComp.
                    If mnFlaComp = 1 Or mnFlaComp = 2 Then
                        msSQL = ""
                        msSQL = msSQL & "SELECT  "
                        msSQL = msSQL & "    StCadPro.CodPrd AS CodMat, "
                        msSQL = msSQL & "    StCadPro.CodInt , "
                        msSQL = msSQL & "    StCadPro.Descricao  AS Descricao, "
                        msSQL = msSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt, "
                        msSQL = msSQL & "    StCadPro.SitTrib AS SitTrib, "
                        msSQL = msSQL & "    StCadPro.UN,  "
                        msSQL = msSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) AS Qtde,  "
                        msSQL = msSQL & "    ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrUnit, "
                        msSQL = msSQL & "    ROUND(SUM(StMovItemVda.Qtde),1) * ROUND(MAX(StMovItemVda.VlrUnit),3) AS VlrTotal, "
                        msSQL = msSQL & "    0        AS PerIcms, "
                        msSQL = msSQL & "    0        AS PerIPI, "
                        msSQL = msSQL & "    0        AS vlrMVA, "
                        msSQL = msSQL & "    0        AS vlrBase, "
                        msSQL = msSQL & "    0        AS vlrICMS, "
                        msSQL = msSQL & "    0        AS vlrBaseSub, "
                        msSQL = msSQL & "    0        AS vlrICMSSub, "
                        msSQL = msSQL & "    0        AS vlrBaseSubCpa, "
                        msSQL = msSQL & "    0        AS vlrICMSSubCpa, "
                        msSQL = msSQL & "    0        AS vlrDesconto, "
                        msSQL = msSQL & "    0        AS vlrFrete, "
                        msSQL = msSQL & "    0        AS vlrSeguro, "
                        msSQL = msSQL & "    0        AS vlrOutro, "
                        msSQL = msSQL & "    0        AS FlaNaoTot, "
                        If mnFlaComp = 2 Then
                            msSQL = msSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOprNot,"
                            msSQL = msSQL & "    MAX(stMovNotaVda.CfoOpr)   AS CfoOpr, "
                        Else
                            msSQL = msSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOprNot,"
                            msSQL = msSQL & "    substring(MAX(stMovNotaVda.CfoOpr),1,1) + '902'   AS CfoOpr, "
                        End If
                        msSQL = msSQL & "    0         AS VlrTotalIPI "
                        msSQL = msSQL & " FROM  "
                        msSQL = msSQL & "    stMovNotaVda  "
                        msSQL = msSQL & "    LEFT JOIN StMovItemVda "
                        msSQL = msSQL & "      ON StMovItemVda.TipMov =  'VEND' AND "
                        msSQL = msSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                        msSQL = msSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                        msSQL = msSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                        msSQL = msSQL & "    LEFT JOIN StCadPro "
                        msSQL = msSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                        msSQL = msSQL & "    LEFT JOIN SysClasFiscal "
                        msSQL = msSQL & "      ON SysClasFiscal.CodClas = StCadPro.ClasFis "
                        msSQL = msSQL & " WHERE  "
                        msSQL = msSQL & "     stMovNotaVda.SeqReg =  " & Trim(CStr(mnSeqRegImp)) & " AND "
                        ' Complement rows resume by description followed by code, the same key the
                        ' query orders by. The >= brings back the row that did not fit on the
                        ' previous page.
                        msSQL = msSQL & "     RTRIM(StCadPro.Descricao) + RTRIM(StCadPro.CodPrd) >= '" & Replace(Trim(msDescComp), "'", "''") & "' AND "
                        msSQL = msSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                        msSQL = msSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) <> 0 AND  "
                        msSQL = msSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                        msSQL = msSQL & "GROUP BY "
                        msSQL = msSQL & "     StCadPro.CodPrd, "
                        msSQL = msSQL & "     StCadPro.CodInt, "
                        msSQL = msSQL & "     StCadPro.Descricao, "
                        msSQL = msSQL & "     SysClasFiscal.CodClasExt, "
                        msSQL = msSQL & "     StCadPro.SitTrib, "
                        msSQL = msSQL & "     StCadPro.UN "
                        msSQL = msSQL & "ORDER BY "
                        msSQL = msSQL & "     StCadPro.Descricao, "
                        ' They are ordered by description, then code, which is the same order as
                        ' the resume key compared above.
                        msSQL = msSQL & "     StCadPro.CodPrd "

                        If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                            ' On page 1, complement rows follow the regular items below a
                            ' separator line. On later pages they start at the top of the product
                            ' box.
                            If mnIndPag = 1 Then
                                meLinY = meLinY + 0.3 * gCen2Pix_PDF
                                mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                                mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                                Dim vPenSep As New XPen(XColor.FromArgb(96, 0, 0, 0), 0.5)
                                vGraph.DrawLine(vPenSep, mePrtX1, meLinY, mePrtX2, meLinY)
                                meLinY = meLinY + 0.1 * gCen2Pix_PDF
                            Else
                                meLinY = mnPrtTopo + mnTopQuadProd2 * gCen2Pix_PDF
                            End If

                            vFonte = New XFont(msFonte, 7, XFontStyle.Regular)
                            While rsTmp.Read()
                                ' The resume key is stored before the fit test, so if this row
                                ' does not fit, the next call begins with it.
                                msDescComp = Trim(CStr(gFunMostra(rsTmp, "Descricao", ""))) & Trim(CStr(gFunMostra(rsTmp, "CodMat", "")))

                                If mnCodMatInt = 0 Then
                                    msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                                Else
                                    msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                                End If

                                meAltura = meLinY
                                If gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) > gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False) Then
                                    meAltura += gfunGetHeight_PDF(CStr(gFunMostra(rsTmp, "Descricao", "")), CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                                Else
                                    meAltura += gfunGetHeight_PDF(msTexto, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                                End If

                                ' Only the row height is tested, because complement rows have no
                                ' detail line.
                                If meAltura > mnPrtTopo + mnBotQuadProd * gCen2Pix_PDF Then
                                    rsTmp.Close()
                                    Return True
                                End If

                                If mnCodMatInt = 0 Then
                                    msTexto = CStr(gFunMostra(rsTmp, "CodMat", ""))
                                Else
                                    msTexto = CStr(gFunMostra(rsTmp, "CodInt", ""))
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, mnPrtLarCod, vFonte, XBrushes.Black, "L", vGraph, False)
                                meFimY = vRect.Y

                                Debug.Print("<IMPRIME>vY:" & Trim(CStr(meLinY)) & " vHeight:" & Trim(CStr(meFimY)) & " Codigo:" & msTexto)

                                msTexto = CStr(gFunMostra(rsTmp, "Descricao", ""))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniVDe + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, mnPrtLarVDe, vFonte, XBrushes.Black, "L", vGraph, False)
                                If meFimY < vRect.Y Then
                                    meFimY = vRect.Y
                                End If

                                msTexto = CStr(gFunMostra(rsTmp, "CodClasExt", ""))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniCFi + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                ' A blank product SitTrib prints as 0400 in complement rows.
                                If gFunMostra(rsTmp, "SitTrib", "") = "" Then
                                    msTexto = "0400"
                                Else
                                    msTexto = CStr(gFunMostra(rsTmp, "SitTrib", ""))
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniCst + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                ' The CFOP comes from the query: the note CFOP, or its first digit
                                ' followed by '902' for mnFlaComp = 1.
                                msTexto = Mid(CStr(gFunMostra(rsTmp, "CfoOpr", "")), 1, 4)
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniCfo + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                msTexto = CStr(gFunMostra(rsTmp, "UN", ""))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniUND + 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 15.2 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                                Dim mnDecQtdeCmp As Integer = gFunCheckDec(CDec(gFunMostra(rsTmp, "Qtde", 0)), 4, mnQtdDecQtde)
                                If mnDecQtdeCmp <> 0 Then
                                    msTexto = Trim(Format(gFunMostra(rsTmp, "Qtde", 0), "0." & gFunString("0", mnDecQtdeCmp)))
                                Else
                                    msTexto = Trim(Format(gFunMostra(rsTmp, "Qtde", 0), "0"))
                                End If
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniVUn - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                Dim mnDecVUnCmp As Integer = gFunCheckDec(CDec(gFunMostra(rsTmp, "VlrUnit", 0)), 10, gParNfeDecVlrUnit)
                                msTexto = Trim(Format(gFunMostra(rsTmp, "VlrUnit", 0), "#,##0." & gFunString("0", mnDecVUnCmp)))
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniVTo - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                msTexto = Format(gFunMostra(rsTmp, "VlrTotal", 0), "#,##0.00")
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniBIc - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                msTexto = Format(gFunMostra(rsTmp, "vlrBase", 0), "#,##0.00")
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniIcm - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                ' Rate and base are fixed at 0 in these rows, so this prints 0.00.
                                msTexto = Format(Math.Round(gFunMostra(rsTmp, "vlrBase", 0) * gFunMostra(rsTmp, "PerIcms", 0) / 100, 2), "#,##0.00")
                                vRect.Y = meLinY
                                vRect.X = mePrtEsq + mnPrtIniVIP - 0.1 * gCen2Pix_PDF
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                If gFunMostra(rsTmp, "PerIPI", 0) <> 0 Then
                                    msTexto = Format(Math.Round(gFunMostra(rsTmp, "VlrTotalIPI", 0), 2), "#,##0.00")
                                    vRect.Y = meLinY
                                    vRect.X = mePrtEsq + mnPrtIniAIc - 0.1 * gCen2Pix_PDF
                                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                                End If

                                vRect.Y = meLinY
                                If gParNfeDecICMS = 0 Then
                                    msTexto = Format(gFunMostra(rsTmp, "PerIcms", 0), "0")
                                    vRect.X = mePrtEsq + mnPrtIniAIp - 0.1 * gCen2Pix_PDF
                                Else
                                    msTexto = Format(gFunMostra(rsTmp, "PerIcms", 0), "0." & gFunString("0", gParNfeDecICMS))
                                    vRect.X = mePrtEsq + mnPrtIniAIp
                                End If
                                gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)

                                If gFunMostra(rsTmp, "PerIPI", 0) <> 0 Then
                                    msTexto = Format(gFunMostra(rsTmp, "PerIPI", 0), "0.00")
                                    vRect.Y = meLinY
                                    vRect.X = mePrtEsq + 20.1 * gCen2Pix_PDF - 0.1 * gCen2Pix_PDF
                                    gfunPrintTexto_PDF(msTexto, vRect, 0, vFonte, XBrushes.Black, "R", vGraph, False)
                                End If

                                ' A separator is drawn below each complement row with the same pen
                                ' settings as the item grid. No vertical lines are drawn for these
                                ' rows.
                                Dim vPenCmp As New XPen(XColor.FromArgb(96, 0, 0, 0), 0.5)
                                meLinY = meFimY + 0.3 * gCen2Pix_PDF
                                mePrtX1 = mePrtEsq + 0.25 * gCen2Pix_PDF
                                mePrtX2 = mePrtEsq + 20.1 * gCen2Pix_PDF
                                vGraph.DrawLine(vPenCmp, mePrtX1, meLinY, mePrtX2, meLinY)
                                meLinY = meFimY + 0.4 * gCen2Pix_PDF
                            End While
                            ' Every grouped row is printed: the key moves past the last one, so notes that
                            ' go to the next page do not bring that row back.
                            msDescComp = msDescComp & ChrW(255)
                            rsTmp.Close()
                        End If
                    End If

                    ' Observations print in the description column after the last row. If they
                    ' would pass the point 0.3 cm above the box bottom, the call returns True and
                    ' they are tried again on the next page.
                    If msObsCorpo <> "" Then
                        meAltura = meLinY
                        ' vFonte is back at 7 points here, the size the layout estimate used for
                        ' the observation height.
                        meAltura += gfunGetHeight_PDF(msObsCorpo, CInt(mnPrtLarVDe), vFonte, XBrushes.Black, "L", vGraph, False)
                        If meAltura > mnPrtTopo + (mnBotQuadProd - 0.3) * gCen2Pix_PDF Then
                            rsTmp.Close()
                            Return True
                        End If

                        msTexto = msObsCorpo
                        vRect.Y = meLinY
                        vRect.X = mePrtEsq + mnPrtIniVDe + 0.1 * gCen2Pix_PDF
                        ' The observations wrap at the description column width, in the same x
                        ' position as the item descriptions.
                        gfunPrintTexto_PDF(msTexto, vRect, mnPrtLarVDe, vFonte, XBrushes.Black, "L", vGraph, False)
                    End If
                    rsTmp.Close()
                End If

                ' Items are done. If correction letters exist, the following calls print them, one
                ' per page.
                If mnTemCCe Then
                    ' The flag sends the next call to the correction-letter branch and to the mask
                    ' variant for those pages. mnIndPag keeps counting, so the page counter
                    ' continues.
                    mnFlaImpCCe = True
                    Return True
                End If

            Else
                ' Reads the next authorised correction letter after mnSeqEvento, and flags whether
                ' another one follows it.
                msSQL = ""
                msSQL = msSQL & "SELECT "
                msSQL = msSQL & "   A.*, "
                msSQL = msSQL & "   CASE "
                ' ProxEvento is 1 when a later authorised letter exists for the note. That decides
                ' whether this page is the note's last.
                msSQL = msSQL & "      WHEN EXISTS (SELECT * FROM StMovNotaVdaEvento Y  "
                msSQL = msSQL & "                   WHERE "
                msSQL = msSQL & "                       Y.SeqRegNFe = " & Trim(CStr(mnSeqRegImp)) & " AND "
                msSQL = msSQL & "                       Y.nSeqEvento > A.nSeqEvento AND "
                msSQL = msSQL & "                       Y.tpEvento = '110110' AND "
                msSQL = msSQL & "                       Y.FlaOK = 1) THEN 1 "
                msSQL = msSQL & "     ELSE 0 "
                msSQL = msSQL & "  END as ProxEvento "
                msSQL = msSQL & "FROM "
                msSQL = msSQL & "   StMovNotaVdaEvento A "
                msSQL = msSQL & "WHERE "
                msSQL = msSQL & "   A.SeqRegNFe = " & Trim(CStr(mnSeqRegImp)) & " AND "
                ' Only letters with a sequence above mnSeqEvento are read. With the ORDER BY, the
                ' first row is the next letter to print.
                msSQL = msSQL & "   A.nSeqEvento > " & Trim(CStr(mnSeqEvento)) & " AND "
                msSQL = msSQL & "   A.tpEvento = '110110' AND "
                msSQL = msSQL & "   A.FlaOK = 1 "
                msSQL = msSQL & "ORDER BY A.nSeqEvento "

                If gSubOpenDynaset(gDbSys, msSQL, rsTmp) Then
                    If rsTmp.Read() Then
                        ' Stored so the next call reads the letter after this one.
                        mnSeqEvento = CInt(gFunMostra(rsTmp, "nSeqEvento", 99999))

                        vFonte = New XFont(msFonte, 8, XFontStyle.Bold)
                        ' The heading shows the event code, the sequence and the event time.
                        ' gFunMostra receives Now as the fallback value for dhEvento.
                        msTexto = "110110-" & Trim(CStr(gFunMostra(rsTmp, "nSeqEvento", 0))) & " - Carta de Correção - " & Format(gFunMostra(rsTmp, "dhEvento", Now), "dd/MM/yyyy HH:mm.ss")
                        vRect.Y = mnPrtTopo + 9.78 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 8 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                        ' The protocol, registration time and reason are centred in a 12 cm box to
                        ' the right of the heading.
                        msTexto = Trim(CStr(gFunMostra(rsTmp, "nProt", ""))) + " - " + Format(gFunMostra(rsTmp, "dhRegEvento", ""), "dd/MM/yyyy HH:mm.ss") + " - " + gFunMostra(rsTmp, "xMotivo", "")
                        vRect.X = mePrtEsq + 7.78 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 12 * gCen2Pix_PDF, vFonte, XBrushes.Black, "C", vGraph, False)

                        ' Fixed explanatory text for every correction-letter page. The event's own
                        ' correction text follows at 14.07 cm.
                        msTexto = "A Carta de Correcao e disciplinada pelo paragrafo 1o-A do art. 7o do Convenio S/N, de 15 de dezembro de 1970 e pode ser utilizada para regularizacao de erro ocorrido na emissao de documento fiscal, desde que o erro nao esteja relacionado com: "
                        vRect.Y = mnPrtTopo + 10.75 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        ' The fixed paragraphs are each 19.5 cm wide and stacked at set heights
                        ' between 10.75 and 12.95 cm.
                        gfunPrintTexto_PDF(msTexto, vRect, 19.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                        msTexto = "I - as variaveis que determinam o valor do imposto tais como: base de calculo, aliquota, diferenca de preco, quantidade, valor da operacao ou da prestacao; "
                        vRect.Y = mnPrtTopo + 11.55 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 19.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                        msTexto = "II - a correcao de dados cadastrais que implique mudanca do remetente ou do destinatario; "
                        vRect.Y = mnPrtTopo + 12.35 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 19.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                        msTexto = "III - a data de emissao ou de saida."
                        vRect.Y = mnPrtTopo + 12.95 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 19.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                        ' The event's own correction text is drawn 19.5 cm wide, below the fixed
                        ' paragraphs.
                        msTexto = CStr(gFunMostra(rsTmp, "xCorrecao", ""))
                        vRect.Y = mnPrtTopo + 14.07 * gCen2Pix_PDF
                        vRect.X = mePrtEsq + 0.28 * gCen2Pix_PDF
                        gfunPrintTexto_PDF(msTexto, vRect, 19.5 * gCen2Pix_PDF, vFonte, XBrushes.Black, "L", vGraph, False)

                        ' Another letter follows, so one more page is needed. Otherwise the call
                        ' falls through to False and the note is finished.
                        If gFunMostra(rsTmp, "ProxEvento", 0) = 1 Then
                            rsTmp.Close()
                            Return True
                        End If
                    End If
                    ' When no further letter follows, or no row was read, the reader is closed and
                    ' the call falls through to False.
                    rsTmp.Close()
                End If
            End If
        End If

        ' Nothing is left to print for this note.
        Return False

    End Function

End Class
