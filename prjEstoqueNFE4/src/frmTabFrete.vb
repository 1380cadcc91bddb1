' Provides an edit dialog for one record of the SysFrete table, either a new record or one loaded
' by code. gSubMostraTela must be called first: it fills the controls and sets the
' mnAddRec/mnEdtRec flags. BotOK_Click reads those flags to choose between INSERT and UPDATE. When
' the dialog was opened from a list form, BotOK_Click also writes the saved code and name into
' that list's grid. The focus and mouse handlers select a field's whole text when it is entered
' and record the active control's name, and the CGC/CPF formatter checks that name.
Imports System.Data.SqlClient
Imports prjEstoqueNFE4.modDBNew
Imports prjEstoqueNFE4.modGLNew
Imports prjEstoqueNFE4.modTABNew


Public Class frmTABFrete
    ''' <summary>
    ''' -1 while the dialog holds a record that is not yet in SysFrete; 0 once the record exists,
    ''' either loaded or inserted.
    ''' </summary>
    Dim mnAddRec As Integer
    ''' <summary>
    ''' -1 while there are changes still to save; set to 0 after a successful INSERT or UPDATE, so
    ''' pressing OK again writes nothing.
    ''' </summary>
    Dim mnEdtRec As Integer
    ''' <summary>
    ''' Code of the record as it was loaded or inserted; it goes into grid column 0 of the list
    ''' form.
    ''' </summary>
    Dim mnCodFre As String

    Public mnFormLista As frmTALGenerico
    ''' <summary>
    ''' -1 after Cancel and 0 after a successful OK, so the caller can check how the dialog closed.
    ''' </summary>
    Public mnCancel As Integer
    ''' <summary>
    ''' Used as a Boolean: any nonzero value means mnFormLista holds the list whose grid must be
    ''' kept in sync.
    ''' </summary>
    Public mnChamadoPelaLista As Integer

    Private mValorOld
    ''' <summary>
    ''' An empty vCodigo prepares a new record; any other value loads that code from SysFrete and
    ''' locks the code box.
    ''' </summary>
    Public Sub gSubMostraTela(ByVal vCodigo As String)
        Dim SQL As String
        Dim dbsPos As SqlClient.SqlDataReader = Nothing
        If (vCodigo = "") Then
            ' With automatic codes, the next code is the highest numeric CodFre plus one. For
            ' example, if the maximum is 41 and gParCodTraFormato is "0000", the code becomes
            ' "0042".
            If gParCodTraAuto > 0 Then

                SQL = ""
                SQL = SQL & "SELECT "
                SQL = SQL & "   max(Convert(int,CodFre)) AS CodFre "
                SQL = SQL & "FROM   "
                SQL = SQL & "   SysFrete "
                SQL = SQL & "WHERE "
                ' Non-numeric codes are left out, so the Convert to int cannot fail on them.
                SQL = SQL & "   ISNUMERIC(CodFre) = 1 "
                If gSubOpenDynaset(gdbsys, SQL, dbsPos, 0) Then
                    If dbsPos.Read Then
                        txtCodFre.ReadOnly = True
                        txtCodFre.BackColor = BackColor
                        ' If the table has no numeric codes and gFunMostra returns the empty
                        ' default, Val gives 0 and the first code is 1.
                        txtCodFre.Text = Format(Val(gFunMostra(dbsPos, "CodFre", "")) + 1, gParCodTraFormato)
                    End If
                    dbsPos.Close()
                End If
            Else
                txtCodFre.ReadOnly = False
                txtCodFre.BackColor = Color.White
                txtCodFre.Text = ""
            End If

            txtFreNom.Text = ""
            txtFreRazSoc.Text = ""
            txtFreTel.Text = ""
            txtVlrFrete.Text = ""
            txtFreEndCEP.Text = ""
            txtFreEndBai.Text = ""
            txtFreEMail.Text = ""
            txtFreFax.Text = ""
            txtFreContato.Text = ""

            ' Both flags at -1 make BotOK_Click take the INSERT path.
            mnAddRec = -1
            mnEdtRec = -1
            mnCodFre = ""
        Else
            SQL = ""
            SQL = SQL & "SELECT "
            SQL = SQL & "   * "
            SQL = SQL & "FROM   "
            SQL = SQL & "   SysFrete "
            SQL = SQL & "WHERE  "
            ' Single quotes are doubled so the code is a valid SQL string literal.
            SQL = SQL & "   CodFre = '" & Replace(Trim(vCodigo), "'", "''") & "' "
            If gSubOpenDynaset(gdbsys, SQL, dbsPos, 0) Then
                If (dbsPos.Read) Then
                    txtCodFre.Text = gFunMostra(dbsPos, "CodFre", "")
                    txtCodFre.ReadOnly = True
                    txtCodFre.BackColor = BackColor

                    txtFreNom.Text = gFunMostra(dbsPos, "FreNom", "")
                    gSubSetValor_masked(txtFreCGCCPF, gFunMostra(dbsPos, "FreCGCCPF", ""), True)
                    txtFreEndNom.Text = gFunMostra(dbsPos, "FreEndNom", "")
                    txtFreEndMun.Text = gFunMostra(dbsPos, "FreEndMun", "")
                    txtFreEndUf.Text = gFunMostra(dbsPos, "FreEndUf", "")
                    txtFreIE.Text = gFunMostra(dbsPos, "FreIE", "")
                    txtFreRazSoc.Text = gFunMostra(dbsPos, "FreRazSoc", "")
                    txtFreTel.Text = gFunMostra(dbsPos, "FreTel", "")
                    gSubSetValor_masked(txtFreEndCEP, gFunMostra(dbsPos, "FreEndCEP", ""), False)
                    txtFreEndBai.Text = gFunMostra(dbsPos, "FreEndBai", "")
                    txtFreEMail.Text = gFunMostra(dbsPos, "FreEMail", "")
                    txtFreFax.Text = gFunMostra(dbsPos, "FreFax", "")
                    txtFreContato.Text = gFunMostra(dbsPos, "FreContato", "")

                    ' A NULL freight value is shown as empty instead of gFunMostra's default of 0,
                    ' so saving again writes NULL back.
                    If (VarType(dbsPos!VlrFrete) = vbNull) Then
                        txtVlrFrete.Text = ""
                    Else
                        txtVlrFrete.Text = gFunMostra(dbsPos, "VlrFrete", 0)
                    End If
                End If
                dbsPos.Close()
            End If
            ' The record exists, so OK runs an UPDATE keyed on this code.
            mnAddRec = 0
            mnEdtRec = -1
            mnCodFre = vCodigo
        End If
    End Sub

    Private Sub BotCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles cmdCancela.Click

        mnCancel = -1
        Close()
    End Sub

    Private Sub BotOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim SQL As String
        Dim dbsPos As SqlClient.SqlDataReader = Nothing
        Dim Campos As String
        If Trim(txtCodFre.Text) = "" Then
            MsgBox("Codigo invalido")
            Exit Sub
        End If

        Campos = ""
        ' Campos holds "Column = value ;" entries separated by vbNullChar. gFunInsertUpdate2
        ' builds the INSERT body from it in mode 0 and the UPDATE SET list in mode 1.
        Campos = Campos & "CodFre         = '" & Replace(Trim(txtCodFre.Text), "'", "''") & "' ;" & vbNullChar
        Campos = Campos & "FreNom         = '" & gFunTrataAspa(txtFreNom.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreCGCCPF      = '" & Trim(gFunGetValor_masked(txtFreCGCCPF)) & "' ;" & vbNullChar
        Campos = Campos & "FreEndNom      = '" & gFunTrataAspa(txtFreEndNom.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreEndMun      = '" & gFunTrataAspa(txtFreEndMun.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreEndUf       = '" & gFunTrataAspa(txtFreEndUf.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreIE          = '" & Replace(Trim(txtFreIE.Text), "'", "''") & "' ;" & vbNullChar
        Campos = Campos & "FreRazSoc      = '" & gFunTrataAspa(txtFreRazSoc.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreTel         = '" & gFunTrataAspa(txtFreTel.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreEndCEP      = '" & gFunTrataAspa(gFunGetValor_masked(txtFreEndCEP)) & "' ;" & vbNullChar
        Campos = Campos & "FreEndBai      = '" & gFunTrataAspa(txtFreEndBai.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreEMail       = '" & gFunTrataAspa(txtFreEMail.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreFax         = '" & gFunTrataAspa(txtFreFax.Text) & "' ;" & vbNullChar
        Campos = Campos & "FreContato     = '" & gFunTrataAspa(txtFreContato.Text) & "' ;" & vbNullChar
        ' An empty freight box is stored as NULL rather than 0.
        If txtVlrFrete.Text = "" Then
            Campos = Campos & "VlrFrete   = NULL ;" & vbNullChar
        Else
            ' Str always uses a period as the decimal separator, whatever the culture, so the
            ' number is a valid SQL literal.
            Campos = Campos & "VlrFrete   =  " & Str(txtVlrFrete.Value) & " ;" & vbNullChar
        End If

        If (mnAddRec = -1) Then
            ' The duplicate check runs only for new records, because editing cannot change the
            ' locked code.
            SQL = "SELECT count(*) as Conta FROM SysFrete " & "WHERE CodFre = '" & Replace(Trim(txtCodFre.Text), "'", "''") & "'"
            If gSubOpenDynaset(gdbsys, SQL, dbsPos, 0) Then
                If (dbsPos.Read) Then
                    If (gFunMostra(dbsPos, "Conta", 0) > 0) Then
                        dbsPos.Close()

                        MsgBox("Código já existente")
                        Exit Sub
                    End If

                    dbsPos.Close()
                Else
                    dbsPos.Close()
                End If
            End If

            SQL = ""
            SQL = SQL & "INSERT INTO SysFrete "
            SQL = SQL & "   " & gFunInsertUpdate2(Campos, 0) & " "
            If (gFunExecutaSQL(SQL, False, "")) Then
                mnCodFre = txtCodFre.Text
                mnAddRec = 0
                mnEdtRec = 0

                ' A new grid row is appended and made current first, so the selected-row update
                ' below writes into that new row.
                If (mnChamadoPelaLista) Then
                    mnFormLista.Grid1.Rows.Add()
                    mnFormLista.Grid1.CurrentCell = mnFormLista.Grid1(1, mnFormLista.Grid1.RowCount() - 1)
                End If

            Else
                MsgBox("Erro:" & gsErro)
                Exit Sub
            End If

        Else
            ' After a successful save mnEdtRec is 0, so this UPDATE runs only once per loaded
            ' record.
            If (mnEdtRec = -1) Then
                SQL = ""
                SQL = SQL & "UPDATE "
                SQL = SQL & "   SysFrete "
                SQL = SQL & "SET "
                SQL = SQL & "   " & gFunInsertUpdate2(Campos, 1) & " "
                SQL = SQL & "WHERE "
                SQL = SQL & "   CodFre = '" & Replace(txtCodFre.Text, "'", "''") & "' "
                If (gFunExecutaSQL(SQL, False, "")) Then
                    mnAddRec = 0
                    mnEdtRec = 0
                Else
                    MsgBox("Erro:" & gsErro)
                    Exit Sub
                End If
            End If
        End If


        ' Column 0 gets the code as stored, column 1 the code as typed, and column 2 the name, in
        ' the selected row.
        If (mnChamadoPelaLista) Then
            Dim vRow As Int32
            vRow = mnFormLista.Grid1.SelectedCells(0).RowIndex
            mnFormLista.Grid1.Item(0, vRow).Value = mnCodFre
            mnFormLista.Grid1.Item(1, vRow).Value = txtCodFre.Text
            mnFormLista.Grid1.Item(2, vRow).Value = txtFreNom.Text
        End If

        mnCancel = 0
        Close()

    End Sub

    ''' <summary>
    ''' Clears the stored old value and the recorded active control, so the CGC/CPF formatter does
    ''' not act on a stale name when the form is reused.
    ''' </summary>
    Private Sub frmTABFrete_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mValorOld = Nothing
        ActiveControl_name = ""
    End Sub

    Private Sub frmTABFrete_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Attaches the Enter and MouseUp handlers to every edit control, including those nested
        ' inside containers.
        mSub_AddHandlerGotFocus(Me)

        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub

    ''' <summary>
    ''' Walks the control tree. Matching edit controls get handlers. Any other control is treated as
    ''' a container, and the method recurses into its children. A ComboBox passes the outer test but
    ''' matches no inner branch, so it gets no handler and its children are not visited.
    ''' </summary>
    Sub mSub_AddHandlerGotFocus(vObj)
        For Each vControl As Control In vObj.Controls
            'Caso Não seja uma caixa de texto então chamma a função recursivamente
            If TypeOf vControl Is TextBox Or _
               TypeOf vControl Is ComboBox Or _
               TypeOf vControl Is NumericUpDown Or _
               TypeOf vControl Is DateTimePicker Or _
               TypeOf vControl Is MaskedTextBox _
               Then

                ' A MaskedTextBox does not derive from TextBox, so it reaches the second branch.
                If (TypeOf vControl Is TextBox) Then
                    AddHandler vControl.Enter, AddressOf mSubControlEnter
                    AddHandler vControl.MouseUp, AddressOf mSubControlMouseUP

                ElseIf (TypeOf vControl Is MaskedTextBox) Or _
                    (TypeOf vControl Is NumericUpDown) Then
                    AddHandler vControl.Enter, AddressOf mSubControlEnter
                    AddHandler vControl.MouseUp, AddressOf mSubControlMouseUP

                ElseIf (TypeOf vControl Is Button) Then
                    AddHandler vControl.Enter, AddressOf mSubControlEnter
                ElseIf (TypeOf vControl Is DateTimePicker) Then
                    AddHandler vControl.Enter, AddressOf mSubControlEnter
                End If
            Else
                mSub_AddHandlerGotFocus(vControl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Members are called late-bound on sender. On Error Resume Next skips any call the control
    ''' does not support.
    ''' </summary>
    Private Sub mSubControlEnter(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is TextBox Or _
           TypeOf sender Is MaskedTextBox Then

            On Error Resume Next
            sender.focus()
            ' Multiline boxes keep the caret where it is, so a click does not select a whole block
            ' of text.
            If sender.multiline = False Then
                sender.SelectAll()
            End If
            ' The text on entry is kept in mValorOld, so it can be compared after editing.
            mValorOld = sender.Text()
        Else
            If TypeOf sender Is MaskedTextBox Then
                On Error Resume Next
                sender.focus()
                sender.SelectAll()
                mValorOld = gFunGetValor_masked(sender)

            ElseIf TypeOf sender Is NumericUpDown Then
                On Error Resume Next
                sender.Select(0, sender.Text.Length)

            End If
        End If
        ' The name recorded here is what txtFreCGCCPF_TextChanged checks before reformatting.
        ActiveControl_name = sender.name
    End Sub

    Dim m_MenuOptionControl As String
    ''' <summary>
    ''' Selects all the text only on the first click into a control different from the last one
    ''' clicked. Later clicks in the same control place the caret normally.
    ''' </summary>
    Private Sub mSubControlMouseUP(ByVal sender As Object, ByVal e As MouseEventArgs)
        If m_MenuOptionControl <> sender.name Then
            If TypeOf sender Is TextBox Then
                On Error Resume Next
                If sender.multiline = False Then
                    sender.SelectAll()
                End If

            ElseIf TypeOf sender Is MaskedTextBox Then
                On Error Resume Next
                sender.SelectAll()
            ElseIf TypeOf sender Is NumericUpDown Then
                On Error Resume Next
                sender.Select(0, sender.Text.Length)
            End If
            m_MenuOptionControl = sender.name
            ActiveControl_name = sender.name
        End If
    End Sub
    Private Sub txtCodFre_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodFre.Leave
        ' Codes are stored in upper case. The blank check leaves an empty box as it is, so the OK
        ' validation still catches it.
        If Trim(txtCodFre.Text) <> "" Then
            txtCodFre.Text = UCase(txtCodFre.Text)
        End If
    End Sub


    Dim ActiveControl_name As String
    ''' <summary>
    ''' Reformats the CGC/CPF only while the user is editing that box. Text set in code while
    ''' another control is recorded as active is left unformatted.
    ''' </summary>
    Private Sub txtFreCGCCPF_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFreCGCCPF.TextChanged
        If ActiveControl_name = "txtFreCGCCPF" Then
            gSubFormataCGCCPFDinamicoGen(txtFreCGCCPF)
        End If
    End Sub
End Class
