Imports System.Data.SqlClient
Imports ixdeZa
Imports prjEstoqueNFE4.modParametro
Imports prjEstoqueNFE4.modDBNew
Imports prjEstoqueNFE4.modGLNew
Imports prjEstoqueNFE4.modCli

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the OK button in two modes, chosen by mnProcura. When mnProcura is False it
    ''' validates the form and saves one client; when it is True it turns the filled fields into a
    ''' WHERE fragment in gsFiltroCli and runs the client search. Both modes share one
    ''' SqlConnection, opened at the top and closed in the Finally block, so every Exit Sub inside
    ''' the Try still closes it. Saving runs the name, document and code checks first. It then sends
    ''' the client row, the opening balance, both addresses and the GravaControle call as one batch,
    ''' and afterwards reads SysControle to learn the new key. Search mode may also store the filter
    ''' in SysFiltro before loading the result set and showing its first record.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'Salva
        Dim I As Integer
        Dim sSQL As String
        ' RdoCli is reused by every lookup below. Each branch closes it before the next
        ' gSubOpenDynaset call reopens it on the same connection, because a SqlConnection allows
        ' only one open reader at a time unless multiple active result sets are enabled.
        Dim RdoCli As SqlDataReader = Nothing
        Dim sDescr As String

        Dim nSeqEmp As Integer


        Dim sLinha As String
        Dim sqlAux As String

        'Abre Conexao
        Dim cnLoc As New SqlClient.SqlConnection
        ' If the connection cannot be opened, the message is shown and the handler leaves before
        ' the main Try, so nothing has been validated or written yet.
        Try
            cnLoc = New SqlClient.SqlConnection(gConnectSys)
            cnLoc.Open()
        Catch e1 As Exception
            MsgBox(e1.Message)
            Exit Sub
        End Try

        Try
        ' sLinha ends each clause of the search filter, so the SQL text kept in gsFiltroCli and
        ' saved to SysFiltro holds one condition per line.
        sLinha = vbCrLf

        If mnProcura = False Then
            ' A blank or empty name stops the save before any query runs, and focus returns to the
            ' name field.
            If Trim(txtNomCli.Text) = "" Then
                txtNomCli.Focus()
                MsgBox("Nome do cliente inválido")
                Exit Sub
            End If

            ' The duplicate-name test runs only when gParNomeFantDuplicado is 0. When editing,
            ' mnCodCli holds the record's SeqReg, so the record's own row is excluded: editing
            ' SeqReg 42 named "ABC" counts only other rows named "ABC".
            If gParNomeFantDuplicado = 0 Then
                sSQL = ""
                sSQL = sSQL & "SELECT "
                sSQL = sSQL & "   Count(*) as Qtde "
                sSQL = sSQL & "FROM "
                sSQL = sSQL & "   StCliente "
                sSQL = sSQL & "WHERE "
                sSQL = sSQL & "   NomCli = '" & gFunTrataAspa(Trim(txtNomCli.Text)) & "' "
                If mnCodCli <> 0 Then
                    sSQL = sSQL & "   AND SeqReg <> '" & Trim(mnCodCli) & "' "
                End If
                gSubOpenDynaset(cnLoc, sSQL, RdoCli, 0)
                ' A count above zero aborts the save. Focus goes to txtCodCli, not to the name
                ' field.
                If RdoCli.Read Then
                    If gFunMostra(RdoCli, "Qtde", 0) > 0 Then
                        RdoCli.Close()
                        MsgBox("Cliente já existente")
                        txtCodCli.Focus()
                        Exit Sub
                    End If
                    RdoCli.Close()
                End If
            End If

            ' A blank document skips validation. Otherwise the length of the value from
            ' gFunGetValor_masked picks the rule: 11 characters or fewer go to gFunCheckCPF, more
            ' go to gFunCheckCGCext. A value of 11 characters takes the CPF path; one of 14 takes
            ' the CGC path.
            If txtCodCgcCpf.Visible = True Then
                If Trim(txtCodCgcCpf.Text) <> "" Then
                    If Len(Trim(gFunGetValor_masked(txtCodCgcCpf))) <= 11 Then
                        If Not gFunCheckCPF(Trim(gFunGetValor_masked(txtCodCgcCpf)), 0) Then
                            MsgBox("CPF inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "SydeVik - Nota Fiscal Eletrônica")
                            txtCodCgcCpf.Focus()
                            Exit Sub
                        End If
                    Else
                        If Not gFunCheckCGCext(Trim(gFunGetValor_masked(txtCodCgcCpf)), 0) Then
                            MsgBox("CGC inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "SydeVik - Nota Fiscal Eletrônica")
                            txtCodCgcCpf.Focus()
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' When the document field is hidden and gParCodigoClienteCGC is nonzero, the
                ' client code field carries the CPF/CGC, so the same length rule is applied to
                ' txtCodCli instead.
                If gParCodigoClienteCGC <> 0 Then
                    If Trim(gFunGetValor_masked(txtCodCli)) <> "" Then
                        If Len(Trim(gFunGetValor_masked(txtCodCli))) <= 11 Then
                            If Not gFunCheckCPF(Trim(gFunGetValor_masked(txtCodCli)), 0) Then
                                MsgBox("CPF inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "SydeVik - Nota Fiscal Eletrônica")
                                txtCodCli.Focus()
                                Exit Sub
                            End If
                        Else
                            If Not gFunCheckCGCext(Trim(gFunGetValor_masked(txtCodCli)), 0) Then
                                MsgBox("CGC inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "SydeVik - Nota Fiscal Eletrônica")
                                txtCodCli.Focus()
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            ' The Then branch checks the document and the code against their own columns. The Else
            ' branch checks the code field against CodCgcCpf, because in that setup the code is
            ' the document.
            If Not gParCodigoClienteCGC And Not gParCodigoCGCDuplicado Then
                If Trim(gFunGetValor_masked(txtCodCgcCpf)) <> "" Then
                    sSQL = ""
                    sSQL = sSQL & "SELECT "
                    sSQL = sSQL & "   Count(*) as Qtde "
                    sSQL = sSQL & "FROM "
                    sSQL = sSQL & "   StCliente "
                    sSQL = sSQL & "WHERE "
                    sSQL = sSQL & "   CodCgcCpf = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf)) & "' "
                    If mnCodCli <> 0 Then
                        sSQL = sSQL & "   AND SeqReg <> '" & Trim(mnCodCli) & "' "
                    End If
                    ' On a match, the save goes on only if the document still equals vCodCgcCpfOld
                    ' and the user confirms. A document that was changed and now collides with
                    ' another client is refused with no prompt.
                    If gSubOpenDynaset(cnLoc, sSQL, RdoCli, 0) Then
                        If RdoCli.Read AndAlso gFunMostra(RdoCli, "Qtde", 0) > 0 Then
                            RdoCli.Close()
                            If vCodCgcCpfOld = gFunGetValor_masked(txtCodCgcCpf) Then
                                If MsgBox("CNPJ/CPF já existente, continua assim mesmo ?", vbCritical + vbQuestion + vbYesNo) <> vbYes Then
                                    txtCodCli.Focus()
                                    Exit Sub
                                End If
                            Else
                                MsgBox("CNPJ/CPF já existente")
                                txtCodCli.Focus()
                                Exit Sub
                            End If
                        Else
                            RdoCli.Close()
                        End If
                    End If
                End If

                ' With auto-increment codes, the batch assigns CodCli after the insert, so only a
                ' typed code needs the uniqueness test.
                If Not gParCodigoClienteAutoInc Then
                    sSQL = ""
                    sSQL = sSQL & "SELECT "
                    sSQL = sSQL & "   Count(*) as Qtde "
                    sSQL = sSQL & "FROM "
                    sSQL = sSQL & "   StCliente "
                    sSQL = sSQL & "WHERE "
                    sSQL = sSQL & "   CodCli = '" & gFunTrataAspa(Trim(txtCodCli.Text)) & "' "
                    If mnCodCli <> 0 Then
                        sSQL = sSQL & "   AND SeqReg <> '" & Trim(mnCodCli) & "' "
                    End If
                    If gSubOpenDynaset(cnLoc, sSQL, RdoCli, 0) Then
                        If RdoCli.Read AndAlso gFunMostra(RdoCli, "Qtde", 0) > 0 Then
                            RdoCli.Close()
                            MsgBox("Código já existente")
                            txtCodCli.Focus()
                            Exit Sub
                        Else
                            RdoCli.Close()
                        End If
                    End If
                End If
            Else
                ' The code field is tested against CodCgcCpf only when gParCodigoCGCDuplicado is
                ' off and the field is not blank.
                If (Trim(gFunGetValor_masked(txtCodCli)) <> "") And (Not gParCodigoCGCDuplicado) Then
                    sSQL = ""
                    sSQL = sSQL & "SELECT "
                    sSQL = sSQL & "   Count(*) as Qtde "
                    sSQL = sSQL & "FROM "
                    sSQL = sSQL & "   StCliente "
                    sSQL = sSQL & "WHERE "
                    sSQL = sSQL & "   CodCgcCpf = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCli)) & "' "
                    If mnCodCli <> 0 Then
                        sSQL = sSQL & "   AND SeqReg <> '" & Trim(mnCodCli) & "' "
                    End If
                    If gSubOpenDynaset(cnLoc, sSQL, RdoCli, 0) Then
                        If RdoCli.Read Then
                            If gFunMostra(RdoCli, "Qtde", 0) > 0 Then
                                RdoCli.Close()
                                ' An unchanged document that already exists can be kept after
                                ' confirmation. This follows the same rule as the
                                ' separate-document branch above.
                                If vCodCgcCpfOld = gFunGetValor_masked(txtCodCli) Then
                                    If MsgBox("CNPJ/CPF já existente, continua assim mesmo ?", vbCritical + vbQuestion + vbYesNo) <> vbYes Then
                                        txtCodCli.Focus()
                                        Exit Sub
                                    End If
                                Else
                                    ' For a changed document that already exists, the user may
                                    ' still confirm when gFunPegaHabilitacao("CLIDUP", 0) returns
                                    ' true; otherwise the save is refused.
                                    If gFunPegaHabilitacao("CLIDUP", 0) Then
                                        If MsgBox("CNPJ/CPF já existente, continua assim mesmo ?", vbCritical + vbQuestion + vbYesNo) <> vbYes Then
                                            txtCodCli.Focus()
                                            Exit Sub
                                        End If
                                    Else
                                        MsgBox("CNPJ/CPF já existente")
                                        txtCodCli.Focus()
                                        Exit Sub
                                    End If

                                End If
                            Else
                                RdoCli.Close()
                            End If
                        End If
                    End If
                End If
            End If

            'Copia dados para a tabela
            If mnCodCli <> 0 Then
                ' For an existing record, mSubGravaLogCliente runs before the batch below is sent,
                ' so anything it reads from StCliente still holds the values about to be replaced.
                mSubGravaLogCliente((mnCodCli), vFlaAlt)
            End If

            ' sqlAux collects "Column = value ;" pieces, each ended by Chr(0) and two spaces.
            ' gFunInsertUpdate2 turns them into an INSERT column/value list with mode 0 or a SET
            ' list with mode 1. Because the same text feeds both forms, inserts and updates write
            ' the same columns.
            sqlAux = ""
            ' With gParCodigoClienteCGC set, the code field is saved as CodCgcCpf and CodCli is
            ' not written here. Otherwise CodCli is written only for typed codes, and CodCgcCpf
            ' comes from its own field.
            If gParCodigoClienteCGC Then
                sqlAux = sqlAux & "CodCgcCpf = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCli)) & "' ;" & Chr(0) & "  "
            Else
                If Not gParCodigoClienteAutoInc Then
                    sqlAux = sqlAux & "CodCli = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCli)) & "' ;" & Chr(0) & "  "
                End If
                sqlAux = sqlAux & "CodCgcCpf = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf)) & "' ;" & Chr(0) & "  "
            End If

            sqlAux = sqlAux & "NomCli     = '" & gFunTrataAspa(txtNomCli.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "Obs        = '" & gFunTrataAspa(txtObs.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "ObsCom     = '" & gFunTrataAspa(txtObsCom.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "HomePage   = '" & gFunTrataAspa(txtHomePage.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EMail      = '" & gFunTrataAspa(txtEMail.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodAtv     = '" & gFunTrataAspa(txtCodAtv.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodOri     = '" & gFunTrataAspa(txtCodOri.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodFre     = '" & gFunTrataAspa(txtCodFreCli.Text) & "' ;" & Chr(0) & "  "
            ' Numeric columns are written without quotes. Str puts a leading space before
            ' non-negative numbers, so Str(3) yields " 3", which the SQL text accepts.
            sqlAux = sqlAux & "FlaRest    =  " & IIf(chkFlaRest.Checked = True, "1", "0") & " ;" & Chr(0) & "  "
            sqlAux = sqlAux & "SeqPre     =  " & Str(cboTabPreco.SelectedValue) & " ;" & Chr(0) & "  "
            ' Seller keys are taken from the Tag of each seller box, not from its Text; Val turns
            ' an empty Tag into 0.
            sqlAux = sqlAux & "SeqVend    =  " & Str(Val(txtCodVend_0.Tag)) & " ;" & Chr(0) & "  "
            sqlAux = sqlAux & "SeqVend1   =  " & Str(Val(txtCodVend_1.Tag)) & " ;" & Chr(0) & "  "
            sqlAux = sqlAux & "SeqVend2   =  " & Str(Val(txtCodVend_2.Tag)) & " ;" & Chr(0) & "  "
            sqlAux = sqlAux & "VlrDesCta  =  " & Str(txtVlrDesCta.Value) & " ;" & Chr(0) & "  "
            ' CodLoj also comes from a Tag (cboFilial.Tag), so a branch that was never picked
            ' saves 0.
            sqlAux = sqlAux & "CodLoj     =  " & Trim(Val(cboFilial.Tag)) & " ;" & Chr(0) & "  "
            ' The text returned by EXT_UpdateSQL is appended after a single space. It is parsed
            ' together with the other pieces, so it has to use the same piece format.
            sqlAux = sqlAux & EXT_UpdateSQL() & " "


            ' SeqHis is written only in accounting mode (gModoContaContabil). A key of 0 or less
            ' is stored as NULL rather than 0.
            If gModoContaContabil Then
                If mnMovPagTemp.SeqHis > 0 Then
                    sqlAux = sqlAux & "SeqHis = " & Str(mnMovPagTemp.SeqHis) & " ;" & Chr(0) & "  "
                Else
                    sqlAux = sqlAux & "SeqHis = null ;" & Chr(0) & "  "
                End If
            End If
            sqlAux = sqlAux & "SeqAtv     = " & Trim(mnSeqAtv) & " ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndPai     = '" & gFunTrataAspa(txtEndPai.Text) & "' ;" & Chr(0) & "  "
            ' FlaRegTrib stores the combo's position, not a value, so reordering the items of
            ' cboRegTrib changes what is saved for existing choices.
            sqlAux = sqlAux & "FlaRegTrib =  " & Str(cboRegTrib.SelectedIndex) & " ;" & Chr(0) & "  "
            ' An empty limit box saves NULL. Any text saves txtVlrLimite.Value.
            If txtVlrLimite.Text = "" Then
                sqlAux = sqlAux & "VlrLimite  =  NULL ;" & Chr(0) & "  "
            Else
                sqlAux = sqlAux & "VlrLimite  =  " & Str(txtVlrLimite.Value) & " ;" & Chr(0) & "  "
            End If
            sqlAux = sqlAux & "Suframa    = '" & gFunTrataAspa(txtSuframa.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndLog = '" & gFunTrataAspa(txtEndLog.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndNom = '" & gFunTrataAspa(txtEndNom.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndNum = '" & gFunTrataAspa(txtEndNum.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndBai = '" & gFunTrataAspa(txtEndBai.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndCid = '" & gFunTrataAspa(txtEndCid.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndUF  = '" & gFunTrataAspa(txtEndUF.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndCEP = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP)) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "NumTel = '" & gFunTrataAspa(txtNumTel.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodReg = '" & gFunTrataAspa(txtCodReg.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "NumFax = '" & gFunTrataAspa(txtNumFax.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "RazSoc = '" & gFunTrataAspa(txtRazSoc.Text) & "' ;" & Chr(0) & "  "


            ' The edit stamp and editing user are set only when vFlaAlt is on. The add stamp below
            ' is set only for new rows.
            If vFlaAlt Then
                sqlAux = sqlAux & "DtaEdt         = getdate() ;" & Chr(0) & "  "
                sqlAux = sqlAux & "UserID         = '" & gsUserId & "' ;" & Chr(0) & "  "
            End If

            ' The whole save is one T-SQL batch. @SeqCli carries the client key from the INSERT or
            ' UPDATE to the later statements, which is why the balance and address statements
            ' refer to @SeqCli instead of a literal key.
            sSQL = ""
            sSQL = sSQL & "DECLARE "
            sSQL = sSQL & "   @SeqCli integer, "
            sSQL = sSQL & "   @CodCli char(10) "

            ' A key of 0 or less means a new record. @SeqCli takes the new row's identity through
            ' @@IDENTITY, which reads the last identity value created on this connection.
            If mnCodCli <= 0 Then
                sqlAux = sqlAux & "DtaAdt     = getdate() ;" & Chr(0) & "  "
                sqlAux = sqlAux & "UserIDAdd  = '" & gsUserId & "' ;" & Chr(0) & "  "
                sSQL = sSQL & "INSERT INTO stCliente " & gFunInsertUpdate2(sqlAux, 0) & "  "
                sSQL = sSQL & ""
                sSQL = sSQL & "SELECT @SeqCli = @@IDENTITY  "
                sSQL = sSQL & ""
                If gParCodigoClienteAutoInc Then
                    ' For auto-increment codes, PreencheZero receives the new key and a digit
                    ' count equal to the length of gParCodigoClienteFormato; a six-character
                    ' format passes " 6". The @CodCli it returns is then written to CodCli of the
                    ' new row.
                    sSQL = sSQL & "EXEC PreencheZero @Codigo = @SeqCli, @Digitos = " & Str(Len(gParCodigoClienteFormato)) & ", @Retorno = @CodCli OUTPUT "
                    sSQL = sSQL & "UPDATE stCliente SET CodCli = @CodCli WHERE SeqReg = @SeqCli "
                End If
            Else
                ' For an existing record, the same piece list becomes the SET clause, and @SeqCli
                ' is assigned the known key so the shared statements below work the same way as
                ' after an insert.
                sSQL = sSQL & "UPDATE "
                sSQL = sSQL & "   stCliente "
                sSQL = sSQL & "SET "
                sSQL = sSQL & "   " & gFunInsertUpdate2(sqlAux, 1) & "  "
                sSQL = sSQL & "WHERE "
                sSQL = sSQL & "   SeqReg = " & Trim(mnCodCli) & " "
                sSQL = sSQL & ""
                sSQL = sSQL & "SELECT @SeqCli = " & Trim(mnCodCli) & " "
                sSQL = sSQL & ""

                ' This removes the SysTranCont rows for the client's UniKey that have CodTab
                ' 'StCliente' and an empty Campo. The join through StCliente is how the UniKey is
                ' found from SeqReg.
                sSQL = sSQL & "DELETE "
                sSQL = sSQL & "   SysTranCont "
                sSQL = sSQL & "FROM "
                sSQL = sSQL & "   StCliente "
                sSQL = sSQL & "WHERE "
                sSQL = sSQL & "   StCliente.SeqReg      = " & Trim(mnCodCli) & " AND "
                sSQL = sSQL & "   SysTranCont.CodTab    = 'StCliente'  AND "
                sSQL = sSQL & "   SysTranCont.UniKey    = StCliente.UniKey AND "
                sSQL = sSQL & "   SysTranCont.Campo     = ''  "

            End If
            ' Runs for new and edited clients alike. The SysContas row with CodGrp '09' and CodCta
            ' equal to the client key gets txtSaldoIni as its opening balance. When no such row
            ' exists, the UPDATE changes nothing.
            sSQL = sSQL & "UPDATE  "
            sSQL = sSQL & "   SysContas "
            sSQL = sSQL & "SET "
            sSQL = sSQL & "   SaldoIni = " & Str(txtSaldoIni.Value) & " "
            sSQL = sSQL & "WHERE "
            sSQL = sSQL & "   SysContas.CodGrp = '09' and "
            sSQL = sSQL & "   SysContas.CodCta = @SeqCli "


            'Endereço de entrega
            sqlAux = ""
            ' SeqCli is set from the batch variable rather than a quoted value, so the address is
            ' tied to the key that was just inserted or updated.
            sqlAux = sqlAux & "SeqCli     = @SeqCli ;" & Chr(0) & "  "
            sqlAux = sqlAux & "TipEnd     = 'EN' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndLog     = '" & gFunTrataAspa(txtEndLog_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndNom     = '" & gFunTrataAspa(txtEndNom_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndNum     = '" & gFunTrataAspa(txtEndNum_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndBai     = '" & gFunTrataAspa(txtEndBai_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndCid     = '" & gFunTrataAspa(txtEndCid_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndUF      = '" & gFunTrataAspa(txtEndUF_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndCEP     = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP_ent)) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "NumTel     = '" & gFunTrataAspa(txtNumTel_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodInscEst = '" & gFunTrataAspa(txtCodReg_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "NumFax     = '" & gFunTrataAspa(txtNumFax_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "RazSoc     = '" & gFunTrataAspa(txtRazSoc_ent.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodCgcCpf  = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf_ent)) & "' ;" & Chr(0) & "  "

            ' This upsert keeps one row per SeqCli and TipEnd: the 'EN' row is inserted the first
            ' time and updated afterwards, and the same piece list feeds both forms.
            sSQL = sSQL & "IF NOT EXISTS (SELECT TipEnd FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = 'EN' ) "
            sSQL = sSQL & "   INSERT INTO StClienteEnd " & gFunInsertUpdate2(sqlAux, 0) & " "
            sSQL = sSQL & "ELSE "
            sSQL = sSQL & "   UPDATE StClienteEnd SET " & gFunInsertUpdate2(sqlAux, 1) & " "
            sSQL = sSQL & "   WHERE SeqCli = @SeqCli AND TipEnd = 'EN'  "

            ' Only an existing client can have earlier SysTranCont rows for the delivery address
            ' ('StClienteEN'), so the cleanup is skipped for new clients.
            If mnCodCli <> 0 Then
                sSQL = sSQL & "DELETE "
                sSQL = sSQL & "   SysTranCont "
                sSQL = sSQL & "FROM "
                sSQL = sSQL & "   StCliente "
                sSQL = sSQL & "WHERE "
                sSQL = sSQL & "   StCliente.SeqReg      = " & Trim(mnCodCli) & " AND "
                sSQL = sSQL & "   SysTranCont.CodTab    = 'StClienteEN'  AND "
                sSQL = sSQL & "   SysTranCont.UniKey    = StCliente.UniKey AND "
                sSQL = sSQL & "   SysTranCont.Campo     = ''  "
            End If

            'Endereço de cobranca
            sqlAux = ""
            ' The billing address follows the same pattern under TipEnd 'CB', with its own '_cob'
            ' fields.
            sqlAux = sqlAux & "SeqCli     = @SeqCli ;" & Chr(0) & "  "
            sqlAux = sqlAux & "TipEnd     = 'CB' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndLog     = '" & gFunTrataAspa(txtEndLog_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndNom     = '" & gFunTrataAspa(txtEndNom_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndNum     = '" & gFunTrataAspa(txtEndNum_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndBai     = '" & gFunTrataAspa(txtEndBai_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndCid     = '" & gFunTrataAspa(txtEndCid_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndUF      = '" & gFunTrataAspa(txtEndUF_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "EndCEP     = '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP_cob)) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "NumTel     = '" & gFunTrataAspa(txtNumTel_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodInscEst = '" & gFunTrataAspa(txtCodReg_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "NumFax     = '" & gFunTrataAspa(txtNumFax_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "RazSoc     = '" & gFunTrataAspa(txtRazSoc_cob.Text) & "' ;" & Chr(0) & "  "
            sqlAux = sqlAux & "CodCgcCpf  = '" & gFunTrataAspa(gFunGetValor_masked(txtCodCgcCpf_cob)) & "' ;" & Chr(0) & "  "

            sSQL = sSQL & "IF NOT EXISTS (SELECT TipEnd FROM StClienteEnd WHERE SeqCli = @SeqCli AND TipEnd = 'CB' ) "
            sSQL = sSQL & "   INSERT INTO StClienteEnd " & gFunInsertUpdate2(sqlAux, 0) & " "
            sSQL = sSQL & "ELSE "
            sSQL = sSQL & "   UPDATE StClienteEnd SET " & gFunInsertUpdate2(sqlAux, 1) & " "
            sSQL = sSQL & "   WHERE SeqCli = @SeqCli AND TipEnd = 'CB'  "

            ' This is the billing counterpart of the cleanup above, using CodTab 'StClienteCB'.
            If mnCodCli <> 0 Then
                sSQL = sSQL & "DELETE "
                sSQL = sSQL & "   SysTranCont "
                sSQL = sSQL & "FROM "
                sSQL = sSQL & "   StCliente "
                sSQL = sSQL & "WHERE "
                sSQL = sSQL & "   StCliente.SeqReg      = " & Trim(mnCodCli) & " AND "
                sSQL = sSQL & "   SysTranCont.CodTab    = 'StClienteCB'  AND "
                sSQL = sSQL & "   SysTranCont.UniKey    = StCliente.UniKey AND "
                sSQL = sSQL & "   SysTranCont.Campo     = ''  "
            End If


            ' GravaControle is the last statement of the batch and receives the final @SeqCli. The
            ' lookup after the batch reads the key back from SysControle.
            sSQL = sSQL & "EXEC GravaControle @Identidade = @SeqCli  "
            ' If the batch fails, gsErro is shown and the handler leaves without resetting
            ' mnModoEdt or the screen, so the form stays in edit mode with the typed values.
            If Not gFunExeSQL(cnLoc, sSQL, False, "") Then
                MsgBox("Erro:  " & gsErro)
                Exit Sub
            End If

            ' T-SQL variables disappear when the batch ends, so the new key is recovered from
            ' SysControle by filtering on the session id @@SPID. This works only because the query
            ' runs on the same cnLoc connection that ran the batch.
            If mnCodCli <= 0 Then
                sSQL = ""
                sSQL = sSQL & "SELECT "
                sSQL = sSQL & "   StCliente.CodCli , "
                sSQL = sSQL & "   SysControle.Identidade "
                sSQL = sSQL & "FROM "
                sSQL = sSQL & "   SysControle "
                sSQL = sSQL & "   LEFT JOIN StCliente "
                sSQL = sSQL & "      ON StCliente.SeqReg = SysControle.Identidade "
                sSQL = sSQL & "WHERE "
                sSQL = sSQL & "   SPID = @@SPID "
                If gSubOpenDynaset(cnLoc, sSQL, RdoCli, 0) Then
                    If RdoCli.Read Then
                        ' Only auto-increment codes are read back from the database; a typed code
                        ' stays as it is. mnCodCli then holds the new key, so a later save from
                        ' this form becomes an update.
                        If gParCodigoClienteAutoInc Then
                            txtCodCli.Text = gFunMostra(RdoCli, "CodCli", "")
                        End If
                        mnCodCli = gFunMostra(RdoCli, "Identidade", 0)
                    End If
                    RdoCli.Close()
                End If

                sDescr = "Inclusão do Cliente " & txtNomCli.Text

                ' The insertion log gets the displayed code and the new key, built after the key
                ' is known.
                mSubGravaLog("StCliente", "INS", sDescr, gFunGetValor_masked(txtCodCli), mnCodCli, "", "", "")

                ' Contacts added before the client existed carry SeqCli = 0 and a temporary
                ' SeqCon, kept in column 0 of sprContato. Each positive one is moved to the new
                ' client and renumbered to its row index: a row 2 holding 15 runs SET SeqCli =
                ' key, SeqCon = 2 WHERE SeqCli = 0 AND SeqCon = 15, and the cell then holds " 2".
                For I = 0 To sprContato.RowCount - 1
                    sqlAux = ""
                    nSeqEmp = Val(sprContato(0, I).Value)
                    If nSeqEmp > 0 Then
                        sSQL = ""
                        sSQL = sSQL & "UPDATE "
                        sSQL = sSQL & "   stContato "
                        sSQL = sSQL & "SET "
                        sSQL = sSQL & "   SeqCli = " & Str(mnCodCli) & " ,  "
                        sSQL = sSQL & "   SeqCon = " & Str(I) & "  "
                        sSQL = sSQL & "WHERE "
                        sSQL = sSQL & "   SeqCli = 0 AND "
                        sSQL = sSQL & "   SeqCon = " & Str(nSeqEmp) & "  "
                        gFunExeSQL(cnLoc, sSQL, False, "")
                        sprContato(0, I).Value = Str(I) 'Reinicia o SeqCon '
                    End If
                Next
                ' mSubRecount runs once, after every contact row has been moved.
                mSubRecount()
            End If

            ' Clearing the cancel flag and edit mode happens only after a successful save. Every
            ' earlier Exit Sub leaves both unchanged.
            mnCancel = 0
            mnModoEdt = False
            'Sai da Rotina de Inclusao
            mSubHabTela(False)
        Else
            'Executa a rotina de procura
            Dim sValor As String
            Dim sTab As String
            Dim sPriGrp As String

            ' Every clause starts with sTab ("AND"). The first "AND" is cut off when gsFiltroCli
            ' is built at the end.
            sTab = "AND"
            sPriGrp = ""
            'Trata da BARRA DO CONTROLE
            Dim Ctrl As Control
            ' Only the direct children of Tab_end_fat are visited. A control's AccessibleName
            ' holds the column it filters, and controls with no AccessibleName add nothing.
            For Each Ctrl In Tab_end_fat.Controls

                If TypeOf Ctrl Is TextBox Then
                    Dim txtAux As TextBox
                    txtAux = Ctrl
                    If txtAux.AccessibleName <> "" Then
                        If txtAux.Text <> "" Then
                            ' A % at either end makes the text a LIKE pattern, used exactly as
                            ' typed.
                            If Strings.Right(txtAux.Text, 1) = "%" Or Strings.Left(txtAux.Text, 1) = "%" Then
                                sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " like '" & gFunTrataAspa(txtAux.Text) & "' " & sLinha
                            Else
                                If txtAux.AccessibleName = "NomCli" Then
                                    If Strings.Right(txtAux.Text, 1) = "%" Or Strings.Left(txtAux.Text, 1) = "%" Then
                                        sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " like '" & gFunTrataAspa(txtAux.Text) & "' " & sLinha
                                    Else
                                        ' A name without % is split by gFunPegaPalDelimitado into
                                        ' sParte1 and the text left in sValor, which becomes
                                        ' sNomeCliFinal.
                                        sValor = Trim(txtAux.Text)
                                        Dim sParte1 As String
                                        Dim sParte2 As String
                                        Dim sNomeCliFinal As String
                                        sParte1 = gFunPegaPalDelimitado(sValor, " ")
                                        sValor = Trim(sValor)

                                        sNomeCliFinal = sValor
                                        sValor = ""
                                        sParte2 = ""
                                        ' With only sParte1, the filter is a contains match. With
                                        ' both parts, sParte1 "JOSE" and sNomeCliFinal "SILVA"
                                        ' give NomCli like 'JOSE%' AND a test that the trimmed
                                        ' name, from its first space on, is like '% SILVA%', so
                                        ' SILVA must start a later word.
                                        If sParte1 <> "" And Trim(sNomeCliFinal) = "" Then
                                            sParte2 = sParte2 & "   NomCli  like '%" & gFunTrataAspa(sParte1) & "%' "
                                        Else
                                            If sParte1 <> "" And Trim(sNomeCliFinal) <> "" Then
                                                sParte2 = sParte2 & "   ( NomCli like '" & gFunTrataAspa(sParte1) & "%' AND "
                                                sParte2 = sParte2 & "     substring(ltrim(NomCli), charindex(' ', ltrim(NomCli)) ,255) like '% " & gFunTrataAspa(sNomeCliFinal) & "%' ) "
                                            End If
                                        End If
                                        If Trim(sParte2) <> "" Then
                                            sPriGrp = sPriGrp & sTab & " " & sLinha
                                            sPriGrp = sPriGrp & " (   " & sLinha
                                            sPriGrp = sPriGrp & "  " & sParte2 & sLinha
                                            sPriGrp = sPriGrp & " )   " & sLinha
                                        End If

                                    End If
                                Else
                                    ' Typing "?" searches for rows whose column is an empty
                                    ' string.
                                    If Trim(txtAux.Text) = "?" Then
                                        sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " = '' " & sLinha
                                    Else
                                        ' Any other text is an exact equality test on the column
                                        ' named by AccessibleName.
                                        sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " = '" & gFunTrataAspa(txtAux.Text) & "' " & sLinha
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    'Trata da MASKED TEXT BOX
                    If TypeOf Ctrl Is MaskedTextBox Then
                        Dim txtAux As MaskedTextBox
                        txtAux = Ctrl
                        ' Masked boxes compare the value from gFunGetValor_masked for equality; an
                        ' empty value adds nothing.
                        If gFunGetValor_masked(txtAux) <> "" Then
                            If txtAux.AccessibleName <> "" Then
                                sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " = '" & gFunTrataAspa(gFunGetValor_masked(txtAux)) & "' " & sLinha
                            End If
                        End If
                    Else
                        'Trata dos COMBOS
                        If TypeOf Ctrl Is LansavanCombo30 Then
                            Dim txtAux As LansavanCombo30
                            txtAux = Ctrl
                            ' Combos are compared by their displayed Text, and an empty text adds
                            ' nothing.
                            If txtAux.Text <> "" Then
                                If txtAux.AccessibleName <> "" Then
                                    sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " = '" & gFunTrataAspa(txtAux.Text) & "' " & sLinha
                                End If
                            End If
                        Else
                            If TypeOf Ctrl Is CheckBox Then
                                Dim txtAux As CheckBox
                                txtAux = Ctrl

                                ' A check box adds "= 1" only when ticked, so an unticked box
                                ' never filters for 0.
                                If txtAux.Checked = True Then
                                    If txtAux.AccessibleName <> "" Then
                                        sPriGrp = sPriGrp & sTab & " " & txtAux.AccessibleName & " = " & IIf(txtAux.Checked = True, "1", "0") & " " & sLinha
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' chkFlaRest is handled here, apart from the loop, and is skipped while it is in the
            ' indeterminate state.
            If chkFlaRest.Checked = True Then
                If chkFlaRest.CheckState <> CheckState.Indeterminate Then
                    sPriGrp = sPriGrp & sTab & " " & chkFlaRest.AccessibleName & " = " & IIf(chkFlaRest.Checked = True, "1", "0") & " " & sLinha
                End If
            End If

            'Vendedor fixo
            If gParLockClienteVend = 0 Or gFunPegaHabilitacao("CLIALL", 0) Then
            Else
                ' The If branch is empty, so this restriction applies only when
                ' gParLockClienteVend is nonzero and the user lacks "CLIALL". Only clients that
                ' have gnUserID as one of their three sellers are found; COALESCE makes a NULL
                ' seller compare as 0.
                sPriGrp = sPriGrp & "AND "
                sPriGrp = sPriGrp & "  ("
                sPriGrp = sPriGrp & "    COALESCE(SeqVend,0) = " & Trim(gnUserID) & " OR "
                sPriGrp = sPriGrp & "    COALESCE(SeqVend1,0) = " & Trim(gnUserID) & " OR "
                sPriGrp = sPriGrp & "    COALESCE(SeqVend2,0) = " & Trim(gnUserID)
                sPriGrp = sPriGrp & "  )"
            End If

            ''Campo Usuario Edicai
            If cboUsuEdt.SelectedIndex > 0 Then
                ' Index 0 of each user combo means no filter; any later index filters on the
                ' chosen user name.
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & "   UserID  = '" & gFunTrataAspa(cboUsuEdt.Text) & "' " & sLinha
            End If

            ''Campo Usuario Adicio
            If cboUsuAdt.SelectedIndex > 0 Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & "   UserIDAdd = '" & gFunTrataAspa(cboUsuAdt.Text) & "' " & sLinha
            End If

            ''Data da criacao cliente
            If txtDtaCriIni.Value <> Date.FromOADate(0) Then
                ' A date box holding Date.FromOADate(0) counts as empty. Other values are compared
                ' with DtaAdt and DtaEdt as yyyyMMdd text.
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " DtaAdt >= '" & Format(txtDtaCriIni.Value, "yyyyMMdd") & "' " & sLinha
            End If
            If txtDtaCriFim.Value <> Date.FromOADate(0) Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " DtaAdt <= '" & Format(txtDtaCriFim.Value, "yyyyMMdd") & "' " & sLinha
            End If

            ''Data da edicao cliente
            If txtDtaAltIni.Value <> Date.FromOADate(0) Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " DtaEdt >= '" & Format(txtDtaAltIni.Value, "yyyyMMdd") & "' " & sLinha
            End If
            If txtDtaAltFim.Value <> Date.FromOADate(0) Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " DtaEdt <= '" & Format(txtDtaAltFim.Value, "yyyyMMdd") & "' " & sLinha
            End If

            ''FILIAL
            If gParFilialCentral <> 2 Then
                ' The branch filter is skipped when gParFilialCentral is 2, and also when the
                ' combo's Tag is 0 or empty.
                If Val(cboFilial.Tag) > 0 Then
                    sPriGrp = sPriGrp & sTab & " " & sLinha
                    sPriGrp = sPriGrp & "   CodLoj =  " & Str(Val(cboFilial.Tag)) & " " & sLinha
                End If
            End If

            ' Index 0 of the price table combo means no filter; otherwise the filter uses the
            ' selected value, not the index.
            If cboTabPreco.SelectedIndex > 0 Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & "   SeqPre  =  " & Str(cboTabPreco.SelectedValue) & " " & sLinha
            End If

            If (Trim(gFunGetValor_masked(txtEndCEP)) <> "") Then
                ' If the end CEP is greater in value than the start, a closed range is used;
                ' otherwise the start acts as a prefix. With start "01000" and a blank end, Val
                ' gives 0, so the filter is EndCEP like '01000%'.
                If Val(gFunGetValor_masked(txtEndCEPFim)) > Val(gFunGetValor_masked(txtEndCEP)) Then
                    sPriGrp = sPriGrp & sTab & " " & sLinha
                    sPriGrp = sPriGrp & " EndCEP >= '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP)) & "' AND " & sLinha
                    sPriGrp = sPriGrp & " EndCEP <= '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEPFim)) & "' " & sLinha
                Else
                    sPriGrp = sPriGrp & sTab & " EndCEP like '" & gFunTrataAspa(gFunGetValor_masked(txtEndCEP)) & "%' " & sLinha
                End If
            End If

            ' Seller filters read the Tag of each seller box; a Tag of 0 or an empty Tag adds
            ' nothing.
            If Val(txtCodVend_0.Tag) <> 0 Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " SeqVend   = " & Trim(Val(txtCodVend_0.Tag)) & " " & sLinha
            End If
            If Val(txtCodVend_1.Tag) <> 0 Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " SeqVend1  = " & Trim(Val(txtCodVend_1.Tag)) & " " & sLinha
            End If
            If Val(txtCodVend_2.Tag) <> 0 Then
                sPriGrp = sPriGrp & sTab & " " & sLinha
                sPriGrp = sPriGrp & " SeqVend2  = " & Trim(Val(txtCodVend_2.Tag)) & " " & sLinha
            End If

            If Len(Trim(sPriGrp)) > 0 Then
                ' Mid(Trim(sPriGrp), 4) drops the leading "AND": "AND EndUF = 'SP'" becomes "
                ' EndUF = 'SP'", which is then wrapped in parentheses. When no clause was added,
                ' gsFiltroCli is left blank.
                gsFiltroCli = " ( " & Mid(Trim(sPriGrp), 4) & " ) " & sLinha
            Else
                gsFiltroCli = ""
            End If


            'Salva o Filtro selecionado'
            If vCodFiltro >= 0 Then
                ' A vCodFiltro of 0 inserts a new SysFiltro row, a positive one updates that row,
                ' and a negative one skips the prompt entirely.
                If MsgBox("Deseja salvar este filtro ?", vbYesNo) = vbYes Then
                    ' The prompt repeats until a nonblank name is given or the user confirms
                    ' cancelling. After a cancel the name is blank, so nothing is saved.
                    Do
                        vNomFiltro = InputBox("Coloque o nome do filtro", "", vNomFiltro)
                        If Trim(vNomFiltro) = "" Then
                            If MsgBox("Deseja cancelar a gravaçao do filtro ?", vbYesNo) = vbYes Then
                                Exit Do
                            End If
                        Else
                            Exit Do
                        End If
                    Loop

                    If Trim(vNomFiltro) <> "" Then
                        sqlAux = ""
                        sqlAux = sqlAux & "Tipo        = 'CLI' ; "
                        sqlAux = sqlAux & "Descricao   = '" & gFunTrataAspa(vNomFiltro) & "' ; "
                        ' Along with the client SQL, the row stores the form state from
                        ' mFunVerificaCampoPreenchidos(Me) and the four other filter strings.
                        ' These pieces end in "; " and go through gFunInsertUpdate, not
                        ' gFunInsertUpdate2.
                        sqlAux = sqlAux & "Filtro      = '" & gFunTrataAspa(mFunVerificaCampoPreenchidos(Me)) & "' ; "
                        sqlAux = sqlAux & "SQL         = '" & gFunTrataAspa(gsFiltroCli) & "' ; "
                        sqlAux = sqlAux & "SQLOrc      = '" & gFunTrataAspa(gsFiltroOrc) & "' ; "
                        sqlAux = sqlAux & "SQLVen      = '" & gFunTrataAspa(gsFiltroVen) & "' ; "
                        sqlAux = sqlAux & "SQLCon      = '" & gFunTrataAspa(gsFiltroCon) & "' ; "
                        sqlAux = sqlAux & "SQLEve      = '" & gFunTrataAspa(gsFiltroEve) & "' ; "

                        sSQL = ""
                        If vCodFiltro = 0 Then
                            sSQL = sSQL & "INSERT INTO SysFiltro "
                            sSQL = sSQL & "  " & gFunInsertUpdate(sqlAux, 0) & " "
                            sSQL = sSQL & ""
                        Else
                            sSQL = ""
                            sSQL = sSQL & "UPDATE "
                            sSQL = sSQL & "   SysFiltro "
                            sSQL = sSQL & "SET "
                            sSQL = sSQL & "  " & gFunInsertUpdate(sqlAux, 1) & " "
                            sSQL = sSQL & "WHERE "
                            sSQL = sSQL & "   SeqReg = " & Str((vCodFiltro)) & " "
                        End If

                        ' If saving the filter fails, the search is not run; the Finally block
                        ' still closes the connection.
                        If Not gFunExeSQL(cnLoc, sSQL, False, "") Then
                            Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The end-CEP box and the add/edit date controls are hidden once the search starts.
            lblCepAte.Text = ""
            txtEndCEPFim.Visible = False

            pnlDataAdt.Visible = False
            txtDtaAdt.Visible = False
            txtDtaEdt.Visible = False

            Cursor.Current = Cursors.WaitCursor

            ' Tag is set to "NaoProcura" only while Checked is set to True and is cleared right
            ' after, so anything reacting to the change can tell it came from here. BtnFiltro_1 is
            ' set for both gsFiltroVen and gsFiltroEve.
            If gsFiltroOrc <> "" Then
                BtnFiltro_2.Tag = "NaoProcura"
                BtnFiltro_2.Checked = True
                BtnFiltro_2.Tag = ""
            End If

            If gsFiltroVen <> "" Then
                BtnFiltro_1.Tag = "NaoProcura"
                BtnFiltro_1.Checked = True
                BtnFiltro_1.Tag = ""
            End If

            If gsFiltroCon <> "" Then
                BtnFiltro_0.Tag = "NaoProcura"
                BtnFiltro_0.Checked = True
                BtnFiltro_0.Tag = ""
            End If

            If gsFiltroEve <> "" Then
                BtnFiltro_1.Tag = "NaoProcura"
                BtnFiltro_1.Checked = True
                BtnFiltro_1.Tag = ""
            End If

            ' Results are always ordered by name, whatever filter was built.
            gsOrderCli = "   ORDER BY NomCli "

            ' gSubAbreRecordSet fills gsRecordCli. The first row's SeqReg goes through
            ' gFunMostraTbl to gSubMostraTela, and an empty result shows record 0. txtPesquisa
            ' receives the name now on screen.
            If gsFiltroCli <> "" Then
                gSubAbreRecordSet()
                If gsRecordCli.Rows.Count > 0 Then
                    gSubMostraTela(gFunMostraTbl(gsRecordCli.Rows(0).Item("SeqReg"), 0))  'primeira vez
                    txtPesquisa.Text = txtNomCli.Text
                Else
                    gSubMostraTela(0)
                End If
            Else
                ' With no filter, nothing is loaded, and the record counters and scroll bar are
                ' hidden.
                SayRecCur.Visible = False
                SayRecSel.Visible = False
                lblRecCur.Visible = False
                lblRecSel.Visible = False
                lblRecSelCon.Visible = False
                VScroll1.Visible = False
            End If

            ' Filter entry is switched off and the screen leaves edit mode after every search,
            ' whether or not rows were found.
            EXT_HabFiltro(False)
            mSubHabTela(False)
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        Finally
            ' This runs on every exit, including validation Exit Subs and exceptions, so cnLoc is
            ' always closed here.
            cnLoc.Close()
        End Try
    End Sub


End Class
