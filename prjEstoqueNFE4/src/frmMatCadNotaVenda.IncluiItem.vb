' Adds the code typed in an item editor box as a line of the sales note grid sprItens, keeping the
' form-level array mNotaItem in step with the grid rows. A code equal to gParCodigoMaterialNovo,
' optionally followed by "S", fills a generic line from the CFOP table. Any other code is resolved
' by gFunSprIncluiNovoItemVenda, then checked for deactivation and for repeats, and given tax
' rates, prices and sequence numbers before being shown in the grid and the editor controls and
' recalculated. After filling the current row, both paths append a blank grid row, grow mNotaItem
' to match and call ITE_SprHabilitaLinha. For a looked-up product, the component rows stored in
' StCadproCom are also appended to mNotaItemComp, linked to the new line through its CodSeqInc.
' The result is True on success and False on rejection, with the reason in vMSG for the row-limit,
' deactivated-product and lookup cases.
Imports prjEstoqueNFE4.modVenda
Imports prjEstoqueNFE4.modGeral
Imports System.Data.SqlClient
Imports prjEstoqueNFE4.modParametro
Imports prjEstoqueNFE4.modDBNew
Imports ixdeZa.modCombo
Imports prjEstoqueNFE4.modImgCity

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' vTextBox is the code editor and can be rewritten here: the "S" suffix is stripped, or the
    ''' text is restored to the row's code when a repeat is refused. vMSG carries the refusal reason
    ''' back to the caller. The method works on sprItens.CurrentCell's row and needs mNotaItem to
    ''' have an entry for every grid row.
    ''' </summary>
    Function ITE_SprIncluiNovoItem(ByRef vTextBox As TextBox, ByRef vMSG As String) As Boolean
        ' Filled by gFunSprIncluiNovoItemVenda through its ByRef argument, then copied whole into
        ' mNotaItem for the current row.
        Dim mItem As tyMatItemVda
        ' Repeat counter for the same product and variant: 0 for the first occurrence, then one
        ' more than the highest CodMatSeq already in the grid.
        Dim mCodSeqInc As Integer
        ' Grid-wide line sequence. As an uninitialised local it starts at 0, so the scan below
        ' finds the highest CodSeqInc in use and the new line gets that value plus one.
        Dim mnSeqInc As Integer

        Dim sRetCodPrd As String
        Dim mLin As Integer
        ' Despite the name, this holds the count returned by gFunCheckDec, used as the number of
        ' decimal zeros for the unit price in column 7.
        Dim mColEst As Integer

        Dim mFlaAchou As Boolean
        Dim rd As SqlDataReader = Nothing

        Dim mCodCST As String, mLinCFOP As Integer
        Dim msSqlAux As String
        ' The connection is used only by the component query near the end. It is opened before any
        ' validation, so every early Return below has to close it first.
        Dim mCon As SqlConnection = New SqlConnection

        ' Becomes 1 only for the "S" variant of the new-material code, and is later stored as the
        ' line's FlaServ. In the lookup path it stays 0.
        Dim mFlaCodMatOpc As Integer

        Try  'Conectar banco de dados
            ' On failure the error is shown in a message box and False is returned with vMSG left
            ' unchanged, so no grid or array state has been touched.
            mCon = New SqlConnection(modDBNew.gConnectSys)
            mCon.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

        If (vTextBox.Text) <> "" Then
            ' Row indexes 0 to 990 are accepted, giving at most 991 filled lines. A current row of
            ' 991 is refused. The check is skipped when the box is empty.
            If sprItens.CurrentCell.RowIndex > 990 Then
                vMSG = "Excedeu o limite de " & Str(990) & " linhas "
                ' The Tag is set to "NaoProcura" while Text is cleared and is reset afterwards, so
                ' any change logic that checks the Tag can tell this programmatic clear apart from
                ' user typing. The same bracketing is used on other editor controls below.
                txtColDesc.Tag = "NaoProcura" : txtColDesc.Text = "" : txtColDesc.Tag = ""
                txtColDescGen.Text = ""
                mCon.Close()
                Return False
            End If
        End If

        mFlaCodMatOpc = 0
        mLin = sprItens.CurrentCell.RowIndex
        'Se é novo
        If vTextBox.Text = gParCodigoMaterialNovo Or vTextBox.Text = gParCodigoMaterialNovo & "S" Then
            If vTextBox.Text = gParCodigoMaterialNovo & "S" Then
                vTextBox.Text = gParCodigoMaterialNovo : mFlaCodMatOpc = 1
            End If

            mNotaItem(mLin).SitTrib = ""
            ' The CFOP row is looked up first without a CFOP code. If that fails,
            ' CFO_mFunPreencheItem fills the item's CodCfo and the search is repeated with it. A
            ' match found the first way instead overwrites the item's CodCfo with the table's
            ' code.
            mCodCST = mFunGetCST(mNotaItem(mLin).SitTrib)
            mLinCFOP = CFO_mFunSeek(mCodCST, "")
            If mLinCFOP = -1 Then
                CFO_mFunPreencheItem(mLin)
                mLinCFOP = CFO_mFunSeek(mCodCST, mNotaItem(mLin).CodCfo)
            Else
                mNotaItem(mLin).CodCfo = msCodCFOP(mLinCFOP).CodCFOP
            End If
            ' The tooltip reads msCodCFOP at mLinCFOP, so the lookup above is expected to leave a
            ' valid index.
            ToolTip1.SetToolTip(txtColCFO, msCodCFOP(mLinCFOP).NomCFO)

            ' The line is filled only when the cursor is on the last grid row, which is the blank
            ' row kept for entry. On any other row nothing is changed, yet the method still
            ' returns True.
            If mLin = (sprItens.RowCount - 1) Then
                ' The ICMS rate is 4 when the company UF (msUF) differs from the destination UF
                ' and the tax situation starts with "1". Otherwise it is the CFOP row's outgoing
                ' rate, which is also copied into AliICMSOut.
                If msUF <> txtEndUF.Text And Mid(mNotaItem(mLin).SitTrib, 1, 1) = "1" Then
                    mNotaItem(mLin).AliICMS = 4 : mNotaItem(mLin).AliICMSOut = 4
                Else
                    mNotaItem(mLin).AliICMS = msCodCFOP(mLinCFOP).AliICMSOut
                    mNotaItem(mLin).AliICMSOut = msCodCFOP(mLinCFOP).AliICMSOut
                End If
                mNotaItem(mLin).AliICMSEst = msCodCFOP(mLinCFOP).AliICMSEst
                mNotaItem(mLin).AliICMSCreSN = msCodCFOP(mLinCFOP).AliICMSCreSN

                mNotaItem(mLin).CodPrd = gParCodigoMaterialNovo
                ' The variant code is zeros of the same length as the variant format. For example,
                ' a format 3 characters long gives "000".
                mNotaItem(mLin).CodVar = New String("0", Len(gParCodigoSubMatFormato))
                sprItens(0, mLin).Value = mNotaItem(mLin).CodPrd

                ' The quantity 1 is shown with gParQtdCasaDec decimals. For example, "3" builds
                ' the pattern "0." plus three zeros, so 1 is shown with three decimal zeros, while
                ' "0" shows just 1.
                If Val(gParQtdCasaDec) = 0 Then
                    sprItens(6, mLin).Value = Format(1, "0")
                Else
                    sprItens(6, mLin).Value = Format(1, "0." & New String("0", Val(gParQtdCasaDec)))
                End If
                mNotaItem(mLin).Qtde = 1

                mNotaItem(mLin).FlaServ = mFlaCodMatOpc

                ' FlaServ 0 shows a normal taxed line in black with its tax columns filled.
                ' Otherwise the row is drawn in navy and every tax column is zeroed or blanked.
                If mNotaItem(mLin).FlaServ = 0 Then
                    sprItens.Rows(mLin).DefaultCellStyle.ForeColor = Color.Black
                    ' The ICMS cell keeps the grid's normal background only when mFunTemIcms
                    ' reports ICMS for this row. Otherwise it takes the greyed control colour.
                    If mFunTemIcms(mLin) Then
                        sprItens(mColICM, mLin).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                    Else
                        sprItens(mColICM, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    End If
                    If gParICMCasaDec = 0 Then
                        sprItens(mColICM, mLin).Value = Format(mNotaItem(mLin).AliICMS, "0")
                    Else
                        sprItens(mColICM, mLin).Value = Format(mNotaItem(mLin).AliICMS, "0." & New String("0", gParICMCasaDec))
                    End If
                    sprItens(mColIPI, mLin).Value = Format(mNotaItem(mLin).AliIPI, "0.00")
                    sprItens(2, mLin).Value = mNotaItem(mLin).ClasFis
                    sprItens(3, mLin).Value = mNotaItem(mLin).SitTrib
                    sprItens(mColBAS, mLin).Value = Format(mNotaItem(mLin).VlrBase, "0.00")
                    sprItens(mColBAS, mLin).Value = Format(mNotaItem(mLin).VlrBase, "0.00")
                    sprItens(mColVlrICMS, mLin).Value = Format(mNotaItem(mLin).VlrICms, "0.00")

                    ' A VlrMVA of -1 means the line has no MVA. The IVA cell is then left empty
                    ' and greyed instead of showing a number.
                    If mNotaItem(mLin).VlrMVA = -1 Then
                        sprItens(mColIVA, mLin).Value = "" : sprItens(mColIVA, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    Else
                        sprItens(mColIVA, mLin).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                        sprItens(mColIVA, mLin).Value = Format(mNotaItem(mLin).VlrMVA, "0.00")
                    End If
                    sprItens(16, mLin).Value = Format(mNotaItem(mLin).AliICMSOut, "0.00")
                    sprItens(mColIra, mLin).Value = Format(mNotaItem(mLin).AliICMSEst, "0.00")
                    sprItens(mColBasST, mLin).Value = Format(mNotaItem(mLin).VlrBaseSub, "0.00")
                    sprItens(mColICMST, mLin).Value = Format(mNotaItem(mLin).VlrIcmsSub, "0.00")
                    sprItens(20, mLin).Value = Format(mNotaItem(mLin).pFCP, "0.00")

                    ' The computed base and tax cells (ICMS base, ICMS value, ST base, ST value)
                    ' are reset to the default font and greyed background for a fresh line.
                    sprItens(mColBAS, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColBAS, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(mColVlrICMS, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColVlrICMS, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(mColBasST, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColBasST, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(mColICMST, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                    sprItens(mColICMST, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                Else
                    sprItens.Rows(mLin).DefaultCellStyle.ForeColor = Color.Navy

                    sprItens(mColICM, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(mColICM, mLin).Value = 0
                    sprItens(mColIPI, mLin).Value = 0
                    sprItens(2, mLin).Value = ""
                    sprItens(3, mLin).Value = ""
                    sprItens(mColBAS, mLin).Value = 0
                    sprItens(mColVlrICMS, mLin).Value = 0
                    sprItens(mColIDS, mLin).Value = 0
                    sprItens(mColIVA, mLin).Value = ""
                    sprItens(mColIVA, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(16, mLin).Value = 0
                    sprItens(mColIra, mLin).Value = 0
                    sprItens(mColBasST, mLin).Value = 0
                    sprItens(mColICMST, mLin).Value = 0
                    sprItens(20, mLin).Value = 0
                End If
                '25/03/2014 
                If mLin > 0 Then
                    ' The customer order number carries over from the row above, with its item
                    ' number one higher. For example, if the row above holds "PC10" with item "3",
                    ' this row gets "PC10" and Str(4), which is " 4" with a leading space.
                    If sprItens.Rows(mLin - 1).Cells(mColPDN).Value <> "" Then
                        sprItens(mColPDN, mLin).Value = sprItens.Rows(mLin - 1).Cells(mColPDN).Value
                        sprItens(22, mLin).Value = Str(Val(sprItens.Rows(mLin - 1).Cells(22).Value) + 1)
                        mNotaItem(mLin).xPed = sprItens(mColPDN, mLin).Value
                        mNotaItem(mLin).nItemPed = sprItens(22, mLin).Value
                    End If
                ElseIf mLin = 0 Then
                    ' The first row takes its order number from txtCodPedCli and starts the item
                    ' number at Str(1).
                    If txtCodPedCli.Text <> "" Then
                        sprItens(mColPDN, mLin).Value = txtCodPedCli.Text
                        sprItens(22, mLin).Value = Str(1)
                        mNotaItem(mLin).xPed = sprItens(mColPDN, mLin).Value
                        mNotaItem(mLin).nItemPed = sprItens(22, mLin).Value
                    End If
                End If

                txtColCodPed.Text = mNotaItem(mLin).xPed
                txtColSeqPed.Text = mNotaItem(mLin).nItemPed

                txtColPerICMS.Value = mNotaItem(mLin).AliICMS
                txtColPerIPI.Value = mNotaItem(mLin).AliIPI
                ' The discount box is emptied with its Tag cleared, capped at 100 and zeroed, and
                ' only then tagged "Recalcula" again.
                txtColPerDesc.Tag = "" : txtColPerDesc.Maximum = 100 : txtColPerDesc.Value = 0 : txtColPerDesc.Tag = "Recalcula"
                txtColICMSEst.Value = mNotaItem(mLin).AliICMSEst
                txtColICMSOut.Value = mNotaItem(mLin).AliICMSOut
                txtColFCP.Value = mNotaItem(mLin).pFCP

                ' A blank row is appended and its header gets the new row count as text, for
                ' example "5" when there are now five rows. The ReDim then sets mNotaItem's upper
                ' bound to Rows.Count, so every row index, including the new blank row, has an
                ' entry.
                sprItens.Rows.Add()
                sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
                ReDim Preserve mNotaItem(sprItens.Rows.Count)

                ITE_SprHabilitaLinha()

                txtColDesc.Tag = ""
                mCodCST = mFunGetCST(txtColST.Text)
            End If
            ' True is returned here whether or not the current row was the last one.
            ITE_SprIncluiNovoItem = True
        Else
            ' The other gFunSprIncluiNovoItemVenda arguments pass the company, store, selected
            ' price table and destination UF. An empty return means no product was resolved, which
            ' leads to the final Else.
            sRetCodPrd = gFunSprIncluiNovoItemVenda(vTextBox, mItem, mnSeqEmp, mnCodLoj, cboTabPreco.SelectedValue, 1, txtEndUF.Text, vMSG, "", "", 0, "", 0)
            If sRetCodPrd <> "" Then
                ' A deactivated product is refused before anything is written to the grid or to
                ' mNotaItem, and the code box is cleared.
                If mItem.FlaDesativo = True Then
                    txtColCodigo.Tag = "NaoProcura" : txtColCodigo.Text = "" : txtColCodigo.Tag = ""
                    ITE_SprIncluiNovoItem = False : vMSG = "Produto [" & mItem.Descricao & "] está desabilitado"
                    mCon.Close()
                    Exit Function
                End If

                mLin = sprItens.CurrentCell.RowIndex

                mFlaAchou = False : mCodSeqInc = 0
                ' The scan runs over every grid row. A row matches when both CodPrd and CodVar are
                ' equal, and for matches the highest CodMatSeq is kept. The highest CodSeqInc is
                ' tracked across all rows.
                For mLin1 As Integer = 0 To sprItens.Rows.Count - 1
                    If mNotaItem(mLin1).CodPrd = mItem.CodPrd And mNotaItem(mLin1).CodVar = mItem.CodVar Then
                        mFlaAchou = True
                        If mNotaItem(mLin1).CodMatSeq > mCodSeqInc Then mCodSeqInc = mNotaItem(mLin1).CodMatSeq
                    End If
                    If mNotaItem(mLin1).CodSeqInc > mnSeqInc Then mnSeqInc = mNotaItem(mLin1).CodSeqInc
                Next mLin1
                ' For example, if the rows carry CodSeqInc 1, 2 and 3, the new line gets 4.
                mnSeqInc = mnSeqInc + 1

                ' A repeated product needs confirmation. Refusing restores the box to the row's
                ' current code, reopens the description fields for typing when gParProcDinMatSai
                ' is set, and returns False with nothing stored.
                If mFlaAchou = True Then
                    If MsgBox("Material já lançado, deseja incluir novamente ?", MsgBoxStyle.YesNo) = vbNo Then
                        vTextBox.Text = sprItens(0, mLin).Value
                        txtColDesc.Tag = "NaoProcura"
                        If gParProcDinMatSai Then
                            txtColDesc.ReadOnly = False : txtColDesc.BackColor = Color.White
                            txtColDescGen.Locked = False : txtColDescGen.BackColor = Color.White
                        End If
                        txtColDesc.Text = "" : txtColDesc.Tag = ""
                        mCon.Close()
                        Return False
                    End If
                    ' For example, if two earlier rows of the same product and variant have
                    ' CodMatSeq 0 and 1, the new line gets 2.
                    mCodSeqInc = mCodSeqInc + 1
                Else
                    mCodSeqInc = 0
                End If

                ' The whole looked-up record replaces the current row's entry. The fields below
                ' then override its tax, sequence and negotiation values.
                mNotaItem(mLin) = mItem

                mCodCST = mFunGetCST(mNotaItem(mLin).SitTrib)
                mLinCFOP = CFO_mFunSeek(mCodCST, "")
                If mLinCFOP = -1 Then
                    CFO_mFunPreencheItem(mLin)
                    mLinCFOP = CFO_mFunSeek(mCodCST, mNotaItem(mLin).CodCfo)
                Else
                    mNotaItem(mLin).CodCfo = msCodCFOP(mLinCFOP).CodCFOP
                End If
                ToolTip1.SetToolTip(txtColCFO, msCodCFOP(mLinCFOP).NomCFO)

                If msUF <> txtEndUF.Text And Mid(mNotaItem(mLin).SitTrib, 1, 1) = "1" Then
                    mNotaItem(mLin).AliICMS = 4 : mNotaItem(mLin).AliICMSOut = 4
                Else
                    mNotaItem(mLin).AliICMS = msCodCFOP(mLinCFOP).AliICMSOut
                    mNotaItem(mLin).AliICMSOut = msCodCFOP(mLinCFOP).AliICMSOut
                End If
                mNotaItem(mLin).AliICMSEst = msCodCFOP(mLinCFOP).AliICMSEst
                ' The FCP rate always comes from the CFOP row, replacing any value the lookup put
                ' in mItem.
                mNotaItem(mLin).pFCP = msCodCFOP(mLinCFOP).AliFCP

                ' When gParFatorNota is set, the note-wide discount is applied to all four prices.
                ' For example, with mnDescTotal 10 the factor is 0.9, and a sale price of 50
                ' becomes 45.
                If gParFatorNota Then
                    Dim vFator As Decimal
                    vFator = (100 - mnDescTotal) : vFator = vFator / 100
                    mNotaItem(mLin).VlrTabela = mNotaItem(mLin).VlrTabela * vFator
                    mNotaItem(mLin).VlrSemDesc = mNotaItem(mLin).VlrSemDesc * vFator
                    mNotaItem(mLin).VlrVenda = mNotaItem(mLin).VlrVenda * vFator
                    mNotaItem(mLin).VlrTotal = mNotaItem(mLin).VlrTotal * vFator
                End If

                ' An AliICMSItem of -1 means the product has no rate of its own, so the UF rule is
                ' used. Otherwise the lower of the CFOP rate and the product rate wins. For
                ' example, CFOP 18 with product 12 gives 12, and CFOP 7 with product 12 gives 7.
                If mNotaItem(mLin).AliICMSItem = -1 Then
                    If msUF <> txtEndUF.Text And Mid(mNotaItem(mLin).SitTrib, 1, 1) = "1" Then
                        mNotaItem(mLin).AliICMS = 4
                    Else
                        mNotaItem(mLin).AliICMS = msCodCFOP(mLinCFOP).AliICMSOut
                    End If
                Else
                    '18/11/2010 - Se cadastro do codmat - aliq cfop < aliq cfop então usa 
                    'se aliq cfop < aliq cadastro produto então usa 
                    If msCodCFOP(mLinCFOP).AliICMSOut < mNotaItem(mLin).AliICMSItem Then
                        mNotaItem(mLin).AliICMS = msCodCFOP(mLinCFOP).AliICMSOut
                    Else
                        mNotaItem(mLin).AliICMS = mNotaItem(mLin).AliICMSItem
                    End If
                End If

                mNotaItem(mLin).CodSeqInc = mnSeqInc
                mNotaItem(mLin).CodMatSeq = mCodSeqInc

                ' The negotiation limit of 100 later becomes the discount box's maximum, so up to
                ' a 100% discount is allowed on this line.
                mNotaItem(mLin).PerNeg = 100 : mNotaItem(mLin).VlrMinimo = 0

                ' The grid shows the internal code when gParCodMatInt is set, and the product code
                ' otherwise. The editor box is then synced to whichever was shown.
                If gParCodMatInt Then
                    sprItens(0, mLin).Value = mNotaItem(mLin).CodInt
                Else
                    sprItens(0, mLin).Value = mNotaItem(mLin).CodPrd
                End If
                txtColCodigo.Text = sprItens(0, mLin).Value
                sprItens(1, mLin).Value = mNotaItem(mLin).Descricao
                sprItens.Rows(mLin).Cells(5).Value = mNotaItem(mLin).Un

                If Val(gParQtdCasaDec) = 0 Then
                    sprItens(6, mLin).Value = Format(1, "0")
                Else
                    sprItens(6, mLin).Value = Format(1, "0." & New String("0", Val(gParQtdCasaDec)))
                End If
                mNotaItem(mLin).Qtde = 1

                ' The unit price in column 7 uses the decimal count from gFunCheckDec. Column 9
                ' shows the same price with gParVenCasaDec decimals. Because the quantity is 1,
                ' the line total equals the sale price.
                mColEst = gFunCheckDec(mNotaItem(mLin).VlrVenda, mColICM, Val(gParMatCasaDecVend))
                sprItens(7, mLin).Value = Format(mNotaItem(mLin).VlrVenda, "0." & New String("0", mColEst))
                sprItens(9, mLin).Value = Format(mNotaItem(mLin).VlrVenda, "0." & New String("0", Val(gParVenCasaDec)))
                mNotaItem(mLin).VlrTotal = mNotaItem(mLin).VlrVenda

                ' On this path mFlaCodMatOpc is still 0 from its reset above.
                mNotaItem(mLin).FlaServ = mFlaCodMatOpc

                If mNotaItem(mLin).FlaServ = 0 Then
                    sprItens.Rows(mLin).DefaultCellStyle.ForeColor = Color.Black
                    If mFunTemIcms(mLin) Then
                        sprItens(mColICM, mLin).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                    Else
                        sprItens(mColICM, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    End If
                    If gParICMCasaDec = 0 Then
                        sprItens(mColICM, mLin).Value = Format(mNotaItem(mLin).AliICMS, "0")
                    Else
                        sprItens(mColICM, mLin).Value = Format(mNotaItem(mLin).AliICMS, "0." & New String("0", gParICMCasaDec))
                    End If
                    sprItens(mColIPI, mLin).Value = Format(mNotaItem(mLin).AliIPI, "0.00")
                    sprItens(2, mLin).Value = mNotaItem(mLin).ClasFis
                    sprItens(3, mLin).Value = mNotaItem(mLin).SitTrib
                    sprItens(4, mLin).Value = mNotaItem(mLin).CodCfo
                    sprItens(mColBAS, mLin).Value = Format(mNotaItem(mLin).VlrBase, "0.00")
                    sprItens(mColVlrICMS, mLin).Value = Format(mNotaItem(mLin).VlrICms, "0.00")
                    sprItens(mColIDS, mLin).Value = Format(mNotaItem(mLin).VlrICMSDeson, "0.00")
                    ' When mFunTemMVA rejects the row, any MVA brought by the lookup is discarded
                    ' by setting the -1 marker. The IVA cell is then blanked and greyed.
                    If Not mFunTemMVA(mLin) Then mNotaItem(mLin).VlrMVA = -1

                    If mNotaItem(mLin).VlrMVA = -1 Then
                        sprItens(mColIVA, mLin).Value = "" : sprItens(mColIVA, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    Else
                        sprItens(mColIVA, mLin).Value = Format(mNotaItem(mLin).VlrMVA, "0.00")
                        sprItens(mColIVA, mLin).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                    End If
                    sprItens(16, mLin).Value = Format(mNotaItem(mLin).AliICMSOut, "0.00")
                    sprItens(mColIra, mLin).Value = Format(mNotaItem(mLin).AliICMSEst, "0.00")
                    sprItens(mColBasST, mLin).Value = Format(mNotaItem(mLin).VlrBaseSub, "0.00")
                    sprItens(mColICMST, mLin).Value = Format(mNotaItem(mLin).VlrIcmsSub, "0.00")
                    sprItens(20, mLin).Value = Format(mNotaItem(mLin).pFCP, "0.00")
                Else
                    ' For a service line, the MVA is marked absent and the tax cells are zeroed.
                    ' Column 4 still receives the CFOP code.
                    mNotaItem(mLin).VlrMVA = -1
                    sprItens(mColICM, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens.Rows(mLin).DefaultCellStyle.ForeColor = Color.Navy
                    sprItens(mColICM, mLin).Value = 0 : sprItens(mColIPI, mLin).Value = 0
                    sprItens(2, mLin).Value = 0 : sprItens(3, mLin).Value = 0
                    sprItens(mColBAS, mLin).Value = 0 : sprItens(mColVlrICMS, mLin).Value = 0
                    sprItens(mColIDS, mLin).Value = 0 : sprItens(mColIVA, mLin).Value = ""
                    sprItens(mColIVA, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                    sprItens(16, mLin).Value = 0 : sprItens(mColIra, mLin).Value = 0
                    sprItens(mColBasST, mLin).Value = 0 : sprItens(mColICMST, mLin).Value = 0
                    sprItens(20, mLin).Value = 0
                    sprItens(4, mLin).Value = mNotaItem(mLin).CodCfo
                End If
                ' All six "altered" flags are cleared, so the new line starts with no base, ICMS
                ' or ST value marked as changed.
                mNotaItem(mLin).FlaBasAlt = 0 : mNotaItem(mLin).FlaICMSAlt = 0
                mNotaItem(mLin).FlaBasSTAlt = 0 : mNotaItem(mLin).FlaICMSSTAlt = 0
                mNotaItem(mLin).FlaAliICMSEstAlt = 0 : mNotaItem(mLin).FlaAliICMSOutAlt = 0
                sprItens(mColBAS, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColBAS, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                sprItens(mColVlrICMS, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColVlrICMS, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                sprItens(mColBasST, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColBasST, mLin).Style.BackColor = System.Drawing.SystemColors.Control
                sprItens(mColICMST, mLin).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColICMST, mLin).Style.BackColor = System.Drawing.SystemColors.Control

                If mLin > 0 Then
                    If sprItens.Rows(mLin - 1).Cells(mColPDN).Value <> "" Then
                        sprItens(mColPDN, mLin).Value = sprItens.Rows(mLin - 1).Cells(mColPDN).Value
                        sprItens(22, mLin).Value = Str(Val(sprItens.Rows(mLin - 1).Cells(22).Value) + 1)
                        mNotaItem(mLin).xPed = sprItens(mColPDN, mLin).Value
                        mNotaItem(mLin).nItemPed = sprItens(22, mLin).Value
                    End If
                ElseIf mLin = 0 Then
                    If txtCodPedCli.Text <> "" Then
                        sprItens(mColPDN, mLin).Value = txtCodPedCli.Text
                        sprItens(22, mLin).Value = Str(1)
                        mNotaItem(mLin).xPed = sprItens(mColPDN, mLin).Value
                        mNotaItem(mLin).nItemPed = sprItens(22, mLin).Value
                    End If
                End If

                txtColCodPed.Text = mNotaItem(mLin).xPed
                txtColSeqPed.Text = mNotaItem(mLin).nItemPed

                ' The description is written into both description boxes while txtColDesc is
                ' tagged "NaoProcura".
                txtColDesc.Tag = "NaoProcura"
                txtColDesc.Text = mNotaItem(mLin).Descricao
                txtColDescGen.Text = mNotaItem(mLin).Descricao
                txtColDesc.Tag = ""

                txtColUN.Text = mNotaItem(mLin).Un
                txtColQtd.Value = 1
                txtColVlrUnitario.Value = CDec(mNotaItem(mLin).VlrVenda)
                ' The net value box shows the sale price with gParVenCasaDec decimals, matching
                ' grid column 9.
                txtColVlrLiq.Text = Format(mNotaItem(mLin).VlrVenda, "0." & New String("0", Val(gParVenCasaDec)))

                txtColPerDesc.Tag = ""
                ' The discount cap is taken from PerNeg, set to 100 above. The Tag is cleared
                ' during the change and restored to "Recalcula" afterwards, as in the generic
                ' path.
                txtColPerDesc.Maximum = mNotaItem(mLin).PerNeg
                txtColPerDesc.Value = 0
                txtColPerDesc.Tag = "Recalcula"
                txtColClasFis.Text = mNotaItem(mLin).ClasFis
                txtColST.Text = mNotaItem(mLin).SitTrib
                txtColCFO.Text = mNotaItem(mLin).CodCfo
                txtColPerIPI.Value = mNotaItem(mLin).AliIPI
                txtColPerICMS.Visible = True
                txtColPerICMS.Value = mNotaItem(mLin).AliICMS
                txtColFlaBasAlt.Checked = False : txtColFlaICMSAlt.Checked = False
                txtColBASIcms.Value = mNotaItem(mLin).VlrBase
                txtColVlrICMS.Value = mNotaItem(mLin).VlrICms
                txtColICMSDeson.Value = mNotaItem(mLin).VlrICMSDeson

                If mNotaItem(mLin).VlrMVA = -1 Then
                    ' Without MVA the IVA box shows 0 in the control colour.
                    txtColIVA.Value = 0 : txtColIVA.ForeColor = System.Drawing.SystemColors.Control
                Else
                    txtColIVA.Value = mNotaItem(mLin).VlrMVA : txtColIVA.ForeColor = System.Drawing.SystemColors.WindowText
                End If
                txtColICMSEst.Value = mNotaItem(mLin).AliICMSEst
                txtColICMSOut.Value = mNotaItem(mLin).AliICMSOut

                txtColBaseST.Value = mNotaItem(mLin).VlrBaseSub
                txtColVlrST.Value = mNotaItem(mLin).VlrIcmsSub
                txtColFCP.Value = mNotaItem(mLin).pFCP

                ' The blank row is appended, and mNotaItem is grown to match, before
                ' ITE_SprHabilitaLinha and mSubRecalculo(True) run on the updated grid.
                sprItens.Rows.Add()
                sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
                ReDim Preserve mNotaItem(sprItens.Rows.Count)

                ITE_SprHabilitaLinha()
                mSubRecalculo(True)

                '27/01/2009
                msSqlAux = ""
                ' The query lists the product's components from StCadproCom, with descriptive
                ' fields taken through a LEFT JOIN to StCadPro, so a component missing from
                ' StCadPro still returns with empty details. Single quotes in the code are doubled
                ' before it is embedded in the SQL.
                msSqlAux = msSqlAux & "SELECT  "
                msSqlAux = msSqlAux & "   StCadproCom.CodMat, "
                msSqlAux = msSqlAux & "   StCadproCom.Qtde, "
                msSqlAux = msSqlAux & "   StCadPro.CodInt, "
                msSqlAux = msSqlAux & "   StCadPro.DESCRICAO, "
                msSqlAux = msSqlAux & "   StCadPro.UN, "
                '04/01/2013
                msSqlAux = msSqlAux & "   StCadPro.Preco_vend, "
                msSqlAux = msSqlAux & "   StCadPro.FlaNaoMov, "
                '05/09/2011
                msSqlAux = msSqlAux & "   StCadPro.NovoCodigo, "

                msSqlAux = msSqlAux & "   StCadPro.CodFam, "
                msSqlAux = msSqlAux & "   StCadPro.PesoUnit, "
                msSqlAux = msSqlAux & "   StCadPro.FlaNaoMov "
                msSqlAux = msSqlAux & "FROM "
                msSqlAux = msSqlAux & "   StCadproCom "
                msSqlAux = msSqlAux & "   LEFT JOIN StCadPro  "
                msSqlAux = msSqlAux & "     ON StCadPro.CodPrd = StCadproCom.CodMat  "
                msSqlAux = msSqlAux & "WHERE "
                msSqlAux = msSqlAux & "   StCadproCom.CodMatOri = '" & Replace(sRetCodPrd, "'", "''") & "' "

' Each reader row grows mNotaItemComp by one and fills the element at index UBound - 1, so one
' empty element stays at the end. For example, starting at UBound 0, the ReDim makes it 1 and
' index 0 is filled.
If gSubOpenDynaset(mCon, msSqlAux, rd, 0) Then
    While rd.Read
        ReDim Preserve mNotaItemComp(UBound(mNotaItemComp) + 1)
        mNotaItemComp(UBound(mNotaItemComp) - 1).CodPrd = gFunMostra(rd, "CodMat", "")
        mNotaItemComp(UBound(mNotaItemComp) - 1).CodSeqInc = 0
        mNotaItemComp(UBound(mNotaItemComp) - 1).CodInt = gFunMostra(rd, "CodInt", "")
        mNotaItemComp(UBound(mNotaItemComp) - 1).CodFam = gFunMostra(rd, "CodFam", "")
        ' CodMovSeq ties each component to the parent line's CodSeqInc (mnSeqInc). The component's
        ' own CodSeqInc is left at 0.
        mNotaItemComp(UBound(mNotaItemComp) - 1).CodMovSeq = mnSeqInc
        mNotaItemComp(UBound(mNotaItemComp) - 1).Descricao = gFunMostra(rd, "DESCRICAO", "")
        mNotaItemComp(UBound(mNotaItemComp) - 1).Un = gFunMostra(rd, "UN", "")
        mNotaItemComp(UBound(mNotaItemComp) - 1).QtdePai = 1
        mNotaItemComp(UBound(mNotaItemComp) - 1).QtdeComp = gFunMostra(rd, "Qtde", 0)
        mNotaItemComp(UBound(mNotaItemComp) - 1).Qtde = gFunMostra(rd, "Qtde", 0)
        '27/03/2010
        mNotaItemComp(UBound(mNotaItemComp) - 1).VlrVenda = gFunMostra(rd, "Preco_vend", 0)
        ' The total is the component's sale price times its quantity per parent. For example, 2.5
        ' times 4 gives 10. The parent quantity is fixed at 1.
        mNotaItemComp(UBound(mNotaItemComp) - 1).VlrTotal = gFunMostra(rd, "Preco_vend", 0) * gFunMostra(rd, "Qtde", 0)
        ' The flag comes from the parent line, inverted: a parent FlaNaoMov of 1 gives 0, and any
        ' other value gives 1.
        mNotaItemComp(UBound(mNotaItemComp) - 1).FlaNaoMov = IIf(mNotaItem(mLin).FlaNaoMov = 1, 0, 1) '02/11/2010

    End While
    ' The reader is closed only when gSubOpenDynaset returned True and it was read.
    rd.Close()
End If
                ITE_SprIncluiNovoItem = True
            Else
                ' No product was resolved. The description fields are reopened for typing when
                ' gParProcDinMatSai is set, and False is returned without touching the grid.
                txtColDesc.Tag = "NaoProcura"
                If gParProcDinMatSai Then
                    txtColDesc.ReadOnly = False : txtColDesc.BackColor = Color.White
                    txtColDescGen.Locked = False : txtColDescGen.BackColor = Color.White
                End If
                txtColDesc.Tag = ""

                ITE_SprIncluiNovoItem = False
            End If
        End If
        ' Every path that reaches the end closes the connection here. The early Returns close it
        ' themselves.
        mCon.Close()
    End Function
End Class
