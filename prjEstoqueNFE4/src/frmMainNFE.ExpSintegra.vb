Imports NorreRen
Imports BarcodeLib
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class frmMainNFE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass. The output file is opened only after both dialogs succeed
    ''' and is closed at the very end, so lines appear in exactly the order the sections below run.
    ''' Each section reuses rsRegDoc on cnLocal and closes it before the next query, because a
    ''' SqlConnection serves one open reader at a time unless multiple active result sets are
    ''' enabled. For that reason the per-note item reader of the 54 section uses cnIte instead.
    ''' </summary>
    Private Sub mnuAdmExpSint_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdmExpSint.Click
        Dim xSQL As String
        Dim x As String
        Dim rsRegDoc As SqlDataReader = Nothing
        Dim rsMovItemVendUC As SqlDataReader = Nothing
        Dim xCodCgcCpf As String
        Dim xCodReg As String
        Dim xNumTel As String
        Dim xDtaEnt As Date
        Dim xDtaFin As Date
        Dim xFilImp As String
        Dim xFnum As Integer
        ' SeqReg of the current outer note row in the 51 and 54 sections; in the 54 section it is
        ' spliced into the per-note item query as a numeric literal.
        Dim xSeqRegEnt As Integer
        ' CodMov of the note whose rows are being read in the first 50 pass. When a row brings a
        ' different CodMov, the apportioning state below restarts for that note. Starting at 0
        ' makes the first row count as a new note unless a note has CodMov 0.
        Dim xCodigoNota As Integer
        Dim xValorBaseICM As Decimal
        Dim xValorTotBaseIcms As Decimal
        ' Running sum of the ICMS base already handed to earlier rows of the current note, and to
        ' earlier items in the 54 section. The last row can then take the remainder instead of a
        ' rounded share, so the parts add up exactly to the note's base.
        Dim xVlrBaseICMUltItem As Decimal
        Dim xValorICMS As Decimal
        Dim xValorTotIcms As Decimal
        Dim xVlrICMSUltItem As Decimal
        Dim xVlrTotal As Decimal
        Dim xVlrTotalPro As Decimal
        ' Running sum of apportioned note totals for the current note in the first 50 pass. The
        ' last group of the note receives VlrTotal minus this sum.
        Dim xVlrTotalProUlt As Decimal
        ' QtdItemTot is the item count of the whole note, and xQtdItem is the count reached so far
        ' across its grouped rows. When the two meet, the current row is the note's last group.
        Dim xQtdItemTot As Integer
        Dim xQtdItem As Integer
        Dim xVlrDesc As Decimal
        Dim xVlrDespAcesTot As Decimal
        ' Discount already handed out to earlier items of the current note in the 54 section. The
        ' last item receives the note discount minus this sum.
        Dim xVlrDespAces As Decimal
        Dim xVlrTotalProd As Decimal
        Dim xSeqIte As Integer
        Dim xVlrSubsTrib As Decimal
        Dim xValorBaseICMSSub As Decimal
        Dim xVlrBaseICMSSub As Decimal
        ' Per-record-type line counters. Each detail section adds one after every PrintLine. The
        ' closing 90 line lists every non-zero counter and their grand total.
        Dim tot50 As Integer
        Dim tot51 As Integer
        Dim tot53 As Integer
        Dim tot54 As Integer
        Dim tot70 As Integer
        Dim tot75 As Integer
        Dim cnLocal As SqlConnection = New SqlConnection
        ' Second connection reserved for the item query that runs inside the 54 loop, while
        ' rsRegDoc still keeps cnLocal busy with the note rows.
        Dim cnIte As SqlConnection

        Try
            ' If a connection cannot be opened, the error text is shown and the handler returns
            ' before any dialog appears or any file is created.
            cnLocal = New SqlConnection(gConnectSys)
            cnLocal.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        cnIte = New SqlConnection
        Try
            ' Opened up front with the same connection string as cnLocal, so a failure here also
            ' stops the export before the period is asked for.
            cnIte = New SqlConnection(gConnectSys)
            cnIte.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' informa período 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        frmGENPeriodo.ShowDialog()
        ' Cancelling the period dialog ends the handler. The two chosen dates become inclusive
        ' DtaEnt bounds in every query and are also written into the 10 and 75 lines.
        If frmGENPeriodo.mnCancel Then Exit Sub
        xDtaEnt = frmGENPeriodo.txtDtaInicial.Value
        xDtaFin = frmGENPeriodo.txtDtaFinal.Value

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' informa caminho do arquivo de exportação
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        SaveFileDialog1.Filter = "Arquivo de exportação|*.*"
        SaveFileDialog1.DefaultExt = "*.*"
        ' The suggested name is SINT, then gDataCorrente in yyyyMMdd form, then .TXT. A cancelled
        ' dialog or an empty name ends the handler before the file is opened, so no partial file
        ' is left behind.
        SaveFileDialog1.FileName = "SINT" & Format(gDataCorrente, "yyyyMMdd") & ".TXT"
        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK OrElse SaveFileDialog1.FileName = "" Then
            MsgBox("Operação cancelada")
            Exit Sub
        End If

        xFilImp = SaveFileDialog1.FileName

        ' FreeFile supplies an unused file number. OpenMode.Output creates the file or truncates
        ' an existing one. Every later PrintLine writes to this number until FileClose at the end.
        xFnum = FreeFile()
        FileOpen(xFnum, xFilImp, OpenMode.Output)

        '*****************************************************************************'
        'Empresa
        '*****************************************************************************'
        xSQL = "SELECT * FROM SysEmpresa"
        ' The company identifiers are kept in xCodCgcCpf and xCodReg because the closing 90 line
        ' repeats them. If SysEmpresa returns no row, neither the 10 nor the 11 line is written
        ' and the two variables stay unassigned.
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            If rsRegDoc.Read = True Then
                xCodCgcCpf = gFunMostra(rsRegDoc, "DocCGC", "")
                xCodReg = gFunMostra(rsRegDoc, "DocIES", "")
                x = ""
                x += "10"
                ' Fields are concatenated with no separator, so each width argument fixes the
                ' column position of everything after it. Changing one width shifts the rest of
                ' the line.
                x += gFunFormataCampoImp(xCodCgcCpf, 14, 2)
                x += gFunFormataCampoImp(xCodReg, 14, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "RazSoc", ""), 35, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndCid", ""), 30, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndUFE", ""), 2, 1)
                ' The fax number passes through gFunRetornaNumero before being fitted into a
                ' 10-wide field. The same helper feeds the number and phone fields of the 11 line.
                xNumTel = gFunRetornaNumero(gFunMostra(rsRegDoc, "NumFaxEmp", ""))
                x += gFunFormataCampoImp(xNumTel, 10, 1)
                x += Format(xDtaEnt, "yyyyMMdd")
                x += Format(xDtaFin, "yyyyMMdd")
                x += "3"
                x += "3" ' Operaçao
                x += "1" ' Perfil
                PrintLine(xFnum, x)
                x = ""
                x += "11"
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndNom", ""), 34, 1)
                xNumTel = gFunRetornaNumero(gFunMostra(rsRegDoc, "EndNum", ""))
                ' The street number is left-padded with zeros to 5 characters before formatting;
                ' for example, 12 becomes 00012. The value must stay within 5 characters, because
                ' a longer one gives New String a negative count, which it rejects with an
                ' exception.
                x += gFunFormataCampoImp(New String("0", 5 - Len(xNumTel)) & xNumTel, 5, 0)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndCpl", ""), 22, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndBai", ""), 15, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndCEP", ""), 8, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "Contato", ""), 28, 1)
                xNumTel = gFunRetornaNumero(gFunMostra(rsRegDoc, "NumTelEmp", ""))
                ' The company phone gets the same zero padding, to 12 characters, with the same
                ' length limit.
                x += gFunFormataCampoImp(New String("0", 12 - Len(xNumTel)) & xNumTel, 12, 0)
                PrintLine(xFnum, x)

            End If
            rsRegDoc.Close()
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Tipo 50
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        xSQL = ""
        ' First pass of 50 lines. It yields one row per note, CFOP (first four characters) and
        ' item ICMS rate, built only from items whose VlrBase is NULL. Note totals such as
        ' VlrTotal, VlrBaseICM and VlrICMS come through MAX because they repeat on every joined
        ' item row. The two correlated subqueries give the note's full item count and item total
        ' regardless of the grouping.
        xSQL = xSQL & "SELECT "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   MAX(StCliente.CodCgcCpf) AS CodCgcCpf, "
        xSQL = xSQL & "   MAX(StCliente.CodReg) AS CodReg, "
        xSQL = xSQL & "   MAX(StMovNotaVda.DtaEnt) AS DtaEnt, "
        xSQL = xSQL & "   MAX(StCliente.EndUF) AS EndUF, "
        xSQL = xSQL & "   MAX(StMovNotaVda.CodSerie) AS CodSerie, "
        xSQL = xSQL & "   StMovNotaVda.CodNot , "
        xSQL = xSQL & "   StMovItemVda.PerIcms, "
        xSQL = xSQL & "   SUBSTRING(StMovNotaVda.CfoOpr,1,4) AS CfoOpr, "
        xSQL = xSQL & "   MAX(StMovNotaVda.VlrTotal) AS VlrTotal, "
        xSQL = xSQL & "   MAX(StMovNotaVda.VlrBaseICM) AS VlrBaseICM, "
        xSQL = xSQL & "   MAX(StMovNotaVda.VlrICMS) AS VlrICMS , "
        xSQL = xSQL & "   (SELECT COUNT(*) FROM StMovItemVda Y WHERE "
        ' Items are matched to their note by TipMov: VEND for ordinary notes, and VDAF when
        ' FlaImpFam is 1. The same rule recurs in every item join below. Items with a non-zero
        ' CodMovSeq are left out of both the count and the sum.
        xSQL = xSQL & "      ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND Y.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND Y.TipMov =  'VDAF' )) AND "
        xSQL = xSQL & "        Y.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "        Y.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "        Y.CodMov = stMovNotaVda.CodMov AND "
        xSQL = xSQL & "        COALESCE(Y.CodMovSeq, 0) = 0 ) AS QtdItemTot, "
        xSQL = xSQL & "   COUNT(*) AS QtdItem, "
        xSQL = xSQL & "   SUM(StMovItemVda.VlrTotal) AS VlrTotItem, "
        xSQL = xSQL & "   (SELECT SUM(Y.VlrTotal) FROM StMovItemVda Y WHERE "
        xSQL = xSQL & "      ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND Y.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND Y.TipMov =  'VDAF' )) AND "
        xSQL = xSQL & "       Y.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "       Y.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "       Y.CodMov = stMovNotaVda.CodMov AND "
        xSQL = xSQL & "       COALESCE(Y.CodMovSeq, 0) = 0 ) AS VlrTotalNota, "
        xSQL = xSQL & "   MAX(StMovNotaVda.StatusNFE) AS StatusNFE, "
        xSQL = xSQL & "   MAX(COALESCE(StMovNotaVda.FlaNFe,0)) AS FlaNFe, "
        xSQL = xSQL & "   MAX(StMovNotaVda.FlaCanc) AS FlaCanc "
        xSQL = xSQL & "FROM "
        xSQL = xSQL & "   StMovNotaVda "
        xSQL = xSQL & "   LEFT JOIN StCliente "
        xSQL = xSQL & "      ON StCliente.SeqReg = StMovNotaVda.SeqCli "
        xSQL = xSQL & "    LEFT JOIN StMovItemVda "
        ' The join places the note row beside each of its items. COUNT(*) and SUM(VlrTotal) in the
        ' select list therefore count and sum only the items in the current CFOP/rate group, while
        ' the subqueries above cover the whole note.
        xSQL = xSQL & "      ON ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND StMovItemVda.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND StMovItemVda.TipMov =  'VDAF' )) AND "
        xSQL = xSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
        xSQL = xSQL & "   LEFT JOIN SysNatOperacao "
        xSQL = xSQL & "       ON SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr "
        xSQL = xSQL & "WHERE "
        ' Notes whose CFOP row in SysNatOperacao has FlaServ set, and notes with FlaNFComp set,
        ' are excluded here and in every later note query. The dates are inserted as yyyyMMdd
        ' literals, a form SQL Server reads the same under any language setting.
        xSQL = xSQL & "   COALESCE(SysNatOperacao.FlaServ,0) = 0 AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFComp, 0) = 0 AND "
        ' Only items without a VlrBase of their own enter this pass. Items with VlrBase are
        ' written by the second 50 pass, so each qualifying item feeds exactly one of the two.
        xSQL = xSQL & "   StMovItemVda.VlrBase IS NULL "
        xSQL = xSQL & "GROUP BY  "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot , "
        xSQL = xSQL & "   StMovNotaVda.FlaImpFam , "
        xSQL = xSQL & "   SUBSTRING(StMovNotaVda.CfoOpr,1,4), "
        xSQL = xSQL & "   StMovItemVda.PerIcms  "
        ' Ordering by the grouping keys keeps all groups of one note on consecutive rows. The loop
        ' depends on this, because it detects a new note only when CodMov differs from the
        ' previous row.
        xSQL = xSQL & "ORDER BY  "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot , "
        xSQL = xSQL & "   StMovNotaVda.FlaImpFam , "
        xSQL = xSQL & "   SUBSTRING(StMovNotaVda.CfoOpr,1,4), "
        xSQL = xSQL & "   StMovItemVda.PerIcms  "
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            xCodigoNota = 0
            ' Each row becomes one 50 line. Its amounts are the note's amounts scaled by the share
            ' of the group's item total in the note's item total.
            Do While rsRegDoc.Read

                '*****************************************************************************'
                ' Totalizações do ICMS e Base por nota fiscal
                '*****************************************************************************'
                If xCodigoNota <> gFunMostra(rsRegDoc, "CodMov", 0) Then
                    '*****************************************************************************'
                    ' Armazena o Codigo da nota ' Valores do ICMS e Base
                    '*****************************************************************************'
                    xCodigoNota = gFunMostra(rsRegDoc, "CodMov", 0)

                    ' The full and partial item counts are captured on the first row of a note.
                    ' When a group holds every item of the note, its item total equals the note's
                    ' item total, so the share is 1 and the amounts pass through unchanged.
                    xQtdItemTot = gFunMostra(rsRegDoc, "QtdItemTot", 0)
                    xQtdItem = gFunMostra(rsRegDoc, "QtdItem", 0)

                    xValorICMS = gFunMostra(rsRegDoc, "VlrICMS", 0)
                    xValorBaseICM = gFunMostra(rsRegDoc, "VlrBaseICM", 0)

                    xVlrTotal = gFunMostra(rsRegDoc, "VlrTotal", 0)

                    '*****************************************************************************'
                    ' Calculo do ICMS no rateio para o sistema SINT
                    '*****************************************************************************'
                    If gFunMostra(rsRegDoc, "VlrTotalNota", 0) <> 0 Then
                        ' Share formula example: a note base of 100.00 and an item total of 90.00,
                        ' split into groups of 30.00 and 60.00. The first group gets Round(100 ×
                        ' 30 / 90, 2) = 33.33. A zero note item total skips the division and gives
                        ' zero.
                        xValorTotIcms = Math.Round((gFunMostra(rsRegDoc, "VlrICMS", 0) * gFunMostra(rsRegDoc, "VlrTotItem", 0)) / gFunMostra(rsRegDoc, "VlrTotalNota", 0), 2)
                        xValorTotBaseIcms = Math.Round((gFunMostra(rsRegDoc, "VlrBaseICM", 0) * gFunMostra(rsRegDoc, "VlrTotItem", 0)) / gFunMostra(rsRegDoc, "VlrTotalNota", 0), 2)
                    Else
                        xValorTotIcms = 0
                        xValorTotBaseIcms = 0
                    End If
                    ' The first group's shares seed the running sums. Later rows of the same note
                    ' add to these sums, and the last row subtracts them from the note amounts.
                    xVlrBaseICMUltItem = xValorTotBaseIcms
                    If gFunMostra(rsRegDoc, "VlrTotalNota", 0) <> 0 Then
                        xVlrTotalPro = Math.Round((gFunMostra(rsRegDoc, "VlrTotal", 0) * gFunMostra(rsRegDoc, "VlrTotItem", 0)) / gFunMostra(rsRegDoc, "VlrTotalNota", 0), 2)
                    Else
                        xVlrTotalPro = 0
                    End If
                    xVlrTotalProUlt = xVlrTotalPro
                Else
                    ' A later row of the same note adds its item count. Once the running count
                    ' reaches the note's total item count, this row is treated as the note's last
                    ' group.
                    xQtdItem = xQtdItem + gFunMostra(rsRegDoc, "QtdItem", 0)
                    If xQtdItem = xQtdItemTot Then
                        ' The last group takes the remainder, so the groups add up exactly to the
                        ' note amounts. Continuing the example, the second group's base is 100.00
                        ' − 33.33 = 66.67.
                        xValorTotIcms = xValorICMS - xVlrICMSUltItem
                        xValorTotBaseIcms = xValorBaseICM - xVlrBaseICMUltItem
                        xVlrTotalPro = xVlrTotal - xVlrTotalProUlt
                    Else
                        ' In notes with three or more groups, the middle groups get a rounded
                        ' share, which is then added to the running sums used by the last group.
                        xValorTotIcms = Math.Round((gFunMostra(rsRegDoc, "VlrICM", 0) * gFunMostra(rsRegDoc, "VlrTotItem", 0)) / gFunMostra(rsRegDoc, "VlrTotalNota", 0), 2)
                        xVlrICMSUltItem = xVlrICMSUltItem + xValorTotIcms

                        xValorTotBaseIcms = Math.Round((gFunMostra(rsRegDoc, "VlrBaseICM", 0) * gFunMostra(rsRegDoc, "VlrTotItem", 0)) / gFunMostra(rsRegDoc, "VlrTotalNota", 0), 2)
                        xVlrBaseICMUltItem = xVlrBaseICMUltItem + xValorTotBaseIcms

                        xVlrTotalPro = Math.Round((gFunMostra(rsRegDoc, "VlrTotal", 0) * gFunMostra(rsRegDoc, "VlrTotItem", 0)) / gFunMostra(rsRegDoc, "VlrTotalNota", 0), 2)
                        xVlrTotalProUlt = xVlrTotalProUlt + xVlrTotalPro
                    End If

                End If

                ' The line is assembled field by field. Both 50 passes build it in the same order,
                ' so their lines share one layout.
                x = ""
                x += "50"
                ' CodCgcCpf is left-padded with zeros to 14 characters; for example, an
                ' 11-character value gains three leading zeros. Values longer than 14 make the
                ' padding count negative.
                xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                x += xNumTel

                ' When the registration code is empty after gFunRetornaNumero and Trim, the
                ' literal ISENTO fills the 14-wide field instead. The 51, 53 and second 50
                ' sections use the same rule.
                If Trim(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", ""))) <> "" Then
                    x += gFunFormataCampoImp(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", "")), 14, 1)
                Else
                    x += gFunFormataCampoImp("ISENTO", 14, 1)
                End If
                ' The date field comes from DtaEnt, the same column the period filter uses, so
                ' every written date lies inside the chosen range.
                x += Format(gFunMostra(rsRegDoc, "DtaEnt", ""), "yyyyMMdd")
                ' When the CFOP starts with 3, the state field receives EX instead of the
                ' customer's EndUF.
                If Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 1) = "3" Then
                    x += "EX"
                Else
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndUF", ""), 2, 1)
                End If
                ' FlaNFe equal to 1 selects 55 for the model field. Any other value selects 01,
                ' including a missing flag, which the query coalesces to 0.
                If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                    x += "55"
                Else
                    x += "01"
                End If
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                x += Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4)
                x += "P"
                ' Amounts become integer cents padded to 13 digits; for example, 66.67 becomes
                ' 6667 and then 0000000006667. Math.Round defaults to banker's rounding, so an
                ' exact half cent goes to the even neighbour.
                xNumTel = Trim(Math.Round(xVlrTotalPro * 100, 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                xNumTel = Trim(Math.Round(xValorTotBaseIcms * 100, 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                ' The ICMS field is recomputed from the apportioned base and the rate rather than
                ' taken from the note. Base in currency times the percentage equals cents: 66.67 ×
                ' 12 = 800.04, which rounds to 800, i.e. 8.00.
                xNumTel = Trim(Math.Round(xValorTotBaseIcms * gFunMostra(rsRegDoc, "PerIcms", 0), 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                ' This pass always writes the two following 13-digit fields as zeros.
                x += New String("0", 13)
                x += New String("0", 13)
                ' The rate is written with two implied decimals in 4 digits; for example, 12
                ' becomes 1200 and 7.5 becomes 0750.
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "PerIcms", 0) * 100, 0))
                xNumTel = New String("0", 4 - Len(xNumTel)) & xNumTel
                x += xNumTel
                ' FlaCanc equal to 1 marks the line with S; any other value, including NULL read
                ' through the default, gives N.
                If gFunMostra(rsRegDoc, "FlaCanc", 0) = 1 Then
                    x += "S"
                Else
                    x += "N"
                End If
                PrintLine(xFnum, x)
                ' Contabiliza o total de registros
                tot50 = tot50 + 1

            Loop
            rsRegDoc.Close()
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Tipo 50 de nota com substituição tributária 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        xSQL = ""
        ' Second pass of 50 lines, for items that carry their own VlrBase. No apportioning is
        ' needed here. The query sums item values directly per note, CFOP and rate, and the loop
        ' writes each row as it arrives.
        xSQL = xSQL & "SELECT "
        xSQL = xSQL & "   MAX(StCliente.CodCgcCpf) AS CodCgcCpf, "
        xSQL = xSQL & "   MAX(StCliente.CodReg) AS CodReg, "
        xSQL = xSQL & "   MAX(StMovNotaVda.DtaEnt) AS DtaEnt, "
        xSQL = xSQL & "   MAX(StCliente.EndUF) AS EndUF, "
        xSQL = xSQL & "   MAX(StMovNotaVda.CodSerie) AS CodSerie, "
        xSQL = xSQL & "   StMovNotaVda.CodNot , "
        xSQL = xSQL & "   MAX(COALESCE(StMovNotaVda.FlaNFe,0)) AS FlaNFe, "
        xSQL = xSQL & "   StMovItemVda.PerIcms, "
        ' The CFOP comes from the matched StMovNotaCST row when that row has one, otherwise from
        ' the note. The second WHEN and the ELSE give the same result, so any CodCFOP present
        ' wins. The expression is repeated in GROUP BY and ORDER BY and has to stay identical in
        ' all three places.
        xSQL = xSQL & "   CASE "
        xSQL = xSQL & "      WHEN StMovNotaCST.CodCFOP IS NULL THEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) "
        xSQL = xSQL & "      WHEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) = SUBSTRING(StMovNotaCST.CodCFOP,1,4) THEN SUBSTRING(StMovNotaCST.CodCFOP,1,4)"
        xSQL = xSQL & "      ELSE SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
        xSQL = xSQL & "   END AS CfoOpr, "
        xSQL = xSQL & "   'P' AS Emitente,"
        ' The per-item total with charges is item total + freight + insurance − discount + ICMS ST
        ' + item total × PerIPI / 100. For example, 100 + 5 + 0 − 2 + 10 + 10 (at 10% IPI) =
        ' 123.00. NULL parts count as zero.
        xSQL = xSQL & "   SUM("
        xSQL = xSQL & "       COALESCE(StMovItemVda.VlrTotal,0) + "
        xSQL = xSQL & "       COALESCE(StMovItemVda.VlrFrete,0) + "
        xSQL = xSQL & "       COALESCE(StMovItemVda.VlrSeguro,0) - "
        xSQL = xSQL & "       COALESCE(StMovItemVda.VlrDesconto,0) + "
        xSQL = xSQL & "       COALESCE(StMovItemVda.VlrIcmsSub,0) + "
        xSQL = xSQL & "       (COALESCE(StMovItemVda.VlrTotal,0) * COALESCE(StMovItemVda.PerIPI,0) / 100) "
        xSQL = xSQL & "       ) AS VlrTotal, "
        xSQL = xSQL & "   SUM(StMovItemVda.VlrBase) AS ValorBaseICMS,"
        xSQL = xSQL & "   StMovItemVda.PerIcms, "
        xSQL = xSQL & "   MAX(StMovNotaVda.FlaCanc) AS FlaCanc "
        xSQL = xSQL & "FROM "
        xSQL = xSQL & "   StMovNotaVda "
        xSQL = xSQL & "   LEFT JOIN StCliente "
        xSQL = xSQL & "      ON StCliente.SeqReg = StMovNotaVda.SeqCli "
        xSQL = xSQL & "    LEFT JOIN StMovItemVda "
        xSQL = xSQL & "      ON ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND StMovItemVda.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND StMovItemVda.TipMov =  'VDAF' )) AND "
        xSQL = xSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov   "
        xSQL = xSQL & "   LEFT JOIN SysNatOperacao "
        xSQL = xSQL & "       ON SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr "
        ' The CST key is derived from SitTrib. A three-character value keeps its last two
        ' characters (060 gives 60), a blank one gives 00, 01 gives 10, and anything else gives
        ' 00. If no row matches, CodCFOP stays NULL and the note's CFOP is used.
        xSQL = xSQL & "   LEFT JOIN StMovNotaCST"
        xSQL = xSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
        xSQL = xSQL & "         StMovNotaCST.CodCST = CASE "
        xSQL = xSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
        xSQL = xSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
        xSQL = xSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
        xSQL = xSQL & "                                    ELSE '00' "
        xSQL = xSQL & "                                  END "
        xSQL = xSQL & "WHERE "
        xSQL = xSQL & "   COALESCE(SysNatOperacao.FlaServ,0) = 0 AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFComp, 0) = 0 AND "
        ' This is the complement of the first pass's VlrBase IS NULL, so an item never contributes
        ' to both passes.
        xSQL = xSQL & "   StMovItemVda.VlrBase IS NOT NULL "
        xSQL = xSQL & "GROUP BY  "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot , "
        xSQL = xSQL & "   CASE "
        xSQL = xSQL & "      WHEN StMovNotaCST.CodCFOP IS NULL THEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) "
        xSQL = xSQL & "      WHEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) = SUBSTRING(StMovNotaCST.CodCFOP,1,4) THEN SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
        xSQL = xSQL & "      ELSE SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
        xSQL = xSQL & "   END, "
        xSQL = xSQL & "   StMovItemVda.PerIcms  "
        ' Rows are ordered by note number first. All lines of this pass are written after those of
        ' the first pass, not interleaved with them per note.
        xSQL = xSQL & "ORDER BY  "
        xSQL = xSQL & "   StMovNotaVda.CodNot , "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   CASE "
        xSQL = xSQL & "      WHEN StMovNotaCST.CodCFOP IS NULL THEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) "
        xSQL = xSQL & "      WHEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) = SUBSTRING(StMovNotaCST.CodCFOP,1,4) THEN SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
        xSQL = xSQL & "      ELSE SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
        xSQL = xSQL & "   END, "
        xSQL = xSQL & "   StMovItemVda.PerIcms  "
        ' xCodigoNota is reset here, but this loop writes each grouped row on its own and does not
        ' apportion across rows.
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            xCodigoNota = 0
            Do While rsRegDoc.Read
                x = ""
                x += "50"
                xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                x += xNumTel
                If Trim(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", ""))) <> "" Then
                    x += gFunFormataCampoImp(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", "")), 14, 1)
                Else
                    x += gFunFormataCampoImp("ISENTO", 14, 1)
                End If
                x += Format(gFunMostra(rsRegDoc, "DtaEnt", ""), "yyyyMMdd")
                If Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 1) = "3" Then
                    x += "EX"
                Else
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndUF", ""), 2, 1)
                End If
                If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                    x += "55"
                Else
                    x += "01"
                End If
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                x += Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4)
                x += "P"
                ' All amounts come straight from the sums, in cents. A ValorBaseICMS of 250.00
                ' gives 0000000025000 and, at 18%, an ICMS field of 250 × 18 = 4500.
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrTotal", 0) * 100, 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "ValorBaseICMS", 0) * 100, 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "ValorBaseICMS", 0) * gFunMostra(rsRegDoc, "PerIcms", 0), 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                x += New String("0", 13)
                x += New String("0", 13)
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "PerIcms", 0) * 100, 0))
                xNumTel = New String("0", 4 - Len(xNumTel)) & xNumTel
                x += xNumTel
                If gFunMostra(rsRegDoc, "FlaCanc", 0) = 1 Then
                    x += "S"
                Else
                    x += "N"
                End If
                PrintLine(xFnum, x)
                ' Contabiliza o total de registros
                tot50 = tot50 + 1
            Loop
            rsRegDoc.Close()
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Tipo 51
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        xSQL = ""
        ' Type 51 writes one line per note in the period. There is no item join, so a note appears
        ' once however many items it has. The line is built from the identification columns, CFOP,
        ' VlrTotal, VlrIPI and FlaCanc.
        xSQL = xSQL & "SELECT "
        xSQL = xSQL & "   StMovNotaVda.SeqReg , "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot, "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt, "
        xSQL = xSQL & "   StMovNotaVda.DtaSai, "
        xSQL = xSQL & "   StMovNotaVda.CodSerie, "
        xSQL = xSQL & "   StMovNotaVda.CfoOpr, "
        xSQL = xSQL & "   StMovNotaVda.VlrTotal, "
        xSQL = xSQL & "   StMovNotaVda.VlrBaseICMSSub, "
        xSQL = xSQL & "   StMovNotaVda.VlrICMSSub, "
        xSQL = xSQL & "   StMovNotaVda.VlrBaseICM , "
        xSQL = xSQL & "   StMovNotaVda.VlrICMS , "
        xSQL = xSQL & "   COALESCE(stMovNotaVda.VlrProduto,0) AS ValorTotalProd, "
        '' Campos para serviço
        xSQL = xSQL & "   stMovNotaVda.VlrFrete,"
        xSQL = xSQL & "   stMovNotaVda.VlrServico,"
        xSQL = xSQL & "   stMovNotaVda.VlrSeguro,"
        xSQL = xSQL & "   stMovNotaVda.VlrOutros,"
        xSQL = xSQL & "   stMovNotaVda.VlrDesc,"
        xSQL = xSQL & "   stMovNotaVda.VlrIPI,"
        xSQL = xSQL & "   stMovNotaVda.VlrISS,"
        ' ValorTotalNota is the note's ICMS base when the CFOP row has FlaImp set. Otherwise it is
        ' product − discount + freight + insurance + other + IPI; for example, 100 − 5 + 10 + 0 +
        ' 2 + 3 = 110. NULL parts count as zero.
        xSQL = xSQL & "   CASE"
        xSQL = xSQL & "      WHEN COALESCE(SysNatOperacao.FlaImp,0) = 1 THEN stMovNotaVda.VlrBaseICM"
        xSQL = xSQL & "      ELSE COALESCE(stMovNotaVda.VlrProduto , 0) -"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrDesc , 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrFrete, 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrSeguro, 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrOutros, 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrIPI, 0) "
        xSQL = xSQL & "   END As ValorTotalNota, "
        '' Campos do cliente
        xSQL = xSQL & "   StCliente.CodCgcCpf, "
        xSQL = xSQL & "   StCliente.CodReg, "
        xSQL = xSQL & "   StCliente.RazSoc, "
        xSQL = xSQL & "   StCliente.EndUF, "
        xSQL = xSQL & "   StCliente.EndLog, "
        xSQL = xSQL & "   StCliente.EndNom, "
        xSQL = xSQL & "   StCliente.EndNum, "
        xSQL = xSQL & "   StCliente.EndBai, "
        xSQL = xSQL & "   StCliente.EndCid, "
        xSQL = xSQL & "   StCliente.EndUF, "
        xSQL = xSQL & "   StCliente.EndCEP, "
        xSQL = xSQL & "   StCliente.NumTel, "
        '' Campos do Frete
        xSQL = xSQL & "   stMovNotaVda.FreRazSoc AS FreNom,"
        xSQL = xSQL & "   stMovNotaVda.FreCta,"
        xSQL = xSQL & "   stMovNotaVda.FrePlaca,"
        xSQL = xSQL & "   stMovNotaVda.FreUfPlaca,"
        xSQL = xSQL & "   stMovNotaVda.FreCGCCPF,"
        xSQL = xSQL & "   stMovNotaVda.FreEndNom,"
        xSQL = xSQL & "   stMovNotaVda.FreEndMun,"
        xSQL = xSQL & "   stMovNotaVda.FreEndUf,"
        xSQL = xSQL & "   stMovNotaVda.FreIE,"
        xSQL = xSQL & "   stMovNotaVda.FreQtd,"
        xSQL = xSQL & "   stMovNotaVda.FreEsp,"
        xSQL = xSQL & "   stMovNotaVda.FreMarca,"
        xSQL = xSQL & "   stMovNotaVda.FreNum,"
        xSQL = xSQL & "   stMovNotaVda.PesBru,"
        xSQL = xSQL & "   stMovNotaVda.PesLiq,"
        '' Campos do nome do CFO
        xSQL = xSQL & "   SysNatOperacao.NomCFO, "
        xSQL = xSQL & "   SysNatOperacao.FlaTipICMS, "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaCanc,0) AS FlaCanc "
        xSQL = xSQL & "FROM "
        xSQL = xSQL & "   StMovNotaVda "
        xSQL = xSQL & "   LEFT JOIN StCliente "
        xSQL = xSQL & "       ON StCliente.SeqReg = StMovNotaVda.SeqCli "
        xSQL = xSQL & "   LEFT JOIN SysNatOperacao "
        xSQL = xSQL & "       ON SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr "
        xSQL = xSQL & "WHERE "
        ' The filters match those of the 50 passes, except that no item condition applies, so
        ' notes without qualifying items still produce a 51 line.
        xSQL = xSQL & "   COALESCE(SysNatOperacao.FlaServ,0) = 0 AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFComp, 0) = 0 "
        xSQL = xSQL & "ORDER BY  "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot "
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            Do While rsRegDoc.Read
                xSeqRegEnt = gFunMostra(rsRegDoc, "SeqReg", 0)
                x = ""
                x += "51"
                xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                x += xNumTel
                If Trim(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", ""))) <> "" Then
                    x += gFunFormataCampoImp(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", "")), 14, 1)
                Else
                    x += gFunFormataCampoImp("ISENTO", 14, 1)
                End If
                x += Format(gFunMostra(rsRegDoc, "DtaEnt", ""), "yyyyMMdd")
                If Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 1) = "3" Then
                    x += "EX"
                Else
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndUF", ""), 2, 1)
                End If
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                x += Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4)
                ' Note total and IPI are written as 13-digit cents. The 51 line carries no model
                ' field, unlike the 50, 53 and 54 lines.
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrTotal", 0) * 100, 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrIPI", 0) * 100, 0))
                xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                x += xNumTel
                ' Without IPI, the note total is repeated in the field after the IPI field and the
                ' next field is zero. With IPI, both of those fields are zero. The 20 spaces
                ' follow in either case.
                If gFunMostra(rsRegDoc, "VlrIPI", 0) = 0 Then
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrTotal", 0) * 100, 0))
                    xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                    x += xNumTel
                    x += New String("0", 13)
                    x += Space(20)
                Else
                    x += New String("0", 13)
                    x += New String("0", 13)
                    x += Space(20)
                End If
                ' The query coalesces FlaCanc to 0, so only an explicit 1 produces S.
                If gFunMostra(rsRegDoc, "FlaCanc", 0) = 1 Then
                    x += "S"
                Else
                    x += "N"
                End If
                PrintLine(xFnum, x)
                ' Contabiliza o total de registros
                tot51 = tot51 + 1
            Loop
            rsRegDoc.Close()
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Tipo 53 - NF com substituição tributária
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        xSQL = ""
        ' Type 53 reads one row per note of the period. Only notes with a non-zero VlrBaseICMSSub
        ' are written, and tot53 counts only written lines.
        xSQL = xSQL & "SELECT "
        xSQL = xSQL & "   StCliente.CodCgcCpf, "
        xSQL = xSQL & "   StCliente.CodReg, "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt, "
        xSQL = xSQL & "   StCliente.EndUF, "
        xSQL = xSQL & "   StMovNotaVda.CodSerie, "
        xSQL = xSQL & "   StMovNotaVda.CodNot, "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFe,0) AS FlaNFe, "
        xSQL = xSQL & "   StMovNotaVda.CfoOpr, "
        xSQL = xSQL & "   StMovNotaVda.VlrBaseICMSSub, "
        xSQL = xSQL & "   StMovNotaVda.VlrICMSSub, "
        ' VlrAcess sums freight, insurance and other charges with NULLs as zero. For example, 10 +
        ' 0 + 2.50 = 12.50, written later as 0000000001250.
        xSQL = xSQL & "   COALESCE(stMovNotaVda.VlrFrete,0)+COALESCE(stMovNotaVda.VlrSeguro,0)+COALESCE(stMovNotaVda.VlrOutros,0) AS VlrAcess, "
        xSQL = xSQL & "   StMovNotaVda.FlaCanc "
        xSQL = xSQL & "FROM "
        xSQL = xSQL & "   StMovNotaVda "
        xSQL = xSQL & "   LEFT JOIN StCliente "
        xSQL = xSQL & "      ON StCliente.SeqReg = StMovNotaVda.SeqCli "
        xSQL = xSQL & "   LEFT JOIN SysNatOperacao "
        xSQL = xSQL & "       ON SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr "
        xSQL = xSQL & "WHERE "
        xSQL = xSQL & "   COALESCE(SysNatOperacao.FlaServ,0) = 0 AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFComp, 0) = 0 "
        xSQL = xSQL & "ORDER BY  "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot "
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            xCodigoNota = 0
            Do While rsRegDoc.Read
                If gFunMostra(rsRegDoc, "VlrBaseICMSSub", 0) <> 0 Then
                    x = ""
                    x = x & "53" 'codigo (2)
                    xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                    xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                    x += xNumTel
                    If Trim(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", ""))) <> "" Then
                        x += gFunFormataCampoImp(gFunRetornaNumero(gFunMostra(rsRegDoc, "CodReg", "")), 14, 1)
                    Else
                        x += gFunFormataCampoImp("ISENTO", 14, 1)
                    End If
                    x += Format(gFunMostra(rsRegDoc, "DtaEnt", ""), "yyyyMMdd")
                    ' Unlike the 50 and 51 lines, this state field always takes the customer's
                    ' EndUF, even when the CFOP starts with 3.
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "EndUF", ""), 2, 1)
                    If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                        x += "55"
                    Else
                        x += "01"
                    End If
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                    x += Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4)
                    x += "P"
                    ' The ST base and ST value are taken from the note as a whole, in cents, with
                    ' no apportioning across items.
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrBaseICMSSub", 0) * 100, 0))
                    xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                    x += xNumTel 'Base de cálc. ICMS subtrib. (13)
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrICMSSub", 0) * 100, 0))
                    xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                    x += xNumTel 'Valor do ICMS subtrib. (13)
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrAcess", 0) * 100, 0))
                    xNumTel = New String("0", 13 - Len(xNumTel)) & xNumTel
                    x += xNumTel
                    If gFunMostra(rsRegDoc, "FlaCanc", 0) = 1 Then
                        x += "S"
                    Else
                        x += "N"
                    End If
                    ' Tipo  de registro
                    x += "4"
                    ' Espacos
                    x += Space(29)
                    PrintLine(xFnum, x)
                    tot53 = tot53 + 1
                End If
            Loop
            rsRegDoc.Close()
        End If

        '*****************************************************************************'
        'Busca todas as notas com servico para emitir os CFO's com Serviço
        '*****************************************************************************'
        xSQL = ""
        ' Outer query of the 54 section, returning one row per note. It carries the note totals
        ' used for apportioning (VlrDesc, VlrBaseICM, VlrBaseICMSSub). Its subqueries QtdItens and
        ' VlrTotalProd count and sum the note's items that have CodMovSeq 0 under the TipMov rule.
        xSQL = xSQL & "SELECT "
        xSQL = xSQL & "   StMovNotaVda.SeqReg , "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot, "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFe,0) AS FlaNFe, "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt, "
        xSQL = xSQL & "   StMovNotaVda.DtaSai, "
        xSQL = xSQL & "   StMovNotaVda.CodSerie, "
        xSQL = xSQL & "   StMovNotaVda.CfoOpr, "
        xSQL = xSQL & "   StMovNotaVda.VlrTotal, "
        xSQL = xSQL & "   StMovNotaVda.VlrBaseICMSSub, "
        xSQL = xSQL & "   StMovNotaVda.VlrICMSSub, "
        xSQL = xSQL & "   StMovNotaVda.VlrBaseICM , "
        xSQL = xSQL & "   StMovNotaVda.VlrICMS , "
        xSQL = xSQL & "   COALESCE(stMovNotaVda.VlrProduto,0) AS ValorTotalProd, "
        '' Campos para serviço
        xSQL = xSQL & "   stMovNotaVda.VlrFrete,"
        xSQL = xSQL & "   stMovNotaVda.VlrServico,"
        xSQL = xSQL & "   stMovNotaVda.VlrSeguro,"
        xSQL = xSQL & "   stMovNotaVda.VlrOutros,"
        xSQL = xSQL & "   stMovNotaVda.VlrDesc,"
        xSQL = xSQL & "   stMovNotaVda.VlrIPI,"
        xSQL = xSQL & "   stMovNotaVda.VlrISS,"
        xSQL = xSQL & "   CASE"
        xSQL = xSQL & "      WHEN COALESCE(SysNatOperacao.FlaImp,0) = 1 THEN stMovNotaVda.VlrBaseICM"
        xSQL = xSQL & "      ELSE COALESCE(stMovNotaVda.VlrProduto , 0) -"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrDesc , 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrFrete, 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrSeguro, 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrOutros, 0) +"
        xSQL = xSQL & "           COALESCE(stMovNotaVda.VlrIPI, 0)"
        xSQL = xSQL & "   END As ValorTotalNota, "
        '' Quantidade e total dos itens
        xSQL = xSQL & "   ( "
        xSQL = xSQL & "     SELECT  "
        xSQL = xSQL & "       COUNT(*) "
        xSQL = xSQL & "     FROM  "
        xSQL = xSQL & "       StMovItemVda Y "
        xSQL = xSQL & "     WHERE  "
        xSQL = xSQL & "       ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND Y.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND Y.TipMov =  'VDAF' )) AND "
        xSQL = xSQL & "       Y.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "       Y.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "       Y.CodMov = stMovNotaVda.CodMov AND "
        xSQL = xSQL & "       COALESCE(Y.CodMovSeq, 0) = 0 "
        xSQL = xSQL & "   ) AS QtdItens, "
        xSQL = xSQL & "   ( "
        xSQL = xSQL & "     SELECT  "
        xSQL = xSQL & "        SUM(Y.VlrTotal) "
        xSQL = xSQL & "     FROM  "
        xSQL = xSQL & "        StMovItemVda Y "
        xSQL = xSQL & "     WHERE  "
        xSQL = xSQL & "       ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND Y.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND Y.TipMov =  'VDAF' )) AND "
        xSQL = xSQL & "       Y.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "       Y.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "       Y.CodMov = stMovNotaVda.CodMov AND "
        xSQL = xSQL & "       COALESCE(Y.CodMovSeq, 0) = 0 "
        xSQL = xSQL & "   ) AS VlrTotalProd, "
        '' Campos do cliente
        xSQL = xSQL & "   StCliente.CodCgcCpf, "
        xSQL = xSQL & "   StCliente.CodReg, "
        xSQL = xSQL & "   StCliente.RazSoc, "
        xSQL = xSQL & "   StCliente.EndUF, "
        xSQL = xSQL & "   StCliente.EndLog, "
        xSQL = xSQL & "   StCliente.EndNom, "
        xSQL = xSQL & "   StCliente.EndNum, "
        xSQL = xSQL & "   StCliente.EndBai, "
        xSQL = xSQL & "   StCliente.EndCid, "
        xSQL = xSQL & "   StCliente.EndUF, "
        xSQL = xSQL & "   StCliente.EndCEP, "
        xSQL = xSQL & "   StCliente.NumTel, "
        '' Campos do Frete
        xSQL = xSQL & "   stMovNotaVda.FreRazSoc AS FreNom,"
        xSQL = xSQL & "   stMovNotaVda.FreCta,"
        xSQL = xSQL & "   stMovNotaVda.FrePlaca,"
        xSQL = xSQL & "   stMovNotaVda.FreUfPlaca,"
        xSQL = xSQL & "   stMovNotaVda.FreCGCCPF,"
        xSQL = xSQL & "   stMovNotaVda.FreEndNom,"
        xSQL = xSQL & "   stMovNotaVda.FreEndMun,"
        xSQL = xSQL & "   stMovNotaVda.FreEndUf,"
        xSQL = xSQL & "   stMovNotaVda.FreIE,"
        xSQL = xSQL & "   stMovNotaVda.FreQtd,"
        xSQL = xSQL & "   stMovNotaVda.FreEsp,"
        xSQL = xSQL & "   stMovNotaVda.FreMarca,"
        xSQL = xSQL & "   stMovNotaVda.FreNum,"
        xSQL = xSQL & "   stMovNotaVda.PesBru,"
        xSQL = xSQL & "   stMovNotaVda.PesLiq,"
        '' Campos do nome do CFO
        xSQL = xSQL & "   SysNatOperacao.NomCFO, "
        xSQL = xSQL & "   SysNatOperacao.FlaTipICMS "
        xSQL = xSQL & "FROM "
        xSQL = xSQL & "   StMovNotaVda "
        xSQL = xSQL & "   LEFT JOIN StCliente "
        xSQL = xSQL & "       ON StCliente.SeqReg = StMovNotaVda.SeqCli "
        xSQL = xSQL & "   LEFT JOIN SysNatOperacao "
        xSQL = xSQL & "       ON SysNatOperacao.CodCfo = StMovNotaVda.CfoOpr "
        xSQL = xSQL & "WHERE "
        xSQL = xSQL & "   COALESCE(SysNatOperacao.FlaServ,0) = 0 AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaNFComp, 0) = 0 "
        xSQL = xSQL & "ORDER BY  "
        xSQL = xSQL & "   StMovNotaVda.SeqEmp , "
        xSQL = xSQL & "   StMovNotaVda.CodLoj , "
        xSQL = xSQL & "   StMovNotaVda.CodMov , "
        xSQL = xSQL & "   StMovNotaVda.CodNot "

        '*****************************************************************************'
        'Faz a leitura e gera a saída
        '*****************************************************************************'
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            ' For each note, an item query runs on cnIte, because rsRegDoc keeps cnLocal busy
            ' until the outer loop ends. xSQL can be rebuilt freely because the outer command has
            ' already executed.
            Do While rsRegDoc.Read
                xSeqRegEnt = gFunMostra(rsRegDoc, "SeqReg", 0)
                xSQL = ""
                xSQL = xSQL & "SELECT  "
                xSQL = xSQL & "    StMovItemVda.SeqOrdDoc, "
                xSQL = xSQL & "   CASE "
                xSQL = xSQL & "      WHEN StMovNotaCST.CodCFOP IS NULL THEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) "
                xSQL = xSQL & "      WHEN SUBSTRING(StMovNotaVda.CfoOpr,1,4)  = SUBSTRING(StMovNotaCST.CodCFOP,1,4) THEN SUBSTRING(StMovNotaCST.CodCFOP,1,4)"
                xSQL = xSQL & "      ELSE SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
                xSQL = xSQL & "   END AS CfoOpr, "
                ' Ordinary items take code, description, unit and classification from StCadPro;
                ' ClasFis falls back to the item's own value. The second part of the UNION handles
                ' items coded 9999, which take these values from the item row because that part
                ' has no product join.
                xSQL = xSQL & "    StCadPro.CodPrd AS CodMat, "
                xSQL = xSQL & "    StCadPro.CodInt , "
                xSQL = xSQL & "    StCadPro.Descricao  AS Descricao, "
                xSQL = xSQL & "    COALESCE(StCadPro.ClasFis, StMovItemVda.ClasFis) AS ClasFis, "
                xSQL = xSQL & "    StMovItemVda.SitTrib AS SitTrib, "
                xSQL = xSQL & "    StCadPro.UN,  "
                xSQL = xSQL & "    StMovItemVda.Qtde,  "
                xSQL = xSQL & "    StMovItemVda.VlrUnit, "
                xSQL = xSQL & "    StMovItemVda.VlrTotal, "
                xSQL = xSQL & "    StMovItemVda.VlrBase, "
                ' VlrBaseSub is forced to 0 when the item has no ICMS ST. It can be NULL only when
                ' ICMS ST is present but the item has no base of its own, and only then does the
                ' loop apportion the note's ST base.
                xSQL = xSQL & "    CASE WHEN COALESCE(StMovItemVda.VlrIcmsSub,0) = 0 THEN 0 ELSE StMovItemVda.VlrBaseSub END AS VlrBaseSub, "
                xSQL = xSQL & "    StMovItemVda.VlrIcmsSub, "
                xSQL = xSQL & "    StMovItemVda.PerIcms AS PerIcms, "
                xSQL = xSQL & "    StMovItemVda.PerIPI, "
                xSQL = xSQL & "    ROUND(StMovItemVda.VlrTotal * StMovItemVda.PerIPI / 100 , 2) AS VlrTotalIPI "
                xSQL = xSQL & " FROM  "
                xSQL = xSQL & "    stMovNotaVda  "
                xSQL = xSQL & "    LEFT JOIN StMovItemVda "
                xSQL = xSQL & "      ON ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND StMovItemVda.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND StMovItemVda.TipMov =  'VDAF' )) AND "
                xSQL = xSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                xSQL = xSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                xSQL = xSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                xSQL = xSQL & "    LEFT JOIN StCadPro "
                xSQL = xSQL & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
                xSQL = xSQL & "    LEFT JOIN StMovNotaCST"
                xSQL = xSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                xSQL = xSQL & "         StMovNotaCST.CodCST = CASE "
                ' The same SitTrib-to-CST mapping as in the second 50 pass picks the StMovNotaCST
                ' row whose CodCFOP may replace the note's CFOP.
                xSQL = xSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                xSQL = xSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                xSQL = xSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                xSQL = xSQL & "                                    ELSE '00' "
                xSQL = xSQL & "                                  END  "
                xSQL = xSQL & " WHERE  "
                ' xSeqRegEnt is an Integer, so Trim turns it into plain digits for the literal.
                xSQL = xSQL & "     stMovNotaVda.SeqReg =  " & Trim(xSeqRegEnt) & " AND "
                xSQL = xSQL & "     StMovItemVda.CodMat <> '9999' AND       "
                xSQL = xSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
                xSQL = xSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                xSQL = xSQL & "  "
                ' UNION, not UNION ALL, is used, so rows identical in every selected column
                ' collapse into one.
                xSQL = xSQL & " UNION "
                xSQL = xSQL & "  "
                xSQL = xSQL & " SELECT  "
                xSQL = xSQL & "    StMovItemVda.SeqOrdDoc, "
                xSQL = xSQL & "    CASE "
                xSQL = xSQL & "       WHEN StMovNotaCST.CodCFOP IS NULL THEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) "
                xSQL = xSQL & "       WHEN SUBSTRING(StMovNotaVda.CfoOpr,1,4) = SUBSTRING(StMovNotaCST.CodCFOP,1,4) THEN SUBSTRING(StMovNotaCST.CodCFOP,1,4)"
                xSQL = xSQL & "       ELSE SUBSTRING(StMovNotaCST.CodCFOP,1,4) "
                xSQL = xSQL & "    END AS CfoOpr, "
                ' For 9999 items, CodMat doubles as CodInt, so gParCodMatInt writes the same code
                ' for them either way.
                xSQL = xSQL & "    StMovItemVda.CodMat, "
                xSQL = xSQL & "    StMovItemVda.CodMat AS CodInt, "
                xSQL = xSQL & "    StMovItemVda.Descricao, "
                xSQL = xSQL & "    StMovItemVda.ClasFis, "
                xSQL = xSQL & "    StMovItemVda.SitTrib as SitTrib, "
                xSQL = xSQL & "    StMovItemVda.UN, "
                xSQL = xSQL & "    StMovItemVda.Qtde, "
                xSQL = xSQL & "    StMovItemVda.VlrUnit, "
                xSQL = xSQL & "    StMovItemVda.VlrTotal, "
                xSQL = xSQL & "    StMovItemVda.VlrBase, "
                xSQL = xSQL & "    CASE WHEN COALESCE(StMovItemVda.VlrIcmsSub,0) = 0 THEN 0 ELSE StMovItemVda.VlrBaseSub END AS VlrBaseSub, "
                xSQL = xSQL & "    StMovItemVda.VlrIcmsSub, "
                xSQL = xSQL & "    StMovItemVda.PerIcms AS PerIcms, "
                xSQL = xSQL & "    StMovItemVda.PerIPI, "
                xSQL = xSQL & "    ROUND(StMovItemVda.VlrTotal * StMovItemVda.PerIPI / 100 , 2) AS VlrTotalIPI "
                xSQL = xSQL & " FROM  "
                xSQL = xSQL & "    stMovNotaVda  "
                xSQL = xSQL & "    LEFT JOIN StMovItemVda "
                xSQL = xSQL & "      ON ((COALESCE(StMovNotaVda.FlaImpFam,0) = 0 AND StMovItemVda.TipMov =  'VEND' ) OR ( COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND StMovItemVda.TipMov =  'VDAF' )) AND "
                xSQL = xSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
                xSQL = xSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
                xSQL = xSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
                xSQL = xSQL & "    LEFT JOIN StMovNotaCST"
                xSQL = xSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
                xSQL = xSQL & "         StMovNotaCST.CodCST = CASE "
                xSQL = xSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
                xSQL = xSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
                xSQL = xSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
                xSQL = xSQL & "                                    ELSE '00' "
                xSQL = xSQL & "                                  END "
                xSQL = xSQL & " WHERE  "
                xSQL = xSQL & "     stMovNotaVda.SeqReg =  " & Trim(xSeqRegEnt) & " AND "
                xSQL = xSQL & "     StMovItemVda.CodMat = '9999' AND       "
                xSQL = xSQL & "     COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
                xSQL = xSQL & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
                ' Items are numbered in SeqOrdDoc order, and that number decides which item is
                ' treated as the last one.
                xSQL = xSQL & " ORDER BY "
                xSQL = xSQL & "     StMovItemVda.SeqOrdDoc            "

                If gSubOpenDynaset(cnIte, xSQL, rsMovItemVendUC, 0) Then
                    ' Preparar a leitura do rateio
                    xSeqIte = 1
                    ' Per-note apportioning state is set before the first item. The sequence
                    ' starts at 1, the note totals are loaded, and the running sums of discount,
                    ' ICMS base and ST base start at zero.
                    xVlrDesc = gFunMostra(rsRegDoc, "VlrDesc", 0)
                    xVlrTotalProd = gFunMostra(rsRegDoc, "VlrTotalProd", 0)
                    xValorBaseICM = gFunMostra(rsRegDoc, "VlrBaseICM", 0)
                    xVlrSubsTrib = gFunMostra(rsRegDoc, "VlrBaseICMSSub", 0)
                    xVlrDespAces = 0
                    xVlrBaseICMUltItem = 0
                    xValorBaseICMSSub = 0
                    ' Each item row yields one 54 line. The item whose sequence number equals
                    ' QtdItens receives the remainders of the note totals.
                    Do While rsMovItemVendUC.Read
                        x = ""
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' O valor total de produtos deve ser o que está registrado
                        ' Contém desconto
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        x = x & "54" 'codigo (2)
                        xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                        xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                        x += xNumTel
                        If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                            x += "55"
                        Else
                            x += "01"
                        End If
                        x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                        x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                        ' The CFOP comes from the item query, already cut to four characters by
                        ' its CASE.
                        x += gFunMostra(rsMovItemVendUC, "CfoOpr", "") 'CFOP 4 Numérico
                        ' Situação tributária
                        If gFunMostra(rsMovItemVendUC, "SitTrib", "") = "" Then
                            ' A blank tax situation is written as 000; otherwise the value fills a
                            ' 3-wide field.
                            x = x & "000"
                        Else
                            x = x & gFunFormataCampoImp(gFunMostra(rsMovItemVendUC, "SitTrib", ""), 3, 1)
                        End If
                        ' Sequencia
                        x = x & Format(xSeqIte, "000") ' Numérico
                        ' gParCodMatInt equal to 1 writes the internal code CodInt; any other
                        ' value writes the trimmed CodMat. The 75 lines apply the same switch, so
                        ' both refer to a product by the same code.
                        If gParCodMatInt = 1 Then
                            x = x & gFunFormataCampoImp(gFunMostra(rsMovItemVendUC, "CodInt", ""), 14, 1) ' Alfa
                        Else
                            x = x & gFunFormataCampoImp(Trim(gFunMostra(rsMovItemVendUC, "CodMat", "")), 14, 1) ' Alfa
                        End If
                        ' Quantity is written with three implied decimals in 11 digits; for
                        ' example, 2.5 becomes 2500 and then 00000002500.
                        xNumTel = Trim(Math.Round(gFunMostra(rsMovItemVendUC, "Qtde", 0) * 1000, 0))
                        xNumTel = New String("0", 11 - Len(xNumTel)) & xNumTel
                        x = x & xNumTel
                        ' Item totals are written as 12-digit cents; for example, 30.00 gives
                        ' 000000003000.
                        xNumTel = Trim(Math.Round(gFunMostra(rsMovItemVendUC, "VlrTotal", 0) * 100, 0))
                        xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                        x = x & xNumTel
                        ' A note without discount writes a zero field. Otherwise each item except
                        ' the last gets Round(discount × item total / VlrTotalProd, 2), and the
                        ' last gets what is left. A discount of 10.00 over three items of 1.00
                        ' each gives 3.33, 3.33 and 10.00 − 6.66 = 3.34.
                        If xVlrDesc = 0 Then
                            x = x & New String("0", 12)
                        Else
                            If gFunMostra(rsRegDoc, "QtdItens", 0) = xSeqIte Then
                                xVlrDespAcesTot = xVlrDesc - xVlrDespAces
                                xNumTel = Trim(Math.Round(xVlrDespAcesTot * 100, 0))
                                xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                                x = x & xNumTel
                            Else
                                xVlrDespAcesTot = Math.Round(xVlrDesc * gFunMostra(rsMovItemVendUC, "VlrTotal", 0) / xVlrTotalProd, 2)
                                xVlrDespAces = xVlrDespAces + xVlrDespAcesTot
                                xNumTel = Trim(Math.Round(xVlrDespAcesTot * 100, 0))
                                xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                                x = x & xNumTel
                            End If
                        End If
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' Rateio entre os itens
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If VarType(rsMovItemVendUC("VlrBase")) = VariantType.Null Then
                            ' An item without its own base shares the note's VlrBaseICM by the
                            ' same rule as the discount, with the last item taking the remainder.
                            If gFunMostra(rsRegDoc, "QtdItens", 0) = xSeqIte Then
                                xValorTotBaseIcms = xValorBaseICM - xVlrBaseICMUltItem
                            Else
                                ' A zero VlrTotalProd gives a zero share instead of a division.
                                If xVlrTotalProd = 0 Then
                                    xValorTotBaseIcms = 0
                                Else
                                    xValorTotBaseIcms = Math.Round(xValorBaseICM * gFunMostra(rsMovItemVendUC, "VlrTotal", 0) / xVlrTotalProd, 2)
                                End If
                                xVlrBaseICMUltItem = xVlrBaseICMUltItem + xValorTotBaseIcms
                            End If
                            xNumTel = Trim(Math.Round(xValorTotBaseIcms * 100, 0))
                            xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                            x = x & xNumTel
                        Else
                            ' An item with its own VlrBase writes that value directly and does not
                            ' add to the running base sum.
                            xValorTotBaseIcms = gFunMostra(rsMovItemVendUC, "VlrBase", 0)
                            xNumTel = Trim(Math.Round(xValorTotBaseIcms * 100, 0))
                            xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                            x = x & xNumTel
                        End If
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' Rateio entre os itens
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If VarType(rsMovItemVendUC("VlrBaseSub")) = VariantType.Null Then
                            ' A note without ST base writes a zero field. Otherwise the note's
                            ' VlrBaseICMSSub is split by item total, with the last item taking the
                            ' remainder, as for the discount.
                            If xVlrSubsTrib = 0 Then
                                x = x & New String("0", 12)
                            Else
                                If gFunMostra(rsRegDoc, "QtdItens", 0) = xSeqIte Then
                                    xVlrBaseICMSSub = xVlrSubsTrib - xValorBaseICMSSub
                                Else
                                    xVlrBaseICMSSub = Math.Round(xVlrSubsTrib * gFunMostra(rsMovItemVendUC, "VlrTotal", 0) / xVlrTotalProd, 2)
                                    xValorBaseICMSSub = xValorBaseICMSSub + xVlrBaseICMSSub
                                End If
                                xNumTel = Trim(Math.Round(xVlrBaseICMSSub * 100, 0))
                                xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                                x = x & xNumTel  ' Numérico
                            End If
                        Else
                            ' The item's own VlrBaseSub is written here, and the query makes it 0
                            ' for items without ICMS ST.
                            xVlrBaseICMSSub = gFunMostra(rsMovItemVendUC, "VlrBaseSub", 0)
                            xNumTel = Trim(Math.Round(xVlrBaseICMSSub * 100, 0))
                            xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                            x = x & xNumTel
                        End If
                        If gFunMostra(rsMovItemVendUC, "VlrTotal", 0) = 63 And gFunMostra(rsRegDoc, "CodNot", "") = "002002" Then
                            Debug.Print("")
                        End If
                        ' IPI is rounded to cents first and then scaled; for example, 250.00 at 5%
                        ' gives 12.50 and then 000000001250.
                        xNumTel = Trim(Math.Round(Math.Round((gFunMostra(rsMovItemVendUC, "VlrTotal", 0) * gFunMostra(rsMovItemVendUC, "PerIPI", 0) / 100), 2) * 100, 0))
                        xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                        x = x & xNumTel
                        ' The ICMS rate is written in 4 digits with two implied decimals, as in
                        ' the 50 lines.
                        xNumTel = Trim(Math.Round(gFunMostra(rsMovItemVendUC, "PerIcms", 0) * 100, 0))
                        xNumTel = New String("0", 4 - Len(xNumTel)) & xNumTel
                        x = x & xNumTel
                        ' The sequence advances only for item lines. The freight, insurance and
                        ' other-charge lines below put a fixed code where item lines carry the
                        ' 3-digit sequence.
                        PrintLine(xFnum, x)
                        ' Contabiliza o total de registros
                        tot54 = tot54 + 1
                        ' Incrementa no item de registros
                        xSeqIte = xSeqIte + 1

                    Loop
                    ' Once the item reader is closed, cnIte is free for the next note's query.
                    rsMovItemVendUC.Close()
                End If

                ''''''''''''''''''''''''''''''''''''''
                ' Valida os CFOPs de serviço
                ''''''''''''''''''''''''''''''''''''''
                If gFunMostra(rsRegDoc, "VlrFrete", 0) <> 0 Then
                    ''''''''''''''''''''''''''''''''''''''
                    ' Valida o CFOP do frete
                    ''''''''''''''''''''''''''''''''''''''
                    x = ""
                    ' Freight, insurance and other charges each get an extra 54 line when the note
                    ' amount is non-zero. Each uses the note's CFOP, three spaces where items
                    ' carry SitTrib, its code in the sequence position, and blanks for the product
                    ' code.
                    x = x & "54" 'codigo (2)
                    xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                    xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                    x += xNumTel
                    If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                        x += "55"
                    Else
                        x += "01"
                    End If
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                    x = x & Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4) ' CFOP
                    x = x & "   " ' Espaco
                    x = x & "991" ' Codigo de servico de frete
                    x = x & Space(14) ' codigo da mercadoria
                    ' The quantity is the constant 1000, which is 1 under the three implied
                    ' decimals used for items, padded to 00000001000.
                    xNumTel = Trim(Math.Round(1000, 0))
                    xNumTel = New String("0", 11 - Len(xNumTel)) & xNumTel
                    x = x & xNumTel
                    x = x & New String("0", 12)
                    ' The freight amount, in cents, follows the quantity and one zero field; for
                    ' example, 15.00 becomes 000000001500. All later fields are zero.
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrFrete", 0) * 100, 0))
                    xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                    x += xNumTel ' Total do produto
                    x += New String("0", 12) ' base de cálculo do ICMS
                    x += New String("0", 12) ' Valor do ICMS
                    x += New String("0", 12) ' Valor do ISS
                    x += New String("0", 4)
                    PrintLine(xFnum, x)
                    ' Contabiliza o total de registros
                    tot54 = tot54 + 1
                End If

                ' The insurance line repeats the freight layout with its own code and VlrSeguro as
                ' the amount.
                If gFunMostra(rsRegDoc, "VlrSeguro", 0) <> 0 Then
                    ''''''''''''''''''''''''''''''''''''''
                    ' Valida o CFOP do seguro
                    ''''''''''''''''''''''''''''''''''''''
                    x = ""
                    x = x & "54" 'codigo (2)
                    xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                    xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                    x += xNumTel
                    If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                        x += "55"
                    Else
                        x += "01"
                    End If
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                    x = x & Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4) ' CFOP
                    x = x & "   " ' Espaco
                    x = x & "992" ' Codigo de servico de seguro
                    x = x & Space(14) ' codigo da mercadoria
                    xNumTel = Trim(Math.Round(1000, 0))
                    xNumTel = New String("0", 11 - Len(xNumTel)) & xNumTel
                    x = x & xNumTel
                    x = x & New String("0", 12)
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrSeguro", 0) * 100, 0))
                    xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                    x += xNumTel 'Total do produto
                    x += New String("0", 12) 'base de cálc. do ICMS
                    x += New String("0", 12) 'Valor do ICMS
                    x += New String("0", 12) 'Valor do ISS
                    x += New String("0", 4)
                    PrintLine(xFnum, x)
                    ' Contabiliza o total de registros
                    tot54 = tot54 + 1
                End If

                ' Other charges use the same layout with VlrOutros as the amount.
                If gFunMostra(rsRegDoc, "VlrOutros", 0) <> 0 Then
                    ''''''''''''''''''''''''''''''''''''''
                    ' Valida o CFOP de outras despesas
                    ''''''''''''''''''''''''''''''''''''''
                    x = ""
                    x = x & "54" 'codigo (2)
                    xNumTel = gFunMostra(rsRegDoc, "CodCgcCpf", "")
                    xNumTel = New String("0", 14 - Len(xNumTel)) & xNumTel
                    x += xNumTel
                    If gFunMostra(rsRegDoc, "FlaNFe", 0) = 1 Then
                        x += "55"
                    Else
                        x += "01"
                    End If
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodSerie", ""), 3, 1)
                    x += gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodNot", ""), 6, 1)
                    x = x & Mid(gFunMostra(rsRegDoc, "CfoOpr", ""), 1, 4) ' CFOP
                    x = x & "   " ' Espaco
                    x = x & "999" ' Codigo de outras despesas
                    x = x & Space(14) ' codigo da mercadoria
                    xNumTel = Trim(Math.Round(1000, 0))
                    xNumTel = New String("0", 11 - Len(xNumTel)) & xNumTel
                    x = x & xNumTel
                    x = x & New String("0", 12)
                    xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "VlrOutros", 0) * 100, 0))
                    xNumTel = New String("0", 12 - Len(xNumTel)) & xNumTel
                    x += xNumTel 'Total do produto
                    x += New String("0", 12) 'base de cálc. do ICMS
                    x += New String("0", 12) 'Valor do ICMS
                    x += New String("0", 12) 'Valor do ISS
                    x += New String("0", 4)
                    PrintLine(xFnum, x)
                    ' Contabiliza o total de registros
                    tot54 = tot54 + 1
                End If
            Loop
            ' The outer reader is closed only here, after every note and its item and charge lines
            ' have been written.
            rsRegDoc.Close()
        End If


        '*****************************************************************************'
        'Cadastro de mercadorias
        '*****************************************************************************'
        ' Mercadorias
        xSQL = ""
        ' Type 75 for ordinary notes writes one row per catalog product sold in the period. The
        ' product is found through EXISTS, so one sold on many notes still appears once. The
        ' subquery takes VEND items with a code other than 9999, no service flag and CodMovSeq 0,
        ' on notes with FlaImpFam 0.
        xSQL = xSQL & "SELECT  "
        xSQL = xSQL & "    StCadPro.DtaEdt , "
        xSQL = xSQL & "    StCadPro.CodPrd AS CodMat, "
        xSQL = xSQL & "    StCadPro.CodInt , "
        xSQL = xSQL & "    StCadPro.Descricao  AS Descricao, "
        xSQL = xSQL & "    StCadPro.AliIPI, "
        xSQL = xSQL & "    StCadPro.ClasFis, "
        xSQL = xSQL & "    StCadPro.SitTrib AS SitTrib, "
        xSQL = xSQL & "    StCadPro.UN,  "
        ' A product without a matching SysClasFiscal row gets an empty CodClasExt, which produces
        ' a blank classification field.
        xSQL = xSQL & "    COALESCE(SysClasFiscal.CodClasExt ,'') AS CodClasExt "
        xSQL = xSQL & "FROM  "
        xSQL = xSQL & "    StCadPro "
        xSQL = xSQL & "    LEFT JOIN SysClasFiscal "
        xSQL = xSQL & "       ON StCadPro.ClasFis = SysClasFiscal.CodClas "
        xSQL = xSQL & "WHERE  "
        ' necessário verificar todos os itens das notas verificadas
        xSQL = xSQL & "    EXISTS ( "
        xSQL = xSQL & "    SELECT "
        xSQL = xSQL & "       * "
        xSQL = xSQL & "    FROM "
        xSQL = xSQL & "       stMovNotaVda A "
        xSQL = xSQL & "    LEFT JOIN StMovItemVda B "
        xSQL = xSQL & "      ON B.TipMov =  'VEND' AND "
        xSQL = xSQL & "         B.SeqEmp = A.SeqEmp AND "
        xSQL = xSQL & "         B.CodLoj = A.CodLoj AND "
        xSQL = xSQL & "         B.CodMov = A.CodMov  "
        xSQL = xSQL & "    WHERE  "
        xSQL = xSQL & "      A.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "      A.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "      B.CodMat <> '9999' AND       "
        xSQL = xSQL & "      COALESCE(B.FlaServ,0) = 0 AND "
        xSQL = xSQL & "      COALESCE(B.CodMovSeq, 0) = 0 AND "
        xSQL = xSQL & "      StCadPro.CodPrd = B.CodMat AND "
        xSQL = xSQL & "      COALESCE(A.FlaImpFam, 0) = 0 "
        xSQL = xSQL & "   ) "

        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            Do While rsRegDoc.Read
                x = ""
                ' The period bounds fill both date fields, so every 75 line of one export carries
                ' the same two dates.
                x = x & "75"
                x = x & Format(xDtaEnt, "yyyyMMdd")
                x = x & Format(xDtaFin, "yyyyMMdd")
                If gParCodMatInt = 1 Then
                    x = x & gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodInt", ""), 14, 1)
                Else
                    x = x & gFunFormataCampoImp(Trim(gFunMostra(rsRegDoc, "CodMat", "")), 14, 1)
                End If
                ' Informação do código de classificação fiscal com conteudo numérico
                xNumTel = gFunRetornaNumero(gFunMostra(rsRegDoc, "CodClasExt", ""))
                ' CodClasExt, after gFunRetornaNumero, fills an 8-wide field.
                x = x & gFunFormataCampoImp(xNumTel, 8, 1)
                ' Informa o nome do produto
                x = x & gFunFormataCampoImp(Trim(gFunMostra(rsRegDoc, "Descricao", "")), 53, 1)
                ' Informa a unidade
                x = x & gFunFormataCampoImp(Trim(gFunMostra(rsRegDoc, "UN", "")), 6, 1)
                ' Informa a aliquota ipi sem casas decimais
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "AliIPI", 0) * 100, 0))
                ' For example, an IPI rate of 10 becomes 1000 and then 01000 in the 5-digit field.
                xNumTel = New String("0", 5 - Len(xNumTel)) & xNumTel
                x = x & xNumTel
                ' The remaining three fields, 4, 5 and 13 digits wide, are always zeros.
                x = x & New String("0", 4)
                x = x & New String("0", 5)
                x = x & New String("0", 13)
                PrintLine(xFnum, x)
                ' Contabiliza o total de registros
                tot75 = tot75 + 1
            Loop
            rsRegDoc.Close()
        End If


        ' Cadastro de mercadorias vendida das familias fechadas 
        xSQL = ""
        ' Type 75 for family notes (FlaImpFam 1) takes products from the VDAF item rows themselves
        ' instead of the catalog. Rows are grouped by CodMat so each code gives one line, and MAX
        ' picks one value per column when rows of the same code differ. CodInt equals CodMat here,
        ' so gParCodMatInt does not change these lines.
        xSQL = xSQL & "SELECT  "
        xSQL = xSQL & "   GETDATE() AS DtaEdt , "
        xSQL = xSQL & "   StMovItemVda.CodMat AS CodMat, "
        xSQL = xSQL & "   StMovItemVda.CodMat AS CodInt, "
        xSQL = xSQL & "   MAX(StMovItemVda.Descricao)  AS Descricao, "
        xSQL = xSQL & "   MAX(StMovItemVda.PerIPI) AS AliIPI, "
        xSQL = xSQL & "   MAX(StMovItemVda.ClasFis) , "
        xSQL = xSQL & "   MAX(StMovItemVda.UN) AS UN,  "
        xSQL = xSQL & "   MAX(COALESCE(SysClasFiscal.CodClasExt ,'')) AS CodClasExt "
        xSQL = xSQL & "FROM  "
        xSQL = xSQL & "   stMovNotaVda "
        xSQL = xSQL & "   LEFT JOIN StMovItemVda "
        xSQL = xSQL & "      ON StMovItemVda.TipMov =  'VDAF' AND "
        xSQL = xSQL & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
        xSQL = xSQL & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
        xSQL = xSQL & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
        xSQL = xSQL & "   LEFT JOIN SysClasFiscal "
        xSQL = xSQL & "      ON StMovItemVda.ClasFis = SysClasFiscal.CodClas "
        xSQL = xSQL & "WHERE  "
        xSQL = xSQL & "   COALESCE(StMovNotaVda.FlaImpFam,0) = 1 AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt >= '" & Format(xDtaEnt, "yyyyMMdd") & "' AND "
        xSQL = xSQL & "   StMovNotaVda.DtaEnt <= '" & Format(xDtaFin, "yyyyMMdd") & "' "
        xSQL = xSQL & "GROUP BY "
        xSQL = xSQL & "        StMovItemVda.CodMat "
        ' The line layout matches the catalog pass field for field, and the count goes into the
        ' same tot75.
        If gSubOpenDynaset(cnLocal, xSQL, rsRegDoc, 0) Then
            Do While rsRegDoc.Read
                x = ""
                x = x & "75"
                x = x & Format(xDtaEnt, "yyyyMMdd")
                x = x & Format(xDtaFin, "yyyyMMdd")
                If gParCodMatInt = 1 Then
                    x = x & gFunFormataCampoImp(gFunMostra(rsRegDoc, "CodInt", ""), 14, 1)
                Else
                    x = x & gFunFormataCampoImp(Trim(gFunMostra(rsRegDoc, "CodMat", "")), 14, 1)
                End If
                ' Informação do código de classificação fiscal com conteudo numérico
                xNumTel = gFunRetornaNumero(gFunMostra(rsRegDoc, "CodClasExt", ""))
                x = x & gFunFormataCampoImp(xNumTel, 8, 1)
                ' Informa o nome do produto
                x = x & gFunFormataCampoImp(Trim(gFunMostra(rsRegDoc, "Descricao", "")), 53, 1)
                ' Informa a unidade
                x = x & gFunFormataCampoImp(Trim(gFunMostra(rsRegDoc, "UN", "")), 6, 1)
                '' Informa a aliquota ipi sem casas decimais
                xNumTel = Trim(Math.Round(gFunMostra(rsRegDoc, "AliIPI", 0) * 100, 0))
                xNumTel = New String("0", 5 - Len(xNumTel)) & xNumTel
                x = x & xNumTel
                x = x & New String("0", 4)
                x = x & New String("0", 5)
                x = x & New String("0", 13)
                PrintLine(xFnum, x)
                '' Contabiliza o total de registros
                tot75 = tot75 + 1
            Loop
            rsRegDoc.Close()
        End If

        '*****************************************************************************'
        ' Grava o registro de finalização do arquivo
        '*****************************************************************************'
        x = ""
        ' The 90 line repeats the company identifiers captured from SysEmpresa, with the same
        ' widths and modes as the 10 line.
        x = x & "90"
        x = x & gFunFormataCampoImp(xCodCgcCpf, 14, 2)
        x = x & gFunFormataCampoImp(xCodReg, 14, 1)

        ' Each record type with at least one line adds its two-digit type and an 8-digit count;
        ' for example, tot54 = 37 adds 54 followed by 00000037. Types with no lines are left out
        ' entirely, so the length of this part varies.
        If tot50 <> 0 Then
            x = x & "50"
            x = x & Format(tot50, "00000000")
        End If

        If tot51 <> 0 Then
            x = x & "51"
            x = x & Format(tot51, "00000000")
        End If

        If tot53 <> 0 Then
            x = x & "53"
            x = x & Format(tot53, "00000000")
        End If

        If tot54 <> 0 Then
            x = x & "54"
            x = x & Format(tot54, "00000000")
        End If

        If tot70 <> 0 Then
            x = x & "70"
            x = x & Format(tot70, "00000000")
        End If

        If tot75 <> 0 Then
            x = x & "75"
            x = x & Format(tot75, "00000000")
        End If

        x = x & "99"
        ' The grand total adds 3 to the counted lines, and the 10, 11 and 90 lines are the ones no
        ' counter includes. For example, tot50 = 4, tot51 = 2, tot54 = 10, tot75 = 3 and the rest
        ' zero give 00000022.
        x = x & Format(tot50 + tot51 + tot53 + tot54 + tot70 + tot75 + 3, "00000000")
        ' Spaces pad the line to 125 characters, and the final 1 makes it 126. The assembled part
        ' must stay at 125 characters or fewer, because Space rejects a negative count with an
        ' exception.
        x = x & Space(125 - Len(x)) & "1"
        PrintLine(xFnum, x)

        ' FileClose flushes and releases the file number. It is reached only when every section
        ' ran without an exception.
        FileClose(xFnum)

        MsgBox("Exportação efetuada com sucesso")

    End Sub


End Class
