Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<Drawing.ToolboxBitmapAttribute("IcoLansavanCombo.bmp")>
Partial Public Class LansavanCombo30
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Raised when a value is committed. Retorno is the code column of the chosen row. NoMatch is
    ''' True only when unmatched text is kept because FlaNoMatch is set. vRet1 to vRet3 hold the
    ''' first three return fields: they come from the grid on confirmation, or straight from the
    ''' reader when arrow keys step records with the list closed. Every raise in this class passes
    ''' False for Cancel.
    ''' </summary>
    Public Event Change(ByVal sender As Object, ByVal Retorno As Object, Cancel As Boolean, NoMatch As Boolean, vRet1 As Object, vRet2 As Object, vRet3 As Object)
    ''' <summary>
    ''' Re-raised from the text box in three cases: Escape with the list closed; any key while the
    ''' control cannot search and FlaNoCursor is set; and arrow or page keys with the list closed
    ''' when FlaNoCursor is set.
    ''' </summary>
    Public Event KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    ''' <summary>
    ''' Raised from the Enter handler after the current text has been saved as the value a cancel
    ''' restores.
    ''' </summary>
    Public Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Connection string read by mSubConnect; when it is empty, no connection opens and searches
    ''' return 0.
    ''' </summary>
    Dim mConnect As String
    ''' <summary>
    ''' Base query from the host, split again by mSubTrataSQL on every search, so a change takes
    ''' effect at the next keystroke. Its columns are read by name, so it must return the code,
    ''' search and return columns configured below.
    ''' </summary>
    Dim mSQL As String
    Dim mLocked As Boolean
    ''' <summary>
    ''' When set, confirming unmatched text keeps it and raises Change with NoMatch True instead of
    ''' clearing the text box.
    ''' </summary>
    Private mFlaNoMatch As Boolean
    ''' <summary>
    ''' When set, arrow and page keys with the list closed go to the host's KeyDown instead of
    ''' stepping through records.
    ''' </summary>
    Private mFlaNoCursor As Boolean
    ''' <summary>
    ''' When set, matching uses only the trimmed text before the first hyphen, and auto-completion
    ''' then leaves the text as typed.
    ''' </summary>
    Private mFlaDespresaHifen As Boolean
    ''' <summary>
    ''' Advanced search: the typed words become LIKE filters through gFunLike, the text is never
    ''' replaced by auto-completion, and matching words are highlighted in the grid.
    ''' </summary>
    Private mFlaPesqAvanc As Boolean
    ''' <summary>
    ''' Column compared with the typed text with &gt;=, &gt; and &lt;, shown in grid column 1, and
    ''' used for ordering when the base query has no ORDER clause.
    ''' </summary>
    Private mCampoDes As String
    ''' <summary>
    ''' Column read into hidden grid column 0 and passed as Retorno in Change.
    ''' </summary>
    Private mCampoCod As String
    ''' <summary>
    ''' Width of the dropdown list; 0 means the list takes the text box width.
    ''' </summary>
    Private mComboWidth As Long
    ''' <summary>
    ''' Backing value of the BorderStyle property below, read when positioning the list and the
    ''' dropdown button panel.
    ''' </summary>
    Private vBorderStyle As BorderStyle
    ''' <summary>
    ''' Last pointer Y seen over the grid. It is -1 right after the list opens, which makes the next
    ''' mouse move only record a position.
    ''' </summary>
    Private mYOld As Integer

    ''' <summary>
    ''' The nine groups below are filled by CampoRet1 to CampoRet9. Each group holds the raw setting
    ''' string, then the column name, grid width, alignment code and Format pattern parsed from it.
    ''' Group n feeds grid column n+1.
    ''' </summary>
    Private mCampoRetStr1 As String
    Private mCampoRet1 As String
    Private mCompRet1 As Long
    Private mAlinRet1 As String
    Private mFormRet1 As String
    Private mCampoRetStr2 As String
    Private mCampoRet2 As String
    Private mCompRet2 As Long
    Private mAlinRet2 As String
    Private mFormRet2 As String
    Private mCampoRetStr3 As String
    Private mCampoRet3 As String
    Private mCompRet3 As Long
    Private mAlinRet3 As String
    Private mFormRet3 As String
    Private mCampoRetStr4 As String
    Private mCampoRet4 As String
    Private mCompRet4 As Long
    Private mAlinRet4 As String
    Private mFormRet4 As String
    Private mCampoRetStr5 As String
    Private mCampoRet5 As String
    Private mCompRet5 As Long
    Private mAlinRet5 As String
    Private mFormRet5 As String
    Private mCampoRetStr6 As String
    Private mCampoRet6 As String
    Private mCompRet6 As Long
    Private mAlinRet6 As String
    Private mFormRet6 As String
    Private mCampoRetStr7 As String
    Private mCampoRet7 As String
    Private mCompRet7 As Long
    Private mAlinRet7 As String
    Private mFormRet7 As String
    Private mCampoRetStr8 As String
    Private mCampoRet8 As String
    Private mCompRet8 As Long
    Private mAlinRet8 As String
    Private mFormRet8 As String
    Private mCampoRetStr9 As String
    Private mCampoRet9 As String
    Private mCompRet9 As Long
    Private mAlinRet9 As String
    Private mFormRet9 As String

    ''' <summary>
    ''' True while mDBSys is open through mSubConnect; searches open it on demand and losing focus
    ''' closes it.
    ''' </summary>
    Dim mOpenDB As Boolean
    ''' <summary>
    ''' 0 when the text box matches the selected grid row, -1 when it does not; mSubConfirmaOperacao
    ''' chooses its branch on this value.
    ''' </summary>
    Dim mNoMatch As Integer
    ''' <summary>
    ''' Set by typing or by picking a row; mSubConfirmaOperacao does nothing unless it is set, and
    ''' clears it before acting.
    ''' </summary>
    Dim mChanged As Boolean
    Dim mHasFocus As Boolean
    ''' <summary>
    ''' Pieces of mSQL produced by mSubTrataSQL: everything before WHERE, the WHERE clause itself,
    ''' and the ORDER clause. Query builders insert their own conditions between them.
    ''' </summary>
    Dim mWHERE As String
    Dim mORDER As String
    Dim mSELECT As String

    ''' <summary>
    ''' Text at focus entry or at the last commit; mSubConfirmaOperacao(False) writes it back.
    ''' </summary>
    Dim mTextoOld As String

    Private mCmdOK As Button
    Private mCmdCancel As Button

    ''' <summary>
    ''' Connection shared by every query in the control; mSubOpenDynaset closes a previous reader
    ''' before running the next command.
    ''' </summary>
    Private mDBSys As SqlClient.SqlConnection

    ''' <summary>
    ''' Form that hosts pnlLista as a floating dropdown positioned in screen coordinates.
    ''' </summary>
    Private vfrmGENLista As New frmGENlista()
    ''' <summary>
    ''' Form drawn behind the list with the same size, offset 3 px right and 4 px down, as its
    ''' shadow.
    ''' </summary>
    Private vfrmGENShadow As New frmGENShadow()

    ''' <summary>
    ''' Tags 0 to 3 select PageUp, Up, PageDown and Down; any other tag does nothing. Focus goes
    ''' back to the text box so the next keys again reach txtPesquisa_KeyDown.
    ''' </summary>
    Private Sub cmdCursor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCursorPgUp.Click, cmdCursorUp.Click, cmdCursorPgDwn.Click, cmdCursorDwn.Click
        If Val(sender.tag) = 0 Then
            mSubMoveCursor(Keys.PageUp)
            txt_LansavanCombo_pesquisa.Focus()
        ElseIf Val(sender.tag) = 1 Then
            mSubMoveCursor(Keys.Up)
            txt_LansavanCombo_pesquisa.Focus()
        ElseIf Val(sender.tag) = 2 Then
            mSubMoveCursor(Keys.PageDown)
            txt_LansavanCombo_pesquisa.Focus()
        ElseIf Val(sender.tag) = 3 Then
            mSubMoveCursor(Keys.Down)
            txt_LansavanCombo_pesquisa.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Splits mSQL into mSELECT, mWHERE and mORDER so callers can add conditions and reverse the
    ''' order. The split points are the first occurrences of the letters ORDER and then WHERE, in
    ''' any case, anywhere in the text. Example: "SELECT cod, des FROM t WHERE ativo = 1 ORDER BY
    ''' des" gives mSELECT "SELECT cod, des FROM t ", mWHERE "WHERE ativo = 1 " and mORDER "ORDER BY
    ''' des".
    ''' </summary>
    Private Sub mSubTrataSQL()
        mSELECT = mSQL
        If InStr(UCase(mSELECT), "ORDER", CompareMethod.Binary) > 0 Then
            ' mSELECT still equals mSQL here, so positions taken from UCase(mSQL) cut it
            ' correctly.
            mORDER = Mid(mSELECT, InStr(UCase(mSQL), "ORDER", CompareMethod.Binary))
            mSELECT = Mid(mSELECT, 1, InStr(UCase(mSQL), "ORDER", CompareMethod.Binary) - 1)
        Else
            ' With no ORDER clause, rows are ordered by the search column, which matches the >, >=
            ' and < comparisons used for searching and paging.
            mORDER = "ORDER BY " & mCampoDes
        End If
        If InStr(UCase(mSELECT), "WHERE", CompareMethod.Binary) > 0 Then
            ' The position comes from UCase(mSQL) while the cut applies to mSELECT. They agree
            ' because mSELECT is a prefix of mSQL. A WHERE that appears only after ORDER is not
            ' found, because the ORDER tail was already removed.
            mWHERE = Mid(mSELECT, InStr(UCase(mSQL), "WHERE", CompareMethod.Binary))
            mSELECT = Mid(mSELECT, 1, InStr(UCase(mSQL), "WHERE", CompareMethod.Binary) - 1)
        Else
            ' An empty mWHERE makes every query builder add its own WHERE instead of appending
            ' AND.
            mWHERE = ""
        End If
    End Sub

    ''' <summary>
    ''' The arrow button toggles the list; opening it also runs a search for the current text.
    ''' </summary>
    Private Sub CmdDet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDet.Click
        If vfrmGENLista.Visible Then
            vfrmGENLista.Visible = False
            vfrmGENShadow.Visible = False
        Else
            mSubHabLista()
        End If
        txt_LansavanCombo_pesquisa.Focus()
    End Sub

    ''' <summary>
    ''' Opens the dropdown. It places the list form under the text box in screen coordinates and
    ''' sizes the return columns from their settings. The description column gets whatever width
    ''' remains. It then shows the list with its shadow and fills it through Pesquisa for the
    ''' current text. TextChanged calls it on every keystroke, so the list is repositioned and
    ''' queried again each time.
    ''' </summary>
    Public Sub mSubHabLista()
        ' Makes the next MouseMove over the grid only record its Y.
        mYOld = -1
        Dim oRect As Rectangle
        Dim vWorkArea As Rectangle
        ' Computed from an empty rectangle at the origin rather than from the text box, so the
        ' bottom test below uses that screen's working area height.
        vWorkArea = Screen.GetWorkingArea(vWorkArea)
        ' With an empty rectangle this gives the screen position of the text box's client origin,
        ' so its Top and Bottom are the same value.
        oRect = Me.txt_LansavanCombo_pesquisa.RectangleToScreen(oRect)
        Dim mWidth As Long, mHeight As Long, mTop As Long, mBottom As Long, mLeft As Long
        mTop = oRect.Top + 2
        mBottom = oRect.Bottom
        mLeft = oRect.Left - 1
        ' Example: a 300 px text box with ComboWidth 0 gives mWidth 302 before the border trim
        ' further down.
        If mComboWidth = 0 Then
            mWidth = txt_LansavanCombo_pesquisa.Width + 2
        Else
            mWidth = mComboWidth + 2
        End If
        mHeight = txt_LansavanCombo_pesquisa.Height

        ' Sum of all return column widths; the description column gets what is left of the list
        ' width.
        Dim vTotalCols As Long
        vTotalCols = 0
        vTotalCols = vTotalCols + mCompRet1
        vTotalCols = vTotalCols + mCompRet2
        vTotalCols = vTotalCols + mCompRet3
        vTotalCols = vTotalCols + mCompRet4
        vTotalCols = vTotalCols + mCompRet5
        vTotalCols = vTotalCols + mCompRet6
        vTotalCols = vTotalCols + mCompRet7
        vTotalCols = vTotalCols + mCompRet8
        vTotalCols = vTotalCols + mCompRet9

        ' Column 0 holds the code and is never shown; columns 2 to 10 map to return fields 1 to 9.
        dbGrid1.Columns.Item(0).Visible = False
        ' A width of 0 hides the column. Alignment code "C" centres and "R" right-aligns; anything
        ' else, including an empty code, left-aligns. The same pattern repeats for each return
        ' field.
        If mCompRet1 = 0 Then
            dbGrid1.Columns.Item(2).Visible = False
        Else
            dbGrid1.Columns.Item(2).Visible = True
            dbGrid1.Columns.Item(2).Width = mCompRet1
        End If
        If mAlinRet1 = "C" Then
            dbGrid1.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet1 = "R" Then
            dbGrid1.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        If mCompRet2 = 0 Then
            dbGrid1.Columns.Item(3).Visible = False
        Else
            dbGrid1.Columns.Item(3).Visible = True
            dbGrid1.Columns.Item(3).Width = mCompRet2
        End If
        If mAlinRet2 = "C" Then
            dbGrid1.Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet2 = "R" Then
            dbGrid1.Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        If mCompRet3 = 0 Then
            dbGrid1.Columns.Item(4).Visible = False
        Else
            dbGrid1.Columns.Item(4).Visible = True
            dbGrid1.Columns.Item(4).Width = mCompRet3
        End If
        If mAlinRet3 = "C" Then
            dbGrid1.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet3 = "R" Then
            dbGrid1.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        If mCompRet4 = 0 Then
            dbGrid1.Columns.Item(5).Visible = False
        Else
            dbGrid1.Columns.Item(5).Visible = True
            dbGrid1.Columns.Item(5).Width = mCompRet4
        End If
        If mAlinRet4 = "C" Then
            dbGrid1.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet4 = "R" Then
            dbGrid1.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        If mCompRet5 = 0 Then
            dbGrid1.Columns.Item(6).Visible = False
        Else
            dbGrid1.Columns.Item(6).Visible = True
            dbGrid1.Columns.Item(6).Width = mCompRet5
        End If
        If mAlinRet5 = "C" Then
            dbGrid1.Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet5 = "R" Then
            dbGrid1.Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If

        If mCompRet6 = 0 Then
            dbGrid1.Columns.Item(7).Visible = False
        Else
            dbGrid1.Columns.Item(7).Visible = True
            dbGrid1.Columns.Item(7).Width = mCompRet6
        End If
        If mAlinRet6 = "C" Then
            dbGrid1.Columns.Item(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet6 = "R" Then
            dbGrid1.Columns.Item(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If

        If mCompRet7 = 0 Then
            dbGrid1.Columns.Item(8).Visible = False
        Else
            dbGrid1.Columns.Item(8).Visible = True
            dbGrid1.Columns.Item(8).Width = mCompRet7
        End If
        If mAlinRet7 = "C" Then
            dbGrid1.Columns.Item(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet7 = "R" Then
            dbGrid1.Columns.Item(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If

        If mCompRet8 = 0 Then
            dbGrid1.Columns.Item(9).Visible = False
        Else
            dbGrid1.Columns.Item(9).Visible = True
            dbGrid1.Columns.Item(9).Width = mCompRet8
        End If
        If mAlinRet8 = "C" Then
            dbGrid1.Columns.Item(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet8 = "R" Then
            dbGrid1.Columns.Item(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If

        If mCompRet9 = 0 Then
            dbGrid1.Columns.Item(10).Visible = False
        Else
            dbGrid1.Columns.Item(10).Visible = True
            dbGrid1.Columns.Item(10).Width = mCompRet9
        End If
        If mAlinRet9 = "C" Then
            dbGrid1.Columns.Item(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf mAlinRet9 = "R" Then
            dbGrid1.Columns.Item(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            dbGrid1.Columns.Item(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If

        ' Adding pnlLista to the floating form reparents it, so the panel lives on that form from
        ' here on.
        vfrmGENLista.Controls.Add(pnlLista)
        pnlLista.Left = 0
        pnlLista.Top = 0

        ' If the list would run past the working area height, it opens above the text box.
        ' Otherwise it sits below the control, 2 px higher for bordered styles. Example: mTop 700,
        ' a 200 px panel and a working height of 860 give 900 > 860, so the list top becomes 500.
        vfrmGENLista.Height = pnlLista.Height
        If mLeft > 0 Then vfrmGENLista.Left = mLeft Else vfrmGENLista.Left = 0
        If mTop > 0 Then
            If mTop + pnlLista.Height > vWorkArea.Height Then
                vfrmGENLista.Top = mTop - pnlLista.Height
            Else
                If Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D Then
                    vfrmGENLista.Top = mTop + Me.Height - 2
                ElseIf Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle Then
                    vfrmGENLista.Top = mTop + Me.Height - 2
                Else
                    vfrmGENLista.Top = mTop + Me.Height
                End If
            End If
        Else
            vfrmGENLista.Top = 0
        End If
        ' Width is trimmed by 4, 3 or 1 px for Fixed3D, FixedSingle or no border. Example: mWidth
        ' 302 with Fixed3D becomes 298; return columns totalling 140 then leave 158 px for the
        ' description column.
        If mWidth > 0 Then
            If Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D Then
                mWidth = mWidth - 4
            ElseIf Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle Then
                mWidth = mWidth - 3
            Else
                mWidth = mWidth - 1
            End If
            pnlLista.Width = mWidth
            vfrmGENLista.Width = mWidth
            dbGrid1.Width = mWidth
            If dbGrid1.Width > vTotalCols Then
                dbGrid1.Columns.Item(1).Width = mWidth - vTotalCols
            Else
                dbGrid1.Columns.Item(1).Width = 0
            End If
        End If
        ' The shadow sits 4 px lower and 3 px further right; mSubPnlListaVisible gives it the
        ' list's size.
        vfrmGENShadow.Top = vfrmGENLista.Top + 4
        vfrmGENShadow.Left = vfrmGENLista.Left + 3

        mSubPnlListaVisible(True, vfrmGENLista.Size)

        ' Refills the grid with up to seven rows for the whole current text; the return value is
        ' not used here.
        Pesquisa(txt_LansavanCombo_pesquisa.Text)

    End Sub

    ''' <summary>
    ''' Shows or hides both floating forms together. When showing, the shadow is shown and raised
    ''' first so the list ends up above it, and sizes are applied after Show. Visibility is mirrored
    ''' on pnlLista and passed to mSubDesabilitaDefault.
    ''' </summary>
    Public Sub mSubPnlListaVisible(ByVal vHab As Boolean, ByVal vSize As Size)
        If Not vHab Then
            vfrmGENLista.Visible = False
            vfrmGENShadow.Visible = False
        Else
            vfrmGENShadow.Show()
            vfrmGENShadow.BringToFront()
            vfrmGENShadow.Size = vSize
            vfrmGENLista.Show()
            vfrmGENLista.BringToFront()
            vfrmGENLista.Size = vSize

        End If
        pnlLista.Visible = vHab
        mSubDesabilitaDefault(vHab)
    End Sub

    ''' <summary>
    ''' Fills the grid with at most seven rows whose search column is at or after vPalavra. In
    ''' advanced mode, rows must instead match every word of the whole text box through gFunLike.
    ''' The query is wrapped in SET ROWCOUNT 7 and SET ROWCOUNT 0, so the limit does not stay on the
    ''' connection for later queries. Returns -1 on success, with row 0 selected. Returns 0 when the
    ''' control is read-only, has no SQL, cannot connect, or the query fails; a failed query leaves
    ''' seven blank rows.
    ''' </summary>
    Private Function Pesquisa(ByVal vPalavra As String) As Integer
        Dim mQuantasLinhas As Integer
        Dim vQueryOrcamento As SqlClient.SqlDataReader = Nothing
        Dim mSQLTeste1 As String
        ' A read-only box or an empty query means there is nothing to search.
        If txt_LansavanCombo_pesquisa.ReadOnly Or mSQL = "" Then
            Pesquisa = 0
            Exit Function
        End If
        If Not mOpenDB Then
            If Not mSubConnect(True) Then
                'Retorno desfeito
                Pesquisa = 0
                Exit Function
            End If
        End If
        ' Split again on every search so the current SQL property is always used.
        mSubTrataSQL()

        Dim mCursor_Old As Long

        If dbGrid1.SelectedRows.Count = 0 Then
            mCursor_Old = -1
        Else
            mCursor_Old = dbGrid1.SelectedRows(0).Index
        End If

        mSQLTeste1 = ""
        mSQLTeste1 = mSQLTeste1 & "SET ROWCOUNT " & Str(7) & " "
        ' If the base query has a WHERE, the filter is appended with AND; otherwise a WHERE is
        ' created. Advanced mode with empty text then uses 1 = 1 so the clause stays valid.
        ' Example: base "SELECT cod, des FROM t", search column des and vPalavra "PAR" produce
        ' "SET ROWCOUNT  7 SELECT cod, des FROM t WHERE des >= 'PAR' ORDER BY des SET ROWCOUNT 0
        ' ".
        If Trim(mWHERE) <> "" Then
            mSQLTeste1 = mSQLTeste1 & mSELECT & " " & mWHERE
            If mFlaPesqAvanc Then
                If txt_LansavanCombo_pesquisa.Text <> "" Then mSQLTeste1 = mSQLTeste1 & " AND " & gFunLike(mCampoDes, txt_LansavanCombo_pesquisa.Text)
            Else
                mSQLTeste1 = mSQLTeste1 & " AND " & mCampoDes & " >= '" & gFunTrataAspa(Trim(vPalavra)) & "' "
            End If
            mSQLTeste1 = mSQLTeste1 & mORDER & " "
        Else
            mSQLTeste1 = mSQLTeste1 & mSELECT & " WHERE "
            If mFlaPesqAvanc Then
                If txt_LansavanCombo_pesquisa.Text <> "" Then mSQLTeste1 = mSQLTeste1 & gFunLike(mCampoDes, txt_LansavanCombo_pesquisa.Text) Else mSQLTeste1 = mSQLTeste1 & " 1 = 1 "
            Else
                mSQLTeste1 = mSQLTeste1 & mCampoDes & " >= '" & gFunTrataAspa(Trim(vPalavra)) & "' "
            End If
            mSQLTeste1 = mSQLTeste1 & mORDER & " "
        End If
        mSQLTeste1 = mSQLTeste1 & "SET ROWCOUNT 0 "
        If mSubOpenDynaset(mDBSys, mSQLTeste1, vQueryOrcamento) Then
            ' Rows are rebuilt from scratch. Each reader row becomes one grid row: code in column
            ' 0, description in column 1, and return fields in columns 2 to 10, passed through
            ' Format when a pattern is set.
            dbGrid1.Rows.Clear()

            mQuantasLinhas = 0

            While vQueryOrcamento.Read
                dbGrid1.Rows.Add()
                dbGrid1.Item(0, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoCod), "")
                dbGrid1.Item(1, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoDes), "")
                If mCampoRet1 <> "" Then
                    If mFormRet1 <> "" Then
                        dbGrid1.Item(2, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet1), ""), mFormRet1)
                    Else
                        dbGrid1.Item(2, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                    End If
                Else
                    ' Columns for return fields 1 to 4 get an empty string when unused; those for
                    ' fields 5 to 9 keep the new row's default value.
                    dbGrid1.Item(2, mQuantasLinhas).Value = ""
                End If
                If mCampoRet2 <> "" Then
                    If mFormRet2 <> "" Then
                        dbGrid1.Item(3, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet2), ""), mFormRet2)
                    Else
                        dbGrid1.Item(3, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                    End If
                Else
                    dbGrid1.Item(3, mQuantasLinhas).Value = ""
                End If
                If mCampoRet3 <> "" Then
                    If mFormRet3 <> "" Then
                        dbGrid1.Item(4, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet3), ""), mFormRet3)
                    Else
                        dbGrid1.Item(4, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                    End If
                Else
                    dbGrid1.Item(4, mQuantasLinhas).Value = ""
                End If
                If mCampoRet4 <> "" Then
                    If mFormRet4 <> "" Then
                        dbGrid1.Item(5, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet4), ""), mFormRet4)
                    Else
                        dbGrid1.Item(5, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet4), "")
                    End If
                Else
                    dbGrid1.Item(5, mQuantasLinhas).Value = ""
                End If
                If mCampoRet5 <> "" Then
                    If mFormRet5 <> "" Then
                        dbGrid1.Item(6, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet5), ""), mFormRet5)
                    Else
                        dbGrid1.Item(6, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet5), "")
                    End If
                End If
                If mCampoRet6 <> "" Then
                    If mFormRet6 <> "" Then
                        dbGrid1.Item(7, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet6), ""), mFormRet6)
                    Else
                        dbGrid1.Item(7, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet6), "")
                    End If
                End If
                If mCampoRet7 <> "" Then
                    If mFormRet7 <> "" Then
                        dbGrid1.Item(8, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet7), ""), mFormRet7)
                    Else
                        dbGrid1.Item(8, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet7), "")
                    End If
                End If
                If mCampoRet8 <> "" Then
                    If mFormRet8 <> "" Then
                        dbGrid1.Item(9, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet8), ""), mFormRet8)
                    Else
                        dbGrid1.Item(9, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet8), "")
                    End If
                End If
                If mCampoRet9 <> "" Then
                    If mFormRet9 <> "" Then
                        dbGrid1.Item(10, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet9), ""), mFormRet9)
                    Else
                        dbGrid1.Item(10, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet9), "")
                    End If
                End If
                mQuantasLinhas += 1
            End While

            ' -1 is the VB value of True, which TextChanged tests with a plain If.
            Pesquisa = -1

            ' Row 0 is the first candidate: TextChanged compares it with the typed prefix, and
            ' Enter commits the selected row.
            If dbGrid1.Rows.Count > 0 Then dbGrid1.Rows(0).Selected = True
            vQueryOrcamento.Close()
        Else
            ' A failed query leaves a blank seven-row page rather than the previous results.
            mSubClearGrid()
            Pesquisa = 0
        End If
    End Function

    ''' <summary>
    ''' Replaces the grid with seven empty rows, blanking columns 0 to 4, and selects the first.
    ''' PageDown and PageUp then write into these rows by index.
    ''' </summary>
    Sub mSubClearGrid()
        Dim mWhile As Integer
        dbGrid1.Rows.Clear()
        For mWhile = 1 To 7
            dbGrid1.Rows.Add()
            dbGrid1.Item(0, mWhile - 1).Value = ""
            dbGrid1.Item(1, mWhile - 1).Value = ""
            dbGrid1.Item(2, mWhile - 1).Value = ""
            dbGrid1.Item(3, mWhile - 1).Value = ""
            dbGrid1.Item(4, mWhile - 1).Value = ""
        Next
        ' Busca primeira linha
        dbGrid1.Rows(0).Selected = True

    End Sub

    ''' <summary>
    ''' Keeps keyboard focus in the text box, so key handling stays in txtPesquisa_KeyDown.
    ''' </summary>
    Private Sub dbGrid1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        txt_LansavanCombo_pesquisa.Focus()
    End Sub

    ''' <summary>
    ''' Selects grid row vRow, but leaves the selection alone when vRow is 0. When vFlaPreencheText
    ''' is set, that row becomes the current value. Outside advanced mode, its description is copied
    ''' into the text box under the "NaoProcura" tag, so TextChanged does not search again. The
    ''' state then becomes matched and changed, ready for mSubConfirmaOperacao.
    ''' </summary>
    Public Sub mSubSelLinha(ByVal vRow As Integer, Optional ByVal vFlaPreencheText As Boolean = False)
        If vRow > 0 Then
            dbGrid1.Rows(vRow).Selected = True
        End If
        If vFlaPreencheText Then
            If Not mFlaPesqAvanc Then
                ' The tag is the flag TextChanged checks; clearing it right after the assignment
                ' lets later typing search again.
                txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                txt_LansavanCombo_pesquisa.Text = dbGrid1.Item(1, vRow).Value
                txt_LansavanCombo_pesquisa.Tag = ""
            End If
            mNoMatch = 0
            mChanged = True
        End If
    End Sub

    ''' <summary>
    ''' One wheel notch reports a Delta of 120. Wheel down (negative Delta) selects the last row and
    ''' steps Down, which fetches the next record. Wheel up selects row 0 and steps Up, which
    ''' fetches the previous one. Example: a Delta of -120 gives 1 and 240 gives -2, but either way
    ''' the list moves one row.
    ''' </summary>
    Private Sub txtPesquisa_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim vQuantos As Integer
        ' Delta / 120 is a Double and the Integer assignment rounds it; a Delta of 60 gives -0.5,
        ' which rounds to 0, so nothing happens.
        vQuantos = -(e.Delta / 120)
        If vQuantos = 0 Then
            Exit Sub
        ElseIf vQuantos > 0 Then
            dbGrid1.Rows(dbGrid1.Rows.Count - 1).Selected = True
            mSubMoveCursor(Keys.Down)
        Else
            dbGrid1.Rows(0).Selected = True
            mSubMoveCursor(Keys.Up)
        End If
    End Sub

    Private Sub txt_LansavanCombo_pesquisa_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt_LansavanCombo_pesquisa.DoubleClick
        RaiseEvent DoubleClick(sender, e)
    End Sub

    ''' <summary>
    ''' Auto-completion core. Text set by code (tag "NaoProcura") is ignored. Otherwise the list is
    ''' opened or refreshed, which queries from the whole text. The typed prefix (text before the
    ''' caret) is then compared with the first row's description. On a match, the text is completed
    ''' with the rest of that description and the added tail stays selected, so the next key
    ''' replaces it. On a miss, it queries again with the prefix alone and records whether a match
    ''' exists.
    ''' </summary>
    Private Sub txtPesquisa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_LansavanCombo_pesquisa.TextChanged
        Dim vCursorPosition As Integer
        Dim mPesqNew As String
        Dim mPosicaoHifen As Integer
        Dim vValueRefer As String
        vValueRefer = ""
        If txt_LansavanCombo_pesquisa.ReadOnly Or mSQL = "" Then Exit Sub

        'Muda aChanged para texto que nao seja "NaoProcura", chamado dentro de TexChanged do campo
        If txt_LansavanCombo_pesquisa.Tag <> "NaoProcura" Then
            'Alerta que aChanged para texto que nao seja "NaoProcura", chamado dentro de TexChanged do campo
            mChanged = True
            'Dispara o grid ou lista se não estiver aberto
            mSubHabLista()
            'Foca para o Picklist
            txt_LansavanCombo_pesquisa.Focus()
            ' The caret position equals the typed prefix length, because after a completion
            ' everything past it is selected.
            vCursorPosition = txt_LansavanCombo_pesquisa.SelectionStart

            Debug.Print(vCursorPosition)

            ' Description of the first row of the refreshed list; the reference for completion.
            If dbGrid1.Rows.Count > 0 Then
                vValueRefer = dbGrid1.Item(1, 0).Value
            End If
            ' Example with the hyphen option: "12 - PARAFUSO" is matched as "12", and the text is
            ' not rewritten because it contains a hyphen.
            If mFlaDespresaHifen Then
                mPosicaoHifen = InStr(txt_LansavanCombo_pesquisa.Text, "-", CompareMethod.Binary)
                If mPosicaoHifen > 0 Then
                    mPesqNew = Trim(Mid(txt_LansavanCombo_pesquisa.Text, 1, mPosicaoHifen - 1))
                Else
                    mPesqNew = txt_LansavanCombo_pesquisa.Text
                End If
            Else
                mPosicaoHifen = 0
                mPesqNew = txt_LansavanCombo_pesquisa.Text
            End If

            ' Caret at 0 with nothing selected, as after deleting everything: the text is cleared,
            ' no row stays selected, and the state is no match.
            If vCursorPosition = 0 And txt_LansavanCombo_pesquisa.SelectionLength = 0 Then
                mNoMatch = -1
                txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                txt_LansavanCombo_pesquisa.Text = ""
                txt_LansavanCombo_pesquisa.Tag = ""
                dbGrid1.ClearSelection()
                Exit Sub
            End If

            ' Compares only the first vCursorPosition characters, after gFunACASE on both sides.
            ' Example: typed "par" with the caret at 3 and first row "PARAFUSO". If both fold to
            ' the same three characters, the text becomes "parAFUSO" with "AFUSO" selected from
            ' position 3.
            If Mid(gFunACASE(mPesqNew), 1, vCursorPosition) = Mid(gFunACASE(vValueRefer), 1, vCursorPosition) Then
                ' A one-character selection at position 0 counts as one typed character.
                If (txt_LansavanCombo_pesquisa.SelectionLength = 1) And vCursorPosition = 0 Then vCursorPosition = 1
                mNoMatch = 0
                If Not mFlaPesqAvanc Then
                    If mPosicaoHifen = 0 Then
                        txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                        txt_LansavanCombo_pesquisa.Text = Mid(txt_LansavanCombo_pesquisa.Text, 1, vCursorPosition) & Mid(Trim(vValueRefer), vCursorPosition + 1)
                        txt_LansavanCombo_pesquisa.Tag = ""
                    End If
                    txt_LansavanCombo_pesquisa.SelectionStart = vCursorPosition
                    ' A length of 200 just runs the selection to the end of the text; the text box
                    ' clips it.
                    txt_LansavanCombo_pesquisa.SelectionLength = 200
                Else
                    ' In advanced mode the text is the filter itself, so only the caret is
                    ' restored.
                    txt_LansavanCombo_pesquisa.SelectionStart = vCursorPosition
                    txt_LansavanCombo_pesquisa.SelectionLength = 0
                End If
                ' With row 0 and no fill flag, this call leaves the selection and text unchanged;
                ' the lines below select row 0.
                mSubSelLinha(0)
                If dbGrid1.Rows.Count > 0 Then
                    dbGrid1.Rows(0).Selected = True
                End If
            Else
                ' Second query with only the typed prefix; a nonzero result (-1) means it ran.
                If Pesquisa(Mid(mPesqNew, 1, vCursorPosition)) Then
                    ' vValueRefer still holds the description read before this second query. When
                    ' the prefix differs from it, the state is no match, no row stays selected,
                    ' and the text after the caret is left selected.
                    If Mid(gFunACASE(mPesqNew), 1, vCursorPosition) <> Mid(gFunACASE(vValueRefer), 1, vCursorPosition) Then
                        mNoMatch = -1
                        If dbGrid1.Rows.Count > 0 Then
                            ' Selecting and then deselecting row 0 leaves the grid with no
                            ' selected row, so Enter takes the no-match path.
                            dbGrid1.Rows(0).Selected = True
                            dbGrid1.Rows(0).Selected = False
                        End If
                        If Not mFlaPesqAvanc Then
                            txt_LansavanCombo_pesquisa.SelectionStart = vCursorPosition
                            txt_LansavanCombo_pesquisa.SelectionLength = 200
                        End If
                    Else
                        ' Match: row 0 becomes current and the text is completed as in the branch
                        ' above, unless it contains a hyphen.
                        mNoMatch = 0
                        dbGrid1.Rows(0).Selected = True
                        mSubSelLinha(1)
                        If mPosicaoHifen = 0 Then
                            txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                            txt_LansavanCombo_pesquisa.Text = Mid(Trim(txt_LansavanCombo_pesquisa.Text), 1, vCursorPosition) & Mid(Trim(vValueRefer), vCursorPosition + 1)
                            txt_LansavanCombo_pesquisa.Tag = ""
                        End If
                        If Not mFlaPesqAvanc Then
                            txt_LansavanCombo_pesquisa.SelectionStart = vCursorPosition
                            txt_LansavanCombo_pesquisa.SelectionLength = 200
                        End If
                    End If
                Else
                    ' The query failed: no match, and the typed text is kept.
                    mNoMatch = -1
                    If Not mFlaPesqAvanc Then
                        txt_LansavanCombo_pesquisa.SelectionStart = vCursorPosition
                        txt_LansavanCombo_pesquisa.SelectionLength = 200
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Key handling for the text box. Enter confirms, Escape cancels while the list is open, and
    ''' Alt+Down opens the list. Up, Down, PageUp and PageDown move through the grid while it is
    ''' open. With the list closed, Down and Up load the next or previous record straight into the
    ''' text box and raise Change, unless FlaNoCursor hands the key to the host. Arrow and page keys
    ''' are marked handled so the text box caret does not move.
    ''' </summary>
    Private Sub txtPesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_LansavanCombo_pesquisa.KeyDown
        Dim vSQL As String
        Dim vQueryOrcamento As SqlClient.SqlDataReader = Nothing
        Dim vRet1 As Object
        Dim vRet2 As Object
        Dim vRet3 As Object
        vRet1 = ""
        vRet2 = ""
        vRet3 = ""
        ' When no search is possible, keys reach the host only if FlaNoCursor is set.
        If txt_LansavanCombo_pesquisa.ReadOnly Or mSQL = "" Then
            If mFlaNoCursor = True Then
                RaiseEvent KeyDown(sender, e)
            End If
            Exit Sub
        End If
        ' Opens the connection on first use; leaving the control closes it again.
        If Not mOpenDB Then
            If Not mSubConnect(True) Then
                'Retorno desfeito
                If mFlaNoCursor = True Then
                    RaiseEvent KeyDown(sender, e)
                End If
                Exit Sub
            End If
        End If
        mSubTrataSQL()

        ' Backspace is not marked handled; the text box still deletes. Moving the caret one left
        ' first shortens the typed prefix by one. Removing only the selected completion would
        ' leave the same prefix, which TextChanged would complete again.
        If e.KeyCode = Keys.Back Then
            If Not mFlaPesqAvanc Then If txt_LansavanCombo_pesquisa.SelectionStart > 0 Then txt_LansavanCombo_pesquisa.SelectionStart = txt_LansavanCombo_pesquisa.SelectionStart - 1
        ElseIf e.KeyCode = Keys.Down And e.Alt Then
            e.Handled = True
            If Not vfrmGENLista.Visible Then
                mSubHabLista()
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            e.Handled = True
            ' Enter commits the selected row, or the no-match outcome.
            mSubConfirmaOperacao(True)
        ElseIf e.KeyCode = Keys.Escape Then
            ' Escape restores the saved text only while the list is open; otherwise the host
            ' receives it.
            If vfrmGENLista.Visible Then
                e.Handled = True
                mSubConfirmaOperacao(False)
            Else
                RaiseEvent KeyDown(sender, e)
                Exit Sub
            End If

        ElseIf e.KeyCode = Keys.Down Then
            If vfrmGENLista.Visible Then
                mSubMoveCursor(e.KeyCode)
            Else
                If mFlaNoCursor = True Then
                    RaiseEvent KeyDown(sender, e)
                Else
                    ' Fetches the single record strictly after the current text in query order.
                    ' Example: text "PARAFUSO" with ORDER BY des fetches the first description
                    ' greater than "PARAFUSO".
                    vSQL = ""
                    vSQL = vSQL & "SET ROWCOUNT 1 "
                    If Trim(mWHERE) <> "" Then
                        vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " > '" & gFunTrataAspa(txt_LansavanCombo_pesquisa.Text) & "' " & mORDER & " "
                    Else
                        vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " > '" & gFunTrataAspa(Trim(txt_LansavanCombo_pesquisa.Text)) & "' " & mORDER & " "
                    End If
                    vSQL = vSQL & "SET ROWCOUNT 0 "

                    If mSubOpenDynaset(mDBSys, vSQL, vQueryOrcamento) Then
                        If vQueryOrcamento.Read Then
                            ' Only return fields 1 to 3 are read for the event.
                            If Trim(mCampoRet1) <> "" Then
                                vRet1 = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                            End If
                            If Trim(mCampoRet2) <> "" Then
                                vRet2 = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                            End If
                            If Trim(mCampoRet3) <> "" Then
                                vRet3 = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                            End If

                            ' The record becomes the current value at once: the text is set
                            ' without searching, all of it is selected, Change is raised, and the
                            ' saved text is updated so a later cancel returns here. mChanged is
                            ' not touched.
                            txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                            txt_LansavanCombo_pesquisa.Text = gFunMostra(vQueryOrcamento(mCampoDes), "")
                            txt_LansavanCombo_pesquisa.Tag = ""
                            txt_LansavanCombo_pesquisa.SelectionStart = 0
                            txt_LansavanCombo_pesquisa.SelectionLength = 255
                            RaiseEvent Change(Me, gFunMostra(vQueryOrcamento(mCampoCod), ""), False, False, vRet1, vRet2, vRet3)
                            'Atualizca a antiga variavel, para controle de nomatch ou altera'ço no campo
                            mTextoOld = txt_LansavanCombo_pesquisa.Text

                        End If
                        vQueryOrcamento.Close()

                    End If
                End If
            End If

            ' Down is marked handled in every case.
            e.Handled = True
        ElseIf e.KeyCode = Keys.Next Then
            ' Keys.Next is PageDown; with the list closed it does nothing unless FlaNoCursor
            ' forwards it.
            If vfrmGENLista.Visible Then
                mSubMoveCursor(e.KeyCode)
            Else
                If mFlaNoCursor = True Then
                    RaiseEvent KeyDown(sender, e)
                End If
            End If
            e.Handled = True
        ElseIf e.KeyCode = Keys.Up Then
            If vfrmGENLista.Visible Then
                mSubMoveCursor(e.KeyCode)
            Else
                If mFlaNoCursor = True Then
                    RaiseEvent KeyDown(sender, e)
                Else
                    ' Previous record: strictly below the current text, with the order reversed by
                    ' appending DESC to the ORDER clause, which reverses only its last column.
                    ' With an empty text box, a literal run of Z characters is the upper bound, so
                    ' the highest description below it is taken.
                    vSQL = ""
                    vSQL = vSQL & "SET ROWCOUNT 1 "
                    If Trim(mWHERE) <> "" Then
                        If txt_LansavanCombo_pesquisa.Text <> "" Then
                            vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " < '" & gFunTrataAspa(txt_LansavanCombo_pesquisa.Text) & "' " & mORDER & " DESC "
                        Else
                            vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " < " & "'ZZZZZZZZZZZZZZZZZZZZZ' " & mORDER & " DESC "

                        End If
                    Else
                        If txt_LansavanCombo_pesquisa.Text <> "" Then
                            vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " < '" & gFunTrataAspa(txt_LansavanCombo_pesquisa.Text) & "' " & mORDER & " DESC "
                        Else
                            vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " < " & "'ZZZZZZZZZZZZZZZZZZZZZ' " & mORDER & " DESC "
                        End If
                    End If
                    vSQL = vSQL & "SET ROWCOUNT 0 "
                    If mSubOpenDynaset(mDBSys, vSQL, vQueryOrcamento) Then
                        If vQueryOrcamento.Read Then
                            If Trim(mCampoRet1) <> "" Then
                                vRet1 = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                            End If
                            If Trim(mCampoRet2) <> "" Then
                                vRet2 = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                            End If
                            If Trim(mCampoRet3) <> "" Then
                                vRet3 = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                            End If

                            txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                            txt_LansavanCombo_pesquisa.Text = gFunMostra(vQueryOrcamento(mCampoDes), "")
                            txt_LansavanCombo_pesquisa.Tag = ""
                            txt_LansavanCombo_pesquisa.SelectionStart = 0
                            txt_LansavanCombo_pesquisa.SelectionLength = 255
                            RaiseEvent Change(Me, gFunMostra(vQueryOrcamento(mCampoCod), ""), False, False, vRet1, vRet2, vRet3)
                            'Atualizca a antiga variavel, para controle de nomatch ou altera'ço no campo
                            mTextoOld = txt_LansavanCombo_pesquisa.Text

                        End If
                        vQueryOrcamento.Close()

                    End If
                End If
            End If
            e.Handled = True
        ElseIf e.KeyCode = Keys.Prior Then
            If vfrmGENLista.Visible Then
                mSubMoveCursor(e.KeyCode)
            Else
                If mFlaNoCursor = True Then
                    RaiseEvent KeyDown(sender, e)
                End If
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Moves the grid selection and pages the grid, which holds a window of at most seven rows.
    ''' Moving past an edge queries beyond the description at that edge: one row for Up or Down, up
    ''' to seven for PageUp or PageDown. Each query uses the same base query, plus the LIKE filter
    ''' in advanced mode. Each branch ends by copying the selected row into the text box through
    ''' mSubSelLinha.
    ''' </summary>
    Private Sub mSubMoveCursor(ByVal vKey As Keys)
        Dim mRowOK As Integer
        Dim vSQL As String
        Dim vQueryOrcamento As SqlClient.SqlDataReader = Nothing
        Dim vValueRefer As String
        Dim mQuantasLinhas As Integer
        Dim mIncremento As Integer

        ' An empty grid has nothing to move through.
        If dbGrid1.Rows.Count = 0 Then
            Exit Sub
        End If

        If vKey = Keys.Down Then
            If dbGrid1.SelectedRows.Count = 0 Then
                mRowOK = -1
            Else
                mRowOK = dbGrid1.SelectedRows(0).Index
            End If
            If mRowOK > dbGrid1.Rows.Count - 1 Then

                Exit Sub
            ElseIf mRowOK = dbGrid1.Rows.Count - 1 Then

                ' Selection on the last row: fetch the single record after its description.
                vValueRefer = dbGrid1.Item(1, dbGrid1.Rows.Count - 1).Value.ToString

                vSQL = ""
                vSQL = vSQL & "SET ROWCOUNT 1 "

                If Trim(mWHERE) <> "" Then
                    vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " > '" & gFunTrataAspa(vValueRefer) & "' "
                Else
                    vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " > '" & gFunTrataAspa(Trim(vValueRefer)) & "' "
                End If

                'pesq avancada
                If mFlaPesqAvanc Then
                    If txt_LansavanCombo_pesquisa.Text <> "" Then
                        vSQL = vSQL & " AND " & gFunLike(mCampoDes, txt_LansavanCombo_pesquisa.Text) & " "
                    End If
                End If

                vSQL = vSQL & mORDER & " "

                vSQL = vSQL & "SET ROWCOUNT 0 "

                If mSubOpenDynaset(mDBSys, vSQL, vQueryOrcamento) Then
                    If vQueryOrcamento.Read Then

                        ' When the selection is on the seventh row, the top row is dropped so the
                        ' window stays at seven; a shorter list grows by one. Example: 3 rows with
                        ' the last selected and a next record found gives 4 rows.
                        If dbGrid1.SelectedRows(0).Index = 6 Then
                            dbGrid1.Rows.RemoveAt(0)
                        End If

                        dbGrid1.Rows.Add()

                        dbGrid1.Item(0, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoCod), "")

                        dbGrid1.Item(1, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoDes), "")

                        If mCampoRet1 <> "" Then
                            If mFormRet1 <> "" Then
                                dbGrid1.Item(2, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet1), ""), mFormRet1)
                            Else
                                dbGrid1.Item(2, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                            End If
                        Else
                            dbGrid1.Item(2, dbGrid1.Rows.Count - 1).Value = ""
                        End If
                        If mCampoRet2 <> "" Then
                            If mFormRet2 <> "" Then
                                dbGrid1.Item(3, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet2), ""), mFormRet2)
                            Else
                                dbGrid1.Item(3, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                            End If
                        Else
                            dbGrid1.Item(3, dbGrid1.Rows.Count - 1).Value = ""
                        End If
                        If mCampoRet3 <> "" Then
                            If mFormRet3 <> "" Then
                                dbGrid1.Item(4, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet3), ""), mFormRet3)
                            Else
                                dbGrid1.Item(4, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                            End If
                        Else
                            dbGrid1.Item(4, dbGrid1.Rows.Count - 1).Value = ""
                        End If

                        If mCampoRet4 <> "" Then
                            If mFormRet4 <> "" Then
                                dbGrid1.Item(5, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet4), ""), mFormRet4)
                            Else
                                dbGrid1.Item(5, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet4), "")
                            End If
                        Else
                            dbGrid1.Item(5, dbGrid1.Rows.Count - 1).Value = ""
                        End If

                        If mCampoRet5 <> "" Then
                            If mFormRet5 <> "" Then
                                dbGrid1.Item(6, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet5), ""), mFormRet5)
                            Else
                                dbGrid1.Item(6, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet5), "")
                            End If
                        End If
                        If mCampoRet6 <> "" Then
                            If mFormRet6 <> "" Then
                                dbGrid1.Item(7, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet6), ""), mFormRet6)
                            Else
                                dbGrid1.Item(7, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet6), "")
                            End If
                        End If
                        If mCampoRet7 <> "" Then
                            If mFormRet7 <> "" Then
                                dbGrid1.Item(8, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet7), ""), mFormRet7)
                            Else
                                dbGrid1.Item(8, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet7), "")
                            End If
                        End If
                        If mCampoRet8 <> "" Then
                            If mFormRet8 <> "" Then
                                dbGrid1.Item(9, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet8), ""), mFormRet8)
                            Else
                                dbGrid1.Item(9, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet8), "")
                            End If
                        End If
                        If mCampoRet9 <> "" Then
                            If mFormRet9 <> "" Then
                                dbGrid1.Item(10, dbGrid1.Rows.Count - 1).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet9), ""), mFormRet9)
                            Else
                                dbGrid1.Item(10, dbGrid1.Rows.Count - 1).Value = gFunMostra(vQueryOrcamento(mCampoRet9), "")
                            End If
                        End If

                    End If
                    vQueryOrcamento.Close()

                End If

                ' The last row is selected whether or not a record was added, so at the end of the
                ' data the selection stays where it was.
                dbGrid1.Rows(dbGrid1.Rows.Count - 1).Selected = True
            Else
                ' With no selection, the first row is taken; otherwise the selection moves one row
                ' down inside the window.
                If mRowOK < 0 Then
                    dbGrid1.Rows(0).Selected = True
                Else
                    dbGrid1.Rows(dbGrid1.SelectedRows(0).Index + 1).Selected = True
                End If
            End If
            mSubSelLinha(dbGrid1.SelectedRows(0).Index, True)
        ElseIf vKey = Keys.PageDown Then

            ' PageDown: up to seven records after the last visible description.
            vValueRefer = dbGrid1.Item(1, dbGrid1.Rows.Count - 1).Value.ToString

            vSQL = ""

            'Capricho, ajuste busca a proxima pagina sem ficar com vazio no grid
            vSQL = vSQL & "SET ROWCOUNT " & Str(7) & " "

            If Trim(mWHERE) <> "" Then
                vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " > '" & gFunTrataAspa(vValueRefer) & "' "
            Else
                vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " > '" & gFunTrataAspa(vValueRefer) & "' "
            End If

            'pesq avancada
            If mFlaPesqAvanc Then
                If txt_LansavanCombo_pesquisa.Text <> "" Then
                    vSQL = vSQL & " AND " & gFunLike(mCampoDes, txt_LansavanCombo_pesquisa.Text) & " "
                End If
            End If

            vSQL = vSQL & mORDER & " "
            vSQL = vSQL & "SET ROWCOUNT 0 "

            If mSubOpenDynaset(mDBSys, vSQL, vQueryOrcamento) Then
                If vQueryOrcamento.Read Then

                    ' The grid is replaced only when at least one record exists; at the end of the
                    ' data the page stays as it is.
                    mSubClearGrid()

                    mQuantasLinhas = 0

                    ' The loop starts on the record already read above and reads on until the
                    ' reader is exhausted.
                    Do

                        dbGrid1.Item(0, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoCod), "")

                        dbGrid1.Item(1, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoDes), "")

                        If mCampoRet1 <> "" Then
                            If mFormRet1 <> "" Then
                                dbGrid1.Item(2, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet1), ""), mFormRet1)
                            Else
                                dbGrid1.Item(2, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                            End If
                        Else
                            dbGrid1.Item(2, mQuantasLinhas).Value = ""
                        End If
                        If mCampoRet2 <> "" Then
                            If mFormRet2 <> "" Then
                                dbGrid1.Item(3, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet2), ""), mFormRet2)
                            Else
                                dbGrid1.Item(3, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                            End If
                        Else
                            dbGrid1.Item(3, mQuantasLinhas).Value = ""
                        End If
                        If mCampoRet3 <> "" Then
                            If mFormRet3 <> "" Then
                                dbGrid1.Item(4, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet3), ""), mFormRet3)
                            Else
                                dbGrid1.Item(4, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                            End If
                        Else
                            dbGrid1.Item(4, mQuantasLinhas).Value = ""
                        End If
                        If mCampoRet4 <> "" Then
                            If mFormRet4 <> "" Then
                                dbGrid1.Item(5, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet4), ""), mFormRet4)
                            Else
                                dbGrid1.Item(5, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet4), "")
                            End If
                        Else
                            dbGrid1.Item(5, mQuantasLinhas).Value = ""
                        End If
                        If mCampoRet5 <> "" Then
                            If mFormRet5 <> "" Then
                                dbGrid1.Item(6, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet5), ""), mFormRet5)
                            Else
                                dbGrid1.Item(6, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet5), "")
                            End If
                        End If

                        If mCampoRet6 <> "" Then
                            If mFormRet6 <> "" Then
                                dbGrid1.Item(7, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet6), ""), mFormRet6)
                            Else
                                dbGrid1.Item(7, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet6), "")
                            End If
                        End If

                        If mCampoRet7 <> "" Then
                            If mFormRet7 <> "" Then
                                dbGrid1.Item(8, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet7), ""), mFormRet7)
                            Else
                                dbGrid1.Item(8, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet7), "")
                            End If
                        End If

                        If mCampoRet8 <> "" Then
                            If mFormRet8 <> "" Then
                                dbGrid1.Item(9, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet8), ""), mFormRet8)
                            Else
                                dbGrid1.Item(9, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet8), "")
                            End If
                        End If

                        If mCampoRet9 <> "" Then
                            If mFormRet9 <> "" Then
                                dbGrid1.Item(10, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet9), ""), mFormRet9)
                            Else
                                dbGrid1.Item(10, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet9), "")
                            End If
                        End If

                        mQuantasLinhas += 1
                    Loop Until Not vQueryOrcamento.Read

                    ' Blank rows past the records read are removed. Example: 4 records remove rows
                    ' 6, 5 and 4, leaving 4 rows. The count is at most seven because of SET
                    ' ROWCOUNT.
                    If mQuantasLinhas <= 8 Then
                        For mIncremento = (dbGrid1.Rows.Count - 1) To mQuantasLinhas Step -1
                            dbGrid1.Rows.RemoveAt(mIncremento)
                        Next
                    End If
                End If
                vQueryOrcamento.Close()
            End If

            ' mSubClearGrid selected row 0, so after a page change the top row becomes the value.
            If dbGrid1.SelectedRows.Count > 0 Then mSubSelLinha(dbGrid1.SelectedRows(0).Index, True)
        ElseIf vKey = Keys.Up Then
            If dbGrid1.SelectedRows.Count = 0 Then
                mRowOK = -1
            Else
                mRowOK = dbGrid1.SelectedRows(0).Index
            End If
            ' At the top row, or with nothing selected, fetch one record before the first
            ' description. With nothing selected, the Z sentinel makes it the last record overall.
            If mRowOK <= 0 Then
                Dim vValueRefer2 As String
                If mRowOK = -1 Then
                    vValueRefer2 = ""
                Else
                    vValueRefer2 = dbGrid1.Item(1, 0).Value.ToString
                End If

                vSQL = ""
                vSQL = vSQL & "SET ROWCOUNT 1 "

                If Trim(mWHERE) <> "" Then
                    If vValueRefer2 <> "" Then
                        vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " < '" & gFunTrataAspa(vValueRefer2) & "' "
                    Else
                        vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " < " & "'ZZZZZZZZZZZZZZZZZZZZZ' "
                    End If
                Else
                    If vValueRefer2 <> "" Then
                        vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " < '" & gFunTrataAspa(vValueRefer2) & "' "
                    Else
                        vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " < " & "'ZZZZZZZZZZZZZZZZZZZZZ' "
                    End If

                End If

                'pesq avancada
                If mFlaPesqAvanc Then
                    If txt_LansavanCombo_pesquisa.Text <> "" Then
                        vSQL = vSQL & " AND " & gFunLike(mCampoDes, txt_LansavanCombo_pesquisa.Text) & " "
                    End If
                End If

                vSQL = vSQL & mORDER & " DESC "

                vSQL = vSQL & "SET ROWCOUNT 0 "
                If mSubOpenDynaset(mDBSys, vSQL, vQueryOrcamento) Then
                    If vQueryOrcamento.Read Then
                        ' The record goes in as a new top row, and rows past the seventh are
                        ' trimmed.
                        dbGrid1.Rows.Insert(0)

                        If dbGrid1.Rows.Count > 7 Then
                            For mIncremento = (dbGrid1.Rows.Count - 1) To 7 Step -1
                                dbGrid1.Rows.RemoveAt(mIncremento)
                            Next
                        End If

                        mRowOK = 0

                        dbGrid1.Item(0, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoCod), "")

                        dbGrid1.Item(1, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoDes), "")

                        If mCampoRet1 <> "" Then
                            If mFormRet1 <> "" Then
                                dbGrid1.Item(2, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet1), ""), mFormRet1)
                            Else
                                dbGrid1.Item(2, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                            End If
                        Else
                            dbGrid1.Item(2, mRowOK).Value = ""
                        End If
                        If mCampoRet2 <> "" Then
                            If mFormRet2 <> "" Then
                                dbGrid1.Item(3, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet2), ""), mFormRet2)
                            Else
                                dbGrid1.Item(3, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                            End If
                        Else
                            dbGrid1.Item(3, mRowOK).Value = ""
                        End If
                        If mCampoRet3 <> "" Then
                            If mFormRet3 <> "" Then
                                dbGrid1.Item(4, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet3), ""), mFormRet3)
                            Else
                                dbGrid1.Item(4, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                            End If
                        Else
                            dbGrid1.Item(4, mRowOK).Value = ""
                        End If

                        If mCampoRet4 <> "" Then
                            If mFormRet4 <> "" Then
                                dbGrid1.Item(5, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet4), ""), mFormRet4)
                            Else
                                dbGrid1.Item(5, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet4), "")
                            End If
                        Else
                            dbGrid1.Item(5, mRowOK).Value = ""
                        End If

                        If mCampoRet5 <> "" Then
                            If mFormRet5 <> "" Then
                                dbGrid1.Item(6, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet5), ""), mFormRet5)
                            Else
                                dbGrid1.Item(6, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet5), "")
                            End If
                        End If
                        If mCampoRet6 <> "" Then
                            If mFormRet6 <> "" Then
                                dbGrid1.Item(7, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet6), ""), mFormRet6)
                            Else
                                dbGrid1.Item(7, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet6), "")
                            End If
                        End If
                        If mCampoRet7 <> "" Then
                            If mFormRet7 <> "" Then
                                dbGrid1.Item(8, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet7), ""), mFormRet7)
                            Else
                                dbGrid1.Item(8, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet7), "")
                            End If
                        End If
                        If mCampoRet8 <> "" Then
                            If mFormRet8 <> "" Then
                                dbGrid1.Item(9, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet8), ""), mFormRet8)
                            Else
                                dbGrid1.Item(9, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet8), "")
                            End If
                        End If
                        If mCampoRet9 <> "" Then
                            If mFormRet9 <> "" Then
                                dbGrid1.Item(10, mRowOK).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet9), ""), mFormRet9)
                            Else
                                dbGrid1.Item(10, mRowOK).Value = gFunMostra(vQueryOrcamento(mCampoRet9), "")
                            End If
                        End If

                        dbGrid1.Rows(0).Selected = True
                    End If
                    vQueryOrcamento.Close()
                End If
            Else
                ' Otherwise the selection moves one row up inside the window.
                dbGrid1.Rows(dbGrid1.SelectedRows(0).Index - 1).Selected = True
            End If
            mSubSelLinha(dbGrid1.SelectedRows(0).Index, True)
        ElseIf vKey = Keys.Prior Then
            ' PageUp: up to seven records before the first visible description, read in descending
            ' order.
            Dim vValueRefer2 As String

            vValueRefer2 = dbGrid1.Item(1, 0).Value.ToString

            vSQL = ""

            vSQL = vSQL & "SET ROWCOUNT " & Str(7) & " "

            If Trim(mWHERE) <> "" Then
                vSQL = vSQL & mSELECT & " " & mWHERE & " AND " & mCampoDes & " < '" & gFunTrataAspa(vValueRefer2) & "' "
            Else
                vSQL = vSQL & mSELECT & " WHERE " & mCampoDes & " < '" & gFunTrataAspa(vValueRefer2) & "' "
            End If

            'pesq avancada
            If mFlaPesqAvanc Then
                If txt_LansavanCombo_pesquisa.Text <> "" Then
                    vSQL = vSQL & " AND " & gFunLike(mCampoDes, txt_LansavanCombo_pesquisa.Text) & " "
                End If
            End If

            vSQL = vSQL & mORDER & " DESC "

            vSQL = vSQL & "SET ROWCOUNT 0 "

            If mSubOpenDynaset(mDBSys, vSQL, vQueryOrcamento) Then
                If vQueryOrcamento.Read Then

                    mSubClearGrid()

                    ' Rows are filled from the bottom (index 6) upward, so the page ends in
                    ' ascending order. Example: three records fill rows 6, 5 and 4; rows 0 to 3
                    ' stay blank from mSubClearGrid, and row 0 stays selected.
                    mQuantasLinhas = 6

                    Do

                        dbGrid1.Item(0, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoCod), "")

                        dbGrid1.Item(1, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoDes), "")

                        If mCampoRet1 <> "" Then
                            If mFormRet1 <> "" Then
                                dbGrid1.Item(2, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet1), ""), mFormRet1)
                            Else
                                dbGrid1.Item(2, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet1), "")
                            End If
                        Else
                            dbGrid1.Item(2, mQuantasLinhas).Value = ""
                        End If
                        If mCampoRet2 <> "" Then
                            If mFormRet2 <> "" Then
                                dbGrid1.Item(3, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet2), ""), mFormRet2)
                            Else
                                dbGrid1.Item(3, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet2), "")
                            End If
                        Else
                            dbGrid1.Item(3, mQuantasLinhas).Value = ""
                        End If
                        If mCampoRet3 <> "" Then
                            If mFormRet3 <> "" Then
                                dbGrid1.Item(4, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet3), ""), mFormRet3)
                            Else
                                dbGrid1.Item(4, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet3), "")
                            End If
                        Else
                            dbGrid1.Item(4, mQuantasLinhas).Value = ""
                        End If

                        If mCampoRet4 <> "" Then
                            If mFormRet4 <> "" Then
                                dbGrid1.Item(5, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet4), ""), mFormRet4)
                            Else
                                dbGrid1.Item(5, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet4), "")
                            End If
                        Else
                            dbGrid1.Item(5, mQuantasLinhas).Value = ""
                        End If

                        If mCampoRet5 <> "" Then
                            If mFormRet5 <> "" Then
                                dbGrid1.Item(6, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet5), ""), mFormRet5)
                            Else
                                dbGrid1.Item(6, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet5), "")
                            End If
                        End If

                        If mCampoRet6 <> "" Then
                            If mFormRet6 <> "" Then
                                dbGrid1.Item(7, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet6), ""), mFormRet6)
                            Else
                                dbGrid1.Item(7, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet6), "")
                            End If
                        End If

                        If mCampoRet7 <> "" Then
                            If mFormRet7 <> "" Then
                                dbGrid1.Item(8, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet7), ""), mFormRet7)
                            Else
                                dbGrid1.Item(8, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet7), "")
                            End If
                        End If

                        If mCampoRet8 <> "" Then
                            If mFormRet8 <> "" Then
                                dbGrid1.Item(9, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet8), ""), mFormRet8)
                            Else
                                dbGrid1.Item(9, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet8), "")
                            End If
                        End If

                        If mCampoRet9 <> "" Then
                            If mFormRet9 <> "" Then
                                dbGrid1.Item(10, mQuantasLinhas).Value = Format(gFunMostra(vQueryOrcamento(mCampoRet9), ""), mFormRet9)
                            Else
                                dbGrid1.Item(10, mQuantasLinhas).Value = gFunMostra(vQueryOrcamento(mCampoRet9), "")
                            End If
                        End If

                        mQuantasLinhas -= 1

                    Loop Until Not vQueryOrcamento.Read
                End If
                vQueryOrcamento.Close()
            End If
            mSubSelLinha(dbGrid1.SelectedRows(0).Index, True)
        End If
    End Sub

    ''' <summary>
    ''' LostFocus and Leave both hide the list, commit pending input and close the connection.
    ''' mSubConfirmaOperacao clears mChanged, so whichever runs second has nothing left to commit.
    ''' </summary>
    Private Sub LansavanCombo30_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        mHasFocus = False
        mSubPnlListaVisible(False, vfrmGENShadow.Size)
        mSubConfirmaOperacao(True)
        mSubConnect(False)
    End Sub

    ''' <summary>
    ''' Places the dropdown button panel flush with the right edge of the text box, inset 1 px for
    ''' bordered styles. It also gives the text box the control's border style.
    ''' </summary>
    Private Sub LansavanCombo30_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim oRect As Rectangle
        If BorderStyle = Windows.Forms.BorderStyle.Fixed3D Then
            oRect.Y = txt_LansavanCombo_pesquisa.Location.Y + 1
            oRect.X = txt_LansavanCombo_pesquisa.Location.X + txt_LansavanCombo_pesquisa.Size.Width - PnlcmdDet.Size.Width - 1
            oRect.Height = txt_LansavanCombo_pesquisa.Size.Height - 3
            txt_LansavanCombo_pesquisa.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        ElseIf BorderStyle = Windows.Forms.BorderStyle.FixedSingle Then
            oRect.Y = txt_LansavanCombo_pesquisa.Location.Y + 1
            oRect.X = txt_LansavanCombo_pesquisa.Location.X + txt_LansavanCombo_pesquisa.Size.Width - PnlcmdDet.Size.Width - 1
            oRect.Height = txt_LansavanCombo_pesquisa.Size.Height - 2
            txt_LansavanCombo_pesquisa.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            oRect.Y = txt_LansavanCombo_pesquisa.Location.Y
            oRect.X = txt_LansavanCombo_pesquisa.Location.X + txt_LansavanCombo_pesquisa.Size.Width - PnlcmdDet.Size.Width + 1
            oRect.Height = Me.Height
            txt_LansavanCombo_pesquisa.BorderStyle = Windows.Forms.BorderStyle.None
        End If
        oRect.Width = PnlcmdDet.Size.Width
        PnlcmdDet.Bounds = oRect
    End Sub

    ''' <summary>
    ''' Declared here, so Me.BorderStyle inside this class reads this value. Setting it also turns
    ''' off AutoSize on the text box, which lets its height be set apart from its font.
    ''' </summary>
    Public Property BorderStyle() As BorderStyle
        Get
            BorderStyle = vBorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            vBorderStyle = value
            txt_LansavanCombo_pesquisa.BorderStyle = value
            txt_LansavanCombo_pesquisa.AutoSize = False
        End Set
    End Property

    ''' <summary>
    ''' ForeColor and Cursor are read from and written to the text box, not the container.
    ''' </summary>
    Public Overrides Property ForeColor() As Color
        Get
            Return Me.txt_LansavanCombo_pesquisa.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.txt_LansavanCombo_pesquisa.ForeColor = value
        End Set
    End Property

    Public Overrides Property Cursor() As Cursor
        Get
            Return Me.txt_LansavanCombo_pesquisa.Cursor
        End Get
        Set(ByVal value As Cursor)
            Me.txt_LansavanCombo_pesquisa.Cursor = value
        End Set
    End Property

    ''' <summary>
    ''' In advanced mode the call leaves the current selection unchanged.
    ''' </summary>
    Public Sub SelectAll()
        If mFlaPesqAvanc <> True Then
            txt_LansavanCombo_pesquisa.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Locked is the text box's ReadOnly. Read-only also stops searches, TextChanged and key
    ''' handling, and hides the dropdown button.
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Locked = txt_LansavanCombo_pesquisa.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txt_LansavanCombo_pesquisa.ReadOnly = value
            If value Then
                PnlcmdDet.Visible = False
            Else
                PnlcmdDet.Visible = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the text box MaxLength.
    ''' </summary>
    Public Property MaxLeght() As Integer
        Get
            MaxLeght = txt_LansavanCombo_pesquisa.MaxLength
        End Get
        Set(ByVal value As Integer)
            txt_LansavanCombo_pesquisa.MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; nothing runs until the next search splits it.
    ''' </summary>
    Public Property SQL() As String
        Get
            SQL = mSQL
        End Get
        Set(ByVal value As String)
            mSQL = value
        End Set
    End Property

    Public Property CampoCodigo() As String
        Get
            CampoCodigo = mCampoCod
        End Get
        Set(ByVal value As String)
            mCampoCod = value
        End Set
    End Property

    ''' <summary>
    ''' Setting splits the value with four calls of gFunPegaPalDelimitado on a working copy, stored
    ''' as column name, width, alignment code and Format pattern. The raw string is kept for the
    ''' getter. Width goes through Val, so a non-numeric or empty width is 0 and hides grid column
    ''' 2. CampoRet2 to CampoRet9 follow the same layout, each feeding the next grid column.
    ''' </summary>
    Public Property CampoRet1() As String
        Get
            CampoRet1 = mCampoRetStr1
        End Get
        Set(ByVal value As String)
            mCampoRetStr1 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr1
            mCampoRet1 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet1 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet1 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet1 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet2() As String
        Get
            CampoRet2 = mCampoRetStr2
        End Get
        Set(ByVal value As String)
            mCampoRetStr2 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr2
            mCampoRet2 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet2 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet2 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet2 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet3() As String
        Get
            CampoRet3 = mCampoRetStr3
        End Get
        Set(ByVal value As String)
            mCampoRetStr3 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr3
            mCampoRet3 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet3 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet3 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet3 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet4() As String
        Get
            CampoRet4 = mCampoRetStr4
        End Get
        Set(ByVal value As String)
            mCampoRetStr4 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr4
            mCampoRet4 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet4 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet4 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet4 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet5() As String
        Get
            CampoRet5 = mCampoRetStr5
        End Get
        Set(ByVal value As String)
            mCampoRetStr5 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr5
            mCampoRet5 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet5 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet5 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet5 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet6() As String
        Get
            CampoRet6 = mCampoRetStr6
        End Get
        Set(ByVal value As String)
            mCampoRetStr6 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr6
            mCampoRet6 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet6 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet6 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet6 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet7() As String
        Get
            CampoRet7 = mCampoRetStr7
        End Get
        Set(ByVal value As String)
            mCampoRetStr7 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr7
            mCampoRet7 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet7 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet7 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet7 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet8() As String
        Get
            CampoRet8 = mCampoRetStr8
        End Get
        Set(ByVal value As String)
            mCampoRetStr8 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr8
            mCampoRet8 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet8 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet8 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet8 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    Public Property CampoRet9() As String
        Get
            CampoRet9 = mCampoRetStr9
        End Get
        Set(ByVal value As String)
            mCampoRetStr9 = value
            Dim mCampoRetStrAux As String
            mCampoRetStrAux = mCampoRetStr9
            mCampoRet9 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mCompRet9 = Val(gFunPegaPalDelimitado(mCampoRetStrAux, ";"))
            mAlinRet9 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
            mFormRet9 = gFunPegaPalDelimitado(mCampoRetStrAux, ";")
        End Set
    End Property

    ''' <summary>
    ''' Search column: compared with the typed text, shown in grid column 1, and used as the default
    ''' ordering.
    ''' </summary>
    Public Property CampoPesquisa() As String
        Get
            CampoPesquisa = mCampoDes
        End Get
        Set(ByVal value As String)
            mCampoDes = value
        End Set
    End Property

    ''' <summary>
    ''' Read by mSubConnect each time a connection is opened.
    ''' </summary>
    Public Property Connect() As String
        Get
            Connect = mConnect
        End Get
        Set(ByVal value As String)
            mConnect = value
        End Set
    End Property

    ''' <summary>
    ''' Setting Text does not search or open the list, thanks to the "NaoProcura" tag.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Text = txt_LansavanCombo_pesquisa.Text
        End Get
        Set(value As String)
            txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
            txt_LansavanCombo_pesquisa.Text = value
            txt_LansavanCombo_pesquisa.Tag = ""
        End Set
    End Property

    ''' <summary>
    ''' Enables the hyphen rule used in TextChanged.
    ''' </summary>
    Public Property FlaDesprezaHifen As Boolean
        Get
            FlaDesprezaHifen = mFlaDespresaHifen
        End Get
        Set(ByVal value As Boolean)
            mFlaDespresaHifen = value
        End Set
    End Property
    ''' <summary>
    ''' Switches prefix search to word search with LIKE filters and highlighting.
    ''' </summary>
    Public Property FlaPesqAvancada As Boolean
        Get
            FlaPesqAvancada = mFlaPesqAvanc
        End Get
        Set(ByVal value As Boolean)
            mFlaPesqAvanc = value
        End Set
    End Property
    ''' <summary>
    ''' Chooses between clearing unmatched text and reporting it through Change.
    ''' </summary>
    Public Property FlaNoMatch As Boolean
        Get
            FlaNoMatch = mFlaNoMatch
        End Get
        Set(ByVal value As Boolean)
            mFlaNoMatch = value
        End Set
    End Property
    ''' <summary>
    ''' Hands arrow and page keys to the host while the list is closed.
    ''' </summary>
    Public Property FlaNoCursor As Boolean
        Get
            FlaNoCursor = mFlaNoCursor
        End Get
        Set(ByVal value As Boolean)
            mFlaNoCursor = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as Long; 0 makes the list follow the text box width.
    ''' </summary>
    Public Property ComboWidth As Integer
        Get
            ComboWidth = mComboWidth
        End Get
        Set(ByVal value As Integer)
            mComboWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Ends an edit. The list is always hidden; the rest runs only if mChanged is set, which it
    ''' clears first, so repeated calls do nothing. With vConf and a match, the text becomes the
    ''' selected row's description and Change carries its code and grid columns 2 to 4. With vConf
    ''' and no match, the text is cleared, or kept and reported with NoMatch when FlaNoMatch is set.
    ''' Without vConf, the saved text comes back. No query runs here.
    ''' </summary>
    Public Sub mSubConfirmaOperacao(ByVal vConf As Boolean)

        mSubPnlListaVisible(False, vfrmGENShadow.Size)
        If Not mChanged Then
            Exit Sub
        End If
        mChanged = False
        If vConf Then

            If mNoMatch <> 0 Then
                If Not mFlaNoMatch Then
                    txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                    txt_LansavanCombo_pesquisa.Text = ""
                    txt_LansavanCombo_pesquisa.Tag = ""
                Else
                    RaiseEvent Change(Me, "", False, True, "", "", "")
                End If
            Else
                txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
                ' Relies on a selected grid row whenever mNoMatch is 0.
                txt_LansavanCombo_pesquisa.Text = dbGrid1.Item(1, dbGrid1.SelectedRows(0).Index).Value.ToString
                txt_LansavanCombo_pesquisa.Tag = ""
                Dim vRet1, vRet2, vRet3, vRet4 As String
                vRet1 = dbGrid1.Item(0, dbGrid1.SelectedRows(0).Index).Value.ToString
                vRet2 = dbGrid1.Item(2, dbGrid1.SelectedRows(0).Index).Value.ToString
                vRet3 = dbGrid1.Item(3, dbGrid1.SelectedRows(0).Index).Value.ToString
                vRet4 = dbGrid1.Item(4, dbGrid1.SelectedRows(0).Index).Value.ToString

                RaiseEvent Change(Me, vRet1, False, False, vRet2, vRet3, vRet4)

            End If
            'Atualizca a antiga variavel, para controle de nomatch ou altera'ço no campo
            mTextoOld = txt_LansavanCombo_pesquisa.Text
        Else
            'Grava OLD
            txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
            txt_LansavanCombo_pesquisa.Text = mTextoOld
            txt_LansavanCombo_pesquisa.Tag = ""
        End If

    End Sub

    ''' <summary>
    ''' Opens (vOpen True) or closes (False) mDBSys. An empty connection string reports failure.
    ''' Otherwise a new connection is created and opened, and On Error Resume Next turns any
    ''' exception into a False result. The closing path returns the function's default False.
    ''' </summary>
    Public Function mSubConnect(ByVal vOpen As Boolean) As Boolean

        If vOpen Then
            'Testa conex'ço
            If mConnect = "" Then
                mOpenDB = False
                mSubConnect = False
                If mOpenDB Then
                    mOpenDB = False
                    If mDBSys.State = ConnectionState.Open Then
                        mDBSys.Close()
                        mDBSys = Nothing
                    End If
                End If
            Else
                ' From here, errors from construction or Open are seen only through Err.Number.
                On Error Resume Next
                mDBSys = New SqlClient.SqlConnection(mConnect)
                mDBSys.Open()
                If Err.Number Then
                    mSubConnect = False
                    mOpenDB = False
                Else
                    mSubConnect = True
                    mOpenDB = True
                End If
            End If

        Else
            ' Only a connection this control marked open is closed.
            If mOpenDB Then
                mOpenDB = False
                If mDBSys.State = ConnectionState.Open Then
                    mDBSys.Close()
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Saves the text at focus entry as the value a cancel restores.
    ''' </summary>
    Private Sub LansavanCombo30_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        'Foca para o Picklist
        mHasFocus = True
        'Grava OLD
        mTextoOld = txt_LansavanCombo_pesquisa.Text

        ' Starting unchanged means leaving without typing raises no Change.
        mChanged = False

        RaiseEvent GotFocus(sender, e)

    End Sub

    Private Sub LansavanCombo30_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        mHasFocus = False
        mSubPnlListaVisible(False, vfrmGENShadow.Size)
        mSubConfirmaOperacao(True)
        mSubConnect(False)
    End Sub

    ''' <summary>
    ''' Transparent is skipped because a TextBox does not accept a transparent background by
    ''' default.
    ''' </summary>
    Private Sub LansavanCombo30_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        If CType(sender.backcolor, Color) <> Color.Transparent Then
            Me.txt_LansavanCombo_pesquisa.BackColor = sender.backcolor
        End If
    End Sub

    ''' <summary>
    ''' Runs vSQL on vDbSys. Returns True with vQuery open for reading, or False if the command
    ''' failed. A reader still open in vQuery is closed first, since without MARS a SqlConnection
    ''' allows only one open reader. Callers must close the returned reader before their next query.
    ''' </summary>
    Public Function mSubOpenDynaset(ByVal vDbSys As SqlClient.SqlConnection, ByVal vSQL As String, ByRef vQuery As SqlClient.SqlDataReader) As Boolean
        Dim vCommand As SqlClient.SqlCommand = Nothing

        If vQuery IsNot Nothing Then
            If Not vQuery.IsClosed Then
                vQuery.Close()
            End If
        End If

        ' After this line a failure sets Err instead of throwing, and execution reaches the test
        ' below.
        On Error Resume Next

        vCommand = New SqlClient.SqlCommand(vSQL, vDbSys)
        vQuery = vCommand.ExecuteReader()

        If Err.Number <> 0 Then

            GoTo vErro

        End If

        mSubOpenDynaset = True
        Exit Function
vErro:
        mSubOpenDynaset = False
        Exit Function
    End Function

    Public Sub mSubDesabilitaDefault(ByVal vFlag As Boolean)
    End Sub

    ''' <summary>
    ''' In advanced mode, draws description cells (column 1, data rows only) itself. Background,
    ''' selection and border come first. Then, for each space-separated word of the text box, a
    ''' yellow box goes behind that word's first case-insensitive occurrence. The text is drawn on
    ''' top. Outside advanced mode the grid paints normally.
    ''' </summary>
    Private Sub dbGrid1_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles dbGrid1.CellPainting
        Dim mPesq As String
        If Not mFlaPesqAvanc Then
            Exit Sub
        Else
            If -1 < e.RowIndex And 1 = e.ColumnIndex Then
                e.Handled = True
                e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.SelectionBackground Or DataGridViewPaintParts.Border)

                mPesq = Trim(txt_LansavanCombo_pesquisa.Text)
                Dim FindText As String

                If InStr(mPesq, " ") > 0 Then
                    FindText = Mid(mPesq, 1, InStr(mPesq, " ") - 1)
                    mPesq = Mid(mPesq, InStr(mPesq, " ") + 1)
                Else
                    FindText = mPesq
                    mPesq = ""
                End If

                ' With an empty search the text is painted plainly and the loop does not run.
                If FindText = "" Then e.PaintContent(e.CellBounds)

                While FindText <> ""
                    If Not String.IsNullOrEmpty(FindText) Then

                        Dim sString As String = CStr(e.FormattedValue)
                        ' Example: cell "PARAFUSO SEXTAVADO" and word "sex" give x1 9, textLeft
                        ' "PARAFUSO " and textHit "SEX". The box starts at the measured width of
                        ' "PARAFUSO " minus 5 px and is the width of "SEX" minus 6 px.
                        Dim x1 As Integer = sString.ToLower().IndexOf(FindText.ToLower())

                        If 0 <= x1 Then
                            Dim buttonArea As Rectangle = New Rectangle
                            buttonArea.Y = e.CellBounds.Y + 2
                            buttonArea.Height = e.CellBounds.Height - 5

                            Dim textLeft As String = sString.Substring(0, x1)
                            Dim textHit As String = sString.Substring(x1, FindText.Length)

                            Dim s1 As Size = TextRenderer.MeasureText(e.Graphics, textLeft, e.CellStyle.Font, e.CellBounds.Size)
                            Dim s2 As Size = TextRenderer.MeasureText(e.Graphics, textHit, e.CellStyle.Font, e.CellBounds.Size)

                            ' The 5 and 6 px subtractions trim the measured widths; a prefix of 5
                            ' px or less starts the box 2 px into the cell instead.
                            If 5 < s1.Width Then
                                buttonArea.X = e.CellBounds.X + s1.Width - 5
                                buttonArea.Width = s2.Width - 6
                            Else
                                buttonArea.X = e.CellBounds.X + 2

                                buttonArea.Width = s2.Width - 6
                            End If

                            Dim b As SolidBrush = New SolidBrush(Color.Yellow)
                            e.Graphics.FillRectangle(b, buttonArea)
                            b.Dispose()

                        End If
                    End If

                    ' The text is drawn after each highlight so it stays above the yellow boxes.
                    e.PaintContent(e.CellBounds)

                    ''Repete o loop
                    If InStr(mPesq, " ") > 0 Then
                        FindText = Mid(mPesq, 1, InStr(mPesq, " ") - 1)
                        mPesq = Mid(mPesq, InStr(mPesq, " ") + 1)
                    Else
                        FindText = mPesq
                        mPesq = ""
                    End If

                End While
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clicking a row commits it. The text is set to the row's description without searching, the
    ''' state is marked changed and matched, and confirmation hides the list and raises Change.
    ''' </summary>
    Private Sub dbGrid1_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbGrid1.Click
        If dbGrid1.SelectedRows.Count > 0 Then

            Dim vCursor As Integer = dbGrid1.SelectedRows(0).Index()

            txt_LansavanCombo_pesquisa.Tag = "NaoProcura"
            txt_LansavanCombo_pesquisa.Text = dbGrid1.Item(1, vCursor).Value
            txt_LansavanCombo_pesquisa.Tag = ""
            mChanged = True
            mNoMatch = 0

            mSubConfirmaOperacao(True)
        End If

    End Sub

    ''' <summary>
    ''' Hover selection: the row under the pointer is selected when the pointer moves vertically.
    ''' Equal Y is ignored. The first event after the list opens (mYOld -1) only records Y, so a
    ''' list opening under a still pointer keeps the keyboard's selection.
    ''' </summary>
    Private Sub dbGrid1_MouseMove1(sender As Object, e As MouseEventArgs) Handles dbGrid1.MouseMove
        If mYOld = e.Y Or mYOld = -1 Then
            mYOld = e.Y
            Exit Sub
        End If

        mYOld = e.Y

        Dim vHit As DataGridView.HitTestInfo

        vHit = dbGrid1.HitTest(e.X, e.Y)

        If vHit.RowIndex >= 0 Then
            dbGrid1.Rows(vHit.RowIndex).Selected = True
        End If

    End Sub

    ' MultiSelect = False: Mono's grid keeps earlier rows selected when code selects a row, so keep only the last one
    Private Sub dbGrid1_SelectionChanged(sender As Object, e As EventArgs) Handles dbGrid1.SelectionChanged
        ' Deselects entries from the end of SelectedRows until one remains; each deselection
        ' raises this event again, which then finds at most one row.
        While dbGrid1.SelectedRows.Count > 1
            dbGrid1.SelectedRows(dbGrid1.SelectedRows.Count - 1).Selected = False
        End While
    End Sub

    ''' <summary>
    ''' Keeps the text box margin equal to the control's.
    ''' </summary>
    Private Sub LansavanCombo30_MarginChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MarginChanged
        txt_LansavanCombo_pesquisa.Margin = Me.Margin
    End Sub

    ''' <summary>
    ''' Shared by pnlScroll and PnlcmdDet: fills the whole sender with a horizontal gradient between
    ''' two fixed colours and disposes the brush afterwards.
    ''' </summary>
    Private Sub pnlScroll_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlScroll.Paint, PnlcmdDet.Paint

        Dim oBase As Control = sender

        Dim oRect As New Rectangle(0, 0, oBase.Width, oBase.Height)
        Dim oBrush As Brush
        oBrush = New LinearGradientBrush(oRect, Color.FromArgb(&HF5, &HF5, &HF5), Color.FromArgb(&HE8, &HE8, &HE8), LinearGradientMode.Horizontal)

        e.Graphics.FillRectangle(oBrush, oRect)
        oBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a parenthesized SQL condition requiring vCampo to match every space-separated word of
    ''' vValor with LIKE, joined by and, with single quotes doubled. The first word matches anywhere
    ''' only when longer than 3 characters (longer than 2 when it is the only word); otherwise it
    ''' matches as a prefix. Later words always match anywhere. Example: des and "ab parafuso" give
    ''' "( des like 'ab%' and  des like '%parafuso%' )". The result is typed Object.
    ''' </summary>
    Function gFunLike(ByVal vCampo As String, ByVal vValor As String)
        Dim vWhere As String
        Dim mPalavra As String
        Dim vCont As Integer
        vValor = Trim(vValor)
        mPalavra = ""
        vWhere = ""
        vCont = 1
        vWhere = "("
        ' Consecutive spaces produce an empty word, which yields a '%%' condition.
        Do While InStr(vValor, " ") > 0
            mPalavra = Mid(vValor, 1, InStr(vValor, " ") - 1)
            vValor = Mid(vValor, InStr(vValor, " ") + 1)
            If vCont = 1 Then
                If Len(Trim(mPalavra)) > 3 Then
                    vWhere = vWhere & " " & vCampo & " like '%" & Replace(mPalavra, "'", "''") & "%' and "
                Else
                    vWhere = vWhere & " " & vCampo & " like '" & Replace(mPalavra, "'", "''") & "%' and "
                End If
            Else
                vWhere = vWhere & " " & vCampo & " like '%" & Replace(mPalavra, "'", "''") & "%' and "
            End If
            vCont = vCont + 1
        Loop
        mPalavra = Trim(vValor)
        If vCont = 1 Then
            If Len(Trim(mPalavra)) > 2 Then
                vWhere = vWhere & " " & vCampo & " like '%" & Replace(mPalavra, "'", "''") & "%' "
            Else
                vWhere = vWhere & " " & vCampo & " like '" & Replace(mPalavra, "'", "''") & "%' "
            End If
        Else
            vWhere = vWhere & " " & vCampo & " like '%" & Replace(mPalavra, "'", "''") & "%' "
        End If
        vWhere = vWhere & ")"
        gFunLike = vWhere
    End Function

    ''' <summary>
    ''' Assigns the dropdown and scroll button images from the project resources when the control
    ''' loads.
    ''' </summary>
    Private Sub LansavanCombo30_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmdDet.Image = My.Resources.btn_dropDown_11
        cmdCursorDwn.Image = My.Resources.scrollDown
        cmdCursorPgDwn.Image = My.Resources.scrollPgDown
        cmdCursorPgUp.Image = My.Resources.scrollPgUp
        cmdCursorUp.Image = My.Resources.scrollUp

    End Sub
End Class
