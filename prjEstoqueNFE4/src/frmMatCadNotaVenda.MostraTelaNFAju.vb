' Loads a stored sales note, picked by its number within the current company and store, into this
' form as the referenced note of an estorno note. All steps share one connection. A count query
' leads to the single match, a picker dialog or no match. A header query then fills totals, CFOP,
' freight and import boxes, and the customer. A UNION item query fills sprItens and, row for row,
' the mNotaItem array. A blank trailing row is then added, the grid and note calculations run, and
' the connection is closed.
Partial Public Class frmMatCadNotaVenda
  Inherits System.Windows.Forms.Form

  Public Sub mSubMostraTelaNFAju(ByVal vCodNot As String, ByVal vModo As Integer)
    Dim wTabNota As SqlClient.SqlDataReader = Nothing
    Dim vSQL As String
    Dim vSeqReg As Integer
    Dim vStr As String
    Dim lRow As Integer
    Dim vFlaCodInt As Boolean
    Dim xConnect As SqlClient.SqlConnection = New SqlClient.SqlConnection
    Dim vCodPrd As String
    Dim vSitTrib As String
    Dim vCodCfo As String
    ' The connection is built from gConnectSys. If it cannot be opened, the message is shown and
    ' the method returns before any control or field is touched.
    Try
      xConnect = New SqlClient.SqlConnection(gConnectSys)
      xConnect.Open()
    Catch ex As Exception
      MsgBox(ex.Message)
      Exit Sub
    End Try

    ' Counts the notes with this number in the current company (mnSeqEmp) and store (mnCodLoj) and
    ' takes the highest SeqReg. With exactly one match that maximum is the match itself, so no
    ' second lookup is needed. Str() puts a leading space before non-negative numbers, which SQL
    ' ignores.
    vSQL = ""
    vSQL = vSQL & "SELECT "
    vSQL = vSQL & "   COUNT(*)                  AS Qtde,  "
    vSQL = vSQL & "   MAX(stMovNotaVda.SeqReg)  AS SeqReg "
    vSQL = vSQL & "FROM "
    vSQL = vSQL & "   stMovNotaVda "
    vSQL = vSQL & "   LEFT JOIN stCliente "
    vSQL = vSQL & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
    vSQL = vSQL & "WHERE "
    vSQL = vSQL & "   stMovNotaVda.CodNot = '" & Replace(vCodNot, "'", "''") & "' AND "
    vSQL = vSQL & "   stMovNotaVda.SeqEmp = " & Str(mnSeqEmp) & " AND "
    vSQL = vSQL & "   stMovNotaVda.CodLoj = " & Str(mnCodLoj)
    ' If this query cannot be opened, vSeqReg keeps its Integer default of 0, and the header and
    ' item queries below run with SeqReg = 0.
    If gSubOpenDynaset(xConnect, vSQL, wTabNota, 0) Then
      If wTabNota.Read = True Then
        ' Three outcomes follow. A count of 1 uses the MAX value directly. A count above 1 opens a
        ' picker. A count of 0 sets vSeqReg to 0.
        If gFunMostra(wTabNota, "Qtde", 0) = 1 Then
          vSeqReg = wTabNota!SeqReg
          wTabNota.Close()
        ElseIf gFunMostra(wTabNota, "Qtde", 0) > 1 Then
          ' The same filter is used as in the count query, but it lists each candidate with its
          ' entry date and client name, so the user can tell notes with the same number apart.
          vSQL = ""
          vSQL = vSQL & "SELECT "
          vSQL = vSQL & "   stMovNotaVda.SeqReg, "
          vSQL = vSQL & "   stMovNotaVda.DtaEnt, "
          vSQL = vSQL & "   stCliente.NomCli "
          vSQL = vSQL & "FROM "
          vSQL = vSQL & "   stMovNotaVda "
          vSQL = vSQL & "   LEFT JOIN stCliente "
          vSQL = vSQL & "     ON stCliente.SeqReg = stMovNotaVda.SeqCli "
          vSQL = vSQL & "WHERE "
          vSQL = vSQL & "   stMovNotaVda.CodNot = '" & Replace(vCodNot, "'", "''") & "' AND "
          vSQL = vSQL & "   stMovNotaVda.SeqEmp = " & Str(mnSeqEmp) & " AND "
          vSQL = vSQL & "   stMovNotaVda.CodLoj = " & Str(mnCodLoj)

          ' frmGenSelGen is used as a picker whose cboEmpresa combo receives the candidate notes.
          ' Its Tag holds 'NaoProcura' only while DataSource is cleared and rebound, and is reset
          ' to an empty string before the dialog opens.
          frmGenSelGen.Text = "Selecione a Nota Fiscal"
          frmGenSelGen.cboEmpresa.Tag = "NaoProcura"
          frmGenSelGen.cboEmpresa.DataSource = Nothing
          frmGenSelGen.cboEmpresa.Items.Clear()
          Dim ArrayEmp As New ArrayList()
          If gSubOpenDynaset(xConnect, vSQL, wTabNota, 0) Then
            Do While wTabNota.Read = True
              ' Each entry shows the entry date as dd/MM/yyyy, a dash and the client name. It
              ' carries the note's SeqReg as its value, which is what the dialog hands back.
              ArrayEmp.Add(New ListItem(Format(gFunMostra(wTabNota, "DtaEnt", ""), "dd/MM/yyyy") + " - " + gFunMostra(wTabNota, "NomCli", ""), gFunMostra(wTabNota, "SeqReg", 0)))
            Loop
            wTabNota.Close()
          End If
          ' DisplayMember and ValueMember are set after DataSource is bound, naming the members
          ' looked up on each ListItem for the shown text and the value.
          frmGenSelGen.cboEmpresa.DataSource = ArrayEmp
          frmGenSelGen.cboEmpresa.DisplayMember = "Tipo"
          frmGenSelGen.cboEmpresa.ValueMember = "Codigo"
          frmGenSelGen.cboEmpresa.Tag = ""

          ' ShowDialog blocks until the picker closes. A cancel gives 0; otherwise the chosen
          ' value comes back through frmGenSelGen.mnCodEmp and is used as the note's SeqReg.
          frmGenSelGen.ShowDialog()
          If frmGenSelGen.mnCancel Then
            vSeqReg = 0
          Else
            vSeqReg = frmGenSelGen.mnCodEmp
          End If
        Else
          vSeqReg = 0
          wTabNota.Close()
        End If
      Else
        wTabNota.Close()
      End If
    End If

    ' The operation text is set before the note is read, so it is in place even when no note is
    ' found.
    txtNatOperacao.Text = "999 - Estorno de NF-e não cancelada no prazo legal"

    ' The chosen note is read by SeqReg alone, since company and store were already applied when
    ' vSeqReg was picked. All joins are LEFT JOINs, so the note row comes back whether or not the
    ' related rows exist.
    vSQL = ""
    vSQL = vSQL & "SELECT "
    vSQL = vSQL & "   stMovNotaVda.SeqReg, "
    vSQL = vSQL & "   stMovNotaVda.ChaveAcesso, "
    vSQL = vSQL & "   stMovNotaVda.SeqEmp, "
    vSQL = vSQL & "   stMovNotaVda.DtaEnt, "
    vSQL = vSQL & "   stMovNotaVda.SeqCli, "
    vSQL = vSQL & "   stMovNotaVda.CodNot, "
    vSQL = vSQL & "   stMovNotaVda.CodSerie, "
    vSQL = vSQL & "   stMovNotaVda.SeqVend, "
    vSQL = vSQL & "   SysFuncionario.CodFunc, "
    vSQL = vSQL & "   SysFuncionario.NomFunc, "
    vSQL = vSQL & "   stMovNotaVda.CfoOpr, "
    vSQL = vSQL & "   stMovNotaVda.FlaIncIPI, "
    vSQL = vSQL & "   stMovNotaVda.FlaImpFam, "
    vSQL = vSQL & "   stMovNotaVda.VlrBruVenda, "
    vSQL = vSQL & "   stMovNotaVda.VlrSeguro, "
    vSQL = vSQL & "   stMovNotaVda.VlrDesc  , "
    vSQL = vSQL & "   stMovNotaVda.VlrFrete , "
    vSQL = vSQL & "   stMovNotaVda.VlrOutros, "
    vSQL = vSQL & "   stMovNotaVda.VlrICMS, "
    'Somente em 2010-05-21, o campo não aceitava nulos
    vSQL = vSQL & "   COALESCE(stMovNotaVda.VlrBaseICM , stMovNotaVda.VlrBruVenda) AS VlrBaseICM , "
    vSQL = vSQL & "   stMovNotaVda.VlrIPI, "
    vSQL = vSQL & "   stMovNotaVda.VlrBaseISS, "
    vSQL = vSQL & "   stMovNotaVda.VlrISS, "
    vSQL = vSQL & "   stMovNotaVda.VlrBaseICMSSub, "
    vSQL = vSQL & "   stMovNotaVda.VlrICMSSub, "
    vSQL = vSQL & "   stMovNotaVda.VlrBaseSubCpa, "
    vSQL = vSQL & "   stMovNotaVda.VlrIcmsSubCpa, "
    vSQL = vSQL & "   stMovNotaVda.VlrII, "
    vSQL = vSQL & "   stMovNotaVda.AliISS, "
    vSQL = vSQL & "   stMovNotaVda.AliICMSSub, "
    vSQL = vSQL & "   stMovNotaVda.PerDesc, "
    vSQL = vSQL & "   stMovNotaVda.VlrTotal, "
    vSQL = vSQL & "   stMovNotaVda.FlaVlrTotAlt, "
    vSQL = vSQL & "   stMovNotaVda.VlrServico, "
    vSQL = vSQL & "   stMovNotaVda.VlrPerFin, "
    vSQL = vSQL & "   stMovNotaVda.CodFre, "
    vSQL = vSQL & "   stMovNotaVda.modFrete, "
    vSQL = vSQL & "   stMovNotaVda.FreCta, "
    vSQL = vSQL & "   stMovNotaVda.FreNom, "
    vSQL = vSQL & "   stMovNotaVda.FreTel, "
    vSQL = vSQL & "   stMovNotaVda.FreRazSoc, "
    vSQL = vSQL & "   stMovNotaVda.FreCodANTT, "
    vSQL = vSQL & "   stMovNotaVda.FrePlaca, "
    vSQL = vSQL & "   stMovNotaVda.FreUfPlaca, "
    vSQL = vSQL & "   stMovNotaVda.FreCGCCPF, "
    vSQL = vSQL & "   stMovNotaVda.FreEndNom, "
    vSQL = vSQL & "   stMovNotaVda.FreEndMun, "
    vSQL = vSQL & "   stMovNotaVda.FreEndUf, "
    vSQL = vSQL & "   stMovNotaVda.FreIE, "
    vSQL = vSQL & "   stMovNotaVda.FreQtd, "
    vSQL = vSQL & "   stMovNotaVda.FreEsp, "
    vSQL = vSQL & "   stMovNotaVda.FreMarca, "
    vSQL = vSQL & "   stMovNotaVda.FreNum, "
    vSQL = vSQL & "   stMovNotaVda.PesBru, "
    vSQL = vSQL & "   stMovNotaVda.PesLiq, "
    '011 - Medicamentos
    vSQL = vSQL & "   stMovNotaVda.ImpNumDI, "
    vSQL = vSQL & "   stMovNotaVda.ImpDtaDI, "
    vSQL = vSQL & "   stMovNotaVda.ImpLocDes, "
    vSQL = vSQL & "   stMovNotaVda.ImpUFDes, "
    '012 - Combustiveis
    vSQL = vSQL & "   stMovNotaVda.ImpUFTerceiro, "
    vSQL = vSQL & "   stMovNotaVda.ImptpViaTransp, "
    vSQL = vSQL & "   stMovNotaVda.ImpvAFRMM, "
    vSQL = vSQL & "   stMovNotaVda.ImptpIntermedio, "
    vSQL = vSQL & "   stMovNotaVda.ImpCNPJAdqui, "
    vSQL = vSQL & "   stMovNotaVda.ImpDtaDes, "
    '003 - Veiculos
    vSQL = vSQL & "   stMovNotaVda.ImpCodExp, "
    vSQL = vSQL & "   stMovNotaVda.ImpCodFab "
    vSQL = vSQL & "FROM "
    vSQL = vSQL & "   stMovNotaVda "
    vSQL = vSQL & "   LEFT JOIN StCliente "
    vSQL = vSQL & "      ON StCliente.SeqReg = stMovNotaVda.SeqCli "
    vSQL = vSQL & "   LEFT JOIN SysFuncionario  "
    vSQL = vSQL & "      ON SysFuncionario.SeqReg = stMovNotaVda.SeqVend  "
    vSQL = vSQL & "   LEFT JOIN SysNatOperacao "
    vSQL = vSQL & "      ON SysNatOperacao.CodCFO = stMovNotaVda.CfoOpr "
    vSQL = vSQL & "   LEFT JOIN SysNatEst "
    vSQL = vSQL & "      ON SysNatEst.CodCFO = stMovNotaVda.CfoOpr AND "
    vSQL = vSQL & "         SysNatEst.UF     = StCliente.EndUF "
    vSQL = vSQL & "   LEFT JOIN StMovPedVenda "
    vSQL = vSQL & "      ON StMovPedVenda.SeqEmp = stMovNotaVda.SeqEmpOrc AND "
    vSQL = vSQL & "         StMovPedVenda.CodLoj = stMovNotaVda.CodLojOrc AND "
    vSQL = vSQL & "         StMovPedVenda.CodMov = stMovNotaVda.CodMovOrc "
    vSQL = vSQL & "WHERE "
    ' vSeqReg is an Integer, so Trim turns it into plain digits; 0 becomes '0'.
    vSQL = vSQL & "   stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " "
    If gSubOpenDynaset(xConnect, vSQL, wTabNota, 0) Then
      If wTabNota.Read = True Then
        ' FlaImpFam = 1 sets vFlaCodInt. Later it switches the item query to TipMov 'VDAF' with
        ' item codes taken straight from CodMat, and it stops the variant suffix from being added
        ' to product codes.
        vFlaCodInt = IIf(gFunMostra(wTabNota, "FlaImpFam", 0) = 1, True, False)


        ' mnCodCli and mnCodVend are form fields that keep the note's client and seller keys.
        ' mnCodCli is passed to mSubMostraTelaCliente once this reader is closed.
        mnCodCli = gFunMostra(wTabNota, "SeqCli", 0)
        mnCodVend = gFunMostra(wTabNota, "SeqVend", 0)

        ' mnSeqRegNFRef records which stored note this one refers to. It is set to 0 in the
        ' not-found branch. The note's access key goes into txtNFRef_7.
        mnSeqRegNFRef = gFunMostra(wTabNota, "SeqReg", 0)
        txtNFRef_7.Text = gFunMostra(wTabNota, "ChaveAcesso", "")
        txtCodVend.Text = gFunMostra(wTabNota, "CodFunc", "")
        txtNomVend.Text = gFunMostra(wTabNota, "NomFunc", "")
        ' CfoOpr is split in two. The first four characters go to txtCfoOpr, and characters 5 and
        ' 6 pass through Val to select cboNatOper. For example, '510201' gives '5102' and 1, and a
        ' four-character value gives Val('') = 0. The Validating handler is invoked directly with
        ' a fresh CancelEventArgs so its checks run without the user leaving the field.
        gSubSetValor_masked(txtCfoOpr, Mid(gFunMostra(wTabNota, "CfoOpr", ""), 1, 4), False)
        txtCfoOpr_Validating(txtCfoOpr, New System.ComponentModel.CancelEventArgs())
        gSubPreencheCombo(cboNatOper, Val(Mid(gFunMostra(wTabNota, "CfoOpr", ""), 5, 2)))
        ' ReDim Preserve sets msCodCFOP to indexes 0 and 1, keeping those entries and dropping any
        ' above. Slot 0 receives the full CfoOpr before CFO_mFunPreenche(0) runs on it. vCodCfoOld
        ' is then cleared.
        ReDim Preserve msCodCFOP(1)
        msCodCFOP(0).CodCFOP = gFunMostra(wTabNota, "CfoOpr", "")
        CFO_mFunPreenche(0)
        vCodCfoOld = ""

        ' Header totals are copied from the stored note as they are, with no recalculation at this
        ' point.
        sayVlrBruto.Value = gFunMostra(wTabNota, "VlrBruVenda", 0)
        sayVlrServico.Value = gFunMostra(wTabNota, "VlrServico", 0)
        txtVlrBaseICM.Value = gFunMostra(wTabNota, "VlrBaseICM", 0)
        txtVlrBaseICMSSub.Value = gFunMostra(wTabNota, "VlrBaseICMSSub", 0)
        txtVlrICMS.Value = gFunMostra(wTabNota, "VlrICMS", 0)
        txtVlrICMSSub.Value = gFunMostra(wTabNota, "VlrICMSSub", 0)

        ' The stored VlrBaseSubCpa and VlrIcmsSubCpa are kept only in form fields; no control on
        ' the form shows them.
        mnVlrBaseICMSSubCpa = gFunMostra(wTabNota, "VlrBaseSubCpa", 0)
        mnVlrICMSSubCpa = gFunMostra(wTabNota, "VlrIcmsSubCpa", 0)

        txtVlrISS.Value = gFunMostra(wTabNota, "VlrISS", 0)
        txtVlrIPI.Value = gFunMostra(wTabNota, "VlrIPI", 0)
        txtVlrII.Value = gFunMostra(wTabNota, "VlrII", 0)
        txtVlrFrete.Value = gFunMostra(wTabNota, "VlrFrete", 0)
        txtVlrSeguro.Value = gFunMostra(wTabNota, "VlrSeguro", 0)
        txtVlrOutros.Value = gFunMostra(wTabNota, "VlrOutros", 0)
        sayVlrTotal.Value = gFunMostra(wTabNota, "VlrTotal", 0)

        ' Any FlaVlrTotAlt other than 1, including the default 0 passed to gFunMostra, leaves
        ' mnFlaVlrTotAlt False.
        If gFunMostra(wTabNota, "FlaVlrTotAlt", 0) = 1 Then
          mnFlaVlrTotAlt = True
        Else
          mnFlaVlrTotAlt = False
        End If


        ' A NULL modFrete is read as DBNull, which VarType reports as Null. Such notes get the
        ' freight choice from mSubPreencheFrete, using FreCta or gParCtaFrete as its default.
        ' Notes with a modFrete select it in cboFreConta directly.
        If VarType(wTabNota!modFrete) = VariantType.Null Then
          mSubPreencheFrete(gFunMostra(wTabNota, "FreCta", gParCtaFrete))
        Else
          gSubPreencheCombo(cboFreConta, gFunMostra(wTabNota, "modFrete", 0))
        End If
        ' The freight species defaults to gParFreteEsp. The plate and FreCGCCPF go through
        ' gSubSetValor_masked, the plate with False and FreCGCCPF with True as the last argument.
        txtFreEsp.Text = gFunMostra(wTabNota, "FreEsp", gParFreteEsp)
        txtCodFre.Text = gFunMostra(wTabNota, "CodFre", "")
        txtFreNom.Text = gFunMostra(wTabNota, "FreNom", "")
        txtFreRazSoc.Text = gFunMostra(wTabNota, "FreRazSoc", "")
        txtFreANTT.Text = gFunMostra(wTabNota, "FreCodANTT", "")
        txtFreTel.Text = gFunMostra(wTabNota, "FreTel", "")
        gSubSetValor_masked(txtFrePlaca, gFunMostra(wTabNota, "FrePlaca", ""), False)
        txtFreUfPlaca.Text = gFunMostra(wTabNota, "FreUfPlaca", "")
        gSubSetValor_masked(txtFreCGCCPF, gFunMostra(wTabNota, "FreCGCCPF", ""), True)
        txtFreEndNom.Text = gFunMostra(wTabNota, "FreEndNom", "")
        txtFreEndMun.Text = gFunMostra(wTabNota, "FreEndMun", "")
        txtFreEndUf_0.Text = gFunMostra(wTabNota, "FreEndUf", "")
        txtFreIE.Text = gFunMostra(wTabNota, "FreIE", "")
        txtFreQtd.Value = gFunMostra(wTabNota, "FreQtd", 0)
        txtFreMarca.Text = gFunMostra(wTabNota, "FreMarca", "")
        txtFreNum.Text = gFunMostra(wTabNota, "FreNum", "")
        txtPesBru.Value = gFunMostra(wTabNota, "PesBru", 0)
        txtPesLiq.Value = gFunMostra(wTabNota, "PesLiq", 0)
        '011 - Medicamentos
        txtImpNumDI.Text = gFunMostra(wTabNota, "ImpNumDI", "")
        ' The import dates are read with Now as the default, so the date controls receive the
        ' current date and time when the note has none.
        txtImpDtaDI.Value = gFunMostra(wTabNota, "ImpDtaDI", Now)
        ' ImpLocDes and ImpUFDes are loaded twice: into txtImpLocDes_0 and txtFreEndUf_1 here, and
        ' into txtImpLocDes_1 and txtFreEndUf_2 further down. Both groups therefore show the same
        ' stored values.
        txtImpLocDes_0.Text = gFunMostra(wTabNota, "ImpLocDes", "")
        txtFreEndUf_1.Text = gFunMostra(wTabNota, "ImpUFDes", "")
        '012 - Combustiveis Exploração
        txtFreEndUf_3.Text = gFunMostra(wTabNota, "ImpUFTerceiro", "")
        ' These two fields are read as text with '0' as the default, and Val turns them into the
        ' numeric combo values; non-numeric text also gives 0.
        gSubPreencheCombo(cboImporta_0, Val(gFunMostra(wTabNota, "ImptpViaTransp", "0")))
        gSubPreencheCombo(cboImporta_1, Val(gFunMostra(wTabNota, "ImptpIntermedio", "0")))
        txtFreEndUf_4.Text = gFunMostra(wTabNota, "ImpCNPJAdqui", "")
        txtImpDtaDes.Value = gFunMostra(wTabNota, "ImpDtaDes", Now)
        '003 - veículos
        txtImpCodExp_0.Text = gFunMostra(wTabNota, "ImpCodExp", "")
        txtImpCodExp_1.Text = gFunMostra(wTabNota, "ImpCodFab", "")
        '004 - Armas
        txtImpLocDes_1.Text = gFunMostra(wTabNota, "ImpLocDes", "")
        txtFreEndUf_2.Text = gFunMostra(wTabNota, "ImpUFDes", "")


        ' A SqlConnection without multiple active result sets accepts only one open reader. This
        ' reader is therefore closed before the customer call and before the item query reuses
        ' xConnect.
        wTabNota.Close()

        ' The customer screen is filled from mnCodCli. The item query below reads txtEndUF, so
        ' this call has to stay before it for the state filter to use what this call leaves in
        ' that box.
        mSubMostraTelaCliente(mnCodCli, mnSeqAtv, False, False)
      Else
        ' In the not-found branch, mnSeqRegNFRef is reset to 0 and the user is told to fill the
        ' data by hand. vFlaCodInt stays False, so the item query takes the 'VEND' branch, and
        ' with no note for this SeqReg it returns no items.
        wTabNota.Close()
        mnSeqRegNFRef = 0
        MsgBox("Atenção, NF Não encontrada, vc deve preencher as informações manualmente")

        vStr = "NF EMITIDA EM VIRTUDE DE DESTAQUE DO ICMS A MENOR DA NF." & vCodNot & " DO DIA __/__/____"
      End If
    End If
    '++++++++++++++++++++++++++++++++++++++
    '++++++++++++++++++++++++++++++++++++++
    vSQL = ""
    ' The item query has two halves joined by UNION. The first takes items whose code is not
    ' gParCodigoMaterialNovo and may use stCadPro for CodInt and the description. The second takes
    ' only that code and uses the item row alone. Both halves must list the same columns in the
    ' same order. UNION also drops rows that are identical in every column.
    vSQL = vSQL & "SELECT "
    vSQL = vSQL & "   StMovItemVda.SeqReg , "
    vSQL = vSQL & "   StMovItemVda.SeqOrdDoc , "
    vSQL = vSQL & "   StMovItemVda.CodMat, "
    vSQL = vSQL & "   StMovItemVda.CodMatSeq , "
    ' With vFlaCodInt set, the item's own CodMat serves as CodInt. Otherwise stCadPro.CodInt is
    ' used, which comes back NULL when stCadPro has no matching product.
    If vFlaCodInt Then
      vSQL = vSQL & "   StMovItemVda.CodMat      AS CodInt, "
    Else
      vSQL = vSQL & "   stCadPro.CodInt          AS CodInt, "
    End If
    vSQL = vSQL & "   StMovItemVda.CodVar, "
    vSQL = vSQL & "   StMovItemVda.CodSeqInc , "
    vSQL = vSQL & "   ''                       as DesVar, "
    vSQL = vSQL & "   StMovItemVda.VlrUnit , "
    vSQL = vSQL & "   StMovItemVda.PerDesc, "
    vSQL = vSQL & "   StMovItemVda.VlrTotal    as VlrTotal, "
    vSQL = vSQL & "   StMovItemVda.PerIPI      as PerIPI, "
    vSQL = vSQL & "   StMovItemVda.PerIcms     as PerIcms, "
    vSQL = vSQL & "   StMovItemVda.AliICMSST   as AliICMSST, "
    vSQL = vSQL & "   StMovItemVda.AliICMSEst  as AliICMSEst, "
    vSQL = vSQL & "   StMovItemVda.AliICMSOut  as AliICMSOut, "
    ' The item's own description is used first; stCadPro fills it only when the item's value is
    ' NULL.
    vSQL = vSQL & "   COALESCE(StMovItemVda.Descricao, stCadPro.Descricao)  as Descricao, "  'READ ONLY
    vSQL = vSQL & "   StMovItemVda.UN          as UN, "
    vSQL = vSQL & "   StMovItemVda.ClasFis     as ClasFis, "
    vSQL = vSQL & "   StMovItemVda.SitTrib     as SitTrib, "
    vSQL = vSQL & "   StMovItemVda.codcfo      as CodCfoIte, "
    ' Three CFOP candidates come back side by side: from the item, from StMovNotaCST and from the
    ' note header. The loop below picks the first non-empty one.
    vSQL = vSQL & "   StMovNotaCST.CodCFOP     as CodCfoCST, "
    vSQL = vSQL & "   stMovNotaVda.CfoOpr      as CodCfoNFE, "
    vSQL = vSQL & "   StMovItemVda.Qtde        as Qtde, "
    vSQL = vSQL & "   StMovItemVda.FlaServ, "
    vSQL = vSQL & "   StMovItemVda.VlrFrete    as VlrFrete, "
    vSQL = vSQL & "   StMovItemVda.VlrSeguro   as VlrSeguro, "
    vSQL = vSQL & "   StMovItemVda.VlrOutro    as VlrOutro, "
    vSQL = vSQL & "   StMovItemVda.VlrDesconto as VlrDesconto, "
    vSQL = vSQL & "   StMovItemVda.VlrSemDesc  as VlrSemDesc, "
    vSQL = vSQL & "   StMovItemVda.PerDesc     as PerDesc, "
    vSQL = vSQL & "   StMovItemVda.PerIPI      as PerIPI, "
    vSQL = vSQL & "   StMovItemVda.PerIcms     as PerIcms, "
    vSQL = vSQL & "   StMovItemVda.AliICMSItem AS AliICMSItem, "        'SE FOR NOTA DO SIMPLES, ESTE CAMPO NÃO SERA PREENCHIDO
    vSQL = vSQL & "   StMovItemVda.AliICMSCreSN , "                     'DESTINADO À IMPRESSÃO DO PERCENTUAL DE CREDITO DO ICMS
    vSQL = vSQL & "   StMovItemVda.AliII, "                             'Al. II
    vSQL = vSQL & "   StMovItemVda.VlrIcmsCreSN , "                   'Vlr Crédito OU destaque do ICMS em NF
    vSQL = vSQL & "   StMovItemVda.ImpNumAdi, "      '012 - Combustiveis Exploração # Número Adição
    vSQL = vSQL & "   StMovItemVda.ImpNumSeq, "      '012 - Combustiveis Exploração # Número Sequencial do Item
    vSQL = vSQL & "   StMovItemVda.ImpDesDI, "       '012 - Combustiveis Exploração # Desconto Item
    vSQL = vSQL & "   StMovItemVda.ImpCodFab, "      '003 - Veículos Novos (Combustiveis Exploração) # Número Adição
    vSQL = vSQL & "   StMovItemVda.vAFRMM, "            'Adicional ao Frete para Renovação da Marinha Mercante
    vSQL = vSQL & "   StMovItemVda.xPed, "              'Número do Pedido
    vSQL = vSQL & "   StMovItemVda.nItemPed, "          'Sequencial do item no Pedido
    vSQL = vSQL & "   StMovItemVda.VlrBase, "
    vSQL = vSQL & "   StMovItemVda.VlrICMSDeson, "
    vSQL = vSQL & "   StMovItemVda.VlrIcms, "
    vSQL = vSQL & "   StMovItemVda.FlaBasAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaICMSAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaBasSTAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaICMSSTAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaAliICMSEstAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaAliICMSOutAlt, "
    vSQL = vSQL & "   StMovItemVda.VlrMVA, "
    vSQL = vSQL & "   StMovItemVda.vBCFCP, "
    vSQL = vSQL & "   StMovItemVda.pFCP, "
    vSQL = vSQL & "   StMovItemVda.vFCP, "
    vSQL = vSQL & "   StMovItemVda.vBCFCPST, "
    vSQL = vSQL & "   StMovItemVda.pFCPST, "
    vSQL = vSQL & "   StMovItemVda.vFCPST, "
    vSQL = vSQL & "   StMovItemVda.vBCFCPSTRet, "
    vSQL = vSQL & "   StMovItemVda.pFCPSTRet, "
    vSQL = vSQL & "   StMovItemVda.vFCPSTRet, "
    vSQL = vSQL & "   StMovItemVda.pST, "
    vSQL = vSQL & "   StMovItemVda.vBCFCPUFDest, "
    vSQL = vSQL & "   StMovItemVda.vICMSOp, "
    vSQL = vSQL & "   StMovItemVda.pDif, "
    vSQL = vSQL & "   StMovItemVda.vICMSDif, "
    vSQL = vSQL & "   StMovItemVda.VlrBaseSub, "
    vSQL = vSQL & "   StMovItemVda.VlrIcmsSub, "
    vSQL = vSQL & "   StMovItemVda.VlrBaseSubCpa, "
    vSQL = vSQL & "   StMovItemVda.VlrIcmsSubCpa, "
    ' This is the per-item IPI: (VlrTotal + VlrFreteIPI) × PerIPI / 100, rounded to 2 places, with
    ' a NULL VlrFreteIPI taken as 0. For example, a total of 100.00, freight of 10.00 and 5 gives
    ' 5.50.
    vSQL = vSQL & "   ROUND((StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0)) * StMovItemVda.PerIPI / 100 , 2) AS VlrTotalIPI "
    vSQL = vSQL & "FROM "
    vSQL = vSQL & "   StMovItemVda "
    vSQL = vSQL & "   LEFT JOIN stCadPro "
    vSQL = vSQL & "      ON stCadPro.CodPrd = StMovItemVda.CodMat  "
    vSQL = vSQL & "   LEFT JOIN StTabQtde "
    vSQL = vSQL & "      ON StTabQtde.SeqEmp =  StMovItemVda.SeqEmp AND "
    vSQL = vSQL & "         StTabQtde.SeqLoj =  StMovItemVda.CodLoj AND "
    vSQL = vSQL & "         StTabQtde.CodPrd =  StMovItemVda.CodMat AND "
    vSQL = vSQL & "         StTabQtde.CodVar =  StMovItemVda.CodVar "
    vSQL = vSQL & "    LEFT JOIN stMovNotaVda "
    vSQL = vSQL & "      ON stMovNotaVda.SeqEmp = StMovItemVda.SeqEmp  AND "
    vSQL = vSQL & "         stMovNotaVda.CodLoj = StMovItemVda.CodLoj AND "
    vSQL = vSQL & "         stMovNotaVda.CodMov = StMovItemVda.CodMov "
    vSQL = vSQL & "    LEFT JOIN StMovNotaCST  "
    vSQL = vSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
    ' SitTrib is mapped to the two-character CodCST key, with the tests applied in order. A
    ' three-character value drops its first character ('060' gives '60'). An empty value gives
    ' '00'. '01' gives '10', and this test must come before the two-character rule or '01' would
    ' pass through unchanged. Any other two-character value is used as it is. Anything else gives
    ' '00'. DATALENGTH counts bytes, so these lengths equal characters only for single-byte text.
    vSQL = vSQL & "         StMovNotaCST.CodCST = CASE "
    vSQL = vSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
    vSQL = vSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
    vSQL = vSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
    vSQL = vSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
    vSQL = vSQL & "                                    ELSE '00' "
    vSQL = vSQL & "                                  END "
    vSQL = vSQL & "    LEFT JOIN SysClasFiscal "
    ' The class code comes from the item, or from stCadPro when the item's value is NULL.
    ' SysClasEst is also filtered by the UF in txtEndUF, with single quotes doubled.
    vSQL = vSQL & "      ON SysClasFiscal.CodClas = COALESCE(StMovItemVda.ClasFis, StCadPro.ClasFis) "
    vSQL = vSQL & "   LEFT JOIN SysClasEst "
    vSQL = vSQL & "      ON SysClasEst.CodClas = COALESCE(StMovItemVda.ClasFis, StCadPro.ClasFis) AND "
    vSQL = vSQL & "         SysClasEst.UF     = '" & Replace(txtEndUF.Text, "'", "''") & "' "
    vSQL = vSQL & "WHERE "
    ' The WHERE clause depends on vFlaCodInt. It takes either 'VDAF' movements, or 'VEND'
    ' movements whose CodMovSeq is NULL or 0. The second half repeats the same condition, so both
    ' halves draw from the same movements.
    If vFlaCodInt Then
      vSQL = vSQL & "   StMovItemVda.TipMov = 'VDAF' AND "
    Else
      vSQL = vSQL & "   StMovItemVda.TipMov = 'VEND' AND "
      vSQL = vSQL & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
    End If
    vSQL = vSQL & "   stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " AND "
    ' The trimmed gParCodigoMaterialNovo is compared with <> here and with = in the second half.
    ' Any item whose CodMat is not NULL therefore falls into exactly one half.
    vSQL = vSQL & "   StMovItemVda.CodMat <> '" & Trim(gParCodigoMaterialNovo) & "' "
    vSQL = vSQL & ""
    vSQL = vSQL & "UNION "
    vSQL = vSQL & ""
    vSQL = vSQL & "SELECT "
    vSQL = vSQL & "   StMovItemVda.SeqReg , "
    vSQL = vSQL & "   StMovItemVda.SeqOrdDoc , "
    vSQL = vSQL & "   StMovItemVda.CodMat , "
    vSQL = vSQL & "   StMovItemVda.CodMatSeq , "
    ' Here CodInt is always the item's CodMat and CodSeqInc is a fixed 0, whatever vFlaCodInt
    ' holds.
    vSQL = vSQL & "   StMovItemVda.CodMat AS CodInt, "
    vSQL = vSQL & "   StMovItemVda.CodVar , "
    vSQL = vSQL & "   0           AS CodSeqInc , "
    vSQL = vSQL & "   ''          AS DesVar, "
    vSQL = vSQL & "   StMovItemVda.VlrUnit , "
    vSQL = vSQL & "   StMovItemVda.PerDesc, "
    vSQL = vSQL & "   StMovItemVda.VlrTotal  , "
    vSQL = vSQL & "   StMovItemVda.PerIPI , "
    vSQL = vSQL & "   StMovItemVda.PerIcms , "
    vSQL = vSQL & "   StMovItemVda.AliICMSST   as AliICMSST, "
    vSQL = vSQL & "   StMovItemVda.AliICMSEst  as AliICMSEst, "
    vSQL = vSQL & "   StMovItemVda.AliICMSOut  as AliICMSOut, "
    vSQL = vSQL & "   StMovItemVda.Descricao       as Descricao, "             'READ ONLY
    vSQL = vSQL & "   StMovItemVda.UN , "
    vSQL = vSQL & "   StMovItemVda.ClasFis , "
    vSQL = vSQL & "   StMovItemVda.SitTrib     as SitTrib, "
    vSQL = vSQL & "   StMovItemVda.codcfo      as CodCfoIte, "
    vSQL = vSQL & "   StMovNotaCST.CodCFOP     as CodCfoCST, "
    vSQL = vSQL & "   stMovNotaVda.CfoOpr      as CodCfoNFE, "
    vSQL = vSQL & "   StMovItemVda.Qtde        as Qtde, "
    vSQL = vSQL & "   StMovItemVda.FlaServ, "
    vSQL = vSQL & "   StMovItemVda.VlrFrete    as VlrFrete, "
    vSQL = vSQL & "   StMovItemVda.VlrSeguro   as VlrSeguro, "
    vSQL = vSQL & "   StMovItemVda.VlrOutro    as VlrOutro, "
    vSQL = vSQL & "   StMovItemVda.VlrDesconto as VlrDesconto, "
    vSQL = vSQL & "   StMovItemVda.VlrSemDesc  as VlrSemDesc, "
    vSQL = vSQL & "   StMovItemVda.PerDesc     as PerDesc, "
    vSQL = vSQL & "   StMovItemVda.PerIPI      as PerIPI, "
    vSQL = vSQL & "   StMovItemVda.PerIcms     as PerIcms, "
    vSQL = vSQL & "   StMovItemVda.AliICMSItem AS AliICMSItem, "        'SE FOR NOTA DO SIMPLES, ESTE CAMPO NÃO SERA PREENCHIDO
    vSQL = vSQL & "   StMovItemVda.AliICMSCreSN , "                     'DESTINADO À IMPRESSÃO DO PERCENTUAL DE CREDITO DO ICMS
    vSQL = vSQL & "   StMovItemVda.AliII, "                             'Al. II
    vSQL = vSQL & "   StMovItemVda.VlrIcmsCreSN , "                   'Vlr Crédito OU destaque do ICMS em NF

    vSQL = vSQL & "   StMovItemVda.ImpNumAdi, "      '012 - Combustiveis Exploração # Número Adição
    vSQL = vSQL & "   StMovItemVda.ImpNumSeq, "      '012 - Combustiveis Exploração # Número Sequencial do Item
    vSQL = vSQL & "   StMovItemVda.ImpDesDI, "       '012 - Combustiveis Exploração # Desconto Item
    vSQL = vSQL & "   StMovItemVda.ImpCodFab, "      '003 - Veículos Novos (Combustiveis Exploração) # Número Adição
    vSQL = vSQL & "   StMovItemVda.vAFRMM, "            'Adicional ao Frete para Renovação da Marinha Mercante
    vSQL = vSQL & "   StMovItemVda.xPed, "              'Número do Pedido
    vSQL = vSQL & "   StMovItemVda.nItemPed, "          'Sequencial do item no Pedido
    vSQL = vSQL & "   StMovItemVda.VlrBase, "
    vSQL = vSQL & "   StMovItemVda.VlrICMSDeson, "
    vSQL = vSQL & "   StMovItemVda.VlrIcms, "
    vSQL = vSQL & "   StMovItemVda.FlaBasAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaICMSAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaBasSTAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaICMSSTAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaAliICMSEstAlt, "
    vSQL = vSQL & "   StMovItemVda.FlaAliICMSOutAlt, "

    vSQL = vSQL & "   StMovItemVda.VlrMVA, "
    vSQL = vSQL & "   StMovItemVda.vBCFCP, "
    vSQL = vSQL & "   StMovItemVda.pFCP, "
    vSQL = vSQL & "   StMovItemVda.vFCP, "
    vSQL = vSQL & "   StMovItemVda.vBCFCPST, "
    vSQL = vSQL & "   StMovItemVda.pFCPST, "
    vSQL = vSQL & "   StMovItemVda.vFCPST, "
    vSQL = vSQL & "   StMovItemVda.vBCFCPSTRet, "
    vSQL = vSQL & "   StMovItemVda.pFCPSTRet, "
    vSQL = vSQL & "   StMovItemVda.vFCPSTRet, "
    vSQL = vSQL & "   StMovItemVda.pST, "
    vSQL = vSQL & "   StMovItemVda.vBCFCPUFDest, "
    vSQL = vSQL & "   StMovItemVda.vICMSOp, "
    vSQL = vSQL & "   StMovItemVda.pDif, "
    vSQL = vSQL & "   StMovItemVda.vICMSDif, "
    vSQL = vSQL & "   StMovItemVda.VlrBaseSub, "
    vSQL = vSQL & "   StMovItemVda.VlrIcmsSub, "
    vSQL = vSQL & "   StMovItemVda.VlrBaseSubCpa, "
    vSQL = vSQL & "   StMovItemVda.VlrIcmsSubCpa, "
    vSQL = vSQL & "   ROUND((StMovItemVda.VlrTotal + COALESCE(StMovItemVda.VlrFreteIPI,0)) * StMovItemVda.PerIPI / 100 , 2) AS VlrTotalIPI "
    vSQL = vSQL & "FROM "
    vSQL = vSQL & "   StMovItemVda "
    vSQL = vSQL & "    LEFT JOIN stMovNotaVda "
    vSQL = vSQL & "      ON stMovNotaVda.SeqEmp = StMovItemVda.SeqEmp  AND "
    vSQL = vSQL & "         stMovNotaVda.CodLoj = StMovItemVda.CodLoj AND "
    vSQL = vSQL & "         stMovNotaVda.CodMov = StMovItemVda.CodMov "
    vSQL = vSQL & "    LEFT JOIN StMovNotaCST  "
    vSQL = vSQL & "      ON StMovNotaCST.SeqRegNot = stMovNotaVda.SeqReg AND "
    vSQL = vSQL & "         StMovNotaCST.CodCST = CASE "
    vSQL = vSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 3 THEN SUBSTRING(StMovItemVda.SitTrib,2,2) "
    vSQL = vSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '' THEN '00' "
    vSQL = vSQL & "                                    WHEN RTRIM(StMovItemVda.SitTrib) = '01' THEN '10' "
    vSQL = vSQL & "                                    WHEN DATALENGTH(RTRIM(StMovItemVda.SitTrib)) = 2 THEN StMovItemVda.SitTrib "
    vSQL = vSQL & "                                    ELSE '00' "
    vSQL = vSQL & "                                  END "
    vSQL = vSQL & "    LEFT JOIN SysClasFiscal "
    ' Unlike the first half, there is no stCadPro join here, so ClasFis comes from the item only.
    vSQL = vSQL & "      ON SysClasFiscal.CodClas = StMovItemVda.ClasFis "
    vSQL = vSQL & "   LEFT JOIN SysClasEst "
    vSQL = vSQL & "      ON SysClasEst.CodClas = StMovItemVda.ClasFis AND "
    vSQL = vSQL & "         SysClasEst.UF     = '" & Replace(txtEndUF.Text, "'", "''") & "' "
    vSQL = vSQL & "WHERE "
    If vFlaCodInt Then
      vSQL = vSQL & "   StMovItemVda.TipMov = 'VDAF' AND "
    Else
      vSQL = vSQL & "   StMovItemVda.TipMov = 'VEND' AND "
      vSQL = vSQL & "   COALESCE(StMovItemVda.CodMovSeq, 0) = 0 AND "
    End If
    vSQL = vSQL & "   stMovNotaVda.SeqReg = " & Trim(vSeqReg) & " AND "
    vSQL = vSQL & "   StMovItemVda.CodMat = '" & Trim(gParCodigoMaterialNovo) & "' "
    ' ORDER BY applies to the combined result: document order first, then code and variant.
    vSQL = vSQL & "ORDER BY "
    vSQL = vSQL & "   StMovItemVda.SeqOrdDoc, "
    vSQL = vSQL & "   StMovItemVda.CodMat, "
    vSQL = vSQL & "   StMovItemVda.CodVar "
    ' The grid and mNotaItem are both emptied before loading. From here on, mNotaItem(n) is kept
    ' in step with grid row n.
    sprItens.Rows.Clear()
    ReDim mNotaItem(0)

    If gSubOpenDynaset(xConnect, vSQL, wTabNota, 0) Then
      Do While wTabNota.Read = True

        ' Each row gets a 1-based number in its header cell. After the first Add the count is 1,
        ' so the header shows '1'.
        sprItens.Rows.Add()

        sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)

        lRow = sprItens.Rows.Count - 1
        ' ReDim Preserve raises the upper bound to RowCount, which is at least lRow + 1. This
        ' keeps earlier entries and makes mNotaItem(lRow) exist.
        ReDim Preserve mNotaItem(sprItens.RowCount)
        vCodPrd = gFunMostra(wTabNota, "CodMat", "")
        ' The gParCodigoMaterialNovo item keeps its code unchanged. Otherwise, when gParSubProduto
        ' > 0 and vFlaCodInt is off, CodVar is appended, after first cutting the code to the
        ' length of gParCodigoMaterialFormato if gParDigVerCodMaterial is non-zero. For example, a
        ' six-character format, CodMat '1234567' and CodVar '01' give '12345601'.
        If Trim(vCodPrd) = gParCodigoMaterialNovo Then
        ElseIf gParSubProduto > 0 And Not vFlaCodInt Then
          If gParDigVerCodMaterial <> 0 Then
            vCodPrd = Mid(vCodPrd, 1, Len(gParCodigoMaterialFormato))
            vCodPrd = vCodPrd + gFunMostra(wTabNota, "CodVar", "")
          Else
            vCodPrd = vCodPrd + gFunMostra(wTabNota, "CodVar", "")
          End If
        End If


        ' gParCodMatInt decides whether the first column shows the internal code or the built
        ' vCodPrd.
        If gParCodMatInt Then
          sprItens(0, lRow).Value = gFunMostra(wTabNota, "CodInt", "")
        Else
          sprItens(0, lRow).Value = vCodPrd
        End If
        sprItens(1, lRow).Value = gFunMostra(wTabNota, "DESCRICAO", "")
        sprItens(5, lRow).Value = gFunMostra(wTabNota, "UN", "")

        Dim vNumDec As Integer

        ' gFunCheckDec's result is used as the number of decimals to show. 0 gives a whole number;
        ' otherwise the mask gets that many zeros, so 3 turns 2.5 into '2.500'.
        vNumDec = gFunCheckDec(CDec(gFunMostra(wTabNota, "Qtde", 0)), 4, Val(gParQtdCasaDec))
        If vNumDec = 0 Then
          sprItens(6, lRow).Value = Format(gFunMostra(wTabNota, "Qtde", 0), "0")
        Else
          sprItens(6, lRow).Value = Format(gFunMostra(wTabNota, "Qtde", 0), "0." & New String("0", vNumDec))
        End If

        ' The unit price follows the same pattern using gParMatCasaDecVend. The line total takes
        ' its decimal count from gParVenCasaDec.
        vNumDec = gFunCheckDec(CDec(gFunMostra(wTabNota, "VlrUnit", 0)), mColICM, Val(gParMatCasaDecVend))
        sprItens(7, lRow).Value = Format(gFunMostra(wTabNota, "VlrUnit", 0), "0." & New String("0", vNumDec))
        sprItens(8, lRow).Value = Format(gFunMostra(wTabNota, "PerDesc", 0), "0.00")
        sprItens(9, lRow).Value = Format(gFunMostra(wTabNota, "VlrTotal", 0), "0." & New String("0", Val(gParVenCasaDec)))

        ' CFOP precedence is the item's own code, then the StMovNotaCST CFOP for the item's mapped
        ' CST, then the note's CfoOpr. For example, an item with an empty codcfo and a matching
        ' CST row shows the CST row's CFOP.
        If gFunMostra(wTabNota, "CodCfoIte", "") <> "" Then
          vCodCfo = gFunMostra(wTabNota, "CodCfoIte", "")
        Else
          If gFunMostra(wTabNota, "CodCfoCST", "") <> "" Then
            vCodCfo = gFunMostra(wTabNota, "CodCfoCST", "")
          Else
            vCodCfo = gFunMostra(wTabNota, "CodCfoNFE", "")
          End If
        End If

        sprItens(4, lRow).Value = vCodCfo
        mNotaItem(lRow).FlaServ = gFunMostra(wTabNota, "FlaServ", 0)

        ' FlaServ 0 rows show their tax data in black. Any other FlaServ value is drawn in navy,
        ' with '-x-' in the ICMS and IPI cells and the other tax cells blanked.
        If mNotaItem(lRow).FlaServ = 0 Then
          sprItens.Rows(lRow).DefaultCellStyle.ForeColor = Color.Black

          ' The ICMS rate is shown with gParICMCasaDec decimals, or as a whole number when that
          ' setting is 0.
          If gParICMCasaDec = 0 Then
            sprItens(mColICM, lRow).Value = Format(gFunMostra(wTabNota, "PerICMS", 0), "0")
          Else
            sprItens(mColICM, lRow).Value = Format(gFunMostra(wTabNota, "PerICMS", 0), "0." & New String("0", Val(gParICMCasaDec)))
          End If
          sprItens(mColIPI, lRow).Value = Format(gFunMostra(wTabNota, "PerIPI", 0), "0.00")
          sprItens(2, lRow).Value = gFunMostra(wTabNota, "ClasFis", "")
          sprItens(3, lRow).Value = gFunMostra(wTabNota, "SitTrib", "")
          sprItens(mColIDS, lRow).Value = Format(gFunMostra(wTabNota, "VlrICMSDeson", 0), "0.00")
          ' The base, ICMS value, ST base and ST ICMS cells get the grid's font and the Control
          ' background colour, setting them apart from cells on the default background.
          sprItens(mColBAS, lRow).Value = Format(gFunMostra(wTabNota, "VlrBase", 0), "0.00")
          sprItens(mColBAS, lRow).Style.Font = sprItens.DefaultCellStyle.Font
          sprItens(mColBAS, lRow).Style.BackColor = SystemColors.Control

          sprItens(mColVlrICMS, lRow).Value = Format(gFunMostra(wTabNota, "VlrICms", 0), "0.00")
          sprItens(mColVlrICMS, lRow).Style.Font = sprItens.DefaultCellStyle.Font
          sprItens(mColVlrICMS, lRow).Style.BackColor = SystemColors.Control

          ' A VlrMVA of -1 leaves the MVA cell empty and greyed. Any other value is shown with two
          ' decimals on the default background.
          If gFunMostra(wTabNota, "VlrMVA", 0) = -1 Then
            sprItens(mColIVA, lRow).Value = ""
            sprItens(mColIVA, lRow).Style.BackColor = SystemColors.Control
          Else
            sprItens(mColIVA, lRow).Value = Format(gFunMostra(wTabNota, "VlrMVA", 0), "0.00")
            sprItens(mColIVA, lRow).Style.BackColor = sprItens.DefaultCellStyle.BackColor
          End If

          sprItens(16, lRow).Value = Format(gFunMostra(wTabNota, "AliICMSOut", 0), "0.00")
          sprItens(mColIra, lRow).Value = Format(gFunMostra(wTabNota, "AliICMSEst", 0), "0.00")

          sprItens(mColBasST, lRow).Value = Format(gFunMostra(wTabNota, "VlrBaseSub", 0), "0.00")
          sprItens(mColBasST, lRow).Style.Font = sprItens.DefaultCellStyle.Font
          sprItens(mColBasST, lRow).Style.BackColor = SystemColors.Control

          sprItens(mColICMST, lRow).Value = Format(gFunMostra(wTabNota, "VlrIcmsSub", 0), "0.00")
          sprItens(mColICMST, lRow).Style.Font = sprItens.DefaultCellStyle.Font
          sprItens(mColICMST, lRow).Style.BackColor = SystemColors.Control
          sprItens(20, lRow).Value = Format(gFunMostra(wTabNota, "pFCP", 0), "0.00")
        Else
          sprItens.Rows(lRow).DefaultCellStyle.ForeColor = Color.Navy

          sprItens(mColICM, lRow).Value = "-x-"
          sprItens(mColIPI, lRow).Value = "-x-"
          sprItens(2, lRow).Value = ""                'NCM
          sprItens(3, lRow).Value = ""                'SiTributária
          sprItens(mColIVA, lRow).Value = ""          'MVA
          sprItens(mColIVA, lRow).Style.BackColor = SystemColors.Control
          sprItens(16, lRow).Value = ""               'Al. Out Estado
          sprItens(mColIra, lRow).Value = ""
          sprItens(20, lRow).Value = ""
        End If

        ' xPed and nItemPed go to the grid for every row, whatever its FlaServ.
        sprItens(mColPDN, lRow).Value = gFunMostra(wTabNota, "xPed", "")
        sprItens(22, lRow).Value = gFunMostra(wTabNota, "nItemPed", "")
        '
        mNotaItem(lRow).CodPrd = vCodPrd
        If vFlaCodInt Then
          mNotaItem(lRow).CodInt = vCodPrd
        Else
          mNotaItem(lRow).CodInt = gFunMostra(wTabNota, "CodInt", "")
        End If

        mNotaItem(lRow).CodMatSeq = gFunMostra(wTabNota, "CodMatSeq", 0)
        mNotaItem(lRow).CodSeqInc = gFunMostra(wTabNota, "CodSeqInc", 0)
        mNotaItem(lRow).Descricao = gFunMostra(wTabNota, "DESCRICAO", "")
        mNotaItem(lRow).Un = gFunMostra(wTabNota, "UN", "")
        mNotaItem(lRow).ClasFis = gFunMostra(wTabNota, "ClasFis", "")
        mNotaItem(lRow).SitTrib = gFunMostra(wTabNota, "SitTrib", "")
        mNotaItem(lRow).CodCfo = vCodCfo
        mNotaItem(lRow).Qtde = gFunMostra(wTabNota, "Qtde", 0)
        mNotaItem(lRow).VlrVenda = gFunMostra(wTabNota, "VlrUnit", 0)
        mNotaItem(lRow).VlrTotal = gFunMostra(wTabNota, "VlrTotal", 0)
        mNotaItem(lRow).VlrDesconto = gFunMostra(wTabNota, "VlrDesconto", 0)
        mNotaItem(lRow).VlrFrete = gFunMostra(wTabNota, "VlrFrete", 0)
        mNotaItem(lRow).VlrSeguro = gFunMostra(wTabNota, "VlrSeguro", 0)
        mNotaItem(lRow).VlrOutro = gFunMostra(wTabNota, "VlrOutro", 0)
        mNotaItem(lRow).VlrSemDesc = gFunMostra(wTabNota, "VlrSemDesc", 0)
        mNotaItem(lRow).PerDesc = gFunMostra(wTabNota, "PerDesc", 0)
        mNotaItem(lRow).AliIPI = gFunMostra(wTabNota, "PerIPI", 0)
        ' AliICMSItem is read with -1 as its default rather than 0, unlike the other rates.
        mNotaItem(lRow).AliICMSItem = gFunMostra(wTabNota, "AliICMSItem", -1)
        mNotaItem(lRow).AliICMS = gFunMostra(wTabNota, "PerICMS", 0)
        mNotaItem(lRow).AliICMSST = gFunMostra(wTabNota, "AliICMSST", 0)
        mNotaItem(lRow).AliICMSEst = gFunMostra(wTabNota, "AliICMSEst", 0)
        mNotaItem(lRow).AliICMSOut = gFunMostra(wTabNota, "AliICMSOut", 0)
        mNotaItem(lRow).AliICMSCreSN = gFunMostra(wTabNota, "AliICMSCreSN", 0)
        mNotaItem(lRow).VlrIcmsCreSN = gFunMostra(wTabNota, "VlrIcmsCreSN", 0)
        '012 - Combustiveis Exploração # Número Adição
        mNotaItem(lRow).ImpNumAdi = gFunMostra(wTabNota, "ImpNumAdi", "")
        '012 - Combustiveis Exploração # Número Sequencial do Item
        mNotaItem(lRow).ImpNumSeq = gFunMostra(wTabNota, "ImpNumSeq", "")
        '012 - Combustiveis Exploração # Desconto Item
        mNotaItem(lRow).ImpDesDI = gFunMostra(wTabNota, "ImpDesDI", 0)
        '003 - Veículos Novos
        mNotaItem(lRow).ImpCodFab = gFunMostra(wTabNota, "ImpCodFab", "")
        mNotaItem(lRow).vAFRMM = gFunMostra(wTabNota, "vAFRMM", 0)

        ' SeqRegDev keeps the SeqReg of the stored item row this entry was loaded from.
        mNotaItem(lRow).SeqRegDev = gFunMostra(wTabNota, "SeqReg", 0)
        mNotaItem(lRow).xPed = gFunMostra(wTabNota, "xPed", "")
        mNotaItem(lRow).nItemPed = gFunMostra(wTabNota, "nItemPed", "")
        If mNotaItem(lRow).FlaServ = 0 Then
          mNotaItem(lRow).VlrMVA = gFunMostra(wTabNota, "VlrMVA", -1)
          mNotaItem(lRow).FlaMVAPro = True
          mNotaItem(lRow).VlrBaseSub = gFunMostra(wTabNota, "VlrBaseSub", 0)
          mNotaItem(lRow).VlrIcmsSub = gFunMostra(wTabNota, "VlrIcmsSub", 0)
          mNotaItem(lRow).VlrBaseSubCpa = gFunMostra(wTabNota, "VlrBaseSubCpa", 0)
          mNotaItem(lRow).VlrIcmsSubCpa = gFunMostra(wTabNota, "VlrIcmsSubCpa", 0)

          mNotaItem(lRow).VlrBase = gFunMostra(wTabNota, "VlrBase", 0)
          ' The ICMS value is recomputed as VlrBase × AliICMS / 100, rounded to 2 places, rather
          ' than taken from the stored VlrIcms; base 200.00 at 18 gives 36.00. The grid cell shows
          ' the stored VlrIcms, so the two can differ when the stored value was not derived this
          ' way.
          mNotaItem(lRow).VlrICms = Math.Round(mNotaItem(lRow).VlrBase * mNotaItem(lRow).AliICMS / 100, 2)

          mNotaItem(lRow).AliII = gFunMostra(wTabNota, "AliII", 0)
        Else
          ' Service rows get VlrBaseSub 0 and a VlrMVA of -1, the same value an empty MVA has for
          ' goods.
          mNotaItem(lRow).VlrBaseSub = 0
          mNotaItem(lRow).VlrMVA = -1
        End If

        If mNotaItem(lRow).FlaServ = 0 Then
          ' mFunTemIcms(lRow) runs only after the entry for lRow is filled. Its answer decides
          ' whether the ICMS rate cell keeps the default background or is greyed, and service rows
          ' are greyed without calling it.
          If mFunTemIcms(lRow) Then
            sprItens(mColICM, lRow).Style.BackColor = sprItens.DefaultCellStyle.BackColor
          Else
            sprItens(mColICM, lRow).Style.BackColor = SystemColors.Control
          End If
        Else
          sprItens(mColICM, lRow).Style.BackColor = SystemColors.Control
        End If
        lRow = lRow + 1
      Loop
      wTabNota.Close()
    End If
    ' A blank row is added after the loaded items, numbered like the others, and the array grows
    ' to match. This row also makes sprItens(0, 0) valid for the CurrentCell line even when no
    ' items were loaded.
    sprItens.Rows.Add()
    sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
    ReDim Preserve mNotaItem(sprItens.Rows.Count)


    sprItens.CurrentCell = sprItens(0, 0)
    ' ITE_SprMoveLinhaEditavelSpread(False) and mSubCalcNFComp(False) run only after the grid and
    ' mNotaItem are complete, so they work on the full loaded item list.
    ITE_SprMoveLinhaEditavelSpread(False)


    mSubCalcNFComp(False)

    ' The emission-type handler is invoked directly with empty EventArgs to apply the current
    ' cboTipoEmissao selection to the loaded note before the connection is closed.
    cboTipoEmissao_SelectionChangeCommitted(cboTipoEmissao, New System.EventArgs())
    xConnect.Close()
  End Sub


End Class
