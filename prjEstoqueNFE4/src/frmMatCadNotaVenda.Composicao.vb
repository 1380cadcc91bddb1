' Saves a sales note's material composition rows into stMovItemVda and switches the screen between
' the main panel and the item detail panel. mFunGravaComposicao reads the form-level array
' mNotaItemComp along with mnCodDoc, mnSeqEmp and mnCodLoj. It builds a T-SQL script with one
' update-or-insert block for each kept row and runs it in chunks through gFunExeSQL. The final
' chunk ends with a cursor that deletes the document's composition rows that are no longer in the
' array. A False result tells the caller to stop, and the status text is written to frmGENStatus
' along the way.
Imports System.Data.SqlClient

Partial Public Class frmMatCadNotaVenda
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' True locks the main panel and shows the detail panel on top of it. False undoes that and
    ''' also hides pnlSombraMain, which the True branch never shows.
    ''' </summary>
    Public Sub mSubHabilitaDetalhe(ByVal vHab As Boolean)
        ' Habilita/Desabilita o Painel de Detalhes do Item
        If vHab Then
            pnlPrincipal.Enabled = False
            pnlDetalhe.Visible = True
            pnlDetalhe.BringToFront()

        Else
            pnlSombraMain.Visible = False
            pnlPrincipal.Enabled = True
            pnlDetalhe.Visible = False
        End If
    End Sub



    ''' <summary>
    ''' Returns True when there is nothing to save or when every batch runs. It returns False when
    ''' the connection fails to open, where the Boolean default is returned after the message box,
    ''' or when any gFunExeSQL call fails.
    ''' </summary>
    Public Function mFunGravaComposicao(ByVal vTipMov As String) As Boolean
        Dim vbConnect As New SqlConnection
        Try
            vbConnect = New SqlConnection(gConnectSys)
            vbConnect.Open()
        Catch eSQL As Exception
            MsgBox(eSQL.Message)
            Exit Function
        End Try

        ' An upper bound of 0 is taken as "no composition rows", so the method returns True
        ' without touching the database and without running the delete cursor.
        If UBound(mNotaItemComp) = 0 Then
            vbConnect.Close()
            mFunGravaComposicao = True
            Exit Function
        End If
        '-- Monta o comando SQL com todos os itens
        Dim vCmdSQL As String
        Dim vCmpIns As String
        Dim vQuebra As String = vbCrLf

        frmGENStatus.lblStatus.Text = "Gravando composição de materiais"
        frmGENStatus.Refresh()
        ' Collects one key condition per kept row, joined with OR, so the final cursor can delete
        ' every stored row that matches none of them.
        Dim vLisMovSeq As String = ""
        Dim vCodPrdAux As String = ""
        Dim vCodVarAux As String = ""
        vCmpIns = ""
        vCmdSQL = ""
        ' Each batch has to declare @CodDoc and @CodMat again, because T-SQL variables live only
        ' inside the batch that declares them.
        vCmdSQL = vCmdSQL & "DECLARE " & vQuebra
        vCmdSQL = vCmdSQL & "   @CodDoc       Integer, " & vQuebra
        vCmdSQL = vCmdSQL & "   @CodMat       char(10) " & vQuebra
        vCmdSQL = vCmdSQL & " " & vQuebra
        vCmdSQL = vCmdSQL & "SELECT " & vQuebra
        vCmdSQL = vCmdSQL & "   @CodDoc = " & Str(mnCodDoc) & " " & vQuebra
        ' The loop stops at UBound - 1, so the last slot of mNotaItemComp is never read.
        For i As Integer = 0 To UBound(mNotaItemComp) - 1
            vCodPrdAux = mNotaItemComp(i).CodPrd
            vCodVarAux = mNotaItemComp(i).CodVar
            ' Rows with a blank product or marked FlaDel get no update or insert and stay out of
            ' vLisMovSeq, so the cursor deletes any stored copy of them.
            If Trim(vCodPrdAux) <> "" And mNotaItemComp(i).FlaDel = False Then
                If Trim(vCodVarAux) = "" Then
                    ' A blank variant becomes a string of zeros as long as
                    ' gParCodigoSubMatFormato. For example, a format of length 3 gives "000".
                    vCodVarAux = New String("0"c, Len(gParCodigoSubMatFormato))
                End If
                ' The quotes are doubled here because vCodVarAux is later placed directly into the
                ' SQL without gFunTrataAspa.
                vCodVarAux = Replace(vCodVarAux, "'", "''")
                vLisMovSeq = vLisMovSeq & "("
                vLisMovSeq = vLisMovSeq & "   CodMovSeq = '" & gFunTrataAspa(Trim(mNotaItemComp(i).CodMovSeq)) & "' AND "
                vLisMovSeq = vLisMovSeq & "   CodMat    = '" & gFunTrataAspa(vCodPrdAux) & "' AND "
                vLisMovSeq = vLisMovSeq & "   CodVar    = '" & vCodVarAux & "' "
                vLisMovSeq = vLisMovSeq & ") OR "
                '-- Monta os campos de insert
                vCmpIns = ""
                ' Each field assignment ends with " ;" plus Chr(0), the separator that
                ' gFunInsertUpdate2 receives. The inserted TipMov is the literal 'VEND', while the
                ' row lookups use vTipMov.
                vCmpIns = vCmpIns & "TipMov         = 'VEND' ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "SeqEmp         = " & Str(mnSeqEmp) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodLoj         = " & Str(mnCodLoj) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodMov         = @CodDoc ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodMovSeq      = '" & gFunTrataAspa(Trim(mNotaItemComp(i).CodMovSeq)) & "' ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodSeqInc      = 0 ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodMat         = @CodMat ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodVar         = '" & vCodVarAux & "' ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "CodMatSeq      = 0 ;" & Chr(0) & "  "
                ' SeqOrdDoc is the array index, which counts skipped rows too, so the stored order
                ' numbers can have gaps.
                vCmpIns = vCmpIns & "SeqOrdDoc      = " & Str(i) & " ;" & Chr(0) & "  "
                ' Str always uses a period as the decimal point and puts a leading space before
                ' non-negative numbers, so Str(1.5) gives " 1.5" whatever the regional settings
                ' are.
                vCmpIns = vCmpIns & "QtdePai        = " & Str(mNotaItemComp(i).QtdePai) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "QtdeComp       = " & Str(mNotaItemComp(i).QtdeComp) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "Qtde           = " & Str(mNotaItemComp(i).Qtde) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "VlrTabela      = " & Str(mNotaItemComp(i).VlrVenda) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "VlrSemDesc     = " & Str(mNotaItemComp(i).VlrVenda) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "VlrUnit        = " & Str(mNotaItemComp(i).VlrVenda) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "VlrTotal       = " & Str(mNotaItemComp(i).VlrTotal) & " ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "Descricao      = '" & gFunTrataAspa(mNotaItemComp(i).Descricao) & "' ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "DtaAdi     = getdate() ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "UserID     = '" & gFunTrataAspa(gsUserId) & "' ;" & Chr(0) & "  "
                vCmpIns = vCmpIns & "SeqAlt = 0 ;" & Chr(0) & "  "
                ' @CodMat is reassigned for each row, so the IF EXISTS, UPDATE and INSERT that
                ' follow all use this row's product.
                vCmdSQL = vCmdSQL & "SELECT @CodMat   = '" & gFunTrataAspa(vCodPrdAux) & "' " & vQuebra
                vCmdSQL = vCmdSQL & "IF EXISTS (" & vQuebra
                vCmdSQL = vCmdSQL & "           SELECT " & vQuebra
                vCmdSQL = vCmdSQL & "              CodLoj " & vQuebra
                vCmdSQL = vCmdSQL & "           FROM " & vQuebra
                vCmdSQL = vCmdSQL & "              stMovItemVda " & vQuebra
                vCmdSQL = vCmdSQL & "           WHERE " & vQuebra
                vCmdSQL = vCmdSQL & "              TipMov     = '" & gFunTrataAspa(vTipMov) & "' AND " & vQuebra
                vCmdSQL = vCmdSQL & "              SeqEmp     = " & Str(mnSeqEmp) & " AND " & vQuebra
                vCmdSQL = vCmdSQL & "              CodLoj     = " & Str(mnCodLoj) & " AND " & vQuebra
                vCmdSQL = vCmdSQL & "              CodMov     = @CodDoc  AND " & vQuebra
                vCmdSQL = vCmdSQL & "              CodMovSeq  = '" & gFunTrataAspa(Trim(mNotaItemComp(i).CodMovSeq)) & "'  AND " & vQuebra
                vCmdSQL = vCmdSQL & "              CodMat     = @CodMat AND " & vQuebra
                vCmdSQL = vCmdSQL & "              CodVar     = '" & vCodVarAux & "' AND " & vQuebra
                vCmdSQL = vCmdSQL & "              CodMatSeq  = 0 " & vQuebra
                vCmdSQL = vCmdSQL & "              ) " & vQuebra
                vCmdSQL = vCmdSQL & "   UPDATE " & vQuebra
                vCmdSQL = vCmdSQL & "      stMovItemVda " & vQuebra
                vCmdSQL = vCmdSQL & "   SET " & vQuebra
                ' The field list is turned into the SET part when mode is 1, and into the INSERT
                ' part below when mode is 0.
                vCmdSQL = vCmdSQL & "      " & gFunInsertUpdate2(vCmpIns, 1) & " " & vQuebra
                vCmdSQL = vCmdSQL & "   WHERE " & vQuebra
                vCmdSQL = vCmdSQL & "      TipMov     = '" & gFunTrataAspa(vTipMov) & "' AND " & vQuebra
                vCmdSQL = vCmdSQL & "      SeqEmp     = " & Str(mnSeqEmp) & " AND " & vQuebra
                vCmdSQL = vCmdSQL & "      CodLoj     = " & Str(mnCodLoj) & " AND " & vQuebra
                vCmdSQL = vCmdSQL & "      CodMov     = @CodDoc  AND " & vQuebra
                vCmdSQL = vCmdSQL & "      CodMovSeq  = '" & gFunTrataAspa(Trim(mNotaItemComp(i).CodMovSeq)) & "'  AND " & vQuebra
                vCmdSQL = vCmdSQL & "      CodMat     = @CodMat AND " & vQuebra
                vCmdSQL = vCmdSQL & "      CodVar     = '" & vCodVarAux & "' AND " & vQuebra
                vCmdSQL = vCmdSQL & "      CodMatSeq  = 0 " & vQuebra
                vCmdSQL = vCmdSQL & "ELSE " & vQuebra
                vCmdSQL = vCmdSQL & "   INSERT INTO stMovItemVda  " & gFunInsertUpdate2(vCmpIns, 0) & " " & vQuebra
            End If
            ' The size is checked after every row, including skipped ones. When the script passes
            ' 10000 characters, it runs now and a fresh header is started. Batches that already
            ' ran are not undone if a later one fails.
            If Len(vCmdSQL) > 10000 Then
                If gFunExeSQL(vbConnect, vCmdSQL, False, "") = False Then
                    vbConnect.Close()
                    frmGENStatus.Close()
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    mFunGravaComposicao = False
                    Exit Function
                End If
                vCmdSQL = ""
                vCmdSQL = vCmdSQL & "DECLARE " & vQuebra
                vCmdSQL = vCmdSQL & "   @CodDoc       Integer, " & vQuebra
                vCmdSQL = vCmdSQL & "   @CodMat       char(10) " & vQuebra
                vCmdSQL = vCmdSQL & " " & vQuebra
                vCmdSQL = vCmdSQL & "SELECT " & vQuebra
                vCmdSQL = vCmdSQL & "   @CodDoc = " & Str(mnCodDoc) & " " & vQuebra

            End If
        Next
        If Trim(vLisMovSeq) <> "" Then
            ' Removes the trailing "OR " that was left by the last condition.
            vLisMovSeq = Mid(vLisMovSeq, 1, Len(vLisMovSeq) - 3)
        End If
        ' The delete cursor always goes into the last batch, so it runs only after every update
        ' and insert has succeeded.
        vCmdSQL = vCmdSQL & "   DECLARE DelItemPedCur CURSOR " & vQuebra
        vCmdSQL = vCmdSQL & "      FOR " & vQuebra
        vCmdSQL = vCmdSQL & "      SELECT " & vQuebra
        vCmdSQL = vCmdSQL & "         * " & vQuebra
        vCmdSQL = vCmdSQL & "      FROM " & vQuebra
        vCmdSQL = vCmdSQL & "         stMovItemVda  " & vQuebra
        vCmdSQL = vCmdSQL & "      WHERE " & vQuebra
        vCmdSQL = vCmdSQL & "         TipMov = '" & gFunTrataAspa(vTipMov) & "' AND " & vQuebra
        vCmdSQL = vCmdSQL & "         SeqEmp = " & Str(mnSeqEmp) & " AND " & vQuebra
        vCmdSQL = vCmdSQL & "         CodLoj = " & Str(mnCodLoj) & " AND " & vQuebra
        vCmdSQL = vCmdSQL & "         CodMov = @CodDoc  AND " & vQuebra
        ' COALESCE counts a null CodMovSeq as 0, so the delete only targets rows with a non-zero
        ' CodMovSeq.
        vCmdSQL = vCmdSQL & "         COALESCE(stMovItemVda.CodMovSeq, 0) <> 0 "
        If Trim(vLisMovSeq) <> "" Then
            ' When no row was kept, this filter is left out, and every row of the document with a
            ' non-zero CodMovSeq is deleted.
            vCmdSQL = vCmdSQL & "     AND  NOT (" & vLisMovSeq & ") " & vQuebra
        End If
        vCmdSQL = vCmdSQL & "   OPEN DelItemPedCur  " & vQuebra
        vCmdSQL = vCmdSQL & "   FETCH NEXT FROM DelItemPedCur " & vQuebra
        vCmdSQL = vCmdSQL & "   WHILE (@@FETCH_STATUS <> -1) " & vQuebra
        vCmdSQL = vCmdSQL & "         BEGIN " & vQuebra
        vCmdSQL = vCmdSQL & "         DELETE stMovItemVda WHERE CURRENT OF DelItemPedCur " & vQuebra
        vCmdSQL = vCmdSQL & "         FETCH NEXT FROM DelItemPedCur " & vQuebra
        vCmdSQL = vCmdSQL & "         END " & vQuebra
        vCmdSQL = vCmdSQL & "   DEALLOCATE DelItemPedCur " & vQuebra
        ' On failure the status form is closed and the cursor is reset. On success both are left
        ' for the caller to handle.
        If gFunExeSQL(vbConnect, vCmdSQL, False, "") = False Then
            vbConnect.Close()
            frmGENStatus.Close()
            Cursor.Current = System.Windows.Forms.Cursors.Default
            mFunGravaComposicao = False
            Exit Function
        End If
        vbConnect.Close()

        mFunGravaComposicao = True

    End Function

End Class
