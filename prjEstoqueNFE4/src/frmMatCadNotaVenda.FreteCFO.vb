' Saves the carrier of a sales note and resolves and loads the operation codes the note uses,
' working against SysFrete, SysNatOperacao, SysNatEst and SysEmpresa. CFO_mFunSeek keeps msCodCFOP
' as a cache of code/CST pairs, appends a pair it has not seen and calls CFO_mFunPreenche to fill
' that slot with rates and flags read from the operation table and the per-state table. Entry 0 of
' that array also drives form-wide flags, the note type combo and, under some settings, the note
' number and series fields. CFO_mFunProcura turns a code prefix and a CST into a full code, trying
' narrower matches first and creating a placeholder row as a last resort. Each method that touches
' the database opens and closes its own connection and reports a failed open with a message box.
Imports System.Data.SqlClient

Partial Public Class frmMatCadNotaVenda

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts the carrier typed on the form into SysFrete only when its code is not there yet, so
    ''' an existing carrier row is left unchanged. Returns True when the statement ran and False
    ''' when it failed; when the connection cannot be opened, Exit Function leaves the Boolean at
    ''' its default False.
    ''' </summary>
    Public Function mFunGravaFrete() As Boolean

        Dim mySql, mySqlDet As String

        Dim mConn As New SqlConnection

        Dim ex As Exception

        Try
            mConn = New SqlConnection(gConnectSys)
            mConn.Open()
        Catch ex
            MsgBox(ex.Message)
            Exit Function
        End Try

        ' The status form is closed here only on the failure path below; on success it stays open
        ' for the caller to use or close.
        frmGENStatus.lblStatus.Text = "Gravando Transportadora"
        frmGENStatus.Refresh()

        ' Builds "column = 'value' ;" pairs, each ended by vbNullChar, which gFunInsertUpdate2
        ' turns into the INSERT body; every value passes through gFunTrataAspa before it is placed
        ' inside quotes.
        mySql = ""
        mySql = mySql & "CodFre =       '" & gFunTrataAspa(txtCodFre.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreNom =       '" & gFunTrataAspa(txtFreNom.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreRazSoc =    '" & gFunTrataAspa(txtFreRazSoc.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreCodANTT =   '" & gFunTrataAspa(txtFreANTT.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreTel =       '" & gFunTrataAspa(txtFreTel.Text) & "' ;" & vbNullChar
        ' The document number is read through gFunGetValor_masked on the masked control rather
        ' than from its Text.
        mySql = mySql & "FreCGCCPF =    '" & gFunTrataAspa(gFunGetValor_masked(txtFreCGCCPF)) & "' ;" & vbNullChar
        mySql = mySql & "FreEndNom =    '" & gFunTrataAspa(txtFreEndNom.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreEndMun =    '" & gFunTrataAspa(txtFreEndMun.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreEndUf =     '" & gFunTrataAspa(txtFreEndUf_0.Text) & "' ;" & vbNullChar
        mySql = mySql & "FreIE =        '" & gFunTrataAspa(txtFreIE.Text) & "' ;" & vbNullChar

        ' The IF NOT EXISTS guard on CodFre makes a repeat save of the same code do nothing, so
        ' saving one note twice does not duplicate the carrier.
        mySqlDet = ""
        mySqlDet &= "IF NOT EXISTS(" & vbNewLine
        mySqlDet &= "            SELECT " & vbNewLine
        mySqlDet &= "               * " & vbNewLine
        mySqlDet &= "            FROM " & vbNewLine
        mySqlDet &= "               SysFrete " & vbNewLine
        mySqlDet &= "            WHERE  " & vbNewLine
        mySqlDet &= "               CodFre = '" & gFunTrataAspa(txtCodFre.Text) & "' " & vbNewLine
        mySqlDet &= "         ) " & vbNewLine
        mySqlDet &= "   INSERT INTO SysFrete " & vbNewLine
        mySqlDet &= "      " & gFunInsertUpdate2(mySql, 0) & " " & vbNewLine

        ' On failure the status form is closed and the wait cursor reset here, since the caller
        ' gets only False back.
        If gFunExeSQL(mConn, mySqlDet, False, "") = False Then
            frmGENStatus.Close()
            Cursor.Current = Cursors.Default
            mFunGravaFrete = False
        Else
            mFunGravaFrete = True
        End If

        ' Reached on both branches once the open succeeded, so the connection never outlives the
        ' call.
        mConn.Close()

    End Function


    ''' <summary>
    ''' Resolves a code prefix and a CST to a full CodCfo in up to four steps: prefix, CST and
    ''' FlaPadrao = 1; then prefix and CST; then prefix alone; finally it inserts prefix &amp; "01"
    ''' named "(A DEFINIR)" and returns it. Example: "5102" with CST "40" and no row starting with
    ''' "5102" inserts and returns "510201".
    ''' </summary>
    Public Function CFO_mFunProcura(ByVal vCodCfop As String, ByVal vCodCST As String) As String

        Dim mySql As String
        Dim mRegistro As SqlClient.SqlDataReader = Nothing
        Dim mConn As New SqlConnection
        Dim ex As Exception

        Try
            mConn = New SqlConnection(gConnectSys)
            mConn.Open()
        Catch ex
            MsgBox(ex.Message)
            ' A failed open returns an empty string, unlike the query failures below, which return
            ' prefix & "01".
            CFO_mFunProcura = ""
            Exit Function
        End Try

        mySql = ""
        mySql = mySql & "SELECT "
        mySql = mySql & "   CodCfo "
        mySql = mySql & "FROM "
        mySql = mySql & "   SysNatOperacao "
        mySql = mySql & "WHERE "
        mySql = mySql & "   CodCfo like '" & gFunTrataAspa(vCodCfop) & "%' AND "

        ' CST "00" also matches rows whose CST is null or empty, via COALESCE; any other CST must
        ' match exactly, so rows with a null CST are skipped.
        If vCodCST = "00" Then
            mySql = mySql & "   (COALESCE(CST,'') = '" & gFunTrataAspa(vCodCST) & "' OR COALESCE(CST,'') = '') AND "
        Else
            mySql = mySql & "   CST = '" & gFunTrataAspa(vCodCST) & "' AND "
        End If

        ' First pass wants the row flagged as the default for this prefix and CST.
        mySql = mySql & "   FlaPadrao = 1 "

        ' With several matches only the first row read is used; the query has no ORDER BY, so
        ' which row comes first is left to the server.
        If gSubOpenDynaset(mConn, mySql, mRegistro, 0) = True Then
            If mRegistro.Read Then
                CFO_mFunProcura = gFunMostra(mRegistro, "CodCfo", "")
                mRegistro.Close()
            Else
                ' The reader is closed before mRegistro is reused on the same connection, which
                ' holds one open reader at a time.
                mRegistro.Close()

                ' Second pass drops the FlaPadrao filter but keeps the CST rule.
                mySql = ""
                mySql = mySql & "SELECT "
                mySql = mySql & "   CodCfo "
                mySql = mySql & "FROM "
                mySql = mySql & "   SysNatOperacao "
                mySql = mySql & "WHERE "
                mySql = mySql & "   CodCfo like '" & gFunTrataAspa(vCodCfop) & "%' AND "
                If vCodCST = "00" Then
                    mySql = mySql & "   (COALESCE(CST,'') = '" & gFunTrataAspa(vCodCST) & "' OR COALESCE(CST,'') = '') "
                Else
                    mySql = mySql & "   CST = '" & gFunTrataAspa(vCodCST) & "' "
                End If

                If gSubOpenDynaset(mConn, mySql, mRegistro, 0) = True Then
                    If mRegistro.Read Then
                        CFO_mFunProcura = gFunMostra(mRegistro, "CodCfo", "")
                        mRegistro.Close()
                    Else
                        mRegistro.Close()

                        ' Third pass accepts any CST for the prefix.
                        mySql = ""
                        mySql = mySql & "SELECT "
                        mySql = mySql & "   CodCfo "
                        mySql = mySql & "FROM "
                        mySql = mySql & "   SysNatOperacao "
                        mySql = mySql & "WHERE "
                        mySql = mySql & "   CodCfo like '" & gFunTrataAspa(vCodCfop) & "%' "

                        If gSubOpenDynaset(mConn, mySql, mRegistro, 0) = True Then
                            If mRegistro.Read Then
                                CFO_mFunProcura = gFunMostra(mRegistro, "CodCfo", "")
                                mRegistro.Close()
                            Else
                                mRegistro.Close()

                                ' Last resort: creates the placeholder code; the code is returned
                                ' even if the insert fails, after a message naming the prefix.
                                mySql = "INSERT INTO SysNatOperacao (CodCfo, NomCfo) VALUES ('" & gFunTrataAspa(vCodCfop) & "01', '(A DEFINIR)' ) "
                                If gFunExeSQL(mConn, mySql, False, "") = False Then
                                    MsgBox("Erro na gravação CFOP [" & vCodCfop & "] ")
                                End If
                                CFO_mFunProcura = vCodCfop & "01"
                            End If
                        Else
                            ' When the query cannot be opened, prefix & "01" is returned without
                            ' inserting anything.
                            CFO_mFunProcura = vCodCfop & "01"
                        End If
                    End If
                Else
                    CFO_mFunProcura = vCodCfop & "01"
                End If
            End If
        Else
            CFO_mFunProcura = vCodCfop & "01"
        End If

        mConn.Close()

    End Function

    ''' <summary>
    ''' Returns the index in msCodCFOP of the entry for a CST, optionally with a code, or -1. With a
    ''' code that is not cached yet it appends an entry and fills it from the database through
    ''' CFO_mFunPreenche; with only a CST it never appends.
    ''' </summary>
    Public Function CFO_mFunSeek( _
            ByVal vCST As String, _
            Optional ByVal vCodCfo As String = "" _
            ) As Integer

        Dim Counter As Integer
        Dim vIndex As Integer

        ' When mnNotFlaCpl or mnNotFlaAju is set, no lookup is done and every caller gets -1.
        If mnNotFlaCpl = True Or mnNotFlaAju = True Then
            CFO_mFunSeek = -1
            Exit Function
        End If
        vIndex = -1

        ' Only slots 0 to UBound - 1 are searched; the top slot is not treated as an entry, which
        ' matches the append below. There is no Exit For, so when several entries match, the last
        ' one wins.
        For Counter = 0 To UBound(msCodCFOP) - 1

            ' Without a code, the first CST match is not enough; a later entry with the same CST
            ' replaces it.
            If vCodCfo = "" Then

                If msCodCFOP(Counter).CodCST = vCST Then
                    vIndex = Counter
                End If
            Else

                If msCodCFOP(Counter).CodCFOP = vCodCfo And _
                    msCodCFOP(Counter).CodCST = vCST Then

                    vIndex = Counter
                End If
            End If
        Next

        ' Example: with UBound 3, slots 0 to 2 are searched; on a miss the array grows to UBound 4
        ' and the new entry goes into slot 3, keeping the top slot spare.
        If vIndex = -1 And vCodCfo <> "" Then

            ReDim Preserve msCodCFOP(UBound(msCodCFOP) + 1)
            vIndex = UBound(msCodCFOP) - 1

            msCodCFOP(vIndex).CodCFOP = IIf(vCodCfo Is Nothing, "", vCodCfo)
            msCodCFOP(vIndex).CodCST = vCST

            ' The slot is filled before its index is returned, so callers can read its rates right
            ' away.
            CFO_mFunPreenche(vIndex)

        End If

        CFO_mFunSeek = vIndex

    End Function

    ''' <summary>
    ''' Fills entry vIndex of msCodCFOP with the rates and flags of its code, reading SysNatOperacao
    ''' joined to the SysNatEst row for the note's UF. For entry 0 it also sets the form-wide flags
    ''' and controls, and it always ends by calling CFO_mFunPegaObs unless the connection failed.
    ''' </summary>
    Public Sub CFO_mFunPreenche(ByVal vIndex As Integer)

        Dim mySql As String
        Dim mRegistro As SqlClient.SqlDataReader = Nothing
        Dim mConn As New SqlClient.SqlConnection
        Dim ex As Exception
        Dim vFlaUF As Integer

        Try
            mConn = New SqlConnection(gConnectSys)
            mConn.Open()
        Catch ex
            MsgBox(ex.Message)
            Exit Sub
        End Try


        ' vFlaUF is 1 only when msUF is set and differs from txtEndUF.Text; e.g. msUF "SP" and
        ' txtEndUF "RJ" give 1, while an empty msUF or the same UF gives 0. It picks which FCP
        ' rate is used below.
        If msUF = "" Then
            vFlaUF = 0
        Else
            If msUF = txtEndUF.Text Then
                vFlaUF = 0
            Else
                vFlaUF = 1
            End If
        End If

        ' A blank code skips every read and reset, leaving the entry and the form flags as they
        ' were; the connection is still closed and the notes are still refreshed.
        If Trim(msCodCFOP(vIndex).CodCFOP) <> "" Then

            mySql = ""
            mySql = mySql & "SELECT "
            mySql = mySql & "   SysNatOperacao.FlaImp, "
            mySql = mySql & "   SysNatOperacao.NomCfo, "
            mySql = mySql & "   SysNatOperacao.ComNat, "
            mySql = mySql & "   SysNatOperacao.FlaServ, "
            mySql = mySql & "   SysNatOperacao.FlaSimRem, "
            mySql = mySql & "   SysNatOperacao.FlaDev, "
            mySql = mySql & "   SysNatOperacao.FlaCtb, "
            mySql = mySql & "   SysNatOperacao.FlaIncIPI, "
            mySql = mySql & "   SysNatOperacao.FlaNaoICMS, "
            mySql = mySql & "   SysNatOperacao.FlaFreteIPI, "
            mySql = mySql & "   SysNatOperacao.FlaEnt, "
            mySql = mySql & "   SysNatOperacao.FlaSubTrib, "
            mySql = mySql & "   SysNatOperacao.FlaDifAliq, "
            mySql = mySql & "   SysNatOperacao.FlaDifDup, "
            mySql = mySql & "   SysNatOperacao.FlaICMS52, "
            mySql = mySql & "   SysNatOperacao.FlaICMSUFDest, "
            mySql = mySql & "   SysNatOperacao.FlaNaoTot, "
            mySql = mySql & "   SysNatOperacao.FlaNaoFat, "
            mySql = mySql & "   SysNatOperacao.FlaMovEst, "
            mySql = mySql & "   SysNatOperacao.AliCofins, "
            mySql = mySql & "   SysNatOperacao.AliPIS, "
            mySql = mySql & "   SysNatOperacao.vlrMVA, "
            mySql = mySql & "   SysNatOperacao.CST, "
            mySql = mySql & "   COALESCE(SysNatEst.Observacao, SysNatOperacao.Observacao) AS Observacao, "
            mySql = mySql & "   COALESCE(SysNatEst.ObsCorNot, SysNatOperacao.ObsCorNot) AS ObsCorNot, "
            mySql = mySql & "   SysNatEst.redMVA, "
            mySql = mySql & "   SysNatEst.AliICMS as AliICMS2, "
            mySql = mySql & "   SysNatEst.AliICMSIntra, "
            mySql = mySql & "   SysNatoperacao.RedICMS, "
            mySql = mySql & "   SysNatoperacao.RedICMSST, "
            mySql = mySql & "   SysNatoperacao.pDif, "
            mySql = mySql & "   SysNatoperacao.AliICMS as AliICMS3, "
            mySql = mySql & "   SysNatoperacao.AliICMSCreSN, "
            mySql = mySql & "   SysNatoperacao.FlaICMSUFDest, "
            mySql = mySql & "   SysNatoperacao.AliFCP AS AliFCP3, "
            mySql = mySql & "   SysNatEst.AliFCP "
            mySql = mySql & "FROM "
            mySql = mySql & "   SysNatOperacao "
            ' LEFT JOIN keeps the operation row when there is no per-state row for the UF; the
            ' per-state columns then come back null and fall to the defaults passed to gFunMostra
            ' below.
            mySql = mySql & "   LEFT JOIN SysNatEst "
            mySql = mySql & "      ON SysNatEst.CodCfo = SysNatoperacao.CodCfo AND "
            mySql = mySql & "         SysNatEst.UF     = '" & gFunTrataAspa(txtEndUF.Text) & "' "
            mySql = mySql & "WHERE "
            mySql = mySql & "   SysNatOperacao.CodCfo = '" & gFunTrataAspa(msCodCFOP(vIndex).CodCFOP) & "'"

            If gSubOpenDynaset(mConn, mySql, mRegistro, 0) = True Then

                If mRegistro.Read Then

                    ' Only entry 0 sets the form-wide flags, so later checks such as mnCFOFlaSrv
                    ' reflect entry 0's code even while another entry is being filled.
                    If vIndex = 0 Then

                        ' A code starting with "7" sets mnCFOFlaExp; any other first character
                        ' clears it.
                        If Mid(msCodCFOP(vIndex).CodCFOP, 1, 1) = "7" Then
                            mnCFOFlaExp = True
                        Else
                            mnCFOFlaExp = False
                        End If

                        ' The first four characters decide mnCFOProRur; e.g. "2102" sets it and
                        ' "5102" clears it.
                        If Mid(msCodCFOP(vIndex).CodCFOP, 1, 4) = "1101" Or _
                            Mid(msCodCFOP(vIndex).CodCFOP, 1, 4) = "2101" Or _
                            Mid(msCodCFOP(vIndex).CodCFOP, 1, 4) = "1102" Or _
                            Mid(msCodCFOP(vIndex).CodCFOP, 1, 4) = "2102" Then
                            mnCFOProRur = True
                        Else
                            mnCFOProRur = False
                        End If

                        Dim vResult As Integer

                        ' InStr finds the first four characters of the code anywhere inside
                        ' vStrDevo; any position above 0 counts as found, sets mnNotFlaDev and
                        ' forces cboTipoEmissao to index 3.
                        vResult = InStr(vStrDevo, Mid(msCodCFOP(vIndex).CodCFOP, 1, 4), CompareMethod.Binary)
                        If vResult > 0 Then
                            mnNotFlaDev = True
                            If cboTipoEmissao.SelectedIndex <> 3 Then
                                cboTipoEmissao.SelectedIndex = 3
                            End If
                        Else
                            mnNotFlaDev = False
                        End If

                        ' Same prefix search against vStrRef, driving mnNotFlaECf.
                        vResult = InStr(vStrRef, Mid(msCodCFOP(vIndex).CodCFOP, 1, 4), CompareMethod.Binary)
                        If vResult > 0 Then
                            mnNotFlaECf = True
                        Else
                            mnNotFlaECf = False
                        End If

                        ' Same prefix search against vStrComb, driving mnCFOFlaComb.
                        vResult = InStr(vStrComb, Mid(msCodCFOP(vIndex).CodCFOP, 1, 4), CompareMethod.Binary)
                        If vResult > 0 Then
                            mnCFOFlaComb = True
                        Else
                            mnCFOFlaComb = False
                        End If

                        ' Only "5411" and "6411" set mnCFOFlaOut.
                        If Mid(msCodCFOP(vIndex).CodCFOP, 1, 4) = "5411" Or _
                            Mid(msCodCFOP(vIndex).CodCFOP, 1, 4) = "6411" Then
                            mnCFOFlaOut = True
                        Else
                            mnCFOFlaOut = False
                        End If

                        ' Negating keeps any nonzero stored value nonzero, so a set flag becomes
                        ' True and 0 becomes False when assigned to these flags.
                        mnCFOFlaEst = -gFunMostra(mRegistro, "FlaMovEst", 0)
                        mnCFOFlaImp = -gFunMostra(mRegistro, "FlaImp", 0)
                        mnCFOFlaSrv = -gFunMostra(mRegistro, "FlaServ", 0)

                        ' These two reads default to 1, so a null FlaSimRem or FlaDev counts as
                        ' set.
                        If gFunMostra(mRegistro, "FlaSimRem", 1) = 1 Or _
                            gFunMostra(mRegistro, "FlaDev", 1) = 1 Then
                            mnCFOFlaRem = True
                        Else
                            mnCFOFlaRem = False
                        End If

                        ' When mFlaPed is True, mnCFOFlaCtb is forced False whatever FlaCtb holds.
                        If mFlaPed = True Then
                            mnCFOFlaCtb = False
                        Else
                            mnCFOFlaCtb = -gFunMostra(mRegistro, "FlaCtb", 0)
                        End If

                        ' FlaEnt is used directly as the combo index, so stored values must fall
                        ' within the combo's item range or the assignment throws.
                        cboTipNot.SelectedIndex = gFunMostra(mRegistro, "FlaEnt", 0)

                        ' The empty branch keeps the nature text when mnNotFlaAju is set; it is
                        ' also kept when the field's Tag is "NaoPreenche".
                        If mnNotFlaAju = True Then
                        Else
                            If txtNatOperacao.Tag <> "NaoPreenche" Then
                                txtNatOperacao.Text = gFunMostra(mRegistro, "NomCFO", "")
                            End If
                        End If
                    End If

                    ' Both parts are trimmed and joined with " - "; e.g. "VENDA" with an empty
                    ' ComNat gives "VENDA - ".
                    msCodCFOP(vIndex).NomCFO = Trim(gFunMostra(mRegistro, "NomCfo", "")) & " - " & Trim(gFunMostra(mRegistro, "ComNat", ""))

                    msCodCFOP(vIndex).AliICMSCreSN = gFunMostra(mRegistro, "AliICMSCreSN", 0)
                    ' AliICMSIntra from the state row wins when nonzero, else the operation's
                    ' AliICMS; e.g. Intra 0 and operation 18 give 18.
                    If gFunMostra(mRegistro, "AliICMSIntra", 0) <> 0 Then
                        msCodCFOP(vIndex).AliICMSEst = gFunMostra(mRegistro, "AliICMSIntra", 0)
                    Else
                        msCodCFOP(vIndex).AliICMSEst = gFunMostra(mRegistro, "AliICMS3", 0)
                    End If


                    ' The state row's AliICMS overrides when nonzero, else AliICMSEst is reused;
                    ' e.g. Est 18 with state 12 gives 12, with state 0 gives 18.
                    If gFunMostra(mRegistro, "AliICMS2", 0) = 0 Then

                        msCodCFOP(vIndex).AliICMSOut = msCodCFOP(vIndex).AliICMSEst

                    Else
                        msCodCFOP(vIndex).AliICMSOut = gFunMostra(mRegistro, "AliICMS2", 0)
                    End If


                    msCodCFOP(vIndex).FlaFreteIPI = gFunMostra(mRegistro, "FlaFreteIPI", 0)
                    msCodCFOP(vIndex).FlaNaoICM = gFunMostra(mRegistro, "FlaNaoICMS", 0)
                    msCodCFOP(vIndex).FlaNaoTot = gFunMostra(mRegistro, "FlaNaoTot", 0)
                    msCodCFOP(vIndex).FlaNaoFat = gFunMostra(mRegistro, "FlaNaoFat", 0)
                    msCodCFOP(vIndex).RedICM = gFunMostra(mRegistro, "RedICMS", 0)
                    msCodCFOP(vIndex).RedICMST = gFunMostra(mRegistro, "RedICMSST", 0)
                    msCodCFOP(vIndex).RedMVA = gFunMostra(mRegistro, "RedMVA", 0)
                    msCodCFOP(vIndex).pDif = gFunMostra(mRegistro, "pDif", 0)

                    msCodCFOP(vIndex).FlaSub = -gFunMostra(mRegistro, "FlaSubTrib", 0)
                    msCodCFOP(vIndex).FlaDifAliq = -gFunMostra(mRegistro, "FlaDifAliq", 0)
                    msCodCFOP(vIndex).FlaDifDup = -gFunMostra(mRegistro, "FlaDifDup", 0)
                    msCodCFOP(vIndex).FlaICMS52 = -gFunMostra(mRegistro, "FlaICMS52", 0)
                    msCodCFOP(vIndex).FlaICMSUFDest = -gFunMostra(mRegistro, "FlaICMSUFDest", 0)
                    msCodCFOP(vIndex).FlaMovEst = -gFunMostra(mRegistro, "FlaMovEst", 0)


                    ' These default to -1 while the other columns default to 0, so a missing rate
                    ' stays distinguishable from a zero rate.
                    msCodCFOP(vIndex).AliCOFINS = gFunMostra(mRegistro, "AliCofins", -1)
                    msCodCFOP(vIndex).AliPIS = gFunMostra(mRegistro, "AliPIS", -1)

                    ' Per-state FCP when the UFs differ (vFlaUF = 1), otherwise the operation's
                    ' own FCP.
                    If vFlaUF = 1 Then
                        msCodCFOP(vIndex).AliFCP = gFunMostra(mRegistro, "AliFCP", 0)
                    Else
                        msCodCFOP(vIndex).AliFCP = gFunMostra(mRegistro, "AliFCP3", 0)
                    End If


                    ' Closed before mRegistro is reused for the SysEmpresa queries on the same
                    ' connection.
                    mRegistro.Close()

                    ' With gParMulEmpresaNFe = 1, the note number and series come from the
                    ' SysEmpresa row for mnSeqEmp: the service counter for service codes, the
                    ' regular one otherwise.
                    If gParMulEmpresaNFe = 1 Then

                        If mnCFOFlaSrv = True Then

                            ' Runs only when gParGeraNF is 0 and no number is typed yet, so an
                            ' existing number is never replaced.
                            If gParGeraNF = 0 And Trim(txtCodNot.Text) = "" Then

                                mySql = ""
                                mySql = mySql & "SELECT "
                                mySql = mySql & "   AliISS, "
                                mySql = mySql & "   CodUltNotSer, "
                                mySql = mySql & "   CodSerie "
                                mySql = mySql & "FROM "
                                mySql = mySql & "   SysEmpresa "
                                mySql = mySql & "WHERE "
                                mySql = mySql & "   SeqReg = " & Str(mnSeqEmp) & " "

                                If gSubOpenDynaset(mConn, mySql, mRegistro, 0) Then

                                    If mRegistro.Read Then

                                        mnAliISS = gFunMostra(mRegistro, "AliISS", 0)
                                        txtCodNot.Text = gFunMostra(mRegistro, "CodUltNotSer", "")
                                        txtCodSerie.Text = gFunMostra(mRegistro, "CodSerie", "")

                                        ' With mHabEdi, number and nature fields are unlocked for
                                        ' editing after the load.
                                        If mHabEdi = True Then
                                            txtCodNot.ReadOnly = False
                                            txtCodNot.BackColor = Color.White
                                            txtCodNot.TabStop = True

                                            txtNatOperacao.ReadOnly = False
                                            txtNatOperacao.BackColor = Color.White
                                            txtNatOperacao.TabStop = True

                                        End If

                                    Else

                                        ' No company row leaves the ISS rate at 0.
                                        mnAliISS = 0

                                    End If

                                    mRegistro.Close()

                                End If

                            Else
                                mnAliISS = 0
                            End If

                        Else

                            ' Non-service codes never carry an ISS rate.
                            mnAliISS = 0

                            If gParGeraNF = 0 And Trim(txtCodNot.Text) = "" Then

                                mySql = ""
                                mySql = mySql & "SELECT "
                                mySql = mySql & "   CodUltNot, "
                                mySql = mySql & "   CodSerie "
                                mySql = mySql & "FROM "
                                mySql = mySql & "   SysEmpresa "
                                mySql = mySql & "WHERE "
                                mySql = mySql & "   SeqReg = " & Str(mnSeqEmp) & " "

                                If gSubOpenDynaset(mConn, mySql, mRegistro, 0) Then

                                    If mRegistro.Read Then
                                        txtCodNot.Text = gFunMostra(mRegistro, "CodUltNot", "")
                                        txtCodSerie.Text = gFunMostra(mRegistro, "CodSerie", "")

                                        If mHabEdi = True Then
                                            txtCodNot.ReadOnly = False
                                            txtCodNot.BackColor = Color.White
                                            txtCodNot.TabStop = True

                                            txtNatOperacao.ReadOnly = False
                                            txtNatOperacao.BackColor = Color.White
                                            txtNatOperacao.TabStop = True

                                        End If
                                    End If

                                    mRegistro.Close()

                                End If

                            End If

                        End If

                    End If

                    ' When mHabEdi is True, the ISS rate ends at 0 even if it was loaded above,
                    ' and the nature field is unlocked for any gParMulEmpresaNFe value.
                    If mHabEdi = True Then
                        mnAliISS = 0

                        txtNatOperacao.ReadOnly = False
                        txtNatOperacao.BackColor = Color.White
                        txtNatOperacao.TabStop = True

                    End If

                Else

                    ' No row for the code: the form flags and the note type reset to their
                    ' defaults for any vIndex, the entry's FlaSub becomes 0 and its other fields
                    ' are not touched.
                    mnCFOFlaExp = False
                    mnCFOFlaOut = False
                    mnCFOFlaImp = False
                    mnCFOFlaEst = False
                    mnCFOFlaSrv = False
                    mnCFOFlaRem = False
                    mnCFOFlaCtb = False
                    mnCFOProRur = False
                    mnCFOFlaComb = False

                    cboTipNot.SelectedIndex = 0

                    msCodCFOP(vIndex).FlaSub = 0
                    mRegistro.Close()

                End If

            End If
        End If

        ' Reached on every path after a successful open, with any reader already closed on the
        ' paths that opened one.
        mConn.Close()

        'Seta as Obs da Nota
        CFO_mFunPegaObs()

    End Sub


End Class
