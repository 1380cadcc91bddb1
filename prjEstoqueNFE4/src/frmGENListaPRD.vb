''' <summary>
''' Drop-down product picker that places itself next to a caller's text box and lists products
''' matching the typed words, at most ten rows at a time, with price, discount and validity columns.
''' PesquisaTabela is the entry point. It splits the caller's SQL into SELECT, WHERE and ORDER parts
''' kept in fields, copies the text box's look, and runs the first search. Typing reruns the search
''' through the TextChanged handler. Arrow keys, page keys and the scroll buttons move through the
''' result by comparing descriptions with the first or last grid row, not by row offsets. Every
''' query filters through gFunLike, and gSubPreencheRow writes each result row. Confirming, clicking
''' or cancelling hides the form and leaves the outcome in the shared mRetorno, mRetorno2 and
''' mCancela fields.
''' </summary>
Public Class frmGENListaPRD
    ''' <summary>
    ''' Shared, so the outcome stays readable on the class after the form hides. mRetorno gets
    ''' column 0 of the chosen row (product code, a bar, then the variant part). mRetorno2 gets that
    ''' row's description, or the typed text when no row was taken.
    ''' </summary>
    Public Shared mRetorno As String
    Public Shared mRetorno2 As String
    ''' <summary>
    ''' True when the picker closed without a choice: Esc, the close button, an empty grid, a row
    ''' with a blank key, or blank typed text with no match.
    ''' </summary>
    Public Shared mCancela As Boolean
    ''' <summary>
    ''' Nonzero when the typed prefix did not match the first row's description; cmdOk_Click then
    ''' returns the typed text instead of a grid row. It is assigned both 0 and True/False, so it
    ''' holds 0 or -1.
    ''' </summary>
    Public Shared mNoMatch As Integer
    Private mCampoRetorno As String
    Private mCampoPesquisa As String
    ''' <summary>
    ''' Guard read by txtPesquisa_TextChanged. While it is -1, Not mNotProcDin is 0 and the handler
    ''' does nothing, so text set from code does not start a search. At 0, typing searches.
    ''' </summary>
    Private mNotProcDin As Integer
    Private mFlaDespresaHifen As Integer
    ''' <summary>
    ''' Pieces of the caller's SQL as split by PesquisaTabela. mSELECT stops before WHERE, mWHERE
    ''' runs from WHERE up to ORDER, and mORDER holds the rest. Every query here is rebuilt by
    ''' joining these pieces around extra conditions.
    ''' </summary>
    Private mWHERE As String
    Private mORDER As String
    Private mSELECT As String
    ''' <summary>
    ''' Variant text and raw description of the current row, refreshed by SelecionaItem and the
    ''' TextChanged handler. vVar is what the typed prefix is compared against.
    ''' </summary>
    Private vDes As String
    Private vVar As String
    Private mSeqPre As Integer
    Private mSeqPag As Integer
    ''' <summary>
    ''' True when the caller's SELECT part contains VlrConv (case-sensitive). Only then does
    ''' gSubPreencheRow colour the price column from that field.
    ''' </summary>
    Private vFlaConv As Boolean
    ''' <summary>
    ''' Page size. The full search, Page Down and Page Up each fetch at most this many rows through
    ''' SET ROWCOUNT, and Up trims the grid back to it.
    ''' </summary>
    Private Const mNumMaxLinha As Integer = 10

    ''' <summary>
    ''' Writes the reader's current record into grid row vRow; the row must already exist and the
    ''' reader must be on a record. Columns: 0 the return key, 1 the description with NovoCodigo in
    ''' brackets when present, 2 DesVar, 3 CodInt, 4 quantity, 5 price, 6 validity date, 7 discount
    ''' percent, 8 the bare Descricao used as the paging key.
    ''' </summary>
    Public Sub gSubPreencheRow(ByVal rsQuery As SqlClient.SqlDataReader, ByVal vRow As Integer)

        ' A negative index leaves the grid untouched.
        If vRow < 0 Then Exit Sub

        ' Without sub-products, the variant half is a run of zeros as long as
        ' gParCodigoSubMatFormato. For example, CodPrd 123 with a three-character format gives
        ' 123|000, so the key has the same shape in both modes.
        If gParSubProduto = 0 Then
            DBGrid1.Rows(vRow).Cells(0).Value =
                gFunMostra(rsQuery, "CodPrd", "") + "|" + New String("0"c, Len(gParCodigoSubMatFormato))
        Else
            DBGrid1.Rows(vRow).Cells(0).Value =
               gFunMostra(rsQuery, "CodPrd", "") + "|" + gFunMostra(rsQuery, "CodVar", "")
        End If


        If Trim(gFunMostra(rsQuery, "NovoCodigo", "")) <> "" Then
            DBGrid1.Rows(vRow).Cells(1).Value =
                gFunMostra(rsQuery, "DESCRICAO", "") + " [" + Trim(gFunMostra(rsQuery, "NovoCodigo", "")) + "]"
        Else
            DBGrid1.Rows(vRow).Cells(1).Value = gFunMostra(rsQuery, "DESCRICAO", "")
        End If

        DBGrid1.Rows(vRow).Cells(2).Value = gFunMostra(rsQuery, "DesVar", "")

        ' Column 3 stays empty unless gParCodMatInt is nonzero.
        If gParCodMatInt <> 0 Then
            DBGrid1.Rows(vRow).Cells(3).Value = gFunMostra(rsQuery, "CodInt", "")
        End If

        DBGrid1.Rows(vRow).Cells(4).Value = gFunMostra(rsQuery, "Qtde", 0)

        ' The price turns blue only when the SELECT carried VlrConv and the row's VlrConv is 1;
        ' every other case is black.
        If vFlaConv = True Then
            If gFunMostra(rsQuery, "VlrConv", 0) = 1 Then
                DBGrid1.Rows(vRow).Cells(5).Style.ForeColor = Color.Blue
            Else
                DBGrid1.Rows(vRow).Cells(5).Style.ForeColor = Color.Black
            End If
        Else
            DBGrid1.Rows(vRow).Cells(5).Style.ForeColor = Color.Black
        End If

        ' Price is Preco_Vend times the first nonzero factor among product, family and general (no
        ' factor if all are zero), times FatorMultPag (read with default 1). It is rounded to
        ' gParMatCasaDecVend places and formatted with that many decimals. Example: price 10,
        ' FatorMultPro 0, FatorMultFam 0.5, FatorMultPag 1 and two decimals give 5.00.
        If gFunMostra(rsQuery, "FatorMultPro", 0) = 0 Then
            If gFunMostra(rsQuery, "FatorMultFam", 0) = 0 Then
                If gFunMostra(rsQuery, "FatorMultGen", 0) = 0 Then
                    DBGrid1.Rows(vRow).Cells(5).Value = Format(gFunArredonda(gFunMostra(rsQuery, "Preco_Vend", 0) * gFunMostra(rsQuery, "FatorMultPag", 1), gParMatCasaDecVend), "0." & New String("0"c, gParMatCasaDecVend))
                Else
                    DBGrid1.Rows(vRow).Cells(5).Value = Format(gFunArredonda(gFunMostra(rsQuery, "Preco_Vend", 0) * gFunMostra(rsQuery, "FatorMultGen", 0) * gFunMostra(rsQuery, "FatorMultPag", 1), gParMatCasaDecVend), "0." & New String("0"c, gParMatCasaDecVend))
                End If
            Else
                DBGrid1.Rows(vRow).Cells(5).Value = Format(gFunArredonda(Val(gFunMostra(rsQuery, "Preco_Vend", 0)) * Val(gFunMostra(rsQuery, "FatorMultFam", 0) * gFunMostra(rsQuery, "FatorMultPag", 1)), gParMatCasaDecVend), "0." & New String("0"c, gParMatCasaDecVend))
            End If
        Else
            DBGrid1.Rows(vRow).Cells(5).Value = Format(gFunArredonda(gFunMostra(rsQuery, "Preco_Vend", 0) * gFunMostra(rsQuery, "FatorMultPro", 0) * gFunMostra(rsQuery, "FatorMultPag", 1), gParMatCasaDecVend), "0." & New String("0"c, gParMatCasaDecVend))
        End If


        ' The validity date uses the same precedence: product date, else family, else general,
        ' else the placeholder -x-. Dates are shown as dd/MM/yyyy.
        If VarType(rsQuery.Item("DtaValPro")) = VariantType.Null Then
            If VarType(rsQuery.Item("DtaValFam")) = VariantType.Null Then
                If VarType(rsQuery.Item("DtaValGen")) = VariantType.Null Then
                    DBGrid1.Rows(vRow).Cells(6).Value = "-x-"
                Else
                    DBGrid1.Rows(vRow).Cells(6).Value = Format(rsQuery.Item("DtaValGen"), "dd/MM/yyyy")
                End If
            Else
                DBGrid1.Rows(vRow).Cells(6).Value = Format(rsQuery.Item("DtaValFam"), "dd/MM/yyyy")
            End If
        Else
            DBGrid1.Rows(vRow).Cells(6).Value = Format(rsQuery.Item("DtaValPro"), "dd/MM/yyyy")
        End If

        ' Discount column. When the first nonzero factor F is below 1, it shows (1 - F *
        ' FatorMultPag) * 100. When F is 1 or more, or no factor is set, only FatorMultPag counts:
        ' (1 - FatorMultPag) * 100, or -x- when that factor is exactly 1. Examples: FatorMultFam
        ' 0.5 with FatorMultPag 1 gives 50; FatorMultGen 1.2 with FatorMultPag 0.75 gives 25.
        If gFunMostra(rsQuery, "FatorMultPro", 0) = 0 Then
            If gFunMostra(rsQuery, "FatorMultFam", 0) = 0 Then
                If gFunMostra(rsQuery, "FatorMultGen", 0) = 0 Then
                    If gFunMostra(rsQuery, "FatorMultPag", 1) = 1 Then
                        DBGrid1.Rows(vRow).Cells(7).Value = "-x-"
                    Else
                        DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - gFunMostra(rsQuery, "FatorMultPag", 1)) * 100)))
                    End If
                Else
                    If gFunMostra(rsQuery, "FatorMultGen", 0) < 1 Then
                        DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - (gFunMostra(rsQuery, "FatorMultGen", 0) * gFunMostra(rsQuery, "FatorMultPag", 1))) * 100)))
                    Else
                        If gFunMostra(rsQuery, "FatorMultPag", 1) = 1 Then
                            DBGrid1.Rows(vRow).Cells(7).Value = "-x-"
                        Else
                            DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - gFunMostra(rsQuery, "FatorMultPag", 1)) * 100)))
                        End If
                    End If
                End If
            Else
                If gFunMostra(rsQuery, "FatorMultFam", 0) < 1 Then
                    DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - (gFunMostra(rsQuery, "FatorMultFam", 0) * gFunMostra(rsQuery, "FatorMultPag", 1))) * 100)))
                Else
                    If gFunMostra(rsQuery, "FatorMultPag", 1) = 1 Then
                        DBGrid1.Rows(vRow).Cells(7).Value = "-x-"
                    Else
                        DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - gFunMostra(rsQuery, "FatorMultPag", 1)) * 100)))
                    End If
                End If
            End If
        Else
            If gFunMostra(rsQuery, "FatorMultPro", 0) < 1 Then
                DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - (gFunMostra(rsQuery, "FatorMultPro", 0) * gFunMostra(rsQuery, "FatorMultPag", 1))) * 100)))
            Else
                If gFunMostra(rsQuery, "FatorMultPag", 1) = 1 Then
                    DBGrid1.Rows(vRow).Cells(7).Value = "-x-"
                Else
                    DBGrid1.Rows(vRow).Cells(7).Value = Trim(Str(((1 - gFunMostra(rsQuery, "FatorMultPag", 1)) * 100)))
                End If
            End If
        End If

        ' Column 8 keeps the bare description, without the bracketed code, because the paging
        ' queries compare it with Descricao in the database.
        DBGrid1.Rows(vRow).Cells(8).Value = gFunMostra(rsQuery, "Descricao", "")

    End Sub

    ' #### Funcao de pesquisa generica
    Private Function Pesquisa(ByVal vPalavra As String, ByVal vPalavra2 As String) As Integer

        ' Runs the full search for vPalavra and rebuilds the grid from scratch, then selects the
        ' first row. The query is the caller's SELECT and WHERE, plus filters for products that
        ' are not disabled and not internal, plus the gFunLike word filter, capped at mNumMaxLinha
        ' rows. The second argument is not used in the query. The result is always -1, which VB
        ' treats as True.
        Dim mSQL As String
        Dim rsLista As SqlClient.SqlDataReader = Nothing

        mSQL = ""

        ' SET ROWCOUNT caps the rows returned by the statement. The SET ROWCOUNT 0 at the end of
        ' the same batch lifts the cap for later statements on the connection.
        mSQL = mSQL & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "

        ' With sub-products on, the word filter applies to StTabQtde's description instead of the
        ' product's, which is the column the paging queries also compare.
        If gParSubProduto = 0 Then

            ' When the caller had a WHERE clause, its conditions are kept and these are added with
            ' AND; otherwise these start a new WHERE.
            If Trim(mWHERE) <> "" Then
                mSQL = _
                    mSQL + mSELECT + " " + mWHERE + " AND COALESCE(StCadPro.FlaDesativo,0) = 0 AND COALESCE(StCadPro.FlaInt,0) = 0  AND  " +
                        gFunLike("StCadPro.Descricao", vPalavra) + " " + mORDER + " "
            Else
                mSQL = _
                    mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND COALESCE(StCadPro.FlaInt,0) = 0  AND " +
                        gFunLike("StCadPro.Descricao", vPalavra) + " " + mORDER + " "
            End If

        Else

            If Trim(mWHERE) <> "" Then
                mSQL = _
                    mSQL + mSELECT + " " + mWHERE + " AND COALESCE(StCadPro.FlaDesativo,0) = 0 AND COALESCE(StCadPro.FlaInt,0) = 0  AND  " +
                        gFunLike("StTabQtde.Descricao", vPalavra) + " " + mORDER + " "
            Else
                mSQL = _
                    mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND COALESCE(StCadPro.FlaInt,0) = 0  AND " +
                        gFunLike("StTabQtde.Descricao", vPalavra) + " " + mORDER + " "
            End If

        End If

        mSQL = mSQL & "SET ROWCOUNT 0 "

        ' The grid is cleared before the query runs, so a failed open leaves it empty.
        DBGrid1.Rows.Clear()

        Dim i As Integer = 0
        If gSubOpenDynaset(gdbsys, mSQL, rsLista, 0) Then
            While rsLista.Read
                DBGrid1.Rows.Add("") ' dynamically add row to the grid
                gSubPreencheRow(rsLista, i)
                i = i + 1
            End While

            rsLista.Close()

        End If

        If DBGrid1.Rows.Count > 0 Then
            SelecionaItem(0) ' Default selection of the first row

        End If

        Pesquisa = -1
    End Function

    ''' <summary>
    ''' Entry point. It places the form at vPos shifted 2 pixels up and left, and sets its width to
    ''' vWidth or 600. It splits mSQL into mSELECT, mWHERE and mORDER, copies vTextBox's text, font,
    ''' colours, height and length limit to txtPesquisa, and runs the first search. vTextBox must be
    ''' passed: its properties are read without a check.
    ''' </summary>
    Public Sub PesquisaTabela(ByVal mSQL As String, ByVal vCampo As String, ByVal vRetorno As String, ByVal vPos As Rectangle, Optional ByRef vTextBox As TextBox = Nothing, Optional ByVal vWidth As Integer = 0)

        Dim Rectangle As Rectangle
        Dim iLeft As Long
        Dim vTop As Long
        Dim vWid As Long
        Dim vPesquisa As String

        Rectangle = Screen.GetWorkingArea(Rectangle)

        vTop = vPos.Top
        iLeft = vPos.Left

        vTop = vTop - 2
        iLeft = iLeft - 2

        If vWidth = 0 Then
            vWid = 600
        Else
            vWid = vWidth
        End If

        vPesquisa = vTextBox.Text
        mCampoPesquisa = vCampo

        If iLeft > 0 Then

            Me.Left = iLeft

            If vTop > 0 Then

                ' If the form would run past the bottom of the primary screen, it opens above the
                ' anchor. The grid then sits at the top, and the search box and close button move
                ' to the bottom edge. Otherwise the search box is on top and the grid starts 23
                ' pixels down.
                If vTop + Me.Height > Screen.PrimaryScreen.Bounds.Height Then

                    Me.Top = vTop - Me.Height + txtPesquisa.Height
                    DBGrid1.Top = 0
                    pnlScroll.Top = 23
                    txtPesquisa.Top = Me.Height - txtPesquisa.Height
                    cmdFecha.Top = Me.Height - txtPesquisa.Height

                Else

                    Me.Top = vTop
                    txtPesquisa.Top = 0
                    cmdFecha.Top = 0
                    DBGrid1.Top = 23
                    pnlScroll.Top = 23

                End If

            Else

                Me.Top = vTop
                txtPesquisa.Top = 0
                cmdFecha.Top = 0
                DBGrid1.Top = 23
                pnlScroll.Top = 23

            End If

        Else

            ' With a left coordinate of 0 or less, Left is not set and the form keeps its current
            ' horizontal position.
            Me.Top = vTop
            txtPesquisa.Top = 0
            DBGrid1.Top = 23
            pnlScroll.Top = 23

        End If

        If vWid > 0 Then

            Me.Width = vWid

        End If

        'Monta a string para pesquisa

        mSELECT = mSQL

        ' The split uses the first occurrence of ORDER, then of WHERE, in the upper-cased text,
        ' wherever that occurrence falls. Example: SELECT a FROM t WHERE x = 1 ORDER BY a gives
        ' mORDER = ORDER BY a, mWHERE = WHERE x = 1 and mSELECT = SELECT a FROM t.
        If InStr(UCase(mSELECT), "ORDER") > 0 Then

            mORDER = Mid(mSELECT, InStr(UCase(mSQL), "ORDER"))
            mSELECT = Mid(mSELECT, 1, InStr(UCase(mSQL), "ORDER") - 1)

        Else

            mORDER = ""

        End If

        ' Positions found in UCase(mSQL) are valid for the shortened mSELECT because mSELECT is a
        ' prefix of mSQL, as long as WHERE comes before ORDER.
        If InStr(UCase(mSELECT), "WHERE") > 0 Then

            mWHERE = Mid(mSELECT, InStr(UCase(mSQL), "WHERE"))
            mSELECT = Mid(mSELECT, 1, InStr(UCase(mSQL), "WHERE") - 1)

        Else

            mWHERE = ""

        End If

        If InStr(mSELECT, "VlrConv") > 0 Then
            vFlaConv = True
        Else
            vFlaConv = False
        End If
        ' Setting txtPesquisa.Text raises TextChanged. Holding mNotProcDin at -1 makes that
        ' handler skip the change, and the search is run explicitly below.
        mNotProcDin = -1
        txtPesquisa.Text = vPesquisa

        vVar = ""

        mNotProcDin = 0

        txtPesquisa.MaxLength = vTextBox.MaxLength
        txtPesquisa.Font = vTextBox.Font
        txtPesquisa.BackColor = vTextBox.BackColor
        txtPesquisa.ForeColor = vTextBox.ForeColor
        txtPesquisa.Height = vTextBox.Height

        mCampoRetorno = vRetorno

        ' The first page is built from the caller's full text, and afterwards the caret is put
        ' back where it was in the caller's box.
        Pesquisa(vPesquisa, "")

        txtPesquisa.SelectionStart = vTextBox.SelectionStart

    End Sub

    ''' <summary>
    ''' Confirms the current state. With mNoMatch set, it returns an empty mRetorno and the typed
    ''' text in mRetorno2, and counts as a cancel only when that text is blank. Otherwise it returns
    ''' the selected row's key and description; a blank key or an empty grid counts as a cancel,
    ''' with the typed text in mRetorno2. Runtime errors inside are skipped by On Error Resume Next.
    ''' </summary>
    Private Sub cmdOk_Click()
        On Error Resume Next
        If mNoMatch Then
            If Trim(txtPesquisa.Text) = "" Then
                mRetorno = ""
                mRetorno2 = txtPesquisa.Text
                mCancela = True
                Me.Hide()
                Exit Sub
            Else
                mRetorno = ""
                mRetorno2 = txtPesquisa.Text
            End If
        Else
            If DBGrid1.Rows.Count > 0 Then
                Dim i As Integer
                i = DBGrid1.SelectedCells(0).RowIndex
                If Trim(DBGrid1.Rows(i).Cells(0).Value) = "" Then
                    mRetorno = ""
                    mRetorno2 = txtPesquisa.Text
                    mCancela = True
                    Me.Hide()
                    Exit Sub
                End If
                mRetorno = DBGrid1.Rows(i).Cells(0).Value
                mRetorno2 = DBGrid1.Rows(i).Cells(1).Value
            Else
                mRetorno = ""
                mRetorno2 = txtPesquisa.Text
                mCancela = True
                Me.Hide()
                Exit Sub
            End If

        End If

        mCancela = False
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Stores row vRow's variant and bare description in vVar and vDes, and clears mNoMatch so a
    ''' later confirm uses the grid row. Nothing happens on an empty grid.
    ''' </summary>
    Private Sub SelecionaItem(ByVal vRow As Integer)
        If DBGrid1.Rows.Count > 0 Then
            mNotProcDin = -1

            mNotProcDin = 0
            vVar = DBGrid1.Rows(vRow).Cells(2).Value
            vDes = DBGrid1.Rows(vRow).Cells(8).Value
            mNoMatch = 0
        End If
    End Sub

    ''' <summary>
    ''' When TextBox1 gets focus, focus returns to the search box, the current choice is confirmed
    ''' as Enter would do, and a Tab is sent to move focus on.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        txtPesquisa.Focus()
        cmdOk_Click()
        SendKeys.Send("{TAB}")
    End Sub

    Private Sub cmdFecha_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFecha.Click
        mCancela = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The four scroll buttons reuse keyboard paging with the matching virtual-key codes. Focus
    ''' then goes back to the search box so typing continues.
    ''' </summary>
    Private Sub cmdCursor_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCursor_0.Click, _
                                                                                               cmdCursor_1.Click, _
                                                                                               cmdCursor_2.Click, _
                                                                                               cmdCursor_3.Click

        If sender.name = "cmdCursor_0" Then 'Page Up
            SubPesquisa_KeyDown(33)
            txtPesquisa.Focus()
        ElseIf sender.name = "cmdCursor_1" Then 'Up
            SubPesquisa_KeyDown(38)
            txtPesquisa.Focus()
        ElseIf sender.name = "cmdCursor_2" Then 'Page Down
            SubPesquisa_KeyDown(34)
            txtPesquisa.Focus()
        ElseIf sender.name = "cmdCursor_3" Then 'Down
            SubPesquisa_KeyDown(40)
            txtPesquisa.Focus()
        End If

    End Sub

    ''' <summary>
    ''' A single click on a row accepts it at once and hides the form. A row with a blank key is
    ''' treated as a cancel.
    ''' </summary>
    Private Sub DBGrid1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DBGrid1.CellClick

        If DBGrid1.Rows.Count > 0 Then

            Dim i As Integer
            i = DBGrid1.SelectedCells(0).RowIndex

            If Trim(DBGrid1.Rows(i).Cells(0).Value) = "" Then
                mRetorno = ""
                mRetorno2 = txtPesquisa.Text
                mCancela = True
                Me.Hide()
                Exit Sub
            End If

            mRetorno = DBGrid1.Rows(i).Cells(0).Value
            mRetorno2 = DBGrid1.Rows(i).Cells(1).Value
            mCancela = False
            Me.Hide()

        End If

    End Sub

    ''' <summary>
    ''' A double-click takes the same confirm path as Enter.
    ''' </summary>
    Private Sub DBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DBGrid1.DoubleClick
        cmdOk_Click()
    End Sub

    ''' <summary>
    ''' Focus is sent straight back to the search box, so every key press reaches txtPesquisa's
    ''' handlers.
    ''' </summary>
    Private Sub DBGrid1_GotFocus1(ByVal sender As Object, ByVal e As System.EventArgs) Handles DBGrid1.GotFocus
        txtPesquisa.Focus()
    End Sub

    ''' <summary>
    ''' Owner-draws column 1 to mark in yellow the first case-insensitive occurrence of each
    ''' space-separated word in the search box. The background is painted once. For each word, the
    ''' highlight is filled and then the cell text is drawn over it. With an empty search, the text
    ''' is drawn once with no highlight.
    ''' </summary>
    Private Sub dbGrid1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DBGrid1.CellPainting

        If e.RowIndex >= 0 And e.ColumnIndex = 1 Then

            e.Handled = True

            e.PaintBackground(e.CellBounds, True)

            Dim vTexto As String
            Dim vPalavra As String

            vTexto = Trim(txtPesquisa.Text)

            ' Takes the first word now and peels off the rest one word per loop pass. For example,
            ' caneta azul yields caneta, then azul.
            If InStr(vTexto, " ") > 0 Then
                vPalavra = Mid(vTexto, 1, InStr(vTexto, " ") - 1)
                vTexto = Mid(vTexto, InStr(vTexto, " ") + 1)
            Else
                vPalavra = vTexto
                vTexto = ""
            End If

            If vPalavra = "" Then e.PaintContent(e.CellBounds)

            Do While vPalavra <> ""

                If Not String.IsNullOrEmpty(vPalavra) Then

                    'Get the full value as String from the current Cell
                    Dim fullText As String = DirectCast(e.FormattedValue, String)

                    'Search for the indexOf the SubString. We would want to do a case-insensitive search here
                    Dim startIndex As Integer = fullText.ToLower.IndexOf(vPalavra.ToLower)

                    If startIndex >= 0 Then

                        ' The rectangle spans the cell height minus a small margin. Its X comes
                        ' from the measured width of the text before the match.
                        Dim highlightRect As New Rectangle
                        highlightRect.Y = e.CellBounds.Y + 2
                        highlightRect.Height = e.CellBounds.Height - 5

                        Dim firstPartText As String = fullText.Substring(0, startIndex)
                        Dim highlightText As String = fullText.Substring(startIndex, vPalavra.Length)

                        'Find the size of the string so that we can correctly position the Highlight Rectangle
                        Dim firstPartSize As Size = TextRenderer.MeasureText(e.Graphics, firstPartText, e.CellStyle.Font, e.CellBounds.Size)
                        Dim highlightSize As Size = TextRenderer.MeasureText(e.Graphics, highlightText, e.CellStyle.Font, e.CellBounds.Size)

                        ' MeasureText adds padding around text, so the 5- and 6-pixel offsets pull
                        ' the rectangle back over the glyphs. A match at or near the start begins
                        ' 2 pixels into the cell.
                        If firstPartSize.Width > 5 Then
                            highlightRect.X = e.CellBounds.X + firstPartSize.Width - 5
                            highlightRect.Width = highlightSize.Width - 6
                        Else
                            highlightRect.X = e.CellBounds.X + 2
                            highlightRect.Width = highlightSize.Width - 6
                        End If

                        Dim highlightBrush As SolidBrush = New SolidBrush(Color.Yellow)

                        e.Graphics.FillRectangle(highlightBrush, highlightRect)

                        highlightBrush.Dispose()

                    End If

                End If

                e.PaintContent(e.CellBounds)

                If InStr(vTexto, " ") > 0 Then
                    vPalavra = Mid(vTexto, 1, InStr(vTexto, " ") - 1)
                    vTexto = Mid(vTexto, InStr(vTexto, " ") + 1)
                Else
                    vPalavra = vTexto
                    vTexto = ""
                End If

            Loop

        End If

    End Sub

    Private Sub frmGENListaPRD_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txtPesquisa.Focus()
    End Sub

    ''' <summary>
    ''' The key handler's result becomes e.Handled, so navigation keys do not also move the caret.
    ''' </summary>
    Private Sub txtPesquisa_KeyDown2(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPesquisa.KeyDown
        e.Handled = SubPesquisa_KeyDown(e.KeyCode)
    End Sub

    ''' <summary>
    ''' Handles navigation keys by keyset paging. Instead of row offsets, it queries descriptions
    ''' that sort after the last grid row or before the first one, using column 8 as the key.
    ''' Returns True when a navigation key was processed and False otherwise, so other keys reach
    ''' the text box.
    ''' </summary>
    Public Function SubPesquisa_KeyDown(ByVal KeyCode As Integer) As Boolean

        Dim rsLista As SqlClient.SqlDataReader = Nothing
        Dim mSQL As String

        SubPesquisa_KeyDown = False

        ' Backspace returns False whether or not the caret is at the start, so the text box always
        ' performs the deletion.
        If KeyCode = 8 Then 'Backspace

            If txtPesquisa.SelectionStart > 0 Then
                Exit Function
            End If

        ElseIf KeyCode = 40 Then 'Down

            If DBGrid1.Rows.Count = 0 Then Exit Function

            ' Down inside the page only moves the selection. On the last row, it fetches the one
            ' record whose description sorts after the last row's, removes the top row and appends
            ' the new one. The page scrolls by one and stays at the same size.
            If DBGrid1.SelectedCells(0).RowIndex <= DBGrid1.Rows.Count - 1 Then

                If DBGrid1.SelectedCells(0).RowIndex = DBGrid1.Rows.Count - 1 Then
                    Dim vDescricao As String
                    Dim i As Integer

                    ' Rows are keyed by description alone, so a record with the same description
                    ' as this row is not matched by the greater-than comparison.
                    vDescricao = DBGrid1.Rows(DBGrid1.Rows.Count - 1).Cells(8).Value
                    mSQL = ""

                    mSQL = mSQL & "SET ROWCOUNT 1 "

                    If gParSubProduto = 0 Then

                        If Trim(mWHERE) <> "" Then
                            mSQL = _
                                mSQL + mSELECT + " " + mWHERE + " AND stCadPro.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                                    gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                        Else
                            mSQL = _
                                mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                                    "stCadPro.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                                    gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                        End If

                    Else

                        If Trim(mWHERE) <> "" Then
                            mSQL = _
                                mSQL + mSELECT + " " + mWHERE + " AND stTabQtde.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                                    gFunLike("stTabQtde.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                        Else
                            mSQL = _
                                mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                                    "stTabQtde.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                                    gFunLike("stTabQtde.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                        End If

                    End If


                    mSQL = mSQL & "SET ROWCOUNT 0 "


                    If gSubOpenDynaset(gdbsys, mSQL, rsLista, 0) Then
                        If rsLista.Read Then
                            ' When no later record exists, the grid is unchanged and the last row
                            ' is selected again.
                            DBGrid1.Rows.RemoveAt(0)
                            DBGrid1.Rows.Add("")
                            gSubPreencheRow(rsLista, DBGrid1.Rows.Count - 1)
                        End If
                        rsLista.Close()
                    End If

                    If DBGrid1.Rows.Count > 0 Then
                        DBGrid1.Rows(DBGrid1.Rows.Count - 1).Selected = True
                    End If

                Else
                    DBGrid1.Rows(DBGrid1.SelectedCells(0).RowIndex + 1).Selected = True
                End If

                SelecionaItem(DBGrid1.SelectedCells(0).RowIndex)

            End If

            SubPesquisa_KeyDown = True

        ElseIf KeyCode = 34 Then 'Page Down

            ' Page Down replaces the whole page with up to mNumMaxLinha records whose description
            ' sorts after the last row's.
            Dim vDescricao As String
            Dim i As Integer

            If DBGrid1.Rows.Count = 0 Then Exit Function

            vDescricao = DBGrid1.Rows(DBGrid1.Rows.Count - 1).Cells(8).Value
            mSQL = ""

            mSQL = mSQL & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "


            If gParSubProduto = 0 Then

                If Trim(mWHERE) <> "" Then
                    mSQL = _
                        mSQL + mSELECT + " " + mWHERE + " AND stCadPro.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                            gFunLike("stCadPro.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                Else
                    mSQL = _
                        mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                            "stCadPro.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                            gFunLike("stCadPro.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                End If

            Else

                If Trim(mWHERE) <> "" Then
                    mSQL = _
                        mSQL + mSELECT + " " + mWHERE + " AND StTabQtde.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                            gFunLike("StTabQtde.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                Else
                    mSQL = _
                        mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                            "StTabQtde.Descricao > '" + gFunTrataAspa(Trim(vDescricao)) + "' AND " +
                            gFunLike("StTabQtde.Descricao", txtPesquisa.Text) + " " + mORDER + " "
                End If

            End If


            mSQL = mSQL & "SET ROWCOUNT 0 "


            If gSubOpenDynaset(gdbsys, mSQL, rsLista, 0) Then
                ' The grid is cleared as soon as the query opens, so when nothing follows the last
                ' row, the grid ends up empty.
                DBGrid1.Rows.Clear()
                i = 0
                While rsLista.Read
                    DBGrid1.Rows.Add("")
                    gSubPreencheRow(rsLista, i)
                    i = i + 1
                End While

                rsLista.Close()

            End If

            If DBGrid1.Rows.Count > 0 Then
                SelecionaItem(DBGrid1.SelectedCells(0).RowIndex)
            End If

            SubPesquisa_KeyDown = True

        ElseIf KeyCode = 38 Then 'Up
            ' Up inside the page moves the selection up. On the first row, or with an empty grid,
            ' it fetches the one record just before the first row's description, using descending
            ' order with ROWCOUNT 1. It inserts that record at the top and drops the bottom row
            ' once the grid holds more than mNumMaxLinha rows.
            Dim iOrd As Integer
            iOrd = DBGrid1.Rows.Count

            Dim mAntCodPrd As Integer = -1
            If iOrd > 0 Then mAntCodPrd = DBGrid1.SelectedCells(0).RowIndex

            If mAntCodPrd <= 0 Then
                Dim vDescricao As String

                If iOrd > 0 Then
                    vDescricao = Trim(DBGrid1.Rows(0).Cells(8).Value)
                Else
                    ' With no rows, a run of Z serves as a high upper bound for the less-than
                    ' comparison, so the search starts near the end of the list.
                    vDescricao = "ZZZZZZZZZZZZZZZZZZZZZ"
                End If

                mSQL = ""

                mSQL = mSQL & "SET ROWCOUNT 1 "

                If gParSubProduto = 0 Then

                    If Trim(mWHERE) <> "" Then
                        ' An empty first-row description would make the less-than bound match
                        ' nothing, so the Z bound is used instead.
                        If vDescricao <> "" Then
                            mSQL = _
                                mSQL + mSELECT + " " + mWHERE + " AND StCadPro.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                                    gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " ORDER BY StCadPro.Descricao DESC "
                        Else
                            mSQL = _
                                mSQL + mSELECT + " " + mWHERE + " AND StCadPro.Descricao < 'ZZZZZZZZZZZZZZZZZZZZZ' AND " +
                                    gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " ORDER BY StCadPro.Descricao DESC "
                        End If
                    Else
                        mSQL = _
                            mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                                "StCadPro.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                                gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " ORDER BY StCadPro.Descricao DESC "
                    End If

                Else

                    If Trim(mWHERE) <> "" Then
                        If vDescricao <> "" Then
                            mSQL = _
                                mSQL + mSELECT + " " + mWHERE + " AND StTabQtde.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                                    gFunLike("StTabQtde.Descricao", txtPesquisa.Text) + " ORDER BY StTabQtde.Descricao DESC "
                        Else
                            mSQL = _
                                mSQL + mSELECT + " " + mWHERE + " AND StTabQtde.Descricao < 'ZZZZZZZZZZZZZZZZZZZZZ' AND " +
                                    gFunLike("StTabQtde.Descricao", txtPesquisa.Text) + " ORDER BY StTabQtde.Descricao  DESC "
                        End If
                    Else
                        mSQL = _
                            mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                                "StTabQtde.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                                gFunLike("StTabQtde.Descricao", txtPesquisa.Text) + " ORDER BY StTabQtde.Descricao DESC "
                    End If

                End If


                mSQL = mSQL & "SET ROWCOUNT 0 "


                If gSubOpenDynaset(gdbsys, mSQL, rsLista, 0) Then
                    If rsLista.Read Then
                        ' A record with an empty CodPrd is not inserted, and the selection stays
                        ' where it was.
                        If gFunMostra(rsLista, "CodPrd", "") <> "" Then
                            DBGrid1.Rows.Insert(0, 1)
                            gSubPreencheRow(rsLista, 0)
                            If DBGrid1.Rows.Count > mNumMaxLinha Then
                                DBGrid1.Rows.RemoveAt(DBGrid1.Rows.Count - 1)
                            End If
                            DBGrid1.Rows(0).Selected = True
                        End If
                    End If

                    rsLista.Close()

                End If
            Else
                If iOrd > 0 Then DBGrid1.Rows(DBGrid1.SelectedCells(0).RowIndex - 1).Selected = True
            End If

            If iOrd > 0 Then SelecionaItem(DBGrid1.SelectedCells(0).RowIndex)


            SubPesquisa_KeyDown = True

        ElseIf KeyCode = 33 Then 'Page Up

            ' Page Up fetches up to mNumMaxLinha records that sort before the first row's
            ' description, nearest first through the descending order. It inserts each at index 0,
            ' so the page ends in ascending order. For example, records returned as D, C, B end up
            ' as B, C, D.
            Dim vDescricao As String

            If DBGrid1.Rows.Count > 0 Then
                vDescricao = Trim(DBGrid1.Rows(0).Cells(8).Value)
            Else
                vDescricao = "ZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZZ"
            End If

            mSQL = ""

            mSQL = mSQL & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "

            If gParSubProduto = 0 Then

                If Trim(mWHERE) <> "" Then
                    mSQL = _
                        mSQL + mSELECT + " " + mWHERE + " AND StCadPro.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                            gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " ORDER BY StCadPro.Descricao DESC "
                Else
                    mSQL = _
                        mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                            " StCadPro.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                            gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " ORDER BY StCadPro.Descricao DESC "
                End If

            Else

                If Trim(mWHERE) <> "" Then
                    mSQL = _
                        mSQL + mSELECT + " " + mWHERE + " AND StTabQtde.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                            gFunLike("StCadPro.Descricao", txtPesquisa.Text) + "  ORDER BY StTabQtde.Descricao DESC "
                Else
                    mSQL = _
                        mSQL + mSELECT + " WHERE COALESCE(StCadPro.FlaDesativo,0) = 0 AND COALESCE(StCadPro.FlaDesativo,0) = 0 AND " +
                            "StTabQtde.Descricao < '" + gFunTrataAspa(vDescricao) + "' AND " +
                            gFunLike("StCadPro.Descricao", txtPesquisa.Text) + " ORDER BY StTabQtde.Descricao DESC "
                End If
            End If


            mSQL = mSQL & "SET ROWCOUNT 0 "

            ' The grid is cleared before the query, so when nothing comes before the first row,
            ' the grid ends up empty.
            DBGrid1.Rows.Clear()

            If gSubOpenDynaset(gdbsys, mSQL, rsLista, 0) Then
                While rsLista.Read
                    DBGrid1.Rows.Insert(0, 1)
                    gSubPreencheRow(rsLista, 0)
                End While

                rsLista.Close()

            End If

            If DBGrid1.Rows.Count > 0 Then

                SelecionaItem(DBGrid1.SelectedCells(0).RowIndex)

            End If

            SubPesquisa_KeyDown = True

        End If

    End Function

    ''' <summary>
    ''' Enter (13) confirms, Esc (27) cancels and hides, and the apostrophe (39) is swallowed so it
    ''' never enters the search text.
    ''' </summary>
    Private Sub txtPesquisa_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPesquisa.KeyPress
        If Asc(e.KeyChar) = 13 Then

            cmdOk_Click()

        ElseIf Asc(e.KeyChar) = 27 Then
            mCancela = True
            Me.Hide()
        ElseIf Asc(e.KeyChar) = 39 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Incremental search on every edit, run only while mNotProcDin is 0. Only the text before the
    ''' caret, i characters, counts. If it matches the start of the first row's variant text,
    ''' ignoring case, the grid is kept. Otherwise Pesquisa reruns with that prefix. Example: with
    ''' cab typed and the caret at 3, cab is compared with the first three characters.
    ''' </summary>
    Private Sub txtPesquisa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPesquisa.TextChanged

        Dim i As Integer
        Dim vTexto As String

        ' mNotProcDin holds 0 or -1, so Not gives -1 (run) or 0 (skip).
        If Not mNotProcDin Then

            i = txtPesquisa.SelectionStart

            If DBGrid1.Rows.Count > 0 Then
                vVar = DBGrid1.Rows(0).Cells(2).Value
            Else
                vVar = ""
            End If

            vTexto = txtPesquisa.Text

            If UCase(Mid(vTexto, 1, i)) = UCase(Mid(Trim(vVar), 1, i)) Then

                mNoMatch = False
                mNotProcDin = -1

                mNotProcDin = 0

                If DBGrid1.Rows.Count > 0 Then
                    vVar = DBGrid1.Rows(0).Cells(2).Value
                    vDes = DBGrid1.Rows(0).Cells(8).Value
                Else
                    vVar = ""
                    vDes = ""
                End If

            Else

                If Pesquisa(Mid(vTexto, 1, i),
                            vVar) Then

                    ' After the new search, mNoMatch is set unless the first row's displayed
                    ' description starts with the same prefix, ignoring case. On a match, that row
                    ' is selected and its values are cached.
                    If DBGrid1.RowCount > 0 Then
                        If UCase(Mid(vTexto, 1, i)) <> UCase(Mid(Trim(DBGrid1.Rows(0).Cells(1).Value), 1, i)) Then
                            mNoMatch = True
                        Else
                            mNoMatch = False
                            DBGrid1.Rows(0).Selected = True
                            mNotProcDin = -1
                            mNotProcDin = 0
                            vVar = DBGrid1.Rows(0).Cells(2).Value
                            vDes = DBGrid1.Rows(0).Cells(8).Value
                        End If
                    End If

                Else

                    mNoMatch = True
                End If
            End If
        End If
    End Sub

    Private Sub frmGENListaPRD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdCursor_2.Image = My.Resources.scrollPgDown
        Me.cmdCursor_1.Image = My.Resources.scrollUp
        Me.cmdCursor_0.Image = My.Resources.scrollPgUp
        Me.cmdCursor_3.Image = My.Resources.scrollDown
        Me.cmdFecha.Image = My.Resources.btn_dropDown_11
    End Sub

    ''' <summary>
    ''' Keeps the scroll panel on the right edge and gives column 1 all client width left after
    ''' columns 3 to 7 and the panel.
    ''' </summary>
    Private Sub frmGENListaPRD_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pnlScroll.Left = Me.Width - pnlScroll.Width
        DBGrid1.Columns(1).Width = Me.ClientSize.Width - DBGrid1.Columns(3).Width - DBGrid1.Columns(4).Width - DBGrid1.Columns(5).Width - DBGrid1.Columns(6).Width - DBGrid1.Columns(7).Width - pnlScroll.Width
    End Sub

    ''' <summary>
    ''' Builds a bracketed SQL condition requiring each space-separated word of vValor to appear in
    ''' vCampo; words are joined with AND and their quotes are doubled. The first word must be a
    ''' prefix when short: 3 characters or fewer if more words follow, 2 or fewer if it is the only
    ''' word. Otherwise, and for every later word, it may match anywhere. Example: field D with cx
    ''' azul gives ( D like 'cx%' and  D like '%azul%' ).
    ''' </summary>
    Public Function gFunLike(ByVal vCampo As String, ByVal vValor As String) As Object

        vValor = Trim(vValor)

        Dim vPalavra As String = ""
        Dim vRet As String = ""
        Dim vCont As Integer = 1

        vRet = "("

        ' Each pass cuts off one word at the first space. Two spaces in a row produce an empty
        ' word, whose pattern %% matches any non-null value.
        Do While InStr(vValor, " ") > 0

            vPalavra = Mid(vValor, 1, InStr(vValor, " ") - 1)
            vValor = Mid(vValor, InStr(vValor, " ") + 1)

            If vCont = 1 Then
                If Len(Trim(vPalavra)) <= 3 Then
                    vRet = vRet & " " & vCampo & " like '" & Replace(vPalavra, "'", "''") & "%' and "
                Else
                    vRet = vRet & " " & vCampo & " like '%" & Replace(vPalavra, "'", "''") & "%' and "
                End If
            Else
                vRet = vRet & " " & vCampo & " like '%" & Replace(vPalavra, "'", "''") & "%' and "
            End If

            vCont = vCont + 1

        Loop

        ' The last word, or the only one, is what is left after the loop. An empty input yields
        ' like '%', which matches any non-null value.
        vPalavra = Trim(vValor)

        If vCont = 1 Then
            If Len(Trim(vPalavra)) <= 2 Then
                vRet = vRet & " " & vCampo & " like '" & Replace(vPalavra, "'", "''") & "%' "
            Else
                vRet = vRet & " " & vCampo & " like '%" & Replace(vPalavra, "'", "''") & "%' "
            End If
        Else
            vRet = vRet & " " & vCampo & " like '%" & Replace(vPalavra, "'", "''") & "%' "
        End If

        vRet = vRet & ")"

        gFunLike = vRet

    End Function

End Class
