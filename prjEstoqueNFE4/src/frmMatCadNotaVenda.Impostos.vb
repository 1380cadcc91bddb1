' Decides, item by item, how ICMS, ICMS-ST, MVA, IPI, Simples Nacional credit and
' destination-state ICMS apply to a sales note, and keeps the item grid and the per-CFOP table in
' line with those rules. Each predicate first finds the item's CST through mFunGetCST, then looks
' it up with its CFOP in msCodCFOP through CFO_mFunSeek; a negative index means no match.
' CFO_mFunRefazItens is the central pass: it validates each item's CFOP, copies rates from the
' matched msCodCFOP entry into mNotaItem, reads MVA from the database, repaints the grid and then
' recalculates. Changing the client runs the sale-mode check and, when the state changes, triggers
' that pass. mNotaItem is indexed by grid row, so it must stay at least as large as sprItens.Rows.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Math
Imports ixdeZa.LansavanCombo30
Imports ixdeZa

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

#Region "  DECLARAÇĂO DE VARIAVEIS                                                "
    '----------------------------------------------------------------------------------------------------------'



    '----------------------------------------------------------------------------------------------------------'

#End Region

    ''' <summary>
    ''' Returns False for the blank placeholder row (product "9999", empty SitTrib, zero total) and
    ''' for a CFOP/CST pair not in msCodCFOP, because the function value starts as False and nothing
    ''' else sets it.
    ''' </summary>
    Function mFunTemIcms(ByVal vIndex) As Boolean

        Dim lCSTValida As String                          '    ' NO PROCESSO DO ICMS NÃO INTERESSA O PREFIXO DA SIT. TRIBUTÁRIA

        Dim lnIndice As Integer                   ' INDICE DA PRODUTO
        Dim lnCFOPInd As Integer                                                    ' INDICE NO VETOR DO CODIGO DA OPERACAO
        Dim lnItem As Integer                         ' ITEM

        mFunTemIcms = False

        lCSTValida = CStr(mFunGetCST(mNotaItem(vIndex).SitTrib))

        '---------------------------------------------------------------------------------------------------------------------'
        ' VERIFICA SE OS DADOS DA LINHA SAO VALIDOS
        '---------------------------------------------------------------------------------------------------------------------'
        If Not (Trim(mNotaItem(vIndex).CodPrd) = "9999" And Trim(mNotaItem(vIndex).SitTrib) = "" And mNotaItem(vIndex).VlrTotal = 0) Then

            '-----------------------------------------------------------------------------------------------------------------'
            ' PROCURA CODIGO NO VETOR DOS CODIGOS
            '-----------------------------------------------------------------------------------------------------------------'
            lnCFOPInd = CFO_mFunSeek(lCSTValida, (mNotaItem(vIndex).CodCfo))

            If lnCFOPInd < 0 Then
                mFunTemIcms = False
            Else
                ' Because And binds tighter than Or, CST 00, 51, 90 and 900 mean "no ICMS" only
                ' when the CFOP has FlaNaoICM set, while 30, 40, 41, 50, 60 and the other Simples
                ' Nacional codes always mean "no ICMS"; for example CST "00" without FlaNaoICM
                ' reaches the True branch.
                If (lCSTValida = "00" And msCodCFOP(lnCFOPInd).FlaNaoICM Or lCSTValida = "30" Or lCSTValida = "40" Or lCSTValida = "41" Or lCSTValida = "50" Or lCSTValida = "51" And msCodCFOP(lnCFOPInd).FlaNaoICM Or lCSTValida = "60" Or lCSTValida = "90" And msCodCFOP(lnCFOPInd).FlaNaoICM Or lCSTValida = "101" Or lCSTValida = "102" Or lCSTValida = "103" Or lCSTValida = "201" Or lCSTValida = "202" Or lCSTValida = "203" Or lCSTValida = "300" Or lCSTValida = "400" Or lCSTValida = "500" Or lCSTValida = "900" And msCodCFOP(lnCFOPInd).FlaNaoICM) Then
                    mFunTemIcms = False
                Else
                    '---------------------------------------------------------------------------------------------------------------'
                    ' SE ACHOU CODIGO NO ARRAY, TEM ICMS DESTACADO
                    '---------------------------------------------------------------------------------------------------------------'
                    mFunTemIcms = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Picks the sale mode from the client's document: index 1 only for a legal-entity client with
    ''' a registration that is filled and not "ISENTO" (case-insensitive), otherwise index 0; it
    ''' does nothing while mnNaoVerModoVenda is not 0.
    ''' </summary>
    Sub mSubVerificaModoVenda()
        Dim lFlaNFJ As Boolean 'FLAG SE A NOTA FISCAL É JURÍDICA, DEIXA COM FALSO PARA NÃO ALTERAR O MODO DE VENDA


        ' Takes the document from the client code field when gParCodigoClienteCGC is set,
        ' otherwise from the CGC/CPF field; an empty field leaves lFlaNFJ False.
        If gParCodigoClienteCGC Then
            If Len(Trim(gFunGetValor_masked(txtCodCli))) > mColIPI Then 'TEM MAIS DE MILHÃO, É JURÍDICA
                lFlaNFJ = True
            End If
        Else
            If Trim(gFunGetValor_masked(txtCodCgcCpf)) <> "" Then
                If Len(Trim(gFunGetValor_masked(txtCodCgcCpf))) > mColIPI Then 'TEM MAIS DE MILHÃO, É JURÍDICA
                    lFlaNFJ = True
                End If
            End If
        End If

        '--------------------------------------------------------
        ' ALTERAÇÃO DE MODO DE VENDA (DESTAQUE ICMS)
        '--------------------------------------------------------
        If mnNaoVerModoVenda = 0 Then

            ' Tag holds "NaoCalcula" only while SelectedIndex is being set here and is cleared
            ' afterwards, so code that handles the index change can tell the change came from this
            ' method.
            cboModoVenda.Tag = "NaoCalcula"
            If lFlaNFJ And txtCodReg.Text <> "" And UCase(txtCodReg.Text) <> "ISENTO" Then
                cboModoVenda.SelectedIndex = 1
            Else
                cboModoVenda.SelectedIndex = 0
            End If
            cboModoVenda.Tag = ""
        End If
    End Sub

    ''' <summary>
    ''' vModo 0 only recalculates; 1 also reloads the CFOP data through CFO_mFunPreenche and
    ''' CFO_mFunPegaObs; 2 first clears the CFOP table through CFO_mFunPreencheItem and
    ''' CFO_mFunApaga, then reloads it. vIndex 0 means every row except the last grid row; any other
    ''' value means just that row. Runs only when mHabEdi is True.
    ''' </summary>
    Sub CFO_mFunRefazItens(Optional ByVal vModo As Integer = 0, Optional ByVal vIndex As Integer = 0, Optional ByVal vCodCfop As String = "")

        Dim lCFOPInd As Integer                                                     ' INDICE DO PRODUTO
        Dim Lnind As Integer                                                        '   indice de para
        Dim lCSTAtu As String                                         '    ' VERIFICA SE SIT. TRIB. MUDOU
        Dim lcCpoMVA As String

        Dim lnPriPos As Integer                                                     ' TIRAR DLE QUANDO ACHE, ALGO EH FEITO NA PRIMEIRA LINHA
        Dim lnLasPos As Integer                                                     ' ULTIMA LINHA,SMENOS DLE QUANDO ACHE, ALGO EH FEITO NA ULTIMO

        Dim lMsg As String

        Dim lnLinAtu As Integer


        Dim lmsgErro As String


        If mHabEdi = True Then

            Dim lReader As SqlDataReader = Nothing
            Dim lCnn As New SqlConnection

            Try

                ' The connection is used only for the MVA lookups below; if it cannot open, the
                ' error is shown and nothing is recalculated.
                lCnn = New SqlConnection(gConnectSys)
                lCnn.Open()

            Catch exc As Exception

                MsgBox(exc.Message)
                Exit Sub

            End Try

            '------------------------------------------------------------------------------------
            ' Se for para apagar os itens
            '------------------------------------------------------------------------------------
            If (vModo = 2) Then
                ' This loop runs over every grid row, last row included, and CFO_mFunApaga may
                ' shrink msCodCFOP on each pass.
                For Lnind = 0 To sprItens.Rows.Count - 1
                    Call CFO_mFunPreencheItem(Lnind)
                    Call CFO_mFunApaga()
                Next Lnind
            End If

            '------------------------------------------------------------------------------------
            ' Se for para recalcular os itens
            '------------------------------------------------------------------------------------
            If (vModo = 1 Or vModo = 2) Then
                ' msCodCFOP keeps one spare slot at its upper bound, so real entries run from 0 to
                ' UBound - 1; a non-empty vCodCfop limits the reload to entries with that code.
                For Lnind = 0 To UBound(msCodCFOP) - 1
                    If vCodCfop = "" Or vCodCfop = msCodCFOP(Lnind).CodCFOP Then
                        Call CFO_mFunPreenche(Lnind)
                    End If
                Next Lnind

                Call CFO_mFunPegaObs()
            End If


            '------------------------------------------------------------------------------------
            ' Recalcula os Itens com o CFOP e CST informado
            '------------------------------------------------------------------------------------
            'apenas os valores entre eles

            Dim llIniInd As Integer
            Dim llFimInd As Integer

            ' With vIndex 0 the last grid row is left out (Count - 2), so row 0 by itself is only
            ' reached through the full pass.
            If vIndex = 0 Then
                llIniInd = 0
                llFimInd = sprItens.Rows.Count - 2
            Else
                llIniInd = vIndex
                llFimInd = vIndex
            End If


            lnLinAtu = sprItens.CurrentCell.RowIndex
            For Lnind = llIniInd To llFimInd

                ' A row whose CFOP fails CFO_mFunValida keeps its stored rates and only gets its
                ' column 4 painted red.
                If CFO_mFunValida(mNotaItem(Lnind).CodCfo, lmsgErro) Then
                    lCFOPInd = CFO_mFunSeek(mFunGetCST(mNotaItem(Lnind).SitTrib), mNotaItem(Lnind).CodCfo)
                    ' The out rate is rewritten only while FlaAliICMSOutAlt is 0: it becomes 4 for
                    ' an interstate item whose SitTrib starts with "1", otherwise the CFOP entry's
                    ' AliICMSOut, and it is left unchanged when no entry matches.
                    If mNotaItem(Lnind).FlaAliICMSOutAlt = 0 Then
                        If msUF <> txtEndUF.Text And Mid(mNotaItem(Lnind).SitTrib, 1, 1) = "1" Then
                            mNotaItem(Lnind).AliICMSOut = 4

                        Else
                            If lCFOPInd >= 0 Then
                                mNotaItem(Lnind).AliICMSOut = msCodCFOP(lCFOPInd).AliICMSOut
                            End If
                        End If
                    End If

                    If mNotaItem(Lnind).FlaAliICMSEstAlt = 0 Then
                        If lCFOPInd >= 0 Then
                            mNotaItem(Lnind).AliICMSEst = msCodCFOP(lCFOPInd).AliICMSEst
                        End If
                    End If

                    ' AliICMSItem = -1 means the item has no rate of its own, so the state or CFOP
                    ' rule decides; otherwise the lower of the CFOP rate and the item rate wins,
                    ' e.g. CFOP 12 and item 18 give 12, CFOP 18 and item 7 give 7, and equal rates
                    ' take the item rate.
                    If mNotaItem(Lnind).AliICMSItem = -1 Then
                        If msUF <> txtEndUF.Text And Mid(mNotaItem(Lnind).SitTrib, 1, 1) = "1" Then
                            mNotaItem(Lnind).AliICMS = 4
                        Else
                            If lCFOPInd >= 0 Then
                                mNotaItem(Lnind).AliICMS = msCodCFOP(lCFOPInd).AliICMSOut
                            End If
                        End If
                    Else
                        If lCFOPInd >= 0 Then
                            If msCodCFOP(lCFOPInd).AliICMSOut < mNotaItem(Lnind).AliICMSItem Then
                                mNotaItem(Lnind).AliICMS = msCodCFOP(lCFOPInd).AliICMSOut
                            Else
                                mNotaItem(Lnind).AliICMS = mNotaItem(Lnind).AliICMSItem
                            End If
                        Else
                            mNotaItem(Lnind).AliICMS = mNotaItem(Lnind).AliICMSItem
                        End If
                    End If

                    '--------------------------------------------------------------------------------------------
                    ' MODIFICADO O PERCENTUAL DO FCP
                    '--------------------------------------------------------------------------------------------
                    If lCFOPInd >= 0 Then
                        mNotaItem(Lnind).pFCP = msCodCFOP(lCFOPInd).AliFCP
                    End If


                    sprItens.Rows(Lnind).Cells(4).Style.ForeColor = Color.Black
                    sprItens.ForeColor = Color.Black

                    lCSTAtu = CStr(mFunGetCST(mNotaItem(Lnind).SitTrib))
                    ' The ICMS cell is greyed with the Control colour when mFunTemIcms finds no
                    ' ICMS for the row, and keeps the grid's default colour otherwise.
                    If mFunTemIcms(Lnind) Then
                        sprItens.Item(mColICM, Lnind).Style.BackColor = sprItens.DefaultCellStyle.BackColor
                    Else
                        sprItens.Item(mColICM, Lnind).Style.BackColor = SystemColors.Control
                    End If

                    ' gParICMCasaDec sets the decimals shown for the ICMS rate; with 2 the format
                    ' string is "0.00" and 18 shows as "18.00", with 0 it shows as "18".
                    If gParICMCasaDec = 0 Then
                        sprItens.Item(mColICM, Lnind).Value = Format(mNotaItem(Lnind).AliICMS, "0")

                    Else
                        sprItens.Item(mColICM, Lnind).Value = Format(mNotaItem(Lnind).AliICMS, "0." & New String("0"c, gParICMCasaDec))

                    End If
                    sprItens.Item(16, Lnind).Value = Format(mNotaItem(Lnind).AliICMSOut, "0.00")

                    sprItens.Item(mColIra, Lnind).Value = Format(mNotaItem(Lnind).AliICMSEst, "0.00")

                    sprItens.Item(mColFCP, Lnind).Value = Format(mNotaItem(Lnind).pFCP, "0.00")

                    ' MVA is only touched for non-service items while vFlaNaoCalc is off;
                    ' otherwise VlrMVA and its cell keep their previous state.
                    If mNotaItem(Lnind).FlaServ = 0 And Not vFlaNaoCalc Then
                        If mFunTemMVA(Lnind) Then

                            ' Uses the state-specific MVA from SysClasEst for the destination
                            ' state when one exists, falling back to the fiscal class's own
                            ' VlrMVA; quotes are doubled so the UF and class values stay inside
                            ' their SQL literals.
                            lcCpoMVA = ""
                            lcCpoMVA += "SELECT "
                            lcCpoMVA += "   COALESCE(B.VlrMVA, A.VlrMVA) AS VlrMVA "
                            lcCpoMVA += "FROM "
                            lcCpoMVA += "   SysClasFiscal A "
                            lcCpoMVA += "   LEFT JOIN SysClasEst B "
                            lcCpoMVA += "      ON B.CodClas = A.CodClas AND "
                            lcCpoMVA += "         B.UF = '" & Replace(txtEndUF.Text, "'", "''") & "' "
                            lcCpoMVA += "WHERE "
                            lcCpoMVA += "   A.CodClas = '" & Replace(Trim(mNotaItem(Lnind).ClasFis), "'", "''") & "' "

                            If gSubOpenDynaset(lCnn, lcCpoMVA, lReader, 0) Then
                                ' With no row found, VlrMVA keeps its previous value and the
                                ' reduction below is not applied to it.
                                If lReader.Read Then
                                    mNotaItem(Lnind).VlrMVA = gFunMostra(lReader, "VlrMVA", 0)

                                'coloca reducao de mva
                                If lCFOPInd >= 0 Then
                                    If msCodCFOP(lCFOPInd).RedMVA > 0 Then
                                        ' The CFOP's RedMVA is a percentage taken off the MVA just
                                        ' read, e.g. MVA 40 with RedMVA 25 gives 40 * 75 / 100 =
                                        ' 30.
                                        mNotaItem(Lnind).VlrMVA = mNotaItem(Lnind).VlrMVA * (100 - msCodCFOP(lCFOPInd).RedMVA) / 100
                                    End If
                                End If
                                End If

                                ' The cell is written whether or not a row was read, so it always
                                ' shows the current VlrMVA.
                                sprItens.Item(mColIVA, Lnind).Value = Format(mNotaItem(Lnind).VlrMVA, "0.00")

                                lReader.Close()

                            End If

                            sprItens.Item(mColIVA, Lnind).Style.BackColor = sprItens.DefaultCellStyle.BackColor

                        Else
                            'NAO TEM MVA'
                            mNotaItem(Lnind).VlrMVA = -1

                            sprItens.Item(mColIVA, Lnind).Style.BackColor = SystemColors.Control

                            sprItens.Item(mColIVA, Lnind).Value = ""

                        End If
                    End If

                    '---------------------------------------------------'
                    'Chamado No.: 78        ' 06/10/2014
                    Call mSubRecalculaItem()

                Else
                    sprItens.Rows(Lnind).Cells(4).Style.ForeColor = Color.Red

                End If
            Next Lnind

            ' After the row pass the whole note is recalculated and the grid returns to its
            ' editable line before the connection is closed.
            Call mSubRecalculo(False)

            Call ITE_SprMoveLinhaEditavelSpread(False)

            lCnn.Close()

        End If

    End Sub

    ''' <summary>
    ''' The CFOP's first digit is checked twice: against the direction of the operation (same state
    ''' or another state, from msUF and txtEndUF; an empty msUF counts as same state) and against
    ''' the note type in cboTipNot.
    ''' </summary>
    Function CFO_mFunValida(ByVal vCodCfo As String, ByRef vMSG As String) As Boolean
        Dim vModoNatOp As Integer                                                           'modo ( 0 - interno, 1 -externo)

        If msUF = "" Then
            vModoNatOp = 0
        Else
            If msUF <> txtEndUF.Text Then
                vModoNatOp = 1                                                          ' EXTERNO
            Else
                vModoNatOp = 0                                                           ' INTERNO
            End If
        End If


        ' A mismatch with the state direction can be confirmed by the user; "No" returns False
        ' with an empty message, "Yes" goes on to the note-type check, which can still return
        ' False.
        If vModoNatOp = 1 And (Mid(vCodCfo, 1, 1) = "5" Or Mid(vCodCfo, 1, 1) = "1") Then
            If MsgBox("Codigo da operação para outro estado não pode começar com 5 ou 1, confirma assim mesmo ?", vbYesNo) = vbYes Then
                CFO_mFunValida = True
            Else
                vMSG = ""
                CFO_mFunValida = False
                Exit Function
            End If
        ElseIf vModoNatOp = 0 And (Mid(vCodCfo, 1, 1) = "6" Or Mid(vCodCfo, 1, 1) = "2") Then
            If MsgBox("Codigo da operação para o mesmo estado não pode começar com 6 ou 2, confirma assim mesmo ?", vbYesNo) = vbYes Then
                CFO_mFunValida = True
            Else
                vMSG = ""
                CFO_mFunValida = False
                Exit Function
            End If
        End If

        ' Index 0 treats the note as outgoing and rejects CFOPs starting with 1, 2 or 3; index 1
        ' treats it as incoming and rejects 5, 6 or 7; only these rejections fill vMSG. For
        ' example an outgoing interstate note with "5102" asks for confirmation and, if confirmed,
        ' passes this check.
        If cboTipNot.SelectedIndex = 0 And (Mid(vCodCfo, 1, 1) = "1" Or Mid(vCodCfo, 1, 1) = "2" Or Mid(vCodCfo, 1, 1) = "3") Then
            vMSG = "Código da operação inválida - Operação de saída com CFOP de entrada"
            CFO_mFunValida = False
        ElseIf cboTipNot.SelectedIndex = 1 And (Mid(vCodCfo, 1, 1) = "5" Or Mid(vCodCfo, 1, 1) = "6" Or Mid(vCodCfo, 1, 1) = "7") Then
            vMSG = "Código da operação inválida - Operação de entrada com CFOP de saida"
            CFO_mFunValida = False
        Else
            CFO_mFunValida = True
        End If

    End Function

    ''' <summary>
    ''' Removes from msCodCFOP each entry whose CFOP and CST no grid row uses, shifting later
    ''' entries down one slot and shrinking the array; nothing is removed on complementary or
    ''' adjustment notes.
    ''' </summary>
    Sub CFO_mFunApaga()

        Dim lInd As Integer
        Dim lLinAtu As Integer
        Dim lInd2 As Integer                                                        ' INDICE PARA PERCORRER ARRAY
        Dim lFlaEncontrou As Boolean

        '----------------------------------------------------------------------------------------------------------------------'
        ' VERIFICA SE ESTA EM MODO DE COMPLEMENTAR
        '----------------------------------------------------------------------------------------------------------------------'
        If mnNotFlaCpl Or mnNotFlaAju Then Exit Sub

        lFlaEncontrou = False
        lInd = 0

        ' lInd advances only when the entry is kept, because after a removal the next entry has
        ' moved into lInd and must be checked too.
        While lInd <= UBound(msCodCFOP) - 1                            ' PERCORRE VETOR

            Dim lFlaDel As Boolean
            lFlaDel = False
            For lLinAtu = 0 To sprItens.Rows.Count - 1
                If mNotaItem(lLinAtu).CodCfo = msCodCFOP(lInd).CodCFOP And mFunGetCST(mNotaItem(lLinAtu).SitTrib) = msCodCFOP(lInd).CodCST Then
                    lFlaDel = True
                End If
            Next lLinAtu

            If lFlaDel Then
                lInd = lInd + 1                                                         ' PROXIMO PRODUTO
            Else
                ' Removing entry 0 means a different entry becomes the first, so it is reloaded
                ' through CFO_mFunPreenche(0) at the end, as long as one remains.
                If lInd = 0 Then lFlaEncontrou = True
                For lInd2 = lInd To UBound(msCodCFOP) - 1    'exclui o produto pondo os demais uma posicao atras
                    msCodCFOP(lInd2) = msCodCFOP(lInd2 + 1)
                Next lInd2
                ReDim Preserve msCodCFOP(UBound(msCodCFOP) - 1)
            End If

        End While

        ' With UBound 0 only the spare slot remains, so every CFOP-derived note flag is reset.
        If UBound(msCodCFOP) = 0 Then
            mnCFOFlaOut = False                                                     ' INDICACAO DE COM OUTROS ESTADOS
            mnCFOFlaImp = False                                                     ' OPERACAO DE IMPORTACAO
            mnCFOFlaEst = False
            mnCFOFlaExp = False                                                     ' INDICACAO OPERACAO DE EXPORTACAO
            mnCFOFlaSrv = False                                                     ' INDICACAO DE COM SERVICOS
            mnCFOFlaRem = False                                                     ' INDICACAO DE COM REMESSA
            mnCFOProRur = False
            mnCFOFlaComb = False
        End If

        If lFlaEncontrou And UBound(msCodCFOP) > 0 Then
            CFO_mFunPreenche(0)
        End If

    End Sub

    ''' <summary>
    ''' IPI is added to the note total when the sale mode is index 0 and the CST is 00, 10, 20 or
    ''' 70, or whenever the note has an import CFOP (mnCFOFlaImp), whatever the CST.
    ''' </summary>
    Function mFunIncIPI(ByVal vIndex) As Boolean                     ' INDICA SE VAI CALCULAR IPI

        Dim lCSTAtu As String                                                       ' SITUACAO TRIBUTARIA ATUAL
        Dim lInd As Integer                                                         ' INDICE DO CODIGO DE OPERACAO


        '-------------------------------------------------------------------------------------------------------------------'
        ' PEGA A SIT. TRIBUT. E INDICE DA OPERACAO
        '-------------------------------------------------------------------------------------------------------------------'
        lCSTAtu = CStr(mFunGetCST(mNotaItem(vIndex).SitTrib))
        lInd = CFO_mFunSeek(lCSTAtu, mNotaItem(vIndex).CodCfo)

        '-------------------------------------------------------------------------------------------------------------------'
        ' VERIFICA SE INCLUI IPI NO TOTAL DA NF
        '-------------------------------------------------------------------------------------------------------------------'
        If (cboModoVenda.SelectedIndex = 0 And (lCSTAtu = "00" Or lCSTAtu = "10" Or lCSTAtu = "20" Or lCSTAtu = "70")) Or mnCFOFlaImp Then
            mFunIncIPI = True
        Else
            mFunIncIPI = False
        End If

    End Function

    ''' <summary>
    ''' True only for an outgoing note (cboTipNot index 0) with no service, import or shipment CFOP
    ''' flagged.
    ''' </summary>
    Function mFunNFVenda() As Boolean

        If Not mnCFOFlaSrv And Not mnCFOFlaImp And Not mnCFOFlaRem And cboTipNot.SelectedIndex = 0 Then
            mFunNFVenda = True                           'SE NAO TEM SERVICOS OU IMPORTACOES, E NAO VAI REMESSAO
        Else
            mFunNFVenda = False
        End If

    End Function


    ''' <summary>
    ''' CST 10, 30, 60, 70, 500, 201, 202 and 203 need MVA on their own, while 90 and 900 need it
    ''' only when the CFOP has FlaSub; a CFOP with FlaDifAliq turns MVA off in every case, and an
    ''' unmatched CFOP/CST returns False.
    ''' </summary>
    Function mFunTemMVA(ByVal vIndex) As Boolean                ' INDICA SE PRODUTO TEM MVA

        Dim lCSTAtu As String                                                       ' SITUACAO TRIBUTARIA ATUAL
        Dim lCFOPInd As Integer                                                     ' INDICE NO VETOR DO CFOP

        lCSTAtu = CStr(mFunGetCST(mNotaItem(vIndex).SitTrib))
        lCFOPInd = CFO_mFunSeek(lCSTAtu, mNotaItem(vIndex).CodCfo)

        If lCFOPInd >= 0 Then

            '-------------------------------------------------------------------------------------------------------------------'
            ' SE NA OPERACAO TEM SUB . TRIBUTARIA, NA OPERACAO
            '-------------------------------------------------------------------------------------------------------------------'
            If (lCSTAtu = "10" Or lCSTAtu = "30" Or lCSTAtu = "60" Or lCSTAtu = "500" Or lCSTAtu = "70" Or lCSTAtu = "201" Or lCSTAtu = "202" Or lCSTAtu = "203") Or (lCSTAtu = "90" And msCodCFOP(lCFOPInd).FlaSub) Or (lCSTAtu = "900" And msCodCFOP(lCFOPInd).FlaSub) Then
                If msCodCFOP(lCFOPInd).FlaDifAliq Then
                    mFunTemMVA = False
                Else
                    mFunTemMVA = True
                End If
            Else
                mFunTemMVA = False
            End If

        Else
            mFunTemMVA = False
        End If

    End Function

    ''' <summary>
    ''' Unlike mFunTemMVA, every listed CST here also needs FlaSub, and 60 and 500 are not listed,
    ''' so a CST 60 item can have MVA but no ST.
    ''' </summary>
    Function mFunTemST(ByVal vIndex) As Boolean 'DETERMINA OS CFOPs QUE TEM ST 

        Dim lCSTAtu As String                                                       ' SITUACAO TRIBUTARIA ATUAL
        Dim lCFOPInd As Integer                                                     ' INDICE NO VETOR DO CFOP

        lCSTAtu = CStr(mFunGetCST(mNotaItem(vIndex).SitTrib))
        lCFOPInd = CFO_mFunSeek(lCSTAtu, mNotaItem(vIndex).CodCfo)

        If lCFOPInd < 0 Then
            mFunTemST = False
        Else

            '-------------------------------------------------------------------------------------------------------------------'
            ' SE NA OPERACAO TEM SUB . TRIBUTARIA, NA OPERACAO
            '-------------------------------------------------------------------------------------------------------------------'
            If (lCSTAtu = "10" Or lCSTAtu = "30" Or lCSTAtu = "70" Or lCSTAtu = "90" Or lCSTAtu = "201" Or lCSTAtu = "202" Or lCSTAtu = "203" Or lCSTAtu = "900") And msCodCFOP(lCFOPInd).FlaSub Then 'FlaSub = CFOP que devem ter calculo ST

                mFunTemST = True

            Else
                mFunTemST = False
            End If

        End If
    End Function

    ''' <summary>
    ''' The result depends only on the CST: 101, 201 and 900 give True, whether or not the CFOP is
    ''' found in msCodCFOP.
    ''' </summary>
    Function mFunTemCreSN(ByVal vIndex) As Boolean

        Dim lCSTAtu As String                                        ' SITUACAO TRIBUTARIA ATUAL
        Dim lCFOPInd As Integer                                      ' INDICE NO VETOR DO CFOP

        lCSTAtu = CStr(mFunGetCST(mNotaItem(vIndex).SitTrib))
        lCFOPInd = CFO_mFunSeek(lCSTAtu, mNotaItem(vIndex).CodCfo)

        'Ultima modificação, colocar no sistema duas sit trib para o simples nacional
        If lCSTAtu = "101" Or lCSTAtu = "201" Or lCSTAtu = "900" Then
            mFunTemCreSN = True
        Else
            mFunTemCreSN = False
        End If
    End Function

    ''' <summary>
    ''' Returns the default False for the blank placeholder row and for an unmatched CFOP/CST;
    ''' otherwise it needs sale mode index 0, FlaICMSUFDest on the CFOP and one of the listed CSTs.
    ''' </summary>
    Function mFunTemICMSUFDest(ByVal vIndex) As Boolean
        Dim lCSTValida As String '  NO PROCESSO DO DIFAL NÃO INTERESSA O PREFIXO DA SIT. TRIBUTÁRIA
        Dim lnIndice As Integer                   ' INDICE DA PRODUTO
        Dim lnCFOPInd As Integer                                                    ' INDICE NO VETOR DO CODIGO DA OPERACAO
        Dim lnItem As Integer                         ' ITEM

        lCSTValida = CStr(mFunGetCST(mNotaItem(vIndex).SitTrib))

        '---------------------------------------------------------------------------------------------------------------------'
        ' VERIFICA SE OS DADOS DA LINHA SAO VALIDOS
        '---------------------------------------------------------------------------------------------------------------------'
        If Not (Trim(mNotaItem(vIndex).CodPrd) = "9999" And Trim(mNotaItem(vIndex).SitTrib) = "" And mNotaItem(vIndex).VlrTotal = 0) Then

            '-----------------------------------------------------------------------------------------------------------------'
            ' PROCURA CODIGO NO VETOR DOS CODIGOS
            '-----------------------------------------------------------------------------------------------------------------'
            lnCFOPInd = CFO_mFunSeek(lCSTValida, (mNotaItem(vIndex).CodCfo))

            If lnCFOPInd < 0 Then
                mFunTemICMSUFDest = False
            Else
                '-------------------------------------------------------------------------------------------------------------'
                ' SE ACHOU CODIGO NO ARRAY, TEM ICMS UF DOSTINO INTERNO
                '-------------------------------------------------------------------------------------------------------------'
                If (((cboModoVenda.SelectedIndex = 0) And msCodCFOP(lnCFOPInd).FlaICMSUFDest) And (lCSTValida = "00" Or lCSTValida = "20" Or lCSTValida = "40" Or lCSTValida = "41" Or lCSTValida = "60" Or lCSTValida = "101" Or lCSTValida = "102" Or lCSTValida = "103" Or lCSTValida = "300" Or lCSTValida = "400" Or lCSTValida = "900")) Then
                    mFunTemICMSUFDest = True
                Else
                    mFunTemICMSUFDest = False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' The UF is saved before txtCodCli_LostFocus loads the client, so a state change caused by
    ''' that load can be detected below; a failed load cancels leaving the field and shows the
    ''' message beside it.
    ''' </summary>
    Private Sub txtCodCli_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodCli.Validating

        Dim lCodCliAnt As Integer
        Dim lMsg As String
        Dim lEndUfTemp As String


        lMsg = ""
        lEndUfTemp = txtEndUF.Text
        lCodCliAnt = mnCodCli

        If txtCodCli_LostFocus(mnCodCli, mnSeqAtv, lMsg, "", False) = False Then
            e.Cancel = True
            Call mSubSetMessage(txtCodCli, lMsg)
        Else
            ' SE LIMPA MENSAGEM DE ERRO
            ToolTip_alert.Hide(txtCodCli)

            ' The sale mode is checked again only when the client code actually changed, and items
            ' are recalculated with CFOP reload (mode 1) only for a real client (code above 0)
            ' whose state differs from the previous one.
            If mnCodCli <> lCodCliAnt Then

                '---------------------------------------------
                'VERIFICAÇÃO DE MODO DE VENDA PARA O CLIENTE
                '----------------------------------------------

                mSubVerificaModoVenda()

                '-------------------------------------------------------------------------------------------------------------------'
                ' REFAZ ITENS SE TROCOU CODIGO DO CLIENTE
                '-------------------------------------------------------------------------------------------------------------------'
                If mnCodCli > 0 Then
                    'REFAZER SE TROCOU A UF
                    If lEndUfTemp <> txtEndUF.Text Then
                        CFO_mFunRefazItens(1)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Formats the code as CGC/CPF while typing only when this field is the active control and
    ''' gParCodigoClienteCGC is set, so text set from code elsewhere is left as it is.
    ''' </summary>
    Private Sub txtCodCli_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodCli.TextChanged

        If ActiveControl_name = "txtCodCli" Then
            If gParCodigoClienteCGC Then
                Call gSubFormataCGCCPFDinamicoGen(txtCodCli)
            End If
        End If

    End Sub
End Class
