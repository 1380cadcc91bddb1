' Builds the tax-related parts of a sales note form: observation texts for the note's CFOP codes,
' and a CFOP code for each item. CFO_mFunPegaObs collects observation text from the
' natural-operation tables and from the company record into mObsNatOper and mObsNatCorp. It then
' passes each text to mSubTrataObs, which expands its <<...>> placeholders with database or form
' values and writes the result into a text box. CFO_mFunPreencheItem uses mFunGetCST to derive the
' CST from an item's tax situation, searches SysNatOperacao with progressively looser filters, and
' stores the chosen code on the item. Every method that queries opens its own connection from
' gConnectSys and closes it before returning.
Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

#Region " Funcoes Tributárias "

    Sub CFO_mFunPegaObs()
        ' When either flag is set, returns before anything is read, so both observation fields and
        ' both text boxes keep their previous content.
        If mnNotFlaCpl Or mnNotFlaAju Then Exit Sub

        Dim ctypesql As New SqlClient.SqlConnection
        Dim strsql As String
        Dim tRs As SqlClient.SqlDataReader = Nothing
        Dim nCount As Integer
        Dim bAchou As Boolean
        ' If the connection cannot be opened, the error is shown and the method exits without
        ' resetting the observation fields.
        Try
            ctypesql = New SqlClient.SqlConnection(gConnectSys)
            ctypesql.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' Both fields are built only by appending below, so they are cleared first to keep text
        ' from an earlier call out of the result.
        mObsNatOper = ""
        mObsNatCorp = ""

        bAchou = False

        strsql = ""
        strsql = strsql & "SELECT "
        ' COALESCE prefers the state-specific row in SysNatEst, matched on CFOP and the customer
        ' UF in txtEndUF, over the general SysNatOperacao text. MAX collapses each CFOP group to
        ' one value.
        strsql = strsql & "   MAX(COALESCE(SysNatEst.Observacao, SysNatOperacao.Observacao)) AS Observacao, "
        strsql = strsql & "   MAX(COALESCE(SysNatEst.ObsCorNot, SysNatOperacao.ObsCorNot)) AS ObsCorNot "
        strsql = strsql & "FROM "
        strsql = strsql & "   SysNatOperacao "
        strsql = strsql & "   LEFT JOIN SysNatEst "
        strsql = strsql & "      ON SysNatEst.CodCfo = SysNatoperacao.CodCfo AND "
        strsql = strsql & "         SysNatEst.UF     = '" & Replace(txtEndUF.Text, "'", "''") & "' "
        strsql = strsql & "WHERE "
        ' The loop stops at UBound - 1, so the last array slot is never read. Entries that are
        ' blank in their first four characters are skipped. Each other entry appends "CodCfo = 'x'
        ' OR ", and bAchou records that at least one condition exists.
        For nCount = 0 To UBound(msCodCFOP) - 1
            If Mid(msCodCFOP(nCount).CodCFOP, 1, 4) <> "" Then
                bAchou = True
                strsql = strsql & "   SysNatOperacao.CodCfo = '" & Replace(msCodCFOP(nCount).CodCFOP, "'", "''") & "' OR "
            End If
        Next
        If bAchou Then
            ' Drops the trailing "OR ", so "'5102' OR " becomes "'5102' ". With no codes the WHERE
            ' clause would be empty, so the whole query is skipped and only the company text below
            ' is used.
            strsql = Mid(strsql, 1, Len(strsql) - 3)
            strsql = strsql & "GROUP BY "
            strsql = strsql & "   SysNatOperacao.CodCfo "
            strsql = strsql & "ORDER BY "
            strsql = strsql & "   SysNatOperacao.CodCfo "
            If gSubOpenDynaset(ctypesql, strsql, tRs, 0) Then
                ' Returns one row per CFOP in code order. Non-empty texts are joined with line
                ' breaks, so CFOPs with texts "A" and "B" give "A", a newline, then "B".
                Do While tRs.Read
                    If gFunMostra(tRs, "Observacao", "") <> "" Then
                        If mObsNatOper <> "" Then
                            mObsNatOper = mObsNatOper + vbNewLine + gFunMostra(tRs, "Observacao", "")
                        Else
                            mObsNatOper = gFunMostra(tRs, "Observacao", "")
                        End If
                    End If
                    If gFunMostra(tRs, "ObsCorNot", "") <> "" Then
                        If mObsNatCorp <> "" Then
                            mObsNatCorp = mObsNatCorp + vbNewLine + gFunMostra(tRs, "ObsCorNot", "")
                        Else
                            mObsNatCorp = gFunMostra(tRs, "ObsCorNot", "")
                        End If
                    End If
                Loop
                tRs.Close()
            End If
        End If

        ' The company row chosen by mnSeqEmp adds DadAdiNot to the general observation and its
        ' ObsCorNot to the second text, after any CFOP texts.
        strsql = ""
        strsql = strsql & "SELECT "
        strsql = strsql & "   DadAdiNot, "
        strsql = strsql & "   ObsCorNot "
        strsql = strsql & "FROM "
        strsql = strsql & "   SysEmpresa "
        strsql = strsql & "WHERE "
        strsql = strsql & "   SeqReg = " & Str(mnSeqEmp) & " "
        If gSubOpenDynaset(ctypesql, strsql, tRs, 0) Then
            If tRs.Read Then
                If gFunMostra(tRs, "DadAdiNot", "") <> "" Then
                    If mObsNatOper <> "" Then
                        mObsNatOper = mObsNatOper + vbNewLine + gFunMostra(tRs, "DadAdiNot", "")
                    Else
                        mObsNatOper = gFunMostra(tRs, "DadAdiNot", "")
                    End If
                End If
                If gFunMostra(tRs, "ObsCorNot", "") <> "" Then
                    If mObsNatCorp <> "" Then
                        mObsNatCorp = mObsNatCorp + vbNewLine + gFunMostra(tRs, "ObsCorNot", "")
                    Else
                        mObsNatCorp = gFunMostra(tRs, "ObsCorNot", "")
                    End If
                End If
            End If
            tRs.Close()
        End If

        ctypesql.Close()

        ' mSubTrataObs fills a box from the source text only when the box is empty, so both boxes
        ' are cleared to force the freshly built texts to be used.
        txtObsNatOpe.Text = ""
        txtObsNatCorp.Text = ""
        mSubTrataObs(mObsNatOper, txtObsNatOpe)
        mSubTrataObs(mObsNatCorp, txtObsNatCorp)
    End Sub

    ''' <summary>
    ''' Placeholders take the form &lt;&lt;Table.Field|Format|Title|Condition&gt;&gt;. The method
    ''' reads values for all placeholders in one query on the current sales note (mnSeqReg), fills
    ''' the placeholders that have no table from form fields, and writes the result into vTextBox.
    ''' Each filled value is placed between Chr(3) and Chr(4) markers.
    ''' </summary>
    Sub mSubTrataObs(ByRef vTextoOrige As String, ByRef vTextBox As TextBox)
        Dim ctypesql As New SqlClient.SqlConnection
        Dim sqlSql As String
        Dim vNumIni As Integer
        Dim vNumFim As Integer
        Dim vNumContFim As Integer
        Dim vInfo As String
        Dim vEndereco As String
        Dim vVetConf() As tyObsConf
        Dim nCount As Integer
        Dim tTab As String = ""
        Dim tRs As SqlClient.SqlDataReader = Nothing
        Dim nIND1 As Integer
        Dim nIND2 As Integer
        Dim vTextMsg As String
        Try
            ctypesql = New SqlClient.SqlConnection(gConnectSys)
            ctypesql.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Try
        'COLOCA AS OBSERVACOES GERAL
        sqlSql = vTextoOrige
        vNumIni = 1
        ' vVetConf always keeps one spare slot at the end: each placeholder grows the array by one
        ' and fills index UBound - 1, so the valid entries are 0 to UBound - 1.
        ReDim vVetConf(0)
        Do While InStr(vNumIni, sqlSql, "<<") > 0
            ' vNumFim points at the second '<'. For "x<<A.B>>", "<<" is found at 2, so vNumFim =
            ' 3. ">>" is found at 7, so vInfo = Mid(s, 4, 3) = "A.B". The search resumes at the
            ' ">>". A "<<" with no closing ">>" ends parsing.
            vNumFim = InStr(vNumIni, sqlSql, "<<") + 1
            If InStr(vNumFim, sqlSql, ">>") > 0 Then
                vNumContFim = InStr(vNumFim, sqlSql, ">>")
                vInfo = Mid(sqlSql, vNumFim + 1, vNumContFim - vNumFim - 1)
                vNumIni = vNumContFim
                ReDim Preserve vVetConf(UBound(vVetConf) + 1)
                vVetConf(UBound(vVetConf) - 1).texto = vInfo
                ' Successive gFunPegaPalDelimitado calls on vInfo supply, in order, the field
                ' name, format, title and condition.
                vVetConf(UBound(vVetConf) - 1).NomCampo = gFunPegaPalDelimitado(vInfo, "|")
                vVetConf(UBound(vVetConf) - 1).Formato = gFunPegaPalDelimitado(vInfo, "|")
                vVetConf(UBound(vVetConf) - 1).Titulo = gFunPegaPalDelimitado(vInfo, "|")
                vVetConf(UBound(vVetConf) - 1).Condicao = gFunPegaPalDelimitado(vInfo, "|")
                ' Splits at the first dot into table and field. Without a dot the table stays
                ' empty, and the value is taken from the form further down.
                If InStr(vVetConf(UBound(vVetConf) - 1).NomCampo, ".") > 0 Then
                    vVetConf(UBound(vVetConf) - 1).NomTabela = Mid(vVetConf(UBound(vVetConf) - 1).NomCampo, 1, InStr(vVetConf(UBound(vVetConf) - 1).NomCampo, ".") - 1)
                    vVetConf(UBound(vVetConf) - 1).NomCampo = Mid(vVetConf(UBound(vVetConf) - 1).NomCampo, InStr(vVetConf(UBound(vVetConf) - 1).NomCampo, ".") + 1)
                End If
            Else
                Exit Do
            End If
        Loop

        tRs = Nothing
        tTab = ""
        ' Each entry is aliased CAMPO plus a three-digit index, so entry 2 becomes CAMPO002 and
        ' the reader column lines up with the array position. Table "SQL" inserts the field text
        ' as a raw parenthesized expression.
        For nCount = 0 To UBound(vVetConf) - 1
            If Trim(vVetConf(nCount).NomTabela) = "SQL" Then
                tTab = tTab & "   (" & Trim(vVetConf(nCount).NomCampo) & ") AS CAMPO" & Format(nCount, "000") & " , "
            ElseIf Trim(vVetConf(nCount).NomTabela) <> "" Then
                tTab = tTab & "   " & Trim(vVetConf(nCount).NomTabela) & "." & Trim(vVetConf(nCount).NomCampo) & " AS CAMPO" & Format(nCount, "000") & " , "
            End If
        Next

        If Trim(tTab) <> "" Then
            ' Removes the trailing ", " left by the last select item.
            tTab = Mid(tTab, 1, Len(tTab) - 2)
            tTab = "SELECT " & tTab
            ' Placeholders can reference any table joined here. StEndCob and StEndEnt are the
            ' customer's billing (CB) and delivery (EN) addresses.
            tTab = tTab & "FROM "
            tTab = tTab & "   StMovNotaVda "
            tTab = tTab & "   LEFT JOIN SysNatOperacao "
            tTab = tTab & "      ON SysNatOperacao.CodCFO = stMovNotaVda.CfoOpr "
            tTab = tTab & "   LEFT JOIN SysFuncionario "
            tTab = tTab & "      ON SysFuncionario.SeqReg = stMovNotaVda.SeqVend  "
            tTab = tTab & "   LEFT JOIN StCliente "
            tTab = tTab & "      ON StCliente.SeqReg = stMovNotaVda.SeqCli "
            tTab = tTab & "   LEFT JOIN StClienteEnd StEndCob "
            tTab = tTab & "      ON StEndCob.SeqCli = StCliente.SeqReg AND "
            tTab = tTab & "         StEndCob.TipEnd = 'CB' "
            tTab = tTab & "   LEFT JOIN StClienteEnd StEndEnt "
            tTab = tTab & "      ON StEndEnt.SeqCli = StCliente.SeqReg AND "
            tTab = tTab & "         StEndEnt.TipEnd = 'EN' "
            tTab = tTab & "   LEFT JOIN StMovPedVenda "
            tTab = tTab & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND "
            tTab = tTab & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND "
            tTab = tTab & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc "

            tTab = tTab & "WHERE "
            tTab = tTab & "   StMovNotaVda.SeqReg = " & Trim(mnSeqReg) & " "
            If gSubOpenDynaset(ctypesql, tTab, tRs, 0) Then
                If tRs.Read Then
                    For nCount = 0 To UBound(vVetConf) - 1
                        If Trim(vVetConf(nCount).NomTabela) <> "" Then
                            ' A NULL column leaves Valor unset. A numeric zero with condition "1"
                            ' becomes blank. Any other numeric value is formatted with Formato
                            ' when one is given.
                            If VarType(tRs("CAMPO" & Format(nCount, "000"))) = vbNull Then
                            ElseIf VarType(tRs("CAMPO" & Format(nCount, "000"))) = vbCurrency Or VarType(tRs("CAMPO" & Format(nCount, "000"))) = vbDecimal Or VarType(tRs("CAMPO" & Format(nCount, "000"))) = vbDouble Or VarType(tRs("CAMPO" & Format(nCount, "000"))) = vbInteger Or VarType(tRs("CAMPO" & Format(nCount, "000"))) = vbLong Then
                                If tRs("CAMPO" & Format(nCount, "000")) = 0 And vVetConf(nCount).Condicao = "1" Then
                                    vVetConf(nCount).Valor = ""
                                Else
                                    If vVetConf(nCount).Formato <> "" Then
                                        vVetConf(nCount).Valor = Format(tRs("CAMPO" & Format(nCount, "000")), vVetConf(nCount).Formato)
                                    Else
                                        vVetConf(nCount).Valor = tRs("CAMPO" & Format(nCount, "000"))
                                    End If
                                End If
                            Else
                                ' CfoOpr is shown as its first digit, a dot, then the next three,
                                ' so "5102" becomes "5.102".
                                If vVetConf(nCount).NomCampo = "CfoOpr" Then
                                    vVetConf(nCount).Valor = Mid(tRs("CAMPO" & Format(nCount, "000")), 1, 1) & "." & Mid(tRs("CAMPO" & Format(nCount, "000")), 2, 3)
                                Else
                                    If vVetConf(nCount).Formato <> "" Then
                                        vVetConf(nCount).Valor = Format(tRs("CAMPO" & Format(nCount, "000")), vVetConf(nCount).Formato)
                                    Else
                                        vVetConf(nCount).Valor = tRs("CAMPO" & Format(nCount, "000"))
                                    End If
                                End If
                            End If
                        Else
                            vVetConf(nCount).Valor = ""
                        End If
                    Next
                End If
                tRs.Close()
            End If
        End If

        ' Entries without a table take values from form state. For example, VlrBaseSubCpa becomes
        ' "R$" plus the base formatted as "#,##0.00", with separators depending on the current
        ' culture.
        For nCount = 0 To UBound(vVetConf) - 1
            If Trim(vVetConf(nCount).NomTabela) = "" Then
                If UCase(vVetConf(nCount).NomCampo) = UCase("VlrBaseSubCpa") Then
                    vVetConf(nCount).Valor = "R$" & Format(mnVlrBaseICMSSubCpa, "#,##0.00")
                ElseIf UCase(vVetConf(nCount).NomCampo) = UCase("CodPed") Then
                    vVetConf(nCount).Valor = txtCodPed.Text
                ElseIf UCase(vVetConf(nCount).NomCampo) = UCase("CodPedCli") Then
                    vVetConf(nCount).Valor = txtCodPedCli.Text
                ElseIf UCase(vVetConf(nCount).NomCampo) = UCase("VlrICMSSubCpa") Then
                    vVetConf(nCount).Valor = Format(mnVlrICMSSubCpa, "#,##0.00")
                ElseIf UCase(vVetConf(nCount).NomCampo) = UCase("EndEntrega") Then
                    ' An address is built only when the street name is filled; otherwise the value
                    ' is blank.
                    If txtEndNom_ent.Text <> "" Then
                        vEndereco = txtEndLog_ent.Text & " " & txtEndNom_ent.Text & " " & txtEndNum_ent.Text & " - " & _
                            txtEndBai_ent.Text & " C.E.P " & txtEndCEP_ent.Text & "-" & _
                            txtEndCid_ent.Text & "-" & txtEndUF_ent.Text
                    Else
                        vEndereco = ""
                    End If
                    vVetConf(nCount).Valor = vEndereco
                ElseIf UCase(vVetConf(nCount).NomCampo) = UCase("EndCobranca") Then
                    If txtEndNom_cob.Text <> "" Then
                        vEndereco = txtEndLog_cob.Text & " " & txtEndNom_cob.Text & " " & txtEndNum_cob.Text & " - " & _
                            txtEndBai_cob.Text & " C.E.P " & txtEndCEP_cob.Text & "-" & _
                            txtEndCid_cob.Text & "-" & txtEndUF_cob.Text
                    Else
                        vEndereco = ""
                    End If
                    vVetConf(nCount).Valor = vEndereco
                End If
            End If
        Next
        ' Text already in the box is kept and re-filled, so a box filled on an earlier call gets
        ' its marker contents updated.
        If vTextBox.Text = "" Then vTextBox.Text = sqlSql
        vTextMsg = vTextBox.Text
        nIND2 = 1
        ' Each "<<...>>" is collapsed into an empty Chr(3)Chr(4) pair, so "Ped <<CodPed>> ok"
        ' becomes "Ped ", the pair, then " ok". An unclosed "<<" cuts off the rest of the text and
        ' leaves a pair at that point.
        Do While InStr(vTextMsg, "<<") > 0
            nIND1 = InStr(vTextMsg, "<<")
            If InStr(nIND1, vTextMsg, ">>") > 0 Then
                nIND2 = InStr(nIND1, vTextMsg, ">>")
                vTextMsg = Mid(vTextMsg, 1, nIND1 - 1) & Chr(3) & Chr(4) & Mid(vTextMsg, nIND2 + 2)
            Else
                vTextMsg = Mid(vTextMsg, 1, nIND1 - 1) & Chr(3) & Chr(4)
            End If
        Loop
        vTextBox.Text = vTextMsg
        nIND2 = 1
        ' Pairs the nth marker with the nth entry, from left to right, and replaces whatever lies
        ' between Chr(3) and Chr(4) with the title, a space and the value. When markers run out, a
        ' new pair is appended at the end. A blank value with condition "1" leaves an empty pair.
        For nCount = 0 To UBound(vVetConf) - 1
            nIND1 = InStr(nIND2, vTextMsg, Chr(3))
            If nIND1 = 0 Then
                If Trim(vVetConf(nCount).Valor) = "" And vVetConf(nCount).Condicao = "1" Then
                    vTextMsg = vTextMsg & Chr(3) & Chr(4)
                Else
                    vTextMsg = vTextMsg & Chr(3) & vVetConf(nCount).Titulo & " " & vVetConf(nCount).Valor & Chr(4)
                End If
                nIND2 = Len(vTextMsg)
            Else
                nIND2 = InStr(nIND1, vTextMsg, Chr(4))
                ' With no Chr(4) after the Chr(3), nIND2 equals nIND1, so all text after the
                ' Chr(3) is kept after the inserted value.
                If nIND2 = 0 Then nIND2 = nIND1
                If Trim(vVetConf(nCount).Valor) = "" And vVetConf(nCount).Condicao = "1" Then
                    vTextMsg = Mid(vTextMsg, 1, nIND1 - 1) & Chr(3) & Chr(4) & Mid(vTextMsg, nIND2 + 1)
                Else
                    vTextMsg = Mid(vTextMsg, 1, nIND1 - 1) & Chr(3) & vVetConf(nCount).Titulo & " " & vVetConf(nCount).Valor & Chr(4) & Mid(vTextMsg, nIND2 + 1)
                End If
            End If
        Next
        ' The markers remain in the box as control characters; only the surrounding spaces are
        ' trimmed.
        vTextBox.Text = Trim(vTextMsg)
        Finally
            ' The connection is closed even when an exception propagates out of the method.
            ctypesql.Close()
        End Try
    End Sub

    Sub CFO_mFunPreencheItem(ByVal vItem As Integer)
        Dim ctypesql As New SqlClient.SqlConnection
        Dim strsql As String
        Dim tRs As SqlClient.SqlDataReader = Nothing
        Dim RB As Integer
        Dim PA As Integer
        Dim vnCount1 As Integer
        Dim vnCount2 As Integer
        Dim vCodCFO As String = ""
        Dim vAchou As Boolean
        Dim vCodCST As String
        Dim nIND1 As Integer
        Try
            ctypesql = New SqlClient.SqlConnection(gConnectSys)
            ctypesql.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' The CST comes from the item's tax situation code, normalized by mFunGetCST.
        vCodCST = mFunGetCST(mNotaItem(vItem).SitTrib)

        ' nIND1 is 1 only when msUF is set and differs from the customer UF, and it is compared
        ' with FlaOutUF below.
        If msUF = "" Then
            nIND1 = 0
        Else
            If msUF <> txtEndUF.Text Then
                nIND1 = 1
            Else
                nIND1 = 0
            End If
        End If

        ' The query text never uses vnCount2. With an empty CST only pass 0 runs; otherwise the
        ' same search and CFO_mFunSeek call run three times.
        For vnCount2 = 0 To 2
            If vCodCST <> "" Or vnCount2 = 0 Then
                vAchou = False
                ' Up to five attempts. Attempt 1 requires the regime (FlaRegTrib) and, when the
                ' regime index is 2 or less, FlaPadrao = 1 and a matching FlaModoVenda. Attempts 1
                ' to 4 require the CST, and CST "00" also accepts a blank CST. Attempt 5 requires
                ' the regime but drops the CST. Every attempt requires FlaOutUF and FlaEnt = 0.
                ' The first row of the first query that returns one wins, and no ORDER BY fixes
                ' which row that is.
                For vnCount1 = 1 To 5
                    strsql = ""
                    strsql = strsql & "SELECT "
                    strsql = strsql & "   CodCfo "
                    strsql = strsql & "FROM "
                    strsql = strsql & "   SysNatOperacao "
                    strsql = strsql & "WHERE "
                    If vnCount1 = 1 Or vnCount1 = 5 Then
                        strsql = strsql & "   COALESCE(FlaRegTrib,0)   = " & Trim(cboRegTrib.SelectedIndex) & " AND "
                    End If
                    If cboRegTrib.SelectedIndex <= 2 And vnCount1 = 1 Then
                        ' vnCount1 is 1 in this branch, so both inner tests pass.
                        If vnCount1 <= 2 Then
                            strsql = strsql & "   FlaPadrao = 1 AND "
                        End If
                        If vnCount1 = 1 Or vnCount1 = 2 Or vnCount1 = 3 Or vnCount1 = 5 Or vnCount1 = 6 Or vnCount1 = 7 Then
                            strsql = strsql & "   COALESCE(FlaModoVenda,0) = " & Trim(cboModoVenda.SelectedIndex) & " AND "
                        End If
                    End If
                    If vnCount1 <= 4 Then
                        If vCodCST = "00" Then
                            strsql = strsql & "   (COALESCE(CST,'') = '" & Replace(vCodCST, "'", "''") & "' OR COALESCE(CST,'') = '') AND "
                        Else
                            strsql = strsql & "   COALESCE(CST,'') = '" & Replace(vCodCST, "'", "''") & "' AND "
                        End If
                    End If
                    strsql = strsql & "   COALESCE(FlaOutUF,0) = " & Trim(nIND1) & " AND "
                    strsql = strsql & "   COALESCE(FlaEnt,0) = 0 "
                    If gSubOpenDynaset(ctypesql, strsql, tRs, 0) Then
                        If tRs.Read Then
                            vCodCFO = gFunMostra(tRs, "CodCfo", "")
                            vAchou = True
                            tRs.Close()
                            Exit For
                        Else
                            tRs.Close()
                        End If
                    End If
                Next vnCount1
                ' When no attempt finds a row, the item gets four spaces as its code, and
                ' CFO_mFunSeek receives the same value.
                If vAchou Then
                    mNotaItem(vItem).CodCfo = vCodCFO
                    RB = CFO_mFunSeek(vCodCST, mNotaItem(vItem).CodCfo)
                Else
                    mNotaItem(vItem).CodCfo = "    "
                    RB = CFO_mFunSeek(vCodCST, "    ")
                End If
            End If
        Next vnCount2

        ctypesql.Close()
    End Sub

    ''' <summary>
    ''' No return type is declared, so the function returns Object. "01" maps to "10". "00" and "0"
    ''' map to "00". A three-character code keeps its last two characters ("040" becomes "40"), a
    ''' two-character code is kept as is, and a four-character code keeps its last three. Any other
    ''' length gives "". In VB a String equals Nothing when it is empty, so "" takes the first
    ''' branch and returns Nothing.
    ''' </summary>
    Public Function mFunGetCST(ByVal vCodCST As String)
        If vCodCST = Nothing Then
            mFunGetCST = Nothing
        Else
            mFunGetCST = ""
            If vCodCST = "01" Then
                mFunGetCST = "10"
            ElseIf vCodCST = "00" Or vCodCST = "0" Or vCodCST = "" Then
                mFunGetCST = "00"
            ElseIf Len(vCodCST) = 3 Then
                mFunGetCST = Microsoft.VisualBasic.Right(vCodCST, 2)
            ElseIf Len(vCodCST) = 2 Then
                mFunGetCST = vCodCST
            ElseIf Len(vCodCST) = 4 Then
                mFunGetCST = Microsoft.VisualBasic.Right(vCodCST, 3)
            End If
        End If
    End Function

#End Region

End Class
