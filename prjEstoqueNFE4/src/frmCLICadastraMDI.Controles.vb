' Handles shared behaviour for the client-register form's input controls. Entry, mouse-up and
' focus handlers select a control's text, keep its entry value in mValorOld and its name in
' ActiveControl_name, and show or hide the date filter panel. Paint handlers draw gradient
' backgrounds and outline input fields. Three methods read the database through gConnectSys: the
' scroll bar loads the record at its index in gsRecordCli, EXT_SelectSQL builds an extra column
' list from SysDadosAdic, and mSubMostraContato fills the contact grid for mnCodCli.
' mFunVerificaCampoPreenchidos walks a container recursively and writes one text line per filled
' field.
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs when a control is entered. It selects the text so typing replaces it and stores the
    ''' text as it was on entry in mValorOld.
    ''' </summary>
    Private Sub mSubControlEnter(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Members are called late-bound on sender, and On Error Resume Next skips any call that
        ' fails. A MaskedTextBox also matches this test, so its raw Text is what goes into
        ' mValorOld.
        If TypeOf (sender) Is TextBox Or TypeOf (sender) Is MaskedTextBox Then
            'Extender textbox

            On Error Resume Next
            sender.focus()

            ' A multiline box keeps its caret where it is rather than selecting everything.
            If sender.multiline = False Then
                sender.SelectAll()
            End If
            mValorOld = (sender.Text)
        Else
            If TypeOf (sender) Is MaskedTextBox Then
                On Error Resume Next
                sender.focus()
                sender.SelectAll()
                mValorOld = gFunGetValor_masked(sender)
            Else
                If TypeOf (sender) Is NumericUpDown Then
                    On Error Resume Next
                    sender.Select(0, sender.Text.Length)
                Else

                End If
            End If
        End If
        ' The name is recorded for every sender, including controls that match none of the
        ' branches.
        ActiveControl_name = sender.name

    End Sub

    ''' <summary>
    ''' Holds the name of the last control handled on mouse-up. Only the first click after moving to
    ''' another control selects all. Later clicks in the same control place the caret normally.
    ''' Before the first click p is Nothing, which VB compares as an empty string, so the first
    ''' click always selects.
    ''' </summary>
    Private p As String
    Private Sub mSubControlMouseUP(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If p <> sender.name Then
            If TypeOf (sender) Is TextBox Then
                'Extender textbox
                On Error Resume Next
                If sender.multiline = False Then
                    sender.SelectAll()
                End If
            Else
                If TypeOf (sender) Is MaskedTextBox Then
                    On Error Resume Next
                    sender.SelectAll()
                Else
                    If TypeOf (sender) Is NumericUpDown Then
                        On Error Resume Next

                        sender.Select(0, sender.Text.Length)
                    Else

                    End If
                End If
            End If
            p = sender.name
            ActiveControl_name = sender.name
        End If
    End Sub

    ''' <summary>
    ''' Shows the filter panel while one of the audit-date filter controls has focus and hides it
    ''' for any other control.
    ''' </summary>
    Private Sub mSubControlFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim vNomControl As String

        If TypeOf (sender) Is Control Then
            'Atualiza onde esta em mim
            vNomControl = CType(sender, Control).Name
            ' The text box inside a LansavanCombo30 has this fixed name, so the parent combo's name is
            ' used to match the filter controls.
            If vNomControl = "txt_LansavanCombo_pesquisa" Then vNomControl = sender.parent.name

            ' These twelve names are the creation and alteration date, user and range controls.
            ' Any other name, including an unnamed control, hides the panel.
            If vNomControl = "txtDtaAdt" Or vNomControl = "txtDtaEdt" Or vNomControl = "cboUsuAdt" Or vNomControl = "chkDtaCriIni" Or vNomControl = "txtDtaCriIni" Or vNomControl = "chkDtaCriFim" Or vNomControl = "txtDtaCriFim" Or vNomControl = "cboUsuEdt" Or vNomControl = "chkDtaAltIni" Or vNomControl = "txtDtaAltIni" Or vNomControl = "chkDtaAltFim" Or vNomControl = "txtDtaAltFim" Then

                mSubHabilitaPnlFiltro(True)

            Else
                mSubHabilitaPnlFiltro(False)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Showing returns at once if the panel is already visible, so BringToFront is not repeated.
    ''' Hiding always sets Visible to False and sends the panel back, even when it is already
    ''' hidden.
    ''' </summary>
    Sub mSubHabilitaPnlFiltro(vHab As Boolean)

        If vHab Then
            If pnlDataAdt.Visible = True Then Exit Sub
            pnlDataAdt.Visible = True
            pnlDataAdt.BringToFront()

            Exit Sub
        Else

        End If
        pnlDataAdt.Visible = False
        pnlDataAdt.SendToBack()

    End Sub
    ''' <summary>
    ''' Fills the whole panel with a vertical gradient from pale lavender to violet.
    ''' </summary>
    Private Sub pnlCursor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCursor.Paint
        Dim pnl As Control = sender
        Dim rec As New Rectangle(0, 0, pnl.Width, pnl.Height)
        Dim fill As Brush = New LinearGradientBrush(rec, Color.FromArgb(247, 244, 253), Color.FromArgb(220, 195, 255), LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(fill, rec)
    End Sub
    ''' <summary>
    ''' One handler serves the seven title panels pnlTitItens_0 to pnlTitItens_6. Each is filled
    ''' with a horizontal gradient, and the brush is disposed after use.
    ''' </summary>
    Private Sub pnlTitItens_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTitItens_1.Paint, pnlTitItens_0.Paint, pnlTitItens_2.Paint, pnlTitItens_3.Paint, pnlTitItens_4.Paint, pnlTitItens_5.Paint, pnlTitItens_6.Paint
        Dim pnl As Control = sender
        Dim rec As New Rectangle(0, 0, pnl.Width, pnl.Height)
        Dim fill As Brush = New LinearGradientBrush(rec, Color.FromArgb(255, 223, 140), Color.FromArgb(252, 241, 199), LinearGradientMode.Horizontal)

        e.Graphics.FillRectangle(fill, rec)
        fill.Dispose()
    End Sub
    ''' <summary>
    ''' Paints a diagonal gradient, then draws a 2-pixel outline on the container's surface at the
    ''' bounds of each TextBox, MaskedTextBox and LansavanCombo30 child. Other child types get no
    ''' outline.
    ''' </summary>
    Private Sub pnlCadCliente_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Tab_end_ent.Paint
        Dim pnl As Control = sender
        Dim rec As New Rectangle(0, 0, pnl.Width, pnl.Height)
        Dim fill As Brush = New LinearGradientBrush(rec, Color.FromArgb(252, 255, 244), Color.FromArgb(213, 213, 186), LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(fill, rec)
        fill.Dispose()


        Dim vGraphic As Graphics

        vGraphic = e.Graphics
        Dim myPen = New Pen(Color.FromArgb(220, 223, 164), 2)

        For Each obj As Control In sender.Controls
            If TypeOf (obj) Is TextBox Then
                Dim txT As TextBox = obj
                If txT.Multiline = False Then
                    ' AutoSize is turned off first so that the fixed 18-pixel height sticks. The
                    ' resize runs on every paint.
                    txT.AutoSize = False
                    txT.Height = 18
                End If
                vGraphic.DrawRectangle(myPen, New Rectangle(txT.Location, obj.Size))

            Else
                If TypeOf (obj) Is MaskedTextBox Then
                    obj.AutoSize = False
                    obj.Height = 18
                    vGraphic.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))

                Else
                    If TypeOf (obj) Is ixdeZa.LansavanCombo30 Then

                        obj.Height = 18
                        vGraphic.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))

                    Else

                    End If
                End If
            End If

        Next

        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Outlines the same input types as the tab handler, plus ComboBox and NumericUpDown, with a
    ''' dark-gray pen. It paints no background.
    ''' </summary>
    Private Sub pnlEdicao_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlEdicao.Paint
        Dim vGraphic As Graphics

        vGraphic = e.Graphics
        Dim myPen = New Pen(Drawing.Color.DarkGray, 2)

        For Each obj As Control In sender.Controls
            Dim vMsgErro As Boolean = True
            ' Only a string Tag is compared, so a control whose Tag is Nothing or another type is
            ' outlined. A control tagged "Invisivel" gets no outline.
            If VarType(obj.Tag) = vbString Then
                If obj.Tag = "Invisivel" Then vMsgErro = False
            End If
            If vMsgErro Then


                If TypeOf (obj) Is TextBox Then
                    Dim txT As TextBox = obj
                    If txT.Multiline = False Then
                        txT.AutoSize = False
                        txT.Height = 18
                    End If
                    vGraphic.DrawRectangle(myPen, New Rectangle(txT.Location, obj.Size))
                Else
                    If TypeOf (obj) Is MaskedTextBox Then
                        obj.AutoSize = False
                        obj.Height = 18
                        vGraphic.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))
                    Else
                        If TypeOf (obj) Is ixdeZa.LansavanCombo30 Then
                            obj.Height = 18
                            vGraphic.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))
                        Else
                            If TypeOf (obj) Is ComboBox Then
                                vGraphic.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))
                            Else
                                If TypeOf (obj) Is Windows.Forms.NumericUpDown Then
                                    vGraphic.DrawRectangle(myPen, New Rectangle(obj.Location, obj.Size))
                                Else


                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        myPen.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the main panel with a backward-diagonal purple gradient.
    ''' </summary>
    Private Sub pnlPrincipal_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlPrincipal.Paint
        Dim pnl As Control = sender
        Dim rec As New Rectangle(0, 0, pnl.Width, pnl.Height)
        Dim fill As Brush = New LinearGradientBrush(rec, Color.FromArgb(160, 135, 237), Color.FromArgb(200, 175, 255), LinearGradientMode.BackwardDiagonal)
        e.Graphics.FillRectangle(fill, rec)
    End Sub


    Private Sub txtColCodHis_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtColCodHis.Validating

    End Sub

    ''' <summary>
    ''' Setting Tag to "NaoProcura" lets code change Value without loading a record.
    ''' </summary>
    Private Sub VScroll1_ValueChanged(sender As Object, e As EventArgs) Handles VScroll1.ValueChanged
        'Move para o registro
        If VScroll1.Tag <> "NaoProcura" Then
            Dim n As Integer

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' The scroll value is used directly as an index into gsRecordCli, so the scroll bar's
            ' range must stay inside that list's bounds.
            gsRecordCli_cur = VScroll1.Value

            ' The record's SeqReg goes to gFunMostraTbl, and its result decides what
            ' gSubMostraTela shows. The search box is then set to the client name now on screen.
            n = gFunMostraTbl(gsRecordCli(gsRecordCli_cur).Item("SeqReg"), 0)
            gSubMostraTela(n)
            txtPesquisa.Text = txtNomCli.Text
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Else

        End If
    End Sub


    ''' <summary>
    ''' Builds a fragment of a SELECT column list for table vNomTab from its SysDadosAdic rows,
    ''' taken in Seq order. A row with no SQL gives a qualified column. Otherwise its SQL becomes an
    ''' aliased subquery. Example: rows (Fone, empty) and (Tot, "SELECT 1") for StCli give "
    ''' StCli.Fone ,  (SELECT 1) as Tot " once the last comma is cut.
    ''' </summary>
    Function EXT_SelectSQL(ByVal vNomTab As String) As String
        Dim cnn = New SqlConnection


        Dim rs As SqlDataReader = Nothing

        Dim mSql As String
        Dim mReturn As String

        'Cria o objeto de conexão e Abre o Banco de Dados
        Try
            cnn = New SqlConnection(gConnectSys)
            cnn.Open()
        Catch eSQL As Exception
            MsgBox(eSQL.Message)

            ' A failed connection returns the same empty string as a table with no rows, after
            ' showing the error text.
            Return ""
        End Try


        mSql = ""
        mSql = mSql & "SELECT "
        mSql = mSql & "   NomCampo, "
        mSql = mSql & "   SQL "
        mSql = mSql & "FROM "
        mSql = mSql & "   SysDadosAdic "
        mSql = mSql & "WHERE "
        ' Single quotes in the table name are doubled so the name stays inside the string literal.
        mSql = mSql & "   NomTab = '" & Replace(vNomTab, "'", "''") & "' "
        mSql = mSql & "ORDER BY "
        mSql = mSql & "   Seq "
        mReturn = ""
        If gSubOpenDynaset(cnn, mSql, rs, 0) Then
            Do While rs.Read

                If gFunMostra(rs, "SQL", "") = "" Then
                    mReturn = mReturn + "  " + vNomTab + "." + gFunMostra(rs, "NomCampo", "") + " ,"
                Else
                    mReturn = mReturn + "  (" + gFunMostra(rs, "SQL", "") + ") as " + gFunMostra(rs, "NomCampo", "") + " ,"
                End If
            Loop
        End If
        cnn.Close()

        ' The guard keeps an empty result from reaching Mid with a negative length. Only the final
        ' comma is removed, and the space before it stays.
        If Len(mReturn) > 0 Then
            mReturn = Mid(mReturn, 1, Len(mReturn) - 1)
        End If
        Return mReturn

    End Function

    ''' <summary>
    ''' Returns one line per filled, editable field under vObj in Controls order: the name, a tab,
    ''' then the value. A container of any other type is searched recursively, and a control with no
    ''' children adds nothing.
    ''' </summary>
    Public Function mFunVerificaCampoPreenchidos(vObj As Object) As String
        Dim vNomCampo As String
        Dim vMensagem As String

        vMensagem = ""
        For Each obj As Control In vObj.Controls

            vNomCampo = obj.Name

            If TypeOf (obj) Is TextBox Then
                With CType(obj, TextBox)
                    If .Enabled And .ReadOnly = False Then

                        ' Only text that is not blank after trimming is written, and it is written
                        ' trimmed.
                        If Trim(.Text) <> "" Then
                            vMensagem = vMensagem & vNomCampo & vbTab & Trim(.Text) & vbNewLine

                        End If
                    End If
                End With
            Else
                If TypeOf (obj) Is ComboBox Then
                    With CType(obj, ComboBox)
                        If .Enabled Then

                            ' The index is written, not the item text. With nothing selected,
                            ' SelectedIndex is -1 and the field is skipped.
                            If Trim(.SelectedIndex) >= 0 Then
                                vMensagem = vMensagem & vNomCampo & vbTab & Trim(.SelectedIndex) & vbNewLine

                            End If
                        End If
                    End With
                Else
                    If TypeOf (obj) Is CheckBox Then
                        With CType(obj, CheckBox)
                            If .Enabled Then
                                ' An unchecked box still produces a line. Only the indeterminate
                                ' state is left out.
                                If .CheckState <> CheckState.Indeterminate Then
                                    vMensagem = vMensagem & vNomCampo & vbTab & Trim(.CheckState) & vbNewLine
                                End If
                            End If
                        End With
                    Else
                        If TypeOf (obj) Is DateTimePicker Then
                            With CType(obj, DateTimePicker)
                                If .Enabled Then
                                    ' A date of 30 Dec 1899 counts as empty. Any other value is
                                    ' written as yyyyMMdd, for example 20240105.
                                    If .Value <> #12/30/1899# Then
                                        vMensagem = vMensagem & vNomCampo & vbTab & Format(.Value, "yyyyMMdd") & vbNewLine
                                    End If
                                End If
                            End With
                        Else
                            If TypeOf (obj) Is NumericUpDown Then
                                With CType(obj, NumericUpDown)
                                    If .ReadOnly = False Then
                                        If .Text <> "" Then
                                            ' Str gives a non-negative number a leading space, so
                                            ' 5 is written as " 5".
                                            vMensagem = vMensagem & vNomCampo & vbTab & Str(.Value) & vbNewLine
                                        End If
                                    End If
                                End With
                            Else
                                If TypeOf (obj) Is ixdeZa.LansavanCombo30 Then
                                    With CType(obj, ixdeZa.LansavanCombo30)
                                        If .Locked = False Then
                                            If Trim(.Text) <> "" Then
                                                ' LansavanCombo30 lines carry the Tag as a third column.
                                                vMensagem = vMensagem + vNomCampo + vbTab + .Text + vbTab + .Tag + ControlChars.Cr + ControlChars.Lf
                                            End If
                                        End If
                                    End With
                                Else
                                    ' Any other control, such as a panel or group box, is searched
                                    ' and its lines are added in place.
                                    vMensagem = vMensagem & mFunVerificaCampoPreenchidos(obj)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return vMensagem
    End Function

    ''' <summary>
    ''' Fills sprContato with the contacts of client mnCodCli, ordered by name. A self-join adds the
    ''' name of each contact's related contact as NomeRel.
    ''' </summary>
    Sub mSubMostraContato()
        Dim cnn = New SqlConnection

        Dim rs As SqlDataReader = Nothing

        'Cria o objeto de conexão e Abre o Banco de Dados
        Try
            cnn = New SqlConnection(gConnectSys)
            cnn.Open()
        Catch eSQL As Exception
            MsgBox(eSQL.Message)
            Exit Sub
        End Try

        Dim msql As String

        ' With no client, the grid is emptied and the open connection closed before any query
        ' runs.
        If mnCodCli = 0 Then
            sprContato.Rows.Clear()
            cnn.Close()
            Exit Sub
        End If
        msql = ""
        msql = msql & "SELECT "
        msql = msql & "   StContato.*, "
        msql = msql & "   StConRel.Nome AS NomeRel "
        msql = msql & "FROM "
        msql = msql & "   StContato "
        msql = msql & "   LEFT JOIN StContato AS StConRel "
        msql = msql & "      ON StConRel.SeqCli = StContato.RelCli AND "
        msql = msql & "         StConRel.SeqCon = StContato.RelCon "
        msql = msql & "WHERE "
        ' The global contact filter is added only when it is non-empty and BtnFiltro_0 is checked.
        If gsFiltroCon <> "" And BtnFiltro_0.Checked Then
            msql = msql & "   " & gsFiltroCon & " "
        End If
        msql = msql & "   StContato.SeqCli = " & Str(mnCodCli) & " "
        msql = msql & "ORDER BY  "
        msql = msql & "   StContato.Nome "
        sprContato.Rows.Clear()
        If gSubOpenDynaset(cnn, msql, rs, 0) Then
            Dim i As Integer
            'Adicionar um linha em branco
            Dim vPosição As Integer

            i = 0
            sprContato.Rows.Add()
            sprContato.Item(0, i).Value = ""
            sprContato.Item(1, i).Value = "<<TODOS>>"
            sprContato.Item(2, i).Value = "<<TODOS>>"

            Do While rs.Read
                sprContato.Rows.Add()
                i = i + 1
                gSubMostraLinhaCont(rs, i)
                ' vPosição remembers the row whose SeqCon equals the number in txtContatoPes.Tag.
                ' With no match it stays 0, which is the placeholder row. Example: Tag "2" that
                ' matches the third contact by name puts the current cell at row 3.
                If gFunMostra(rs, "SeqCon", 0) = Val(txtContatoPes.Tag) Then vPosição = i
            Loop
            rs.Close()
            ' i is above zero only when at least one contact was read. With no contacts, the grid
            ' holds just the placeholder and the current cell is left as it is.
            If i > 0 Then
                sprContato.CurrentCell = sprContato.Item(1, vPosição)
            End If

        End If

        cnn.Close()

    End Sub

End Class
