' Loads an existing sales invoice chosen by its number and prepares the form to issue a
' complementary invoice against it. A count query first resolves the number to one stMovNotaVda
' record; when several match, the user picks one in frmGenSelGen. The header row then fills form
' fields and form-level state such as mnCodCli, mnCodVend, mnSeqRegNFRef and msCodCFOP, and sets
' vFolha, which shapes the item query. Item rows fill sprItens and the parallel mNotaItem array
' with quantities set to zero and the original values kept, then a blank row is appended and
' mSubCalcNFComp runs over the result.
Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' vCodNot is matched as text with apostrophes doubled. One connection is opened here, shared
    ''' by every query below, and closed at the end.
    ''' </summary>
    Public Sub mSubMostraTelaNFComp(ByVal vCodNot As String, ByVal vModo As Integer)
        Dim AdoStf As SqlClient.SqlDataReader = Nothing
        Dim sSql As String
        Dim mtxtObsOld As String = ""
        Dim mObsAuto As String
        Dim mSeqReg As Integer
        Dim vFolha As Boolean
        Dim con As SqlClient.SqlConnection = New SqlClient.SqlConnection
        Dim vCodCfo As String

        ' If the connection cannot open, the error text is shown and the method returns before any
        ' control or form state is touched.
        Try
            ' Abrindo a conexao com o banco de dados
            ' ---------------------------------------
            con = New SqlClient.SqlConnection(gConnectSys)
            con.Open()
        Catch myError As Exception
            MsgBox(myError.Message)
            Exit Sub
        End Try

        ' Counts the invoices with this number for the current company and store and takes the
        ' largest SeqReg. When the count is 1, that maximum is the single match's SeqReg, so no
        ' second query is needed.
        sSql = ""
        sSql = sSql & "SELECT "
        sSql = sSql & "   COUNT(*)                  AS Qtde,  "
        sSql = sSql & "   MAX(stMovNotaVda.SeqReg)  AS SeqReg "
        sSql = sSql & "FROM "
        sSql = sSql & "   stMovNotaVda "
        sSql = sSql & "   LEFT JOIN stCliente "
        sSql = sSql & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
        sSql = sSql & "WHERE "
        sSql = sSql & "   stMovNotaVda.CodNot = '" & Replace(vCodNot, "'", "''") & "' AND "
        sSql = sSql & "   stMovNotaVda.SeqEmp = " & Str(mnSeqEmp) & " AND "
        sSql = sSql & "   stMovNotaVda.CodLoj = " & Str(mnCodLoj)
        ' If this query cannot be opened, mSeqReg keeps its default of 0.
        If gSubOpenDynaset(con, sSql, AdoStf, 0) Then
            If AdoStf.Read() = True Then
                ' Three outcomes: exactly one match is used directly, more than one opens a
                ' picker, and none leaves mSeqReg at 0. A 0 flows into the header query below, and
                ' when no header row comes back there, the manual-entry message is shown.
                If gFunMostra(AdoStf, "Qtde", 0) = 1 Then
                    mSeqReg = AdoStf("SeqReg")
                    AdoStf.Close()
                ElseIf gFunMostra(AdoStf, "Qtde", 0) > 1 Then
                    ' The reader is closed before AdoStf is reused for the list query on the same
                    ' connection.
                    AdoStf.Close()
                    sSql = ""
                    sSql = sSql & "SELECT "
                    sSql = sSql & "   stMovNotaVda.SeqReg, "
                    sSql = sSql & "   stMovNotaVda.DtaEnt, "
                    sSql = sSql & "   stCliente.NomCli "
                    sSql = sSql & "FROM "
                    sSql = sSql & "   stMovNotaVda "
                    sSql = sSql & "   LEFT JOIN stCliente "
                    sSql = sSql & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
                    sSql = sSql & "WHERE "
                    sSql = sSql & "   stMovNotaVda.CodNot = '" & Replace(vCodNot, "'", "''") & "' AND "
                    sSql = sSql & "   stMovNotaVda.SeqEmp = " & Str(mnSeqEmp) & " AND "
                    sSql = sSql & "   stMovNotaVda.CodLoj = " & Str(mnCodLoj)

                    ' The combo's Tag stays at "NaoProcura" while the list is cleared and rebuilt,
                    ' and is reset to empty only after the new data source is bound.
                    frmGenSelGen.Text = "Selecione a Nota Fiscal"
                    frmGenSelGen.cboEmpresa.Tag = ("NaoProcura")
                    frmGenSelGen.cboEmpresa.DataSource = Nothing
                    frmGenSelGen.cboEmpresa.Items.Clear()

                    Dim sFill As ArrayList = New ArrayList()
                    If gSubOpenDynaset(con, sSql, AdoStf, 0) Then
                        Do While AdoStf.Read()
                            ' Each entry shows the entry date as dd/MM/yyyy, a dash and the client
                            ' name, and carries the invoice's SeqReg as its value. Dates and names
                            ' with missing values fall back to empty text.
                            sFill.Add(New ListItem(Format(gFunMostra(AdoStf, "DtaEnt", ""), "dd/MM/yyyy") + " - " + gFunMostra(AdoStf, "NomCli", ""), gFunMostra(AdoStf, "SeqReg", 0)))
                        Loop
                        AdoStf.Close()
                    End If
                    frmGenSelGen.cboEmpresa.DataSource = sFill
                    ' The binding relies on the ListItem objects exposing properties named Tipo
                    ' and Codigo. The selected value comes back through mnCodEmp.
                    frmGenSelGen.cboEmpresa.DisplayMember = "Tipo"
                    frmGenSelGen.cboEmpresa.ValueMember = "Codigo"
                    frmGenSelGen.cboEmpresa.Tag = ""
                    frmGenSelGen.ShowDialog()
                    ' A cancelled picker gives mSeqReg = 0, which ends in the same not-found path
                    ' as an unknown number.
                    If frmGenSelGen.mnCancel = True Then
                        mSeqReg = 0
                    Else
                        mSeqReg = frmGenSelGen.mnCodEmp
                    End If
                Else
                    mSeqReg = 0
                    AdoStf.Close()
                End If
            Else
                AdoStf.Close()
            End If
        End If

        ' Header query for the chosen invoice. The ICMS rate prefers the state-specific SysNatEst
        ' rate, matched on CFOP and the client's UF, over the generic SysNatOperacao rate, and
        ' otherwise uses 0. Example: SysNatEst 18 and SysNatOperacao 12 give 18. A missing
        ' SysNatEst row yields NULL, which fails the <> 0 test, so 12 is used.
        sSql = ""
        sSql = sSql & "SELECT "
        sSql = sSql & "   stMovNotaVda.SeqReg, "
        sSql = sSql & "   stMovNotaVda.SeqEmp, "
        sSql = sSql & "   stMovNotaVda.DtaEnt, "
        sSql = sSql & "   stMovNotaVda.SeqCli, "
        sSql = sSql & "   stMovNotaVda.CodNot, "
        sSql = sSql & "   stMovNotaVda.CodSerie, "
        sSql = sSql & "   stMovNotaVda.SeqVend, "
        sSql = sSql & "   SysFuncionario.CodFunc, "
        sSql = sSql & "   SysFuncionario.NomFunc, "
        sSql = sSql & "   stMovNotaVda.CfoOpr, "
        sSql = sSql & "   stMovNotaVda.FlaIncIPI, "
        sSql = sSql & "   stMovNotaVda.FlaImpFam, "
        sSql = sSql & "   stMovNotaVda.VlrIPI, "
        sSql = sSql & "   CASE"
        sSql = sSql & "      WHEN SysNatEst.AliICMS <> 0 THEN SysNatEst.AliICMS "
        sSql = sSql & "      WHEN SysNatOperacao.AliICMS <> 0 THEN SysNatOperacao.AliICMS "
        sSql = sSql & "      ELSE 0 "
        sSql = sSql & "   END AS AliICMS, "
        sSql = sSql & "   stMovNotaVda.ImpNumDI, "
        sSql = sSql & "   stMovNotaVda.ImpDtaDI, "
        sSql = sSql & "   stMovNotaVda.ImpLocDes, "
        sSql = sSql & "   stMovNotaVda.ImpUFDes, "
        sSql = sSql & "   stMovNotaVda.ImpUFTerceiro, "
        sSql = sSql & "   stMovNotaVda.ImptpViaTransp, "
        sSql = sSql & "   stMovNotaVda.ImpvAFRMM, "
        sSql = sSql & "   stMovNotaVda.ImptpIntermedio, "
        sSql = sSql & "   stMovNotaVda.ImpCNPJAdqui, "
        sSql = sSql & "   stMovNotaVda.ImpDtaDes, "
        sSql = sSql & "   stMovNotaVda.ImpCodExp, "
        sSql = sSql & "   stMovNotaVda.ImpCodFab "
        sSql = sSql & "FROM "
        sSql = sSql & "   stMovNotaVda "
        sSql = sSql & "   LEFT JOIN StCliente "
        sSql = sSql & "      ON StCliente.SeqReg = stMovNotaVda.SeqCli "
        sSql = sSql & "   LEFT JOIN SysFuncionario  "
        sSql = sSql & "      ON SysFuncionario.SeqReg = stMovNotaVda.SeqVend  "
        sSql = sSql & "   LEFT JOIN SysNatOperacao "
        sSql = sSql & "      ON SysNatOperacao.CodCFO = stMovNotaVda.CfoOpr "
        sSql = sSql & "   LEFT JOIN SysNatEst "
        sSql = sSql & "      ON SysNatEst.CodCFO = stMovNotaVda.CfoOpr AND "
        sSql = sSql & "         SysNatEst.UF     = StCliente.EndUF "
        sSql = sSql & "   LEFT JOIN StMovPedVenda "
        sSql = sSql & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND "
        sSql = sSql & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND "
        sSql = sSql & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc "
        sSql = sSql & "WHERE "
        sSql = sSql & "   stMovNotaVda.SeqReg = " & Trim(mSeqReg) & " "

        If gSubOpenDynaset(con, sSql, AdoStf, 0) Then
            If AdoStf.Read() = True Then
                ' FlaImpFam = 1 marks the invoice as the VDAF kind. vFolha later picks the item
                ' movement type, where UN is read from, and where CodInt comes from.
                vFolha = IIf(gFunMostra(AdoStf, "FlaImpFam", 0) = 1, True, False)
                mnCodCli = gFunMostra(AdoStf, "SeqCli", 0)
                mnCodVend = gFunMostra(AdoStf, "SeqVend", 0)
                ' mnSeqRegNFRef holds the referenced invoice's SeqReg. It is set to 0 when no
                ' header row is found.
                mnSeqRegNFRef = gFunMostra(AdoStf, "SeqReg", 0)
                txtCodVend.Text = gFunMostra(AdoStf, "CodFunc", "")
                txtNomVend.Text = gFunMostra(AdoStf, "NomFunc", "")
                ' Builds the nature-of-operation note from the original invoice's number and entry
                ' date. It is written to the observation fields at the end of the method.
                mtxtObsOld = "NF EMITIDA EM VIRTUDE DE DESTAQUE DO ICMS A MENOR DA NF." + gFunMostra(AdoStf, "CodNot", "") + " DO DIA " + Format(gFunMostra(AdoStf, "Dtaent", ""), "dd/MM/yyyy")
                ' CfoOpr is split: the first 4 characters go to the masked CFOP box, and
                ' characters 5–6, read as a number, select cboNatOper. Example: "510201" gives
                ' "5102" and 1. The Validating handler is called directly with a fresh
                ' CancelEventArgs, so its follow-up logic runs as if the user had left the field.
                gSubSetValor_masked(txtCfoOpr, Mid(gFunMostra(AdoStf, "CfoOpr", ""), 1, 4), False)
                txtCfoOpr_Validating(txtCfoOpr, New System.ComponentModel.CancelEventArgs)
                gSubPreencheCombo(cboNatOper, Val(Mid(gFunMostra(AdoStf, "CfoOpr", ""), 5, 2)))

                ' ReDim Preserve makes indexes 0 and 1 available. Slot 0 receives the full CFOP,
                ' and CFO_mFunPreenche(0) is then run for that slot.
                ReDim Preserve msCodCFOP(1)
                msCodCFOP(0).CodCFOP = gFunMostra(AdoStf, "CfoOpr", "")
                CFO_mFunPreenche(0)

                vCodCfoOld = ""

                ' The original invoice's VlrIPI is used as the ICMS base, and ICMS is derived from
                ' it with the resolved rate. Example: 500 × 18 / 100 = 90.
                txtVlrBaseICM.Value = gFunMostra(AdoStf, "VlrIPI", 0)
                txtVlrICMS.Value = (gFunMostra(AdoStf, "VlrIPI", 0) * gFunMostra(AdoStf, "AliICMS", 0)) / 100
                txtImpNumDI.Text = gFunMostra(AdoStf, "ImpNumDI", "")
                ' Null import dates default to the current date and time, both here and for
                ' ImpDtaDes.
                txtImpDtaDI.Value = gFunMostra(AdoStf, "ImpDtaDI", Now)
                txtImpLocDes_0.Text = gFunMostra(AdoStf, "ImpLocDes", "")
                txtFreEndUf_1.Text = gFunMostra(AdoStf, "ImpUFDes", "")
                txtFreEndUf_3.Text = gFunMostra(AdoStf, "ImpUFTerceiro", "")
                ' Transport-mode and intermediary codes are read as text defaulting to "0", and
                ' Val turns them into the number used to select the combo entry.
                gSubPreencheCombo(cboImporta_0, Val(gFunMostra(AdoStf, "ImptpViaTransp", "0")))
                gSubPreencheCombo(cboImporta_1, Val(gFunMostra(AdoStf, "ImptpIntermedio", "0")))
                txtFreEndUf_4.Text = gFunMostra(AdoStf, "ImpCNPJAdqui", "")
                txtImpDtaDes.Value = gFunMostra(AdoStf, "ImpDtaDes", Now)
                txtImpCodExp_0.Text = gFunMostra(AdoStf, "ImpCodExp", "")
                txtImpCodExp_1.Text = gFunMostra(AdoStf, "ImpCodFab", "")
                ' ImpLocDes and ImpUFDes are each written to two controls, here and at the earlier
                ' lines.
                txtImpLocDes_1.Text = gFunMostra(AdoStf, "ImpLocDes", "")
                txtFreEndUf_2.Text = gFunMostra(AdoStf, "ImpUFDes", "")
                ' The reader is closed before mSubMostraTelaCliente runs, so the client lookup is
                ' not competing with an open reader on this connection.
                AdoStf.Close()
                ' ---------------------------------------------------------------------------
                ' Preenchendo os dados do cliente atraves do cadastro do cliente
                '----------------------------------------------------------------------------
                mSubMostraTelaCliente(mnCodCli, mnSeqAtv, False, False)
            Else
                ' Not-found path: the reference is cleared, the user is told to fill in data by
                ' hand, and the note keeps the typed number with a blank date placeholder.
                mnSeqRegNFRef = 0
                MsgBox("Atenção, NF Não encontrada, vc deve preencher as informações manualmente", MsgBoxStyle.OkOnly)
                mtxtObsOld = "NF EMITIDA EM VIRTUDE DE DESTAQUE DO ICMS A MENOR DA NF." & vCodNot & " DO DIA __/__/____"
                AdoStf.Close()
            End If
        End If

        'StMovItemVda
        sSql = ""
        ' Item query built as a UNION of two SELECTs. The first covers items whose CodMat is not
        ' gParCodigoMaterialNovo and joins the product catalog for CodInt, description and UN. The
        ' second covers items with that code and takes code, description and UN from the item row
        ' itself, with CodSeqInc 0 and an empty DesVar. Both column lists must keep the same count
        ' and order for the UNION to work.
        sSql = sSql & "SELECT "
        sSql = sSql & "   StMovItemVda.SeqReg , "
        sSql = sSql & "   StMovItemVda.SeqOrdDoc , "
        sSql = sSql & "   StMovItemVda.CodMat, "
        sSql = sSql & "   StMovItemVda.CodMatSeq , "
        sSql = sSql & "   stCadPro.CodInt          AS CodInt, "
        sSql = sSql & "   StMovItemVda.CodVar, "
        sSql = sSql & "   StMovItemVda.CodSeqInc , "
        sSql = sSql & "   StTabQtde.DesVar         as DesVar, "
        sSql = sSql & "   StMovItemVda.VlrUnit , "
        sSql = sSql & "   StMovItemVda.PerDesc, "

        sSql = sSql & "   StMovItemVda.VlrTotal    as VlrTotal, "
        sSql = sSql & "   StMovItemVda.PerIPI      as PerIPI, "
        sSql = sSql & "   StMovItemVda.PerIcms     as PerIcms, "

        sSql = sSql & "   StMovItemVda.AliICMSST   as AliICMSST, "
        sSql = sSql & "   StMovItemVda.AliICMSEst  as AliICMSEst, "
        sSql = sSql & "   StMovItemVda.AliICMSOut  as AliICMSOut, "
        ' A description stored on the item overrides the catalog description. The catalog text is
        ' used only when the item's description is NULL.
        sSql = sSql & "   COALESCE(StMovItemVda.Descricao, stCadPro.Descricao)  as Descricao, "
        ' For VDAF invoices, the unit comes from the item row. Otherwise it comes from the product
        ' catalog.
        If vFolha = True Then
            sSql = sSql & "   StMovItemVda.UN          as UN, "
        Else
            sSql = sSql & "   stCadPro.UN              as UN, "
        End If
        sSql = sSql & "   StMovItemVda.ClasFis     as ClasFis, "
        sSql = sSql & "   StMovItemVda.SitTrib     as SitTrib, "
        sSql = sSql & "   StMovItemVda.codcfo      as CodCfoIte, "
        sSql = sSql & "   StMovNotaCST.CodCFOP     as CodCfoCST, "
        sSql = sSql & "   stMovNotaVda.CfoOpr      as CodCfoNFE, "
        sSql = sSql & "   StMovItemVda.Qtde        as Qtde, "
        sSql = sSql & "   StMovItemVda.FlaServ, "

        sSql = sSql & "   StMovItemVda.ImpNumAdi, "
        sSql = sSql & "   StMovItemVda.ImpNumSeq, "
        sSql = sSql & "   StMovItemVda.ImpDesDI, "
        sSql = sSql & "   StMovItemVda.ImpCodFab, "


        sSql = sSql & "   StMovItemVda.vAFRMM, "
        sSql = sSql & "   StMovItemVda.xPed, "
        sSql = sSql & "   StMovItemVda.nItemPed, "
        sSql = sSql & "   StMovItemVda.VlrBase, "
        sSql = sSql & "   StMovItemVda.VlrICMSDeson, "
        sSql = sSql & "   StMovItemVda.VlrIcms, "
        sSql = sSql & "   StMovItemVda.FlaBasAlt, "
        sSql = sSql & "   StMovItemVda.FlaICMSAlt, "
        sSql = sSql & "   StMovItemVda.FlaBasSTAlt, "
        sSql = sSql & "   StMovItemVda.FlaICMSSTAlt, "
        sSql = sSql & "   StMovItemVda.FlaAliICMSEstAlt, "
        sSql = sSql & "   StMovItemVda.FlaAliICMSOutAlt, "
        sSql = sSql & "   StMovItemVda.VlrMVA, "

        sSql = sSql & "   StMovItemVda.vBCFCP, "
        sSql = sSql & "   StMovItemVda.pFCP, "
        sSql = sSql & "   StMovItemVda.vFCP, "
        sSql = sSql & "   StMovItemVda.vBCFCPST, "
        sSql = sSql & "   StMovItemVda.pFCPST, "
        sSql = sSql & "   StMovItemVda.vFCPST, "
        sSql = sSql & "   StMovItemVda.vBCFCPSTRet, "
        sSql = sSql & "   StMovItemVda.pFCPSTRet, "
        sSql = sSql & "   StMovItemVda.vFCPSTRet, "
        sSql = sSql & "   StMovItemVda.pST, "
        sSql = sSql & "   StMovItemVda.vBCFCPUFDest, "
        sSql = sSql & "   StMovItemVda.vICMSOp, "
        sSql = sSql & "   StMovItemVda.pDif, "
        sSql = sSql & "   StMovItemVda.vICMSDif, "

        sSql = sSql & "   StMovItemVda.VlrBaseSub, "
        sSql = sSql & "   StMovItemVda.VlrIcmsSub, "
        ' IPI per item is computed as round((VlrTotal + VlrFreteIPI, or 0 when null) × PerIPI /
        ' 100, 2). Example: (1000 + 50) × 10 / 100 = 105.00. The same expression is repeated in
        ' the second SELECT.
        sSql = sSql & "   ROUND((StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0)) * StMovItemVda.PerIPI / 100 , 2) AS VlrTotalIPI "
        sSql = sSql & "FROM "
        sSql = sSql & "   StMovItemVda "
        sSql = sSql & "   LEFT JOIN stCadPro "
        sSql = sSql & "      ON stCadPro.CodPrd = StMovItemVda.CodMat  "
        sSql = sSql & "   LEFT JOIN StTabQtde "
        sSql = sSql & "      ON StTabQtde.SeqEmp =  StMovItemVda.SeqEmp AND "
        sSql = sSql & "         StTabQtde.SeqLoj =  StMovItemVda.CodLoj AND "
        sSql = sSql & "         StTabQtde.CodPrd =  StMovItemVda.CodMat AND "
        sSql = sSql & "         StTabQtde.CodVar =  StMovItemVda.CodVar "
        sSql = sSql & "    LEFT JOIN stMovNotaVda "
        sSql = sSql & "      ON stMovNotaVda.SeqEmp = StMovItemVda.SeqEmp  AND "
        sSql = sSql & "         stMovNotaVda.CodLoj = StMovItemVda.CodLoj AND "
        sSql = sSql & "         stMovNotaVda.CodMov = StMovItemVda.CodMov "
        sSql = sSql & "    LEFT JOIN StMovNotaCST  "
        sSql = sSql & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
        ' Maps the item's SitTrib to a two-character CST to find the matching CFOP row. A trimmed
        ' byte length of 3 drops the first character (e.g. "040" → "40"), blank becomes "00", "01"
        ' becomes "10", other two-byte codes pass unchanged, and anything else becomes "00". The
        ' "01" test must come before the length-2 test, or "01" would pass through unchanged.
        sSql = sSql & "         StMovNotaCST.CodCST = CASE "
        sSql = sSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
        sSql = sSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
        sSql = sSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
        sSql = sSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
        sSql = sSql & "                                    ELSE '00' "
        sSql = sSql & "                                  END "
        sSql = sSql & "WHERE "
        ' VDAF invoices take VDAF movements. Others take VEND movements and, in this branch, only
        ' rows whose CodMovSeq is 0 or NULL.
        If vFolha = True Then
            sSql = sSql & "   StMovItemVda.TipMov = 'VDAF' AND "
        Else
            sSql = sSql & "   StMovItemVda.TipMov = 'VEND' AND "
            sSql = sSql & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
        End If
        sSql = sSql & "   stMovNotaVda.SeqReg = " & Trim(mSeqReg) & " AND "
        ' Excludes the special material code here, because it is handled by the second SELECT.
        sSql = sSql & "   StMovItemVda.CodMat <> '" & Trim(gParCodigoMaterialNovo) & "' "
        sSql = sSql & ""
        ' UNION drops rows that are identical in every column across both parts.
        sSql = sSql & "UNION "
        sSql = sSql & ""
        sSql = sSql & "SELECT "
        sSql = sSql & "   StMovItemVda.SeqReg , "
        sSql = sSql & "   StMovItemVda.SeqOrdDoc , "
        sSql = sSql & "   StMovItemVda.CodMat , "
        sSql = sSql & "   StMovItemVda.CodMatSeq , "
        sSql = sSql & "   StMovItemVda.CodMat AS CodInt, "
        sSql = sSql & "   StMovItemVda.CodVar , "
        sSql = sSql & "   0           AS CodSeqInc , "
        sSql = sSql & "   ''          AS DesVar, "
        sSql = sSql & "   StMovItemVda.VlrUnit , "
        sSql = sSql & "   StMovItemVda.PerDesc, "

        sSql = sSql & "   StMovItemVda.VlrTotal  , "
        sSql = sSql & "   StMovItemVda.PerIPI , "
        sSql = sSql & "   StMovItemVda.PerIcms , "

        sSql = sSql & "   StMovItemVda.AliICMSST   as AliICMSST, "
        sSql = sSql & "   StMovItemVda.AliICMSEst  as AliICMSEst, "
        sSql = sSql & "   StMovItemVda.AliICMSOut  as AliICMSOut, "
        sSql = sSql & "   StMovItemVda.Descricao       as Descricao, "
        sSql = sSql & "   StMovItemVda.UN , "
        sSql = sSql & "   StMovItemVda.ClasFis , "
        sSql = sSql & "   StMovItemVda.SitTrib     as SitTrib, "
        sSql = sSql & "   StMovItemVda.codcfo      as CodCfoIte, "
        sSql = sSql & "   StMovNotaCST.CodCFOP     as CodCfoCST, "
        sSql = sSql & "   stMovNotaVda.CfoOpr      as CodCfoNFE, "
        sSql = sSql & "   StMovItemVda.Qtde        as Qtde, "
        sSql = sSql & "   StMovItemVda.FlaServ, "
        sSql = sSql & "   StMovItemVda.ImpNumAdi, "
        sSql = sSql & "   StMovItemVda.ImpNumSeq, "
        sSql = sSql & "   StMovItemVda.ImpDesDI, "
        sSql = sSql & "   StMovItemVda.ImpCodFab, "
        sSql = sSql & "   StMovItemVda.vAFRMM, "
        sSql = sSql & "   StMovItemVda.xPed, "
        sSql = sSql & "   StMovItemVda.nItemPed, "
        sSql = sSql & "   StMovItemVda.VlrBase, "
        sSql = sSql & "   StMovItemVda.VlrICMSDeson, "
        sSql = sSql & "   StMovItemVda.VlrIcms, "
        sSql = sSql & "   StMovItemVda.FlaBasAlt, "
        sSql = sSql & "   StMovItemVda.FlaICMSAlt, "
        sSql = sSql & "   StMovItemVda.FlaBasSTAlt, "
        sSql = sSql & "   StMovItemVda.FlaICMSSTAlt, "
        sSql = sSql & "   StMovItemVda.FlaAliICMSEstAlt, "
        sSql = sSql & "   StMovItemVda.FlaAliICMSOutAlt, "
        sSql = sSql & "   StMovItemVda.VlrMVA, "

        sSql = sSql & "   StMovItemVda.vBCFCP, "
        sSql = sSql & "   StMovItemVda.pFCP, "
        sSql = sSql & "   StMovItemVda.vFCP, "
        sSql = sSql & "   StMovItemVda.vBCFCPST, "
        sSql = sSql & "   StMovItemVda.pFCPST, "
        sSql = sSql & "   StMovItemVda.vFCPST, "
        sSql = sSql & "   StMovItemVda.vBCFCPSTRet, "
        sSql = sSql & "   StMovItemVda.pFCPSTRet, "
        sSql = sSql & "   StMovItemVda.vFCPSTRet, "
        sSql = sSql & "   StMovItemVda.pST, "
        sSql = sSql & "   StMovItemVda.vBCFCPUFDest, "
        sSql = sSql & "   StMovItemVda.vICMSOp, "
        sSql = sSql & "   StMovItemVda.pDif, "
        sSql = sSql & "   StMovItemVda.vICMSDif, "

        sSql = sSql & "   StMovItemVda.VlrBaseSub, "
        sSql = sSql & "   StMovItemVda.VlrIcmsSub, "
        sSql = sSql & "   ROUND((StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0)) * StMovItemVda.PerIPI / 100 , 2) AS VlrTotalIPI "
        sSql = sSql & "FROM "
        sSql = sSql & "   StMovItemVda "
        sSql = sSql & "    LEFT JOIN stMovNotaVda "
        sSql = sSql & "      ON stMovNotaVda.SeqEmp = StMovItemVda.SeqEmp  AND "
        sSql = sSql & "         stMovNotaVda.CodLoj = StMovItemVda.CodLoj AND "
        sSql = sSql & "         stMovNotaVda.CodMov = StMovItemVda.CodMov "
        sSql = sSql & "    LEFT JOIN StMovNotaCST  "
        sSql = sSql & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
        sSql = sSql & "         StMovNotaCST.CodCST = CASE "
        sSql = sSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
        sSql = sSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
        sSql = sSql & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
        sSql = sSql & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
        sSql = sSql & "                                    ELSE '00' "
        sSql = sSql & "                                  END "
        sSql = sSql & "WHERE "
        ' The second part filters on the same movement type. Its CodMovSeq 0-or-NULL condition
        ' applies to both kinds of invoice.
        If vFolha = True Then
            sSql = sSql & "   StMovItemVda.TipMov = 'VDAF' AND "
        Else
            sSql = sSql & "   StMovItemVda.TipMov = 'VEND' AND "
        End If
        sSql = sSql & "   stMovNotaVda.SeqReg = " & Trim(mSeqReg) & " AND "
        sSql = sSql & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
        sSql = sSql & "   StMovItemVda.CodMat = '" & Trim(gParCodigoMaterialNovo) & "' "
        ' This ORDER BY sorts the combined result by document order, then material code, then
        ' variant.
        sSql = sSql & "ORDER BY "
        sSql = sSql & "   StMovItemVda.SeqOrdDoc, "
        sSql = sSql & "   StMovItemVda.CodMat, "
        sSql = sSql & "   StMovItemVda.CodVar "

        ' The grid and mNotaItem are reset together. Each added row grows the array to Rows.Count,
        ' so its upper bound is always one past the last row index. Example: on the first row
        ' Count is 1, lin is 0, and mNotaItem spans 0..1.
        sprItens.Rows.Clear()
        ReDim mNotaItem(0)
        If gSubOpenDynaset(con, sSql, AdoStf, 0) Then
            Do While AdoStf.Read()
                sprItens.Rows.Add()
                ' Row headers show 1-based row numbers.
                sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
                Dim lin As Integer = sprItens.Rows.Count - 1
                ReDim Preserve mNotaItem(sprItens.Rows.Count)

                ' When gParCodMatInt is nonzero, the grid shows the internal product code instead
                ' of CodMat.
                If gParCodMatInt <> 0 Then
                    sprItens(0, lin).Value = gFunMostra(AdoStf, "CodInt", "")
                Else
                    sprItens(0, lin).Value = gFunMostra(AdoStf, "CodMat", "")
                End If


                sprItens(1, lin).Value = gFunMostra(AdoStf, "DESCRICAO", "")  ' descricao
                sprItens(5, lin).Value = gFunMostra(AdoStf, "UN", "")
                ' Quantity, price-type and total columns start at zero, each formatted with its
                ' own decimal-place setting. Example: gParQtdCasaDec of 3 gives "0.000".
                If Val(gParQtdCasaDec) = 0 Then
                    sprItens(6, lin).Value = Format(0, "0")
                Else
                    sprItens(6, lin).Value = Format(0, "0." & New String("0", Val(gParQtdCasaDec)))
                End If

                sprItens(7, lin).Value = Format(0, "0." & New String("0", Val(gParMatCasaDecVend)))
                sprItens(8, lin).Value = Format(0, "0.00")

                sprItens(9, lin).Value = Format(0, "0." & New String("0", Val(gParVenCasaDec)))

                ' CFOP precedence for the row: the item's own codcfo, then the CFOP from the
                ' invoice's CST table, then the invoice header CFOP.
                If gFunMostra(AdoStf, "CodCfoIte", "") <> "" Then
                    vCodCfo = gFunMostra(AdoStf, "CodCfoIte", "")
                Else
                    If gFunMostra(AdoStf, "CodCfoCST", "") <> "" Then
                        vCodCfo = gFunMostra(AdoStf, "CodCfoCST", "")
                    Else
                        vCodCfo = gFunMostra(AdoStf, "CodCfoNFE", "")
                    End If
                End If
                sprItens(4, lin).Value = vCodCfo
                mNotaItem(lin).FlaServ = gFunMostra(AdoStf, "FlaServ", 0)

                ' Servicos
                If mNotaItem(lin).FlaServ = 0 Then
                    sprItens.Rows(lin).DefaultCellStyle.ForeColor = Color.Black
                    ' The ICMS rate column is zeroed with gParICMCasaDec decimals, or as a bare
                    ' "0" when that setting is 0.
                    If gParICMCasaDec = 0 Then
                        sprItens(mColICM, lin).Value = Format(0, "0")
                    Else
                        sprItens(mColICM, lin).Value = Format(0, "0." & New String("0", Val(gParICMCasaDec)))
                    End If
                    sprItens(mColIPI, lin).Value = Format(0, "0.00")
                    sprItens(2, lin).Value = gFunMostra(AdoStf, "ClasFis", "")    ' classificacao fiscal
                    sprItens(3, lin).Value = gFunMostra(AdoStf, "SitTrib", "")    ' situacao tributaria
                    ' Stored amounts are formatted to 2 decimals. The base, ICMS, ST base and ST
                    ' ICMS cells get the grid font and the Control background colour.
                    sprItens(mColIDS, lin).Value = Format(gFunMostra(AdoStf, "VlrICMSDeson", ""), "0.00")    ' vlr icmsdeso
                    sprItens(mColBAS, lin).Value = Format(gFunMostra(AdoStf, "VlrBase", ""), "0.00")    ' vlr base
                    sprItens(mColBAS, lin).Style.Font = (sprItens.DefaultCellStyle.Font)
                    sprItens(mColBAS, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(mColVlrICMS, lin).Value = Format(gFunMostra(AdoStf, "VlrICms", ""), "0.00")    ' vlr icms
                    sprItens(mColVlrICMS, lin).Style.Font = (sprItens.DefaultCellStyle.Font)
                    sprItens(mColVlrICMS, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    ' A VlrMVA read as -1 (the default used for NULL) leaves the MVA cell blank
                    ' with the Control background. Any other value is shown with the grid's
                    ' default background.
                    If gFunMostra(AdoStf, "VlrMVA", -1) = -1 Then
                        sprItens(mColIVA, lin).Value = ""
                        sprItens(mColIVA, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    Else
                        sprItens(mColIVA, lin).Value = Format(gFunMostra(AdoStf, "VlrMVA", 0), "0.00")
                        sprItens(mColIVA, lin).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                    End If
                    sprItens(16, lin).Value = Format(gFunMostra(AdoStf, "AliICMSOut", ""), "0.00")    ' icms
                    sprItens(mColIra, lin).Value = Format(gFunMostra(AdoStf, "AliICMSEst", ""), "0.00")    ' icms estado
                    sprItens(mColBasST, lin).Value = Format(gFunMostra(AdoStf, "VlrBaseSub", ""), "0.00")    ' Bas ICMS ST
                    sprItens(mColBasST, lin).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColBasST, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(mColICMST, lin).Value = Format(gFunMostra(AdoStf, "VlrIcmsSub", ""), "0.00")    ' vlr icms estado
                    sprItens(mColICMST, lin).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColICMST, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(20, lin).Value = Format(gFunMostra(AdoStf, "pFCP", ""), "0.00")    ' vlr icms fecp

                Else
                    ' These rows get zero in every tax column, and the MVA cell is left blank.
                    sprItens.Rows(lin).DefaultCellStyle.ForeColor = Color.Navy
                    sprItens(mColICM, lin).Value = 0    ' aliq icms
                    sprItens(mColIPI, lin).Value = 0    ' aliq ipi
                    sprItens(2, lin).Value = 0          ' classificacao fiscal
                    sprItens(3, lin).Value = 0          ' situacao tributaria
                    sprItens(mColBAS, lin).Value = 0    ' vlr base
                    sprItens(mColVlrICMS, lin).Value = 0    ' vlr icns
                    sprItens(mColIDS, lin).Value = 0    ' vlr icms deso
                    sprItens(mColIVA, lin).Value = ""
                    sprItens(mColIVA, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(16, lin).Value = 0    ' vlr icms
                    sprItens(mColIra, lin).Value = 0    ' vlr icms estado
                    sprItens(mColBasST, lin).Value = 0    ' Bas ICMS ST
                    sprItens(mColICMST, lin).Value = 0    ' vlr icms estado
                    sprItens(20, lin).Value = 0
                End If

                ' The customer order number and item number are copied to both the grid and
                ' mNotaItem.
                sprItens(mColPDN, lin).Value = gFunMostra(AdoStf, "xPed", "")    ' ped de venda
                sprItens(22, lin).Value = gFunMostra(AdoStf, "nItemPed", "")    ' item do ped de venda

                ' mNotaItem(lin) parallels grid row lin and keeps the values the grid does not
                ' display.
                mNotaItem(lin).CodPrd = gFunMostra(AdoStf, "CodMat", "")
                mNotaItem(lin).CodVar = gFunMostra(AdoStf, "CodVar", "")
                ' For VDAF invoices, CodInt is the material code itself, matching how that query
                ' does not use the catalog code.
                If vFolha = True Then
                    mNotaItem(lin).CodInt = gFunMostra(AdoStf, "CodMat", "")
                Else
                    mNotaItem(lin).CodInt = gFunMostra(AdoStf, "CodInt", "")
                End If
                mNotaItem(lin).CodMatSeq = gFunMostra(AdoStf, "CodMatSeq", 0)
                mNotaItem(lin).CodSeqInc = gFunMostra(AdoStf, "CodSeqInc", 0)
                mNotaItem(lin).Descricao = gFunMostra(AdoStf, "DESCRICAO", "")
                mNotaItem(lin).Un = gFunMostra(AdoStf, "UN", "")
                mNotaItem(lin).ClasFis = gFunMostra(AdoStf, "ClasFis", "")
                mNotaItem(lin).SitTrib = gFunMostra(AdoStf, "SitTrib", "")
                mNotaItem(lin).CodCfo = vCodCfo

                ' The quantity starts at 0. The original total, base, ST and IPI amounts are kept
                ' in the *Old fields next to it.
                mNotaItem(lin).Qtde = 0
                mNotaItem(lin).VlrTotalOld = gFunMostra(AdoStf, "VlrTotal", 0)
                mNotaItem(lin).VlrBase = gFunMostra(AdoStf, "VlrBase", 0)
                mNotaItem(lin).VlrBaseOld = gFunMostra(AdoStf, "VlrBase", 0)
                ' The old ICMS is recomputed from the base and the item rate, rounded to
                ' 2 places, instead of reading the stored VlrIcms. Example: 1000 x 12 / 100 =
                ' 120.00. The old IPI is the VlrTotalIPI computed by the query.
                mNotaItem(lin).VlrIcmsOld = Math.Round((gFunMostra(AdoStf, "VlrBase", 0) * gFunMostra(AdoStf, "PerICMS", 0)) / 100, 2)
                mNotaItem(lin).VlrIPIOld = gFunMostra(AdoStf, "VlrTotalIPI", 0)
                mNotaItem(lin).VlrBaseSubOld = gFunMostra(AdoStf, "VlrBaseSub", 0)
                mNotaItem(lin).VlrIcmsSubOld = gFunMostra(AdoStf, "VlrIcmsSub", 0)
                ' The -1 default is stored as is, so a NULL MVA stays distinguishable from a real
                ' 0.
                mNotaItem(lin).VlrMVA = gFunMostra(AdoStf, "VlrMVA", -1)
                mNotaItem(lin).AliICMSEst = gFunMostra(AdoStf, "AliICMSEst", 0)
                mNotaItem(lin).AliICMSOut = gFunMostra(AdoStf, "AliICMSOut", 0)

                mNotaItem(lin).ImpNumAdi = gFunMostra(AdoStf, "ImpNumAdi", "")
                mNotaItem(lin).ImpNumSeq = gFunMostra(AdoStf, "ImpNumSeq", "")
                mNotaItem(lin).ImpDesDI = gFunMostra(AdoStf, "ImpDesDI", 0)
                mNotaItem(lin).ImpCodFab = gFunMostra(AdoStf, "ImpCodFab", "")

                mNotaItem(lin).vAFRMM = gFunMostra(AdoStf, "vAFRMM", 0)
                ' SeqRegDev stores the original item's SeqReg.
                mNotaItem(lin).SeqRegDev = gFunMostra(AdoStf, "SeqReg", 0)
                mNotaItem(lin).xPed = gFunMostra(AdoStf, "xPed", "")
                mNotaItem(lin).nItemPed = gFunMostra(AdoStf, "nItemPed", "")
                ' For rows with a FlaServ of 0, the ICMS rate cell's background depends on
                ' mFunTemIcms for this row, which is called only after the row's mNotaItem entry
                ' is filled. Other rows always get the Control background.
                If mNotaItem(lin).FlaServ = 0 Then
                    If mFunTemIcms(lin) = True Then
                        sprItens(mColICM, lin).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                    Else
                        sprItens(mColICM, lin).Style.BackColor = System.Drawing.SystemColors.Control
                    End If
                Else
                    sprItens(mColICM, lin).Style.BackColor = System.Drawing.SystemColors.Control
                End If
            Loop
            AdoStf.Close()
        End If

        ' A trailing blank row is appended and mNotaItem is grown to match. The current cell moves
        ' to the top-left, which is this blank row when no items were loaded.
        sprItens.Rows.Add()
        sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
        ReDim Preserve mNotaItem(sprItens.Rows.Count)
        sprItens.CurrentCell = sprItens(0, 0)

        ' Called after the blank row exists, with the grid and mNotaItem both fully built.
        Call ITE_SprMoveLinhaEditavelSpread(False)

        ' ---------------------------------------------------------------------------
        ' Calculando a Nota
        '----------------------------------------------------------------------------
        Call mSubCalcNFComp(False)

        ' ---------------------------------------------------------------------------
        ' Observacao Automatica
        '----------------------------------------------------------------------------
        mObsAuto = "DOCUMENTO FISCAL EMITIDO NOS TERMOS DO INCISO DO ART.182 DO RICMS/2000"

        ' The fixed legal note goes to the invoice body observation. The reference note built
        ' earlier goes to the nature-of-operation observation and is mirrored in mObsNatOper.
        txtObsCorpNota.Text = mObsAuto
        txtObsNatOpe.Text = mtxtObsOld
        mObsNatOper = mtxtObsOld
        ' The connection is closed only here, after the last query and the recalculation.
        con.Close()
    End Sub


End Class
