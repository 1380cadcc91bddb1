Imports System.Data.SqlClient

Module modImprime
    Public gFiltroImp() As gTyFiltro, gQtdFiltro As Int32
    ''' <summary>
    ''' gVariavelFix keeps values across script runs: confirmed filter answers are copied here and
    ''' read back to prefill the next dialog. Its top slot is always left empty, so the entries in
    ''' use are 0 to UBound-1, and the initial single slot means zero entries.
    ''' </summary>
    Public gVariavelFix(0) As gTyVariavel
    ''' <summary>
    ''' Number of entries in use in gVariavel. Every writer keeps UBound(gVariavel) equal to
    ''' gUltPar, so indices 0 to gUltPar-1 hold variables and the top slot stays spare.
    ''' </summary>
    Public gUltPar As Int32
    Public gVariavel() As gTyVariavel, gVariavelIni() As gTyVariavel
    ''' <summary>
    ''' mQueryCmd holds the script lines in its "Texto" column; mQueryCmd_cur is the row the
    ''' interpreters read next when gNumFil is 0.
    ''' </summary>
    Public mQueryCmd As New DataTable, mQueryCmd_cur As Integer = 0
    ''' <summary>
    ''' Result of the last mSubInterpRecordSet, replaced by a new table on each successful run, with
    ''' its row cursor reset to 0.
    ''' </summary>
    Public gPrtQuery As New DataTable, gPrtQuery_cur As Integer = 0
    ''' <summary>
    ''' Selects the script source for every reader here: 0 reads rows of mQueryCmd, any other value
    ''' is an open file number read with LineInput.
    ''' </summary>
    Public gNumFil As Int32

    Public Structure gTyVariavel
        Dim Nome As String
        ''' <summary>
        ''' Type codes used throughout: 1 numeric, 2 text, 7 date, 99 placed into SQL without
        ''' quoting.
        ''' </summary>
        Dim Tipo As Int32
        Dim Valor As Object
    End Structure

    Public Structure gTyFiltro
        Dim vNome As String
        Dim vTipo As String
        Dim vTitulo As String
        Dim vMascara As String
        Dim vSQL As String
        Dim vWHERE As String
        Dim vCampoPes As String
        Dim vCampoCod As String
        Dim vCampoRet As String
        ''' <summary>
        ''' Holds the value the filter dialog leaves for this filter; after a confirmed dialog it is
        ''' copied into both variable stores under vNome.
        ''' </summary>
        Dim vRet As Object
    End Structure

    ''' <summary>
    ''' Sets a variable's value, matching names case-insensitively after trimming; an existing entry
    ''' only gets its value replaced and keeps its original type code. A new name is appended and
    ''' typed from the value's runtime type.
    ''' </summary>
    Public Sub mSubArmazenaValorVariavel(ByVal vVariavel As String, ByVal vValor As Object)
        Dim i As Int32

        For i = 0 To gUltPar - 1
            If UCase(Trim(gVariavel(i).Nome)) = UCase(Trim(vVariavel)) Then
                gVariavel(i).Valor = vValor
                Exit Sub
            End If
        Next

        ' Growing by one and writing at the new UBound-1 fills the previous spare slot and keeps
        ' UBound equal to gUltPar.
        ReDim Preserve gVariavel(UBound(gVariavel) + 1)
        gUltPar = gUltPar + 1

        gVariavel(UBound(gVariavel) - 1).Nome = vVariavel

        ' Only Currency, Decimal and Integer values count as numeric, so an Int32 gets type 1,
        ' while a Long, Double or Boolean falls through to 99 and takes the type-99 path in
        ' mSubTrataSQL.
        If VarType(vValor) = VariantType.Date Then
            gVariavel(UBound(gVariavel) - 1).Tipo = 7
        ElseIf VarType(vValor) = VariantType.Currency Or VarType(vValor) = VariantType.Decimal Or VarType(vValor) = VariantType.Integer Then
            gVariavel(UBound(gVariavel) - 1).Tipo = 1
        ElseIf VarType(vValor) = VariantType.String Then
            gVariavel(UBound(gVariavel) - 1).Tipo = 2
        Else
            gVariavel(UBound(gVariavel) - 1).Tipo = 99
        End If

        gVariavel(UBound(gVariavel) - 1).Valor = vValor

    End Sub

    ''' <summary>
    ''' Same lookup and append as mSubArmazenaValorVariavel but on gVariavelFix, which has no
    ''' separate counter: its UBound is the entry count and the top slot is the spare one.
    ''' </summary>
    Public Sub mSubArmazenaValorFixo(ByVal vVariavel As String, ByVal vValor As Object)
        Dim i As Int32

        For i = 0 To UBound(gVariavelFix) - 1
            If UCase(Trim(gVariavelFix(i).Nome)) = UCase(Trim(vVariavel)) Then
                gVariavelFix(i).Valor = vValor
                Exit Sub
            End If
        Next

        ReDim Preserve gVariavelFix(UBound(gVariavelFix) + 1)

        gVariavelFix(UBound(gVariavelFix) - 1).Nome = vVariavel

        If VarType(vValor) = VariantType.Date Then
            gVariavelFix(UBound(gVariavelFix) - 1).Tipo = 7
        ElseIf VarType(vValor) = VariantType.Currency Or VarType(vValor) = VariantType.Decimal Or VarType(vValor) = VariantType.Integer Then
            gVariavelFix(UBound(gVariavelFix) - 1).Tipo = 1
        ElseIf VarType(vValor) = VariantType.String Then
            gVariavelFix(UBound(gVariavelFix) - 1).Tipo = 2
        Else
            gVariavelFix(UBound(gVariavelFix) - 1).Tipo = 99
        End If

        gVariavelFix(UBound(gVariavelFix) - 1).Valor = vValor

    End Sub

    Public Sub mSubInterpParametro(ByVal vParametro As String)
        Dim vTexto As String, vLinha As String
        Dim linha As String
        Dim vVariavel As String



2:
        If gNumFil = 0 Then
            If mQueryCmd_cur <= mQueryCmd.Rows.Count - 1 Then
                linha = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
                Exit Sub
            End If
        Else
            If Not EOF(gNumFil) Then
                linha = LineInput(gNumFil)
            Else
                Exit Sub
            End If
        End If


        ' On the closing brace the routine leaves without advancing mQueryCmd_cur, so in table
        ' mode the cursor still points at the "}" row when control returns; in file mode LineInput
        ' has already consumed it. The other readers here behave the same way.
        If Trim(UCase(linha)) = "}" Then
            Exit Sub
        End If

        If Mid(Trim(UCase(linha)), 1, 1) = "@" Then
            Dim mVariavel As String

            mVariavel = ""

            ' A declaration is always appended, even when the name already exists;
            ' mSubRetornaValorVariavel returns the first match, so the earlier entry shadows the
            ' new one.
            gUltPar = gUltPar + 1
            ReDim Preserve gVariavel(gUltPar)

            mVariavel = gFunPegaPalDelimitado(vParametro, ";")

            ' The line is uppercased before parsing, so stored names are uppercase. It must
            ' contain " AS ", otherwise InStr gives 0 and Mid is asked for a length of -1, which
            ' raises an error.
            vVariavel = Mid(Trim(UCase(linha)), 2)

            ' Example: "@dtini as data" becomes "DTINI AS DATA", giving the name "DTINI" and the
            ' type word "DATA".
            gVariavel(gUltPar - 1).Nome = Mid(vVariavel, 1, InStr(vVariavel, " AS ") - 1)

            If UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "NUMERICO" Then
                gVariavel(gUltPar - 1).Tipo = 1
                gVariavel(gUltPar - 1).Valor = Val(mVariavel)
            ElseIf UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "NUMERO" Then
                gVariavel(gUltPar - 1).Tipo = 1
                gVariavel(gUltPar - 1).Valor = Val(mVariavel)
            ElseIf UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "DATA" Then
                gVariavel(gUltPar - 1).Tipo = 7
                If IsDate(mVariavel) Then
                    gVariavel(gUltPar - 1).Valor = DateTime.Parse(mVariavel)
                End If
            ElseIf UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "VARIANT" Then
                gVariavel(gUltPar - 1).Valor = mVariavel
                gVariavel(gUltPar - 1).Tipo = 99
            Else
                gVariavel(gUltPar - 1).Valor = mVariavel
                gVariavel(gUltPar - 1).Tipo = 2
            End If
        End If

        ' Only table mode needs an explicit advance; LineInput moves the file position by itself.
        If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1

        GoTo 2

    End Sub

    ''' <summary>
    ''' Works like mSubInterpParametro but with no incoming values: numbers start at 0, text at "",
    ''' and DATA variables keep Valor as Nothing. There is no VARIANT case here, so that word yields
    ''' a text variable.
    ''' </summary>
    Public Sub mSubInterpDeclare()
        Dim vTexto As String, vLinha As String
        Dim linha As String
        Dim vVariavel As String

2:
        If gNumFil = 0 Then
            If mQueryCmd_cur <= mQueryCmd.Rows.Count - 1 Then
                linha = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
                Exit Sub
            End If
        Else
            If Not EOF(gNumFil) Then
                linha = LineInput(gNumFil)
            Else
                Exit Sub
            End If
        End If

        If Trim(UCase(linha)) = "}" Then
            Exit Sub
        End If

        If Mid(Trim(UCase(linha)), 1, 1) = "@" Then
            gUltPar = gUltPar + 1
            ReDim Preserve gVariavel(gUltPar)

            vVariavel = Mid(Trim(UCase(linha)), 2)

            gVariavel(gUltPar - 1).Nome = Mid(vVariavel, 1, InStr(vVariavel, " AS ") - 1)

            If UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "NUMERICO" Then
                gVariavel(gUltPar - 1).Tipo = 1
                gVariavel(gUltPar - 1).Valor = 0
            ElseIf UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "NUMERO" Then
                gVariavel(gUltPar - 1).Tipo = 1
                gVariavel(gUltPar - 1).Valor = 0
            ElseIf UCase(Mid(vVariavel, InStr(vVariavel, " AS ") + 4)) = "DATA" Then
                gVariavel(gUltPar - 1).Tipo = 7
            Else
                gVariavel(gUltPar - 1).Tipo = 2
                gVariavel(gUltPar - 1).Valor = ""
            End If

        End If

        If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1

        GoTo 2

    End Sub

    ''' <summary>
    ''' Builds the filter dialog from "@" lines, one row of controls per filter, and shows it
    ''' modally. On confirmation it copies each filter's vRet into gVariavel and gVariavelFix. It
    ''' returns False when the dialog's mnCancel is set and True otherwise.
    ''' </summary>
    Public Function mSubInterpFiltro() As Boolean
        'uma unica String para o fitro
        Dim vFiltro As New frmPRTFiltro
        Dim vParamet As String, vLinha As String, vPar As String

        Dim vRetorno As String

        Dim linha As String
        Dim vTabIndex As Integer

        Dim vAStrSQL As String
        Dim j As Integer

        Dim wrChave As SqlDataReader = Nothing

        Dim i As Integer
        'Criar Campos de Pesquisa

        ReDim gFiltroImp(0)
        ' Filters are rebuilt from scratch on every call; the previous definitions are discarded.
        gQtdFiltro = 0

2:
        If gNumFil = 0 Then
            If mQueryCmd_cur <= mQueryCmd.Rows.Count - 1 Then
                linha = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
                GoTo 1
            End If
        Else
            If Not EOF(gNumFil) Then
                linha = LineInput(gNumFil)
            Else
                GoTo 1
            End If
        End If

        If Trim(UCase(linha)) = "}" Then
            'último comando; Montar os controles;
            GoTo 1
        ElseIf Mid(Trim(UCase(linha)), 1, 1) = "{" Then
        Else

            If Mid(Trim(UCase(linha)), 1, 1) = "@" Then
                ' Unlike the declaration readers, the text is not uppercased here, so titles, SQL
                ' and field names keep their case.
                vLinha = Mid(Trim(linha), 2)

                gQtdFiltro = gQtdFiltro + 1
                ' Filters are stored from index 1, and the array is kept two slots above the
                ' count.
                ReDim Preserve gFiltroImp(gQtdFiltro + 1)

                ' mFunPegaParametro consumes one comma-separated piece per call, so the order is
                ' fixed: name, type, mask, title, SQL, then WHERE, code field, search field and
                ' return field only when SQL is present. Example: "@CLI, COMBO, , Customer, SELECT
                ' * FROM CLI, , COD, NOME, COD". Commas inside SQL must sit in parentheses or
                ' double quotes, or they split the piece.
                gFiltroImp(gQtdFiltro).vNome = mFunPegaParametro(vLinha)
                gFiltroImp(gQtdFiltro).vTipo = mFunPegaParametro(vLinha)
                gFiltroImp(gQtdFiltro).vMascara = mFunPegaParametro(vLinha)
                gFiltroImp(gQtdFiltro).vTitulo = mFunPegaParametro(vLinha)
                gFiltroImp(gQtdFiltro).vSQL = mFunPegaParametro(vLinha)
                If gFiltroImp(gQtdFiltro).vSQL <> "" Then
                    'Se tiver String SQL
                    gFiltroImp(gQtdFiltro).vWHERE = mFunPegaParametro(vLinha)
                    gFiltroImp(gQtdFiltro).vCampoCod = mFunPegaParametro(vLinha)
                    gFiltroImp(gQtdFiltro).vCampoPes = mFunPegaParametro(vLinha)
                    gFiltroImp(gQtdFiltro).vCampoRet = mFunPegaParametro(vLinha)
                End If

                'Montar o Controle
                Dim label As New Windows.Forms.Label
                label.Width = 100
                label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                label.Left = 3
                ' Each filter occupies a 20-pixel row: the first at Top 0, the third at Top 40.
                ' Labels sit at Left 3 and inputs at Left 103.
                label.Top = (gQtdFiltro - 1) * 20

                ' Every control of the row carries the filter's index in gFiltroImp in its Tag.
                label.Tag = gQtdFiltro

                label.TextAlign = System.Drawing.ContentAlignment.MiddleRight

                label.Text = gFiltroImp(gQtdFiltro).vTitulo
                vFiltro.fraFiltro.Controls.Add(label)

                Dim vConteudo As Object
                ' Prefills the input from the value stored under the same name in gVariavelFix,
                ' which is the answer copied there when this filter was last confirmed.
                vConteudo = mSubRetornaValorfixo(gFiltroImp(gQtdFiltro).vNome)
                If gFiltroImp(gQtdFiltro).vTipo = "MONEY" Then
                    Dim txtCurr As New Windows.Forms.NumericUpDown
                    txtCurr.Tag = gQtdFiltro

                    txtCurr.Width = 100
                    txtCurr.Top = (gQtdFiltro - 1) * 20
                    txtCurr.Left = 103
                    txtCurr.DecimalPlaces = 2
                    txtCurr.TabIndex = vTabIndex
                    If Not vConteudo Is Nothing Then
                        Try
                            ' A value the control rejects, such as the wrong type or one outside
                            ' the NumericUpDown range, is dropped silently and the control keeps
                            ' its default.
                            txtCurr.Value = vConteudo
                        Catch ex As Exception

                        End Try
                    End If

                    ' MONEY and NUMERO inputs share one handler on the form and differ only in
                    ' decimal places, 2 versus 0.
                    AddHandler txtCurr.TextChanged, AddressOf vFiltro.txtCurr_ValueChanged

                    vFiltro.fraFiltro.Controls.Add(txtCurr)
                ElseIf gFiltroImp(gQtdFiltro).vTipo = "NUMERO" Then
                    Dim txtNumeric As New Windows.Forms.NumericUpDown
                    txtNumeric.Tag = gQtdFiltro
                    txtNumeric.Width = 100
                    txtNumeric.Top = (gQtdFiltro - 1) * 20
                    txtNumeric.Left = 103
                    txtNumeric.DecimalPlaces = 0
                    txtNumeric.TabIndex = vTabIndex

                    If Not vConteudo Is Nothing Then
                        Try
                            txtNumeric.Value = vConteudo
                        Catch ex As Exception

                        End Try
                    End If

                    AddHandler txtNumeric.TextChanged, AddressOf vFiltro.txtCurr_ValueChanged

                    vFiltro.fraFiltro.Controls.Add(txtNumeric)

                ElseIf gFiltroImp(gQtdFiltro).vTipo = "DATA" Then

                    Dim txtData As New Windows.Forms.DateTimePicker
                    txtData.Tag = gQtdFiltro
                    txtData.Width = 100
                    txtData.Format = Windows.Forms.DateTimePickerFormat.Custom
                    txtData.Top = (gQtdFiltro - 1) * 20
                    txtData.Left = 103
                    txtData.TabIndex = vTabIndex
                    If Not vConteudo Is Nothing Then
                        Try
                            txtData.Value = vConteudo
                        Catch ex As Exception

                        End Try
                    End If

                    vFiltro.fraFiltro.Controls.Add(txtData)

                ElseIf gFiltroImp(gQtdFiltro).vTipo = "TEXT" Then

                    Dim txtText As New Windows.Forms.TextBox
                    txtText.Tag = gQtdFiltro
                    txtText.Width = 150
                    txtText.Top = (gQtdFiltro - 1) * 20
                    txtText.Left = 103
                    txtText.TabIndex = vTabIndex

                    If Not vConteudo Is Nothing Then
                        Try
                            txtText.Text = vConteudo
                        Catch ex As Exception

                        End Try
                    End If

                    AddHandler txtText.TextChanged, AddressOf vFiltro.TxtGen_TextChanged

                    vFiltro.fraFiltro.Controls.Add(txtText)

                ElseIf gFiltroImp(gQtdFiltro).vTipo = "COMBOEXP" Then

                    ' COMBOEXP puts two controls on one row: a 50-wide code box at Left 103 and
                    ' the search combo at Left 155. They are named txtCodigo_n and txtNome_n with
                    ' the filter index n, and this filter consumes two tab indices.
                    Dim txtCodigo As New Windows.Forms.TextBox
                    txtCodigo.Name = "txtCodigo_" & Trim(gQtdFiltro)

                    Dim txtNome As New ixdeZa.LansavanCombo30
                    txtNome.Name = "txtNome_" & Trim(gQtdFiltro)

                    txtCodigo.Tag = gQtdFiltro
                    txtCodigo.Top = (gQtdFiltro - 1) * 20
                    txtCodigo.Left = 103
                    txtCodigo.Width = 50
                    txtCodigo.TabIndex = vTabIndex
                    vTabIndex = vTabIndex + 1

                    txtNome.Tag = gQtdFiltro
                    txtNome.Top = (gQtdFiltro - 1) * 20
                    txtNome.Left = 155
                    txtNome.Width = 150
                    txtNome.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
                    txtNome.Height = 20
                    txtNome.TabIndex = vTabIndex

                    txtNome.Connect = gConnectSys
                    ' Example: SQL "SELECT * FROM CLI", WHERE "ATIVO = 1" and search field NOME
                    ' give "SELECT * FROM CLI WHERE ATIVO = 1 ORDER BY NOME ". Without a WHERE
                    ' piece that clause is left out, but ORDER BY is always appended, so vSQL must
                    ' not carry its own.
                    If gFiltroImp(gQtdFiltro).vWHERE = "" Then
                        vAStrSQL = gFiltroImp(gQtdFiltro).vSQL
                    Else
                        vAStrSQL = gFiltroImp(gQtdFiltro).vSQL & " WHERE " & gFiltroImp(gQtdFiltro).vWHERE
                    End If

                    vAStrSQL = vAStrSQL & " ORDER BY " & gFiltroImp(gQtdFiltro).vCampoPes & " "


                    txtNome.SQL = vAStrSQL
                    txtNome.CampoCodigo = gFiltroImp(gQtdFiltro).vCampoCod
                    txtNome.CampoPesquisa = gFiltroImp(gQtdFiltro).vCampoPes

                    AddHandler txtCodigo.Leave, AddressOf vFiltro.txtCodigo_Leave
                    vFiltro.fraFiltro.Controls.Add(txtCodigo)

                    AddHandler txtNome.Change, AddressOf vFiltro.txtNome_Change
                    AddHandler txtNome.GotFocus, AddressOf vFiltro.txtNome_GotFocus
                    vFiltro.fraFiltro.Controls.Add(txtNome)

                ElseIf gFiltroImp(gQtdFiltro).vTipo = "COMBO" Then

                    ' COMBO runs its SQL once, as written, with no WHERE or ORDER BY added. Each
                    ' row becomes an item showing the search field and carrying the return field,
                    ' and if the query cannot be opened the list stays empty.
                    Dim cmbLista As New Windows.Forms.ComboBox

                    vAStrSQL = gFiltroImp(gQtdFiltro).vSQL
                    cmbLista.Tag = gQtdFiltro
                    cmbLista.Top = (gQtdFiltro - 1) * 20
                    cmbLista.Left = 103
                    cmbLista.Width = 150
                    cmbLista.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList

                    If gSubOpenDynaset(gdbsys, vAStrSQL, wrChave, 0) Then
                        Dim itens As New ArrayList
                        While wrChave.Read
                            itens.Add(New ListItem(gFunMostra(wrChave, gFiltroImp(gQtdFiltro).vCampoPes, ""), gFunMostra(wrChave, gFiltroImp(gQtdFiltro).vCampoRet, 0)))
                        End While
                        wrChave.Close()
                        cmbLista.DataSource = itens
                        cmbLista.DisplayMember = "Tipo"
                        cmbLista.ValueMember = "Codigo"
                    End If

                    AddHandler cmbLista.SelectionChangeCommitted, AddressOf vFiltro.ComboBox1_SelectionChangeCommitted
                    vFiltro.fraFiltro.Controls.Add(cmbLista)

                End If
                ' Every filter advances the tab order by one, whether or not its type produced an
                ' input control.
                vTabIndex = vTabIndex + 1
            End If
        End If

        If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1

        GoTo 2

1:
        'Criar e Posicionar os Controles
        'Ler as variáveis da Query para o vetor
        'gVariavel()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        'Marretagem
        gSubCenterForm(vFiltro)
        vFiltro.ShowDialog()

        ' On cancel nothing is stored, so both variable stores keep their previous values.
        If vFiltro.mnCancel Then
            vFiltro.Close()
            mSubInterpFiltro = False
        Else
            vFiltro.Close()

            ' Each answer goes to gVariavel for this script's SQL, and to gVariavelFix so the next
            ' dialog with the same filter names starts from it.
            For i = 1 To gQtdFiltro
                mSubArmazenaValorVariavel(gFiltroImp(i).vNome, gFiltroImp(i).vRet)
                mSubArmazenaValorFixo(gFiltroImp(i).vNome, gFiltroImp(i).vRet)
            Next

            mSubInterpFiltro = True
        End If
        vFiltro.Dispose()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Function

    Public Function mSubInterpExecuteSQL() As Boolean
        Dim linha As String
        Dim vAStrSQL As String

        vAStrSQL = ""

2:
        If gNumFil = 0 Then
            If mQueryCmd_cur <= mQueryCmd.Rows.Count - 1 Then
                linha = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
                GoTo 1
            End If
        Else
            If Not EOF(gNumFil) Then
                linha = LineInput(gNumFil)
            Else
                GoTo 1
            End If
        End If

        If Trim(UCase(linha)) = "}" Then
            GoTo 1
        ElseIf Mid(Trim(UCase(linha)), 1, 1) = "{" Then
        Else
            ' Each line is wrapped in spaces and ends in a newline; the trailing space is what
            ' lets mSubTrataSQL find the end of an @variable name at line end. Lines starting with
            ' "{" are dropped whole.
            vAStrSQL = vAStrSQL & " " & linha & " " & vbNewLine
        End If

        If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1

        GoTo 2
1:
        'Executar Query
        'FRMFiltro
        mSubTrataSQL(vAStrSQL)

        Dim Dr As SqlDataReader = Nothing

        If gFunExecutaSQL(vAStrSQL, False, "") Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub mSubTrataSQL(ByRef vSQL As String)
        Dim linha As String
        Dim vAStrSQL As String

        Dim vVariavel As String
        Dim vConteudo As Object

        Dim vAStrI As String, vAStrF As String
        Dim i As Integer, j As Integer

        Dim vValor As Object
        Dim vType As Integer

        i = 1
10:
        ' Every "@" must have a space somewhere after it; otherwise the name length would be -1
        ' and Mid raises an error.
        If InStr(i, vSQL, "@") > 0 Then

            vAStrSQL = Mid(vSQL, InStr(i, vSQL, "@") + 1)
            vVariavel = Mid(vAStrSQL, 1, InStr(vAStrSQL, " ") - 1)
            vAStrI = Mid(vSQL, 1, InStr(i, vSQL, "@") - 1)
            vAStrF = Mid(vAStrSQL, InStr(vAStrSQL, " ") + 1)

            vValor = Nothing
            ' -1 marks "not found", since mSubRetornaValorVariavel leaves its outputs untouched
            ' when the name is missing.
            vType = -1
            mSubRetornaValorVariavel(vVariavel, vValor, vType)


            ' Unknown names stay as written, including the @, and the restart position below skips
            ' past them.
            If vType = -1 Then
                'variavel nao declarada: manter o texto original
            ElseIf vType = 1 Then
                ' Only Long, Currency, Decimal, Double and Single values go through Str directly;
                ' anything else, including Integer and numeric text, is converted with Val first.
                ' Str puts a leading space before non-negative numbers, so 5 becomes " 5".
                If VarType(vValor) <> VariantType.Long And _
                    VarType(vValor) <> VariantType.Currency And _
                    VarType(vValor) <> VariantType.Decimal And _
                    VarType(vValor) <> VariantType.Double And VarType(vValor) <> VariantType.Long And VarType(vValor) <> VariantType.Single Then
                    vSQL = vAStrI & Str(Val(vValor)) & vAStrF
                Else
                    vSQL = vAStrI & Str(vValor) & vAStrF
                End If
            ElseIf vType = 7 Then
                ' Dates become quoted yyyyMMdd literals: eight digits between single quotes.
                vSQL = vAStrI & "'" & Format(vValor, "yyyyMMdd") & "'" & vAStrF
            ElseIf vType = 99 Then
                ' Type 99 values are joined in with no quotes or escaping, so a VARIANT
                ' declaration can carry raw SQL text.
                vSQL = vAStrI + "" + vValor + "" + vAStrF
            Else
                ' Text is quoted with embedded single quotes doubled, so D'OR becomes 'D''OR'; a
                ' Nothing value gives ''.
                vSQL = vAStrI + "'" + Replace(vValor & "", "'", "''") + "'" + vAStrF
            End If

            ' Restarts the search right after the inserted value, or after an unknown name and its
            ' space, so an "@" inside a substituted value is never expanded again.
            i = Len(vSQL) - Len(vAStrF) + 1
            GoTo 10

        End If

    End Sub

    ''' <summary>
    ''' Uses the same line collection and substitution as mSubInterpExecuteSQL, but opens the query
    ''' and loads all its rows into a new gPrtQuery.
    ''' </summary>
    Public Function mSubInterpRecordSet() As Boolean
        Dim linha As String
        Dim vAStrSQL As String, vAStrRSQuery As String

        vAStrSQL = ""
2:

        If gNumFil = 0 Then
            If mQueryCmd_cur <= mQueryCmd.Rows.Count - 1 Then
                linha = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
                GoTo 1
            End If
        Else
            If Not EOF(gNumFil) Then
                linha = LineInput(gNumFil)
            Else
                GoTo 1
            End If
        End If

        If Trim(UCase(linha)) = "}" Then
            GoTo 1
        ElseIf Mid(Trim(UCase(linha)), 1, 1) = "{" Then
        Else
            vAStrSQL = vAStrSQL & " " & linha & " " & vbNewLine
        End If

        If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1

        GoTo 2
1:

        'Executar Query
        'FRMFiltro

        mSubTrataSQL(vAStrSQL)
        Dim vDR As SqlDataReader = Nothing
        If gSubOpenDynaset(gdbsys, vAStrSQL, vDR, 0) Then
            gPrtQuery = New DataTable
            Try
                gPrtQuery.Load(vDR)
                gPrtQuery_cur = 0
                vDR.Close()
                Return True
            Catch ex As Exception
                vDR.Close()
                MsgBox(ex.Message)
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes and returns the next top-level comma-separated piece of vParametro, trimmed. Commas
    ''' inside parentheses or double quotes do not split, and those characters stay in the result.
    ''' Example: A, "x,y", F(1,2) yields A, then "x,y" with its quotes, then F(1,2), leaving
    ''' vParametro empty.
    ''' </summary>
    Public Function mFunPegaParametro(ByRef vParametro As String) As String
        Dim i As Int32, j As Int32
        Dim vAStrI As String, vAStrF As String
        Dim vAChar As String
        Dim vFlag As Boolean
        Dim vResult As Object
        Dim vExp As Object
        Dim vTemp As Object


        ' Without any comma the whole trimmed text is the piece and vParametro is emptied; empty
        ' or blank input yields "".
        If InStr(vParametro, ",") > 0 Then
            j = 0
            vFlag = False

            For i = 1 To Len(vParametro)
                vAChar = (Mid(vParametro, i, 1))
                If vAChar = "(" Then
                    If vFlag = False Then
                        j = j + 1
                    End If
                ElseIf vAChar = ")" Then
                    If vFlag = False Then
                        j = j - 1
                    End If
                ElseIf vAChar = Chr(34) Then
                    If vFlag Then
                        vFlag = False
                    Else
                        vFlag = True
                    End If
                ElseIf vAChar = "," And j = 0 And vFlag = False Then
                    vAStrI = Trim(Mid(vParametro, 1, i - 1))
                    vResult = vAStrI
                    vParametro = Mid(vParametro, i + 1)
                    GoTo 5
                End If
            Next

            ' No top-level comma was found, so the rest of the text is the last piece.
            vAStrI = Trim(vParametro)
            vResult = vAStrI
            vParametro = ""
        Else
            vAStrI = Trim(vParametro)
            If Len(vAStrI) > 0 Then
                vResult = vAStrI
                vParametro = ""
            Else
                vResult = ""
                vParametro = ""
            End If
        End If
5:

        ' A piece containing "+" is evaluated when its first "+" lies outside quotes: each operand
        ' goes through mFunTrataFuncao, non-string results are summed as numbers and strings are
        ' concatenated. Only the first "+" is checked against quotes; later ones split regardless.
        If InStr(vResult, "+") > 0 Then
            If gFunInString(vResult, InStr(vResult, "+")) = False Then
                Do While InStr(vResult, "+") > 0
                    If InStr(vResult, "+") > 1 Then
                        vAStrF = Trim(Mid(vResult, 1, InStr(vResult, "+") - 1))
                        vResult = Trim(Mid(vResult, InStr(vResult, "+") + 1))
                        If VarType(mFunTrataFuncao(vAStrF)) <> VariantType.String Then
                            vExp = vExp + Val(mFunStr(mFunTrataFuncao(vAStrF)))
                        Else
                            vExp = vExp + mFunTrataFuncao(vAStrF)
                        End If
                    Else
                        vAStrF = Trim(Mid(vResult, 1, InStr(vResult, "+") - 1))
                        vResult = Trim(Mid(vResult, InStr(vResult, "+") + 1))
                        If VarType(mFunTrataFuncao(vAStrF)) <> VariantType.String Then
                            vExp = vExp + Val(mFunStr(mFunTrataFuncao(vAStrF)))
                        Else
                            vExp = vExp + mFunTrataFuncao(vAStrF)
                        End If
                    End If
                Loop

                vTemp = Trim(vResult)
                If VarType(vExp) <> VariantType.String Then
                    vExp = vExp + Val(mFunTrataFuncao(vTemp))
                Else
                    vExp = vExp + mFunTrataFuncao(vTemp)
                End If

                ' A string result is returned wrapped in double quotes, and a numeric one through
                ' Str, with a leading space when non-negative.
                If VarType(vExp) = VariantType.String Then
                    vResult = Chr(34) & vExp & Chr(34)
                Else
                    vResult = Str(vExp)
                End If
            End If
        End If

        Return vResult
    End Function

    ''' <summary>
    ''' Returns True when the character at vPos lies inside a double-quoted span, by toggling on
    ''' each quote from position 1 through vPos. Example: in "a+b", position 3 follows one quote and
    ''' gives True; in a+"b", position 2 gives False.
    ''' </summary>
    Public Function gFunInString(ByVal vPalavra As Object, ByVal vPos As Object) As Boolean
        Dim vA As Integer, vResp As Boolean

        For vA = 1 To vPos
            If Mid(vPalavra, vA, 1) = Chr(34) Then
                vResp = Not vResp
            End If
        Next

        gFunInString = vResp
    End Function

    ''' <summary>
    ''' Passes the query and display options to frmCarregaSpread's default instance and shows it,
    ''' waiting for it to close only when vModal is True.
    ''' </summary>
    Public Sub gSubMostraQuery(ByVal vSQL As String, ByVal vModal As Boolean, Optional ByVal vTitulo As String = "", Optional ByVal vHeader As String = "")


        frmCarregaSpread.vTitulo = vTitulo
        frmCarregaSpread.vModal = vModal
        frmCarregaSpread.vSQL = vSQL
        frmCarregaSpread.vHeader = vHeader

        If vModal Then
            frmCarregaSpread.ShowDialog()
        Else
            frmCarregaSpread.Show()
        End If

    End Sub

    ''' <summary>
    ''' Returns the first variable whose trimmed name matches case-insensitively; when none matches,
    ''' vValor and vType keep whatever the caller passed in.
    ''' </summary>
    Public Sub mSubRetornaValorVariavel(ByVal vVariavel As String, ByRef vValor As Object, ByRef vType As Int32)
        Dim i As Int32

        For i = 0 To gUltPar - 1
            If UCase(Trim(gVariavel(i).Nome)) = UCase(Trim(vVariavel)) Then
                vValor = gVariavel(i).Valor
                vType = gVariavel(i).Tipo
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when no fixed value has that name; mSubInterpFiltro then leaves the input
    ''' without a prefill.
    ''' </summary>
    Public Function mSubRetornaValorfixo(ByVal vVariavel As String) As Object
        Dim i As Int32

        For i = 0 To UBound(gVariavelFix) - 1
            If UCase(Trim(gVariavelFix(i).Nome)) = UCase(Trim(vVariavel)) Then
                Return gVariavelFix(i).Valor
            End If
        Next

        Return Nothing
    End Function


End Module
