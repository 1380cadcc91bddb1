''' <summary>
''' Lists StCadpro products in the sprPhone grid one screen at a time and lets the user page through
''' them, search, add, edit or delete. mSubPesquisa builds the shared SELECT in mSELECT and loads a
''' page starting at a given key. cmdCursor_Click and cmdApaga_Click reuse mSELECT with their own
''' WHERE and ORDER BY, so mSubPesquisa must have run before them. Paging works by key: column 0 of
''' each row holds INDICE, the sort key of the order chosen in cboOrdem (vView), and each query
''' compares against the first or last row's key. Every fetched row is written by gSubPreencheRow,
''' and mNumMaxLinha fixes the page size.
''' </summary>
Public Class frmMATLista
    ''' <summary>
    ''' Passing True hides sprPhone and pnlScroll, and passing False shows both again.
    ''' </summary>
    Public Sub mSubEnableForm(ByVal vEnable As Boolean)
        If vEnable = True Then
            sprPhone.Visible = False
            pnlScroll.Visible = False
        Else
            sprPhone.Visible = True
            pnlScroll.Visible = True
        End If
    End Sub

    Public mNoMatch As Integer
    ''' <summary>
    ''' Every query compares this value with COALESCE(StCadpro.FlaCompLock,0), so 0 lists rows whose
    ''' flag is 0 or NULL. cmdAdic_Click and the edit dialog in cmdEdita_Click act only when it is
    ''' 0.
    ''' </summary>
    Public vMode As Integer = 0
    ''' <summary>
    ''' Holds the ORDER BY clause built by mSubPesquisa. The paging queries build their own ORDER BY
    ''' instead.
    ''' </summary>
    Private mORDER As String
    ''' <summary>
    ''' Holds the SELECT ... FROM text of the last mSubPesquisa call, without WHERE. Paging and
    ''' delete append their own WHERE, so every fetch returns the columns that gSubPreencheRow
    ''' reads.
    ''' </summary>
    Private mSELECT As String
    ''' <summary>
    ''' Number of grid rows that fit below the header: Int((grid height - header height) / row
    ''' height). For a 400-pixel grid with a 23-pixel header and 22-pixel rows, Int(377 / 22) = 17.
    ''' It is also the SET ROWCOUNT page size.
    ''' </summary>
    Private mNumMaxLinha As Integer
    Private mLogon As Boolean
    ''' <summary>
    ''' When not empty, every query adds StCadpro.CodFam = this value.
    ''' </summary>
    Private mCodFam As String

#Region "Variaveis locais"

    ''' <summary>
    ''' Selected index of cboOrdem. 0 sorts and keys by code (CodInt when gParCodMatInt is nonzero,
    ''' else CodPrd). Any other value sorts by Descricao + CodPrd.
    ''' </summary>
    Private vView As Integer
    ''' <summary>
    ''' Column indexes into sprPhone. Column 0 holds INDICE, the key compared by all paging queries,
    ''' and column 8 holds the CodPrd that edit and delete act on.
    ''' </summary>
    Private Const vColIndice As Integer = 0
    Private Const vColCodInt As Integer = 1
    Private Const vColMatDes As Integer = 2
    Private Const vColMatUND As Integer = 3
    Private Const vColVlrUni As Integer = 4
    Private Const vColClaFis As Integer = 5
    Private Const vColSitTri As Integer = 6
    Private Const vColDtaInc As Integer = 7
    Private Const vColCodPrd As Integer = 8

#End Region

    ''' <summary>
    ''' Writes the reader's current record into grid row vRow, which must already exist. The caller
    ''' must have called Read and got True before calling.
    ''' </summary>
    Private Sub gSubPreencheRow(ByVal rsQuery As SqlClient.SqlDataReader, ByVal vRow As Integer)
        sprPhone.Item(vColCodPrd, vRow).Value = gFunMostra(rsQuery, "CODPRD", "")
        sprPhone.Item(vColIndice, vRow).Value = gFunMostra(rsQuery, "INDICE", "")
        ' With internal codes on, the raw CodInt is shown. Otherwise CodPrd is shown, split by the
        ' lengths of the family and material format strings.
        If gParCodMatInt <> 0 Then
            sprPhone.Item(vColCodInt, vRow).Value = gFunMostra(rsQuery, "CodInt", "")
        Else
            If gParDigVerCodMaterial <> 0 Then
                If gParCodMatCodFam <> 0 Then
                    ' Family prefix, dot, middle part, dash, last character. With a 2-character
                    ' family format and a 7-character material format, "1234567" becomes "12" &
                    ' "." & Mid(3, 7-1-2 = 4) & "-" & Mid(7, 1) = "12.3456-7".
                    sprPhone.Item(vColCodInt, vRow).Value = Mid$(gFunMostra(rsQuery, "Codprd", ""), 1, Len(gParCodigoFamilia)) & "." & Mid$(gFunMostra(rsQuery, "Codprd", ""), Len(gParCodigoFamilia) + 1, Len(gParCodigoMaterialFormato) - 1 - Len(gParCodigoFamilia)) & "-" & Mid$(gFunMostra(rsQuery, "Codprd", ""), Len(gParCodigoMaterialFormato), 1)
                Else
                    ' No family prefix: everything but the last character, a dash, then the last
                    ' character. With a 7-character format, "1234567" becomes "123456-7".
                    sprPhone.Item(vColCodInt, vRow).Value = Mid$(gFunMostra(rsQuery, "Codprd", ""), 1, Len(gParCodigoMaterialFormato) - 1) & "-" & Mid$(gFunMostra(rsQuery, "Codprd", ""), Len(gParCodigoMaterialFormato), 1)
                End If
            Else
                If gParCodMatCodFam <> 0 Then
                    ' Family prefix and dot, then the rest up to the format length, with no check
                    ' digit. With lengths 2 and 7, "1234567" becomes "12.34567".
                    sprPhone.Item(vColCodInt, vRow).Value = Mid$(gFunMostra(rsQuery, "Codprd", ""), 1, Len(gParCodigoFamilia)) & "." & Mid$(gFunMostra(rsQuery, "Codprd", ""), Len(gParCodigoFamilia) + 1, Len(gParCodigoMaterialFormato) - Len(gParCodigoFamilia))
                Else
                    sprPhone.Item(vColCodInt, vRow).Value = gFunMostra(rsQuery, "Codprd", "")
                End If
            End If
        End If

        sprPhone.Item(vColMatDes, vRow).Value = gFunMostra(rsQuery, "DESCRICAO", "")
        sprPhone.Item(vColMatUND, vRow).Value = gFunMostra(rsQuery, "UN", "")
        ' Composite products (FlaCompLock = 1) show the component total computed as Preco_comp in
        ' mSELECT, rounded to 2 places. Other products show Preco_Vend. The pattern takes
        ' gParMatCasaDecVend zeros, so with 2 the pattern is "#,##0.00" and 1234.5 is shown as
        ' 1,234.50, using the current culture's separators.
        If gFunMostra(rsQuery, "FlaCompLock", 0) = 1 Then
            sprPhone.Item(vColVlrUni, vRow).Value = Format(Math.Round(gFunMostra(rsQuery, "Preco_comp", 0), 2), "#,##0." & New String("0", gParMatCasaDecVend))
        Else
            sprPhone.Item(vColVlrUni, vRow).Value = Format(gFunMostra(rsQuery, "Preco_Vend", 0), "#,##0." & New String("0", gParMatCasaDecVend))
        End If
        sprPhone.Item(vColClaFis, vRow).Value = gFunMostra(rsQuery, "CodClasExt", "")
        sprPhone.Item(vColSitTri, vRow).Value = gFunMostra(rsQuery, "SitTrib", "")

        ' A NULL inclusion date leaves the cell empty instead of being formatted.
        If VarType(rsQuery!DT_INC) = vbNull Then
            sprPhone.Item(vColDtaInc, vRow).Value = ""
        Else
            sprPhone.Item(vColDtaInc, vRow).Value = Format(gFunMostra(rsQuery, "DT_INC", ""), "dd/MM/yyyy")
        End If
    End Sub

    ''' <summary>
    ''' Loads one page of at most mNumMaxLinha rows whose sort key is at or after vCodPhone. It
    ''' returns 0 when no row matches, and True converted to Integer when rows were loaded. It keeps
    ''' the function's default 0 when the connection or gSubOpenDynaset fails.
    ''' </summary>
    Public Function mSubPesquisa(ByVal vCodPhone As String) As Integer

        Dim vWhere As String
        Dim vRsTemp As SqlClient.SqlDataReader = Nothing
        Dim vCont As Integer

        Dim Conn As New SqlClient.SqlConnection
        Try
            ' Each call opens its own connection. If it fails to open, the message is shown and
            ' the grid is left as it was.
            Conn = New SqlClient.SqlConnection(gConnectSys)
            Conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        mSELECT = ""
        mSELECT = mSELECT & "SELECT "
        ' INDICE is the key of the current order. It is stored in column 0 and compared by every
        ' paging query. In description order it joins Descricao and CodPrd, so two products with
        ' the same description still have distinct keys.
        If vView = 0 Then
            If gParCodMatInt <> 0 Then
                mSELECT = mSELECT & "   StCadpro.CodInt AS INDICE, "
            Else
                mSELECT = mSELECT & "   StCadpro.CodPrd AS INDICE, "
            End If
        Else
            mSELECT = mSELECT & "   StCadpro.Descricao + StCadpro.CodPrd AS INDICE, "
        End If

        If gParCodMatInt <> 0 Then
            mSELECT = mSELECT & "   StCadpro.CodPrd, "
            mSELECT = mSELECT & "   StCadpro.CodInt, "
        Else
            mSELECT = mSELECT & "   StCadpro.CodPrd, "
        End If


        mSELECT = mSELECT & "   StCadpro.Descricao , "
        mSELECT = mSELECT & "   StCadpro.UN , "


        mSELECT = mSELECT & "   StCadpro.SitTrib, "

        mSELECT = mSELECT & "   StCadpro.ClasFis, "
        mSELECT = mSELECT & "   SysClasFiscal.CodClasExt, "
        mSELECT = mSELECT & "   StCadpro.FlaCompLock , "
        ' For composite products, sums over the non-deleted component rows in stCadProCom: the
        ' component's Preco_Vend less PercDesc percent, times QTDE, each rounded to 2 places.
        ' Preco_Vend 10, PercDesc 5 and QTDE 3 give (10 - 0.5) * 3 = 28.5. The total is NULL for
        ' other products.
        mSELECT = mSELECT & "   CASE "
        mSELECT = mSELECT & "      WHEN COALESCE(StCadpro.FlaCompLock,0) = 1 THEN  "
        mSELECT = mSELECT & "         (SELECT SUM(ROUND((Z.Preco_Vend - (Z.Preco_Vend * Y.PercDesc / 100)) * Y.QTDE,2))  "
        mSELECT = mSELECT & "          FROM stCadProCom Y LEFT JOIN stCadPro Z ON Z.CodPrd = Y.CodMat "
        mSELECT = mSELECT & "          WHERE Y.CodMatOri = StCadpro.CodPrd AND COALESCE(Y.FlaDel, 0) = 0) "
        mSELECT = mSELECT & "      ELSE NULL "
        mSELECT = mSELECT & "   END AS Preco_comp, "
        mSELECT = mSELECT & "   StCadPro.Preco_Vend , "
        mSELECT = mSELECT & "   StCadpro.DT_INC "
        mSELECT = mSELECT & "FROM "
        mSELECT = mSELECT & "   StCadpro "
        ' LEFT JOIN keeps products with no matching fiscal class. Their CodClasExt is NULL.
        mSELECT = mSELECT & "   LEFT JOIN SysClasFiscal "
        mSELECT = mSELECT & "      ON SysClasFiscal.CodClas = StCadpro.ClasFis "
        vWhere = ""
        vWhere = vWhere & "WHERE "
        vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
        ' The start key uses >=, so the page opens at the first key not below the typed text. In
        ' description order, typing "PAR" opens at the first description that sorts at or after
        ' "PAR".
        If Trim(vCodPhone) <> "" Or mCodFam <> "" Then
            If mCodFam <> "" Then
                vWhere = vWhere & " AND StCadpro.CodFam = '" & (mCodFam) & "' "
            End If

            If vView = 0 Then
                If Trim(vCodPhone) <> "" Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & " AND StCadpro.CodInt >= '" & Replace(vCodPhone, "'", "''") & "' "
                    Else
                        vWhere = vWhere & " AND StCadpro.CodPrd >= '" & Replace(vCodPhone, "'", "''") & "' "
                    End If
                End If
            Else
                vWhere = vWhere & " AND StCadpro.Descricao + StCadpro.CodPrd >= '" & Replace(vCodPhone, "'", "''") & "' "
            End If
        End If

        mORDER = ""

        If vView = 0 Then
            mORDER = mORDER & "ORDER BY "
            If gParCodMatInt <> 0 Then
                mORDER = mORDER & "   StCadpro.CodInt ASC "
            Else
                mORDER = mORDER & "   StCadpro.CodPrd ASC "
            End If
        Else
            mORDER = mORDER & "ORDER BY "
            mORDER = mORDER & "   StCadpro.Descricao + "
            mORDER = mORDER & "   StCadpro.CodPrd ASC "

        End If
        ' SET ROWCOUNT limits the batch to one page (17 rows in the example above). The trailing
        ' SET ROWCOUNT 0 lifts the limit again for later statements on the connection.
        vWhere = "SET ROWCOUNT " & Str(mNumMaxLinha) & " " & mSELECT & vWhere & mORDER & " SET ROWCOUNT 0 "
        If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
            ' No matching row clears the grid and returns 0.
            If vRsTemp.Read = False Then
                sprPhone.Rows.Clear()
                vRsTemp.Close()
                mSubPesquisa = 0
                Conn.Close()
                Exit Function
            End If

            ' The grid is rebuilt with exactly mNumMaxLinha blank rows and filled from the top.
            ' Rows past the end of the result keep an empty column 0, which the paging code checks
            ' to detect the end of the list.
            sprPhone.Rows.Clear()
            For vCont = 0 To mNumMaxLinha - 1
                sprPhone.Rows.Insert(vCont, 1)
            Next

            vCont = 0
            ' Do ... Loop While, because the first record was already read by the test above.
            Do
                Call gSubPreencheRow(vRsTemp, vCont)
                vCont = vCont + 1
            Loop While vRsTemp.Read = True
            mSubPesquisa = True
            vRsTemp.Close()
        End If

        Conn.Close()
    End Function

    ''' <summary>
    ''' Changing the order reloads from the start of the list in the new order. The "NaoProcura" tag
    ''' set in Form_Load suppresses this reload while the initial index is assigned.
    ''' </summary>
    Private Sub cboOrdem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOrdem.SelectedIndexChanged
        vView = cboOrdem.SelectedIndex
        If cboOrdem.Tag <> "NaoProcura" Then
            Call mSubPesquisa("")
        End If
    End Sub

    ''' <summary>
    ''' KeyCode uses Windows key codes: 33 PageUp, 38 Up, 34 PageDown, 40 Down, 36 Home, 35 End.
    ''' Other codes match no case and only open and close the connection. Each case appends its own
    ''' WHERE and ORDER BY to mSELECT.
    ''' </summary>
    Private Sub cmdCursor_Click(ByVal KeyCode As Integer)

        Dim vWhere As String
        Dim vRsTemp As SqlClient.SqlDataReader = Nothing
        Dim vNewRow As Integer
        Dim vRow As Integer

        Dim Conn As New SqlClient.SqlConnection
        Try
            Conn = New SqlClient.SqlConnection(gConnectSys)
            Conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        Select Case KeyCode
            Case 33
                ' An empty key in the first row means the grid is blank, so there is no key to
                ' page back from.
                If sprPhone.Item(0, 0).Value = "" Then
                    Conn.Close()
                    Exit Sub
                End If
                vWhere = ""
                ' Previous page: up to a page of rows with keys <= the first row's key, in
                ' descending order, so the nearest rows come first. They fill the grid bottom-up,
                ' leaving it ascending with the old first row at the bottom. With 17 rows and
                ' first key "M", row 16 gets "M" and row 15 the key before it.
                vWhere = vWhere & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "
                vWhere = vWhere & mSELECT & " "
                vWhere = vWhere & "WHERE "
                vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                If mCodFam <> "" Then
                    vWhere = vWhere & "   AND StCadpro.CodFam = '" & (mCodFam) & "' "
                End If
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & "   AND StCadPro.CodInt <= '" & (gFunTrataAspa((sprPhone.Item(0, 0).Value))) & "'  "
                    Else
                        vWhere = vWhere & "   AND StCadPro.CodPrd <= '" & (gFunTrataAspa((sprPhone.Item(0, 0).Value))) & "'  "
                    End If
                Else
                    vWhere = vWhere & "   AND StCadpro.Descricao + StCadpro.CodPrd <= '" & (gFunTrataAspa((sprPhone.Item(0, 0).Value))) & "'  "
                End If
                vWhere = vWhere & "ORDER BY "
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & "   StCadPro.CodInt DESC "
                    Else
                        vWhere = vWhere & "   StCadPro.CodPrd DESC "
                    End If
                Else
                    vWhere = vWhere & "   StCadPro.Descricao + "
                    vWhere = vWhere & "   StCadPro.CodPrd DESC "
                End If
                vWhere = vWhere & "SET ROWCOUNT 0 "
                ' If no row qualifies, the grid is left unchanged.
                If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                    If vRsTemp.Read = True Then
                        sprPhone.Rows.Clear()
                        For vNewRow = 0 To mNumMaxLinha - 1
                            sprPhone.Rows.Insert(vNewRow, 1)
                        Next
                        vNewRow = mNumMaxLinha - 1
                        Do
                            Call gSubPreencheRow(vRsTemp, vNewRow)
                            vNewRow = vNewRow - 1
                        Loop While vRsTemp.Read = True
                    End If
                    vRsTemp.Close()
                End If
            ' Up arrow: only at the top row is one row fetched, the nearest key strictly before
            ' the first one. It is inserted at the top, and the last row is dropped when the grid
            ' would exceed the page size. Below the top row, the cursor just moves up one row.
            Case 38
                vRow = sprPhone.CurrentCell.RowIndex
                If vRow = 0 Then
                    If sprPhone.Item(0, 0).Value = "" Then
                        Conn.Close()
                        Exit Sub
                    End If
                    vWhere = ""
                    vWhere = vWhere & "SET ROWCOUNT 1 "
                    vWhere = vWhere & mSELECT & " "
                    vWhere = vWhere & "WHERE "
                    vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                    If mCodFam <> "" Then
                        vWhere = vWhere & "   AND StCadpro.CodFam = '" & (mCodFam) & "' "
                    End If
                    If vView = 0 Then
                        If gParCodMatInt <> 0 Then
                            vWhere = vWhere & "   AND StCadPro.CodInt  < '" & (gFunTrataAspa((sprPhone.Item(0, 0).Value))) & "'  "
                        Else
                            vWhere = vWhere & "   AND StCadPro.CodPrd  < '" & (gFunTrataAspa((sprPhone.Item(0, 0).Value))) & "'  "
                        End If
                    Else
                        vWhere = vWhere & "   AND StCadpro.Descricao + StCadpro.CodPrd < '" & (gFunTrataAspa((sprPhone.Item(0, 0).Value))) & "'  "
                    End If
                    vWhere = vWhere & "ORDER BY "
                    If vView = 0 Then
                        If gParCodMatInt <> 0 Then
                            vWhere = vWhere & "   StCadPro.CodInt DESC "
                        Else
                            vWhere = vWhere & "   StCadPro.CodPrd DESC "
                        End If
                    Else
                        vWhere = vWhere & "   StCadPro.Descricao + "
                        vWhere = vWhere & "   StCadPro.CodPrd DESC "
                    End If
                    vWhere = vWhere & "SET ROWCOUNT 0 "
                    If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                        If vRsTemp.Read = True Then
                            sprPhone.Rows.Insert(0, 1)
                            Call gSubPreencheRow(vRsTemp, 0)
                            If sprPhone.Rows.Count > mNumMaxLinha Then
                                sprPhone.Rows.RemoveAt(sprPhone.Rows.Count - 1)
                            End If
                            ' Moves the current cell to the newly inserted top row.
                            sprPhone.CurrentCell = sprPhone.Item(1, 0)
                        End If
                        vRsTemp.Close()
                    End If
                Else
                    ' When the grid itself has focus, its own key handling already moves the
                    ' cursor, so the cursor is moved here only for the buttons.
                    If Me.ActiveControl.Name <> "sprPhone" Then
                        sprPhone.CurrentCell = sprPhone.Item(1, vRow - 1)
                    End If
                End If
            ' Next page starts from the last row's key. An empty key there means the grid is
            ' showing the final, partly filled page.
            Case 34
                vRow = sprPhone.Rows.Count - 1
                If sprPhone.Item(0, vRow).Value = "" Then
                    Conn.Close()
                    Exit Sub
                End If
                vWhere = ""
                vWhere = vWhere & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "
                vWhere = vWhere & mSELECT & " "
                vWhere = vWhere & "WHERE "
                vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                If mCodFam <> "" Then
                    vWhere = vWhere & "  AND StCadpro.CodFam = '" & (mCodFam) & "' "
                End If
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & " AND StCadPro.CodInt >= '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                    Else
                        ' >= makes the old last row reappear as the first row of the new page.
                        vWhere = vWhere & " AND StCadPro.CodPrd >= '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                    End If
                Else
                    vWhere = vWhere & " AND StCadpro.Descricao + StCadpro.CodPrd >= '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                End If
                vWhere = vWhere & "ORDER BY "
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & "   StCadPro.CodInt ASC "
                    Else
                        vWhere = vWhere & "   StCadPro.CodPrd ASC "
                    End If
                Else
                    vWhere = vWhere & "   StCadPro.Descricao + "
                    vWhere = vWhere & "   StCadPro.CodPrd ASC "

                End If
                vWhere = vWhere & "SET ROWCOUNT 0 "
                If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                    If vRsTemp.Read = True Then
                        sprPhone.Rows.Clear()
                        For vNewRow = 0 To mNumMaxLinha - 1
                            sprPhone.Rows.Insert(vNewRow, 1)
                        Next
                        vRow = 0
                        Do
                            Call gSubPreencheRow(vRsTemp, vRow)
                            vRow = vRow + 1
                        Loop While vRsTemp.Read = True
                    End If
                    vRsTemp.Close()
                End If
            ' Down arrow: only at the last row is one row fetched, the nearest key strictly after
            ' it. Row 0 is removed and the new row appended, so the row count stays the same.
            ' Elsewhere the cursor moves down one row.
            Case 40
                vRow = sprPhone.SelectedCells(0).RowIndex
                If vRow = sprPhone.Rows.Count - 1 Then
                    If sprPhone.Item(0, vRow).Value = "" Then
                        Conn.Close()
                        Exit Sub
                    End If
                    vWhere = ""
                    vWhere = vWhere & "SET ROWCOUNT 1 "
                    vWhere = vWhere & mSELECT & " "
                    vWhere = vWhere & "WHERE "
                    vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                    If mCodFam <> "" Then
                        vWhere = vWhere & "  AND StCadpro.CodFam = '" & (mCodFam) & "' "
                    End If
                    If vView = 0 Then
                        If gParCodMatInt <> 0 Then
                            vWhere = vWhere & " AND StCadPro.CodInt > '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                        Else
                            vWhere = vWhere & " AND StCadPro.CodPrd > '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                        End If
                    Else
                        vWhere = vWhere & " AND StCadpro.Descricao + StCadpro.CodPrd > '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                    End If
                    vWhere = vWhere & "ORDER BY "
                    If vView = 0 Then
                        If gParCodMatInt <> 0 Then
                            vWhere = vWhere & "   StCadPro.CodInt ASC "
                        Else
                            vWhere = vWhere & "   StCadPro.CodPrd ASC "
                        End If
                    Else
                        vWhere = vWhere & "   StCadPro.Descricao + "
                        vWhere = vWhere & "   StCadPro.CodPrd ASC "

                    End If
                    vWhere = vWhere & "SET ROWCOUNT 0 "
                    If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                        If vRsTemp.Read = True Then
                            sprPhone.Rows.RemoveAt(0)
                            sprPhone.Rows.Add("")
                            Call gSubPreencheRow(vRsTemp, sprPhone.Rows.Count - 1)
                            sprPhone.CurrentCell = sprPhone.Item(1, sprPhone.Rows.Count - 1)
                        End If
                        vRsTemp.Close()
                    End If
                Else
                    If Me.ActiveControl.Name <> "sprPhone" Then
                        sprPhone.CurrentCell = sprPhone.Item(1, vRow + 1)
                    End If

                End If
            ' Home: the first page with no key condition, in ascending order, filled top-down.
            Case 36
                vWhere = ""
                vWhere = vWhere & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "
                vWhere = vWhere & mSELECT & " "
                vWhere = vWhere & "WHERE "
                vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                If mCodFam <> "" Then
                    vWhere = vWhere & " AND StCadpro.CodFam = '" & (mCodFam) & "' "
                End If
                vWhere = vWhere & "ORDER BY "
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & "   StCadPro.CodInt ASC "
                    Else
                        vWhere = vWhere & "   StCadPro.CodPrd ASC "
                    End If
                Else
                    vWhere = vWhere & "   StCadPro.Descricao + "
                    vWhere = vWhere & "   StCadPro.CodPrd ASC "

                End If
                vWhere = vWhere & "SET ROWCOUNT 0 "
                If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                    vNewRow = 0
                    If vRsTemp.Read = True Then
                        sprPhone.Rows.Clear()
                        For vRow = 0 To mNumMaxLinha - 1
                            sprPhone.Rows.Insert(vRow, 1)
                        Next
                        Do
                            Call gSubPreencheRow(vRsTemp, vNewRow)
                            vNewRow = vNewRow + 1
                        Loop While vRsTemp.Read = True
                        If sprPhone.Rows.Count < mNumMaxLinha Then
                            sprPhone.Rows.Insert(sprPhone.Rows.Count, mNumMaxLinha - sprPhone.Rows.Count)
                        End If
                    End If

                    vRsTemp.Close()
                End If
            ' End: the last page, fetched in descending order and filled bottom-up, so the highest
            ' key lands in the last grid row.
            Case 35
                vWhere = ""
                vWhere = vWhere & "SET ROWCOUNT " & Str(mNumMaxLinha) & " "
                vWhere = vWhere & mSELECT & " "
                vWhere = vWhere & "WHERE "
                vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                If mCodFam <> "" Then
                    vWhere = vWhere & " AND StCadpro.CodFam = '" & (mCodFam) & "' "
                End If
                vWhere = vWhere & "ORDER BY "
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & "   StCadPro.CodInt DESC "
                    Else
                        vWhere = vWhere & "   StCadPro.CodPrd DESC "
                    End If
                Else
                    vWhere = vWhere & "   StCadPro.Descricao + "
                    vWhere = vWhere & "   StCadPro.CodPrd DESC "

                End If
                vWhere = vWhere & "SET ROWCOUNT 0 "
                If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                    If vRsTemp.Read = True Then
                        sprPhone.Rows.Clear()
                        For vNewRow = 0 To mNumMaxLinha - 1
                            sprPhone.Rows.Insert(vNewRow, 1)
                        Next
                        vNewRow = mNumMaxLinha - 1
                        Do
                            Call gSubPreencheRow(vRsTemp, vNewRow)
                            vNewRow = vNewRow - 1
                        Loop While vRsTemp.Read = True
                    End If
                    vRsTemp.Close()
                End If
        End Select
        Conn.Close()
    End Sub

    ''' <summary>
    ''' Reloads from the start of the list in the current order.
    ''' </summary>
    Private Sub cmdRefaz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefaz.Click
        Call mSubPesquisa("")
    End Sub

    Private Sub cmdFim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFim.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking a row does the same as the edit button.
    ''' </summary>
    Private Sub sprPhone_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles sprPhone.CellDoubleClick
        cmdEdita_Click(cmdEdita, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Grid keystrokes are handed to cmdCursor_Click by key code for paging.
    ''' </summary>
    Private Sub sprPhone_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sprPhone.KeyDown
        cmdCursor_Click(e.KeyCode)
    End Sub

    ''' <summary>
    ''' Page size is computed before any search. Form_Load runs no search itself.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vRsTemp As SqlClient.SqlDataReader = Nothing

        mNumMaxLinha = Int((sprPhone.Height - sprPhone.ColumnHeadersHeight) / sprPhone.RowTemplate.Height)
        mLogon = False

        ' The tag stops cboOrdem_SelectedIndexChanged from searching while the default order is
        ' set.
        cboOrdem.Tag = "NaoProcura"
        cboOrdem.SelectedIndex = 0
        cboOrdem.Tag = ""

        ' When gParFilialCentral is 2, adding is disabled, and cmdEdita_Click hides the save
        ' buttons of the product form.
        If gParFilialCentral = 2 Then
            cmdAdic.Enabled = False
        End If

        ' Permission codes decide the buttons: MATINC shows add, MATEXC shows delete, and MATALT
        ' chooses between an editable form and read-only "Consulta". In the read-only case Tag "1"
        ' is set, which cmdEdita_Click reads.
        If gFunPegaHabilitacao("MATINC", 0) = True Then
            cmdAdic.Visible = True
        Else
            cmdAdic.Visible = False
        End If

        If gFunPegaHabilitacao("MATEXC", 0) = True Then
            cmdApaga.Visible = True
        Else
            cmdApaga.Visible = False
        End If

        If gFunPegaHabilitacao("MATALT", 0) = True Then
            cmdEdita.Text = "Alt&erar"
            cmdEdita.Tag = ""
        Else
            cmdEdita.Text = "Consulta"
            cmdEdita.Tag = "1"
        End If
    End Sub

    ''' <summary>
    ''' Widths of 800 or more stretch the grid and keep pnlScroll at the right edge. Heights of 300
    ''' or more recompute the page size, reload only when it changed, then snap the grid height to
    ''' whole rows.
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim vSprCodigo As String
        pnlScroll.Visible = True
        If Me.Width >= 800 Then
            sprPhone.Width = Me.ClientSize.Width - pnlScroll.Width
            pnlScroll.Left = Me.ClientSize.Width - pnlScroll.Width
            gSubResizeSpread(sprPhone, sprPhone.Width)
        End If

        If Me.Height >= 300 Then
            sprPhone.Height = Me.ClientSize.Height - sprPhone.Top - pnlComando.Height
            If mNumMaxLinha <> Int((sprPhone.Height - sprPhone.ColumnHeadersHeight) / sprPhone.RowTemplate.Height) Then
                mNumMaxLinha = Int((sprPhone.Height - sprPhone.ColumnHeadersHeight) / sprPhone.RowTemplate.Height)

                If sprPhone.Rows.Count > 0 Then
                    ' Column 0 holds the INDICE of the current order, so reloading from it keeps
                    ' the same first product at the top.
                    vSprCodigo = (sprPhone.Item(0, 0).Value)
                Else
                    vSprCodigo = ""
                End If

                Call mSubPesquisa(vSprCodigo)

            End If

            ' The height becomes an exact multiple of the row height plus the header, so no
            ' partial row shows. For example, 17 * 22 + 23 = 397.
            sprPhone.Height = sprPhone.RowTemplate.Height * mNumMaxLinha + sprPhone.ColumnHeadersHeight
            pnlScroll.Height = sprPhone.Height

        End If

    End Sub

    Private Sub txtShortName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtShortName.TextChanged
        Dim vRsTemp As SqlClient.SqlDataReader = Nothing

        ' Each text change repositions the list at the typed text. Focus returns to the text box
        ' so typing can continue after the reload.
        If txtShortName.Tag <> "NaoProcura" Then
            Call mSubPesquisa(txtShortName.Text)
            txtShortName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The six cursor buttons share this handler. Each button's Tag is parsed with Val into the key
    ''' code for cmdCursor_Click, and a non-numeric Tag gives 0, which matches no case.
    ''' </summary>
    Private Sub cmdCursor_4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCursor_0.Click, cmdCursor_1.Click, cmdCursor_2.Click, cmdCursor_3.Click, cmdCursor_4.Click, cmdCursor_5.Click
        cmdCursor_Click(Val(sender.tag))
    End Sub

    Private Sub cmdAdic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdic.Click

        ' Adding is only offered when vMode is 0. The product form opens modally in add mode.
        If vMode = 0 Then

            frmMATCadProduto.mnChamadoPeloSpread = True
            frmMATCadProduto.mnAddRec = True

            Call frmMATCadProduto.gSubLimpaTela()
            frmMATCadProduto.mnModoAdd = True
            frmMATCadProduto.cmdSalvaSai.Text = "Sal&va e Inclui"
            frmMATCadProduto.ShowDialog()
            ' Unless the dialog was cancelled, the list reloads starting at the new product's key
            ' in the current order.
            If frmMATCadProduto.mnCancel = False Then
                Call mSubPesquisa(mFunIndiceProduto(frmMATCadProduto.msCodPrd))
            End If
            frmMATCadProduto.mnModoAdd = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the INDICE of product vCodPrd in the current order, so a reload can start at that
    ''' product. It returns vCodPrd unchanged when the connection fails, no row is found, or the
    ''' query throws.
    ''' </summary>
    Private Function mFunIndiceProduto(ByVal vCodPrd As String) As String
        Dim vCmd As SqlClient.SqlCommand
        Dim vRsTemp As SqlClient.SqlDataReader
        Dim vSql As String

        mFunIndiceProduto = vCodPrd
        Dim Conn As New SqlClient.SqlConnection
        Try
            Conn = New SqlClient.SqlConnection(gConnectSys)
            Conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        ' The key the list is sorted by in the current order (the same INDICE as mSELECT), so the
        ' reload starts at the product just added.
        vSql = "SELECT "
        If vView <> 0 Then
            vSql = vSql & "StCadpro.Descricao + StCadpro.CodPrd AS INDICE "
        ElseIf gParCodMatInt <> 0 Then
            vSql = vSql & "StCadpro.CodInt AS INDICE "
        Else
            vSql = vSql & "StCadpro.CodPrd AS INDICE "
        End If
        vSql = vSql & "FROM StCadpro WHERE StCadpro.CodPrd = @CodPrd "
        Try
            vCmd = New SqlClient.SqlCommand(vSql, Conn)
            ' The code is passed as a parameter, trimmed of surrounding spaces.
            vCmd.Parameters.AddWithValue("@CodPrd", Trim(vCodPrd))
            vRsTemp = vCmd.ExecuteReader()
            If vRsTemp.Read = True Then
                mFunIndiceProduto = gFunMostra(vRsTemp, "INDICE", "")
            End If
            vRsTemp.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Conn.Close()
    End Function

    ''' <summary>
    ''' Opens the selected row's product in the product form, editable or read-only, then reloads
    ''' the list positioned at that product.
    ''' </summary>
    Private Sub cmdEdita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdita.Click
        Dim vSprCodigo As String
        Dim vCodigoMaterial As String
        Dim vWhere As String
        Dim vRsTemp As SqlClient.SqlDataReader = Nothing
        Dim vRow As Integer

        vRow = sprPhone.CurrentCell.RowIndex

        Dim Conn As New SqlClient.SqlConnection
        Try
            Conn = New SqlClient.SqlConnection(gConnectSys)
            Conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' CodPrd comes from column 8. Column 1 holds the raw CodInt only when gParCodMatInt is
        ' nonzero, as written by gSubPreencheRow, which is why it is read only in that case.
        vSprCodigo = (sprPhone.Item(Me.vColCodPrd, vRow).Value)
        If gParCodMatInt <> 0 Then
            vCodigoMaterial = sprPhone.Item(Me.vColCodInt, vRow).Value
        End If

        ' A blank row (empty CodPrd) does nothing. The reload below runs for any non-blank row,
        ' even when vMode is not 0 and no dialog was shown.
        If vSprCodigo <> "" Then
            If vMode = 0 Then
                ' Tag "1", set by Form_Load without MATALT permission, opens the form with its
                ' fields disabled.
                If cmdEdita.Tag = "1" Then
                    Call frmMATCadProduto.mSubHabTela(False)
                Else
                    Call frmMATCadProduto.mSubHabTela(True)
                End If

                frmMATCadProduto.mnChamadoPeloSpread = True
                frmMATCadProduto.mnAddRec = False
                Call frmMATCadProduto.gSubMostraTela(vSprCodigo)

                ' When gParFilialCentral is 2, both save buttons are hidden, so the form can only
                ' be viewed.
                If gParFilialCentral = 2 Then
                    frmMATCadProduto.cmdSalvaSai.Visible = False
                    frmMATCadProduto.cmdOk.Visible = False
                Else
                    frmMATCadProduto.cmdSalvaSai.Text = "Sal&var e sair"
                End If

                frmMATCadProduto.ShowDialog()
            End If
            ' In code order, the code itself is the start key. In description order, the key is
            ' read again from the database, because the description may have changed during the
            ' edit.
            If vView = 0 Then
                If gParCodMatInt <> 0 Then
                    Call mSubPesquisa(vCodigoMaterial)
                Else
                    Call mSubPesquisa(vSprCodigo)
                End If
            Else
                vWhere = ""
                vWhere = vWhere & "SELECT "
                vWhere = vWhere & "   StCadpro.Descricao + StCadpro.CodPrd AS INDICE "
                vWhere = vWhere & "FROM "
                vWhere = vWhere & "   StCadpro "
                vWhere = vWhere & "WHERE "
                vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                vWhere = vWhere & "   AND stCadpro.CodPrd = '" & Replace(Trim(vSprCodigo), "'", "''") & "' "
                If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                    If vRsTemp.Read = True Then
                        vCodigoMaterial = gFunMostra(vRsTemp, "INDICE", "")
                        vRsTemp.Close()
                        Call mSubPesquisa(vCodigoMaterial)
                    Else
                        vRsTemp.Close()
                    End If
                End If
            End If
        End If
        Conn.Close()
    End Sub

#Region "Desenha Paineis"
    ''' <summary>
    ''' Fills the command panel with a vertical two-colour gradient on each paint. The brush is
    ''' disposed after use.
    ''' </summary>
    Private Sub pnlComando_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim vControl As Control = CType(sender, Control)
        Dim rect As New Rectangle(0, 0, vControl.Width, vControl.Height)
        Dim br As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.FromArgb(254, 251, 226), Color.FromArgb(252, 233, 97), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(br, rect)
        br.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' After confirmation, deletes the selected product together with its StTabQtde rows and the
    ''' stCadProCom rows where it is the origin, in one batch. The grid row is then removed and the
    ''' page topped up by one row.
    ''' </summary>
    Private Sub cmdApaga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApaga.Click

        Dim vRow As Integer
        Dim vRsTemp As SqlClient.SqlDataReader = Nothing
        Dim vMessage As Integer
        Dim vWhere As String
        Dim vSprCodigo As String

        vRow = sprPhone.CurrentCell.RowIndex

        Dim Conn As New SqlClient.SqlConnection
        Try
            Conn = New SqlClient.SqlConnection(gConnectSys)
            Conn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        vMessage = MsgBox("Confirma a exclusão", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If vMessage = MsgBoxResult.Yes Then
            vSprCodigo = (sprPhone.Item(Me.vColCodPrd, vRow).Value)

            vWhere = ""
            vWhere = vWhere & "Delete FROM StCadpro WHERE CodPrd = '" & Replace(vSprCodigo, "'", "''") & "' "
            vWhere = vWhere & "Delete FROM StTabQtde WHERE CodPrd = '" & Replace(vSprCodigo, "'", "''") & "' "
            vWhere = vWhere & "Delete FROM StCadProCom WHERE CodMatOri = '" & Replace(vSprCodigo, "'", "''") & "' "

            ' The grid changes and the log is written only when the batch succeeds.
            If gFunExecutaSQL(vWhere, True, "") = True Then
                Call mSubGravaLog("StCadPro", "DEL", "Excluido o produto " + sprPhone.Item(vColMatDes, vRow).Value, vSprCodigo, 0, "", "", "")
                sprPhone.Rows.RemoveAt(vRow)
                ' After RemoveAt, the last row is at RowCount - 1. An empty key there means the
                ' page was not full, so there is nothing after it to fetch.
                vRow = sprPhone.RowCount - 1
                If sprPhone.Item(0, vRow).Value = "" Then
                    Conn.Close()
                    Exit Sub
                End If
                ' Fetches the one row whose key follows the last remaining row, so the grid
                ' returns to mNumMaxLinha rows.
                vWhere = ""
                vWhere = vWhere & "SET ROWCOUNT 1 "
                vWhere = vWhere & mSELECT & " "
                vWhere = vWhere & "WHERE "
                vWhere = vWhere & "   COALESCE(StCadpro.FlaCompLock,0) = " & Str(vMode) & " "
                If mCodFam <> "" Then
                    vWhere = vWhere & " AND StCadpro.CodFam = '" & (mCodFam) & "' "
                End If
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & " AND StCadPro.CodInt > '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                    Else
                        vWhere = vWhere & " AND StCadPro.CodPrd > '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                    End If
                Else
                    vWhere = vWhere & " AND StCadpro.Descricao + StCadpro.CodPrd > '" & (gFunTrataAspa((sprPhone.Item(0, vRow).Value))) & "'  "
                End If
                vWhere = vWhere & "ORDER BY "
                If vView = 0 Then
                    If gParCodMatInt <> 0 Then
                        vWhere = vWhere & "   StCadPro.CodInt ASC "
                    Else
                        vWhere = vWhere & "   StCadPro.CodPrd ASC "
                    End If
                Else
                    vWhere = vWhere & "   StCadPro.Descricao + "
                    vWhere = vWhere & "   StCadPro.CodPrd ASC "

                End If
                vWhere = vWhere & "SET ROWCOUNT 0 "
                If gSubOpenDynaset(Conn, vWhere, vRsTemp, 0) = True Then
                    If vRsTemp.Read = True Then
                        ' A row is appended and filled with the fetched product.
                        sprPhone.Rows.Add("")
                        Call gSubPreencheRow(vRsTemp, sprPhone.Rows.Count - 1)
                    End If
                    vRsTemp.Close()
                    Conn.Close()
                    Exit Sub
                End If
            End If
        End If
        Conn.Close()
    End Sub


End Class
