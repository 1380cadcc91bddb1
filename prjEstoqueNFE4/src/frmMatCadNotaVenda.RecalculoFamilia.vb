' Regroups the sale note's items by product family, fiscal class and CFOP, and prices each group
' as its total value divided by its total quantity. It then recomputes the note's totals (goods,
' note, invoice, IPI, ICMS, ICMS ST and the IBPT tax estimates) into the form-level mn fields.
' Discount, freight, insurance and other charges are shared across the groups in proportion to
' their value. The results go to the form's total controls, and the groups are written back as
' 'VDAF' rows in StMovItemVda. The steps run in a set order: connect, read and group, sum,
' apportion and tax, show totals, delete old VDAF rows, insert new ones.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the note chosen by mnSeqReg but writes rows keyed by mnSeqEmp, mnCodLoj and mnCodDoc,
    ''' so these form fields must be set before the call.
    ''' </summary>
    Sub mSubRecalculoFamilia()

        'Objetivo: Buscar todos iten e recalcular por familia de produtos o preco
        'baseado na formula:
        'VlrUnitFam = Soma do valor de todos os produtos da familia / qtde de produtos

        Dim sSql As String
        Dim rs As SqlDataReader = Nothing
        Dim nItem() As modVenda.tyMatItemVda
        Dim nCont As Integer = 0

        ' The array always keeps one spare slot at the end, because each read grows it to nCont +
        ' 1 before filling slot nCont.
        ReDim nItem(0)


        Dim myException As System.Exception

        'Conecta no banco
        Dim cn As New SqlClient.SqlConnection
        ' If the connection fails, the message is shown and the method leaves before any total or
        ' control is touched.
        Try
            cn = New SqlClient.SqlConnection(modDBNew.gConnectSys)
            cn.Open()
        Catch ex As Exception
            myException = ex
            MsgBox(myException.Message)
            Exit Sub
        End Try

        'Busca todos os itens que foram gravados no cabecalho da nota
        'Porque a tabela de itens nao foi gravada ainda
        sSql = ""
        ' One row per family, ClasFis and CodCfo; the other columns take MAX over the group, and
        ' the family code stands in as CodMat. Example: items of 2 x 10.00 and 3 x 5.00 in one
        ' family give Qtde 5 and VlrUnit 35.00 / 5 = 7.00.
        sSql = sSql & " SELECT  "
        sSql = sSql & "    StFamilia.CodFam             AS CodMat,"
        sSql = sSql & "    StFamilia.Descricao          AS Descricao, "
        sSql = sSql & "    StMovItemVda.ClasFis         AS ClasFis, "
        sSql = sSql & "    MAX(StMovItemVda.IndIBPT_NAC) AS IndIBPT_NAC, "
        sSql = sSql & "    MAX(StMovItemVda.IndIBPT_EST) AS IndIBPT_EST, "
        sSql = sSql & "    MAX(StMovItemVda.IndIBPT_IMP) AS IndIBPT_IMP, "
        sSql = sSql & "    StMovItemVda.CodCfo          AS CodCfo, "
        sSql = sSql & "    MAX(StMovItemVda.SitTrib)    AS SitTrib,"
        sSql = sSql & "    MAX(StCadPro.UN)             AS UN, "
        sSql = sSql & "    SUM(StMovItemVda.Qtde)       AS Qtde, "
        sSql = sSql & "    SUM(StMovItemVda.VlrTotal) / SUM(StMovItemVda.Qtde)AS VlrUnit, "
        sSql = sSql & "    MAX(StMovItemVda.PerIcms)    AS PerIcms, "
        sSql = sSql & "    MAX(StMovItemVda.PerIPI)     AS PerIPI, "
        sSql = sSql & "    MAX(StMovItemVda.VlrMVA)     AS VlrMVA "
        sSql = sSql & " FROM  "
        sSql = sSql & "    stMovNotaVda  "
        sSql = sSql & "    LEFT JOIN StMovItemVda "
        ' Only 'VEND' item rows are read, so the 'VDAF' rows this method writes are never read
        ' back and regrouped by a later run.
        sSql = sSql & "      ON StMovItemVda.TipMov =  'VEND' AND "
        sSql = sSql & "         StMovItemVda.SeqEmp = stMovNotaVda.SeqEmp AND "
        sSql = sSql & "         StMovItemVda.CodLoj = stMovNotaVda.CodLoj AND "
        sSql = sSql & "         StMovItemVda.CodMov = stMovNotaVda.CodMov  "
        sSql = sSql & "    LEFT JOIN StCadPro "
        sSql = sSql & "      ON StCadPro.CodPrd = StMovItemVda.CodMat  "
        sSql = sSql & "   LEFT JOIN StFamilia"
        sSql = sSql & "      ON StFamilia.CodFam = StCadpro.CodFam"
        sSql = sSql & " WHERE  "
        sSql = sSql & "     stMovNotaVda.SeqReg =  " & Trim(mnSeqReg) & " AND "
        ' These item filters sit in WHERE, so a note with no matching items returns no rows. Items
        ' coded '9999' and services are left out, and a NULL FlaServ counts as not a service.
        sSql = sSql & "     StMovItemVda.CodMat <> '9999' AND       "
        sSql = sSql & "     COALESCE(StMovItemVda.FlaServ,0) = 0 "
        sSql = sSql & "GROUP BY "
        sSql = sSql & "    StFamilia.CodFam       ,"
        sSql = sSql & "    StFamilia.Descricao    , "
        sSql = sSql & "    StMovItemVda.ClasFis  ,"
        sSql = sSql & "    StMovItemVda.CodCfo "


        If modDBNew.gSubOpenDynaset(cn, sSql, rs, 0) Then

            Do While rs.Read

                'Armazena dados da nota no array
                ReDim Preserve nItem(nCont + 1)
                nItem(nCont).CodPrd = modDBNew.gFunMostra(rs, "CodMat", "")
                nItem(nCont).CodInt = modDBNew.gFunMostra(rs, "CodMat", "")
                nItem(nCont).Descricao = modDBNew.gFunMostra(rs, "Descricao", "")
                nItem(nCont).Un = modDBNew.gFunMostra(rs, "UN", "")
                nItem(nCont).ClasFis = modDBNew.gFunMostra(rs, "ClasFis", "")
                nItem(nCont).IndIBPT_NAC = modDBNew.gFunMostra(rs, "IndIBPT_NAC", 0)
                nItem(nCont).IndIBPT_EST = modDBNew.gFunMostra(rs, "IndIBPT_EST", 0)
                nItem(nCont).IndIBPT_IMP = modDBNew.gFunMostra(rs, "IndIBPT_IMP", 0)
                nItem(nCont).CodCfo = modDBNew.gFunMostra(rs, "CodCfo", "")
                nItem(nCont).SitTrib = modDBNew.gFunMostra(rs, "SitTrib", "")
                nItem(nCont).Qtde = modDBNew.gFunMostra(rs, "Qtde", 0)
                ' The unit price is rounded first and the total is rebuilt from it, so the total
                ' can differ from the summed item totals. Example: 10.00 over a quantity of 3
                ' gives a price of 3.33 and a total of 9.99.
                nItem(nCont).VlrVenda = Math.Round(modDBNew.gFunMostra(rs, "VlrUnit", 0), 2)
                nItem(nCont).VlrTotal = Math.Round(nItem(nCont).VlrVenda * nItem(nCont).Qtde, 2)
                nItem(nCont).AliIPI = modDBNew.gFunMostra(rs, "PerIPI", 0)
                nItem(nCont).AliICMS = modDBNew.gFunMostra(rs, "PerICMS", 0)
                nItem(nCont).VlrMVA = modDBNew.gFunMostra(rs, "VlrMVA", 0)
                nCont = nCont + 1
            Loop
            rs.Close()
        End If

        ' nCont becomes the last filled index. With no rows it is -1, so every loop below is
        ' skipped and all totals stay zero.
        nCont = nCont - 1

        'Zerando
        Dim dVlrMercad As Decimal = 0.0
        ' The form-level totals are cleared so the loops can add into them. mnVlrII is never added
        ' to here, so txtVlrII ends up showing zero.
        mnVlrTotal = 0
        mnVlrTotalNFe = 0
        mnVlrFaturaItem = 0
        mnVlrProduto = 0
        mnVlrBaseICM = 0
        mnVlrICMS = 0
        mnVlrBaseICMSSub = 0
        mnVlrICMSSub = 0
        mnVlrBaseICMSSubCpa = 0
        mnVlrICMSSubCpa = 0
        mnVlrIPIItem = 0
        mnVlrIcmsCreSN = 0
        mnVlrII = 0
        mnTotTrib = 0
        mnTotTrib_EST = 0

        Dim i As Integer
        Dim nItemCFO As Integer
        Dim ndVlrTotal As Decimal
        Dim nCST As String

        For i = 0 To nCont

            ' The CST taken from SitTrib picks the msCodCFOP entry whose flags and rates drive
            ' this item's totals.
            nCST = mFunGetCST(nItem(i).SitTrib)
            nItemCFO = CFO_mFunSeek(nCST, nItem(i).CodCfo)
            ndVlrTotal = Math.Round(nItem(i).VlrTotal, 2)
            ' dVlrMercad is the base for the proportional split in the second loop. It holds the
            ' item values, plus IPI only where mFunIncIPI(i) is true.
            dVlrMercad = dVlrMercad + ndVlrTotal
            If mFunIncIPI(i) Then
                dVlrMercad = dVlrMercad + Math.Round((ndVlrTotal * nItem(i).AliIPI) / 100, 2)
            End If

            'Mercadoria
            mnVlrTotal = mnVlrTotal + ndVlrTotal

            nItem(i).TotTrib = 0
            nItem(i).TotTrib_EST = 0

            'Total da Nota
            If msCodCFOP(nItemCFO).FlaNaoTot = 0 Then
                mnVlrTotalNFe = mnVlrTotalNFe + ndVlrTotal
                ' With gParCalcImposto = 2, estimates are made only when the first sale mode is
                ' selected. With any other setting they are always made.
                If (gParCalcImposto = 2 And cboModoVenda.SelectedIndex = 0) Or gParCalcImposto <> 2 Then
                    If mFunNFVenda Then
                        ' An origin digit of "1" in SitTrib uses the import index, and other
                        ' origins use the national one. Example: 100.00 at 13.45 gives TotTrib
                        ' 13.45. The state index is applied in both cases.
                        If (Mid(nItem(i).SitTrib, 1, 1) = "1") Then
                            nItem(i).TotTrib = Math.Round((ndVlrTotal * nItem(i).IndIBPT_IMP) / 100, 2)
                        Else
                            nItem(i).TotTrib = Math.Round((ndVlrTotal * nItem(i).IndIBPT_NAC) / 100, 2)
                        End If
                        nItem(i).TotTrib_EST = Math.Round((ndVlrTotal * nItem(i).IndIBPT_EST) / 100, 2)
                        mnTotTrib = mnTotTrib + nItem(i).TotTrib
                        mnTotTrib_EST = mnTotTrib_EST + nItem(i).TotTrib_EST
                    End If
                End If
            End If
            'Fatura
            If msCodCFOP(nItemCFO).FlaNaoFat = 0 Then
                mnVlrFaturaItem = mnVlrFaturaItem + ndVlrTotal
            End If
            ' Kept on the item so the row written below carries the CFOP's FlaNaoTot.
            nItem(i).FlaNaoTot = msCodCFOP(nItemCFO).FlaNaoTot
            'Produto
            mnVlrProduto = mnVlrProduto + (ndVlrTotal)
            ' IPI is added to the IPI total for every item, whether or not mFunIncIPI includes it
            ' in dVlrMercad.
            mnVlrIPIItem = mnVlrIPIItem + Math.Round((ndVlrTotal * nItem(i).AliIPI) / 100, 2)
        Next
        Dim ndVlrFatItem As Decimal
        ' Amount to share across the items: note total minus discount, plus freight, insurance and
        ' other charges.
        Dim dVlrFaturaItem As Decimal = mnVlrTotalNFe - txtVlrDesc.Value + txtVlrFrete.Value + txtVlrSeguro.Value + txtVlrOutros.Value

        'Calcula substituicao
        Dim dAcuVlrFatura As Decimal = 0
        Dim dAcuVlrDesconto As Decimal = 0
        Dim dAcuVlrFrete As Decimal = 0
        Dim dAcuVlrSeguro As Decimal = 0
        Dim dAcuVlrOutro As Decimal = 0

        For i = 0 To nCont

            nCST = mFunGetCST(nItem(i).SitTrib)
            nItemCFO = CFO_mFunSeek(nCST, nItem(i).CodCfo)
            ndVlrTotal = nItem(i).VlrTotal

            ' With a zero base there is nothing to split. The item keeps its own total, and its
            ' discount, freight, insurance and other values stay at their initial zero.
            If dVlrMercad = 0 Then
                ndVlrFatItem = ndVlrTotal
            Else
                ' Every item but the last gets a rounded proportional share, and the last takes
                ' the remainder, so the shares add up exactly. Example: a 10.00 discount over
                ' three items of 100.00 gives 3.33, 3.33 and 10.00 - 6.66 = 3.34.
                If i < nCont Then
                    ndVlrFatItem = Math.Round((ndVlrTotal * dVlrFaturaItem) / dVlrMercad, 2)
                    nItem(i).VlrDesconto = Math.Round((ndVlrTotal * txtVlrDesc.Value) / dVlrMercad, 2)
                    nItem(i).VlrFrete = Math.Round((ndVlrTotal * txtVlrFrete.Value) / dVlrMercad, 2)
                    nItem(i).VlrSeguro = Math.Round((ndVlrTotal * txtVlrSeguro.Value) / dVlrMercad, 2)
                    nItem(i).VlrOutro = Math.Round((ndVlrTotal * txtVlrOutros.Value) / dVlrMercad, 2)
                    dAcuVlrFatura = dAcuVlrFatura + ndVlrFatItem
                    dAcuVlrDesconto = dAcuVlrDesconto + nItem(i).VlrDesconto
                    dAcuVlrFrete = dAcuVlrFrete + nItem(i).VlrFrete
                    dAcuVlrSeguro = dAcuVlrSeguro + nItem(i).VlrSeguro
                    dAcuVlrOutro = dAcuVlrOutro + nItem(i).VlrOutro
                Else
                    ndVlrFatItem = dVlrFaturaItem - dAcuVlrFatura
                    nItem(i).VlrDesconto = txtVlrDesc.Value - dAcuVlrDesconto
                    nItem(i).VlrFrete = txtVlrFrete.Value - dAcuVlrFrete
                    nItem(i).VlrSeguro = txtVlrSeguro.Value - dAcuVlrSeguro
                    nItem(i).VlrOutro = txtVlrOutros.Value - dAcuVlrOutro
                End If
            End If
            ' IPI joins the item's base only when mFunIncIPI(i) says so. The ST step below relies
            ' on this to avoid adding IPI twice.
            If mFunIncIPI(i) Then
                ndVlrFatItem = ndVlrFatItem + Math.Round((nItem(i).VlrTotal * nItem(i).AliIPI) / 100, 2)
            End If
            ' Tax-inclusive pricing grosses the base up by the ICMS rate. Example: 100.00 at 18%
            ' becomes 100 / 0.82 = 121.95. This uses AliICMS before the CST check below may zero
            ' it.
            If mnCFOFlaImp Then
                'Calculo do impostos por dentro
                ndVlrFatItem = Math.Round(ndVlrFatItem / (1 - (nItem(i).AliICMS / 100)), 2)
            End If
            ' Applies the CFOP's base reduction percent. Example: 100.00 with RedICM 20 gives
            ' 80.00. Math.Round with two digits rounds midpoints to the even digit.
            ndVlrFatItem = Math.Round(ndVlrFatItem - ((ndVlrFatItem * msCodCFOP(nItemCFO).RedICM) / 100), 2)

            'Define a aliquota de ICMS Outras UF
            If (msUF <> txtEndUF.Text And Mid(nItem(i).SitTrib, 1, 1) = "1") Then
                nItem(i).AliICMSOut = 4
            Else
                nItem(i).AliICMSOut = msCodCFOP(nItemCFO).AliICMSOut
            End If
            nItem(i).AliICMSEst = msCodCFOP(nItemCFO).AliICMSEst

            'Calcula ICMS Sub Tributario para item
            If (
                    (nCST = "10" Or nCST = "30" Or nCST = "70" Or nCST = "90" Or
                     nCST = "201" Or nCST = "202" Or nCST = "900") And msCodCFOP(nItemCFO).FlaSub = True And
                    (nItem(i).VlrMVA <> -1)
                ) Then

                ' IPI goes into the ST base here only if it was not already added to ndVlrFatItem.
                If Not mFunIncIPI(i) Then
                    nItem(i).VlrBaseSub = ndVlrFatItem + Math.Round((ndVlrFatItem * nItem(i).AliIPI) / 100, 2)
                Else
                    nItem(i).VlrBaseSub = ndVlrFatItem
                End If

                ' Marks the base up by the MVA. Example: 100.00 with MVA 40 gives 140.00.
                nItem(i).VlrBaseSub = Math.Round(nItem(i).VlrBaseSub * (1 + (nItem(i).VlrMVA / 100)), 2)

                If msCodCFOP(nItemCFO).RedICMST <> 0 Then
                    nItem(i).VlrBaseSub = Math.Round(nItem(i).VlrBaseSub - ((nItem(i).VlrBaseSub * msCodCFOP(nItemCFO).RedICMST) / 100), 2)
                End If

                ' ST is the state rate on the marked-up base minus the outgoing rate on the item
                ' base. Example: 140.00 x 18% - 100.00 x 12% = 25.20 - 12.00 = 13.20.
                nItem(i).VlrIcmsSub = Math.Round(((nItem(i).VlrBaseSub * msCodCFOP(nItemCFO).AliICMSEst) / 100) - ((ndVlrFatItem * msCodCFOP(nItemCFO).AliICMSOut) / 100), 2)
                nItem(i).AliICMSST = msCodCFOP(nItemCFO).AliICMSEst
            Else
                nItem(i).VlrBaseSub = 0
                nItem(i).VlrIcmsSub = 0
                nItem(i).AliICMSST = 0
            End If

            '12/2013 ICMS ST ja pago
            If (nCST = "60" Or nCST = "500") And nItem(i).VlrMVA <> -1 Then
                nItem(i).VlrBaseSubCpa = nItem(i).VlrTotal
                nItem(i).VlrBaseSubCpa = Math.Round(nItem(i).VlrBaseSubCpa * (1 + (nItem(i).VlrMVA / 100)), 2)
                nItem(i).VlrIcmsSubCpa = Math.Round(((nItem(i).VlrBaseSubCpa * msCodCFOP(nItemCFO).AliICMSEst) / 100) - ((nItem(i).VlrTotal * msCodCFOP(nItemCFO).AliICMSEst) / 100), 2)
            Else
                nItem(i).VlrBaseSubCpa = 0
                nItem(i).VlrIcmsSubCpa = 0
            End If

            ' These CSTs carry no own ICMS, and neither does 90 when the CFOP sets FlaNaoICM. The
            ' rate is also zeroed, so PerIcms is written as 0.
            If (nCST = "30" Or nCST = "40" Or nCST = "41" Or nCST = "50" Or nCST = "60" Or
                nCST = "101" Or nCST = "102" Or nCST = "103" Or nCST = "201" Or nCST = "202" Or
                nCST = "203" Or nCST = "300" Or nCST = "400" Or nCST = "500") Or (nCST = "90" And msCodCFOP(nItemCFO).FlaNaoICM = True) Then
                nItem(i).AliICMS = 0
                nItem(i).VlrBase = 0
                nItem(i).VlrICms = 0
            Else
                nItem(i).VlrBase = ndVlrFatItem
                nItem(i).VlrICms = Math.Round((nItem(i).VlrBase * nItem(i).AliICMS) / 100, 2)
            End If

            'Gera Totais de ICMS Sub.Trib.
            mnVlrBaseICMSSub = mnVlrBaseICMSSub + nItem(i).VlrBaseSub
            mnVlrICMSSub = mnVlrICMSSub + nItem(i).VlrIcmsSub

            '12/2013 ICMS ST ja pago
            mnVlrBaseICMSSubCpa = mnVlrBaseICMSSubCpa + nItem(i).VlrBaseSubCpa
            mnVlrICMSSubCpa = mnVlrICMSSubCpa + nItem(i).VlrIcmsSubCpa

            'Gera Totais de ICMS
            mnVlrICMS = mnVlrICMS + nItem(i).VlrICms
            mnVlrBaseICM = mnVlrBaseICM + nItem(i).VlrBase

        Next 'Calcula ICMS

        ' Shows the totals in the controls. The gross value shown is the note total without
        ' charges or taxes.
        txtVlrIPI.Value = mnVlrIPIItem
        txtVlrBaseICM.Value = mnVlrBaseICM
        txtVlrICMS.Value = mnVlrICMS
        txtVlrBaseICMSSub.Value = mnVlrBaseICMSSub
        txtVlrICMSSub.Value = mnVlrICMSSub
        sayVlrBruto.Value = mnVlrTotalNFe
        txtVlrII.Value = mnVlrII

        ' The displayed tax estimate is the federal/import part plus the state part.
        txtTotTrib.Value = mnTotTrib + mnTotTrib_EST

        'Calcula Total da fatura
        If mnFlaVlrTotAlt = False Then 'Soh calcula se estiver EDITANDO

            If mnCFOFlaImp Then 'Fatura por dentro, total da nota eh base ICMS
                ' With tax-inclusive pricing the note total equals the ICMS base just shown.
                sayVlrTotal.Value = txtVlrBaseICM.Value
            Else
                ' Reads txtVlrIPI and txtVlrICMSSub, so the assignments above must come first.
                sayVlrTotal.Value = Math.Round(mnVlrProduto, 2) + txtVlrFrete.Value + txtVlrSeguro.Value + txtVlrOutros.Value + txtVlrIPI.Value + txtVlrICMSSub.Value - txtVlrDesc.Value
            End If

        End If

        'BUSCA TODOS OS ITENS VINCULADOS A NF E REMOVE
        'JA GRAVOU ITENS DA FATURA SEM valor AINDA
        sSql = ""
        ' Clears this document's earlier 'VDAF' rows, so running the method again replaces them
        ' instead of piling them up.
        sSql = sSql & "DELETE "
        sSql = sSql & "   StMovItemVda "
        sSql = sSql & "WHERE "
        sSql = sSql & "   TipMov = 'VDAF' AND "
        sSql = sSql & "   SeqEmp = " & Str(mnSeqEmp) & " AND "
        sSql = sSql & "   CodLoj = " & Str(mnCodLoj) & " AND "
        sSql = sSql & "   CodMov = " & Str(mnCodDoc) & " "
        modDBNew.gFunExeSQL(cn, sSql, False, "")


        'GRAVA PRE-VALOR FAT ITEM
        For i = 0 To nCont

            ' Each field is a "name = value ;" entry ended by vbNullChar. The list is passed to
            ' gFunInsertUpdate2, and its result is placed after INSERT INTO stMovItemVda.
            sSql = ""
            sSql = sSql & "TipMov         = 'VDAF' ;" & vbNullChar & "  "
            sSql = sSql & "SeqEmp         = " & Str(mnSeqEmp) & " ;" & vbNullChar & "  "
            sSql = sSql & "CodLoj         = " & Str(mnCodLoj) & " ;" & vbNullChar & "  "
            sSql = sSql & "CodMov         = " & Str(mnCodDoc) & " ;" & vbNullChar & "  "
            ' Text values go through gFunTrataAspa before being quoted. Numbers go through Str,
            ' which always uses a period as the decimal separator whatever the locale.
            sSql = sSql & "CodMat         = '" & modGLNew.gFunTrataAspa(nItem(i).CodPrd) & "' ;" & vbNullChar & "  "
            sSql = sSql & "CodVar         = '' ;" & vbNullChar & "  "
            sSql = sSql & "ClasFis        = '" & modGLNew.gFunTrataAspa(nItem(i).ClasFis) & "' ;" & vbNullChar & "  "
            sSql = sSql & "IndIBPT_NAC    =  " & Str(nItem(i).IndIBPT_NAC) & " ;" & vbNullChar & "  "
            sSql = sSql & "IndIBPT_EST    =  " & Str(nItem(i).IndIBPT_EST) & " ;" & vbNullChar & "  "
            sSql = sSql & "IndIBPT_IMP    =  " & Str(nItem(i).IndIBPT_IMP) & " ;" & vbNullChar & "  "
            sSql = sSql & "TotTrib        =  " & Str(nItem(i).TotTrib) & " ;" & vbNullChar & "  "
            sSql = sSql & "TotTrib_EST    =  " & Str(nItem(i).TotTrib_EST) & " ;" & vbNullChar & "  "
            sSql = sSql & "SitTrib        = '" & modGLNew.gFunTrataAspa(nItem(i).SitTrib) & "' ;" & vbNullChar & "  "
            sSql = sSql & "CodCfo         = '" & modGLNew.gFunTrataAspa(nItem(i).CodCfo) & "' ;" & vbNullChar & "  "
            ' CodMovSeq and SeqOrdDoc take the zero-based loop index, so rows are numbered 0 to
            ' nCont in the order the query returned them.
            sSql = sSql & "CodMovSeq      = " & Trim(i) & "  ;" & vbNullChar & "  "
            sSql = sSql & "CodMatSeq      = 0  ;" & vbNullChar & "  "
            sSql = sSql & "SeqAlt         = 0  ;" & vbNullChar & "  "
            sSql = sSql & "SeqOrdDoc      = " & Trim(i) & "  ;" & vbNullChar & "  "
            sSql = sSql & "FlaServ        = 0  ;" & vbNullChar & "  "
            sSql = sSql & "Descricao      = '" & modGLNew.gFunTrataAspa(nItem(i).Descricao) & "' ;" & vbNullChar & "  "
            sSql = sSql & "UN             = '" & modGLNew.gFunTrataAspa(modGLNew.gFunStrSubstitui(nItem(i).Un, vbNullChar, " ")) & "' ;" & vbNullChar & "  "
            sSql = sSql & "Qtde           = " & Str(nItem(i).Qtde) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrUnit        = " & Str(nItem(i).VlrVenda) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrTotal       = " & Str(nItem(i).VlrTotal) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrDesconto    = " & Str(nItem(i).VlrDesconto) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrFrete       = " & Str(nItem(i).VlrFrete) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrSeguro      = " & Str(nItem(i).VlrSeguro) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrOutro       = " & Str(nItem(i).VlrOutro) & " ;" & vbNullChar & "  "
            sSql = sSql & "FlaNaoTot      = " & Str(nItem(i).FlaNaoTot) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrBase        = " & Str(nItem(i).VlrBase) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrICMS        = " & Str(nItem(i).VlrICms) & ";" & vbNullChar & "  "
            ' The -1 marker for a missing MVA is stored as NULL.
            If nItem(i).VlrMVA <> -1 Then
                sSql = sSql & "VlrMVA     = " & Str(nItem(i).VlrMVA) & " ;" & vbNullChar & "  "
            Else
                sSql = sSql & "VlrMVA     = NULL ;" & vbNullChar & "  "
            End If
            sSql = sSql & "AliICMSEst     = " & Str(nItem(i).AliICMSEst) & " ;" & vbNullChar & "  "
            sSql = sSql & "AliICMSOut     = " & Str(nItem(i).AliICMSOut) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrBaseSub     = " & Str(nItem(i).VlrBaseSub) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrIcmsSub     = " & Str(nItem(i).VlrIcmsSub) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrBaseSubCpa  = " & Str(nItem(i).VlrBaseSubCpa) & " ;" & vbNullChar & "  "
            sSql = sSql & "VlrIcmsSubCpa  = " & Str(nItem(i).VlrIcmsSubCpa) & " ;" & vbNullChar & "  "
            sSql = sSql & "PerIPI         = " & Str(nItem(i).AliIPI) & " ;" & vbNullChar & "  "
            sSql = sSql & "PerIcms        = " & Str(nItem(i).AliICMS) & " ;" & vbNullChar & "  "
            sSql = sSql & "DtaAdi         = getdate() ;" & vbNullChar & "  " 'Data de hoje
            sSql = sSql & "UserID         = '" & modGLNew.gFunTrataAspa(modDBNew.gsUserId) & "' ;" & vbNullChar & "  " 'Usuario
            '29/05/2017 - NF-E 4.00
            sSql = sSql & "vBCFCP         = " & Str(nItem(i).vBCFCP) & " ;" & vbNullChar & "  "
            sSql = sSql & "pFCP           = " & Str(nItem(i).pFCP) & " ;" & vbNullChar & "  " 'Aliq Fundo Probreza
            sSql = sSql & "vFCP           = " & Str(nItem(i).vFCP) & " ;" & vbNullChar & "  " 'Vlr Fundo Probreza
            '29/05/2017 - NF-E 4.00
            sSql = sSql & "vBCFCPST       = " & Str(nItem(i).vBCFCPST) & " ;" & vbNullChar & "  "
            sSql = sSql & "pFCPST         = " & Str(nItem(i).pFCPST) & " ;" & vbNullChar & "  "
            sSql = sSql & "vFCPST         = " & Str(nItem(i).vFCPST) & " ;" & vbNullChar & "  "
            sSql = sSql & "vBCFCPSTRet    = " & Str(nItem(i).vBCFCPSTRet) & " ;" & vbNullChar & "  "
            sSql = sSql & "pFCPSTRet      = " & Str(nItem(i).pFCPSTRet) & " ;" & vbNullChar & "  "
            sSql = sSql & "vFCPSTRet      = " & Str(nItem(i).vFCPSTRet) & " ;" & vbNullChar & "  "
            sSql = sSql & "pST            = " & Str(nItem(i).pST) & " ;" & vbNullChar & "  "
            sSql = "INSERT INTO stMovItemVda " & modGLNew.gFunInsertUpdate2(sSql, 0) & " "
            modDBNew.gFunExeSQL(cn, sSql, False, "")


        Next

        ' The reader was already closed after the read loop, so only the connection is left to
        ' release.
        cn.Close()

    End Sub

End Class
