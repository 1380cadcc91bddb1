' Shows a client's account statement for the month of txtDtaRef in sprExtrato, renders quote and
' order item rows in sprItensOrc, and records a sales document as a process entry in EveProcesso.
' The statement starts with an opening balance: the account's initial balance plus all signed
' movements dated before the first day of that month. It then lists the month's movements in
' CodSeq order, with a running balance kept in the form field mSaldo. The click handler pages
' through older movements from a marker row and walks mSaldo backwards. Both paths rely on
' mSubPreencheSpread, which reads mSaldo, so callers must set mSaldo correctly before each call.
Imports System.Data.SqlClient

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole statement from scratch with two queries on one connection. The first reads
    ''' the account totals and derives the opening balance. The second reads the month's movements.
    ''' Row 0 of the grid is the opening-balance line and each movement follows it. When the method
    ''' ends, mSaldo holds the balance after the last movement of the month.
    ''' </summary>
    Public Sub gSubCarregaExtrato()
        Dim rsConn As New SqlConnection
        Dim rsQuery As SqlDataReader = Nothing
        Dim vQryStr As String

        ' If the connection cannot be opened, the user sees the message and the method exits
        ' before the cursor or the grid is changed.
        Try
            rsConn = New SqlConnection(gConnectSys)
            rsConn.Open()
        Catch objException As Exception
            MsgBox(objException.Message)
            Exit Sub
        End Try

        Cursor.Current = Cursors.WaitCursor

        ' Starts at zero so the opening-balance row still has a value if the first query fails or
        ' returns no row.
        Dim vSaldoAnterior As Decimal = 0
        Dim vSldTotal As Decimal
        Dim vSldConsolidado As Decimal
        vQryStr = ""
        vQryStr = vQryStr & "SELECT "
        vQryStr = vQryStr & "   SysContas.SaldoIni AS SaldoInicial, "
        vQryStr = vQryStr & "   SysContas.SldTotal, "
        vQryStr = vQryStr & "   SysContas.SldConsolidado, "
        ' The correlated subquery adds credits and subtracts debits for the same group and
        ' account. COALESCE turns "no earlier movements" into 0. A FlaDC other than C or D gives
        ' NULL, which SUM ignores. For example, initial balance 100, earlier credits 50 and
        ' earlier debits 30 give SaldoIni = 120, while SaldoInicial stays 100.
        vQryStr = vQryStr & "   COALESCE((SELECT "
        vQryStr = vQryStr & "      SUM(CASE FlaDC "
        vQryStr = vQryStr & "            WHEN 'C' THEN VlrTotal "
        vQryStr = vQryStr & "            WHEN 'D' THEN -VlrTotal "
        vQryStr = vQryStr & "          END ) "
        vQryStr = vQryStr & "    FROM  "
        vQryStr = vQryStr & "       FinMovFinanceiro "
        vQryStr = vQryStr & "    WHERE "
        vQryStr = vQryStr & "       FinMovFinanceiro.CodGrpCta = SysContas.CodGrp  AND "
        vQryStr = vQryStr & "       FinMovFinanceiro.CodCta    = SysContas.CodCta AND "
        ' Builds the first-of-month cutoff as 'yyyyMM01', so only movements strictly before the
        ' reference month count towards the opening balance.
        vQryStr = vQryStr & "       FinMovFinanceiro.DtaEfet < '" & Format(txtDtaRef.Value, "yyyyMM") & "01' "
        vQryStr = vQryStr & "        ), 0) + COALESCE(SysContas.SaldoIni,0) as SaldoIni "
        vQryStr = vQryStr & "FROM  "
        vQryStr = vQryStr & "   SysContas "
        vQryStr = vQryStr & "WHERE "
        vQryStr = vQryStr & "   SysContas.CodGrp = '09' and "
        ' Str puts a leading space before a non-negative number, which SQL ignores inside the
        ' comparison.
        vQryStr = vQryStr & "   SysContas.CodCta = " & Str(mnCodCli) & " "
        ' If the query cannot be opened, the balance label and total are left as they were and the
        ' opening balance stays 0.
        If gSubOpenDynaset(rsConn, vQryStr, rsQuery, 0) Then
            If rsQuery.Read Then
                txtSaldoIni.Text = CStr(gFunMostra(rsQuery, "SaldoInicial", 0))
                vSaldoAnterior = gFunMostra(rsQuery, "SaldoIni", 0)
                vSldTotal = gFunMostra(rsQuery, "SldTotal", 0)
                vSldConsolidado = gFunMostra(rsQuery, "SldConsolidado", 0)
            Else
                ' With no account row, every balance counts as zero, so the label below shows the
                ' credit state.
                vSaldoAnterior = 0
                vSldTotal = 0
                vSldConsolidado = 0
            End If


            ' A positive SldTotal is shown as a debit balance in black. Zero or negative is shown
            ' in red as a credit, with the sign removed by Math.Abs.
            If vSldTotal > 0 Then
                lblSaldo.ForeColor = System.Drawing.Color.Black
                sayTotalGeral.ForeColor = System.Drawing.Color.Black
                lblSaldo.Text = "Saldo Cliente Devedor"
                sayTotalGeral.Text = Format(vSldTotal, "#,##0.00")
            Else
                lblSaldo.ForeColor = System.Drawing.Color.Red
                sayTotalGeral.ForeColor = System.Drawing.Color.Red
                lblSaldo.Text = "Saldo Cliente Credor"
                sayTotalGeral.Text = Format(Math.Abs(vSldTotal), "#,##0.00")
            End If

            rsQuery.Close()
        End If

        Dim vRow As Integer = 0
        ' Clears previous results so that repeated loads do not stack. The first added row is
        ' always the opening balance, dated the first day of the reference month.
        sprExtrato.Rows.Clear()

        sprExtrato.RowCount = sprExtrato.RowCount + 1
        vRow = sprExtrato.RowCount - 1
        sprExtrato.Item(1, vRow).Value = "01/" & Format(txtDtaRef.Value, "MM/yyyy")
        sprExtrato.Item(3, vRow).Value = "Saldo Anterior"
        ' Negative amounts are shown as their absolute value with a trailing "-" and red text, so
        ' -1234.5 becomes "1,234.50-". Non-negative amounts get a trailing space so the two kinds
        ' stay aligned.
        If vSaldoAnterior < 0 Then
            sprExtrato.Item(5, vRow).Style.SelectionForeColor = System.Drawing.Color.Red
            sprExtrato.Item(5, vRow).Style.ForeColor = System.Drawing.Color.Red
            sprExtrato.Item(5, vRow).Value = Format(Math.Abs(vSaldoAnterior), "#,##0.00") & "-"
        Else
            sprExtrato.Item(5, vRow).Style.SelectionForeColor = System.Drawing.Color.Black
            sprExtrato.Item(5, vRow).Style.ForeColor = System.Drawing.Color.Black
            sprExtrato.Item(5, vRow).Value = Format(Math.Abs(vSaldoAnterior), "#,##0.00") & " "
        End If

        vQryStr = ""
        vQryStr = vQryStr & ""
        vQryStr = vQryStr & "SELECT "
        vQryStr = vQryStr & "    FIN.CodSeq , "
        vQryStr = vQryStr & "    FIN.DtaEfet , "
        vQryStr = vQryStr & "    FIN.CodDoc, "
        ' Adds ObsComp after a hyphen only when its trimmed value is not empty.
        vQryStr = vQryStr & "    RTRIM(FIN.Observacao) + CASE WHEN COALESCE(RTRIM(FIN.ObsComp),'') <> '' THEN + '-' + RTRIM(FIN.ObsComp) ELSE '' END  AS Observacao, "
        vQryStr = vQryStr & "    FIN.FlaDC , "
        vQryStr = vQryStr & "    FIN.VlrTotal "
        vQryStr = vQryStr & "FROM "
        vQryStr = vQryStr & "   FinMovFinanceiro FIN "
        vQryStr = vQryStr & "WHERE "
        vQryStr = vQryStr & "   FIN.CodGrpCta = '09' AND "
        vQryStr = vQryStr & "   FIN.CodCta = " & Str(mnCodCli) & " AND "
        ' Half-open window from the first of the reference month to the first of the next month.
        ' DateAdd takes December into January of the following year.
        vQryStr = vQryStr & "   FIN.DtaEfet >= '" & Format(txtDtaRef.Value, "yyyyMM") & "01' AND "
        vQryStr = vQryStr & "   FIN.DtaEfet <  '" & Format(DateAdd(DateInterval.Month, 1, txtDtaRef.Value), "yyyyMM") & "01' "
        vQryStr = vQryStr & "ORDER BY "
        ' Ascending CodSeq sets the order in which the running balance builds up, so each row's
        ' balance depends on this ordering.
        vQryStr = vQryStr & "   FIN.CodSeq ASC "
        If gSubOpenDynaset(rsConn, vQryStr, rsQuery, 0) Then
            ' The running balance starts from the opening balance worked out above.
            mSaldo = vSaldoAnterior
            Dim I As Integer = 0
            While rsQuery.Read
                ' Debits lower the balance and any other flag raises it. This happens before the
                ' row is filled, so each row shows the balance including its own movement.
                If gFunMostra(rsQuery, "FlaDC", "D") = "D" Then
                    mSaldo = mSaldo - gFunMostra(rsQuery, "VlrTotal", 0)
                Else
                    mSaldo = mSaldo + gFunMostra(rsQuery, "VlrTotal", 0)
                End If

                I = I + 1
                sprExtrato.RowCount = sprExtrato.RowCount + 1
                vRow = sprExtrato.RowCount - 1

                ' Column 0 is not written here, so these rows carry no paging marker.
                mSubPreencheSpread(rsQuery, vRow)
            End While
            rsQuery.Close()
        End If
        Cursor.Current = Cursors.Default
        rsConn.Close()
    End Sub

    ''' <summary>
    ''' Writes columns 1 to 5 of one statement row from the reader's current record. Column 5 shows
    ''' the field mSaldo, not a value from the reader, so the caller must set mSaldo first.
    ''' </summary>
    Public Sub mSubPreencheSpread(ByVal rsQuery As SqlDataReader, ByVal vRow As Integer)

        sprExtrato.Item(1, vRow).Value = Format(gFunMostra(rsQuery, "DtaEfet", ""), "dd/MM/yyyy")
        sprExtrato.Item(2, vRow).Value = gFunMostra(rsQuery, "CodDoc", "")
        sprExtrato.Item(3, vRow).Value = gFunMostra(rsQuery, "Observacao", "")

        ' A debit amount shows in red with a trailing "-". Anything else shows in black with a
        ' trailing space.
        If gFunMostra(rsQuery, "FlaDC", "") = "D" Then
            sprExtrato.Item(4, vRow).Style.SelectionForeColor = System.Drawing.Color.Red
            sprExtrato.Item(4, vRow).Style.ForeColor = System.Drawing.Color.Red
            sprExtrato.Item(4, vRow).Value = Format(gFunMostra(rsQuery, "VlrTotal", 0), "#,##0.00") & "-"
        Else
            sprExtrato.Item(4, vRow).Style.SelectionForeColor = System.Drawing.Color.Black
            sprExtrato.Item(4, vRow).Style.ForeColor = System.Drawing.Color.Black
            sprExtrato.Item(4, vRow).Value = Format(gFunMostra(rsQuery, "VlrTotal", 0), "#,##0.00") & " "
        End If

        ' Uses the same sign-suffix format as the opening-balance row.
        If mSaldo < 0 Then
            sprExtrato.Item(5, vRow).Style.SelectionForeColor = System.Drawing.Color.Red
            sprExtrato.Item(5, vRow).Style.ForeColor = System.Drawing.Color.Red
            sprExtrato.Item(5, vRow).Value = Format(Math.Abs(mSaldo), "#,##0.00") & "-"
        Else
            sprExtrato.Item(5, vRow).Style.SelectionForeColor = System.Drawing.Color.Black
            sprExtrato.Item(5, vRow).Style.ForeColor = System.Drawing.Color.Black
            sprExtrato.Item(5, vRow).Value = Format(Math.Abs(mSaldo), "#,##0.00") & " "
        End If
    End Sub

    ''' <summary>
    ''' Loads the next page of older movements when the last row is clicked. Column 0 of that row
    ''' must hold a CodSeq. Such marker rows are created at the end of this handler when a page
    ''' comes back full.
    ''' </summary>
    Private Sub sprExtrato_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles sprExtrato.CellClick

        If sprExtrato.RowCount = 0 Then
            Exit Sub
        End If
        ' Only the last row can trigger paging. Clicks on other rows do nothing.
        If e.RowIndex = sprExtrato.RowCount - 1 Then
            Dim rsQuery As SqlDataReader = Nothing
            Dim vQryStr As String
            Dim rsConn As New SqlConnection
            Dim vRow As Integer
            Dim vCodSeq As String
            Dim vCodSeqPai As String

            Try
                rsConn = New SqlConnection(gConnectSys)
                rsConn.Open()
            Catch objException As Exception
                MsgBox(objException.Message)
                Exit Sub
            End Try

            vRow = e.RowIndex
            vCodSeq = CStr(sprExtrato.Item(0, vRow).Value)

            ' Rows with an empty column 0 are not page markers, so the connection is closed and
            ' nothing is loaded.
            If vCodSeq = "" Then
                rsConn.Close()
                Exit Sub
            End If

            vQryStr = ""
            ' SET ROWCOUNT caps the batch at mnQtdLin rows. The trailing SET ROWCOUNT 0 removes
            ' the cap for later statements on the connection.
            vQryStr = vQryStr & "SET ROWCOUNT " & Trim(CStr(mnQtdLin)) & " "
            vQryStr = vQryStr & "SELECT "
            vQryStr = vQryStr & "    FIN.CodSeq , "
            vQryStr = vQryStr & "    FIN.DtaEfet , "
            vQryStr = vQryStr & "    FIN.CodDoc, "
            vQryStr = vQryStr & "    RTRIM(FIN.Observacao) + CASE WHEN COALESCE(RTRIM(FIN.ObsComp),'') <> '' THEN + '-' + RTRIM(FIN.ObsComp) ELSE '' END  AS Observacao, "
            vQryStr = vQryStr & "    FIN.FlaDC , "
            vQryStr = vQryStr & "    FIN.VlrTotal "
            vQryStr = vQryStr & "FROM "
            vQryStr = vQryStr & "   FinMovFinanceiro FIN "
            vQryStr = vQryStr & "WHERE "
            ' CodSeq is compared as a quoted string literal, with embedded quotes doubled. Rows
            ' come back in descending order, so each page continues backwards from the marker.
            vQryStr = vQryStr & "   FIN.CodSeq < '" & Replace(vCodSeq, "'", "''") & "' AND "
            vQryStr = vQryStr & "   FIN.CodGrpCta = '09' AND "
            vQryStr = vQryStr & "   FIN.CodCta = " & Str(mnCodCli) & " "
            vQryStr = vQryStr & "ORDER BY "
            vQryStr = vQryStr & "   FIN.CodSeq DESC "
            vQryStr = vQryStr & "SET ROWCOUNT 0 "

            If gSubOpenDynaset(rsConn, vQryStr, rsQuery, 0) Then
                Dim vCont As Integer = 0
                While rsQuery.Read()
                    vCont = vCont + 1
                    ' The first record overwrites the clicked marker row and clears its column 0,
                    ' so that row cannot trigger paging again. Later records are added as new
                    ' rows.
                    If vCont > 1 Then
                        sprExtrato.RowCount = sprExtrato.RowCount + 1
                        vRow = sprExtrato.RowCount - 1
                    Else
                        sprExtrato.Item(0, vRow).Value = ""
                    End If
                    ' Because the order is descending, this ends up holding the smallest CodSeq of
                    ' the page, which becomes the next marker.
                    vCodSeqPai = gFunMostra(rsQuery, "CodSeq", "")
                    mSubPreencheSpread(rsQuery, vRow)

                    ' Runs after the row is filled, so the row shows mSaldo first. The movement is
                    ' then undone (debit added back, credit taken off), leaving mSaldo as the
                    ' balance before that movement for the next, older row.
                    If gFunMostra(rsQuery, "FlaDC", "D") = "D" Then
                        mSaldo = mSaldo + gFunMostra(rsQuery, "VlrTotal", 0)
                    Else
                        mSaldo = mSaldo - gFunMostra(rsQuery, "VlrTotal", 0)
                    End If
                End While

                rsQuery.Close()
                ' A full page suggests more rows may exist, so a "load more" row is added with the
                ' last CodSeq in column 0. A short page adds none, which ends the paging.
                If vCont >= mnQtdLin Then
                    sprExtrato.RowCount = sprExtrato.RowCount + 1
                    vRow = sprExtrato.RowCount - 1
                    sprExtrato.Item(0, vRow).Value = vCodSeqPai
                    sprExtrato.Item(3, vRow).Value = "Carregar mais...."
                End If

            End If
            rsConn.Close()
        End If

    End Sub
    ''' <summary>
    ''' Fills one row of sprItensOrc from the reader's current record. Column 0 holds a type prefix
    ''' plus SeqReg, the text color shows the status, and the remaining columns show the date,
    ''' document code, material, amounts and people.
    ''' </summary>
    Public Sub gSubMostraLinhaOrc(ByVal rsQuery As SqlDataReader, ByVal vRow As Integer)
        Dim vCodMat As String = ""

        ' FlaOrc = 1 gives the prefix "O". Any other value gives "P".
        If gFunMostra(rsQuery, "FlaOrc", 0) = 1 Then
            sprItensOrc.Item(0, vRow).Value = "O" & Trim(CStr(gFunMostra(rsQuery, "SeqReg", 0)))
        Else
            sprItensOrc.Item(0, vRow).Value = "P" & Trim(CStr(gFunMostra(rsQuery, "SeqReg", 0)))
        End If

        ' The checks run in order, so a refused record is red even if it is also flagged approved.
        ' Records with neither flag are black when FlaOrc = 1 and blue otherwise.
        If gFunMostra(rsQuery, "FlaOrcRecu", 0) = 1 Then
            sprItensOrc.Rows(vRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Red
        ElseIf gFunMostra(rsQuery, "FlaOrcApro", 0) = 1 Then
            sprItensOrc.Rows(vRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Green
        ElseIf gFunMostra(rsQuery, "FlaOrc", 0) = 1 Then
            sprItensOrc.Rows(vRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Else

            sprItensOrc.Rows(vRow).DefaultCellStyle.ForeColor = System.Drawing.Color.Blue
        End If

        sprItensOrc.Item(1, vRow).Value = Format(gFunMostra(rsQuery, "DtaEnt", ""), "dd/MM/yy")
        ' With no CodOrc, the code is built from the store and movement numbers, zero-padded to 3
        ' and 6 digits. CodLoj 5 and CodMov 123 give "005.000123".
        If gFunMostra(rsQuery, "CodOrc", "") = "" Then
            sprItensOrc.Item(2, vRow).Value = Format(gFunMostra(rsQuery, "CodLoj", 0), "000") & "." & Format(gFunMostra(rsQuery, "CodMov", 0), "000000")
        Else
            sprItensOrc.Item(2, vRow).Value = gFunMostra(rsQuery, "CodOrc", "")
        End If
        vCodMat = gFunMostra(rsQuery, "CodMat", "")
        ' The configured new-material code is left as it is. Any other code gets its variant
        ' appended when sub-products are enabled.
        If Trim(vCodMat) <> gParCodigoMaterialNovo Then
            If gParSubProduto > 0 Then
                If gParDigVerCodMaterial Then
                    ' With check digits on, the code is cut to the format length minus one, the
                    ' variant is appended, and a new mod-10 digit is computed over the result and
                    ' added at the end.
                    vCodMat = Mid(vCodMat, 1, Len(gParCodigoMaterialFormato) - 1)
                    vCodMat = vCodMat + gFunMostra(rsQuery, "CodVar", "")
                    vCodMat = vCodMat & gFunDigVerMod10(vCodMat)
                Else
                    vCodMat = vCodMat + gFunMostra(rsQuery, "CodVar", "")
                End If
            End If
        End If
        ' When gParCodMatInt is set, column 3 shows CodInt and the material code built above is
        ' not displayed.
        If gParCodMatInt Then
            sprItensOrc.Item(3, vRow).Value = gFunMostra(rsQuery, "CodInt", "")
        Else
            sprItensOrc.Item(3, vRow).Value = vCodMat
        End If

        If gParSubProduto > 0 Then
            ' The variant description is added after a hyphen only when sub-products are enabled
            ' and DesVar is not empty.
            If gFunMostra(rsQuery, "DesVar", "") <> "" Then
                sprItensOrc.Item(4, vRow).Value = gFunMostra(rsQuery, "DESCRICAO", "") + "-" + gFunMostra(rsQuery, "DesVar", "")
            Else
                sprItensOrc.Item(4, vRow).Value = gFunMostra(rsQuery, "DESCRICAO", "")
            End If

        Else
            sprItensOrc.Item(4, vRow).Value = gFunMostra(rsQuery, "DESCRICAO", "")
        End If
        sprItensOrc.Item(5, vRow).Value = gFunMostra(rsQuery, "UN", "")
        sprItensOrc.Item(6, vRow).Value = Format(gFunMostra(rsQuery, "Qtde", 0), "0.00")
        sprItensOrc.Item(7, vRow).Value = Format(gFunMostra(rsQuery, "VlrUnit", 0), "#,##0.00")
        sprItensOrc.Item(8, vRow).Value = Format(gFunMostra(rsQuery, "VlrTotal", 0), "#,##0.00")


        ' The closing date is shown only for approved or refused records. Open ones leave column 9
        ' empty.
        If gFunMostra(rsQuery, "FlaOrcApro", 0) = 1 Or gFunMostra(rsQuery, "FlaOrcRecu", 0) = 1 Then
            sprItensOrc.Item(9, vRow).Value = Format(gFunMostra(rsQuery, "DtaFec", ""), "dd/MM/yy")
        Else
            sprItensOrc.Item(9, vRow).Value = ""
        End If

        ' Approved shows "APR" and refused shows "REC", in the same priority order as the row
        ' color check above. Open records show PerProp followed by "%".
        If gFunMostra(rsQuery, "FlaOrcApro", 0) = 1 Then
            sprItensOrc.Item(10, vRow).Value = "APR"
        ElseIf gFunMostra(rsQuery, "FlaOrcRecu", 0) = 1 Then
            sprItensOrc.Item(10, vRow).Value = "REC"
        Else
            sprItensOrc.Item(10, vRow).Value = Trim(CStr(gFunMostra(rsQuery, "PerProp", 0))) & "%"
        End If

        sprItensOrc.Item(11, vRow).Value = gFunMostra(rsQuery, "DesStatus", "")
        sprItensOrc.Item(12, vRow).Value = gFunMostra(rsQuery, "NomContato", "")
        sprItensOrc.Item(13, vRow).Value = gFunMostra(rsQuery, "NomFunc", "")
        sprItensOrc.Item(14, vRow).Value = gFunMostra(rsQuery, "INDICE", "")

    End Sub
    ''' <summary>
    ''' Sends one T-SQL batch that reads the sales record with SeqReg = vSeqReg and then updates or
    ''' inserts its EveProcesso entry. The entry is identified by TipDoc 'ORCA' and CodDoc =
    ''' vSeqReg, so calling this again for the same record updates the entry instead of adding a
    ''' duplicate.
    ''' </summary>
    Public Sub mSubAdicionaProcesso(ByVal vSeqReg As Integer)
        Dim vQryStr As String
        Dim vQuebra As String = vbNewLine

        vQryStr = "" : vQryStr = vQryStr & "DECLARE " & vQuebra
        vQryStr = vQryStr & "    @CodPro    integer, " & vQuebra
        vQryStr = vQryStr & "    @Descricao varchar(255), " & vQuebra
        vQryStr = vQryStr & "    @DtaFec    datetime, " & vQuebra
        vQryStr = vQryStr & "    @FlaFec    int, " & vQuebra
        vQryStr = vQryStr & "    @CodCli    int " & vQuebra
        ' The variables are filled by assignment. If no StMovPedVenda row matches, they stay NULL
        ' and those NULLs are what gets written below.
        vQryStr = vQryStr & "SELECT  " & vQuebra
        vQryStr = vQryStr & "   @CodCli    =SeqCli,  " & vQuebra
        vQryStr = vQryStr & "   @Descricao = CASE  " & vQuebra
        vQryStr = vQryStr & "                   WHEN FlaOrc = 2 THEN  " & vQuebra
        vQryStr = vQryStr & "                     'Oportunidade :' +  " & vQuebra
        ' RIGHT on a run of zeros, taking the remaining width, left-pads the number. CodLoj 5
        ' becomes "005" and CodMov 123 becomes "000123".
        vQryStr = vQryStr & "                     RIGHT('000', 3 - datalength(RTRIM(CONVERT(char(3), StMovpedVenda.CodLoj)))) + RTRIM(CONVERT(char(3), StMovpedVenda.CodLoj)) + '.' + " & vQuebra
        vQryStr = vQryStr & "                     RIGHT('000000', 6 - datalength(RTRIM(CONVERT(char(8), StMovpedVenda.CodMov)))) + RTRIM(CONVERT(char(8), StMovpedVenda.CodMov))  " & vQuebra
        ' FlaOrc = 2 is labelled as an opportunity. FlaOrc = 1 without a CodPed is labelled as a
        ' quote. Everything else is labelled as an order using CodPed.
        vQryStr = vQryStr & "                   WHEN FlaOrc = 1 AND COALESCE(CodPed, '') = '' THEN  " & vQuebra
        vQryStr = vQryStr & "                     'Orçamento :' +  " & vQuebra
        vQryStr = vQryStr & "                     COALESCE(CodOrc, '') " & vQuebra
        vQryStr = vQryStr & "                   ELSE  " & vQuebra
        vQryStr = vQryStr & "                     'Pedido :' +  " & vQuebra
        vQryStr = vQryStr & "                     COALESCE(CodPed, '') " & vQuebra
        vQryStr = vQryStr & "                END,   " & vQuebra
        ' While neither approved nor refused, FlaFec and DtaFec are NULL. Once either flag is set,
        ' FlaFec is 1 and DtaFec is copied from the source row.
        vQryStr = vQryStr & "   @FlaFec =    CASE  " & vQuebra
        vQryStr = vQryStr & "                   WHEN COALESCE(FlaOrcApro,0) = 0 AND COALESCE(FlaOrcRecu,0) = 0 THEN NULL  " & vQuebra
        vQryStr = vQryStr & "                   ELSE 1 " & vQuebra
        vQryStr = vQryStr & "                END , " & vQuebra
        vQryStr = vQryStr & "   @DtaFec =    CASE  " & vQuebra
        vQryStr = vQryStr & "                   WHEN COALESCE(FlaOrcApro,0) = 0 AND COALESCE(FlaOrcRecu,0) = 0 THEN NULL  " & vQuebra
        vQryStr = vQryStr & "                   ELSE DtaFec " & vQuebra
        vQryStr = vQryStr & "                END " & vQuebra
        vQryStr = vQryStr & "FROM  " & vQuebra
        vQryStr = vQryStr & "   StMovPedVenda " & vQuebra
        vQryStr = vQryStr & "WHERE " & vQuebra
        vQryStr = vQryStr & "   StMovPedVenda.SeqReg = " & Str(vSeqReg) & " " & vQuebra
        vQryStr = vQryStr & " " & vQuebra
        ' This existence check decides between updating the entry and inserting it.
        vQryStr = vQryStr & "IF EXISTS (" & vQuebra
        vQryStr = vQryStr & "     SELECT " & vQuebra
        vQryStr = vQryStr & "        * " & vQuebra
        vQryStr = vQryStr & "     FROM " & vQuebra
        vQryStr = vQryStr & "        EveProcesso " & vQuebra
        vQryStr = vQryStr & "     WHERE " & vQuebra
        vQryStr = vQryStr & "        TipDoc = 'ORCA' AND " & vQuebra
        vQryStr = vQryStr & "        CodDoc = " & Str(vSeqReg) & " ) " & vQuebra
        ' The update rewrites DesPro, FlaFec and DtaFec. CodPro and DtaAbe are set only on insert.
        vQryStr = vQryStr & "   UPDATE " & vQuebra
        vQryStr = vQryStr & "      EveProcesso " & vQuebra
        vQryStr = vQryStr & "   SET " & vQuebra
        vQryStr = vQryStr & "      DesPro  = @Descricao , " & vQuebra
        vQryStr = vQryStr & "      FlaFec  = @FlaFec , " & vQuebra
        vQryStr = vQryStr & "      DtaFec  = @DtaFec " & vQuebra
        vQryStr = vQryStr & "   WHERE " & vQuebra
        vQryStr = vQryStr & "      TipDoc = 'ORCA' AND " & vQuebra
        vQryStr = vQryStr & "      CodDoc = " & Str(vSeqReg) & " " & vQuebra
        vQryStr = vQryStr & "ELSE " & vQuebra
        vQryStr = vQryStr & "   BEGIN   "
        vQryStr = vQryStr & " " & vQuebra
        vQryStr = vQryStr & "   SELECT " & vQuebra
        ' The new process number is one more than the highest CodPro for this client's 'CLI'
        ' entries. COALESCE makes the first process for a client number 1.
        vQryStr = vQryStr & "      @CodPro = MAX(CodPro) " & vQuebra
        vQryStr = vQryStr & "   FROM " & vQuebra
        vQryStr = vQryStr & "      EveProcesso " & vQuebra
        vQryStr = vQryStr & "   WHERE " & vQuebra
        vQryStr = vQryStr & "      TipMov = 'CLI' AND " & vQuebra
        vQryStr = vQryStr & "      CodMov =  @CodCli " & vQuebra
        vQryStr = vQryStr & " " & vQuebra
        vQryStr = vQryStr & "   SELECT " & vQuebra
        vQryStr = vQryStr & "      @CodPro = COALESCE(@CodPro,0) + 1 " & vQuebra
        vQryStr = vQryStr & "" & vQuebra
        vQryStr = vQryStr & "   INSERT INTO EveProcesso " & vQuebra
        vQryStr = vQryStr & "      ( " & vQuebra
        vQryStr = vQryStr & "        TipMov, " & vQuebra
        vQryStr = vQryStr & "        CodMov, " & vQuebra
        vQryStr = vQryStr & "        CodPro, " & vQuebra
        vQryStr = vQryStr & "        DesPro, " & vQuebra
        vQryStr = vQryStr & "        DtaAbe, " & vQuebra
        vQryStr = vQryStr & "        FlaFec, " & vQuebra
        vQryStr = vQryStr & "        DtaFec, " & vQuebra
        vQryStr = vQryStr & "        TipDoc, " & vQuebra
        vQryStr = vQryStr & "        CodDoc  " & vQuebra
        vQryStr = vQryStr & "      ) " & vQuebra
        vQryStr = vQryStr & "   VALUES " & vQuebra
        vQryStr = vQryStr & "      (" & vQuebra
        vQryStr = vQryStr & "        'CLI', " & vQuebra
        vQryStr = vQryStr & "        @CodCli, " & vQuebra
        vQryStr = vQryStr & "        @CodPro , " & vQuebra
        vQryStr = vQryStr & "        @Descricao , " & vQuebra
        ' DtaAbe is set to the server time at insert and is never changed by the update branch.
        vQryStr = vQryStr & "        getdate(), " & vQuebra
        vQryStr = vQryStr & "        @FlaFec, " & vQuebra
        vQryStr = vQryStr & "        @DtaFec, " & vQuebra
        vQryStr = vQryStr & "        'ORCA', " & vQuebra
        vQryStr = vQryStr & "        " & Str(vSeqReg) & " " & vQuebra
        vQryStr = vQryStr & "       ) " & vQuebra
        vQryStr = vQryStr & "   END   " & vQuebra

        Dim rsConn As New SqlConnection

        Try
            rsConn = New SqlConnection(gConnectSys)
            rsConn.Open()
        Catch objException As Exception
            MsgBox(objException.Message)
            Exit Sub
        End Try

        ' Runs the whole batch on a connection opened only for this call, then closes it.
        gFunExeSQL(rsConn, vQryStr, False, "")

        rsConn.Close()
    End Sub
End Class
