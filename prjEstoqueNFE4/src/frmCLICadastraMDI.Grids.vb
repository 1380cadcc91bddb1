Imports System.Data.SqlClient
Imports prjEstoqueNFE4.modDBNew

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form


    Public Sub mSubMostraOrcas(ByVal vCodigo As String)
        Dim cn As New SqlConnection
        Dim rsQuery As SqlDataReader = Nothing
        Dim sSql As String

        Dim vRow As Integer
        Try
            ' The connection is opened before anything else; if it fails, the message is shown and
            ' the grid is left as it was.
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As System.Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' A zero mnCodCli means no client is loaded, so the quote grid is emptied and no query is
        ' run.
        If mnCodCli = 0 Then
            sprItensOrc.Rows.Clear()
        Else
            ' mSELECTOrc is a form-level field rebuilt on every call, and it holds only the SELECT
            ' and FROM part. Its first column is the vCondOrca expression aliased INDICE, the same
            ' expression the vCodigo limit is compared against below.
            mSELECTOrc = ""
            mSELECTOrc = mSELECTOrc & "SELECT "
            mSELECTOrc = mSELECTOrc & "   " & vCondOrca & " AS INDICE, "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda.FlaOrc      , "
            mSELECTOrc = mSELECTOrc & "   stMovPedVenda.FlaOrcApro  , "
            mSELECTOrc = mSELECTOrc & "   stMovPedVenda.FlaOrcRecu  , "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda.CodMov      , "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda.DtaEnt      , "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda.CodOrc      , "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda.CodLoj      , "
            mSELECTOrc = mSELECTOrc & "   StMovItemPed.CodMat       , "
            mSELECTOrc = mSELECTOrc & "   StMovItemPed.CodVar       , "
            mSELECTOrc = mSELECTOrc & "   CASE "
            ' Items whose material code equals gParCodigoMaterialNovo take their description and
            ' unit from the item row itself instead of stCadPro, and get a blank CodInt and
            ' DesVar.
            mSELECTOrc = mSELECTOrc & "      WHEN StMovItemPed.CodMat = '" & Trim(gParCodigoMaterialNovo) & "' THEN '' "
            mSELECTOrc = mSELECTOrc & "      ELSE stCadPro.CodInt           "
            mSELECTOrc = mSELECTOrc & "   END AS CodInt             , "
            mSELECTOrc = mSELECTOrc & "   CASE "
            mSELECTOrc = mSELECTOrc & "      WHEN StMovItemPed.CodMat = '" & Trim(gParCodigoMaterialNovo) & "' THEN StMovItemPed.Descricao "
            mSELECTOrc = mSELECTOrc & "      ELSE stCadPro.Descricao           "
            mSELECTOrc = mSELECTOrc & "   END AS Descricao          , "
            mSELECTOrc = mSELECTOrc & "   CASE "
            mSELECTOrc = mSELECTOrc & "      WHEN StMovItemPed.CodMat = '" & Trim(gParCodigoMaterialNovo) & "' THEN '' "
            mSELECTOrc = mSELECTOrc & "      ELSE StTabQtde.DesVar     "
            mSELECTOrc = mSELECTOrc & "   END AS DesVar          , "
            mSELECTOrc = mSELECTOrc & "   CASE "
            mSELECTOrc = mSELECTOrc & "      WHEN StMovItemPed.CodMat = '" & Trim(gParCodigoMaterialNovo) & "' THEN StMovItemPed.UN "
            mSELECTOrc = mSELECTOrc & "      ELSE stCadPro.UN           "
            mSELECTOrc = mSELECTOrc & "   END AS UN          , "
            mSELECTOrc = mSELECTOrc & "   StMovItemPed.Qtde         , "
            mSELECTOrc = mSELECTOrc & "   StMovItemPed.VlrUnit      , "
            mSELECTOrc = mSELECTOrc & "   StMovItemPed.VlrTotal     , "
            mSELECTOrc = mSELECTOrc & "   stMovPedVenda.DtaFec      , "
            mSELECTOrc = mSELECTOrc & "   TabExtend.Descricao       AS DesStatus, "
            mSELECTOrc = mSELECTOrc & "   stMovPedVenda.PerProp     , "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda.SeqReg      , "
            mSELECTOrc = mSELECTOrc & "   SysFuncionario.NomFunc    , "
            mSELECTOrc = mSELECTOrc & "   StContato.Nome            AS NomContato, "
            mSELECTOrc = mSELECTOrc & "   StMovItemPed.SeqOrdDoc      "
            mSELECTOrc = mSELECTOrc & "FROM "
            mSELECTOrc = mSELECTOrc & "   StMovpedVenda "
            ' Every join is LEFT, so a quote header with no matching items, contact, seller or
            ' product still comes back, with NULL in those columns.
            mSELECTOrc = mSELECTOrc & "   LEFT JOIN StContato "
            mSELECTOrc = mSELECTOrc & "     ON StContato.SeqCli = stMovPedVenda.SeqCli AND "
            mSELECTOrc = mSELECTOrc & "        StContato.SeqCon = stMovPedVenda.SeqCon "
            mSELECTOrc = mSELECTOrc & "   LEFT JOIN SysFuncionario  "
            mSELECTOrc = mSELECTOrc & "     ON SysFuncionario.SeqReg = stMovPedVenda.SeqVend  "
            mSELECTOrc = mSELECTOrc & "   LEFT JOIN StMovItemPed "
            ' Items belong to a quote when they are of type 'ORCA' and share company, store and
            ' movement code with the header.
            mSELECTOrc = mSELECTOrc & "     ON StMovItemPed.TipMov = 'ORCA' AND "
            mSELECTOrc = mSELECTOrc & "        StMovItemPed.SeqEmp = StMovpedVenda.SeqEmp AND "
            mSELECTOrc = mSELECTOrc & "        StMovItemPed.CodLoj = StMovpedVenda.CodLoj AND "
            mSELECTOrc = mSELECTOrc & "        StMovItemPed.CodMov = StMovpedVenda.CodMov "
            mSELECTOrc = mSELECTOrc & "   LEFT JOIN stCadPro "
            mSELECTOrc = mSELECTOrc & "      ON stCadPro.CodPrd = StMovItemPed.CodMat "
            mSELECTOrc = mSELECTOrc & "   LEFT JOIN StTabQtde "
            mSELECTOrc = mSELECTOrc & "      ON StTabQtde.SeqEmp =  StMovItemPed.SeqEmp AND "
            mSELECTOrc = mSELECTOrc & "         StTabQtde.SeqLoj =  StMovItemPed.CodLoj AND "
            mSELECTOrc = mSELECTOrc & "         StTabQtde.CodPrd =  StMovItemPed.CodMat AND "
            mSELECTOrc = mSELECTOrc & "         StTabQtde.CodVar =  StMovItemPed.CodVar "
            mSELECTOrc = mSELECTOrc & "   LEFT JOIN TabExtend  "
            mSELECTOrc = mSELECTOrc & "      ON TabExtend.NomCampo  = 'FlaStatVend' AND "
            mSELECTOrc = mSELECTOrc & "         TabExtend.SeqReg    = StMovpedVenda.FlaStatVend "
            sSql = ""
            sSql = sSql & "WHERE "
            ' Without the PEDVDAALL permission, and when the user is none of the three sellers
            ' tagged on the form, only quotes that name the user as SeqVend, SeqVend1 or SeqVend2
            ' are shown. COALESCE turns a NULL seller into 0.
            If gFunPegaHabilitacao("PEDVDAALL", 0) = False Then
                If Val(txtCodVend_0.Tag) <> gnUserID And Val(txtCodVend_1.Tag) <> gnUserID And Val(txtCodVend_2.Tag) <> gnUserID Then
                    sSql = sSql & "   ( "
                    sSql = sSql & "   COALESCE(StMovPedVenda.SeqVend,0) = " & Trim(CStr(gnUserID)) & " OR "
                    sSql = sSql & "   COALESCE(StMovPedVenda.SeqVend1,0) = " & Trim(CStr(gnUserID)) & " OR "
                    sSql = sSql & "   COALESCE(StMovPedVenda.SeqVend2,0) = " & Trim(CStr(gnUserID))
                    sSql = sSql & "   ) AND "
                End If
            End If

            ' The saved quote filter is pasted in as written when filter button 2 is checked. The
            ' next condition follows it with no connector, so the filter text must end with its
            ' own AND.
            If gsFiltroOrc <> "" And BtnFiltro_2.Checked Then
                sSql = sSql & "   " & gsFiltroOrc & " "
            End If
            ' Only headers with FlaOrc 1 or 2 are listed.
            sSql = sSql & "   (StMovpedVenda.FlaOrc = 1 OR StMovpedVenda.FlaOrc = 2) AND "
            ' A nonzero contact tag in txtContatoPes narrows the list to that contact. Zero or
            ' blank means all contacts.
            If Val(txtContatoPes.Tag) <> 0 Then
                sSql = sSql & "     stMovPedVenda.SeqCon = '" & Str(Val(txtContatoPes.Tag)) & "' AND "
            End If

            ' The client condition is the last required clause and has no trailing AND, so every
            ' optional clause after it starts with AND.
            sSql = sSql & "         StMovpedVenda.SeqCli = " & Trim(CStr(mnCodCli)) & " "
            ' A non-blank vCodigo keeps only rows whose INDICE is at or below it, with single
            ' quotes doubled. Together with vOrderAscOrca this lets a caller list from a given
            ' key.
            If Trim(vCodigo) <> "" Then
                sSql = sSql & "   AND " & vCondOrca & " <= '" & Replace(vCodigo, "'", "''") & "' "
            End If
            ' Without the PEDVDADEP permission, only quotes of the user's department gnIdeDep are
            ' kept. A NULL department counts as 0.
            If gFunPegaHabilitacao("PEDVDADEP", 0) = False Then
                sSql = sSql & "   AND COALESCE(StMovpedVenda.IdeDep,0) = " & Trim(CStr(gnIdeDep)) & " "
            End If


            mORDEROrc = ""
            mORDEROrc = mORDEROrc & "ORDER BY "
            mORDEROrc = mORDEROrc & "   " & vOrderAscOrca & " "

            ' SET ROWCOUNT caps the batch at mNumMaxLinOrc rows, and the trailing SET ROWCOUNT 0
            ' lifts the cap again on this connection. For example, 50 gives "SET ROWCOUNT  50
            ' SELECT ... ORDER BY ... SET ROWCOUNT 0", because Str puts a leading space before
            ' positive numbers.
            sSql = "SET ROWCOUNT " & Str(mNumMaxLinOrc) & " " & mSELECTOrc & sSql & mORDEROrc & " SET ROWCOUNT 0 "

            ' If gSubOpenDynaset reports failure, the grid keeps its current rows and control
            ' falls through to close the connection.
            If gSubOpenDynaset(cn, sSql, rsQuery, 0) Then
                ' An empty result clears the grid and leaves early, closing the reader and the
                ' connection itself.
                If Not (rsQuery.Read) Then
                    sprItensOrc.Rows.Clear()
                    rsQuery.Close()
                    cn.Close()
                    Exit Sub
                Else
                    sprItensOrc.Rows.Clear()
                    ' mNumMaxLinha blank rows are inserted first, so gSubMostraLinhaOrc can write
                    ' into existing rows by index starting at 0.
                    For vRow = 0 To mNumMaxLinha - 1
                        sprItensOrc.Rows.Insert(vRow, 1)
                    Next
                    vRow = 0
                    ' A bottom-tested loop is used because the Read in the test above has already
                    ' moved to the first record.
                    Do
                        gSubMostraLinhaOrc(rsQuery, vRow)
                        vRow = vRow + 1
                    Loop While rsQuery.Read
                    rsQuery.Close()
                End If
            End If
        End If
        ' Both the zero-client branch and the filled branch close the connection here.
        cn.Close()
    End Sub

    ''' <summary>
    ''' Loads up to 100 of the client's 'CLI' events into sprEvento, ordered by vOrderAsc(0). When
    ''' the cap is hit, it adds a "Carregar mais" row holding the last INDICE. It returns 0 if the
    ''' connection fails. Otherwise it assigns True, which VB converts to -1 as an Integer.
    ''' </summary>
    Public Function mSubMostraEvento(ByVal vCodPhone As String) As Integer
        Dim cn As New SqlConnection
        Dim rsQuery As SqlDataReader = Nothing
        Dim sSql As String
        Dim vRow As Integer
        Dim vPesIndiceAnt As String
        Dim vPesQtderegAnt As Integer
        Try
            cn = New SqlConnection(gConnectSys)
            cn.Open()
        Catch ex As System.Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ' With no client loaded the event grid is emptied and no query runs.
        If mnCodCli = 0 Then
            sprEvento.Rows.Clear()
        Else
            mSELECT = ""
            mSELECT = mSELECT & "SELECT "
            ' The vCondicao(0) expression is selected as INDICE. It is the key that vCodPhone is
            ' compared with and that the continuation row stores.
            mSELECT = mSELECT & "   " & vCondicao(0) & " AS INDICE, "
            mSELECT = mSELECT & "   EveEvento.CodEveAnt, "
            mSELECT = mSELECT & "   EveEvento.FlaAbe, "
            mSELECT = mSELECT & "   EveEvento.FlaFec, "
            mSELECT = mSELECT & "   EveEvento.SeqReg, "
            mSELECT = mSELECT & "   EveEvento.NomArq, "
            mSELECT = mSELECT & "   EveEvento.Data, "
            mSELECT = mSELECT & "   EveEvento.CodPri, "
            ' The server's current time comes back with every row as DataAtu.
            mSELECT = mSELECT & "   getdate() AS DataAtu , "
            mSELECT = mSELECT & "   EveEvento.DtaEve, "
            mSELECT = mSELECT & "   EveEvento.DtaRet, "
            mSELECT = mSELECT & "   EveEvento.Obs, "
            mSELECT = mSELECT & "   SysFuncionario.NomFunc, "
            mSELECT = mSELECT & "   StContato.Nome, "
            mSELECT = mSELECT & "   StContato.Telefone, "
            mSELECT = mSELECT & "   EveClasse.DesCla, "
            mSELECT = mSELECT & "   EveTipo.DesTip "
            mSELECT = mSELECT & "FROM "
            mSELECT = mSELECT & "   EveEvento "
            mSELECT = mSELECT & "   LEFT JOIN StContato "
            mSELECT = mSELECT & "      ON StContato.SeqCli = EveEvento.CodMov AND "
            mSELECT = mSELECT & "         StContato.SeqCon = EveEvento.CodSol  "
            mSELECT = mSELECT & "   LEFT JOIN EveClasse "
            mSELECT = mSELECT & "      ON EveClasse.SeqReg = EveEvento.TipAte "
            mSELECT = mSELECT & "   LEFT JOIN EveTipo "
            mSELECT = mSELECT & "      ON EveTipo.SeqReg   = EveEvento.CodEve "
            mSELECT = mSELECT & "   LEFT JOIN SysFuncionario AS FuncRet "
            mSELECT = mSELECT & "      ON FuncRet.SeqReg  = EveEvento.CodUsuRet "
            mSELECT = mSELECT & "   LEFT JOIN SysFuncionario AS FuncFec "
            mSELECT = mSELECT & "      ON FuncFec.SeqReg  = EveEvento.CodUsuFec "
            mSELECT = mSELECT & "   LEFT JOIN SysFuncionario  "
            mSELECT = mSELECT & "      ON SysFuncionario.SeqReg  = EveEvento.UserID "
            sSql = ""

            Dim vPri As Boolean = False
            sSql = sSql & "WHERE "

            ' The saved event filter is inserted verbatim when filter button 1 is checked, and it
            ' must end with a connector.
            If gsFiltroEve <> "" And BtnFiltro_1.Checked Then
                sSql = sSql & "   " & gsFiltroEve & " "
            End If

            ' Mode 1 shows events whose user belongs to department gnIdeDep, or all events when
            ' gnIdeDep is 0, because then the comparison 0 = ' 0' is true. Mode 2 does the same
            ' for events the current user added or owns. Any other value adds no restriction.
            If gnFlaEveCli = 1 Then
                sSql = sSql & "   ( "
                sSql = sSql & "      SysFuncionario.IdeDep = '" & Str(gnIdeDep) & "' OR "
                sSql = sSql & "      0 = '" & Str(gnIdeDep) & "' "
                sSql = sSql & "   ) AND "
            ElseIf gnFlaEveCli = 2 Then
                sSql = sSql & "   ( "
                sSql = sSql & "      EveEvento.UserIDAdd = " & Str(gnUserID) & " OR "
                sSql = sSql & "      EveEvento.UserID    = " & Str(gnUserID) & " OR "
                sSql = sSql & "      0 = '" & Str(gnUserID) & "' "
                sSql = sSql & "   ) AND "
            End If
            ' Events are always limited to movement type 'CLI' for the current client, optionally
            ' to one contact from txtContatoPes.
            sSql = sSql & "   EveEvento.TipMov = 'CLI' AND "
            sSql = sSql & "   EveEvento.CodMov = '" & Str(mnCodCli) & "' AND "
            If Val(txtContatoPes.Tag) <> 0 Then
                sSql = sSql & "   EveEvento.CodSol = '" & Str(Val(txtContatoPes.Tag)) & "' AND "
            End If

            ' A nonzero mnCodPro limits events to that product and to the product type mnTipPro. A
            ' NULL type is compared as an empty string.
            If mnCodPro <> 0 Then
                sSql = sSql & "   ( "
                sSql = sSql & "      EveEvento.CodPro = '" & Str(mnCodPro) & "' AND "
                sSql = sSql & "      COALESCE(EveEvento.TipPro,'') = '" & Replace(mnTipPro, "'", "''") & "' "
                sSql = sSql & "   ) AND "
            End If

            If Trim(vCodPhone) <> "" Then

                ' A non-blank vCodPhone keeps only events whose INDICE is at or below it, with
                ' quotes doubled.
                sSql = sSql & "   " & vCondicao(0) & " <= '" & Replace(vCodPhone, "'", "''") & "' AND "
            End If
            ' Every clause above ends with "AND ", and the client clause always adds one, so the
            ' last four characters are cut. For example, "... = ' 12' AND " becomes "... = ' 12'
            ' ".
            sSql = Mid(sSql, 1, Len(sSql) - 4)

            mORDER = ""
            mORDER = mORDER & "ORDER BY "
            mORDER = mORDER & "   " & vOrderAsc(0) & " "

            ' The page size is fixed at 100 here, and the batch resets ROWCOUNT to 0 at the end.
            sSql = "SET ROWCOUNT " & 100 & " " & mSELECT & sSql & mORDER & " SET ROWCOUNT 0 "
            ' The grid is cleared before the query, so a failed open leaves it empty, unlike
            ' mSubMostraOrcas.
            sprEvento.Rows.Clear()
            If gSubOpenDynaset(cn, sSql, rsQuery, 0) Then
                vPesIndiceAnt = ""
                vPesQtderegAnt = 0
                ' Each record appends one grid row, and its index is passed to gSubMostraLinha.
                ' The loop also tracks the INDICE of the latest row and how many rows were read.
                Do While rsQuery.Read
                    sprEvento.RowCount = sprEvento.RowCount + 1
                    vRow = sprEvento.RowCount - 1
                    gSubMostraLinha(rsQuery, vRow)
                    vPesIndiceAnt = CStr(gFunMostra(rsQuery, "Indice", ""))
                    vPesQtderegAnt = vPesQtderegAnt + 1
                Loop
                rsQuery.Close()
                ' Reading exactly 100 rows with a non-blank last key suggests more may exist. A
                ' marker row is added with that key in column 0, blank images in columns 1 and 2,
                ' and the "load more" text in column 4.
                If vPesIndiceAnt <> "" And vPesQtderegAnt = 100 Then
                    sprEvento.RowCount = sprEvento.RowCount + 1
                    vRow = sprEvento.RowCount - 1
                    sprEvento.Item(0, vRow).Value = vPesIndiceAnt
                    sprEvento.Item(1, vRow).Value = My.Resources.null_img
                    sprEvento.Item(2, vRow).Value = My.Resources.null_img
                    sprEvento.Item(4, vRow).Value = "Carregar mais......"
                End If
            End If
        End If

        ' The return value is assigned before the connection is closed, so a successful load
        ' reports -1.
        mSubMostraEvento = True
        cn.Close()
    End Function


    ''' <summary>
    ''' Builds the contact grid's columns: a hidden column 0 for the contact key, then one column
    ''' per vColContato entry from 0 to UBound - 1. For example, UBound = 3 gives Col_1 to Col_3
    ''' with headers from entries 0 to 2.
    ''' </summary>
    Public Sub gSubMontaGridCont()
        Dim vCol As Integer
        sprContato.Columns.Clear()
        sprContato.Columns.Add("Col_0", "")
        sprContato.Columns(0).Visible = False
        For vCol = 0 To UBound(vColContato) - 1
            sprContato.Columns.Add("Col_" & Trim(CStr(vCol + 1)), "")
            sprContato.Columns(vCol + 1).HeaderText = vColContato(vCol).Nome
            ' Wrapping lets the multi-line phone cells built in gSubMostraLinhaCont show every
            ' line.
            sprContato.Columns(vCol + 1).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Next
    End Sub

    ''' <summary>
    ''' Fills an existing row vRow of sprContato from the current reader record, following the
    ''' layout from gSubMontaGridCont. Column 0 gets SeqCon and column 1 gets Nome before the loop;
    ''' the loop may then overwrite column 1 through vColContato(0).
    ''' </summary>
    Public Sub gSubMostraLinhaCont(ByVal rsQuery As SqlClient.SqlDataReader, ByVal vRow As Integer)
        Dim vCol As Integer
        Dim vValor As String
        sprContato.Item(0, vRow).Value = gFunMostra(rsQuery, "SeqCon", 0)
        sprContato.Item(1, vRow).Value = gFunMostra(rsQuery, "Nome", "")
        For vCol = 0 To UBound(vColContato) - 1
            Dim vColuna As Integer = vCol + 1
            ' An entry with a blank Campo leaves its cell untouched.
            If Trim(vColContato(vCol).Campo) <> "" Then
                ' A Telefone column, matched without regard to case, joins the non-blank Telefone
                ' through Telefone5 values into one cell, one number per line.
                If UCase(vColContato(vCol).Campo) = UCase("Telefone") Then
                    vValor = ""
                    If Trim(gFunMostra(rsQuery, "Telefone", "")) <> "" Then
                        vValor = vValor + gFunMostra(rsQuery, "Telefone", "") + Chr(13) + Chr(10)
                    End If
                    If Trim(gFunMostra(rsQuery, "Telefone1", "")) <> "" Then
                        vValor = vValor + gFunMostra(rsQuery, "Telefone1", "") + Chr(13) + Chr(10)
                    End If
                    If Trim(gFunMostra(rsQuery, "Telefone2", "")) <> "" Then
                        vValor = vValor + gFunMostra(rsQuery, "Telefone2", "") + Chr(13) + Chr(10)
                    End If
                    If Trim(gFunMostra(rsQuery, "Telefone3", "")) <> "" Then
                        vValor = vValor + gFunMostra(rsQuery, "Telefone3", "") + Chr(13) + Chr(10)
                    End If
                    If Trim(gFunMostra(rsQuery, "Telefone4", "")) <> "" Then
                        vValor = vValor + gFunMostra(rsQuery, "Telefone4", "") + Chr(13) + Chr(10)
                    End If
                    If Trim(gFunMostra(rsQuery, "Telefone5", "")) <> "" Then
                        vValor = vValor + gFunMostra(rsQuery, "Telefone5", "") + Chr(13) + Chr(10)
                    End If

                    ' The trailing CR+LF is cut. For example, "111" and "222" become "111", CR+LF,
                    ' "222". When no phone is set, the cell gets an empty string.
                    If Len(vValor) >= 2 Then
                        vValor = Mid(vValor, 1, Len(vValor) - 2)
                    End If
                    sprContato.Item(vColuna, vRow).Value = vValor
                Else
                    ' When a Formato is given, the field is passed through Format. Any error from
                    ' reading or formatting is swallowed, and the cell keeps its previous value.
                    If vColContato(vCol).Formato <> "" Then
                        Try
                            sprContato.Item(vColuna, vRow).Value = Format(gFunMostra(rsQuery, vColContato(vCol).Campo, ""), vColContato(vCol).Formato)
                        Catch ex As Exception

                        End Try
                    Else
                        Try
                            sprContato.Item(vColuna, vRow).Value = gFunMostra(rsQuery, vColContato(vCol).Campo, "")
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If

        Next

    End Sub

    Public Sub gSubMostraLinha(ByVal rsQuery As SqlClient.SqlDataReader, ByVal vRow As Integer)
    End Sub

    ''' <summary>
    ''' Switches the form between edit mode (vHab True) and browse mode. Edit mode shows only OK and
    ''' Cancel; browse mode shows navigation, filter and record buttons. The same flag is passed to
    ''' EXT_HabilitaCampo and mSubHabilitaCadCliente.
    ''' </summary>
    Public Sub mSubHabTela(ByVal vHab As Boolean)
        cmdOk.Visible = vHab
        cmdCancela.Visible = vHab
        cmdSaidaMat.Visible = Not vHab
        cmdConsulta.Visible = Not vHab
        cmdEditaFiltro.Visible = Not vHab
        cmdCancProc.Visible = Not vHab
        VScroll1.Visible = Not vHab
        cmdCursor_0.Visible = Not vHab
        cmdCursor_1.Visible = Not vHab
        cmdCursor_2.Visible = Not vHab
        cmdCursor_3.Visible = Not vHab
        pnlFiltro.Visible = Not vHab
        cmdExcluir.Visible = Not vHab
        cmdAltera.Visible = Not vHab
        cmdAdiciona.Visible = Not vHab
        cmdImprime.Visible = Not vHab
        cmdSair.Visible = Not vHab
        cmdRecalc.Visible = Not vHab
        EXT_HabilitaCampo(vHab)
        mSubHabilitaCadCliente(vHab)
        ' In browse mode with no client filter set, the scroll bar is hidden again after the line
        ' above showed it.
        If gsFiltroCli = "" And vHab = False Then
            VScroll1.Visible = False
        End If
    End Sub

End Class
