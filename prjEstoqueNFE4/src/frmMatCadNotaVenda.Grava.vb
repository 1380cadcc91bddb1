Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the invoice on screen through a chain of T-SQL batches run one after another on cn.
    ''' The header goes first, with its number and order links. Then come the customer and its
    ''' delivery and billing addresses, freight, the item rows, the totals, composition,
    ''' installments, observation texts and the rural-producer reference. A step that checks its
    ''' result closes cn and returns when it fails, and the steps already run stay written. Along
    ''' the way mnSeqReg, mnCodDoc, mnCodCli, mAddRec and txtCodNot are refreshed from the database.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Every read-back query in this method reuses this reader, and each use closes it before
        ' the next one opens.
        Dim dbsGrava01 As System.Data.SqlClient.SqlDataReader = Nothing
        ' Holds the T-SQL batch being built. Most steps clear it before they build their own
        ' batch.
        Dim dbsSQL As String
        ' Holds column assignments as "Column = value ;" pieces, each ended by vbNullChar.
        ' gFunInsertUpdate2 turns the same text into what follows INSERT INTO table (mode 0) or
        ' UPDATE table SET (mode 1), as the SQL around each call shows.
        Dim dbsSQL_2 As String
        Dim vCodFin As Integer
        ' Reused in turn as the counter for the order links, the item rows and the installment
        ' rows.
        Dim i As Integer
        Dim vCodDoc As Integer
        Dim vSeqCli As Integer
        ' Filled from the header read-back and passed to the item batch as @SeqAlt.
        Dim vSeqAlt As Integer
        Dim vCodProduto As String
        Dim vCodVar As String
        Dim vFlaDevolve As Boolean
        Dim vQtdAtual As Decimal
        Dim vVlrDevol As Double
        Dim vPerDesc As Decimal
        Dim vPerIpi As Decimal
        Dim vPerIcms As Decimal
        Dim vVlrTotalItem As Decimal
        Dim vSeqCtb As Integer
        Dim vSeqHis As Integer
        Dim vSeqBdg As Integer
        Dim vSeqSub As Integer
        Dim vSitTrib As String
        Dim i_CFO As Integer
        Dim vAliCreditoSN As Decimal
        Dim vVlrCreditoSN As Decimal
        Dim vAliPIS As Decimal
        Dim vAliCOFINS As Decimal
        Dim sqlSubMat As String
        Dim j As Integer
        ' Opened just below and closed on every exit path after that, including the final close
        ' once all steps have run.
        Dim cn As New SqlClient.SqlConnection
        Dim vCodSer As String
        Dim vFlaTrocoNfComEstFinalCons As Boolean
        Dim vPerICMSSimples As Decimal
        Dim vFlaNFeISSQN As Integer
        Dim vAliBaseCreditoPIS As Decimal
        Dim vAliBaseCreditoCOFINS As Decimal
        ' Receives the error text from the header batch only. The later executions do not pass it.
        Dim gError As String

        'Abre conexão separada com BD
        Try
            ' A separate connection is opened for this save. If it cannot open, the message is
            ' shown and nothing has been written yet.
            cn = New SqlClient.SqlConnection(gConnectSys)
            cn.Open()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' Validation runs before anything is written; on failure only the connection is closed.
        If gFunValida01() = False Then
            cn.Close()
            Exit Sub
        End If
        ' Flag de parcela na nota fechada
        vCodSer = Trim(cboTipoEmissao.SelectedIndex)
        ' Set before the type checks below, which then decide it for good. In this method it is
        ' read only by the PIS and COFINS entry tests.
        vFlaTrocoNfComEstFinalCons = True

    TrocaNotaComEstoque: ' Muda a nota para 0 caso seja somente para gerar financeiro
        ' Only cboTipNot index 0 consults the CFOP flags. Index 1 clears the flag, index 0 clears
        ' it only when one of the remessa, service or import flags is set, and any other case,
        ' such as index 2, leaves it True.
        If cboTipNot.SelectedIndex = 1 Then ' Nota comp. nao faz baixa
            vFlaTrocoNfComEstFinalCons = False
        ElseIf (cboTipNot.SelectedIndex = 0 And mnCFOFlaRem) Then ' Remessa para conserto se baixa na loja origem e nao na terceira
            vFlaTrocoNfComEstFinalCons = False
        ElseIf (cboTipNot.SelectedIndex = 0 And mnCFOFlaSrv) Then ' Se for despesa de servico
            vFlaTrocoNfComEstFinalCons = False
        ElseIf (cboTipNot.SelectedIndex = 0 And mnCFOFlaImp) Then ' Importacao nao mexe no estoque
            vFlaTrocoNfComEstFinalCons = False
        Else
            vFlaTrocoNfComEstFinalCons = True
        End If

        'Busca o estado no Cadastro de Clientes Destino
        If gParCalFamilia <> 0 Then
            dbsSQL = ""
            dbsSQL = dbsSQL & "SELECT "
            dbsSQL = dbsSQL & "   FlaNFAna "
            dbsSQL = dbsSQL & "FROM "
            dbsSQL = dbsSQL & "   SysEstado "
            dbsSQL = dbsSQL & "WHERE "
            dbsSQL = dbsSQL & "   UF = '" & gFunTrataAspa(txtEndUF.Text) & "' "
            If gSubOpenDynaset(cn, dbsSQL, dbsGrava01) Then
                If dbsGrava01.Read() Then
                    vFlaNFeISSQN = gFunMostra(dbsGrava01, "FlaNFAna", 0) ' 0 - nao     1 - sim
                Else
                    vFlaNFeISSQN = 0                                                    ' 2 - so nf   3 - so cf
                End If
                dbsGrava01.Close()
            End If
        End If


        'Muda o Status para Gravando
        frmGENStatus.Text = "Status"
        ' The status window is shown and refreshed before the long batches, so its text paints
        ' while the UI thread is busy. Each later stage changes lblStatus and refreshes again.
        frmGENStatus.Show()
        frmGENStatus.lblStatus.Text = "Gravando a Nota Fiscal"
        frmGENStatus.Refresh()

        ' Recalcula os impostos, plano de conta e historico
        mSubRecalculo(False)


        ' Both buffers start empty. The header fragments are collected first, and dbsSQL only
        ' receives the DECLARE and numbering statements afterwards.
        dbsSQL = ""
        dbsSQL_2 = ""

        'StMovNotaVda

        dbsSQL_2 = dbsSQL_2 & "FlaCanCFe              = " & IIf(vFlaNFeCanCFe = True, "1", "0") & " ;" & vbNullChar
        dbsSQL_2 = dbsSQL_2 & "FlaDevCFe              = " & IIf(vFlaNFeDevCFe = True, "1", "0") & " ;" & vbNullChar
        dbsSQL_2 = dbsSQL_2 & "FlaRemCFe              = " & IIf(mnNotFlaECf = True, "1", "0") & " ;" & vbNullChar
        dbsSQL_2 = dbsSQL_2 & "FlaDisp                = 0 ;" & vbNullChar
        ' CodPed keeps the text typed in txtCodPed as it stands, including an M or N prefix when
        ' the user entered one.
        dbsSQL_2 = dbsSQL_2 & "CodPed                 = '" & gFunTrataAspa(txtCodPed.Text) & "';" & vbNullChar
        dbsSQL_2 = dbsSQL_2 & "CodSerie               = '" & gFunTrataAspa(txtCodSerie.Text) & "';" & vbNullChar
        ' Without a linked budget (mnCodMovOrc 0), all three budget columns are stored as NULL,
        ' not 0.
        If mnCodMovOrc <> 0 Then
            dbsSQL_2 = dbsSQL_2 & "CodMovOrc          =  " & Str(mnCodMovOrc) & ";" & vbNullChar
            dbsSQL_2 = dbsSQL_2 & "SeqEmpOrc          =  " & Str(mnSeqEmpOrc) & ";" & vbNullChar
            dbsSQL_2 = dbsSQL_2 & "CodLojOrc          =  " & Str(mnCodLojOrc) & ";" & vbNullChar
        Else
            dbsSQL_2 = dbsSQL_2 & "CodMovOrc          =  null ;" & vbNullChar
            dbsSQL_2 = dbsSQL_2 & "SeqEmpOrc          =  null ;" & vbNullChar
            dbsSQL_2 = dbsSQL_2 & "CodLojOrc          =  null ;" & vbNullChar
        End If

        ' Dates, totals and taxes are only rewritten when mFlaFec is False, so an invoice marked
        ' closed keeps its stored figures. The fields after this block are written in either case.
        If mFlaFec = False Then
            ' FlaNFComp stores the cboTipoEmissao index, the same value held in vCodSer for the
            ' PIS and COFINS tests.
            dbsSQL_2 = dbsSQL_2 & "FlaNFComp          =  " & Str(cboTipoEmissao.SelectedIndex) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "SeqRegNFRef        =  " & Str(mnSeqRegNFRef) & " ;" & vbNullChar & "  "
            ' The entry date and time are stored together as "yyyyMMdd HH:mm" text for SQL Server
            ' to convert.
            dbsSQL_2 = dbsSQL_2 & "DtaEnt             = '" & Format(txtDtaEnt.Value, "yyyyMMdd") & " " & Format(txtHraEnt.Value, "HH:mm") & "';" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "CodPedCli          = '" & gFunTrataAspa(txtCodPedCli.Text) & "' ;" & vbNullChar & "  "
            ' TipNot stores the list position of cboTipNot, not a code, so the order of its items
            ' is part of the stored meaning. The same positions drive vFlaTrocoNfComEstFinalCons
            ' above.
            dbsSQL_2 = dbsSQL_2 & "TipNot             =  " & Str(cboTipNot.SelectedIndex) & " ;" & vbNullChar & "  "

            ' indPres stores the code from the list built at form load, not its position. For
            ' example, Presencial c/ Intermediador sits at position 5 and is stored as 101.
            If cboindPres.SelectedIndex >= 0 Then
                dbsSQL_2 = dbsSQL_2 & "indPres        =  " & Str(cboindPres.SelectedValue) & " ;" & vbNullChar & "  "
            Else
                ' Without a selection, indPres is stored as 9.
                dbsSQL_2 = dbsSQL_2 & "indPres        =  9 ;" & vbNullChar & "  "
            End If

            ' The exit date picker's check box chooses between storing the picked date and hour,
            ' or NULL for both.
            If txtDtaSai.Checked = True Then
                dbsSQL_2 = dbsSQL_2 & "DtaSai             = '" & Format(txtDtaSai.Value, "yyyyMMdd") & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "HorSai             = '" & Format(txtHraSai.Value, "HH:mm") & "' ;" & vbNullChar & "  "
            Else
                dbsSQL_2 = dbsSQL_2 & "DtaSai             = NULL ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "HorSai             = NULL ;" & vbNullChar & "  "
            End If

            ' The intermediary CNPJ is read through gFunGetValor_masked rather than Text, the same
            ' way the other masked boxes are read below.
            dbsSQL_2 = dbsSQL_2 & "CNPJ_interm        = '" & gFunTrataAspa(gFunGetValor_masked(txtCNPJ_interm)) & "';" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "NomFan_Interm      = '" & gFunTrataAspa(txtNomFan_Interm.Text) & "';" & vbNullChar & "  "

            ' msCodCFOP is the array whose entries the items look up through CFO_mFunSeek. The
            ' header takes entry 0 for its CFOP here and, further down, for its ICMS rates.
            dbsSQL_2 = dbsSQL_2 & "CfoOpr             = '" & gFunTrataAspa(msCodCFOP(0).CodCFOP) & "';" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "NatOperacao        = '" & gFunTrataAspa(txtNatOperacao.Text) & "';" & vbNullChar & "  "
            ' SeqLojDest repeats mnCodLoj, the store code taken from SysEmpresa.SeqCtaPri when the
            ' form loaded.
            dbsSQL_2 = dbsSQL_2 & "SeqLojDest         =  " & Str(mnCodLoj) & " ;" & vbNullChar & "  "

            ' Trim turns the index into text without the leading space Str adds. When nothing is
            ' selected, -1 is written.
            dbsSQL_2 = dbsSQL_2 & "FlaModoVenda       =  " & Trim(cboModoVenda.SelectedIndex) & " ;" & vbNullChar & "  "
            ' Str always writes a period as the decimal separator, whatever the Windows culture,
            ' so 1234.5 becomes " 1234.5". The leading space it adds for non-negative values is
            ' harmless in SQL. Replacing it with CStr or ToString would put commas into the SQL on
            ' a Brazilian locale.
            dbsSQL_2 = dbsSQL_2 & "VlrProduto         =  " & Str(mnVlrProduto) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrServico         =  " & Str(mnVlrServico) & " ;" & vbNullChar & "  "
            ' The gross total, ICMS base and ICMS value come from the on-screen total controls.
            ' The product and service values come from fields kept by the form.
            dbsSQL_2 = dbsSQL_2 & "VlrBruVenda        =  " & Str(sayVlrBruto.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrBaseICM         =  " & Str(txtVlrBaseICM.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrICMS            =  " & Str(txtVlrICMS.Value) & " ;" & vbNullChar & "  "
            ' Complementary and adjustment notes keep the typed ST and interstate values. Other
            ' notes store NULL when the ST base is 0 and take the interstate values from the
            ' computed variables.
            If mnNotFlaCpl = True Or mnNotFlaAju = True Then ' Complementar assume o valor digitado !!
                dbsSQL_2 = dbsSQL_2 & "VlrBaseICMSSub =  " & Str(txtVlrBaseICMSSub.Value) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "VlrICMSSub     =  " & Str(txtVlrICMSSub.Value) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "vFCPUFDest     =  " & Str(mnFCPUFDest) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "vICMSUFDest    =  " & Str(txtvICMSUFDest.Value) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "vICMSUFRemet   =  " & Str(txtvICMSUFOrig.Value) & " ;" & vbNullChar & "  "
            Else
                If txtVlrBaseICMSSub.Value = 0 Then
                    dbsSQL_2 = dbsSQL_2 & "VlrBaseICMSSub =  NULL ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrICMSSub     =  NULL ;" & vbNullChar & "  "
                Else
                    dbsSQL_2 = dbsSQL_2 & "VlrBaseICMSSub =  " & Str(txtVlrBaseICMSSub.Value) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrICMSSub     =  " & Str(txtVlrICMSSub.Value) & " ;" & vbNullChar & "  "
                End If
                dbsSQL_2 = dbsSQL_2 & "vFCPUFDest         =  " & Str(mnFCPUFDest) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "vICMSUFDest        =  " & Str(mnICMSUFDest) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "vICMSUFRemet       =  " & Str(mnICMSUFRemet) & " ;" & vbNullChar & "  "
            End If
            ' The FCP, IPI-return, purchase-ST, ISS, discount and import-duty totals are written
            ' as they stand, zero included. The ST pair above is different, because it can become
            ' NULL.
            dbsSQL_2 = dbsSQL_2 & "vFCP               =  " & Str(mnVlrFCP) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "vFCPST             =  " & Str(mnVlrFCPST) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "vFCPSTRet          =  " & Str(mnVlrFCPSTRet) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "vIPIDevol          =  " & Str(mnVlrIPIDevol) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrBaseSubCpa      =  " & Str(mnVlrBaseICMSSubCpa) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrIcmsSubCpa      =  " & Str(mnVlrICMSSubCpa) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrISS             =  " & Str(txtVlrISS.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrDesc            =  " & Str(txtVlrDesc.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrII              =  " & Str(txtVlrII.Value) & " ;" & vbNullChar & "  "

            ' The approximate tax totals go in as numbers. The IBPT key and version that identify
            ' their source follow.
            dbsSQL_2 = dbsSQL_2 & "TotTrib            =  " & Str(mnTotTrib) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "TotTrib_EST        =  " & Str(mnTotTrib_EST) & " ;" & vbNullChar & "  "

            ' The key and version are the parameter values read once at form load, not values
            ' entered on this screen.
            dbsSQL_2 = dbsSQL_2 & "IndIBPT_CHV        = '" & gFunTrataAspa(msIndIBPT_CHV) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "IndIBPT_VER        = '" & gFunTrataAspa(msIndIBPT_VER) & "' ;" & vbNullChar & "  "

            dbsSQL_2 = dbsSQL_2 & "VlrFrete           =  " & Str(txtVlrFrete.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrSeguro          =  " & Str(txtVlrSeguro.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrOutros          =  " & Str(txtVlrOutros.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrICMSDeson       =  " & Str(mnVlrICMSDeson) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrIPI             =  " & Str(txtVlrIPI.Value) & " ;" & vbNullChar & "  "
            ' The altered-total flag goes in as 1 or 0 beside VlrTotal, so a later load can tell a
            ' typed total from a computed one.
            dbsSQL_2 = dbsSQL_2 & "FlaVlrTotAlt       =  " & IIf(mnFlaVlrTotAlt = True, "1", "0") & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrTotal           =  " & Str(sayVlrTotal.Value) & " ;" & vbNullChar & "  "

            ' A negative invoice amount is stored as 0.
            dbsSQL_2 = dbsSQL_2 & "VlrFatura          =  " & Str(IIf(mnVlrFatura >= 0, mnVlrFatura, 0)) & " ;" & vbNullChar & "  "

            If cboDesFin.SelectedIndex = 0 Then
                ' With the first option of cboDesFin, the percentage is stored negative, so 5
                ' becomes -5. Trim removes the space Str puts in front, so the text reads "-5" and
                ' not "- 5".
                dbsSQL_2 = dbsSQL_2 & "VlrPerFin      = -" & Trim(Str(txtPerDesFin.Value)) & " ;" & vbNullChar & "  "
            Else
                dbsSQL_2 = dbsSQL_2 & "VlrPerFin      =  " & Str(txtPerDesFin.Value) & " ;" & vbNullChar & "  "
            End If

            ' VlrAcrDesFin keeps the amount unsigned. Only the percentage carries the sign chosen
            ' in cboDesFin.
            dbsSQL_2 = dbsSQL_2 & "VlrAcrDesFin       =  " & Str(txtVlrDesFin.Value) & " ;" & vbNullChar & "  "

            ' The header ICMS rate and Simples Nacional credit rate come from msCodCFOP(0), like
            ' CfoOpr. The credit value is the total held in mnVlrIcmsCreSN.
            dbsSQL_2 = dbsSQL_2 & "AliICMSNF          =  " & Str(msCodCFOP(0).AliICMSOut) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "AliICMSCreSN       =  " & Str(msCodCFOP(0).AliICMSCreSN) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrIcmsCreSN       =  " & Str(mnVlrIcmsCreSN) & " ;" & vbNullChar & "  "

        End If

        ' References are kept only for returns and ECF-linked notes. Any other type clears them to
        ' NULL.
        If mnNotFlaDev Or mnNotFlaECf Then
            dbsSQL_2 = dbsSQL_2 & "refECF_mod         = '" & gFunTrataAspa(txtNFRef_3.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refECF_nECF        = '" & gFunTrataAspa(txtNFRef_4.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refECF_nCOO        = '" & gFunTrataAspa(txtNFRef_5.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refNFe             = '" & gFunTrataAspa(txtNFRef_7.Text) & "' ;" & vbNullChar & "  "
        Else
            dbsSQL_2 = dbsSQL_2 & "refECF_mod         = NULL ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refECF_nECF        = NULL ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refECF_nCOO        = NULL ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refNFe             = NULL ;" & vbNullChar & "  "
        End If

        ' From here to the end of the fragment list, every field is written whether or not mFlaFec
        ' is set.
        dbsSQL_2 = dbsSQL_2 & "ImpNumDI               = '" & gFunTrataAspa(txtImpNumDI.Text) & "' ;" & vbNullChar & "  "

        ' Export notes take location and state from the _1 and _2 boxes. Other notes use the _0,
        ' _1, _3 and _4 boxes and also store transport and intermediary, where a value of 0 or
        ' less is stored as NULL.
        If mnCFOFlaExp = True Then
            ' The export branch leaves out ImpUFTerceiro, ImpCNPJAdqui and the two transport
            ' codes. On an update their stored values therefore stay as they were.
            dbsSQL_2 = dbsSQL_2 & "ImpLocDes          = '" & gFunTrataAspa(txtImpLocDes_1.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "ImpUFDes           = '" & gFunTrataAspa(UCase(txtFreEndUf_2.Text)) & "' ;" & vbNullChar & "  "
        Else
            dbsSQL_2 = dbsSQL_2 & "ImpLocDes          = '" & gFunTrataAspa(txtImpLocDes_0.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "ImpUFDes           = '" & gFunTrataAspa(UCase(txtFreEndUf_1.Text)) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "ImpUFTerceiro      = '" & gFunTrataAspa(UCase(txtFreEndUf_3.Text)) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "ImpCNPJAdqui       = '" & gFunTrataAspa(UCase(txtFreEndUf_4.Text)) & "' ;" & vbNullChar & "  "

            ' "(selecione)" carries code 0, so leaving it selected stores NULL instead of 0. Any
            ' chosen code is stored as quoted text.
            If cboImporta_0.SelectedValue > 0 Then
                dbsSQL_2 = dbsSQL_2 & "ImptpViaTransp = '" & Trim(cboImporta_0.SelectedValue) & "' ;" & vbNullChar & "  "
            Else
                dbsSQL_2 = dbsSQL_2 & "ImptpViaTransp = NULL ;" & vbNullChar & "  "
            End If

            If cboImporta_1.SelectedValue > 0 Then
                dbsSQL_2 = dbsSQL_2 & "ImptpIntermedio = '" & Trim(cboImporta_1.SelectedValue) & "' ;" & vbNullChar & "  "
            Else
                dbsSQL_2 = dbsSQL_2 & "ImptpIntermedio = NULL ;" & vbNullChar & "  "
            End If

        End If

        ' The exporter and maker codes and both import dates are written on every save. The dates
        ' are formatted from their pickers even when the note has no import data.
        dbsSQL_2 = dbsSQL_2 & "ImpCodExp              = '" & gFunTrataAspa(txtImpCodExp_0.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "ImpCodFab              = '" & gFunTrataAspa(txtImpCodExp_1.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "ImpDtaDI               = '" & Format(txtImpDtaDI.Value, "yyyyMMdd") & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "ImpDtaDes              = '" & Format(txtImpDtaDes.Value, "yyyyMMdd") & "' ;" & vbNullChar & "  "

        dbsSQL_2 = dbsSQL_2 & "CodPais                = '" & gFunTrataAspa(txtCodPai.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "NomPais                = '" & gFunTrataAspa(txtEndPai.Text) & "' ;" & vbNullChar & "  "

        ' SeqVend comes from mnCodVend, although the seller boxes are hidden at form load.
        dbsSQL_2 = dbsSQL_2 & "SeqVend                =  " & Trim(mnCodVend) & " ;" & vbNullChar & "  "

        ' modFrete stores the code of the chosen freight option as quoted text. For example, Sem
        ' ocorrência de Transporte is stored as '9'.
        dbsSQL_2 = dbsSQL_2 & "modFrete               = '" & Trim(cboFreConta.SelectedValue) & "' ;" & vbNullChar & "  "
        ' The carrier data is copied onto the invoice header as it stands on screen.
        ' mFunGravaFrete runs separately further down, only when a carrier code is filled.
        dbsSQL_2 = dbsSQL_2 & "CodFre                 = '" & gFunTrataAspa(txtCodFre.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreNom                 = '" & gFunTrataAspa(txtFreNom.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreRazSoc              = '" & gFunTrataAspa(txtFreRazSoc.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreCodANTT             = '" & gFunTrataAspa(txtFreANTT.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "Fretel                 = '" & gFunTrataAspa(txtFreTel.Text) & "' ;" & vbNullChar & "  "
        ' The plate and the carrier document are read through gFunGetValor_masked instead of Text,
        ' as the CEP and CNPJ boxes are.
        dbsSQL_2 = dbsSQL_2 & "FrePlaca               = '" & gFunTrataAspa(gFunGetValor_masked(txtFrePlaca)) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreUfPlaca             = '" & gFunTrataAspa(UCase(txtFreUfPlaca.Text)) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreCGCCPF              = '" & gFunTrataAspa(gFunGetValor_masked(txtFreCGCCPF)) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreEndNom              = '" & gFunTrataAspa(txtFreEndNom.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreEndMun              = '" & gFunTrataAspa(txtFreEndMun.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreEndUf               = '" & gFunTrataAspa(UCase(txtFreEndUf_0.Text)) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreIE                  = '" & gFunTrataAspa(txtFreIE.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreQtd                 =  " & Str(txtFreQtd.Value) & " ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreEsp                 = '" & gFunTrataAspa(txtFreEsp.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreMarca               = '" & gFunTrataAspa(txtFreMarca.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FreNum                 = '" & gFunTrataAspa(txtFreNum.Text) & "' ;" & vbNullChar & "  "

        ' The Ori columns keep mObsNatOper and mObsNatCorp as they are before mSubTrataObs runs
        ' near the end of the save. ObsNatOpe and ObsNatCorp are written later, from the text
        ' boxes, after that call.
        dbsSQL_2 = dbsSQL_2 & "ObsNatOpeOri           = '" & gFunTrataAspa(mObsNatOper) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "ObsNatCorpOri          = '" & gFunTrataAspa(mObsNatCorp) & "' ;" & vbNullChar & "  "
        ' The two free-text observation boxes are stored as typed, with quotes handled by
        ' gFunTrataAspa like every other text field.
        dbsSQL_2 = dbsSQL_2 & "ObsNota                = '" & gFunTrataAspa(txtObsNota.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "ObsCorpNota            = '" & gFunTrataAspa(txtObsCorpNota.Text) & "' ;" & vbNullChar & "  "

        ' The delivery address is stored on the header on every save. It goes into StClienteEnd
        ' only when the customer step runs.
        dbsSQL_2 = dbsSQL_2 & "EndNumPEnt             = '" & gFunTrataAspa(txtEndNum_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "EndLogPEnt             = '" & gFunTrataAspa(txtEndLog_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "EndNomPEnt             = '" & gFunTrataAspa(txtEndNom_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "EndBaiPEnt             = '" & gFunTrataAspa(txtEndBai_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "EndCidPEnt             = '" & gFunTrataAspa(txtEndCid_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "EndUFPEnt              = '" & gFunTrataAspa(UCase(txtEndUF_ent.Text)) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "EndCEPPEnt             = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP_ent)) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "NumTelPEnt             = '" & gFunTrataAspa(txtNumTel_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "CodInscEstPEnt         = '" & gFunTrataAspa(txtCodReg_ent.Text) & "' ;" & vbNullChar & "   "
        dbsSQL_2 = dbsSQL_2 & "NumFaxPEnt             = '" & gFunTrataAspa(txtNumFax_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "RazSocPEnt             = '" & gFunTrataAspa(txtRazSoc_ent.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "CodCgcCpfPEnt          = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf_ent)) & "' ;" & vbNullChar & "  "

        ' The gross and net weights are written with Str, so the decimal point stays a period
        ' whatever the locale.
        dbsSQL_2 = dbsSQL_2 & "PesBru                 =  " & Str(txtPesBru.Value) & " ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "PesLiq                 =  " & Str(txtPesLiq.Value) & " ;" & vbNullChar & "  "

        ' getdate() is sent as SQL text, so the edit time comes from the database server clock
        ' rather than the workstation.
        dbsSQL_2 = dbsSQL_2 & "DtaEdt                 =  getdate();" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "UserID                 = '" & gsUserId & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "FlaExporta             =  0 ;" & vbNullChar & "  "
        ' CodGrpDB is written as 'D8' on every save. The receipt step uses the same tag as TipDoc
        ' when there is no linked order.
        dbsSQL_2 = dbsSQL_2 & "CodGrpDB               = 'D8' ;" & vbNullChar & "  "

        ' Everything from here to FIM runs as one batch. @CodDoc, @CodNF and @SeqReg are shared by
        ' the fragments built above (CodMov = @CodDoc, CodNot = @CodNF), so those fragments only
        ' work inside this batch.
        dbsSQL = dbsSQL & "DECLARE " & vbNewLine
        dbsSQL = dbsSQL & "   @CodDoc       Integer, " & vbNewLine
        ' @LenNF is the width kept for the next invoice number. @CodNF and @CodDocStr are
        ' char(10), so both numbers hold at most ten characters.
        dbsSQL = dbsSQL & "   @LenNF        integer, " & vbNewLine
        dbsSQL = dbsSQL & "   @SeqReg       Integer, " & vbNewLine
        dbsSQL = dbsSQL & "   @CodNF        char(10), " & vbNewLine
        dbsSQL = dbsSQL & "   @CodDocStr    char(10) " & vbNewLine

        ' mAddRec chooses the path. True inserts a new header with new numbers, and False updates
        ' the header found through mnCodDoc. It is cleared after a successful read-back further
        ' down.
        If mAddRec Then ' Grava rec do item na venda
            ' SeqEmp, CodLoj, CodMov, CodNot, SeqAlt 0 and DtaAdi are added only on insert. The
            ' update path never rewrites the store or movement keys.
            dbsSQL_2 = dbsSQL_2 & "SeqEmp = " & Str(mnSeqEmp) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "CodLoj = " & Str(mnCodLoj) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "CodMov = @CodDoc ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "SeqAlt = 0;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "DtaAdi = getdate();" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "CodNot = @CodNF ;" & vbNullChar & "  "
            ' With gParGeraNF 0 the number typed on the form is used. Otherwise it comes from the
            ' company's CodUltNot.
            If gParGeraNF = 0 Then
                ' The typed number goes into the batch as a quoted literal. It then passes through
                ' the same duplicate check and counter update as an automatic number.
                dbsSQL = dbsSQL & "SELECT " & vbNewLine
                dbsSQL = dbsSQL & "   @CodNF = '" & gFunTrataAspa(txtCodNot.Text) & "' " & vbNewLine
            Else
                dbsSQL = dbsSQL & "SELECT " & vbNewLine
                ' Automatic numbering takes CodUltNot as this invoice's own number and then stores
                ' the following number back. For example, CodUltNot '000123' gives the invoice
                ' 000123 and, for a series below 900, leaves '000124' in SysEmpresa.
                dbsSQL = dbsSQL & "   @CodNF = CodUltNot " & vbNewLine
                dbsSQL = dbsSQL & "FROM " & vbNewLine
                dbsSQL = dbsSQL & "   SysEmpresa " & vbNewLine
                dbsSQL = dbsSQL & "WHERE " & vbNewLine
                dbsSQL = dbsSQL & "   SeqReg = " & Str(mnSeqEmp) & " " & vbNewLine
            End If

            dbsSQL = dbsSQL & "" & vbNewLine
            ' RAISERROR at severity 16 comes back to SqlClient as an error. GOTO FIM then skips
            ' the header insert and GravaControle, so nothing is written when no invoice number is
            ' available.
            dbsSQL = dbsSQL & "IF @CodNF IS NULL " & vbNewLine
            dbsSQL = dbsSQL & "   BEGIN " & vbNewLine
            dbsSQL = dbsSQL & "   RAISERROR('Nao ha um codigo de nota cadastrada nesta empresa',16,1) " & vbNewLine
            dbsSQL = dbsSQL & "   GOTO FIM " & vbNewLine
            dbsSQL = dbsSQL & "   END " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            ' An invoice number may appear only once per company and series. The check runs on
            ' @CodNF after it has been taken from the form or from SysEmpresa.
            dbsSQL = dbsSQL & "IF EXISTS("
            dbsSQL = dbsSQL & "       SELECT "
            dbsSQL = dbsSQL & "          * "
            dbsSQL = dbsSQL & "       FROM "
            dbsSQL = dbsSQL & "          stMovNotaVda "
            dbsSQL = dbsSQL & "       WHERE "
            dbsSQL = dbsSQL & "          SeqEmp     = " & Str(mnSeqEmp) & " AND "
            dbsSQL = dbsSQL & "          CodSerie   = '" & gFunTrataAspa(txtCodSerie.Text) & "' AND "
            dbsSQL = dbsSQL & "          CodNot     = @CodNF "
            dbsSQL = dbsSQL & "          ) " & vbNewLine
            dbsSQL = dbsSQL & "   BEGIN " & vbNewLine
            dbsSQL = dbsSQL & "   RAISERROR('Ja existe esta nota no sistema',16,1) " & vbNewLine
            dbsSQL = dbsSQL & "   GOTO FIM " & vbNewLine
            dbsSQL = dbsSQL & "   END " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            ' The next number keeps the width of the current one. For example, @CodNF '000123'
            ' gives @CodDoc 124 and @LenNF 6. An all-blank code converts to 0, so @CodDoc becomes
            ' 1 and the width falls back to 10. A code with non-digits makes CONVERT raise a
            ' conversion error and stops the batch.
            dbsSQL = dbsSQL & "SELECT @CodDoc = CONVERT(int, @CodNF ) + 1 " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "SELECT @LenNF = DATALENGTH(rtrim(@CodNF)) " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "IF @LenNF = 0 " & vbNewLine
            dbsSQL = dbsSQL & "   SELECT @LenNF = 10 " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "EXEC PreencheZero " & vbNewLine
            dbsSQL = dbsSQL & "    @Codigo = @CodDoc, " & vbNewLine
            dbsSQL = dbsSQL & "    @Digitos = @LenNF, " & vbNewLine
            dbsSQL = dbsSQL & "    @Retorno = @CodDocStr OUTPUT " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine

            ' Only series below 900 advance CodUltNot and CodSerie in SysEmpresa. Saving a series
            ' 900 or higher leaves the company counter untouched.
            If Val(txtCodSerie.Text) < 900 Then
                dbsSQL = dbsSQL & "UPDATE " & vbNewLine
                dbsSQL = dbsSQL & "   SysEmpresa " & vbNewLine
                dbsSQL = dbsSQL & "SET " & vbNewLine
                dbsSQL = dbsSQL & "   CodUltNot = @CodDocStr,  " & vbNewLine
                ' The series typed on the form also becomes the company's current series whenever
                ' the counter is advanced.
                dbsSQL = dbsSQL & "   CodSerie  = '" & gFunTrataAspa(txtCodSerie.Text) & "'  " & vbNewLine
                dbsSQL = dbsSQL & "WHERE " & vbNewLine
                dbsSQL = dbsSQL & "   SeqReg = " & Str(mnSeqEmp) & " " & vbNewLine
            End If

            dbsSQL = dbsSQL & "" & vbNewLine
            ' @CodDoc is reused here. The invoice-number value above only fed CodUltNot; CodMov is
            ' max(CodMov)+1 within this company and store, and 1 when the store has no invoices
            ' yet.
            dbsSQL = dbsSQL & "SELECT " & vbNewLine
            ' max(CodMov) is read inside the same batch, just before the INSERT, so the movement
            ' number is taken and used in one execution.
            dbsSQL = dbsSQL & "   @CodDoc = max(CodMov) " & vbNewLine
            dbsSQL = dbsSQL & "FROM " & vbNewLine
            dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
            dbsSQL = dbsSQL & "WHERE " & vbNewLine
            dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND " & vbNewLine
            dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "IF @CodDoc IS NULL " & vbNewLine
            dbsSQL = dbsSQL & "   SELECT @CodDoc = 0 " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "SELECT @CodDoc = @CodDoc + 1 " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "EXEC PreencheZero " & vbNewLine
            dbsSQL = dbsSQL & "   @Codigo = @CodDoc, " & vbNewLine
            dbsSQL = dbsSQL & "   @Digitos = 10, " & vbNewLine
            dbsSQL = dbsSQL & "   @Retorno = @CodDocStr OUTPUT " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            ' The INSERT uses every fragment collected above. CodMov = @CodDoc and CodNot = @CodNF
            ' resolve to the values just computed in this batch.
            dbsSQL = dbsSQL & "INSERT INTO stMovNotaVda "
            dbsSQL = dbsSQL & "   " & gFunInsertUpdate2(dbsSQL_2, 0) & " " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            ' SCOPE_IDENTITY returns the identity made by the INSERT in this scope, so a trigger
            ' inserting elsewhere does not change @SeqReg.
            dbsSQL = dbsSQL & "SELECT @SeqReg = SCOPE_IDENTITY() " & vbNewLine

            dbsSQL = dbsSQL & "" & vbNewLine
            ' Only indexes 0 to UBound-1 of mnCodMovOrcArr are linked. With UBound 3, entries 0, 1
            ' and 2 are inserted. With UBound 0 the loop does not run and no order links are
            ' written.
            For i = 0 To UBound(mnCodMovOrcArr) - 1
                dbsSQL = dbsSQL & "INSERT INTO StMovNotaVdaPed  " & vbNewLine
                dbsSQL = dbsSQL & "   (SeqNotVda, CodMovOrc) " & vbNewLine
                dbsSQL = dbsSQL & "VALUES " & vbNewLine
                ' Each link pairs the new header's @SeqReg with one order code. The links are
                ' written only when the header is inserted.
                dbsSQL = dbsSQL & "   (@SeqReg, " & Trim(mnCodMovOrcArr(i)) & ") " & vbNewLine
            Next

        Else ' Altera rec do item na venda
            ' On edit, SeqAlt grows by one per save. CodNot is rewritten only when numbers are
            ' typed (gParGeraNF 0); otherwise the stored number stays.
            dbsSQL_2 = dbsSQL_2 & "SeqAlt = SeqAlt + 1 ;" & vbNullChar & "  "
            ' The SELECT that fills @CodNF is placed ahead of the UPDATE in the batch, because the
            ' CodNot fragment refers to @CodNF.
            If gParGeraNF = 0 Then
                dbsSQL_2 = dbsSQL_2 & "CodNot = @CodNF ;" & vbNullChar & "  "
                dbsSQL = dbsSQL & "SELECT " & vbNewLine
                dbsSQL = dbsSQL & "   @CodNF = '" & gFunTrataAspa(txtCodNot.Text) & "' " & vbNewLine
            End If
            dbsSQL = dbsSQL & "   " & vbNewLine

            ' The update finds the header by company, store and the CodMov held in mnCodDoc from
            ' the earlier load or read-back.
            dbsSQL = dbsSQL & "UPDATE " & vbNewLine
            dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
            dbsSQL = dbsSQL & "SET " & vbNewLine
            dbsSQL = dbsSQL & "   " & gFunInsertUpdate2(dbsSQL_2, 1) & " " & vbNewLine
            dbsSQL = dbsSQL & "WHERE " & vbNewLine
            dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND  " & vbNewLine
            dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " AND  " & vbNewLine
            dbsSQL = dbsSQL & "   CodMov = " & Str(mnCodDoc) & "  " & vbNewLine
            dbsSQL = dbsSQL & "" & vbNewLine
            ' @SeqReg is read from the updated row, so GravaControle gets the same kind of
            ' identity the insert path passes.
            dbsSQL = dbsSQL & "SELECT " & vbNewLine
            dbsSQL = dbsSQL & "   @SeqReg = SeqReg " & vbNewLine
            dbsSQL = dbsSQL & "FROM " & vbNewLine
            dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
            dbsSQL = dbsSQL & "WHERE " & vbNewLine
            dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND  " & vbNewLine
            dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " AND  " & vbNewLine
            dbsSQL = dbsSQL & "   CodMov = " & Str(mnCodDoc) & "  " & vbNewLine

            dbsSQL = dbsSQL & "" & vbNewLine
            dbsSQL = dbsSQL & "SELECT " & vbNewLine
            dbsSQL = dbsSQL & "   @CodDoc = " & Trim(mnCodDoc) & " " & vbNewLine
            dbsSQL = dbsSQL & " "
        End If

        ' GravaControle receives the header's SeqReg. The SELECT after the batch finds it again
        ' through SysControle.SPID = @@SPID, so that SELECT must run on the same connection cn.
        dbsSQL = dbsSQL & "EXEC GravaControle "
        dbsSQL = dbsSQL & "   @Identidade = @SeqReg "

        ' FIM comes after GravaControle. Both GOTO FIM jumps therefore skip the counter update,
        ' the insert, the order links and the control record together.
        dbsSQL = dbsSQL & "FIM:  " & vbNewLine

        ' The whole header batch runs as one execution. Its error text comes back in gError, and
        ' nothing after this point runs on failure.
        If gFunExeSQL(cn, dbsSQL, True, gError) = False Then
            frmGENStatus.Close()
            MsgBox(gError)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            cn.Close()

            Exit Sub
        End If

        ' Returns the header whose SeqReg GravaControle recorded for this session. Because the
        ' WHERE tests a SysControle column, only a header with a matching control row can come
        ' back.
        dbsSQL = ""
        dbsSQL = dbsSQL & "SELECT "
        dbsSQL = dbsSQL & "   stMovNotaVda.SeqCli , "
        dbsSQL = dbsSQL & "   stMovNotaVda.SeqReg, "
        dbsSQL = dbsSQL & "   stMovNotaVda.CodMov, "
        dbsSQL = dbsSQL & "   stMovNotaVda.CodNot, "
        dbsSQL = dbsSQL & "   stMovNotaVda.SeqAlt, "
        dbsSQL = dbsSQL & "   stMovNotaVda.SeqCli, "
        dbsSQL = dbsSQL & "   SysControle.Identidade "
        dbsSQL = dbsSQL & "FROM "
        dbsSQL = dbsSQL & "   stMovNotaVda "
        dbsSQL = dbsSQL & "   LEFT JOIN SysControle "
        dbsSQL = dbsSQL & "     ON stMovNotaVda.SeqReg = SysControle.Identidade "
        dbsSQL = dbsSQL & "WHERE "
        ' The @@SPID filter only matches the row recorded by the batch above because both run on
        ' cn. Opening another connection here would return nothing, or another session's row.
        dbsSQL = dbsSQL & "   SysControle.SPID = @@SPID "

        ' If no row comes back, mnSeqReg, mnCodDoc and txtCodNot keep their previous values,
        ' mAddRec stays True and vSeqCli stays 0.
        If gSubOpenDynaset(cn, dbsSQL, dbsGrava01) Then
            If dbsGrava01.Read() Then
                ' SeqAlt is read after the header write, so on an update it already includes the
                ' increment. It is passed on to the items as @SeqAlt.
                vSeqAlt = gFunMostra(dbsGrava01, "SeqAlt", 0)

                mnSeqReg = gFunMostra(dbsGrava01, "SeqReg", 0)
                ' mnCodDoc and mnSeqReg are refreshed before any later statement uses them. The
                ' customer link, items, totals, installments, observations and rural reference all
                ' find the header through them.
                mnCodDoc = gFunMostra(dbsGrava01, "CodMov", 0)
                ' With automatic numbering, the number assigned inside SQL appears here. It is
                ' also the text used later for SeuNum and CodNot on the installments.
                txtCodNot.Text = gFunMostra(dbsGrava01, "CodNot", "")
                vSeqCli = gFunMostra(dbsGrava01, "SeqCli", 0)
                ' mAddRec is cleared once the header is read back, so a second click on OK takes
                ' the UPDATE path for the same CodMov instead of inserting a new invoice.
                mAddRec = False
            End If
            dbsGrava01.Close()
        End If

        ' The customer step runs when the invoice's stored customer differs from the one on the
        ' form, or when cmdAltCad.Tag is 1, meaning the registration was edited. On a new invoice
        ' that failed to read back, vSeqCli is 0.
        If (vSeqCli <> mnCodCli) Or (cmdAltCad.Tag = 1) Then
            ' The customer log call runs before the customer batch, while mnCodCli still holds -1
            ' for a new customer.
            frmGENStatus.lblStatus.Text = "Gravando Log do Cliente"
            frmGENStatus.Refresh()
            mSubGravaLogCliente(mnCodCli, vFlaAlt)

            frmGENStatus.lblStatus.Text = "Gravando Clientes"
            frmGENStatus.Refresh()

            dbsSQL = ""
            ' @CodCli is char(14), which leaves room for a 14-digit document used as the code or
            ' for the padded automatic code.
            dbsSQL = dbsSQL & "DECLARE "
            dbsSQL = dbsSQL & "   @SeqCli       Integer, " & vbNewLine
            dbsSQL = dbsSQL & "   @CodCli       char(14) " & vbNewLine

            ' mnCodCli -1 means a new customer to insert. A positive mnCodCli with Tag 1 means an
            ' update. Any other case only links the existing customer to the invoice.
            If mnCodCli = -1 Or (mnCodCli > 0 And cmdAltCad.Tag = 1) Then
                ' Ver se esta sendo incluido ou alterando

                dbsSQL_2 = ""
                ' With gParCodigoClienteCGC set, txtCodCli holds the CNPJ/CPF and goes to
                ' CodCgcCpf. Otherwise CodCli is taken from txtCodCli unless codes are
                ' auto-numbered, and CodCgcCpf comes from its own box.
                If gParCodigoClienteCGC <> 0 Then
                    dbsSQL_2 = dbsSQL_2 & "CodCgcCpf  = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCli)) & "' ;" & vbNullChar & "  "
                Else
                    If Not gParCodigoClienteAutoInc Then
                        dbsSQL_2 = dbsSQL_2 & "CodCli = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCli)) & "' ;" & vbNullChar & "  "
                    End If
                    dbsSQL_2 = dbsSQL_2 & "CodCgcCpf  = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf)) & "' ;" & vbNullChar & "  "
                End If
                ' Name and the two note fields are taken straight from the screen. An update
                ' therefore overwrites them with whatever is shown, blanks included.
                dbsSQL_2 = dbsSQL_2 & "NomCli         = '" & gFunTrataAspa(txtNomCli.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "Obs            = '" & gFunTrataAspa(txtObs.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "ObsCom         = '" & gFunTrataAspa(txtObsCom.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "SeqAtv         =  " & Trim(mnSeqAtv) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "DtaEdt         =  getdate() ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "UserID         = '" & gsUserId & "' ;" & vbNullChar & "  "

                ' FlaRegTrib stores the position in cboRegTrib, not a code.
                dbsSQL_2 = dbsSQL_2 & "FlaRegTrib     =  " & Str(cboRegTrib.SelectedIndex) & " ;" & vbNullChar & "  "

                dbsSQL_2 = dbsSQL_2 & "CodFre         = '" & gFunTrataAspa(txtCodFre.Text) & "' ;" & vbNullChar & "  "
                ' Country name and code are written only when filled, so an update never clears
                ' stored values with blanks.
                If txtEndPai.Text <> "" Then dbsSQL_2 = dbsSQL_2 & "EndPai     = '" & gFunTrataAspa(txtEndPai.Text) & "' ;" & vbNullChar & "  "
                If txtCodPai.Text <> "" Then dbsSQL_2 = dbsSQL_2 & "CodPais    = '" & gFunTrataAspa(txtCodPai.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "Email          = '" & gFunTrataAspa(txtEMail.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "Suframa        = '" & gFunTrataAspa(txtSuframa.Text) & "' ;" & vbNullChar & "  "

                ' The main address goes into stCliente itself. The delivery and billing addresses
                ' go into StClienteEnd below.
                dbsSQL_2 = dbsSQL_2 & "EndLog     = '" & gFunTrataAspa(txtEndLog.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "EndNom     = '" & gFunTrataAspa(txtEndNom.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "EndNum     = '" & gFunTrataAspa(txtEndNum.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "EndBai     = '" & gFunTrataAspa(txtEndBai.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "EndCid     = '" & gFunTrataAspa(txtEndCid.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "EndUF      = '" & gFunTrataAspa(UCase(txtEndUF.Text)) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "EndCEP     = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP)) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "DDD        = '" & gFunTrataAspa(txtDDD.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "NumTel     = '" & gFunTrataAspa(txtNumTel.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "CodReg     = '" & gFunTrataAspa(txtCodReg.Text) & "' ;" & vbNullChar & "   "
                dbsSQL_2 = dbsSQL_2 & "NumFax     = '" & gFunTrataAspa(txtNumFax.Text) & "' ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "RazSoc     = '" & gFunTrataAspa(txtRazSoc.Text) & "' ;" & vbNullChar & "  "


                If mnCodCli = -1 Then
                    ' DtaAdt and UserIDAdd are set only on insert, so an update keeps the original
                    ' creation date and user.
                    dbsSQL_2 = dbsSQL_2 & "DtaAdt     = getdate() ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "UserIDAdd  = '" & gsUserId & "' ;" & vbNullChar & "  "
                    dbsSQL = dbsSQL & "INSERT INTO stCliente " & gFunInsertUpdate2(dbsSQL_2, 0) & "  " & vbNewLine

                    ' @SeqCli takes the new customer's identity. The address rows, the header link
                    ' and GravaControle in this batch all use it.
                    dbsSQL = dbsSQL & "SELECT @SeqCli = SCOPE_IDENTITY()  " & vbNewLine

                    If gParCodigoClienteAutoInc <> 0 Then
                        ' With automatic codes, CodCli is filled after the insert from the
                        ' identity. The digit count is the length of gParCodigoClienteFormato, so
                        ' a six-character format and identity 57 are both passed to PreencheZero.
                        dbsSQL = dbsSQL & "EXEC "
                        dbsSQL = dbsSQL & "   PreencheZero @Codigo = @SeqCli, "
                        dbsSQL = dbsSQL & "   @Digitos = " & Str(Len(gParCodigoClienteFormato)) & ", "
                        dbsSQL = dbsSQL & "   @Retorno = @CodCli OUTPUT " & vbNewLine
                        dbsSQL = dbsSQL & ""
                        dbsSQL = dbsSQL & "UPDATE "
                        dbsSQL = dbsSQL & "   stCliente "
                        dbsSQL = dbsSQL & "SET "
                        dbsSQL = dbsSQL & "   CodCli = @CodCli "
                        dbsSQL = dbsSQL & "WHERE "
                        dbsSQL = dbsSQL & "   SeqReg = @SeqCli " & vbNewLine
                    End If

                Else
                    ' An existing customer is updated by SeqReg, the value held in mnCodCli.
                    dbsSQL = dbsSQL & "UPDATE " & vbNewLine
                    dbsSQL = dbsSQL & "   stCliente " & vbNewLine
                    dbsSQL = dbsSQL & "SET " & vbNewLine
                    dbsSQL = dbsSQL & "   " & gFunInsertUpdate2(dbsSQL_2, 1) & "  " & vbNewLine
                    dbsSQL = dbsSQL & "WHERE " & vbNewLine
                    dbsSQL = dbsSQL & "   SeqReg = " & Trim(mnCodCli) & " " & vbNewLine

                    dbsSQL = dbsSQL & "SELECT @SeqCli = " & Trim(mnCodCli) & " " & vbNewLine
                End If

                ' Inclui Endereco de entrega -------------------------------------------------------------------------------------------------
                If txtEndNom_ent.Text <> "" Or txtNumTel_ent.Text <> "" Or txtCodReg_ent.Text <> "" Or gFunGetValor_masked(txtCodCgcCpf_ent) <> "" Then
                    dbsSQL_2 = ""
                    dbsSQL_2 = dbsSQL_2 & "SeqCli     = @SeqCli ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "TipEnd     = 'EN' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndNum     = '" & gFunTrataAspa(txtEndNum_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndLog     = '" & gFunTrataAspa(txtEndLog_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndNom     = '" & gFunTrataAspa(txtEndNom_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndBai     = '" & gFunTrataAspa(txtEndBai_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndCid     = '" & gFunTrataAspa(txtEndCid_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndUF      = '" & gFunTrataAspa(UCase(txtEndUF_ent.Text)) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndCEP     = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP_ent)) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "NumTel     = '" & gFunTrataAspa(txtNumTel_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodInscEst = '" & gFunTrataAspa(txtCodReg_ent.Text) & "' ;" & vbNullChar & "   "
                    dbsSQL_2 = dbsSQL_2 & "NumFax     = '" & gFunTrataAspa(txtNumFax_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "RazSoc     = '" & gFunTrataAspa(txtRazSoc_ent.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodCgcCpf  = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf_ent)) & "' ;" & vbNullChar & "  "
                    dbsSQL = dbsSQL & "IF NOT EXISTS (SELECT TipEnd FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = 'EN' ) " & vbNewLine
                    dbsSQL = dbsSQL & "   INSERT INTO StClienteEnd " & gFunInsertUpdate2(dbsSQL_2, 0) & " " & vbNewLine
                    dbsSQL = dbsSQL & "ELSE " & vbNewLine
                    dbsSQL = dbsSQL & "   UPDATE StClienteEnd SET " & gFunInsertUpdate2(dbsSQL_2, 1) & " " & vbNewLine
                    dbsSQL = dbsSQL & "   WHERE SeqCli = @SeqCli AND TipEnd = 'EN'  " & vbNewLine
                Else
                    dbsSQL = dbsSQL & "IF EXISTS (SELECT TipEnd FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = 'EN' ) " & vbNewLine
                    dbsSQL = dbsSQL & "   DELETE StClienteEnd  " & vbNewLine
                    dbsSQL = dbsSQL & "   WHERE SeqCli = @SeqCli AND TipEnd = 'EN'  " & vbNewLine
                End If

                ' Inclui Endereco de cobranca -------------------------------------------------------------------------------------------------
                If txtEndNom_cob.Text <> "" Or txtNumTel_cob.Text <> "" Or txtCodReg_cob.Text <> "" Or gFunGetValor_masked(txtCodCgcCpf_cob) <> "" Then
                    dbsSQL_2 = ""
                    dbsSQL_2 = dbsSQL_2 & "SeqCli     = @SeqCli ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "TipEnd     = 'CB' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndLog     = '" & gFunTrataAspa(txtEndLog_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndNum     = '" & gFunTrataAspa(txtEndNum_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndNom     = '" & gFunTrataAspa(txtEndNom_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndBai     = '" & gFunTrataAspa(txtEndBai_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndCid     = '" & gFunTrataAspa(txtEndCid_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndUF      = '" & gFunTrataAspa(UCase(txtEndUF_cob.Text)) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "EndCEP     = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP_cob)) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "NumTel     = '" & gFunTrataAspa(txtNumTel_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodInscEst = '" & gFunTrataAspa(txtCodReg_cob.Text) & "' ;" & vbNullChar & "   "
                    dbsSQL_2 = dbsSQL_2 & "NumFax     = '" & gFunTrataAspa(txtNumFax_cob.Text) & "' ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "RazSoc     = '" & gFunTrataAspa(txtRazSoc_cob.Text) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodCgcCpf  = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf_cob)) & "' ;" & vbNullChar & "  "

                    dbsSQL = dbsSQL & "IF NOT EXISTS (SELECT TipEnd FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = 'CB' ) " & vbNewLine
                    dbsSQL = dbsSQL & "   INSERT INTO StClienteEnd " & gFunInsertUpdate2(dbsSQL_2, 0) & " " & vbNewLine
                    dbsSQL = dbsSQL & "ELSE " & vbNewLine
                    dbsSQL = dbsSQL & "   UPDATE StClienteEnd SET " & gFunInsertUpdate2(dbsSQL_2, 1) & " " & vbNewLine
                    dbsSQL = dbsSQL & "   WHERE SeqCli = @SeqCli AND TipEnd = 'CB'  " & vbNewLine
                Else
                    dbsSQL = dbsSQL & "IF EXISTS (SELECT TipEnd FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = 'CB' ) " & vbNewLine
                    dbsSQL = dbsSQL & "   DELETE StClienteEnd  " & vbNewLine
                    dbsSQL = dbsSQL & "   WHERE SeqCli = @SeqCli AND TipEnd = 'CB'  " & vbNewLine
                End If

                ' -------------------------------------------------------------------------------------------------

                dbsSQL = dbsSQL & "UPDATE " & vbNewLine
                dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
                dbsSQL = dbsSQL & "SET " & vbNewLine
                dbsSQL = dbsSQL & "   SeqCli = @SeqCli " & vbNewLine
                dbsSQL = dbsSQL & "WHERE " & vbNewLine
                dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND " & vbNewLine
                dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " AND " & vbNewLine
                dbsSQL = dbsSQL & "   CodMov = " & Str(mnCodDoc) & "  " & vbNewLine

            Else

                ' When the customer is neither new nor edited, the batch only points the header at
                ' the customer already chosen.
                dbsSQL = dbsSQL & "SELECT @SeqCli = " & Trim(mnCodCli) & " " & vbNewLine
                dbsSQL = dbsSQL & " " & vbNewLine
                dbsSQL = dbsSQL & "UPDATE " & vbNewLine
                dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
                dbsSQL = dbsSQL & "SET " & vbNewLine
                dbsSQL = dbsSQL & "   SeqCli = @SeqCli " & vbNewLine
                dbsSQL = dbsSQL & "WHERE " & vbNewLine
                dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND  " & vbNewLine
                dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " AND  " & vbNewLine
                dbsSQL = dbsSQL & "   CodMov = " & Str(mnCodDoc) & "  " & vbNewLine
            End If ' If mnCodCli = -1 Then
            dbsSQL = dbsSQL & " " & vbNewLine
            ' GravaControle records @SeqCli, so the SELECT below can read the customer id back
            ' through @@SPID on cn.
            dbsSQL = dbsSQL & "EXEC GravaControle "
            dbsSQL = dbsSQL & "   @Identidade = @SeqCli "

            ' This execution passes no error-text argument. On failure the status window closes
            ' and the save ends with cn closed.
            If gFunExeSQL(cn, dbsSQL, False) Then
                dbsSQL = ""
                dbsSQL = dbsSQL & "SELECT "
                dbsSQL = dbsSQL & "   Identidade AS SeqCli "
                dbsSQL = dbsSQL & "FROM  "
                dbsSQL = dbsSQL & "   SysControle "
                dbsSQL = dbsSQL & "WHERE "
                dbsSQL = dbsSQL & "   SysControle.SPID = @@SPID "


                If gSubOpenDynaset(cn, dbsSQL, dbsGrava01) Then
                    If dbsGrava01.Read() Then
                        ' The screen code is refreshed only for automatic codes and a non-zero id.
                        ' The id is padded with zeros to the length of gParCodigoClienteFormato,
                        ' so with length 6 the id 57 shows as 000057.
                        If gParCodigoClienteAutoInc <> 0 Then
                            If gFunMostra(dbsGrava01, "SeqCli", 0) <> 0 Then
                                gSubSetValor_masked(txtCodCli, Format(gFunMostra(dbsGrava01, "SeqCli", 0), New String("0", Len(gParCodigoClienteFormato))), False)
                            End If
                        End If
                        ' mnCodCli takes the stored identity. A new customer's -1 is replaced, so
                        ' the next save updates instead of inserting, and the receivables below
                        ' use the real id.
                        mnCodCli = gFunMostra(dbsGrava01, "SeqCli", 0)
                    End If
                    dbsGrava01.Close()
                End If
            Else
                frmGENStatus.Close()
                System.Windows.Forms.Cursor.Current = Cursors.Default
                cn.Close()
                Exit Sub
            End If
        End If '(vSeqCli <> mnCodCli) Or (cmdAltCad.Tag = 1) Then

        ' Grava o Frete                   ---------------------------------------------------------------------------------------------
        If Trim(txtCodFre.Text) <> "" Then
            ' Freight is saved only when a carrier code is filled. The header and customer batches
            ' have already run, so exiting here leaves them written.
            If mFunGravaFrete() = False Then
                cn.Close()

                Exit Sub
            End If
        End If

        ' Se chegou ate aqui esta td ok, grava os itens -------------------
        frmGENStatus.lblStatus.Text = "Gravando Itens de venda"
        frmGENStatus.Refresh()

        Dim psqlDelItem As String

        sqlSubMat = ""
        dbsSQL = ""
        ' The item batch declares its own @CodDoc. Variables from the header batch do not carry
        ' over, because each execution is a separate batch.
        dbsSQL = dbsSQL & "DECLARE " & vbNewLine
        dbsSQL = dbsSQL & "   @SeqRegItem   Integer, " & vbNewLine
        dbsSQL = dbsSQL & "   @CodDoc       Integer, " & vbNewLine
        dbsSQL = dbsSQL & "   @CodMat       char(10), " & vbNewLine 'Alterado 08/10/2015
        dbsSQL = dbsSQL & "   @SeqAlt       Integer " & vbNewLine

        dbsSQL = dbsSQL & " " & vbNewLine
        dbsSQL = dbsSQL & "SELECT " & vbNewLine
        ' @CodDoc is the header's CodMov from mnCodDoc, and @SeqAlt is the SeqAlt read back after
        ' the header write.
        dbsSQL = dbsSQL & "   @CodDoc = " & Str(mnCodDoc) & " , " & vbNewLine
        dbsSQL = dbsSQL & "   @SeqAlt = " & Str(vSeqAlt) & " " & vbNewLine

        ' mNotaItem is indexed by grid row, so mNotaItem(i) describes row i. The loop stops one
        ' short of the last grid row, which is never saved: with 5 rows it reads 0 to 3.
        For i = 0 To sprItens.Rows.Count - 2

            vCodProduto = mNotaItem(i).CodPrd
            vCodVar = mNotaItem(i).CodVar
            ' Rows with Hab 0 set vFlaDevolve and are written below. Rows with any other Hab still
            ' enter sqlSubMat, so their stored rows survive the delete cursor but are not
            ' rewritten.
            If mNotaItem(i).Hab = 0 Then
                vFlaDevolve = True ' Itens que foram desabilitados pelo usuario continuam na apresentacao, mas nao sao gravados
            Else
                vFlaDevolve = False
            End If

            ' A row with a blank product code is skipped entirely. It is not added to sqlSubMat
            ' either, so a stored item matching it would fall to the delete cursor.
            If Trim(vCodProduto) <> "" Then

                vQtdAtual = mNotaItem(i).Qtde
                ' vVlrDevol is the unit price. It feeds VlrUnit, the computed VlrTotal, VlrSemDesc
                ' on new-material rows and the PIS and COFINS base.
                vVlrDevol = mNotaItem(i).VlrVenda
                vPerDesc = mNotaItem(i).PerDesc
                vVlrTotalItem = mNotaItem(i).VlrTotal
                vPerICMSSimples = mNotaItem(i).AliICMSItem
                vPerIcms = mNotaItem(i).AliICMS
                vPerIpi = mNotaItem(i).AliIPI
                vSeqHis = mNotaItem(i).SeqHis
                vSeqBdg = mNotaItem(i).SeqBdg
                vSeqCtb = mNotaItem(i).SeqCtb
                vSeqSub = mNotaItem(i).SeqSub
                ' The CST from mFunGetCST and the item CFOP are the pair CFO_mFunSeek uses to find
                ' the matching msCodCFOP entry.
                vSitTrib = mFunGetCST(mNotaItem(i).SitTrib)
                i_CFO = CFO_mFunSeek(vSitTrib, mNotaItem(i).CodCfo)



                ' When CFO_mFunSeek returns a negative index, these variables keep the previous
                ' item's values, or 0 on the first item, because they are declared outside the
                ' loop.
                If i_CFO >= 0 Then
                    vAliCreditoSN = msCodCFOP(i_CFO).AliICMSCreSN
                    vAliPIS = msCodCFOP(i_CFO).AliPIS
                    vAliCOFINS = msCodCFOP(i_CFO).AliCOFINS

                    ' The credit-base rates start equal to the CFOP rates. The PIS and COFINS
                    ' steps below may replace them with the item's explicit rate.
                    vAliBaseCreditoPIS = msCodCFOP(i_CFO).AliPIS
                    vAliBaseCreditoCOFINS = msCodCFOP(i_CFO).AliCOFINS

                End If

                ' The Simples Nacional credit value comes from the item on every row, unlike the
                ' rate, which depends on the CFOP lookup.
                vVlrCreditoSN = mNotaItem(i).VlrIcmsCreSN

                ' Each kept row adds one bracketed condition ending in OR, built on the same keys
                ' as the item INSERT or UPDATE. The delete cursor then spares rows that match what
                ' this save keeps.
                If Trim(vCodProduto) <> gParCodigoMaterialNovo Then
                    sqlSubMat = sqlSubMat & "("
                    sqlSubMat = sqlSubMat & "   CodMovSeq   = 0 AND "
                    sqlSubMat = sqlSubMat & "   CodMat      = '" & gFunTrataAspa(vCodProduto) & "' AND "
                    sqlSubMat = sqlSubMat & "   CodMatSeq   = " & Trim(mNotaItem(i).CodMatSeq) & " AND "
                    sqlSubMat = sqlSubMat & "   CodVar      = '" & gFunTrataAspa(vCodVar) & "'"
                    sqlSubMat = sqlSubMat & ") OR "
                Else
                    ' Rows with the new-material code are matched by SeqAlt equal to the grid row
                    ' index, the value the item write stores for them. Their CodVar is zeros of
                    ' the length of gParCodigoSubMatFormato, such as 000 for a three-character
                    ' format.
                    sqlSubMat = sqlSubMat & "("
                    sqlSubMat = sqlSubMat & "   CodMovSeq   = 0 AND "
                    sqlSubMat = sqlSubMat & "   CodMat      = '" & gParCodigoMaterialNovo & "' AND "
                    sqlSubMat = sqlSubMat & "   CodVar      = '" & New String("0", Len(gParCodigoSubMatFormato)) & "' AND "
                    sqlSubMat = sqlSubMat & "   CodMatSeq   = 0 AND "
                    sqlSubMat = sqlSubMat & "   SeqAlt      = " & Str(i) & " "
                    sqlSubMat = sqlSubMat & ") OR "
                End If

                If vFlaDevolve = True Then
                    dbsSQL_2 = ""
                    ' TipMov 'VEND' is the value every lookup and the delete cursor filter on,
                    ' which keeps these rows apart from other movement types in stMovItemVda.
                    dbsSQL_2 = dbsSQL_2 & "TipMov     = 'VEND' ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "SeqEmp     = " & Str(mnSeqEmp) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodLoj     = " & Str(mnCodLoj) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodMov     = @CodDoc ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodMovSeq  = 0 ;" & vbNullChar & "  "
                    ' SeqOrdDoc stores the grid position, so the stored items keep the order shown
                    ' on screen.
                    dbsSQL_2 = dbsSQL_2 & "SeqOrdDoc  = " & Trim(i) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "Qtde       = " & Str(vQtdAtual) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "DtaAdi     = getdate() ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "UserID     = '" & gsUserId & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrUnit    = " & Str(vVlrDevol) & " ;" & vbNullChar & "  "
                    ' Complementary and adjustment notes keep the item's own total. Other notes
                    ' let SQL round unit price times quantity to two places, so 10.555 × 3 =
                    ' 31.665 is stored as 31.67.
                    If mnNotFlaCpl = True Or mnNotFlaAju = True Then
                        dbsSQL_2 = dbsSQL_2 & "VlrTotal   = " & Str(mNotaItem(i).VlrTotal) & " ;" & vbNullChar & "  "
                    Else
                        dbsSQL_2 = dbsSQL_2 & "VlrTotal   = round((" & Str(vVlrDevol) & " * " & Str(vQtdAtual) & " ), 2) ;" & vbNullChar & "  "
                    End If
                    dbsSQL_2 = dbsSQL_2 & "Descricao  = '" & gFunTrataAspa(mNotaItem(i).Descricao) & "' ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "PerDesc    = " & Str(vPerDesc) & " ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "PerIPI     = " & Str(vPerIpi) & ";" & vbNullChar & "  "
                    ' VlrIPI is sent only for complementary and adjustment notes. On other notes
                    ' the column is left out of the fragment, so an update keeps the stored value.
                    If mnNotFlaCpl = True Or mnNotFlaAju = True Then
                        dbsSQL_2 = dbsSQL_2 & "VlrIPI = " & Str(mNotaItem(i).VlrIPI) & ";" & vbNullChar & "  "
                    End If

                    dbsSQL_2 = dbsSQL_2 & "ClasFis    = '" & gFunTrataAspa(mNotaItem(i).ClasFis) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "IndIBPT_NAC = " & Str(mNotaItem(i).IndIBPT_NAC) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "IndIBPT_EST = " & Str(mNotaItem(i).IndIBPT_EST) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "IndIBPT_IMP = " & Str(mNotaItem(i).IndIBPT_IMP) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "TotTrib     = " & Str(mNotaItem(i).TotTrib) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "TotTrib_EST = " & Str(mNotaItem(i).TotTrib_EST) & " ;" & vbNullChar & "  "
                    ' SitTrib is stored as the item holds it. The lookup above used the value
                    ' passed through mFunGetCST instead.
                    dbsSQL_2 = dbsSQL_2 & "SitTrib    = '" & gFunTrataAspa(mNotaItem(i).SitTrib) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodCfo     = '" & gFunTrataAspa(mNotaItem(i).CodCfo) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaServ    = " & Str(mNotaItem(i).FlaServ) & " ;" & vbNullChar & "  "

                    ' The import addition, sequence, discount and maker code of the item are
                    ' stored on every row, empty or zero when the note is not an import.
                    dbsSQL_2 = dbsSQL_2 & "ImpNumAdi = '" & gFunTrataAspa(mNotaItem(i).ImpNumAdi) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "ImpNumSeq = '" & gFunTrataAspa(mNotaItem(i).ImpNumSeq) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "ImpDesDI  =  " & Str(mNotaItem(i).ImpDesDI) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "ImpCodFab = '" & gFunTrataAspa(mNotaItem(i).ImpCodFab) & "' ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "vAFRMM    =  " & Str(mNotaItem(i).vAFRMM) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "xPed      = '" & gFunTrataAspa(mNotaItem(i).xPed) & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "nItemPed  = '" & gFunTrataAspa(mNotaItem(i).nItemPed) & "' ;" & vbNullChar & "  "

                    ' The item's share of discount, freight, insurance and other costs is stored
                    ' here. The same values also enter the PIS and COFINS base when CST 01 is
                    ' chosen.
                    dbsSQL_2 = dbsSQL_2 & "VlrDesconto    = " & Str(mNotaItem(i).VlrDesconto) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrFrete       = " & Str(mNotaItem(i).VlrFrete) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrFreteIPI    = " & Str(mNotaItem(i).VlrFreteIPI) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrSeguro      = " & Str(mNotaItem(i).VlrSeguro) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrOutro       = " & Str(mNotaItem(i).VlrOutro) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrICMSDeson   = " & Str(mNotaItem(i).VlrICMSDeson) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaNaoTot      = " & Str(mNotaItem(i).FlaNaoTot) & " ;" & vbNullChar & "  "

                    ' -1 marks "no item ICMS rate" and is stored as NULL.
                    dbsSQL_2 = dbsSQL_2 & "AliICMSitem = " & IIf(vPerICMSSimples = -1, "NULL", Str(vPerICMSSimples)) & " ;" & vbNullChar & "  "
                    ' A zero ST rate is stored as NULL, not 0.
                    dbsSQL_2 = dbsSQL_2 & "AliICMSST = " & IIf(mNotaItem(i).AliICMSST <> 0, Str(mNotaItem(i).AliICMSST), "NULL") & " ;" & vbNullChar & "  "
                    ' AliICMSCreSN uses the rate from the CFOP lookup, while VlrIcmsCreSN is the
                    ' item's own value.
                    dbsSQL_2 = dbsSQL_2 & "AliICMSCreSN   = " & Str(vAliCreditoSN) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrIcmsCreSN   = " & Str(vVlrCreditoSN) & " ;" & vbNullChar & "  "

                    ' The three FCP groups, plain, ST and retained ST, are each stored as base,
                    ' rate and value straight from the item.
                    dbsSQL_2 = dbsSQL_2 & "vBCFCP         = " & Str(mNotaItem(i).vBCFCP) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pFCP           = " & Str(mNotaItem(i).pFCP) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vFCP           = " & Str(mNotaItem(i).vFCP) & " ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "vBCFCPST       = " & Str(mNotaItem(i).vBCFCPST) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pFCPST         = " & Str(mNotaItem(i).pFCPST) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vFCPST         = " & Str(mNotaItem(i).vFCPST) & " ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "vBCFCPSTRet    = " & Str(mNotaItem(i).vBCFCPSTRet) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pFCPSTRet      = " & Str(mNotaItem(i).pFCPSTRet) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vFCPSTRet      = " & Str(mNotaItem(i).vFCPSTRet) & " ;" & vbNullChar & "  " 'usado nas notas de ST

                    dbsSQL_2 = dbsSQL_2 & "pST            = " & Str(mNotaItem(i).pST) & " ;" & vbNullChar & "  "

                    ' The ICMS of the operation, the deferral percentage and the deferred amount
                    ' come from the item without change.
                    dbsSQL_2 = dbsSQL_2 & "vICMSOp        = " & Str(mNotaItem(i).vICMSOp) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pDif           = " & Str(mNotaItem(i).pDif) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vICMSDif       = " & Str(mNotaItem(i).vICMSDif) & " ;" & vbNullChar & "  "

                    Dim IEGrpTrib As Boolean

                    ' IEGrpTrib starts True and turns False for CST 40, 41 or 50, whether the code
                    ' is held as two digits or inside a longer one: "040" gives Mid "40". When it
                    ' is False, PIS and COFINS cannot reach CST 01.
                    IEGrpTrib = True
                    '31/05/2019 Nota fiscal de devolucao (61053), CFOP 1411, estava indo para o arquivo xml ICMS00 e com aliq de 23%
                    'As naturezas  que possuem sitTrib do IcmsDesonerado 40,41,50 nao vai para os resumos de composicao
                    If mNotaItem(i).SitTrib = "40" Or Trim(Mid(mNotaItem(i).SitTrib, 2, 3)) = "40" Then
                        IEGrpTrib = False
                    ElseIf mNotaItem(i).SitTrib = "41" Or Trim(Mid(mNotaItem(i).SitTrib, 2, 3)) = "41" Then
                        IEGrpTrib = False
                    ElseIf mNotaItem(i).SitTrib = "50" Or Trim(Mid(mNotaItem(i).SitTrib, 2, 3)) = "50" Then
                        IEGrpTrib = False
                    End If

                    Dim dblAliPIS As Decimal

                    ' Source of the PIS rate: CF-e cancellations and returns keep the item's own
                    ' rate, as does vFlaNaoCalc. Otherwise the CFOP rate is used, and -1 from the
                    ' CFOP is stored as NULL.
                    If vFlaNFeCanCFe = True Or vFlaNFeDevCFe = True Then
                        dblAliPIS = mNotaItem(i).AliPIS
                        dbsSQL_2 = dbsSQL_2 & "AliPIS     = " & Str(mNotaItem(i).AliPIS) & " ;" & vbNullChar & "  "
                    Else
                        If vFlaNaoCalc = True Then
                            dblAliPIS = mNotaItem(i).AliPIS
                            dbsSQL_2 = dbsSQL_2 & "AliPIS     = " & Str(mNotaItem(i).AliPIS) & " ;" & vbNullChar & "  "
                        Else
                            ' A CFOP rate of -1 is stored as NULL and stays -1 in dblAliPIS. It
                            ' then passes the entry test below only when
                            ' vFlaTrocoNfComEstFinalCons is set.
                            dblAliPIS = vAliPIS 'valor do CFOP
                            dbsSQL_2 = dbsSQL_2 & "AliPIS     = " & IIf(vAliPIS <> -1, Str(vAliPIS), "NULL") & " ;" & vbNullChar & "  "
                        End If
                    End If

                    Dim dblAliquotaPIS As Decimal
                    Dim dblVlrBasePIS As Decimal
                    Dim strCST As String

                    ' vCodSer is the emission-type index as text, so PIS is only worked out when
                    ' the index is 0. It also needs either vFlaTrocoNfComEstFinalCons or an
                    ' explicit rate; otherwise CST 07 with zero rate and base.
                    If (vFlaTrocoNfComEstFinalCons = True Or dblAliPIS <> -1) And vCodSer = 0 Then 'c-tb
                        If dblAliPIS <> -1 Then
                            ' An explicit rate replaces the CFOP value for the CST choice below.
                            ' The variable is not reset per item, so it carries into the next item
                            ' when that item's CFOP lookup fails.
                            vAliBaseCreditoPIS = dblAliPIS
                        End If

                        ' Mapping of the rate to a CST: -1 on a Simples Nacional issuer gives 99,
                        ' and 0 gives 07. -4 to -9 carry the CST in the sign, so -6 gives "06". 98
                        ' or -49 give 98. A positive rate on a taxable item gives 01 with a base.
                        ' Anything else gives 07.
                        If mnFlaSN = True And dblAliPIS = -1 Then
                            dblAliquotaPIS = 0
                            dblVlrBasePIS = 0
                            strCST = "99" 'Outras Operacoes

                        ElseIf vAliBaseCreditoPIS = 0 Then 'isento
                            dblAliquotaPIS = 0
                            dblVlrBasePIS = 0
                            strCST = "07"
                        ElseIf vAliBaseCreditoPIS = -4 Or vAliBaseCreditoPIS = -5 Or vAliBaseCreditoPIS = -6 Or vAliBaseCreditoPIS = -7 Or vAliBaseCreditoPIS = -8 Or vAliBaseCreditoPIS = -9 Then
                            dblAliquotaPIS = 0
                            dblVlrBasePIS = 0
                            strCST = Format(vAliBaseCreditoPIS * -1, "00")

                        ElseIf vAliBaseCreditoPIS = 98 Or vAliBaseCreditoPIS = -49 Then 'Outros
                            dblAliquotaPIS = 0
                            dblVlrBasePIS = 0
                            strCST = "98"
                        ElseIf IEGrpTrib = True And (vAliPIS <> 0 Or vAliBaseCreditoPIS > 0) Then 'Operacao com credito ou Aliquota positiva
                            strCST = "01"
                            ' The base is the rounded unit value times quantity, plus freight,
                            ' insurance and other costs, minus the discount. For example, 10.50 ×
                            ' 3 = 31.50, + 2.00 + 0 + 1.00 − 1.50 = 33.00. Imports leave other
                            ' costs out, and mnFlaIsentoICMS_PisCofins also subtracts the item
                            ' ICMS.
                            dblVlrBasePIS = Math.Round(vVlrDevol * vQtdAtual, 2)
                            If mnCFOFlaImp Then
                                dblVlrBasePIS = dblVlrBasePIS + mNotaItem(i).VlrFrete + mNotaItem(i).VlrSeguro - mNotaItem(i).VlrDesconto
                            Else
                                dblVlrBasePIS = dblVlrBasePIS + mNotaItem(i).VlrFrete + mNotaItem(i).VlrSeguro + mNotaItem(i).VlrOutro - mNotaItem(i).VlrDesconto
                                If mnFlaIsentoICMS_PisCofins Then
                                    dblVlrBasePIS = dblVlrBasePIS - mNotaItem(i).VlrICms
                                End If
                            End If
                            ' A CFOP rate of -1 that still reaches the taxed branch (vAliPIS <> 0)
                            ' takes the form-level rate mnAliPIS.
                            If vAliBaseCreditoPIS = -1 Then
                                dblAliquotaPIS = mnAliPIS
                            Else
                                dblAliquotaPIS = vAliBaseCreditoPIS
                            End If
                        Else
                            dblAliquotaPIS = 0
                            dblVlrBasePIS = 0
                            strCST = "07"
                        End If
                    Else 'Isento
                        dblAliquotaPIS = 0
                        dblVlrBasePIS = 0
                        strCST = "07"
                    End If
                    ' pPIS, VlrBasePIS and CSTPIS are set in every branch above, so they are never
                    ' NULL. Only AliPIS can be.
                    dbsSQL_2 = dbsSQL_2 & "pPIS        = " & Str(dblAliquotaPIS) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrBasePIS  = " & Str(dblVlrBasePIS) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CSTPIS      = '" & strCST & "' ;" & vbNullChar & "  "
                    ' The import-duty rate and value are filled only for import CFOPs and set to
                    ' NULL otherwise, so editing a note away from an import clears them.
                    If mnCFOFlaImp Then
                        dbsSQL_2 = dbsSQL_2 & "AliII = " & Str(mNotaItem(i).AliII) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrII = " & Str(mNotaItem(i).VlrII) & " ;" & vbNullChar & "  "
                    Else
                        dbsSQL_2 = dbsSQL_2 & "AliII = NULL ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrII = NULL ;" & vbNullChar & "  "
                    End If

                    Dim dblAliCOFINS As Decimal
                    ' COFINS follows the same rules as PIS above. A CFOP rate of -1 is stored as
                    ' NULL and kept as -1 for the CST choice.
                    If vFlaNFeCanCFe = True Or vFlaNFeDevCFe = True Then
                        dblAliCOFINS = mNotaItem(i).AliCOFINS
                        dbsSQL_2 = dbsSQL_2 & "AliCofins  = " & Str(mNotaItem(i).AliCOFINS) & " ;" & vbNullChar & "  "
                    Else
                        If vFlaNaoCalc = True Then
                            dblAliCOFINS = mNotaItem(i).AliCOFINS
                            dbsSQL_2 = dbsSQL_2 & "AliCofins  = " & Str(mNotaItem(i).AliCOFINS) & " ;" & vbNullChar & "  "
                        Else
                            If vAliCOFINS <> -1 Then 'valor do CFOP
                                dblAliCOFINS = vAliCOFINS
                                dbsSQL_2 = dbsSQL_2 & "AliCofins  = " & Str(vAliCOFINS) & " ;" & vbNullChar & "  "
                            Else
                                dblAliCOFINS = -1
                                dbsSQL_2 = dbsSQL_2 & "AliCofins  = NULL ;" & vbNullChar & "  "
                            End If
                        End If
                    End If

                    Dim dblAliquotaCOFINS As Decimal
                    Dim dblVlrBaseCOFINS As Decimal
                    Dim strCST2 As String

                    ' Uses the same entry test as PIS, with dblAliCOFINS. For example, a CFOP
                    ' COFINS rate of 7.6 on a taxable item gives CST 01 with pCOFINS 7.6.
                    If (vFlaTrocoNfComEstFinalCons = True Or dblAliCOFINS <> -1) And vCodSer = 0 Then 'c-tb
                        If dblAliCOFINS <> -1 Then
                            vAliBaseCreditoCOFINS = dblAliCOFINS
                        End If
                        If mnFlaSN = True And dblAliCOFINS = -1 Then
                            dblAliquotaCOFINS = 0
                            dblVlrBaseCOFINS = 0
                            strCST2 = "99" 'Outras Operacoes
                        ElseIf vAliBaseCreditoCOFINS = 0 Then
                            dblAliquotaCOFINS = 0
                            dblVlrBaseCOFINS = 0
                            strCST2 = "07"
                        ElseIf vAliBaseCreditoCOFINS = -4 Or vAliBaseCreditoCOFINS = -5 Or vAliBaseCreditoCOFINS = -6 Or vAliBaseCreditoCOFINS = -7 Or vAliBaseCreditoCOFINS = -8 Or vAliBaseCreditoCOFINS = -9 Then
                            dblAliquotaCOFINS = 0
                            dblVlrBaseCOFINS = 0
                            strCST2 = Format(vAliBaseCreditoCOFINS * -1, "00")

                        ElseIf vAliBaseCreditoCOFINS = 98 Or vAliBaseCreditoCOFINS = -49 Then 'Outros
                            dblAliquotaCOFINS = 0
                            dblVlrBaseCOFINS = 0
                            strCST2 = "98"
                        ElseIf IEGrpTrib = True And (vAliCOFINS <> 0 Or vAliBaseCreditoCOFINS > 0) Then 'Operacao com credito ou aliquota positiva
                            strCST2 = "01"

                            ' Same base as PIS: for example, 31.50 + freight + insurance + other −
                            ' discount. Imports exclude other costs, and the isento flag also
                            ' removes the item ICMS.
                            dblVlrBaseCOFINS = Math.Round(vVlrDevol * vQtdAtual, 2)
                            If mnCFOFlaImp Then
                                dblVlrBaseCOFINS = dblVlrBaseCOFINS + mNotaItem(i).VlrFrete + mNotaItem(i).VlrSeguro - mNotaItem(i).VlrDesconto
                            Else
                                dblVlrBaseCOFINS = dblVlrBaseCOFINS + mNotaItem(i).VlrFrete + mNotaItem(i).VlrSeguro + mNotaItem(i).VlrOutro - mNotaItem(i).VlrDesconto
                                If mnFlaIsentoICMS_PisCofins Then
                                    dblVlrBaseCOFINS = dblVlrBaseCOFINS - mNotaItem(i).VlrICms
                                End If
                            End If

                            If vAliBaseCreditoCOFINS = -1 Then
                                dblAliquotaCOFINS = mnAliCOFINS
                            Else
                                dblAliquotaCOFINS = vAliBaseCreditoCOFINS
                            End If
                        Else
                            dblAliquotaCOFINS = 0
                            dblVlrBaseCOFINS = 0
                            strCST2 = "07"
                        End If
                    Else 'isento
                        dblAliquotaCOFINS = 0
                        dblVlrBaseCOFINS = 0
                        strCST2 = "07"
                    End If
                    ' As with PIS, the rate, base and CST are set in every branch, so none of the
                    ' three is NULL.
                    dbsSQL_2 = dbsSQL_2 & "pCOFINS     = " & Str(dblAliquotaCOFINS) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrBaseCOFINS = " & Str(dblVlrBaseCOFINS) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CSTCOFINS   = '" & strCST2 & "' ;" & vbNullChar & "  "

                    ' The ICMS rate, base and value come from the item as held in mNotaItem,
                    ' without being recomputed here.
                    dbsSQL_2 = dbsSQL_2 & "PerIcms        = " & Str(vPerIcms) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "VlrBase        = " & Str(mNotaItem(i).VlrBase) & " ;" & vbNullChar & "  "

                    ' The four manual-change flags and the two rate-change flags are stored as
                    ' numbers straight from the item.
                    dbsSQL_2 = dbsSQL_2 & "FlaBasAlt      = " & Str(mNotaItem(i).FlaBasAlt) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaICMSAlt     = " & Str(mNotaItem(i).FlaICMSAlt) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaBasSTAlt    = " & Str(mNotaItem(i).FlaBasSTAlt) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaICMSSTAlt   = " & Str(mNotaItem(i).FlaICMSSTAlt) & " ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "FlaAliICMSEstAlt = " & Str(mNotaItem(i).FlaAliICMSEstAlt) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaAliICMSOutAlt = " & Str(mNotaItem(i).FlaAliICMSOutAlt) & " ;" & vbNullChar & "  "

                    dbsSQL_2 = dbsSQL_2 & "VlrICMS        = " & Str(mNotaItem(i).VlrICms) & ";" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "AliICMSEst     = " & Str(mNotaItem(i).AliICMSEst) & ";" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "AliICMSOut     = " & Str(mNotaItem(i).AliICMSOut) & ";" & vbNullChar & "  "

                    ' Complementary and adjustment notes keep the ST values typed by the user. A
                    ' VlrMVA of -1 still stores NULL for the MVA alone.
                    If mnNotFlaCpl = True Or mnNotFlaAju = True Then ' Complementar assume o valor digitado !!
                        If mNotaItem(i).VlrMVA = -1 Then
                            dbsSQL_2 = dbsSQL_2 & "VlrMVA     = NULL ;" & vbNullChar & "  "
                        Else
                            dbsSQL_2 = dbsSQL_2 & "VlrMVA     = " & Str(mNotaItem(i).VlrMVA) & " ;" & vbNullChar & "  "
                        End If
                        dbsSQL_2 = dbsSQL_2 & "VlrBaseSub     = " & Str(mNotaItem(i).VlrBaseSub) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrIcmsSub     = " & Str(mNotaItem(i).VlrIcmsSub) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrBaseSubCpa  = " & Str(mNotaItem(i).VlrBaseSubCpa) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrIcmsSubCpa  = " & Str(mNotaItem(i).VlrIcmsSubCpa) & " ;" & vbNullChar & "  "
                    Else
                        ' On normal notes, a VlrMVA of -1 means the item has no ST, so all five ST
                        ' columns go NULL rather than 0.
                        If (mNotaItem(i).VlrMVA) <> -1 Then
                            dbsSQL_2 = dbsSQL_2 & "VlrMVA         = " & Str(mNotaItem(i).VlrMVA) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrBaseSub     = " & Str(mNotaItem(i).VlrBaseSub) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrIcmsSub     = " & Str(mNotaItem(i).VlrIcmsSub) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrBaseSubCpa  = " & Str(mNotaItem(i).VlrBaseSubCpa) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrIcmsSubCpa  = " & Str(mNotaItem(i).VlrIcmsSubCpa) & " ;" & vbNullChar & "  "
                        Else
                            dbsSQL_2 = dbsSQL_2 & "VlrMVA         = NULL ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrBaseSub     = NULL ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrIcmsSub     = NULL ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrBaseSubCpa  = NULL ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "VlrIcmsSubCpa  = NULL ;" & vbNullChar & "  "
                        End If
                    End If
                    ' The destination-state sharing fields are stored per item. The header totals
                    ' for them come from mnFCPUFDest, mnICMSUFDest and mnICMSUFRemet or from the
                    ' typed boxes.
                    dbsSQL_2 = dbsSQL_2 & "vBCUFDest      = " & Str(mNotaItem(i).vBCUFDest) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pFCPUFDest     = " & Str(mNotaItem(i).pFCPUFDest) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pICMSUFDest    = " & Str(mNotaItem(i).pICMSUFDest) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pICMSInter     = " & Str(mNotaItem(i).pICMSInter) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "pICMSInterPart = " & Str(mNotaItem(i).pICMSInterPart) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vFCPUFDest     = " & Str(mNotaItem(i).vFCPUFDest) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vICMSUFDest    = " & Str(mNotaItem(i).vICMSUFDest) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "vICMSUFRemet   = " & Str(mNotaItem(i).vICMSUFRemet) & " ;" & vbNullChar & "  "

                    ' Complementary and adjustment notes store the item's SeqRegDev in SeqHis.
                    ' Otherwise a zero history, budget, account or sub-account is stored as NULL.
                    dbsSQL_2 = dbsSQL_2 & "SeqHis     =  " & IIf(mnNotFlaCpl = True Or mnNotFlaAju = True, Str(mNotaItem(i).SeqRegDev), IIf(vSeqHis <> 0, Str(vSeqHis), "NULL")) & " ;" & vbNullChar & "  "
                    ' A zero budget, account or sub-account is each stored as NULL, judged one at
                    ' a time.
                    dbsSQL_2 = dbsSQL_2 & "SeqBudget  =  " & IIf(vSeqBdg <> 0, Str(vSeqBdg), "NULL") & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "SeqCodCta  =  " & IIf(vSeqCtb <> 0, Str(vSeqCtb), "NULL") & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "SeqCodSubCta =  " & IIf(vSeqSub <> 0, Str(vSeqSub), "NULL") & " ;" & vbNullChar & "  "

                    ' Every item gets the header's order link from mnCodMovOrc, mnSeqEmpOrc and
                    ' mnCodLojOrc. Each part is written NULL when it is 0, judged separately.
                    dbsSQL_2 = dbsSQL_2 & "CodPed     = " & IIf(mnCodMovOrc = 0, "null", Str(mnCodMovOrc)) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "SeqEmpPed  = " & IIf(mnSeqEmpOrc = 0, "null", Str(mnSeqEmpOrc)) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodLojPed  = " & IIf(mnCodLojOrc = 0, "null", Str(mnCodLojOrc)) & " ;" & vbNullChar & "  "

                    ' A validity value that IsDate rejects, including an empty one, is stored as
                    ' NULL.
                    If Not IsDate(mNotaItem(i).DtaValidade) Then
                        dbsSQL_2 = dbsSQL_2 & "DtaValidade = null ;" & vbNullChar & "  "
                    Else
                        dbsSQL_2 = dbsSQL_2 & "DtaValidade = '" & Format(mNotaItem(i).DtaValidade, "yyyyMMdd") & "' ;" & vbNullChar & "  "
                    End If


                    ' vbNullChar ends every fragment of dbsSQL_2, so a null character inside the
                    ' unit text would split the value; it is replaced with a space first.
                    dbsSQL_2 = dbsSQL_2 & "UN        = '" & gFunTrataAspa(gFunStrSubstitui(mNotaItem(i).Un, vbNullChar, " ")) & "' ;" & vbNullChar & "  "


                    If Trim(vCodProduto) = gParCodigoMaterialNovo Then
                        ' New-material rows store the unit price as VlrSemDesc, with FlaDesLiv 1
                        ' and FatorMulPg 1. Regular items take VlrSemDesc from the item and
                        ' FlaDesLiv 0.
                        dbsSQL_2 = dbsSQL_2 & "CodMat     = '" & gParCodigoMaterialNovo & "' ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodVar     = '" & New String("0", Len(gParCodigoSubMatFormato)) & "' ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodMatSeq  = 0 ;" & vbNullChar & "  "
                        ' Here SeqAlt is the grid row index, not @SeqAlt. This is what tells
                        ' several new-material rows on one invoice apart.
                        dbsSQL_2 = dbsSQL_2 & "SeqAlt     = " & Str(i) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrSemDesc = " & Str(vVlrDevol) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "FlaDesLiv  = 1 ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "FatorMulPg = 1 ;" & vbNullChar & "  "

                        ' Rows with gParCodigoMaterialNovo are matched by grid row index (SeqAlt =
                        ' i): update if present, otherwise insert. @SeqRegItem is then read back
                        ' so the export rows below can attach to it.
                        dbsSQL = dbsSQL & "SELECT @CodMat = '" & gParCodigoMaterialNovo & "' " & vbNewLine
                        dbsSQL = dbsSQL & "" & vbNewLine
                        dbsSQL = dbsSQL & "IF EXISTS( SELECT TipMov " & vbNewLine
                        dbsSQL = dbsSQL & "           FROM StMovItemVda " & vbNewLine
                        dbsSQL = dbsSQL & "           WHERE " & vbNewLine
                        dbsSQL = dbsSQL & "              TipMov = 'VEND' AND " & vbNewLine
                        dbsSQL = dbsSQL & "              SeqEmp = " & Str(mnSeqEmp) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "              CodLoj = " & Str(mnCodLoj) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "              CodMov = @CodDoc AND " & vbNewLine
                        dbsSQL = dbsSQL & "              CodMat = '" & gParCodigoMaterialNovo & "' AND " & vbNewLine
                        dbsSQL = dbsSQL & "              CodVar = '" & New String("0", Len(gParCodigoSubMatFormato)) & "' AND " & vbNewLine
                        dbsSQL = dbsSQL & "              SeqAlt = " & Str(i) & " ) " & vbNewLine
                        dbsSQL = dbsSQL & "   UPDATE " & vbNewLine
                        dbsSQL = dbsSQL & "      stMovItemVda " & vbNewLine
                        dbsSQL = dbsSQL & "   SET " & vbNewLine
                        dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 1) & vbNewLine
                        dbsSQL = dbsSQL & "   WHERE  " & vbNewLine
                        dbsSQL = dbsSQL & "      TipMov = 'VEND' AND " & vbNewLine
                        dbsSQL = dbsSQL & "      SeqEmp = " & Str(mnSeqEmp) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodLoj = " & Str(mnCodLoj) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodMov = @CodDoc AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodMat = @CodMat AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodVar = '" & gFunTrataAspa(vCodVar) & "' AND " & vbNewLine
                        dbsSQL = dbsSQL & "      SeqAlt = " & Str(i) & "  " & vbNewLine
                        dbsSQL = dbsSQL & "ELSE " & vbNewLine
                        dbsSQL = dbsSQL & "   INSERT INTO stMovItemVda " & gFunInsertUpdate2(dbsSQL_2, 0) & " " & vbNewLine
                        dbsSQL = dbsSQL & ""
                        dbsSQL = dbsSQL & "SELECT @SeqRegItem = SeqReg FROM stMovItemVda " & vbNewLine
                        dbsSQL = dbsSQL & "WHERE TipMov = 'VEND' AND SeqEmp = " & Str(mnSeqEmp) & " AND CodLoj = " & Str(mnCodLoj) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodMov = @CodDoc AND CodMat = @CodMat AND CodVar = '" & gFunTrataAspa(vCodVar) & "' AND SeqAlt = " & Str(i) & "  " & vbNewLine

                    Else
                        ' CodMat refers to @CodMat, so the SELECT that fills it is placed before
                        ' the INSERT or UPDATE text.
                        dbsSQL_2 = dbsSQL_2 & "CodMat     = @CodMat ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodVar     = '" & gFunTrataAspa(vCodVar) & "' ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodMatSeq  = " & Trim(mNotaItem(i).CodMatSeq) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "SeqAlt     = @SeqAlt ;" & vbNullChar & "  "

                        dbsSQL_2 = dbsSQL_2 & "VlrSemDesc = " & Str(mNotaItem(i).VlrSemDesc) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "FlaDesLiv  = 0 ;" & vbNullChar & "  "

                        ' Only regular items carry the price-table fields: table code, table
                        ' price, negotiated percentage and both factors.
                        dbsSQL_2 = dbsSQL_2 & "CodSeqInc  = " & Str(mNotaItem(i).CodSeqInc) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "PerNeg     = " & Str(mNotaItem(i).PerNeg) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "VlrTabela  = " & Str(mNotaItem(i).VlrTabela) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodTab     = " & Str(mNotaItem(i).CodTab) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "FatorMult  = " & Str(mNotaItem(i).FatorMult) & " ;" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "FatorMulPg = " & Str(mNotaItem(i).FatorMulPg) & " ;" & vbNullChar & "  "

                        ' Regular items are matched on invoice, CodMovSeq 0, CodMatSeq, CodMat and
                        ' CodVar. The SeqReg of the inserted or updated row is then read into
                        ' @SeqRegItem for the export rows.
                        dbsSQL = dbsSQL & "SELECT @CodMat = '" & gFunTrataAspa(vCodProduto) & "' " & vbNewLine
                        dbsSQL = dbsSQL & "" & vbNewLine
                        dbsSQL = dbsSQL & "IF NOT EXISTS (   " & vbNewLine
                        dbsSQL = dbsSQL & "                SELECT " & vbNewLine
                        dbsSQL = dbsSQL & "                   SeqEmp " & vbNewLine
                        dbsSQL = dbsSQL & "                FROM " & vbNewLine
                        dbsSQL = dbsSQL & "                   stMovItemVda " & vbNewLine
                        dbsSQL = dbsSQL & "                WHERE  " & vbNewLine
                        dbsSQL = dbsSQL & "                   TipMov        = 'VEND' AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   SeqEmp        = " & Str(mnSeqEmp) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   CodLoj        = " & Str(mnCodLoj) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   CodMov        = @CodDoc AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   CodMovSeq     = 0  AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   CodMatSeq     = " & Trim(mNotaItem(i).CodMatSeq) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   CodMat        = @CodMat AND " & vbNewLine
                        dbsSQL = dbsSQL & "                   CodVar        = '" & gFunTrataAspa(vCodVar) & "' ) " & vbNewLine
                        dbsSQL = dbsSQL & "   INSERT INTO stMovItemVda  " & gFunInsertUpdate2(dbsSQL_2, 0) & " " & vbNewLine
                        dbsSQL = dbsSQL & "ELSE " & vbNewLine
                        dbsSQL = dbsSQL & "   UPDATE " & vbNewLine
                        dbsSQL = dbsSQL & "      stMovItemVda " & vbNewLine
                        dbsSQL = dbsSQL & "   SET " & vbNewLine
                        dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 1) & " " & vbNewLine
                        dbsSQL = dbsSQL & "   WHERE  " & vbNewLine
                        dbsSQL = dbsSQL & "       SeqEmp        = " & Str(mnSeqEmp) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "       TipMov        = 'VEND' AND " & vbNewLine
                        dbsSQL = dbsSQL & "       CodLoj        = " & Str(mnCodLoj) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "       CodMov        = @CodDoc AND " & vbNewLine
                        dbsSQL = dbsSQL & "       CodMovSeq     = 0  AND " & vbNewLine
                        dbsSQL = dbsSQL & "       CodMatSeq     = " & Trim(mNotaItem(i).CodMatSeq) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "       CodMat        = @CodMat AND " & vbNewLine
                        dbsSQL = dbsSQL & "       CodVar        = '" & gFunTrataAspa(vCodVar) & "' " & vbNewLine
                        dbsSQL = dbsSQL & "" & vbNewLine
                        dbsSQL = dbsSQL & "SELECT @SeqRegItem = SeqReg FROM stMovItemVda " & vbNewLine
                        dbsSQL = dbsSQL & "WHERE TipMov  = 'VEND' AND SeqEmp = " & Str(mnSeqEmp) & " AND CodLoj = " & Str(mnCodLoj) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodMov = @CodDoc AND CodMovSeq = 0  AND CodMatSeq = " & Trim(mNotaItem(i).CodMatSeq) & " AND " & vbNewLine
                        dbsSQL = dbsSQL & "      CodMat = @CodMat AND CodVar = '" & gFunTrataAspa(vCodVar) & "'  " & vbNewLine

                        ' A non-zero history is stored as SeqHisCpa for the pair CFOP and product
                        ' in StCadProHis, inserted or updated. A zero history leaves that table
                        ' alone.
                        If vSeqHis <> 0 Then
                            dbsSQL = dbsSQL & "IF NOT EXISTS (   " & vbNewLine
                            dbsSQL = dbsSQL & "                SELECT " & vbNewLine
                            dbsSQL = dbsSQL & "                   * " & vbNewLine
                            dbsSQL = dbsSQL & "                FROM " & vbNewLine
                            dbsSQL = dbsSQL & "                   StCadProHis " & vbNewLine
                            dbsSQL = dbsSQL & "                WHERE  " & vbNewLine
                            dbsSQL = dbsSQL & "                   CodCfo = '" & gFunTrataAspa(mNotaItem(i).CodCfo) & "' AND " & vbNewLine
                            dbsSQL = dbsSQL & "                   CodPrd = @CodMat  ) " & vbNewLine
                            dbsSQL = dbsSQL & "" & vbNewLine
                            dbsSQL = dbsSQL & "   INSERT INTO StCadProHis (CodCfo, CodPrd, SeqHisCpa ) VALUES ('" & gFunTrataAspa(mNotaItem(i).CodCfo) & "', @CodMat, " & Str(vSeqHis) & " ) " & vbNewLine
                            dbsSQL = dbsSQL & "ELSE" & vbNewLine
                            dbsSQL = dbsSQL & "   UPDATE " & vbNewLine
                            dbsSQL = dbsSQL & "      StCadProHis " & vbNewLine
                            dbsSQL = dbsSQL & "   SET " & vbNewLine
                            dbsSQL = dbsSQL & "      SeqHisCpa = " & Str(vSeqHis) & " " & vbNewLine
                            dbsSQL = dbsSQL & "   WHERE  " & vbNewLine
                            dbsSQL = dbsSQL & "      CodCfo = '" & gFunTrataAspa(Trim(mNotaItem(i).CodCfo)) & "' AND " & vbNewLine
                            dbsSQL = dbsSQL & "      CodPrd = @CodMat  " & vbNewLine
                        End If
                    End If

                    ' Export rows for the item are replaced wholesale. All rows for @SeqRegItem
                    ' are deleted, then the ones for grid row i that are not flagged FlaDel are
                    ' inserted, with CodSeq renumbered 0, 1, 2 and so on. @SeqRegItem comes from
                    ' the SELECT just above, for this item.
                    dbsSQL = dbsSQL & "DELETE StMovItemVda_Exp WHERE SeqReg = @SeqRegItem " & vbNewLine
                    ' j numbers the export rows kept for this item, so rows flagged FlaDel leave
                    ' no gap in CodSeq.
                    j = 0
                    ' As with mnCodMovOrcArr, only indexes 0 to UBound-1 of mNotaItem_Exp are
                    ' read: with UBound 2, entries 0 and 1 are checked. An entry belongs to the
                    ' item whose grid index equals its vRow.
                    For f As Integer = 0 To UBound(mNotaItem_Exp) - 1
                        If mNotaItem_Exp(f).vRow = i And mNotaItem_Exp(f).FlaDel = False Then
                            dbsSQL = dbsSQL & "INSERT INTO StMovItemVda_Exp (SeqReg, CodSeq, nDraw, nRE, chNFe, qExport ) VALUES "
                            dbsSQL = dbsSQL & "  (@SeqRegItem, " & Str(j) & ", "
                            dbsSQL = dbsSQL & "  '" & gFunTrataAspa(mNotaItem_Exp(f).nDraw) & "', "
                            dbsSQL = dbsSQL & "  '" & gFunTrataAspa(mNotaItem_Exp(f).nRE) & "', "
                            dbsSQL = dbsSQL & "  '" & gFunTrataAspa(mNotaItem_Exp(f).chNFe) & "', "
                            dbsSQL = dbsSQL & "  " & Str(mNotaItem_Exp(f).qExport) & " ) " & vbNewLine
                            j = j + 1
                        End If
                    Next

                End If

            End If

        Next

        ' This drops the trailing "OR " left by the last entry, keeping one space. For example,
        ' "(a) OR " becomes "(a) ".
        If Trim(sqlSubMat) <> "" Then sqlSubMat = Mid(sqlSubMat, 1, Len(sqlSubMat) - 3)

        'Exclui Itens que foram Removidos
        dbsSQL = dbsSQL & "   " & vbNewLine
        ' The cursor deletes this invoice's stored items that match no entry in sqlSubMat. When
        ' sqlSubMat is empty, the NOT filter is left out and every item of the invoice is deleted.
        dbsSQL = dbsSQL & "DECLARE DelItemPed CURSOR " & vbNewLine
        dbsSQL = dbsSQL & "   FOR " & vbNewLine
        dbsSQL = dbsSQL & "   SELECT " & vbNewLine
        dbsSQL = dbsSQL & "      * " & vbNewLine
        dbsSQL = dbsSQL & "   FROM " & vbNewLine
        dbsSQL = dbsSQL & "      stMovItemVda  " & vbNewLine
        dbsSQL = dbsSQL & "   WHERE " & vbNewLine
        dbsSQL = dbsSQL & "      TipMov = 'VEND' AND " & vbNewLine
        dbsSQL = dbsSQL & "      SeqEmp = " & Str(mnSeqEmp) & " AND " & vbNewLine
        dbsSQL = dbsSQL & "      CodLoj = " & Str(mnCodLoj) & " AND " & vbNewLine
        dbsSQL = dbsSQL & "      CodMov = @CodDoc  " & vbNewLine
        ' The NOT filter is added only when at least one row entered sqlSubMat.
        If Trim(sqlSubMat) <> "" Then
            dbsSQL = dbsSQL & "    AND  NOT (" & sqlSubMat & ") " & vbNewLine
        End If
        dbsSQL = dbsSQL & "OPEN DelItemPed  " & vbNewLine
        dbsSQL = dbsSQL & "FETCH NEXT FROM DelItemPed " & vbNewLine
        ' The cursor deletes the row it sits on, and the loop ends when FETCH reports -1 after the
        ' last row.
        dbsSQL = dbsSQL & "WHILE (@@FETCH_STATUS <> -1) " & vbNewLine
        dbsSQL = dbsSQL & "      BEGIN " & vbNewLine
        dbsSQL = dbsSQL & "      DELETE FROM stMovItemVda WHERE CURRENT OF DelItemPed " & vbNewLine
        dbsSQL = dbsSQL & "      FETCH NEXT FROM DelItemPed " & vbNewLine
        dbsSQL = dbsSQL & "      END " & vbNewLine
        dbsSQL = dbsSQL & "DEALLOCATE DelItemPed " & vbNewLine

        'Executa o bg
        If gFunExeSQL(cn, dbsSQL, True) = False Then
            frmGENStatus.Close()
            MsgBox("A rotina de itens da Nota falhou")
            System.Windows.Forms.Cursor.Current = Cursors.Default
            cn.Close()

            Exit Sub
        End If


        ' Family recalculation runs after the items are stored and rewrites the header totals with
        ' FlaImpFam = 1. Complementary and adjustment notes skip it, and their header gets only
        ' FlaImpFam = 0.
        If chkFlaImpFam.Checked = True And Not (mnNotFlaCpl Or mnNotFlaAju) Then
            ' Runs only after the items are stored, so it works on the saved item rows and the
            ' form state left by the item step.
            Call mSubRecalculoFamilia()

            ' The header totals are written again from the screen values as they stand after
            ' mSubRecalculoFamilia.
            dbsSQL_2 = ""

            dbsSQL_2 = dbsSQL_2 & "VlrProduto     = " & Str(mnVlrProduto) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrBaseICM     = " & Str(txtVlrBaseICM.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrICMS        = " & Str(txtVlrICMS.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrBruVenda    = " & Str(sayVlrBruto.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrIPI         = " & Str(txtVlrIPI.Value) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "FlaVlrTotAlt   = " & IIf(mnFlaVlrTotAlt = True, "1", "0") & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "VlrTotal       = " & Str(sayVlrTotal.Value) & " ;" & vbNullChar & "  "

            dbsSQL_2 = dbsSQL_2 & "TotTrib        = " & Str(mnTotTrib) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "TotTrib_EST    = " & Str(mnTotTrib_EST) & " ;" & vbNullChar & "  "

            dbsSQL_2 = dbsSQL_2 & "FlaImpFam      = 1 ;" & vbNullChar & "  "
            ' As in the header step, a zero ST base stores NULL for both ST columns.
            If txtVlrBaseICMSSub.Value = 0 Then
                dbsSQL_2 = dbsSQL_2 & "VlrBaseICMSSub =  NULL ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "VlrICMSSub     =  NULL ;" & vbNullChar & "  "
            Else
                dbsSQL_2 = dbsSQL_2 & "VlrBaseICMSSub =  " & Str(txtVlrBaseICMSSub.Value) & " ;" & vbNullChar & "  "
                dbsSQL_2 = dbsSQL_2 & "VlrICMSSub     =  " & Str(txtVlrICMSSub.Value) & " ;" & vbNullChar & "  "
            End If

        Else
            ' Without family recalculation, only FlaImpFam is reset to 0, and the totals written
            ' with the header stay.
            dbsSQL_2 = ""
            dbsSQL_2 = dbsSQL_2 & "FlaImpFam      = 0 ;" & vbNullChar & "  "
        End If

        ' The same UPDATE serves both cases, keyed by company, store and mnCodDoc.
        dbsSQL = ""
        dbsSQL = dbsSQL & "UPDATE " & vbNewLine
        dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
        dbsSQL = dbsSQL & "SET " & vbNewLine
        dbsSQL = dbsSQL & "   " & gFunInsertUpdate2(dbsSQL_2, 1) & " " & vbNewLine
        dbsSQL = dbsSQL & "WHERE " & vbNewLine
        dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND  " & vbNewLine
        dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " AND  " & vbNewLine
        dbsSQL = dbsSQL & "   CodMov = " & Str(mnCodDoc) & "  " & vbNewLine
        If gFunExeSQL(cn, dbsSQL, False) = False Then
            frmGENStatus.Close()
            MsgBox("A rotina de gravação dos totais da Nota falhou")
            System.Windows.Forms.Cursor.Current = Cursors.Default
            cn.Close()

            Exit Sub
        End If


        ' Grava a composicao  ---------------------------------------------------------------------------------------------
        If mFunGravaComposicao("VEND") = False Then
            frmGENStatus.Close()
            MsgBox("A rotina de gravação de composição falhou")
            System.Windows.Forms.Cursor.Current = Cursors.Default
            cn.Close()

            Exit Sub
        End If

        ' Grava o Gen_nota_fatura ---------------------------------------------------------------------------------------------
        frmGENStatus.lblStatus.Text = "Gravando Faturamento"
        frmGENStatus.Refresh()

        ' When the invoice comes from an order (and gParOrcaVenda is not 2, and there is a single
        ' order or gParNFeMult is 0), the installments already exist in FinOprRecCobr. Only their
        ' number, entry date and type are relabelled, located by the CodMov in column 7.
        If mFlaPed = True And Not (gParOrcaVenda = 2) And (gParNFeMult = 0 Or UBound(mnCodMovOrcArr) = 0) Then

            'Atualiza o SeuNum
            dbsSQL = ""
            ' Every grid row is visited here, 0 to Rows.Count - 1, unlike the item loop.
            For i = 0 To sprFatura.Rows.Count - 1
                ' Rows without a receivable id in column 7, or whose type is the first entry of
                ' cboTipFat, are left as they are.
                If sprFatura.Rows(i).Cells(7).Value <> 0 Then
                    If sprFatura.Rows(i).Cells(3).Value <> cboTipFat.Items(0).ToString() Then
                        dbsSQL_2 = ""
                        ' SeuNum is the invoice number plus the two-digit row index, starting at
                        ' 00, and is only set when the installment has no CodLote. For example,
                        ' "000123" on row 2 gives "00012302".
                        dbsSQL_2 = dbsSQL_2 & "SeuNum     = CASE WHEN CodLote IS NULL THEN RTRIM(LTRIM('" & gFunTrataAspa(txtCodNot.Text) & "')) + '" & Format(i, "00") & "' ELSE SeuNum END ;" & vbNullChar
                        ' The installment takes the invoice's entry date and number, so a
                        ' renumbered or redated invoice relabels the installments it comes from.
                        dbsSQL_2 = dbsSQL_2 & "DtaEnt     = '" & Format(txtDtaEnt.Value, "yyyyMMdd") & "' ;" & vbNullChar
                        dbsSQL_2 = dbsSQL_2 & "CodNot     = '" & gFunTrataAspa(txtCodNot.Text) & "' ;" & vbNullChar

                        If sprFatura.Rows(i).Cells(3).Value = cboTipFat.Items(0).ToString() Then
                            dbsSQL_2 = dbsSQL_2 & "FlaTipo      = 1;" & vbNullChar & " "
                        ElseIf sprFatura.Rows(i).Cells(3).Value = cboTipFat.Items(2).ToString() Then
                            dbsSQL_2 = dbsSQL_2 & "FlaTipo      = 2;" & vbNullChar & " "
                        Else
                            dbsSQL_2 = dbsSQL_2 & "FlaTipo      = 0;" & vbNullChar & " "
                        End If

                        dbsSQL = dbsSQL & "   UPDATE "
                        dbsSQL = dbsSQL & "      FinOprRecCobr "
                        dbsSQL = dbsSQL & "   SET "
                        dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 1) & " "
                        dbsSQL = dbsSQL & "   WHERE "
                        ' Each UPDATE is appended with no separator, so one execution runs all of
                        ' them. The receivable is found by the CodMov in column 7, with Val
                        ' turning the cell into a number.
                        dbsSQL = dbsSQL & "      CodMov = " & Trim(Val(sprFatura.Rows(i).Cells(7).Value)) & " "
                    End If
                End If
            Next

            ' The batch runs only when at least one row produced an UPDATE.
            If Trim(dbsSQL) <> "" Then
                If gFunExeSQL(cn, dbsSQL, False) = False Then
                    frmGENStatus.Close()
                    MsgBox("A rotina de gravação da fatura falhou")
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    cn.Close()

                    Exit Sub
                End If

            End If
            'Grava fatura pelo novo sistema
        Else
            'Se tiver parcela no financeiro grava, caso contrario deleta no caso de uma alteracao
            If mnVlrFatura > 0 And Not (mnNotFlaAju Or mnNotFlaDev Or mnNotFlaAjuICMS) And mFunVerificaCobr() Then
                If mnCodRec = "" Then
                    ' The receipt code is created once from the header SeqReg: 4521 gives
                    ' "NF00004521". An existing mnCodRec is kept.
                    mnCodRec = "NF" & Format(mnSeqReg, "00000000")
                End If

                'Define o Codigo do Recebimento
                If gParOrcaVenda = 0 Then
                    dbsSQL = ""
                    dbsSQL = dbsSQL & "DECLARE " & vbNewLine
                    dbsSQL = dbsSQL & "   @Saldo    money,  " & vbNewLine
                    dbsSQL = dbsSQL & "   @CodNF    char(10) " & vbNewLine
                    dbsSQL = dbsSQL & ""


                    'Manda Gravar o recebimento
                    dbsSQL_2 = ""
                    dbsSQL_2 = dbsSQL_2 & "SeqEmp     = " & Str(mnSeqEmp) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodLoj     = " & Str(mnCodLoj) & " ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodRec     = '" & mnCodRec & "'  ;" & vbNullChar & "  "
                    ' VlrRec is the invoice value from mnVlrFatura, which is positive on this
                    ' path.
                    dbsSQL_2 = dbsSQL_2 & "VlrRec     = " & Str(mnVlrFatura) & "  ;" & vbNullChar & "  "

                    ' TipDoc is 'D7' when the invoice is linked to an order and 'D8' otherwise.
                    If mnCodMovOrc <> 0 Then
                        dbsSQL_2 = dbsSQL_2 & "TipDoc     = 'D7';" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodDoc     = " & Str(vCodFin) & " ;" & vbNullChar & "  "
                    Else
                        dbsSQL_2 = dbsSQL_2 & "TipDoc     = 'D8';" & vbNullChar & "  "
                        dbsSQL_2 = dbsSQL_2 & "CodDoc     = " & Str(vCodDoc) & " ;" & vbNullChar & "  "
                    End If

                    ' With gParFatDtaEmi 0, the receipt date is the exit date when one is set, and
                    ' the entry date otherwise.
                    If gParFatDtaEmi = 0 Then
                        dbsSQL_2 = dbsSQL_2 & "DtaPag     =  '" & Format(IIf(txtDtaSai.Checked = True, txtDtaSai.Value, txtDtaEnt.Value), "yyyyMMdd") & "' ;" & vbNullChar & "  "
                    Else
                        dbsSQL_2 = dbsSQL_2 & "DtaPag     =  '" & Format(txtDtaEnt.Value, "yyyyMMdd") & "' ;" & vbNullChar & "  "
                    End If
                    ' The receipt is written with currency 'R', payment means 'CB' and FlaCanc 0,
                    ' for the customer id settled in the customer step.
                    dbsSQL_2 = dbsSQL_2 & "CodMoe     =  'R' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "IdeUsu     =  '" & gsUserId & "' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "MeioPagto  =  'CB' ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "CodCli     =   " & Trim(mnCodCli) & "  ;" & vbNullChar & "  "
                    dbsSQL_2 = dbsSQL_2 & "FlaCanc    =   0  ;" & vbNullChar & "  "

                    ' The receipt is found by company, store and CodRec. It is updated when
                    ' present and inserted otherwise, from the same fragments.
                    dbsSQL = dbsSQL & "IF EXISTS ( SELECT "
                    dbsSQL = dbsSQL & "               * "
                    dbsSQL = dbsSQL & "            FROM  "
                    dbsSQL = dbsSQL & "               FinOprRecibo "
                    dbsSQL = dbsSQL & "            WHERE "
                    dbsSQL = dbsSQL & "               SeqEmp = " & Str(mnSeqEmp) & " AND "
                    dbsSQL = dbsSQL & "               CodLoj = " & Str(mnCodLoj) & " AND "
                    dbsSQL = dbsSQL & "               CodRec = '" & mnCodRec & "' ) "

                    dbsSQL = dbsSQL & "   UPDATE "
                    dbsSQL = dbsSQL & "      FinOprRecibo "
                    dbsSQL = dbsSQL & "   SET "
                    dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 1) & " "
                    dbsSQL = dbsSQL & "   WHERE "
                    dbsSQL = dbsSQL & "      SeqEmp = " & Str(mnSeqEmp) & " AND "
                    dbsSQL = dbsSQL & "      CodLoj = " & Str(mnCodLoj) & " AND "
                    dbsSQL = dbsSQL & "      CodRec ='" & mnCodRec & "' "

                    dbsSQL = dbsSQL & "ELSE "
                    dbsSQL = dbsSQL & "   INSERT INTO FinOprRecibo "
                    dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 0) & " "
                    dbsSQL = dbsSQL & "   "


                    'Manda Gravar os Cobrancas
                    sqlSubMat = ""
                    ' sqlSubMat is reused here to list the CodSeq values kept. With 3 grid rows it
                    ' ends as CodSeq 0, 1 and 2 joined by OR.
                    For i = 0 To sprFatura.Rows.Count - 1

                        sqlSubMat = sqlSubMat & "CodSeq = " & Str(i) & " OR "

                        ' Rows whose column 8 is 1 update only the key and customer, leaving date,
                        ' value and type as stored.
                        If Val(sprFatura(8, i).Value) <> 1 Then
                            dbsSQL_2 = ""
                            dbsSQL_2 = dbsSQL_2 & "SeqEmp     = " & Str(mnSeqEmp) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "CodLoj     = " & Str(mnCodLoj) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "CodRec     ='" & mnCodRec & "' ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "CodSeq     = " & Trim(Str(i)) & " ;" & vbNullChar & "  "
                            ' Here the suffix starts at 01, so "000123" on row 0 gives "00012301".
                            dbsSQL_2 = dbsSQL_2 & "SeuNum     = RTRIM(LTRIM('" & gFunTrataAspa(txtCodNot.Text) & "')) + '" & Format(i + 1, "00") & "' ;" & vbNullChar & "  "
                            ' Column 1 is read as dd/MM/yyyy text. Characters 7–10, 4–5 and 1–2
                            ' are rearranged into yyyyMMdd for SQL Server.
                            dbsSQL_2 = dbsSQL_2 & "Data       = '" & gFunTrataAspa(Mid(sprFatura(1, i).Value, 7, 4) & Mid(sprFatura(1, i).Value, 4, 2) & Mid(sprFatura(1, i).Value, 1, 2)) & "' ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "DtaEnt     = '" & Format(txtDtaEnt.Value, "yyyyMMdd") & "' ;" & vbNullChar

                            ' Valor is grid column 4, written through Str so the decimal point
                            ' stays a period.
                            dbsSQL_2 = dbsSQL_2 & "Valor      = " & Str(sprFatura(4, i).Value) & " ;" & vbNullChar & "  "
                            ' FlaTipo compares the text in column 3 with cboTipFat. Its first item
                            ' gives 1, its third gives 2, and any other text gives 0.
                            If sprFatura(3, i).Value = cboTipFat.Items(0).ToString() Then
                                dbsSQL_2 = dbsSQL_2 & "FlaTipo      = 1;" & vbNullChar & " "
                            ElseIf sprFatura(3, i).Value = cboTipFat.Items(2).ToString() Then
                                dbsSQL_2 = dbsSQL_2 & "FlaTipo      = 2;" & vbNullChar & " "
                            Else
                                dbsSQL_2 = dbsSQL_2 & "FlaTipo      = 0;" & vbNullChar & " "
                            End If

                            dbsSQL_2 = dbsSQL_2 & "CodCli     = " & Trim(mnCodCli) & " ;" & vbNullChar & "  "
                        Else
                            ' Only the key and the customer id are sent for these rows, so an
                            ' insert would carry nothing else.
                            dbsSQL_2 = ""
                            dbsSQL_2 = dbsSQL_2 & "CodRec     ='" & mnCodRec & "' ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "CodSeq     = " & Trim(Str(i)) & " ;" & vbNullChar & "  "
                            dbsSQL_2 = dbsSQL_2 & "CodCli     = " & Trim(mnCodCli) & " ;" & vbNullChar & "  "
                        End If

                        ' Each installment is found by receipt and CodSeq. It is updated when
                        ' present and inserted otherwise.
                        dbsSQL = dbsSQL & "IF EXISTS ( SELECT "
                        dbsSQL = dbsSQL & "               * "
                        dbsSQL = dbsSQL & "            FROM  "
                        dbsSQL = dbsSQL & "               FinOprRecCobr "
                        dbsSQL = dbsSQL & "            WHERE "
                        dbsSQL = dbsSQL & "               SeqEmp = " & Str(mnSeqEmp) & " AND "
                        dbsSQL = dbsSQL & "               CodLoj = " & Str(mnCodLoj) & " AND "
                        dbsSQL = dbsSQL & "               CodRec = '" & mnCodRec & "' AND "
                        dbsSQL = dbsSQL & "               CodSeq     = " & Trim(Str(i)) & "  ) "

                        dbsSQL = dbsSQL & "   UPDATE "
                        dbsSQL = dbsSQL & "      FinOprRecCobr "
                        dbsSQL = dbsSQL & "   SET "
                        dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 1) & " "
                        dbsSQL = dbsSQL & "   WHERE "
                        dbsSQL = dbsSQL & "      SeqEmp = " & Str(mnSeqEmp) & " AND "
                        dbsSQL = dbsSQL & "      CodLoj = " & Str(mnCodLoj) & " AND "
                        dbsSQL = dbsSQL & "      CodRec = '" & mnCodRec & "' AND  "
                        dbsSQL = dbsSQL & "      CodSeq = " & Trim(Str(i)) & "  "

                        dbsSQL = dbsSQL & "ELSE "
                        dbsSQL = dbsSQL & "   INSERT INTO FinOprRecCobr "
                        dbsSQL = dbsSQL & "      " & gFunInsertUpdate2(dbsSQL_2, 0) & " "

                    Next

                    If Trim(sqlSubMat) <> "" Then sqlSubMat = Mid(sqlSubMat, 1, Len(sqlSubMat) - 3)

                    dbsSQL = dbsSQL & "   "
                    ' Installments beyond the grid are removed. With 4 stored and 3 rows on
                    ' screen, CodSeq 3 is deleted.
                    dbsSQL = dbsSQL & "DECLARE DelItemPed CURSOR "
                    dbsSQL = dbsSQL & "   FOR "
                    dbsSQL = dbsSQL & "   SELECT "
                    dbsSQL = dbsSQL & "      * "
                    dbsSQL = dbsSQL & "   FROM "
                    dbsSQL = dbsSQL & "      FinOprRecCobr "
                    dbsSQL = dbsSQL & "   WHERE "
                    dbsSQL = dbsSQL & "      SeqEmp = " & Str(mnSeqEmp) & " AND "
                    dbsSQL = dbsSQL & "      CodLoj = " & Str(mnCodLoj) & " AND "
                    dbsSQL = dbsSQL & "      CodRec = '" & mnCodRec & "' "
                    If Trim(sqlSubMat) <> "" Then
                        dbsSQL = dbsSQL & "    AND  NOT (" & sqlSubMat & ") "
                    End If
                    dbsSQL = dbsSQL & "OPEN DelItemPed  "
                    dbsSQL = dbsSQL & "FETCH NEXT FROM DelItemPed "
                    dbsSQL = dbsSQL & "WHILE (@@FETCH_STATUS <> -1) "
                    dbsSQL = dbsSQL & "      BEGIN "
                    dbsSQL = dbsSQL & "      DELETE FROM FinOprRecCobr WHERE CURRENT OF DelItemPed "
                    dbsSQL = dbsSQL & "      FETCH NEXT FROM DelItemPed "
                    dbsSQL = dbsSQL & "      END "
                    dbsSQL = dbsSQL & "DEALLOCATE DelItemPed "
                Else
                    ' StMovFatura is rebuilt in full: every row for this SeqNot is deleted, then
                    ' one row is inserted per grid line.
                    dbsSQL = ""

                    'Deleta os itens da fatura
                    dbsSQL = dbsSQL & "DELETE StMovFatura WHERE SeqNot = " & Str(mnSeqReg) & " "

                    'Grava os itens da fatura
                    For i = 0 To sprFatura.Rows.Count - 1
                        ' Laco for que percorre todas as linhas da planilha
                        dbsSQL = dbsSQL & "INSERT INTO StMovFatura ( "
                        dbsSQL = dbsSQL & "    SeqNot, "
                        dbsSQL = dbsSQL & "    CodSeq,"
                        dbsSQL = dbsSQL & "    SeuNum,"
                        dbsSQL = dbsSQL & "    Data,"
                        dbsSQL = dbsSQL & "    Valor,"
                        dbsSQL = dbsSQL & "    FlaTipo,"
                        dbsSQL = dbsSQL & "    CodCli "
                        dbsSQL = dbsSQL & ") VALUES ( "
                        dbsSQL = dbsSQL & "   " & Str(mnSeqReg) & ", "
                        dbsSQL = dbsSQL & "   " & Trim(Str(i)) & ","
                        ' SeuNum is built as on the receipt path: the trimmed invoice number plus
                        ' the two-digit row number, starting at 01.
                        dbsSQL = dbsSQL & "   RTRIM(LTRIM('" & gFunTrataAspa(txtCodNot.Text) & "')) + '" & Format(i + 1, "00") & "' , "
                        ' The date in column 1 is rearranged from dd/MM/yyyy text into yyyyMMdd,
                        ' as on the receipt path.
                        dbsSQL = dbsSQL & "   '" & gFunTrataAspa(Mid(sprFatura(1, i).Value, 7, 4) & Mid(sprFatura(1, i).Value, 4, 2) & Mid(sprFatura(1, i).Value, 1, 2)) & "',"
                        dbsSQL = dbsSQL & "   " & Str(sprFatura(4, i).Value) & ","
                        If sprFatura(3, i).Value = cboTipFat.Items(0).ToString() Then
                            dbsSQL = dbsSQL & "   1,"
                        ElseIf sprFatura(3, i).Value = cboTipFat.Items(2).ToString() Then
                            dbsSQL = dbsSQL & "   2,"
                        Else
                            dbsSQL = dbsSQL & "   0,"
                        End If

                        dbsSQL = dbsSQL & "   " & Str(mnCodCli) & " "
                        dbsSQL = dbsSQL & "   )  "
                    Next
                End If

                'Executa o bg
                If gFunExeSQL(cn, dbsSQL, False) = False Then
                    frmGENStatus.Close()
                    MsgBox("A rotina de gravação da fatura falhou")
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    cn.Close()

                    Exit Sub
                End If

            Else
                ' When no installments apply, every FinOprRecCobr row with the current mnCodRec is
                ' deleted.
                dbsSQL = dbsSQL & "   "
                dbsSQL = dbsSQL & "DECLARE DelItemPed CURSOR "
                dbsSQL = dbsSQL & "   FOR "
                dbsSQL = dbsSQL & "   SELECT "
                dbsSQL = dbsSQL & "      * "
                dbsSQL = dbsSQL & "   FROM "
                dbsSQL = dbsSQL & "      FinOprRecCobr "
                dbsSQL = dbsSQL & "   WHERE "
                dbsSQL = dbsSQL & "      SeqEmp = " & Str(mnSeqEmp) & " AND "
                dbsSQL = dbsSQL & "      CodLoj = " & Str(mnCodLoj) & " AND "
                dbsSQL = dbsSQL & "      CodRec = '" & mnCodRec & "' "

                dbsSQL = dbsSQL & "OPEN DelItemPed  "
                dbsSQL = dbsSQL & "FETCH NEXT FROM DelItemPed "
                dbsSQL = dbsSQL & "WHILE (@@FETCH_STATUS <> -1) "
                dbsSQL = dbsSQL & "      BEGIN "
                dbsSQL = dbsSQL & "      DELETE FROM FinOprRecCobr WHERE CURRENT OF DelItemPed "
                dbsSQL = dbsSQL & "      FETCH NEXT FROM DelItemPed "
                dbsSQL = dbsSQL & "      END "
                dbsSQL = dbsSQL & "DEALLOCATE DelItemPed "

                If gFunExeSQL(cn, dbsSQL, False) = False Then
                    frmGENStatus.Close()
                    MsgBox("A rotina de gravação da fatura falhou")
                    cn.Close()

                    Exit Sub
                End If

            End If

        End If

        ' Grava a Observacao
        Call mSubTrataObs(mObsNatOper, txtObsNatOpe)
        Call mSubTrataObs(mObsNatCorp, txtObsNatCorp)

        dbsSQL_2 = ""
        ' These columns take the text boxes after mSubTrataObs. The Ori columns written with the
        ' header keep the values from before that call.
        dbsSQL_2 = dbsSQL_2 & "ObsNatOpe              = '" & gFunTrataAspa(txtObsNatOpe.Text) & "' ;" & vbNullChar & "  "
        dbsSQL_2 = dbsSQL_2 & "ObsNatCorp             = '" & gFunTrataAspa(txtObsNatCorp.Text) & "' ;" & vbNullChar & "  "

        dbsSQL = ""
        dbsSQL = dbsSQL & "UPDATE " & vbNewLine
        dbsSQL = dbsSQL & "   stMovNotaVda " & vbNewLine
        dbsSQL = dbsSQL & "SET " & vbNewLine
        dbsSQL = dbsSQL & "   " & gFunInsertUpdate2(dbsSQL_2, 1) & " " & vbNewLine
        dbsSQL = dbsSQL & "WHERE " & vbNewLine
        dbsSQL = dbsSQL & "   SeqEmp = " & Str(mnSeqEmp) & " AND  " & vbNewLine
        dbsSQL = dbsSQL & "   CodLoj = " & Str(mnCodLoj) & " AND  " & vbNewLine
        dbsSQL = dbsSQL & "   CodMov = " & Str(mnCodDoc) & "  " & vbNewLine
        If gFunExeSQL(cn, dbsSQL, False) = False Then
            frmGENStatus.Close()
            MsgBox("A rotina de gravação da Observação falhou")
            cn.Close()

            Exit Sub
        End If

        ' The rural-producer reference is a single row with SeqInc = 1. SeqRegNFe and SeqInc are
        ' appended to the fragments only after the UPDATE text is built, so the UPDATE never
        ' rewrites the key columns and only the INSERT sets them.
        If mnCFOProRur = True Then
            ' The reference fields come from the txtNFRef boxes, the same boxes the header uses
            ' for ECF references on returns.
            dbsSQL_2 = ""
            dbsSQL_2 = dbsSQL_2 & "cUF       = '" & gFunTrataAspa(UCase(txtNFRef_0.Text)) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "AAMM      = '" & gFunTrataAspa(txtNFRef_1.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "CodCgcCpf = '" & gFunTrataAspa(txtNFRef_2.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "InscEst   = '" & gFunTrataAspa(txtNFRef_3.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "mod       = '" & gFunTrataAspa(txtNFRef_4.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "serie     = '" & gFunTrataAspa(txtNFRef_5.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "nNF       = '" & gFunTrataAspa(txtNFRef_6.Text) & "' ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "refCTe    = '" & gFunTrataAspa(txtNFRef_7.Text) & "' ;" & vbNullChar & "  "

            dbsSQL = ""
            ' The row is found by the header's SeqReg and SeqInc 1, so an invoice keeps at most
            ' one rural-producer reference here.
            dbsSQL = dbsSQL & "IF EXISTS (SELECT * FROM StMovNotaVdaNFeRef WHERE SeqRegNFe = " & Str(mnSeqReg) & " AND SeqInc = 1) "
            dbsSQL = dbsSQL & "   UPDATE StMovNotaVdaNFeRef "
            dbsSQL = dbsSQL & "   SET " & gFunInsertUpdate2(dbsSQL_2, 1) & " "
            dbsSQL = dbsSQL & "   WHERE SeqRegNFe = " & Str(mnSeqReg) & " AND SeqInc = 1 "
            dbsSQL = dbsSQL & "ELSE "

            dbsSQL_2 = dbsSQL_2 & "SeqRegNFe = " & Str(mnSeqReg) & " ;" & vbNullChar & "  "
            dbsSQL_2 = dbsSQL_2 & "SeqInc = 1 ;" & vbNullChar & "  "
            dbsSQL = dbsSQL & "   INSERT INTO StMovNotaVdaNFeRef " & gFunInsertUpdate2(dbsSQL_2, 0)

            gFunExeSQL(cn, dbsSQL, False)
        Else
            ' Invoices without a rural-producer CFOP lose every stored reference row.
            dbsSQL = ""
            ' Rows are matched only by the header SeqReg, so every SeqInc for this invoice goes.
            dbsSQL = dbsSQL & "DELETE StMovNotaVdaNFeRef "
            dbsSQL = dbsSQL & "WHERE SeqRegNFe = " & Str(mnSeqReg) & " "

            gFunExeSQL(cn, dbsSQL, False)
        End If
        ' cn is closed once every step has run, and the status window closes after it.
        cn.Close()


        frmGENStatus.Close()

        ' Opened from the list, the form is hidden and keeps its state. Otherwise editing is
        ' switched off and the trailing grid row is dropped.
        If mChamadoPelaLista Then
            Me.Hide()
        Else
            Call mSubHabilitaEdicao(False)
            ' RemoveAt runs only when the grid has a row, dropping the last one.
            If sprItens.Rows.Count > 0 Then
                sprItens.Rows.RemoveAt(sprItens.Rows.Count - 1)
            End If
        End If
    End Sub

End Class
