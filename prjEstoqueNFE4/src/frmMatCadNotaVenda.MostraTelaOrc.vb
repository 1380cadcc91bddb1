' Loads a stored sale (the stMovPedVenda header plus its stMovItemPed lines, optionally merged
' with the extra movements listed in mnCodMovOrcArr) into the invoice form, prepared according to
' FlaTipo. FlaTipo 1 prepares the cancellation of a SAT-CFe, 2 a return built from DVTP lines, 3 a
' note based on a SAT-CFe or NFCe, and any other value a plain note. Control runs in a fixed
' order: header fields, return origin, client screen, item count and totals, the item grid with
' per-item CST, CFOP, price, ICMS and MVA, then component lines, receivable installments,
' recalculation and cursor placement. One SqlConnection is shared by every query, and each reader
' is closed before the next query opens. Results go into form-level state such as mNotaItem,
' mNotaItemComp, mFlaPed and the money fields that later routines read.
Imports prjEstoqueNFE4.modVenda
Imports prjEstoqueNFE4.modParametro
Imports prjEstoqueNFE4.modGLNew
Imports prjEstoqueNFE4.modDBNew

Imports System.Data.SqlClient

Partial Public Class frmMatCadNotaVenda
    Inherits Form

    ''' <summary>
    ''' vSeqEmpOrc and vCodLojOrc select company and store, and vCodOrc is the movement code,
    ''' optionally prefixed with "M". The sub returns nothing and stops early only when the
    ''' connection fails to open (after showing a message box) or when the header query runs but
    ''' returns no row. In that second case, the FlaTipo flags and mFlaPed already set above stay as
    ''' they are.
    ''' </summary>
    Public Sub mSubMostraTelaOrc(ByVal vSeqEmpOrc As Integer, ByVal vCodLojOrc As Integer, ByVal vCodOrc As String, Optional ByVal FlaTipo As Integer = 0)
Dim mySql As String

Dim mCodOrc As Integer
Dim MTyp As String

Dim cnn As New SqlClient.SqlConnection
Dim SDr As SqlDataReader

Dim mnPesoTotal As Decimal

Dim vStr As Integer
Dim mdDataEnt As Date

Dim mnVlrTotMerc As Decimal

Dim mnVlrMerc As Decimal

Dim mnValFin As Decimal
Dim mnValDesc As Decimal
Dim mnValDescItem As Decimal

Dim mnDescIns As Decimal
Dim mnVlrVdL As Decimal
Dim mValOut As Decimal
' Only ever assigned 1 in this sub, so every value multiplied by it stays unchanged. For example,
' a VlrFrete of 25.00 times 1 gives 25.00.
Dim mnEtapaAtualOrcamento As Decimal

Dim mQtdItensOrc As Integer

Dim mCodSit As String

' Counts rows of the current movement in the item loop. It is compared with mQtdItensOrc to find
' the last item, which then receives the rounding remainder of the spread "outros" amount.
Dim mCT As Integer

Dim mSeekCFO As Integer

Dim mi As Integer
Dim mni As Integer

Dim mObsRef As String = ""

' Delivery address columns are kept here from the header read. They are written to the delivery
' controls only after mSubMostraTelaCliente has run.
Dim mnNumPEnt As String
Dim mnLogPEnt As String
Dim mnNomPEnt As String
Dim mnBaiPEnt As String
Dim mnCidPEnt As String
Dim mnUFPEnt As String
Dim mnCEPPEnt As String
Dim mnNumTelPEnt As String
Dim mnCodInscEstPEnt As String
Dim mnNumFaxPEnt As String
Dim mnRazSocPEnt As String
Dim mnCodCgcCpfPEnt As String


    ' If the connection cannot be opened, the user sees the exception text and nothing on the form
    ' has been touched yet.
    Try
        cnn = New SqlClient.SqlConnection(gConnectSys)
        cnn.Open()
    Catch ex As Exception
        MsgBox(ex.Message)
        Exit Sub
    End Try

    MTyp = "VEND"

    ' A leading "M" is stripped before the code is parsed. "M123" gives mCodOrc 123 with mFlaPed
    ' True, and "123" gives 123 with mFlaPed False. Val returns 0 for text with no leading digits,
    ' so the queries then look for CodMov 0.
    If Mid(vCodOrc, 1, 1) = "M" Then
        mCodOrc = Val(Mid(vCodOrc, 2))
        mFlaPed = True
    Else
        mCodOrc = Val(vCodOrc)
        mFlaPed = False
    End If

    ' Accumulators are reset here because the money totals and the item-count test in the item
    ' loop build on them.
    mnDescTotal = 0
    mnEtapaAtualOrcamento = 1
    mnValFin = 0

    mnPesoTotal = 0

    mnDescIns = 0

    mQtdItensOrc = 0

    mnVlrTotMerc = 0

    ' FlaTipo is mapped to three mutually exclusive form flags: 1 sets the CFe-cancellation flag,
    ' 2 the CFe-return flag, 3 mnNotFlaECf, and any other value clears all three.
    If FlaTipo = 1 Then
        vFlaNFeCanCFe = True
        vFlaNFeDevCFe = False
        mnNotFlaECf = False
    ElseIf FlaTipo = 2 Then
        vFlaNFeCanCFe = False
        vFlaNFeDevCFe = True
        mnNotFlaECf = False
    ElseIf FlaTipo = 3 Then
        vFlaNFeCanCFe = False
        vFlaNFeDevCFe = False
        mnNotFlaECf = True
    Else
        vFlaNFeCanCFe = False
        vFlaNFeDevCFe = False
        mnNotFlaECf = False
    End If

    '   Le a Tabela de Venda
    mySql = ""
    mySql = mySql & "SELECT "
    mySql = mySql & "   stMovPedVenda.SeqReg, "
    mySql = mySql & "   stMovPedVenda.CodMov, "
    mySql = mySql & "   stMovPedVenda.CodPed, "
    mySql = mySql & "   stMovPedVenda.CodPedCli, "

    mySql = mySql & "   stMovPedVenda.DtaEnt, "
    mySql = mySql & "   stMovPedVenda.DtaEntrega, "


    mySql = mySql & "   stMovPedVenda.SeqCli as mnCodCli, "
    mySql = mySql & "   stMovPedVenda.SeqVend, "
    mySql = mySql & "   stMovPedVenda.FlaModoVenda, "
    mySql = mySql & "   stMovPedVenda.Obs, "
    mySql = mySql & "   SysFuncionario.CodFunc, "
    mySql = mySql & "   SysFuncionario.NomFunc, "
    mySql = mySql & "   stMovPedVenda.CodCupFis, "

    ' The SAT key columns are only selected for FlaTipo 1 or 3. Every later read of
    ' SAT_chaveConsulta or ChaveAcesso from this reader sits inside a branch for those same
    ' FlaTipo values.
    If FlaTipo = 1 Or FlaTipo = 3 Then
        mySql = mySql & "   stMovPedVenda.SAT_chaveConsulta, "
        mySql = mySql & "   stMovPedVenda.ChaveAcesso, "
    End If

    mySql = mySql & "   stMovPedVenda.FreCta , "
    mySql = mySql & "   stMovPedVenda.CodFre , "
    mySql = mySql & "   stMovPedVenda.FreNom, "
    mySql = mySql & "   stMovPedVenda.FreRazSoc, "
    mySql = mySql & "   stMovPedVenda.FreCodANTT, "
    mySql = mySql & "   stMovPedVenda.FreTel, "
    mySql = mySql & "   stMovPedVenda.FreCGCCPF, "
    mySql = mySql & "   stMovPedVenda.FreEndNom, "
    mySql = mySql & "   stMovPedVenda.FreEndMun, "
    mySql = mySql & "   stMovPedVenda.FreEndUf, "
    mySql = mySql & "   stMovPedVenda.FreIE, "

    mySql = mySql & "   stMovPedVenda.EndNumPEnt     , "
    mySql = mySql & "   stMovPedVenda.EndLogPEnt     , "
    mySql = mySql & "   stMovPedVenda.EndNomPEnt     , "
    mySql = mySql & "   stMovPedVenda.EndBaiPEnt     , "
    mySql = mySql & "   stMovPedVenda.EndCidPEnt     , "
    mySql = mySql & "   stMovPedVenda.EndUFPEnt      , "
    mySql = mySql & "   stMovPedVenda.EndCEPPEnt     , "
    mySql = mySql & "   stMovPedVenda.NumTelPEnt     , "
    mySql = mySql & "   stMovPedVenda.CodInscEstPEnt , "
    mySql = mySql & "   stMovPedVenda.NumFaxPEnt     , "
    mySql = mySql & "   stMovPedVenda.RazSocPEnt     , "
    mySql = mySql & "   stMovPedVenda.CodCgcCpfPEnt,   "

    mySql = mySql & "   stMovPedVenda.Flag_ML   "


    mySql = mySql & "FROM "
    mySql = mySql & "   stMovPedVenda "
    ' LEFT JOIN keeps the header row even when no matching employee exists; CodFunc and NomFunc
    ' then come back null and show as empty text.
    mySql = mySql & "   LEFT JOIN SysFuncionario  "
    mySql = mySql & "      ON SysFuncionario.SeqReg = stMovPedVenda.SeqVend  "
    mySql = mySql & "   LEFT JOIN SysContaContabil "
    mySql = mySql & "      ON SysContaContabil.SeqReg = stMovPedVenda.SeqLojDest "

    mySql = mySql & "WHERE "
    ' Trim turns the integer arguments into text for concatenation. CodMov comes from the parsed
    ' mCodOrc, not from the raw vCodOrc.
    mySql = mySql & "   stMovPedVenda.SeqEmp = " & Trim(vSeqEmpOrc) & " AND "
    mySql = mySql & "   stMovPedVenda.CodLoj = " & Trim(vCodLojOrc) & " AND "
    mySql = mySql & "   stMovPedVenda.CodMov = " & Trim(mCodOrc) & " "


    ' When gSubOpenDynaset returns False, this whole header block is skipped and the sub goes on
    ' with the defaults and previous form values.
    If gSubOpenDynaset(cnn, mySql, SDr, 0) Then
        If SDr.Read Then
            ' mFlaPed is inverted here. A plain code stores the order link (company, store,
            ' CodMov, CodPed) and sets mFlaPed True. An "M" code clears the link and sets mFlaPed
            ' False. Near the end of the sub, mFlaPed decides whether mSubDesabilitaPed is called.
            If Not (mFlaPed) Then
                mnSeqEmpOrc = vSeqEmpOrc
                mnCodLojOrc = vCodLojOrc
                mnCodMovOrc = gFunMostra(SDr, "CodMov", "")
                mFlaPed = True
                mnCFOFlaCtb = False

                txtCodPed.Text = gFunMostra(SDr, "CodPed", "")
            Else
                mnSeqEmpOrc = 0
                mnCodLojOrc = 0
                mnCodMovOrc = 0
                mFlaPed = False

                txtCodPed.Text = ""
            End If

            ' The family checkbox follows gParCalFamilia: 0 leaves it unchecked, and any other
            ' value checks it.
            If gParCalFamilia = 0 Then
                chkFlaImpFam.Checked = False
            Else
                chkFlaImpFam.Checked = True
            End If

            ' Flag_ML equal to 1 marks the sale. The intermediary CNPJ and name then come from the
            ' application's INI file; otherwise those fields are cleared.
            mnFlaML = IIf(gFunMostra(SDr, "Flag_ML", 0) = 1, True, False)

            If mnFlaML = True Then

                Dim mySql_ML As String = ""
                Dim cnpjml As String = ""
                Dim key As String = ""
                Dim value As String = ""
                Dim app As String = ""
                Dim retorno As Integer = Nothing

                ' GetPrivateProfileString copies into the 255-space buffer and returns the number
                ' of characters written. Mid keeps just that many, so a missing entry (return 0)
                ' yields an empty string. Here "key" holds the section name "ML" and "value" holds
                ' the entry name. The file is the application title plus ".ini" in the
                ' executable's folder.
                mySql_ML = Space(255)
                key = "ML"
                value = "CNPJ"
                app = ""
                retorno = GetPrivateProfileString(key, value, app, mySql_ML, Len(mySql_ML), My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + ".ini")
                cnpjml = Mid(mySql_ML, 1, retorno)

                Dim nome As String = ""
                mySql_ML = Space(255)
                key = "ML"
                value = "NOME"
                app = ""
                retorno = GetPrivateProfileString(key, value, app, mySql_ML, Len(mySql_ML), My.Application.Info.DirectoryPath + "\" + My.Application.Info.Title + ".ini")
                nome = Mid(mySql_ML, 1, retorno)

                ' The presence-indicator combo is filled with a different list argument depending
                ' on Flag_ML.
                gSubPreencheCombo(cboindPres, 102)

                gSubSetValor_masked(txtCNPJ_interm, cnpjml, False)
                txtNomFan_Interm.Text = nome
            Else
                gSubPreencheCombo(cboindPres, 9)

                gSubSetValor_masked(txtCNPJ_interm, "", False)
                txtNomFan_Interm.Text = ""

            End If

            ' The order code is locked once a header has been read, so the loaded link cannot be
            ' edited here.
            txtCodPed.Enabled = False

            mnSeqRegNFRef = 0

            ' mnCodCli is kept for mSubMostraTelaCliente further down. vStr (the header SeqReg)
            ' later builds the receivable code, and mdDataEnt is the base date for installment day
            ' offsets.
            mnCodVend = gFunMostra(SDr, "SeqVend", 0)

            mnCodCli = gFunMostra(SDr, "mnCodCli", 0)

            vStr = gFunMostra(SDr, "SeqReg", 0)
            ' If DtaEntrega is null, gDataCorrente is used, so installment offsets are then
            ' counted from that date.
            mdDataEnt = gFunMostra(SDr, "DtaEntrega", gDataCorrente)
            ' Complement, adjustment, return, ECF and ICMS-adjust note flags are cleared for a
            ' freshly loaded sale. This includes mnNotFlaECf, which FlaTipo 3 set above.
            mnNotFlaCpl = False
            mnNotFlaAju = False
            mnNotFlaDev = False
            mnNotFlaECf = False
            mnNotFlaAjuICMS = False

            gSubSetValor_masked(txtCfoOpr, "", False)

            ' DataSource must be released before Items.Clear. A WinForms ComboBox refuses to
            ' change its Items collection while it is data-bound.
            cboNatOper.DataSource = Nothing
            cboNatOper.Items.Clear()

            ' Note type, exit and entry date/time are reset to the first type and the current
            ' moment. They are not taken from the stored sale.
            cboTipNot.SelectedIndex = 0

            txtDtaSai.Checked = True
            txtDtaSai.Value = Now
            txtHraSai.Value = Now

            txtDtaEnt.Value = Now
            txtHraEnt.Value = Now


            txtCodVend.Text = gFunMostra(SDr, "CodFunc", "")
            txtNomVend.Text = gFunMostra(SDr, "NomFunc", "")

            ' The Tag holds "NaoCalcula" only while SelectedIndex is assigned, and is cleared
            ' right after. This marks the change as coming from loading. A null FlaModoVenda
            ' selects index 0 for the combo but is stored as -1 in mnModoVendaOrc.
            cboModoVenda.Tag = "NaoCalcula"
            cboModoVenda.SelectedIndex = gFunMostra(SDr, "FlaModoVenda", 0)
            cboModoVenda.Tag = ""
            mnModoVendaOrc = gFunMostra(SDr, "FlaModoVenda", -1)

            txtCodPedCli.Text = gFunMostra(SDr, "CodPedCli", "")

            ' An empty freight account on the header falls back to the gParCtaFrete parameter.
            If gFunMostra(SDr, "FreCta", "") = "" Then
                mSubPreencheFrete(gParCtaFrete)
            Else
                mSubPreencheFrete(gFunMostra(SDr, "FreCta", gParCtaFrete))
            End If

            txtFreEsp.Text = gParFreteEsp

            '   Outros Dados do Frete ...
            txtCodFre.Text = gFunMostra(SDr, "CodFre", "")
            txtFreNom.Text = gFunMostra(SDr, "FreNom", "")
            txtFreRazSoc.Text = gFunMostra(SDr, "FreRazSoc", "")
            txtFreANTT.Text = gFunMostra(SDr, "FreCodANTT", "")
            txtFreTel.Text = gFunMostra(SDr, "FreTel", "")
            gSubSetValor_masked(txtFreCGCCPF, gFunMostra(SDr, "FreCGCCPF", ""), True)
            txtFreEndNom.Text = gFunMostra(SDr, "FreEndNom", "")
            txtFreEndMun.Text = gFunMostra(SDr, "FreEndMun", "")
            txtFreEndUf_0.Text = gFunMostra(SDr, "FreEndUf", "")
            txtFreIE.Text = gFunMostra(SDr, "FreIE", "")

            '  Verifica se entrou alguma nota referente do canecelamento com base no CFe
            If FlaTipo = 1 Then
                ' The cancellation text is left open as "... ITEM(S) (". The item loop appends
                ' each internal code followed by " , ", and the closing step after the loop trims
                ' the last separator and adds ")".
                mObsRef = "REF. O CANCELAMENTO DO SAT-CFe " & gFunMostra(SDr, "SAT_chaveConsulta", "") & " DO DIA " & _
                                Format(gFunMostra(SDr, "DtaEnt", Now), "dd/MM/yyyy") & " ITEM(S) ("
            ElseIf FlaTipo = 3 Then

                ' For FlaTipo 3, the SAT key is preferred over the NFCe access key. If both are
                ' empty, mObsRef stays "" and later blanks the note observation.
                If gFunMostra(SDr, "SAT_chaveConsulta", "") <> "" Then
                    mObsRef = "Nota Fiscal emitida com base no SAT-CFe " & gFunMostra(SDr, "SAT_chaveConsulta", "") & _
                    " DO DIA " & _
                    Format(gFunMostra(SDr, "DtaEnt", Now), "dd/MM/yyyy")

                ElseIf gFunMostra(SDr, "ChaveAcesso", "") <> "" Then
                    mObsRef = "Nota Fiscal emitida com base no NFCe " & gFunMostra(SDr, "ChaveAcesso", "") & _
                                  " DO DIA " & _
                                  Format(gFunMostra(SDr, "DtaEnt", Now), "dd/MM/yyyy")
                End If
            Else

                ' For FlaTipo 0 and 2, a non-blank coupon number goes to the nature-of-operation
                ' observation and to mObsNatOper. The stored Obs fills the note observation,
                ' though FlaTipo 2 overwrites it with mObsRef after the item loop.
                If Trim(gFunMostra(SDr, "CodCupFis", "")) <> "" Then
                    txtObsNatOpe.Text = "Cupom Fiscal: " & gFunMostra(SDr, "CodCupFis", "")
                    mObsNatOper = "Cupom Fiscal: " & gFunMostra(SDr, "CodCupFis", "")
                End If

                txtObsNota.Text = gFunMostra(SDr, "Obs", "")
            End If

            mnNumPEnt = gFunMostra(SDr, "EndNumPEnt", "")
            mnLogPEnt = gFunMostra(SDr, "EndLogPEnt", "")
            mnNomPEnt = gFunMostra(SDr, "EndNomPEnt", "")
            mnBaiPEnt = gFunMostra(SDr, "EndBaiPEnt", "")
            mnCidPEnt = gFunMostra(SDr, "EndCidPEnt", "")
            mnUFPEnt = gFunMostra(SDr, "EndUFPEnt", "")
            mnCEPPEnt = gFunMostra(SDr, "EndCEPPEnt", "")
            mnNumTelPEnt = gFunMostra(SDr, "NumTelPEnt", "")
            mnCodInscEstPEnt = gFunMostra(SDr, "CodInscEstPEnt", "")
            mnNumFaxPEnt = gFunMostra(SDr, "NumFaxPEnt", "")
            mnRazSocPEnt = gFunMostra(SDr, "RazSocPEnt", "")
            mnCodCgcCpfPEnt = gFunMostra(SDr, "CodCgcCpfPEnt", "")

            ' The referenced-document fields are filled from the SAT key with its first three
            ' characters dropped by Mid(...,4), or else from the full NFCe access key.
            If FlaTipo = 1 Or FlaTipo = 3 Then
                If gFunMostra(SDr, "SAT_chaveConsulta", "") <> "" Then

                    txtNFRef_7.Text = Mid(gFunMostra(SDr, "SAT_chaveConsulta", ""), 4)

                    txtNFRef_3.Text = "2D"               'Emitente de CF, NF formada por PED-VEN/PDV, assim como um extravio de folhas de NF
                    txtNFRef_4.Text = "002"            'ECF  '002' # Chave de acesso com 44 dígitos. Não emitir com a versão 1.00 do CF-e SAT
                    txtNFRef_5.Text = gFunMostra(SDr, "CodCupFis", "")                       'Nro CF-e SAT Cancelado, Dupla Ocorrência - pular digito Verificador
                    txtNFRef_7.Text = Mid(gFunMostra(SDr, "SAT_chaveConsulta", ""), 4)

                Else
                    txtNFRef_7.Text = gFunMostra(SDr, "ChaveAcesso", "")
                End If
            End If

            ' The reader is closed before the next query because the same connection is reused,
            ' and a SqlConnection allows only one open reader at a time by default.
            SDr.Close()

        Else
            ' A missing header closes both reader and connection and stops the load. The controls
            ' above stay untouched.
            SDr.Close()
            cnn.Close()
            Exit Sub

        End If
    End If

    '   Traz o item de devolução
    If FlaTipo = 2 Then
        mySql = ""
        mySql = mySql & "SELECT "
        mySql = mySql & "   A.CodCfeDev, "
        mySql = mySql & "   C.DtaEnt, "
        mySql = mySql & "   C.CodCupFis, "
        mySql = mySql & "   C.SAT_chaveConsulta "
        mySql = mySql & "FROM "
        mySql = mySql & "   stMovItemPed A "
        mySql = mySql & "   LEFT JOIN stMovItemPed B ON B.SeqReg = A.SeqRegDev "
        mySql = mySql & "   LEFT JOIN stMovPedVenda C ON C.SeqEmp = B.SeqEmp AND C.CodLoj = B.CodLoj AND C.CodMov = B.CodMov "
        mySql = mySql & "WHERE "
        mySql = mySql & "   A.TipMov = 'DVTP' AND "
        mySql = mySql & "   A.SeqEmp      = " & Trim(vSeqEmpOrc) & " AND "
        mySql = mySql & "   A.CodLoj      = " & Trim(vCodLojOrc) & " AND "
        mySql = mySql & "   A.CodMov      = " & Trim(mCodOrc) & " "

        If gSubOpenDynaset(cnn, mySql, SDr, 0) Then
            If SDr.Read Then

                txtNFRef_3.Text = "2D"               'Emitente de CF, NF formada por PED-VEN/PDV, assim como um extravio de folhas de NF
                txtNFRef_4.Text = "002"            'ECF  '002' # Chave de acesso com 44 dígitos. Não emitir com a versão 1.00 do CF-e SAT

                ' With a SAT key on the original sale, the coupon number and the trimmed key are
                ' referenced, dated by that sale. Otherwise CodCfeDev is referenced, the key field
                ' is cleared, and today's date is used.
                If gFunMostra(SDr, "SAT_chaveConsulta", "") <> "" Then
                    txtNFRef_5.Text = gFunMostra(SDr, "CodCupFis", "")               'Nro CF - Cancelado, Dupla Ocorrência 
                    txtNFRef_7.Text = Mid(gFunMostra(SDr, "SAT_chaveConsulta", ""), 4)

                    mObsRef = "REF. O CANCELAMENTO DO CFe " & gFunMostra(SDr, "SAT_chaveConsulta", "") & " DO DIA " & _
                                   Format(gFunMostra(SDr, "DtaEnt", Now), "dd/MM/yyyy") & " ITEM(S) ("
                Else
                    txtNFRef_5.Text = gFunMostra(SDr, "CodCfeDev", "")
                    txtNFRef_7.Text = ""

                    mObsRef = "REF. O CANCELAMENTO DO CFe " & gFunMostra(SDr, "CodCfeDev", "") & " DO DIA " & _
                                Format(Now, "dd/MM/yyyy") & " ITEM(S) ("
                End If
            End If

            SDr.Close()
        End If
    End If

    ' The client screen is filled before the item query is built, because that query reads
    ' txtEndUF for the state-specific MVA join and the CFOP choice.
    mSubMostraTelaCliente(mnCodCli, mnSeqAtv, False, False)

    ' The stored delivery address is applied only when its name is non-empty; the empty If branch
    ' deliberately does nothing.
    If mnNomPEnt = "" Then
    Else
        txtEndNum_ent.Text = mnNumPEnt
        txtEndLog_ent.Text = mnLogPEnt
        txtEndNom_ent.Text = mnNomPEnt
        txtEndBai_ent.Text = mnBaiPEnt
        txtEndCid_ent.Text = mnCidPEnt
        txtEndUF_ent.Text = mnUFPEnt
        gSubSetValor_masked(txtEndCEP_ent, mnCEPPEnt, False)
        txtNumTel_ent.Text = mnNumTelPEnt
        txtCodReg_ent.Text = mnCodInscEstPEnt
        txtNumFax_ent.Text = mnNumFaxPEnt
        txtRazSoc_ent.Text = mnRazSocPEnt
        gSubSetValor_masked(txtCodCgcCpf_ent, mnCodCgcCpfPEnt, False)
    End If


    ' mnNaoVerModoVenda is -1 only for the duration of mSubVerificaModoVenda and is reset to 0
    ' right after, so that routine can tell this call apart from others.
    mnNaoVerModoVenda = -1
    mSubVerificaModoVenda()
    mnNaoVerModoVenda = 0

    '   Preenchendo a Tabela de Itens
    mySql = ""
    ' Counts main lines (CodMovSeq = 0) across this movement and every extra movement. The count
    ' includes lines with the gParCodigoMaterialNovo code. mQtdItensOrc later marks which grid row
    ' is the last one that receives the "outros" remainder.
    mySql = mySql & "SELECT "
    mySql = mySql & "   COUNT(*) AS QtdItens "
    mySql = mySql & "FROM "
    mySql = mySql & "   StMovItemPed A "
    mySql = mySql & "   LEFT JOIN stCadPro B "
    mySql = mySql & "       ON B.CodPrd = A.CodMat "
    mySql = mySql & "WHERE "

    If FlaTipo = 2 Then
        mySql = mySql & "   A.TipMov      = 'DVTP' AND "
    Else
        mySql = mySql & "   A.TipMov      = '" & MTyp & "' AND "
    End If

    mySql = mySql & "   A.SeqEmp      = " & Trim(vSeqEmpOrc) & " AND "
    mySql = mySql & "   A.CodLoj      = " & Trim(vCodLojOrc) & " AND "
    mySql = mySql & "   A.CodMovSeq   = 0 AND "
    mySql = mySql & "   ( "
    mySql = mySql & "       A.CodMov      = " & Trim(mCodOrc) & " "

    ' Elements 0 to UBound - 1 of mnCodMovOrcArr are added as OR terms. With UBound 2, elements 0
    ' and 1 are used; with UBound 0, the loop adds nothing.
    For mni = 0 To UBound(mnCodMovOrcArr) - 1
        mySql = mySql & "  OR A.CodMov      = " & Trim(mnCodMovOrcArr(mni)) & " "
    Next
    mySql = mySql & "   ) "

    If gSubOpenDynaset(cnn, mySql, SDr, 0) Then
        If SDr.Read Then
            mQtdItensOrc = gFunMostra(SDr, "QtdItens", 0)
        End If
        SDr.Close()
    End If


    ' Runs when gParFuncNota is set or for returns, taking the merchandise total from the item
    ' lines. Returns sum the stored VlrTotal. Otherwise, ordinary products are priced at
    ' Preco_Func times quantity (3 units at 10.00 give 30.00), and the gParCodigoMaterialNovo
    ' lines keep their stored total.
    If gParFuncNota <> 0 Or FlaTipo = 2 Then

        mySql = ""
        mySql = mySql & "SELECT "
        If FlaTipo = 2 Then
            mySql = mySql & "   SUM(A.VlrTotal) AS VlrTotal "
        Else
            mySql = mySql & "   SUM(CASE WHEN A.CodMat <> '" & Replace(Trim(gParCodigoMaterialNovo), "'", "''") & "' THEN B.Preco_Func * A.Qtde ELSE A.VlrTotal END ) AS VlrTotal "
        End If

        mySql = mySql & "FROM "
        mySql = mySql & "   StMovItemPed A "
        mySql = mySql & "   LEFT JOIN stCadPro B "
        mySql = mySql & "       ON B.CodPrd = A.CodMat "
        mySql = mySql & "WHERE "

        If FlaTipo = 2 Then
            mySql = mySql & "   A.TipMov      = 'DVTP' AND "
        Else
            mySql = mySql & "   A.TipMov      = '" & MTyp & "' AND "
        End If

        mySql = mySql & "   A.SeqEmp      = " & Trim(vSeqEmpOrc) & " AND "
        mySql = mySql & "   A.CodLoj      = " & Trim(vCodLojOrc) & " AND "
        mySql = mySql & "   A.CodMovSeq   = 0 AND "
        mySql = mySql & "   ( "
        mySql = mySql & "       A.CodMov      = " & Trim(mCodOrc) & " "

        For mni = 0 To UBound(mnCodMovOrcArr) - 1
            mySql = mySql & "  OR A.CodMov      = " & Trim(mnCodMovOrcArr(mni)) & " "
        Next
        mySql = mySql & "   ) "


        If gSubOpenDynaset(cnn, mySql, SDr, 0) Then
            If SDr.Read Then
                ' Discount and financing are zeroed in this mode, so the per-item discount spread
                ' and the first-item financing charge do nothing unless the header block below
                ' sets them again.
                mnVlrMerc = gFunMostra(SDr, "VlrTotal", 0)
                mnVlrTotMerc = gFunMostra(SDr, "VlrTotal", 0)
                sayVlrBruto.Value = gFunMostra(SDr, "VlrTotal", 0)
                sayVlrServico.Value = 0
                txtVlrBaseICM.Value = gFunMostra(SDr, "VlrTotal", 0)
                mnValDesc = 0
                mnValFin = 0
            End If
            SDr.Close()
        End If
    End If

    ' Header money totals are summed across all included movements, except for returns.
    ' Merchandise, discount and financing come from here only when gParFuncNota is 0; freight and
    ' insurance are set in both cases.
    If FlaTipo <> 2 Then
        mySql = ""
        mySql = mySql & "SELECT "
        mySql = mySql & "   SUM(stMovPedVenda.VlrFinAD) AS VlrFinAD  , "
        mySql = mySql & "   SUM(stMovPedVenda.VlrDesc)  AS VlrDesc   , "
        mySql = mySql & "   SUM(stMovPedVenda.VlrTotal) AS VlrTotal  , "
        mySql = mySql & "   SUM(stMovPedVenda.VlrFrete) AS VlrFrete  , "
        mySql = mySql & "   SUM(stMovPedVenda.VlrSeguro) AS VlrSeguro , "
        mySql = mySql & "   SUM(stMovPedVenda.VlrOutro) AS VlrOutro "
        mySql = mySql & "FROM "
        mySql = mySql & "   stMovPedVenda "
        mySql = mySql & "WHERE "
        mySql = mySql & "   stMovPedVenda.SeqEmp = " & Trim(vSeqEmpOrc) & " AND "
        mySql = mySql & "   stMovPedVenda.CodLoj = " & Trim(vCodLojOrc) & " AND "
        mySql = mySql & "   ( "
        mySql = mySql & "      stMovPedVenda.CodMov = " & Trim(mCodOrc) & " "

        For mni = 0 To UBound(mnCodMovOrcArr) - 1
            mySql = mySql & "  OR stMovPedVenda.CodMov      = " & Trim(mnCodMovOrcArr(mni)) & " "
        Next
        mySql = mySql & "   ) "


        If gSubOpenDynaset(cnn, mySql, SDr, 0) Then

            If SDr.Read Then

                If gParFuncNota = 0 Then
                    mnValFin = gFunMostra(SDr, "VlrFinAD", 0) * mnEtapaAtualOrcamento
                    mnValDesc = gFunMostra(SDr, "VlrDesc", 0) * mnEtapaAtualOrcamento
                    mnVlrMerc = gFunMostra(SDr, "VlrTotal", 0) * mnEtapaAtualOrcamento
                    mnVlrTotMerc = gFunMostra(SDr, "VlrTotal", 0) * mnEtapaAtualOrcamento
                    sayVlrBruto.Value = gFunMostra(SDr, "VlrTotal", 0) * mnEtapaAtualOrcamento
                    sayVlrServico.Value = 0
                    txtVlrBaseICM.Value = gFunMostra(SDr, "VlrTotal", 0) * mnEtapaAtualOrcamento


                End If
                txtVlrFrete.Value = gFunMostra(SDr, "VlrFrete", 0) * mnEtapaAtualOrcamento
                txtVlrSeguro.Value = gFunMostra(SDr, "VlrSeguro", 0) * mnEtapaAtualOrcamento

                ' gParValorFixoOutros decides where "outros" goes. With 0, it appears in
                ' txtVlrOutros. Otherwise it is held in mnDescIns, spread into the item unit
                ' prices by the loop, and the field shows 0.
                If gParValorFixoOutros = 0 Then
                    mnDescIns = 0
                    txtVlrOutros.Value = gFunMostra(SDr, "VlrOutro", 0) * mnEtapaAtualOrcamento

                Else
                    mnDescIns = gFunMostra(SDr, "VlrOutro", 0) * mnEtapaAtualOrcamento
                    txtVlrOutros.Value = 0

                End If
            End If
            SDr.Close()
        End If
    End If

    ' Main grid query. The first part groups ordinary materials, the UNION part lists
    ' gParCodigoMaterialNovo lines one by one with fixed defaults, and both parts return the same
    ' column list in the same order.
    mySql = ""
    mySql = mySql & "SELECT "

    ' With gParNFeMult set, CodMov is selected and grouped, so each movement keeps its own rows.
    ' Otherwise CodMov is returned as 0, and equal products from different movements merge into
    ' one row with summed quantity.
    If gParNFeMult <> 0 Then
        mySql = mySql & "   StMovItemPed.CodMov , "
    Else
        mySql = mySql & "   0 AS CodMov , "
    End If

    mySql = mySql & "   StMovItemPed.SeqOrdDoc , "
    mySql = mySql & "   StMovItemPed.CodMat, "
    mySql = mySql & "   StMovItemPed.CodMatSeq, "
    mySql = mySql & "   StMovItemPed.CodVar, "
    mySql = mySql & "   StMovItemPed.CodSeqInc , "
    mySql = mySql & "   MAX(stCadPro.CodInt)          as CodInt, "
    mySql = mySql & "   MAX(StTabQtde.DesVar)         as DesVar, "

    If gParFuncNota = 0 Then
        mySql = mySql & "   MAX(StMovItemPed.PerDesc)     as PerDesc, "

        ' When movements merge (gParNFeMult 0 and extra movements present), the unit price is a
        ' weighted average. Example: 2 x 10.00 and 3 x 12.00 give 56.00 / 5 = 11.20. A zero summed
        ' quantity falls back to MAX(VlrUnit) instead of dividing.
        If gParNFeMult <> 0 Or UBound(mnCodMovOrcArr) = 0 Then
            mySql = mySql & "   MAX(StMovItemPed.VlrUnit)     as VlrUnit, "

        Else
            mySql = mySql & "   CASE "
            mySql = mySql & "      WHEN SUM(StMovItemPed.Qtde) > 0 THEN "
            mySql = mySql & "           SUM(StMovItemPed.VlrTotal) / SUM(StMovItemPed.Qtde) "
            mySql = mySql & "      ELSE "
            mySql = mySql & "         MAX(StMovItemPed.VlrUnit) "
            mySql = mySql & "   END AS VlrUnit, "
        End If

        mySql = mySql & "   MAX(StMovItemPed.VlrSemDesc)  as VlrSemDesc, "
        mySql = mySql & "   MAX(StMovItemPed.VlrTabela)   as VlrTabela, "
        mySql = mySql & "   SUM(StMovItemPed.VlrTotal)    as VlrTotal, "
    Else
        ' With gParFuncNota set, all prices come from Preco_Func and no line discount is carried.
        mySql = mySql & "   0                             as PerDesc, "
        mySql = mySql & "   MAX(StCadPro.Preco_Func)      as VlrUnit, "
        mySql = mySql & "   MAX(StCadPro.Preco_Func)      as VlrSemDesc, "
        mySql = mySql & "   MAX(StCadPro.Preco_Func)      as VlrTabela, "
        mySql = mySql & "   SUM(StCadPro.Preco_Func * StMovItemPed.Qtde) as VlrTotal, "
    End If

    mySql = mySql & "   MAX(StMovItemPed.PerNeg)      as PerNeg, "
    mySql = mySql & "   MAX(StMovItemPed.FatorMult)   as FatorMult, "
    mySql = mySql & "   MAX(StMovItemPed.FatorMulPg)  as FatorMulPg, "
    mySql = mySql & "   MAX(StMovItemPed.CodTab)      as CodTab, "
    mySql = mySql & "   MAX(StMovItemPed.DtaValidade) as DtaValidade, "
    mySql = mySql & "   MAX(StMovItemPed.Descricao)   as Descricao, "
    mySql = mySql & "   MAX(stCadPro.CodFam)          as CodFam, "
    mySql = mySql & "   MAX(stCadPro.UN)              as UN, "
    mySql = mySql & "   SUM(stCadPro.PesoUnit)        as PesoUnit, "

    ' Cancellations, returns and CFe-based notes take the tax situation and (types 1 and 2) the
    ' ICMS rate stored on the sale line. Plain notes use the product register and fiscal
    ' classification.
    If FlaTipo = 1 Or FlaTipo = 2 Or FlaTipo = 3 Then
        mySql = mySql & "   MAX(StMovItemPed.SitTrib)         as SitTrib, "
    Else
        mySql = mySql & "   MAX(stCadPro.SitTrib)         as SitTrib, "
    End If

    mySql = mySql & "   SUM(StMovItemPed.Qtde)        as Qtde, "
    mySql = mySql & "   MAX(StMovItemPed.ClasFis)     as ClasFis, "
    mySql = mySql & "   MAX(SysClasFiscal.IndIBPT_NAC) as IndIBPT_NAC, "
    mySql = mySql & "   MAX(SysClasFiscal.IndIBPT_EST) as IndIBPT_EST, "
    mySql = mySql & "   MAX(SysClasFiscal.IndIBPT_IMP) as IndIBPT_IMP, "
    mySql = mySql & "   MAX(SysHistorico.SeqReg)      as SeqHis,  "
    mySql = mySql & "   MAX(SysHistorico.CodHis)      as CodHis, "
    mySql = mySql & "   MAX(SysHistorico.DesHis)      as DesHis, "
    mySql = mySql & "   MAX(StMovItemPed.SeqBudget)   as SeqBdg, "
    mySql = mySql & "   MAX(SysBudget.CodBudget)      as CodBdg, "
    mySql = mySql & "   MAX(SysBudget.DesBudget)      as DesBdg, "
    mySql = mySql & "   MAX(StMovItemPed.SeqCodCta)   as SeqCta, "
    mySql = mySql & "   MAX(SysContaContabil.Codigo)  as CodCta, "
    mySql = mySql & "   MAX(SysContaContabil.Nome)    as DesCta, "
    mySql = mySql & "   MAX(StMovItemPed.SeqCodSubCta)        as SeqSub, "
    mySql = mySql & "   MAX(SysSubContaContabil.CodSubCta)    as CodSub, "
    mySql = mySql & "   MAX(SysSubContaContabil.NomSubCta)    as DesSub, "

    If FlaTipo = 1 Or FlaTipo = 2 Then
        mySql = mySql & "   MAX(StMovItemPed.PerICMS)         AS AliICMS, "
    Else
        mySql = mySql & "   MAX(COALESCE(SysClasFiscal.AliICMS, StCadPro.AliICMS ))         AS AliICMS, "
    End If

    mySql = mySql & "   MAX(COALESCE(StMovItemPed.PerIPI, StCadPro.AliIPI, SysClasFiscal.AliIPI) ) AS AliIPI, "
    mySql = mySql & "   MAX(StMovItemPed.AliPIS) AS AliPIS, "
    mySql = mySql & "   MAX(StMovItemPed.AliCofins) AS AliCofins, "
    mySql = mySql & "   MAX(COALESCE(StMovItemPed.VlrMVA, 0)) AS VlrMVAItem, "
    mySql = mySql & "   MAX(COALESCE(SysClasEst.VlrMVA, SysClasFiscal.VlrMVA)) AS VlrMVA, "
    mySql = mySql & "   MAX(CASE "
    mySql = mySql & "         WHEN StCadPro.FlaServ = 1 THEN 1 "
    mySql = mySql & "         ELSE StMovItemPed.FlaServ"
    mySql = mySql & "       END) as FlaServ "
    If gParNFeMult <> 0 Then
        mySql = mySql & "   ,MAX(stMovPedVenda.VlrOutro) AS VlrOutro "
        mySql = mySql & "   ,MAX(stMovPedVenda.VlrTotal) AS VlrTotalRT "
        ' The correlated count gives each movement's number of main lines. The loop uses it to
        ' reset mQtdItensOrc whenever the movement changes.
        mySql = mySql & "   ,(SELECT "
        mySql = mySql & "        COUNT(*) "
        mySql = mySql & "     FROM "
        mySql = mySql & "        StMovItemPed Y "
        mySql = mySql & "     WHERE "

        If FlaTipo = 2 Then
            mySql = mySql & "        Y.TipMov      = 'DVTP' AND "
        Else
            mySql = mySql & "        Y.TipMov      = '" & MTyp & "' AND "
        End If

        mySql = mySql & "        Y.SeqEmp      = StMovItemPed.SeqEmp AND "
        mySql = mySql & "        Y.CodLoj      = StMovItemPed.CodLoj AND "
        mySql = mySql & "        Y.CodMov      = StMovItemPed.CodMov AND "
        mySql = mySql & "        Y.CodMovSeq   = 0 "
        mySql = mySql & "   )  AS QtdItens "

    End If
    mySql = mySql & "FROM "
    mySql = mySql & "   StMovItemPed "

    If gParNFeMult <> 0 Then
        mySql = mySql & "   LEFT JOIN stMovPedVenda "
        mySql = mySql & "       ON stMovPedVenda.SeqEmp = StMovItemPed.SeqEmp AND "
        mySql = mySql & "          stMovPedVenda.CodLoj = StMovItemPed.CodLoj AND "
        mySql = mySql & "          stMovPedVenda.CodMov = StMovItemPed.CodMov "
    End If

    mySql = mySql & "   LEFT JOIN stCadPro "
    mySql = mySql & "       ON stCadPro.CodPrd = StMovItemPed.CodMat "

    mySql = mySql & "   LEFT JOIN SysClasFiscal "
    mySql = mySql & "       ON SysClasFiscal.CodClas = StMovItemPed.ClasFis "

    mySql = mySql & "   LEFT JOIN SysClasEst "
    mySql = mySql & "       ON SysClasEst.CodClas = StMovItemPed.ClasFis AND "
    ' State-specific MVA is joined on the client UF currently in txtEndUF, with quotes doubled for
    ' the SQL literal.
    mySql = mySql & "          SysClasEst.UF     = '" & Replace(txtEndUF.Text, "'", "''") & "' "

    mySql = mySql & "   LEFT JOIN SysHistorico   "
    mySql = mySql & "       ON SysHistorico.SeqReg = StMovItemPed.SeqHis "

    mySql = mySql & "   LEFT JOIN SysBudget   "
    mySql = mySql & "       ON SysBudget.SeqReg = StMovItemPed.SeqBudget "

    mySql = mySql & "   LEFT JOIN SysContaContabil   "
    mySql = mySql & "       ON SysContaContabil.SeqReg = StMovItemPed.SeqCodCta "

    mySql = mySql & "   LEFT JOIN SysSubContaContabil   "
    mySql = mySql & "       ON SysSubContaContabil.SeqReg = StMovItemPed.SeqCodSubCta "

    mySql = mySql & "   LEFT JOIN StTabQtde "
    mySql = mySql & "       ON "
    mySql = mySql & "          StTabQtde.SeqEmp =  StMovItemPed.SeqEmp AND "
    mySql = mySql & "          StTabQtde.SeqLoj =  StMovItemPed.CodLoj AND "
    mySql = mySql & "          StTabQtde.CodPrd =  StMovItemPed.CodMat AND "
    mySql = mySql & "          StTabQtde.CodVar =  StMovItemPed.CodVar "

    mySql = mySql & "WHERE "

    If FlaTipo = 2 Then
        mySql = mySql & "   StMovItemPed.TipMov = 'DVTP' AND "
    Else
        mySql = mySql & "   StMovItemPed.TipMov = '" & MTyp & "' AND "
    End If

    mySql = mySql & "   StMovItemPed.SeqEmp = " & Str(vSeqEmpOrc) & " AND "
    mySql = mySql & "   StMovItemPed.CodLoj = " & Str(vCodLojOrc) & " AND "

    mySql = mySql & "   ( "
    mySql = mySql & "         StMovItemPed.CodMov = " & Str(mCodOrc) & " "

    For mni = 0 To UBound(mnCodMovOrcArr) - 1
        mySql = mySql & "     OR StMovItemPed.CodMov      = " & Trim(mnCodMovOrcArr(mni)) & " "
    Next

    mySql = mySql & "   ) AND "

    '   Aqui está pegando só os materiais, os acessórios ficam juntos com os seus matérias
    mySql = mySql & "   StMovItemPed.CodMovSeq   = 0 AND "
    ' The first part excludes the gParCodigoMaterialNovo code and the second part takes only that
    ' code, so no line appears in both. UNION without ALL still drops rows that are identical in
    ' every column.
    mySql = mySql & "   StMovItemPed.CodMat <> '" & Replace(Trim(gParCodigoMaterialNovo), "'", "''") & "' "
    mySql = mySql & "GROUP BY "
    If gParNFeMult <> 0 Then
        mySql = mySql & "   StMovItemPed.SeqEmp , "
        mySql = mySql & "   StMovItemPed.CodLoj , "
        mySql = mySql & "   StMovItemPed.CodMov , "
    End If
    mySql = mySql & "   StMovItemPed.SeqOrdDoc , "
    mySql = mySql & "   StMovItemPed.CodMat, "
    mySql = mySql & "   StMovItemPed.CodMatSeq, "
    mySql = mySql & "   StMovItemPed.CodVar, "
    mySql = mySql & "   StMovItemPed.CodSeqInc "
    mySql = mySql & ""
    mySql = mySql & "UNION "
    mySql = mySql & ""
    mySql = mySql & "SELECT "

    If gParNFeMult <> 0 Then
        mySql = mySql & "   StMovItemPed.CodMov , "
    Else
        mySql = mySql & "   0 AS CodMov , "
    End If

    mySql = mySql & "   StMovItemPed.SeqOrdDoc , "
    mySql = mySql & "   StMovItemPed.CodMat , "
    mySql = mySql & "   StMovItemPed.CodMatSeq, "
    mySql = mySql & "   StMovItemPed.CodVar , "
    mySql = mySql & "   StMovItemPed.CodSeqInc , "
    mySql = mySql & "   StMovItemPed.CodMat       as CodInt, "
    mySql = mySql & "   ''                        as DesVar, "
    mySql = mySql & "   StMovItemPed.PerDesc      as PerDesc, "
    mySql = mySql & "   StMovItemPed.VlrUnit      as VlrUnit, "
    mySql = mySql & "   StMovItemPed.VlrSemDesc   as VlrSemDesc, "
    mySql = mySql & "   StMovItemPed.VlrUnit      as VlrTabela, "
    mySql = mySql & "   StMovItemPed.VlrTotal     as VlrTotal, "
    mySql = mySql & "   100                       as PerNeg, "
    mySql = mySql & "   0                         as FatorMult, "
    mySql = mySql & "   1                         as FatorMulPg, "
    mySql = mySql & "   0                         as CodTab, "
    ' The second part supplies fixed values: PerNeg 100, FatorMulPg 1, PesoUnit 0, empty SitTrib
    ' and CodFam, and today as validity.
    mySql = mySql & "   getdate()                 as DtaValidade, "
    mySql = mySql & "   StMovItemPed.Descricao    as Descricao, "
    mySql = mySql & "   ''                        as CodFam, "
    mySql = mySql & "   StMovItemPed.UN           as UN, "
    mySql = mySql & "   0                         as PesoUnit, "
    mySql = mySql & "   ''                        as SitTrib, "
    mySql = mySql & "   StMovItemPed.Qtde         as Qtde, "
    mySql = mySql & "   StMovItemPed.ClasFis      as ClasFis, "
    mySql = mySql & "   SysClasFiscal.IndIBPT_NAC as IndIBPT_NAC, "
    mySql = mySql & "   SysClasFiscal.IndIBPT_EST as IndIBPT_EST, "
    mySql = mySql & "   SysClasFiscal.IndIBPT_IMP as IndIBPT_IMP, "
    mySql = mySql & "   StMovItemPed.SeqHis       as SeqHis, "
    mySql = mySql & "   SysHistorico.CodHis       as CodHis, "
    mySql = mySql & "   SysHistorico.DesHis       as DesHis, "
    mySql = mySql & "   StMovItemPed.SeqBudget    as SeqBdg, "
    mySql = mySql & "   SysBudget.CodBudget       as CodBdg, "
    mySql = mySql & "   SysBudget.DesBudget       as DesBdg, "
    mySql = mySql & "   StMovItemPed.SeqCodCta    as SeqCta, "
    mySql = mySql & "   SysContaContabil.Codigo   as CodCta, "
    mySql = mySql & "   SysContaContabil.Nome     as DesCta, "
    mySql = mySql & "   StMovItemPed.SeqCodSubCta as SeqSub, "
    mySql = mySql & "   SysSubContaContabil.CodSubCta as CodSub, "
    mySql = mySql & "   SysSubContaContabil.NomSubCta as DesSub, "


    If FlaTipo = 1 Or FlaTipo = 2 Then
        mySql = mySql & "   StMovItemPed.PerICMS  AS AliICMS, "
    Else
        ' A NULL AliICMS for plain and CFe-based notes makes the loop set AliICMSItem to -1, so
        ' the rate then comes from the CFOP entry.
        mySql = mySql & "   NULL                  AS AliICMS, "
    End If


    mySql = mySql & "   StMovItemPed.PerIPI       AS AliIPI, "
    mySql = mySql & "   StMovItemPed.AliPIS       AS AliPIS, "
    mySql = mySql & "   StMovItemPed.AliCofins    AS AliCofins, "
    mySql = mySql & "   COALESCE(StMovItemPed.VlrMVA, 0) AS VlrMVAItem, "
    mySql = mySql & "   NULL AS VlrMVA, "
    mySql = mySql & "   StMovItemPed.FlaServ      AS FlaServ "

    If gParNFeMult <> 0 Then
        mySql = mySql & "   ,stMovPedVenda.VlrOutro AS VlrOutro "
        mySql = mySql & "   ,stMovPedVenda.VlrTotal AS VlrTotalRT "
        mySql = mySql & "   ,(SELECT "
        mySql = mySql & "        COUNT(*) "
        mySql = mySql & "     FROM "
        mySql = mySql & "        StMovItemPed Y "
        mySql = mySql & "     WHERE "

        If FlaTipo = 2 Then
            mySql = mySql & "        Y.TipMov      = 'DVTP' AND "
        Else
            mySql = mySql & "        Y.TipMov      = '" & MTyp & "' AND "
        End If

        mySql = mySql & "        Y.SeqEmp      = StMovItemPed.SeqEmp AND "
        mySql = mySql & "        Y.CodLoj      = StMovItemPed.CodLoj AND "
        mySql = mySql & "        Y.CodMov      = StMovItemPed.CodMov AND "
        mySql = mySql & "        Y.CodMovSeq   = 0 "
        mySql = mySql & "   )  AS QtdItens "
    End If
    mySql = mySql & "FROM "
    mySql = mySql & "   StMovItemPed "

    If gParNFeMult <> 0 Then
        mySql = mySql & "   LEFT JOIN stMovPedVenda "
        mySql = mySql & "       ON stMovPedVenda.SeqEmp = StMovItemPed.SeqEmp AND "
        mySql = mySql & "          stMovPedVenda.CodLoj = StMovItemPed.CodLoj AND "
        mySql = mySql & "          stMovPedVenda.CodMov = StMovItemPed.CodMov "
    End If

    mySql = mySql & "   LEFT JOIN SysHistorico   "
    mySql = mySql & "     ON SysHistorico.SeqReg = StMovItemPed.SeqHis "

    mySql = mySql & "   LEFT JOIN SysBudget   "
    mySql = mySql & "     ON SysBudget.SeqReg = StMovItemPed.SeqBudget "

    mySql = mySql & "   LEFT JOIN SysContaContabil   "
    mySql = mySql & "     ON SysContaContabil.SeqReg = StMovItemPed.SeqCodCta "

    mySql = mySql & "   LEFT JOIN SysSubContaContabil   "
    mySql = mySql & "     ON SysSubContaContabil.SeqReg = StMovItemPed.SeqCodSubCta "

    mySql = mySql & "   LEFT JOIN SysEstado "
    mySql = mySql & "     ON SysEstado.UF = '" & Replace(txtEndUF.Text, "'", "''") & "'  "

    mySql = mySql & "   LEFT JOIN SysClasFiscal "
    mySql = mySql & "       ON SysClasFiscal.CodClas = StMovItemPed.ClasFis "

    mySql = mySql & "WHERE "

    If FlaTipo = 2 Then
        mySql = mySql & "   StMovItemPed.TipMov = 'DVTP' AND "
    Else
        mySql = mySql & "   StMovItemPed.TipMov = '" & MTyp & "' AND "
    End If

    mySql = mySql & "   StMovItemPed.SeqEmp = " & Str(vSeqEmpOrc) & " AND "
    mySql = mySql & "   StMovItemPed.CodLoj = " & Str(vCodLojOrc) & " AND "

    mySql = mySql & "   ( "
    mySql = mySql & "         StMovItemPed.CodMov = " & Str(mCodOrc) & " "

    For mni = 0 To UBound(mnCodMovOrcArr) - 1
        mySql = mySql & "     OR StMovItemPed.CodMov      = " & Trim(mnCodMovOrcArr(mni)) & " "
    Next

    mySql = mySql & "   ) AND "

    '   Aqui está pegando só os materiais, os acessórios ficam juntos com os seus matérias
    mySql = mySql & "   StMovItemPed.CodMovSeq   = 0 AND "
    mySql = mySql & "   StMovItemPed.CodMat = '" & Replace(Trim(gParCodigoMaterialNovo), "'", "''") & "' "
    ' ORDER BY applies to the whole union. With gParNFeMult, CodMov comes first, so each
    ' movement's rows are contiguous, as the loop's movement-change reset requires.
    mySql = mySql & "ORDER BY "
    If gParNFeMult <> 0 Then
        mySql = mySql & "   StMovItemPed.CodMov , "
    End If
    mySql = mySql & "   StMovItemPed.SeqOrdDoc, "
    mySql = mySql & "   StMovItemPed.CodMat , "
    mySql = mySql & "   StMovItemPed.CodVar  "

    Dim mTb As New DataTable

    gSubOpenSnapshot(cnn, mySql, mTb)

    ' The grid is hidden while it is rebuilt, and shown again near the end unless a complement or
    ' adjustment flag is set.
    sprItens.Visible = 0 'False
    sprItens.Rows.Clear()

    ' mNotaItem is rebuilt from scratch. After each added row it is resized to Rows.Count, so it
    ' keeps one slot more than the rows filled and index mi matches grid row mi.
    ReDim mNotaItem(0)

    Dim mCodMovAtu As Integer
    Dim mTotVlrOut As Decimal

    Dim mnTotPag As Decimal

    mCT = 0

    Dim mnIndice As Integer

    mnIndice = 0
    For mi = 0 To (mTb.Rows.Count - 1)

        mCT = mCT + 1

        ' Only with gParNFeMult: when CodMov differs from the previous row, the last-item counter,
        ' the spread accumulator, the line count, the "outros" amount and the merchandise total
        ' switch to the new movement. mCodMovAtu starts at 0, so the first nonzero CodMov triggers
        ' it.
        If (mCodMovAtu <> gFunMostraTbl(mTb.Rows(mi)("CodMov"), 0) And (gParNFeMult <> 0)) Then
            mCT = 1
            mTotVlrOut = 0
            mQtdItensOrc = gFunMostraTbl(mTb.Rows(mi)("QtdItens"), 0)
            mnDescIns = gFunMostraTbl(mTb.Rows(mi)("VlrOutro"), 0) * mnEtapaAtualOrcamento
            mnVlrTotMerc = gFunMostraTbl(mTb.Rows(mi)("VlrTotalRT"), 0) * mnEtapaAtualOrcamento
            mCodMovAtu = gFunMostraTbl(mTb.Rows(mi)("CodMov"), 0)

        End If


        sprItens.Rows.Add()
        ' The row header shows a 1-based number: the first added row is labelled "1".
        sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)

        ReDim Preserve mNotaItem(sprItens.Rows.Count)


        mNotaItem(mi).CodPrd = gFunMostraTbl(mTb.Rows(mi)("CodMat"), "")
        mNotaItem(mi).CodVar = gFunMostraTbl(mTb.Rows(mi)("CodVar"), "")

        ' With gParNFeMult, CodMatSeq carries the source CodMov instead of the stored sequence, so
        ' each item stays tied to its movement.
        If gParNFeMult <> 0 Then
            mNotaItem(mi).CodMatSeq = gFunMostraTbl(mTb.Rows(mi)("CodMov"), 0)
        Else
            mNotaItem(mi).CodMatSeq = gFunMostraTbl(mTb.Rows(mi)("CodMatSeq"), 0)
        End If

        If FlaTipo = 1 Or FlaTipo = 2 Then
            ' Cancellations and returns append each internal code to the reference text. Items A1
            ' and B2 give "(A1 , B2 , " before the final trim.
            mObsRef = mObsRef & Trim(gFunMostraTbl(mTb.Rows(mi)("CodInt"), "")) & " , "
        End If

        mNotaItem(mi).CodInt = gFunMostraTbl(mTb.Rows(mi)("CodInt"), "")
        mNotaItem(mi).CodSeqInc = gFunMostraTbl(mTb.Rows(mi)("CodSeqInc"), 0)
        ' The code column shows the internal code when gParCodMatInt is set, and the trimmed
        ' product code otherwise.
        If gParCodMatInt <> 0 Then
            sprItens(0, mi).Value = mNotaItem(mi).CodInt
        Else
            sprItens(0, mi).Value = Trim(mNotaItem(mi).CodPrd)
        End If
        sprItens(1, mi).Value = gFunMostraTbl(mTb.Rows(mi)("DESCRICAO"), "")
        mNotaItem(mi).Descricao = gFunMostraTbl(mTb.Rows(mi)("DESCRICAO"), "")
        sprItens(5, mi).Value = gFunMostraTbl(mTb.Rows(mi)("UN"), "")

        Dim mDecPrecoN As Integer

        ' gFunCheckDec decides the decimals for the quantity. 0 gives a whole-number format, and 2
        ' gives the pattern "0.00", so 5 shows as "5.00".
        mDecPrecoN = gFunCheckDec(gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0), 4, Val(gParQtdCasaDec))

        If mDecPrecoN = 0 Then
            sprItens(6, mi).Value = Format(gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0), "0")

        Else

            sprItens(6, mi).Value = Format(gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0), "0." & (New String("0", mDecPrecoN)))

        End If

        sprItens(8, mi).Value = Format(gFunMostraTbl(mTb.Rows(mi)("PerDesc"), 0), "0.00")
        ' Adds the PesoUnit column as returned. For grouped rows that is a sum of product unit
        ' weights, not weight times quantity.
        mnPesoTotal = mnPesoTotal + gFunMostraTbl(mTb.Rows(mi)("PesoUnit"), 0)

        sprItens(2, mi).Value = gFunMostraTbl(mTb.Rows(mi)("ClasFis"), "")
        mNotaItem(mi).ClasFis = gFunMostraTbl(mTb.Rows(mi)("ClasFis"), "")
        mNotaItem(mi).IndIBPT_NAC = gFunMostraTbl(mTb.Rows(mi)("IndIBPT_NAC"), 0)
        mNotaItem(mi).IndIBPT_EST = gFunMostraTbl(mTb.Rows(mi)("IndIBPT_EST"), 0)
        mNotaItem(mi).IndIBPT_IMP = gFunMostraTbl(mTb.Rows(mi)("IndIBPT_IMP"), 0)

        mNotaItem(mi).Un = gFunMostraTbl(mTb.Rows(mi)("UN"), "")
        mNotaItem(mi).Qtde = gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0)

        ' A zero table price falls back to the price before discount.
        If gFunMostraTbl(mTb.Rows(mi)("VlrTabela"), 0) = 0 Then
            mNotaItem(mi).VlrTabela = gFunMostraTbl(mTb.Rows(mi)("VlrSemDesc"), 0) * mnEtapaAtualOrcamento
        Else
            mNotaItem(mi).VlrTabela = gFunMostraTbl(mTb.Rows(mi)("VlrTabela"), 0) * mnEtapaAtualOrcamento
        End If

        mNotaItem(mi).VlrSemDesc = gFunMostraTbl(mTb.Rows(mi)("VlrSemDesc"), 0) * mnEtapaAtualOrcamento

        mNotaItem(mi).PerNeg = 100

        mNotaItem(mi).CodFam = gFunMostraTbl(mTb.Rows(mi)("CodFam"), "")
        mNotaItem(mi).FlaServ = gFunMostraTbl(mTb.Rows(mi)("FlaServ"), 0)
        mNotaItem(mi).PerDesc = gFunMostraTbl(mTb.Rows(mi)("PerDesc"), 0)

        'TESTE PARA ANALISE dos itens calculados a partir dos Parâmetros em que na Substituição Do iCMS foi colocado OSN porém na tabela de Substiuição existem itens a 00%, 20%, preenchidos errados
        'era preciso tratar para que estivesse corretamente com OSN. recentemente havia apenas a condição que ITENS COM VALOR DE ALIQUOTA = 0 PODIAM CONSIDERAR QUE NÃO EXISTIA SUBSTITUIÇÃM TRIBUTÁRIA
        ' agora pode existir item com aliquota = 0% mas ter instado uma aliquota normalmente OSN que está errado e deve ser tratado abaixo

        If gFunMostraTbl(mTb.Rows(mi)("VlrMVAItem"), 0) <> 0 And (Not (gParSTConsumidor) And (cboModoVenda.SelectedIndex = 1)) Then
            ' When the line has its own MVA, gParSTConsumidor is off and sale mode index 1 is
            ' selected, a CST reported as "00" becomes "10". For three-character codes the first
            ' character is kept, so "200" becomes "210"; two-character codes become plain "10".
            ' Other CSTs pass unchanged.
            If mFunGetCST(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = "00" Then
                If Len(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = 3 Then
                    '10 OSN 10/07/2019 TEVE QUE MUDAR POIS VARIAS ROTINAS MONTAVAM O CST 60 fixo como se o iCMS fosse por ST EM TODAS AS Partes do sistema, IsSo DEVE SER REVISTO EM MUITAS Partes do SISTEMA AFETADAS
                    mNotaItem(mi).SitTrib = Mid(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), ""), 1, 1) & "10"
                Else
                    mNotaItem(mi).SitTrib = "10"
                End If
            Else
                mNotaItem(mi).SitTrib = gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")
            End If
        ElseIf gParCalcSubstTrib <> 0 Then
            ' With gParCalcSubstTrib set, the reverse applies: a CST reported as "10" becomes
            ' "00", keeping the first character of three-character codes.
            If mFunGetCST(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = "10" Then
                If Len(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = 3 Then
                    mNotaItem(mi).SitTrib = Mid(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), ""), 1, 1) & "00"
                Else
                    mNotaItem(mi).SitTrib = "00"
                End If
            Else
                mNotaItem(mi).SitTrib = gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")
            End If
        Else
            ' Otherwise the classification MVA decides: nonzero turns "00" into "10", zero turns
            ' "10" into "00", and other values pass unchanged.
            If gFunMostraTbl(mTb.Rows(mi)("VlrMVA"), 0) <> 0 Then
                If mFunGetCST(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = "00" Then
                    If Len(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = 3 Then
                        mNotaItem(mi).SitTrib = Mid(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), ""), 1, 1) & "10"
                    Else
                        mNotaItem(mi).SitTrib = "10"
                    End If
                Else
                    mNotaItem(mi).SitTrib = gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")
                End If
            Else
                If mFunGetCST(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = "10" Then
                    If Len(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")) = 3 Then
                        mNotaItem(mi).SitTrib = Mid(gFunMostraTbl(mTb.Rows(mi)("SitTrib"), ""), 1, 1) & "00"
                    Else
                        mNotaItem(mi).SitTrib = "00"
                    End If
                Else
                    mNotaItem(mi).SitTrib = gFunMostraTbl(mTb.Rows(mi)("SitTrib"), "")
                End If
            End If
        End If

        '   Essa procedure foi feita para empresas que tem através de duas Razões Sociais 
        '   ( NORMAL E EMPRESA DO SIMPLES ), aí se esta escolhendo a emrpesa do simples e o cliente 
        '   for normal tem que ver isso e acertar o CST para refletir isso na Nota
        If gParMulEmpresaNFe = 1 And mnFlaSN Then
            ' When the issuing company is the simplified-regime one (gParMulEmpresaNFe 1 with
            ' mnFlaSN), the whole value is replaced by "1101" for CST "00" and "1201" for anything
            ' else.
            If mFunGetCST(mNotaItem(mi).SitTrib) = "00" Then
                mNotaItem(mi).SitTrib = "1101"
            Else
                mNotaItem(mi).SitTrib = "1201"
            End If
        Else
            ' For a normal-regime issuer, simplified-regime codes are mapped back with their first
            ' character kept. "500" becomes "60", "101"-"103" become "00", and "201"-"203" become
            ' "10". A value starting with "0" whose code is "102" ends as "000".
            If Not mnFlaSN Then


                '   Essa procedure foi feita para empresas que tem através de duas Razões Sociais 
                '   ( NORMAL E EMPRESA DO SIMPLES ), aí se esta escolhendo a emrpesa do NORMAL e o cliente 
                '   for do simples tem que ver isso e acertar o CST ( de 500 para 60 mantendo o CSOSN )
                If mFunGetCST(mNotaItem(mi).SitTrib) = "500" Then
                    mNotaItem(mi).SitTrib = Mid(mNotaItem(mi).SitTrib, 1, 1) & "60"
                ElseIf mFunGetCST(mNotaItem(mi).SitTrib) = "101" Or mFunGetCST(mNotaItem(mi).SitTrib) = "102" Or mFunGetCST(mNotaItem(mi).SitTrib) = "103" Then
                    mNotaItem(mi).SitTrib = Mid(mNotaItem(mi).SitTrib, 1, 1) & "00"
                ElseIf mFunGetCST(mNotaItem(mi).SitTrib) = "201" Or mFunGetCST(mNotaItem(mi).SitTrib) = "202" Or mFunGetCST(mNotaItem(mi).SitTrib) = "203" Then
                    mNotaItem(mi).SitTrib = Mid(mNotaItem(mi).SitTrib, 1, 1) & "10"
                End If

            End If
        End If

        ' mCodSit holds the CST after all the adjustments above and is the key for the CFOP
        ' searches below.
        mCodSit = mFunGetCST(mNotaItem(mi).SitTrib)

        ' The second search argument depends on the note type, on whether the issuer state msUF
        ' differs from a non-empty client state, and, for types 1 and 2, on whether the CST is
        ' "60" or "500". Plain notes search with an empty code.
        If FlaTipo = 1 Or FlaTipo = 2 Then
            If msUF <> txtEndUF.Text And txtEndUF.Text <> "" Then
                If mFunGetCST(mNotaItem(mi).SitTrib) = "60" Or mFunGetCST(mNotaItem(mi).SitTrib) = "500" Then

                    mSeekCFO = CFO_mFunSeek(mCodSit, "241101")
                Else
                    mSeekCFO = CFO_mFunSeek(mCodSit, "220201")
                End If
            Else
                If mFunGetCST(mNotaItem(mi).SitTrib) = "60" Or mFunGetCST(mNotaItem(mi).SitTrib) = "500" Then
                    mSeekCFO = CFO_mFunSeek(mCodSit, "141101")
                Else
                    mSeekCFO = CFO_mFunSeek(mCodSit, "120201")
                End If
            End If
        ElseIf FlaTipo = 3 Then
            If msUF <> txtEndUF.Text And txtEndUF.Text <> "" Then
                mSeekCFO = CFO_mFunSeek(mCodSit, "692901")
            Else
                mSeekCFO = CFO_mFunSeek(mCodSit, "592901")
            End If

        Else

            mSeekCFO = CFO_mFunSeek(mCodSit, "")

        End If

        ' -1 means no CFOP entry was found. CFO_mFunPreencheItem then fills the item (including
        ' CodCfo), and the search is repeated with that code. mSeekCFO may still be -1, so every
        ' later read of msCodCFOP checks it first.
        If mSeekCFO = -1 Then
            CFO_mFunPreencheItem(mi)
            mSeekCFO = CFO_mFunSeek(mCodSit, mNotaItem(mi).CodCfo)
        Else

            mNotaItem(mi).CodCfo = msCodCFOP(mSeekCFO).CodCFOP
        End If
        sprItens(3, mi).Value = mNotaItem(mi).SitTrib

        sprItens(4, mi).Value = mNotaItem(mi).CodCfo

        ' Line total is unit price times quantity. Only the first row also carries mnValFin, so
        ' the whole financing charge lands there: 10.00 x 3 plus 5.00 gives 35.00 on row 0.
        If mi = 0 Then
            mnTotPag = _
                ((gFunMostraTbl(mTb.Rows(mi)("VlrUnit"), 0) * mnEtapaAtualOrcamento) _
                * gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0)) + mnValFin
        Else
            mnTotPag = _
                ((gFunMostraTbl(mTb.Rows(mi)("VlrUnit"), 0) * mnEtapaAtualOrcamento) _
                 * gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0))
        End If

        ' The header discount is spread in proportion to each line. A discount of 10 on
        ' merchandise of 200 takes 2.50 from a 50.00 line, leaving 47.50. A zero merchandise total
        ' spreads nothing, and with gParNaoRatDesc set the discount goes whole into txtVlrDesc
        ' instead.
        If mnValDesc <> 0 And gParNaoRatDesc = 0 Then
            If mnVlrMerc = 0 Then
                mnValDescItem = 0
            Else
                mnValDescItem = (CDec(mnValDesc / mnVlrMerc)) * mnTotPag
                mnTotPag = Math.Round(mnTotPag - mnValDescItem, gParVenCasaDec)
            End If
        Else
            mnValDescItem = 0
        End If

        If (mnValDesc <> 0) And (gParNaoRatDesc <> 0) Then
            txtVlrDesc.Value = mnValDesc
        End If

        ' The unit price is derived back from the total and rounded, then the total is rebuilt
        ' from it. 47.50 / 3 at two decimals gives 15.83 and a total of 47.49. A zero quantity
        ' keeps the rounded total as the unit price.
        If gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0) <> 0 Then
            mnVlrVdL = Math.Round(mnTotPag / gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0), gParMatCasaDecVend)
            mnTotPag = mnVlrVdL * gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0)
        Else
            mnVlrVdL = Math.Round(mnTotPag, gParMatCasaDecVend)
        End If

        ' "Outros" is spread by value share, per unit rounded to cents, and the running amount is
        ' kept in mTotVlrOut. For 10.00 over 100.00 of goods, a 40.00 line (4 units) gets 1.00 per
        ' unit and adds 4.00. The last line (mCT = mQtdItensOrc) takes the remaining 6.00 divided
        ' by its quantity, so the shares add up to the whole amount.
        If mnDescIns > 0 Then
            If mCT = mQtdItensOrc Then
                mValOut = mnDescIns - mTotVlrOut
                If gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0) = 0 Then
                    mValOut = Math.Round(mValOut, 2)
                Else
                    mValOut = Math.Round(CDec(CDec(mValOut) / gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0)), 2)
                End If
            Else
                mValOut = (mnDescIns * (mnVlrVdL * gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0))) / mnVlrTotMerc

                If gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0) = 0 Then
                    mValOut = Math.Round(mValOut, 2)
                Else
                    mValOut = Math.Round(mValOut / gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0), 2)
                End If


                mTotVlrOut = CDec(mTotVlrOut + (mValOut * gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0)))
            End If

            mnVlrVdL = mnVlrVdL + mValOut
            mnTotPag = mnVlrVdL * gFunMostraTbl(mTb.Rows(mi)("Qtde"), 0)
        End If

        ' Display decimals for the unit price come from gFunCheckDec applied to the final unit
        ' value.
        mDecPrecoN = gFunCheckDec(mnVlrVdL, mColICM, Val(gParMatCasaDecVend))


        sprItens(7, mi).Value = Format(mnVlrVdL, "0." & New String("0", mDecPrecoN))

        ' The line total is rounded to cents before formatting with gParVenCasaDec places, and the
        ' stored VlrTotal uses the same two-decimal rounding.
        sprItens(9, mi).Value = Format(Math.Round(mnTotPag, 2), "0." & New String("0", Val(gParVenCasaDec)))


        mNotaItem(mi).VlrVenda = mnVlrVdL
        mNotaItem(mi).VlrTotal = Math.Round(mnTotPag, 2)

        If mSeekCFO > -1 Then
            mNotaItem(mi).AliICMSCreSN = msCodCFOP(mSeekCFO).AliICMSCreSN
        End If

        ' The item rate is resolved in three ways. A NULL column gives -1, meaning the CFOP rate
        ' is used. A nonzero rate is kept. A zero rate becomes 0 when mFunTemIcms says the item
        ' has no ICMS, and -1 when it has.
        If VarType(mTb.Rows(mi)("AliICMS")) = vbNull Then
            mNotaItem(mi).AliICMSItem = -1
        Else
            If gFunMostraTbl(mTb.Rows(mi)("AliICMS"), 0) <> 0 Then
                mNotaItem(mi).AliICMSItem = gFunMostraTbl(mTb.Rows(mi)("AliICMS"), 0)
            Else
                If Not mFunTemIcms(mi) Then
                    mNotaItem(mi).AliICMSItem = 0
                Else
                    mNotaItem(mi).AliICMSItem = -1
                End If
            End If

        End If

        ' With -1, an interstate sale whose SitTrib starts with "1" is set to 4, and any other
        ' sale takes the CFOP's outgoing rate when an entry was found. Otherwise the lower of item
        ' and CFOP rates wins: item 18 with CFOP 12 gives 12, and item 7 gives 7.
        If mNotaItem(mi).AliICMSItem = -1 Then
            If msUF <> txtEndUF.Text And Mid(mNotaItem(mi).SitTrib, 1, 1) = "1" Then
                mNotaItem(mi).AliICMS = 4
            Else
                If mSeekCFO > -1 Then
                    mNotaItem(mi).AliICMS = msCodCFOP(mSeekCFO).AliICMSOut
                End If
            End If
        Else
            If mSeekCFO > -1 AndAlso msCodCFOP(mSeekCFO).AliICMSOut < mNotaItem(mi).AliICMSItem Then
                mNotaItem(mi).AliICMS = msCodCFOP(mSeekCFO).AliICMSOut
            Else
                mNotaItem(mi).AliICMS = mNotaItem(mi).AliICMSItem
            End If
        End If

        ' A line MVA of zero falls back to the classification MVA when mFunTemST reports
        ' substitution. Otherwise -1 is stored, which the grid shows as an empty IVA cell.
        If gFunMostraTbl(mTb.Rows(mi)("VlrMVAItem"), 0) = 0 Then
            If mFunTemST(mi) Then
                mNotaItem(mi).FlaMVAPro = True
                mNotaItem(mi).VlrMVA = gFunMostraTbl(mTb.Rows(mi)("VlrMVA"), 0)
            Else
                mNotaItem(mi).FlaMVAPro = False
                mNotaItem(mi).VlrMVA = -1
            End If
        Else
            mNotaItem(mi).FlaMVAPro = True
            mNotaItem(mi).VlrMVA = gFunMostraTbl(mTb.Rows(mi)("VlrMVAItem"), 0)
        End If

        ' The simplified-regime issuer zeroes IPI, PIS and COFINS. CFe-based notes zero IPI and
        ' store -1 for PIS and COFINS. All other cases take the rates from the query.
        If gParMulEmpresaNFe = 1 And mnFlaSN Then
            mNotaItem(mi).AliIPI = 0
            mNotaItem(mi).AliPIS = 0
            mNotaItem(mi).AliCOFINS = 0

        Else

            If FlaTipo = 3 Then
                mNotaItem(mi).AliIPI = 0
                mNotaItem(mi).AliPIS = -1
                mNotaItem(mi).AliCOFINS = -1
            Else
                mNotaItem(mi).AliIPI = gFunMostraTbl(mTb.Rows(mi)("AliIPI"), 0)
                mNotaItem(mi).AliPIS = gFunMostraTbl(mTb.Rows(mi)("AliPIS"), 0)
                mNotaItem(mi).AliCOFINS = gFunMostraTbl(mTb.Rows(mi)("AliCOFINS"), 0)
            End If

        End If

        mNotaItem(mi).PesoLiq = gFunMostraTbl(mTb.Rows(mi)("PesoUnit"), 0)

        mNotaItem(mi).SeqHis = gFunMostraTbl(mTb.Rows(mi)("SeqHis"), 0)
        mNotaItem(mi).CodHis = gFunMostraTbl(mTb.Rows(mi)("CodHis"), "")
        mNotaItem(mi).DesHis = gFunMostraTbl(mTb.Rows(mi)("DesHis"), "")

        mNotaItem(mi).SeqBdg = gFunMostraTbl(mTb.Rows(mi)("SeqBdg"), 0)
        mNotaItem(mi).CodBdg = gFunMostraTbl(mTb.Rows(mi)("CodBdg"), "")
        mNotaItem(mi).DesBdg = gFunMostraTbl(mTb.Rows(mi)("DesBdg"), "")

        mNotaItem(mi).SeqCtb = gFunMostraTbl(mTb.Rows(mi)("SeqCta"), 0)
        mNotaItem(mi).CodCtb = gFunMostraTbl(mTb.Rows(mi)("CodCta"), "")
        mNotaItem(mi).DesCtb = gFunMostraTbl(mTb.Rows(mi)("DesCta"), "")

        mNotaItem(mi).SeqSub = gFunMostraTbl(mTb.Rows(mi)("SeqSub"), 0)
        mNotaItem(mi).CodSub = gFunMostraTbl(mTb.Rows(mi)("CodSub"), "")
        mNotaItem(mi).DesSub = gFunMostraTbl(mTb.Rows(mi)("DesSub"), "")

        ' Goods (FlaServ 0) show black with their tax columns filled. Services show navy with
        ' every tax column zeroed and the IVA cell blank.
        If mNotaItem(mi).FlaServ = 0 Then

            sprItens.Rows(mi).DefaultCellStyle.ForeColor = Color.Black

            If mFunTemIcms(mi) Then
                ' Cells that apply to the item keep the grid's default background, and the others
                ' get the Control color.
                sprItens(mColICM, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(mColICM, mi).Style.BackColor = SystemColors.Control
            End If


            ' ICMS rate decimals follow gParICMCasaDec: 0 shows a whole number, and 2 gives
            ' "0.00".
            If gParICMCasaDec = 0 Then
                sprItens(mColICM, mi).Value = Format(mNotaItem(mi).AliICMS, "0")
            Else
                sprItens(mColICM, mi).Value = Format(mNotaItem(mi).AliICMS, "0." & New String("0", gParICMCasaDec))
            End If


            sprItens(mColIPI, mi).Value = (Format(mNotaItem(mi).AliIPI, "0.00"))
            sprItens(mColBAS, mi).Value = (Format(mNotaItem(mi).VlrBase, "0.00"))
            sprItens(mColVlrICMS, mi).Value = (Format(mNotaItem(mi).VlrICms, "0.00"))
            sprItens(mColIDS, mi).Value = (Format(mNotaItem(mi).VlrICMSDeson, "0.00"))

            '   Se o item alterar a Base de Icms Então muda a cor
            If mNotaItem(mi).FlaBasAlt = 1 Then
                ' A value flagged as altered (flag equal to 1) is shown in italic Arial 8.25 on
                ' the default background; otherwise the default font on the Control background.
                ' The same pattern repeats for the ICMS total, the ST base and total, and both
                ' state rate columns.
                sprItens(mColBAS, mi).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens(mColBAS, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(mColBAS, mi).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColBAS, mi).Style.BackColor = SystemColors.Control
            End If

            '   Se o item alterar o Total Icms Então muda a cor
            If mNotaItem(mi).FlaICMSAlt = 1 Then
                sprItens(mColVlrICMS, mi).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens(mColVlrICMS, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(mColVlrICMS, mi).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColVlrICMS, mi).Style.BackColor = SystemColors.Control
            End If

            ' The -1 marker from the MVA step becomes an empty cell with the Control background.
            If mNotaItem(mi).VlrMVA = -1 Then
                sprItens(mColIVA, mi).Value = ""
                sprItens(mColIVA, mi).Style.BackColor = SystemColors.Control
            Else
                sprItens(mColIVA, mi).Value = Format(mNotaItem(mi).VlrMVA, "0.00")
                sprItens(mColIVA, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            End If

            sprItens(16, mi).Value = Format(mNotaItem(mi).AliICMSOut, "0.00")
            sprItens(mColIra, mi).Value = Format(mNotaItem(mi).AliICMSEst, "0.00")

            sprItens(mColBasST, mi).Value = Format(mNotaItem(mi).VlrBaseSub, "0.00")
            sprItens(mColICMST, mi).Value = Format(mNotaItem(mi).VlrIcmsSub, "0.00")

            '   Se o item alterar a Base de Icms Então muda a cor
            If mNotaItem(mi).FlaBasSTAlt = 1 Then
                sprItens(mColBasST, mi).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens(mColBasST, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(mColBasST, mi).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColBasST, mi).Style.BackColor = SystemColors.Control
            End If

            '   Se o item alterar o Total Icms Então muda a cor
            If mNotaItem(mi).FlaICMSSTAlt = 1 Then
                sprItens(mColICMST, mi).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens(mColICMST, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(mColICMST, mi).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColICMST, mi).Style.BackColor = SystemColors.Control
            End If

            '   Se o item alterar o Total Icms Então muda a cor
            If mNotaItem(mi).FlaAliICMSEstAlt = 1 Then
                sprItens(mColIra, mi).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens(mColIra, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(mColIra, mi).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(mColIra, mi).Style.BackColor = SystemColors.Control
            End If

            '   Se o item alterar o Total Icms Então muda a cor
            If mNotaItem(mi).FlaAliICMSOutAlt = 1 Then
                sprItens(16, mi).Style.Font = New Font("Arial", 8.25, FontStyle.Italic)
                sprItens(16, mi).Style.BackColor = sprItens.DefaultCellStyle.BackColor
            Else
                sprItens(16, mi).Style.Font = sprItens.DefaultCellStyle.Font
                sprItens(16, mi).Style.BackColor = SystemColors.Control
            End If

            sprItens(20, mi).Value = Format(mNotaItem(mi).pFCP, "0.00")

        Else
            sprItens.Rows(mi).DefaultCellStyle.ForeColor = Color.Navy

            sprItens(mColICM, mi).Style.BackColor = SystemColors.Control
            sprItens(mColICM, mi).Value = (0)
            sprItens(mColIPI, mi).Value = (0)
            sprItens(mColBAS, mi).Value = (0)
            sprItens(mColVlrICMS, mi).Value = (0)
            sprItens(mColIDS, mi).Value = (0)

            sprItens(mColIVA, mi).Value = ""
            sprItens(mColIVA, mi).Style.BackColor = SystemColors.Control

            sprItens(16, mi).Value = (0)
            sprItens(mColIra, mi).Value = (0)
            sprItens(mColBasST, mi).Value = (0)
            sprItens(mColICMST, mi).Value = (0)
            sprItens(20, mi).Value = (0)

        End If

        ' Order number and order item columns are copied from the item fields, which this sub does
        ' not read from the query.
        sprItens(mColPDN, mi).Value = mNotaItem(mi).xPed
        sprItens(22, mi).Value = mNotaItem(mi).nItemPed

        mnIndice = mnIndice + 1


    Next
    '   Pegando a última linha em Branco para edição

    sprItens.Rows.Add()
    ' A blank row is appended for new entry, and mNotaItem is resized again so the array stays one
    ' slot larger than the row count. The current cell moves to that row's first column.
    sprItens.Rows(sprItens.Rows.Count - 1).HeaderCell.Value = Trim(sprItens.Rows.Count)
    ReDim Preserve mNotaItem(sprItens.Rows.Count)

    sprItens.CurrentCell = sprItens.Item(0, sprItens.Rows.Count - 1)

    '   Pega a Observação de Acordo com o Tipo de Nota Fiscal 
    CFO_mFunPegaObs()

    ' After CFO_mFunPegaObs, cancellations and returns close the reference text by dropping the
    ' trailing " , " and adding ")": "(A1 , B2 , " becomes "(A1 , B2)". With no items, "ITEM(S) ("
    ' loses ") (" and ends as "ITEM(S)". FlaTipo 3 writes its text unchanged.
    If FlaTipo = 1 Or FlaTipo = 2 Then
        If Trim(mObsRef) <> "" Then
            mObsRef = Mid(mObsRef, 1, Len(mObsRef) - 3) & ")"
        End If

        txtObsNota.Text = mObsRef

    ElseIf FlaTipo = 3 Then
        txtObsNota.Text = mObsRef
    End If

    Dim mySql_M As String = ""

    ' Editing is first moved off the grid and the whole note is recalculated, after all rows and
    ' mNotaItem entries exist.
    ITE_SprMoveLinhaEditavelSpread(False)
    mSubRecalculo(True)

    mySql_M = ""
    mySql_M = mySql_M & ""
    mySql_M = mySql_M & ""
    ' Component lines (CodMovSeq not 0) are read only for mCodOrc itself, not for the extra
    ' movements, and the gParCodigoMaterialNovo code is excluded. The description falls back from
    ' the line to the variant and then to the product.
    mySql_M = mySql_M & "    SELECT "
    mySql_M = mySql_M & "       StMovItemPed.SeqOrdDoc , "
    mySql_M = mySql_M & "       StMovItemPed.CodMat , "
    mySql_M = mySql_M & "       StMovItemPed.CodMovSeq , "
    mySql_M = mySql_M & "       stCadPro.CodInt     , "
    mySql_M = mySql_M & "       StTabQtde.DesVar    , "
    mySql_M = mySql_M & "       StMovItemPed.CodVar ,"
    mySql_M = mySql_M & "       StMovItemPed.CodSeqInc , "
    mySql_M = mySql_M & "       StMovItemPed.VlrUnit     as VlrUnit, "
    mySql_M = mySql_M & "       StMovItemPed.VlrSemDesc  as VlrSemDesc, "
    mySql_M = mySql_M & "       StMovItemPed.VlrTabela   as VlrTabela, "
    mySql_M = mySql_M & "       StMovItemPed.VlrMinimo   as VlrMinimo, "
    mySql_M = mySql_M & "       StMovItemPed.VlrTotal    as VlrTotal, "
    mySql_M = mySql_M & "       StMovItemPed.PerIPI      as PerIPI, "
    mySql_M = mySql_M & "       StMovItemPed.PerDesc     as PerDesc, "
    mySql_M = mySql_M & "       StMovItemPed.PerNeg      as PerNeg, "
    mySql_M = mySql_M & "       StMovItemPed.CodTab      as CodTab, "
    mySql_M = mySql_M & "       StMovItemPed.FatorMult   as FatorMult, "
    mySql_M = mySql_M & "       StMovItemPed.FatorMulPg  as FatorMulPg, "
    mySql_M = mySql_M & "       StMovItemPed.DtaValidade as DtaValidade, "
    mySql_M = mySql_M & "       COALESCE(StMovItemPed.Descricao, StTabQtde.Descricao, stCadPro.Descricao)   as Descricao, "
    mySql_M = mySql_M & "       stCadPro.CodFam          as CodFam, "
    mySql_M = mySql_M & "       stCadPro.UN              as UN, "
    mySql_M = mySql_M & "       StCadPro.FlaNaoMov       as FlaNaoMov, "
    mySql_M = mySql_M & "       StMovItemPed.QtdeAte     as QtdeAte, "
    mySql_M = mySql_M & "       StMovItemPed.QtdePai     as QtdePai, "
    mySql_M = mySql_M & "       StMovItemPed.QtdeComp    as QtdeComp, "
    mySql_M = mySql_M & "       StMovItemPed.Qtde        as Qtde "

    mySql_M = mySql_M & "FROM StMovItemPed "
    mySql_M = mySql_M & "   LEFT JOIN stCadPro "
    mySql_M = mySql_M & "     ON stCadPro.CodPrd = StMovItemPed.CodMat "
    mySql_M = mySql_M & "   LEFT JOIN StTabQtde "
    mySql_M = mySql_M & "     ON StTabQtde.SeqEmp =  StMovItemPed.SeqEmp AND "
    mySql_M = mySql_M & "        StTabQtde.SeqLoj =  StMovItemPed.CodLoj AND "
    mySql_M = mySql_M & "        StTabQtde.CodPrd =  StMovItemPed.CodMat AND "
    mySql_M = mySql_M & "        StTabQtde.CodVar =  StMovItemPed.CodVar "
    mySql_M = mySql_M & "WHERE "

    If FlaTipo = 2 Then
        mySql_M = mySql_M & "      StMovItemPed.TipMov =  'DVTP' AND "
    Else
        mySql_M = mySql_M & "      StMovItemPed.TipMov =  '" & MTyp & "' AND "
    End If

    mySql_M = mySql_M & "      StMovItemPed.SeqEmp =   " & Str(vSeqEmpOrc) & " AND "
    mySql_M = mySql_M & "      StMovItemPed.CodLoj =   " & Str(vCodLojOrc) & " AND "

    mySql_M = mySql_M & "      StMovItemPed.CodMov =   " & Str(mCodOrc) & " AND "
    mySql_M = mySql_M & "      StMovItemPed.CodMat <> '" & Replace(Trim(gParCodigoMaterialNovo), "'", "''") & "' AND "

    mySql_M = mySql_M & "      COALESCE(StMovItemPed.CodMovSeq, 0) <> 0 "

    If gSubOpenDynaset(cnn, mySql_M, SDr, 0) Then
        ' Starts with one empty slot. Each row grows the array by one and fills the slot just
        ' below the top, so after two rows the data sits in 0 and 1 and the top slot stays empty.
        ReDim mNotaItemComp(0)
        Do While (SDr.Read)

            ReDim Preserve mNotaItemComp(UBound(mNotaItemComp) + 1)

            mNotaItemComp(UBound(mNotaItemComp) - 1).CodPrd = gFunMostra(SDr, "CodMat", "")
            mNotaItemComp(UBound(mNotaItemComp) - 1).CodVar = gFunMostra(SDr, "CodVar", "")
            mNotaItemComp(UBound(mNotaItemComp) - 1).CodSeqInc = gFunMostra(SDr, "CodSeqInc", 0)
            mNotaItemComp(UBound(mNotaItemComp) - 1).CodInt = gFunMostra(SDr, "CodInt", "")
            mNotaItemComp(UBound(mNotaItemComp) - 1).CodFam = gFunMostra(SDr, "CodFam", "")

            mNotaItemComp(UBound(mNotaItemComp) - 1).CodMovSeq = gFunMostra(SDr, "CodMovSeq", 0)

            mNotaItemComp(UBound(mNotaItemComp) - 1).Descricao = gFunMostra(SDr, "DESCRICAO", "")
            mNotaItemComp(UBound(mNotaItemComp) - 1).Un = gFunMostra(SDr, "UN", "")

            mNotaItemComp(UBound(mNotaItemComp) - 1).QtdePai = gFunMostra(SDr, "QtdePai", 0)
            mNotaItemComp(UBound(mNotaItemComp) - 1).QtdeComp = gFunMostra(SDr, "QtdeComp", 0)

            mNotaItemComp(UBound(mNotaItemComp) - 1).Qtde = gFunMostra(SDr, "Qtde", 0)
            mNotaItemComp(UBound(mNotaItemComp) - 1).VlrVenda = gFunMostra(SDr, "VlrUnit", 0)
            mNotaItemComp(UBound(mNotaItemComp) - 1).VlrTotal = gFunMostra(SDr, "VlrTotal", 0)
            mNotaItemComp(UBound(mNotaItemComp) - 1).FlaNaoMov = gFunMostra(SDr, "FlaNaoMov", 0)
            mNotaItemComp(UBound(mNotaItemComp) - 1).QtdeAte = gFunMostra(SDr, "QtdeAte", 0)

        Loop
        SDr.Close()
    End If

    cmdAltCad.Tag = 0
    cmdAltCad.ImageIndex = 0

    ' The customer-change button is reset and shown only when the user holds the "CLIALT"
    ' permission, and then the client fields are locked.
    If gFunPegaHabilitacao("CLIALT", 0) Then
        cmdAltCad.Visible = True
    Else
        cmdAltCad.Visible = False
    End If
    mSubHabilitaCadCliente(False)

    '   Preenchendo o Financeiro
    '   Preenchendo a Tabela de Financeiro 

    Dim mStr As String
    Dim mpiLocal As Integer

    ' The receivable code is "PV" plus the header SeqReg padded to seven digits. SeqReg 1234 gives
    ' "PV0001234", with suffix "1" for the collection table and "2" for cheques.
    mStr = "PV" & Format(vStr, "0000000")


    ' Installments from collections and cheques are merged and ordered by CodSeq. Cheque rows are
    ' typed 1 with CodMov 0. The company is vSeqEmpOrc when gParMulEmpresaNFe is set and mnSeqEmp
    ' otherwise, and the store is always mnCodLoj.
    mySql = ""
    mySql = mySql & "SELECT "
    mySql = mySql & "   FinOprRecCobr.CodMov, "
    mySql = mySql & "   FinOprRecCobr.CodSeq, "
    mySql = mySql & "   FinOprRecCobr.Data, "
    mySql = mySql & "   FinOprRecCobr.Valor, "
    mySql = mySql & "   '' AS CodCheque, "
    mySql = mySql & "   FinOprRecCobr.FlaTipo , "
    mySql = mySql & "   FinOprRecCobr.DtaDep "
    mySql = mySql & "FROM "
    mySql = mySql & "   FinOprRecCobr "
    mySql = mySql & "WHERE "

    If gParMulEmpresaNFe <> 0 Then
        mySql = mySql & "   FinOprRecCobr.SeqEmp = " & Str(vSeqEmpOrc) & " AND "
    Else
        mySql = mySql & "   FinOprRecCobr.SeqEmp = " & Str(mnSeqEmp) & " AND "
    End If

    mySql = mySql & "   FinOprRecCobr.CodLoj = " & Str(mnCodLoj) & " AND "
    mySql = mySql & "   FinOprRecCobr.CodRec = '" & mStr & "1' "
    mySql = mySql & "UNION "
    mySql = mySql & "SELECT "
    mySql = mySql & "   0 AS CodMov, "
    mySql = mySql & "   FinOprRecCheque.CodSeq, "
    mySql = mySql & "   FinOprRecCheque.Data, "
    mySql = mySql & "   FinOprRecCheque.Valor, "
    mySql = mySql & "   FinOprRecCheque.CodCheque, "
    mySql = mySql & "   1 AS FlaTipo, "
    mySql = mySql & "   FinOprRecCheque.DtaDep "
    mySql = mySql & "FROM "
    mySql = mySql & "   FinOprRecCheque "
    mySql = mySql & "WHERE "

    If gParMulEmpresaNFe <> 0 Then
        mySql = mySql & "   FinOprRecCheque.SeqEmp = " & Str(vSeqEmpOrc) & " AND "
    Else
        mySql = mySql & "   FinOprRecCheque.SeqEmp = " & Str(mnSeqEmp) & " AND "
    End If

    mySql = mySql & "   FinOprRecCheque.CodLoj = " & Str(mnCodLoj) & " AND "
    mySql = mySql & "   FinOprRecCheque.CodRec = '" & mStr & "2' "
    mySql = mySql & "ORDER BY "
    mySql = mySql & "   CodSeq "
    If gSubOpenDynaset(cnn, mySql, SDr, 0) Then
        sprFatura.Rows.Clear()

        Dim mDtaFat As Date

        ' Due dates are rebased on mDtaFat. With gParFatDtaEmi 0 it is the exit date when that box
        ' is checked, or else the entry date; otherwise it is the entry date. Both were set to now
        ' above.
        If gParFatDtaEmi = 0 Then
            mDtaFat = IIf(txtDtaSai.Checked, txtDtaSai.Value, txtDtaEnt.Value)
        Else
            mDtaFat = txtDtaEnt.Value
        End If

        Do While (SDr.Read)
            sprFatura.Rows.Add()
            mi = sprFatura.Rows.Count - 1

            ' The day offset from the stored delivery date to each installment is kept, then added
            ' to mDtaFat. An installment 30 days after delivery is shown 30 days after mDtaFat.
            mpiLocal = DateDiff("d", mdDataEnt.Date, gFunMostra(SDr, "Data", ""))

            sprFatura(0, mi).Value = mpiLocal
            sprFatura(1, mi).Value = Format(DateAdd("d", mpiLocal, mDtaFat), "dd/MM/yyyy")
            sprFatura(2, mi).Value = Format(gFunMostra(SDr, "Valor", 0) * mnEtapaAtualOrcamento, "#,##0.00")
            '   Caso o Faturamento seja feito através de rede Bancária 
            '   Então escreve Rede Bancária no campo do Faturamento
            If gParFatBanco <> 0 Then
                ' The type text comes from the cboTipFat items. Bank invoicing uses item 2,
                ' FlaTipo 1 uses item 0, 2 uses item 2, and anything else uses item 1.
                sprFatura(3, mi).Value = cboTipFat.Items(2).ToString
            Else
                If gFunMostra(SDr, "FlaTipo", 0) = 1 Then
                    sprFatura(3, mi).Value = cboTipFat.Items(0).ToString
                ElseIf gFunMostra(SDr, "FlaTipo", 0) = 2 Then
                    sprFatura(3, mi).Value = cboTipFat.Items(2).ToString
                Else
                    sprFatura(3, mi).Value = cboTipFat.Items(1).ToString
                End If

            End If

            sprFatura(4, mi).Value = gFunMostra(SDr, "Valor", 0) * mnEtapaAtualOrcamento

            '   Tipo Fat. ( SE ESTÁ EM DINHEIRO, CHEQUE OU DEPÓSITO )

            If gParFatBanco <> 0 Then
                ' Str puts a leading space before non-negative numbers, so this column holds text
                ' like " 2".
                sprFatura(6, mi).Value = Str(2)
            Else
                sprFatura(6, mi).Value = Str(gFunMostra(SDr, "FlaTipo", 0))
            End If

            sprFatura(7, mi).Value = Str(gFunMostra(SDr, "CodMov", 0))

            '   Se o cheque já foi depositado então marca o flag
            '   Como o flag é nulo então se não for nulo é porque 
            '   já foi depositado.

            If Not (VarType(SDr.Item("DtaDep")) = vbNull) Then
                ' A non-null deposit date marks the installment as already deposited with "1";
                ' otherwise the cell is left empty.
                sprFatura(8, mi).Value = Trim(1)
            End If

        Loop

        SDr.Close()
    End If

    If sprFatura.Rows.Count > 0 Then

        ' The Tag holds "NaoProcura" only while the installment count is set from the loaded rows,
        ' and is cleared right after.
        txtQtdParc.Tag = "NaoProcura"
        txtQtdParc.Value = sprFatura.Rows.Count
        txtQtdParc.Tag = ""

    End If

    ' The order fields are disabled when mFlaPed ended True after the header toggle and movements
    ' were not merged into one note.
    If mFlaPed = True And (gParNFeMult = 0 Or UBound(mnCodMovOrcArr) = 0) Then
        mSubDesabilitaPed()
    End If

    ' Installment values are adjusted after the grid is filled. Editing then starts on the first
    ' installment only if any exist.
    FAT_mSubAcertaValorSpread()

    If sprFatura.Rows.Count > 0 Then
        sprFatura.CurrentCell = sprFatura.Item(0, 0)
        FAT_SprMoveLinhaEditavelSpread()
    End If

    ' The item grid is shown again unless a complement or adjustment flag is set. Both flags were
    ' cleared when the header was read.
    If Not (mnNotFlaCpl Or mnNotFlaAju) Then
        sprItens.Visible = 1 'True
    End If

    ' The shared connection is closed only after the last reader, and then the editing panels are
    ' brought to the front.
    cnn.Close()

    pnlLinhaFat.BringToFront()
    pnlLinha.BringToFront()

    ' The cursor goes to the description of the first row, editing is enabled there, and the line
    ' panel is placed at gcTopoSpread.
    If sprItens.RowCount > 0 Then
        sprItens.CurrentCell = sprItens(1, 0)
        ITE_SprMoveLinhaEditavelSpread(True)
        pnlLinha.Top = gcTopoSpread
    End If

End Sub

End Class
