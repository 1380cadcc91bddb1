' Builds the client form's extra-field panel at run time from the SysDadosAdic rows whose NomTab
' is 'StCliente'. It also swaps the form's default Enter and Esc buttons off and on around a group
' of search inputs. EXT_LoadControls reads those rows in Seq order and records each field's name,
' type and SQL in mCampoExt. For each record it adds one row of controls to pnlFixoExt, with rows
' stacked vAltCtrl pixels apart. Each primary input is named "Ext_Txt_" plus the field name and
' carries the field name in AccessibleName, which ties the control to its column. Date and number
' rows also get hidden second-value controls whose names start with "Ext_Txt_ate_".
Imports System.Data.SqlClient
Imports ixdeZa

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

#Region "Extend"


    ''' <summary>
    ''' Shared GotFocus handler for the search-style inputs and cboFilial listed in Handles; a
    ''' control added there also gets the Leave handler below only if it is listed there too.
    ''' </summary>
    Private Sub txtPesquisa_GotFocus(sender As Object, e As System.EventArgs) Handles txtEndBai.GotFocus, txtEndUF.GotFocus, txtEndCid.GotFocus, txtEndNom.GotFocus, txtEndPai.GotFocus, txtEndCid_ent.GotFocus, txtEndBai_ent.GotFocus, txtEndUF_ent.GotFocus, txtEndNom_ent.GotFocus, cboFilial.GotFocus, txtNomFreCli.GotFocus, txtColHisDesc.GotFocus, txtPesquisa.GotFocus
        ' Clearing the form's default buttons while one of these inputs has focus keeps Enter and
        ' Esc from triggering cmdOk and cmdCancela.
        AcceptButton = Nothing
        CancelButton = Nothing

    End Sub

    ''' <summary>
    ''' Counterpart of the GotFocus handler above, wired to the same controls.
    ''' </summary>
    Private Sub txtPesquisa_Leave(sender As Object, e As System.EventArgs) Handles txtEndBai.Leave, txtEndUF.Leave, txtEndCid.Leave, txtEndNom.Leave, txtEndPai.Leave, txtEndCid_ent.Leave, txtEndBai_ent.Leave, txtEndUF_ent.Leave, txtEndNom_ent.Leave, cboFilial.Leave, txtNomFreCli.Leave, txtColHisDesc.Leave, txtPesquisa.Leave
        ' Puts back the default buttons that the GotFocus handler cleared, so Enter and Esc act on
        ' cmdOk and cmdCancela again once focus leaves these inputs.
        AcceptButton = cmdOk
        CancelButton = cmdCancela

    End Sub

    ''' <summary>
    ''' Rebuilds mCampoExt and adds the extra-field controls to pnlFixoExt, one row per SysDadosAdic
    ''' record. The controls are added without clearing the panel first, so a second call appends
    ''' another full set.
    ''' </summary>
    Public Sub EXT_LoadControls() 'Para Cliente

        Dim cnSQL As New SqlConnection
        Dim rsSQL As SqlDataReader = Nothing
        Dim vSQL As String
        Dim wY As Integer
        Dim wX As Integer
        Dim wSeq As Integer


        ' If the connection fails, the error is shown and the method returns before the ReDim
        ' below, so mCampoExt and the panel are left as they were.
        Try
            cnSQL = New SqlConnection(gConnectSys)
            cnSQL.Open()

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' ORDER BY Seq sets both the top-to-bottom order of the rows and their tab order, because
        ' wY and wSeq grow once per record.
        vSQL = "SELECT * FROM SysDadosAdic WHERE NomTab = 'StCliente' ORDER BY Seq"

        ' The array starts with one spare element. Each record grows it by one and fills index
        ' UBound-1, so the last slot stays empty. After two records UBound is 2, entries sit at 0
        ' and 1, and index 2 is blank. With no records, or a failed query, the array holds only
        ' the blank slot.
        ReDim mCampoExt(0)

        ' When gSubOpenDynaset does not return True, no controls are added and only the connection
        ' is closed.
        If gSubOpenDynaset(cnSQL, vSQL, rsSQL, 0) = True Then

            ' wY is the top of the current row and wX its left margin. wSeq feeds TabIndex, so tab
            ' order follows the records.
            wY = 3 'Posição Inicial
            wX = 7
            wSeq = 0

            Do While rsSQL.Read

                ' The array grows before the record is read, so the entry being filled is always
                ' the second to last.
                ReDim Preserve mCampoExt(UBound(mCampoExt) + 1)
                mCampoExt(UBound(mCampoExt) - 1).Campo = gFunMostra(rsSQL, "NomCampo", "")
                mCampoExt(UBound(mCampoExt) - 1).Tipo = gFunMostra(rsSQL, "Tipo", "")
                mCampoExt(UBound(mCampoExt) - 1).SQL = gFunMostra(rsSQL, "SQL", "")

                ' Tipo selects the set of controls. A Tipo that matches no Case adds no controls
                ' but keeps its mCampoExt entry, and still advances wY and wSeq below, which
                ' leaves an empty row in the panel.
                Select Case mCampoExt(UBound(mCampoExt) - 1).Tipo

                    Case "Texto"

                        Dim Label As New Label

                        ' Every labelled type uses this 84-pixel label, whose height equals the
                        ' row step vAltCtrl. Right alignment plus the trailing space set the
                        ' caption just left of the input.
                        Label.AutoSize = False
                        Label.Location = New Point(wX, wY)
                        Label.Size = New Size(84, vAltCtrl)
                        Label.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        Label.TextAlign = ContentAlignment.MiddleRight

                        Me.pnlFixoExt.Controls.Add(Label)

                        Dim TextBox As New TextBox
                        ' The "Ext_Txt_" prefix plus the field name is the Name that each type
                        ' gives its main input. The second value of a range uses "Ext_Txt_ate_"
                        ' instead.
                        TextBox.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        TextBox.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo

                        ' With wX at 7 and the label 84 wide, the box starts at x = 7 + 84 + 1 =
                        ' 92.
                        TextBox.Location = New Point(Label.Width + Label.Left + 1, wY)
                        TextBox.Size = New Size(200, 20)
                        TextBox.TabIndex = wSeq

                        AddHandler TextBox.TextChanged, AddressOf EXT_CampoExtTxt_TextChanged
                        Me.pnlFixoExt.Controls.Add(TextBox)

                    ' "Data", "dd/mm" and "mm/aaaa" build the same seven controls: label,
                    ' checkbox, picker, "Até" label, second checkbox, second picker and Formato
                    ' button. They differ only in the format string kept in both pickers' Tag.
                    Case "Data"

                        Dim Label As New Label

                        Label.AutoSize = False
                        Label.Location = New Point(wX, wY)
                        Label.Size = New Size(84, vAltCtrl)
                        Label.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        Label.TextAlign = ContentAlignment.MiddleRight
                        Me.pnlFixoExt.Controls.Add(Label)

                        Dim ChqNull As New CheckBox

                        ' The checkbox sits right after the label, at x = 92.
                        ChqNull.Name = "Ext_Chq_Dta_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull.Location = New Point(Label.Width + Label.Left + 1, wY)
                        ChqNull.Size = New Size(15, 15)
                        ChqNull.Text = ""
                        ' Tag holds the Name of the picker on this row, which links the checkbox
                        ' to the picker for CheckDateNull_CheckedChanged.
                        ChqNull.Tag = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull.Checked = False
                        AddHandler ChqNull.CheckedChanged, AddressOf CheckDateNull_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(ChqNull)

                        Dim Picker As New DateTimePicker

                        Picker.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo
                        ' The picker follows the 15-pixel checkbox, at x = 92 + 15 + 1 = 108.
                        Picker.Location = New Point(ChqNull.Width + ChqNull.Left + 1, wY)
                        Picker.Size = New Size(65, 20)
                        Picker.TabIndex = wSeq

                        Picker.Format = DateTimePickerFormat.Custom
                        Picker.CustomFormat = " " 'ponto no custom para que o formato retorne DE fato vazio
                        ' Date.FromOADate(0) is the OLE Automation base date, 30 December 1899.
                        ' Together with the blank CustomFormat, Checked False and Enabled False,
                        ' the picker starts with no date shown and cannot be edited.
                        Picker.Value = Date.FromOADate(0)
                        Picker.Checked = False
                        Picker.Enabled = False

                        ' The real display format lives in Tag, because CustomFormat is kept
                        ' blank. The "dd/mm" and "mm/aaaa" cases differ from this one only in this
                        ' string.
                        Picker.Tag = "dd/MM/yyyy"

                        AddHandler Picker.ValueChanged, AddressOf EXT_CampoExtDat_ValueChanged
                        Me.pnlFixoExt.Controls.Add(Picker)

                        ' The "Até" label, second checkbox, second picker and Formato button form
                        ' a second value to the right and all start hidden. This method never
                        ' makes them visible.
                        Dim Label2 As New Label

                        Label2.Name = "Ext_Lbl_Ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Label2.AutoSize = False
                        Label2.Location = New Point(Picker.Width + Picker.Left + 1, wY)
                        Label2.Size = New Size(44, 20)
                        Label2.Text = "Até"
                        Label2.TextAlign = ContentAlignment.MiddleCenter
                        Label2.Visible = False
                        Me.pnlFixoExt.Controls.Add(Label2)

                        Dim ChqNull2 As New CheckBox

                        ChqNull2.Name = "Ext_Chq_Dta_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull2.Location = New Point(Label2.Width + Label2.Left + 1, wY)
                        ChqNull2.Size = New Size(15, 15)
                        ChqNull2.Text = ""
                        ' This checkbox's Tag points at the second picker, "Ext_Txt_ate_" plus the
                        ' field name, by the same linking rule as the first checkbox.
                        ChqNull2.Tag = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull2.Checked = False
                        ChqNull2.Visible = False
                        AddHandler ChqNull2.CheckedChanged, AddressOf CheckDateNull_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(ChqNull2)

                        ' Unlike the first picker, the second one gets no ValueChanged handler and
                        ' no AccessibleName.
                        Dim Picker2 As New DateTimePicker

                        Picker2.Name = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker2.Location = New Point(ChqNull2.Width + ChqNull2.Left + 1, wY)
                        Picker2.Size = New Size(65, 20)
                        ' Both pickers share the same TabIndex, because wSeq does not move within
                        ' a date row.
                        Picker2.TabIndex = wSeq

                        Picker2.Format = DateTimePickerFormat.Custom
                        Picker2.CustomFormat = " " 'ponto no custom para que o formato retorne DE fato vazio
                        Picker2.Value = Date.FromOADate(0)
                        Picker2.Checked = False
                        Picker2.Enabled = False
                        Picker2.Tag = "dd/MM/yyyy"
                        Picker2.Visible = False

                        Me.pnlFixoExt.Controls.Add(Picker2)

                        ' The Formato button closes the row and is handled by cmdFormat_Click, the
                        ' same handler for every date-type field.
                        Dim cmdForma As New Button
                        cmdForma.Name = "Ext_Btn_for_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        cmdForma.Location = New Point(Picker2.Width + Picker2.Left + 1, wY)
                        cmdForma.Size = New Size(55, 20)
                        cmdForma.Text = "Formato"
                        cmdForma.Visible = False

                        AddHandler cmdForma.Click, AddressOf cmdFormat_Click
                        Me.pnlFixoExt.Controls.Add(cmdForma)

                    ' Same layout as "Data". Only the pickers' Tag format differs.
                    Case "dd/mm"

                        'Formatado apenas DIA e MES

                        Dim Label As New Label

                        Label.AutoSize = False
                        Label.Size = New Size(84, vAltCtrl)
                        Label.Location = New Point(wX, wY)
                        Label.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        Label.TextAlign = ContentAlignment.MiddleRight
                        Me.pnlFixoExt.Controls.Add(Label)

                        Dim ChqNull As New CheckBox

                        ChqNull.Name = "Ext_Chq_Dta_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull.Location = New Point(Label.Width + Label.Left + 1, wY)
                        ChqNull.Size = New Size(15, 15)
                        ChqNull.Text = ""
                        ChqNull.Tag = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull.Checked = False
                        AddHandler ChqNull.CheckedChanged, AddressOf CheckDateNull_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(ChqNull)

                        Dim Picker As New DateTimePicker

                        Picker.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker.Location = New Point(ChqNull.Width + ChqNull.Left + 1, wY)
                        Picker.Size = New Size(65, 20)
                        Picker.TabIndex = wSeq

                        Picker.Format = DateTimePickerFormat.Custom
                        Picker.CustomFormat = " " 'ponto no custom para que o formato retorne DE fato vazio
                        Picker.Value = Date.FromOADate(0)
                        Picker.Checked = False
                        Picker.Enabled = False

                        ' Day and month only.
                        Picker.Tag = "dd/MM"

                        AddHandler Picker.ValueChanged, AddressOf EXT_CampoExtDat_ValueChanged
                        Me.pnlFixoExt.Controls.Add(Picker)

                        Dim Label2 As New Label

                        Label2.Name = "Ext_Lbl_Ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Label2.AutoSize = False
                        Label2.Location = New Point(Picker.Width + Picker.Left + 1, wY)
                        Label2.Size = New Size(44, 20)
                        Label2.Text = "Até"
                        Label2.TextAlign = ContentAlignment.MiddleCenter
                        Label2.Visible = False
                        Me.pnlFixoExt.Controls.Add(Label2)

                        Dim ChqNull2 As New CheckBox

                        ChqNull2.Name = "Ext_Chq_Dta_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull2.Location = New Point(Label2.Width + Label2.Left + 1, wY)
                        ChqNull2.Size = New Size(15, 15)
                        ChqNull2.Text = ""
                        ChqNull2.Tag = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull2.Checked = False
                        ChqNull2.Visible = False
                        AddHandler ChqNull2.CheckedChanged, AddressOf CheckDateNull_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(ChqNull2)

                        Dim Picker2 As New DateTimePicker

                        Picker2.Name = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker2.Location = New Point(ChqNull2.Width + ChqNull2.Left + 1, wY)
                        Picker2.Size = New Size(65, 20)
                        Picker2.TabIndex = wSeq

                        Picker2.Format = DateTimePickerFormat.Custom
                        Picker2.CustomFormat = " " 'ponto no custom para que o formato retorne DE fato vazio
                        Picker2.Value = Date.FromOADate(0)
                        Picker2.Checked = False
                        Picker2.Enabled = False
                        Picker2.Tag = "dd/MM"
                        Picker2.Visible = False

                        Me.pnlFixoExt.Controls.Add(Picker2)

                        Dim cmdForma As New Button
                        cmdForma.Name = "Ext_Btn_for_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        cmdForma.Location = New Point(Picker2.Width + Picker2.Left + 1, wY)
                        cmdForma.Size = New Size(55, 20)
                        cmdForma.Text = "Formato"
                        cmdForma.Visible = False

                        AddHandler cmdForma.Click, AddressOf cmdFormat_Click
                        Me.pnlFixoExt.Controls.Add(cmdForma)


                    ' Same layout as "Data", with a month and year format in the pickers' Tag.
                    Case "mm/aaaa"

                        Dim Label As New Label

                        Label.AutoSize = False
                        Label.Size = New Size(84, vAltCtrl)
                        Label.Location = New Point(wX, wY)
                        Label.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        Label.TextAlign = ContentAlignment.MiddleRight
                        Me.pnlFixoExt.Controls.Add(Label)

                        Dim ChqNull As New CheckBox

                        ChqNull.Name = "Ext_Chq_Dta_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull.Location = New Point(Label.Width + Label.Left + 1, wY)
                        ChqNull.Size = New Size(15, 15)
                        ChqNull.Text = ""
                        ChqNull.Tag = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull.Checked = False
                        AddHandler ChqNull.CheckedChanged, AddressOf CheckDateNull_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(ChqNull)

                        Dim Picker As New DateTimePicker

                        Picker.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker.Location = New Point(ChqNull.Width + ChqNull.Left + 1, wY)
                        Picker.Size = New Size(65, 20)
                        Picker.TabIndex = wSeq

                        Picker.Format = DateTimePickerFormat.Custom
                        Picker.CustomFormat = " " 'ponto no custom para que o formato retorne DE fato vazio
                        Picker.Value = Date.FromOADate(0)
                        Picker.Checked = False
                        Picker.Enabled = False

                        ' Month and year only.
                        Picker.Tag = "MM/yyyy"

                        AddHandler Picker.ValueChanged, AddressOf EXT_CampoExtDat_ValueChanged
                        Me.pnlFixoExt.Controls.Add(Picker)

                        Dim Label2 As New Label

                        Label2.Name = "Ext_Lbl_Ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Label2.AutoSize = False
                        Label2.Location = New Point(Picker.Width + Picker.Left + 1, wY)
                        Label2.Size = New Size(44, 20)
                        Label2.Text = "Até"
                        Label2.TextAlign = ContentAlignment.MiddleCenter
                        Label2.Visible = False
                        Me.pnlFixoExt.Controls.Add(Label2)

                        Dim ChqNull2 As New CheckBox

                        ChqNull2.Name = "Ext_Chq_Dta_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull2.Location = New Point(Label2.Width + Label2.Left + 1, wY)
                        ChqNull2.Size = New Size(15, 15)
                        ChqNull2.Text = ""
                        ChqNull2.Tag = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        ChqNull2.Checked = False
                        ChqNull2.Visible = False
                        AddHandler ChqNull2.CheckedChanged, AddressOf CheckDateNull_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(ChqNull2)

                        Dim Picker2 As New DateTimePicker

                        Picker2.Name = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Picker2.Location = New Point(ChqNull2.Width + ChqNull2.Left + 1, wY)
                        Picker2.Size = New Size(65, 20)
                        Picker2.TabIndex = wSeq

                        Picker2.Format = DateTimePickerFormat.Custom
                        Picker2.CustomFormat = " " 'ponto no custom para que o formato retorne DE fato vazio
                        Picker2.Value = Date.FromOADate(0)
                        Picker2.Checked = False
                        Picker2.Enabled = False
                        Picker2.Tag = "MM/yyyy"
                        Picker2.Visible = False

                        Me.pnlFixoExt.Controls.Add(Picker2)

                        Dim cmdForma As New Button
                        cmdForma.Name = "Ext_Btn_for_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        cmdForma.Location = New Point(Picker2.Width + Picker2.Left + 1, wY)
                        cmdForma.Size = New Size(55, 20)
                        cmdForma.Text = "Formato"
                        cmdForma.Visible = False

                        AddHandler cmdForma.Click, AddressOf cmdFormat_Click
                        Me.pnlFixoExt.Controls.Add(cmdForma)

                    ' Number fields get a NumericUpDown instead of a picker, plus a hidden "Até"
                    ' label and a hidden second NumericUpDown for a second value. They get no
                    ' checkbox and no Formato button.
                    Case "Numero"

                        Dim Label As New Label

                        Label.AutoSize = False
                        Label.Size = New Size(84, vAltCtrl)
                        Label.Location = New Point(wX, wY)
                        Label.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        Label.TextAlign = ContentAlignment.MiddleRight
                        Me.pnlFixoExt.Controls.Add(Label)

                        Dim txtNum As New NumericUpDown
                        txtNum.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        txtNum.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo
                        txtNum.Top = wY
                        ' The offset is +2 here against +1 for the other types, so the box starts
                        ' at x = 93.
                        txtNum.Left = Label.Left + Label.Width + 2
                        txtNum.Width = 101

                        txtNum.TabIndex = wSeq

                        ' The Comp column gives the number of decimal places. A value of zero or
                        ' below, or the default 0, gives whole numbers. For example, Comp 2 shows
                        ' two digits after the separator.
                        If gFunMostra(rsSQL, "Comp", 0) > 0 Then

                            txtNum.DecimalPlaces = gFunMostra(rsSQL, "Comp", 0)

                        Else

                            txtNum.DecimalPlaces = 0
                        End If

                        ' Both boxes allow values from -999,999,999 to 999,999,999.
                        txtNum.Maximum = 999999999
                        txtNum.Minimum = -999999999
                        ' When focus moves into this control, the control being left does not
                        ' raise Validating.
                        txtNum.CausesValidation = False
                        AddHandler txtNum.ValueChanged, AddressOf EXT_CampoExtNum__ValueChanged
                        Me.pnlFixoExt.Controls.Add(txtNum)

                        ' wSeq rises here, again after the second box, and once more at the end of
                        ' the row, so a Numero row uses three tab indexes. Starting at 4, txtNum
                        ' gets 4, txtNum2 gets 5, and the next row starts at 7.
                        wSeq = wSeq + 1

                        Dim Label2 As New Label

                        Label2.Name = "Ext_Lbl_Ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        Label2.AutoSize = False
                        Label2.Location = New Point(txtNum.Width + txtNum.Left + 1, wY)
                        Label2.Size = New Size(44, 20)
                        Label2.Text = "Até"
                        Label2.TextAlign = ContentAlignment.MiddleCenter
                        Label2.Visible = False
                        Me.pnlFixoExt.Controls.Add(Label2)

                        ' The second box repeats the first box's decimal places and range. It has
                        ' no ValueChanged handler and no AccessibleName, and it starts hidden.
                        Dim txtNum2 As New NumericUpDown
                        txtNum2.Name = "Ext_Txt_ate_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        txtNum2.Location = New Point(Label2.Left + Label2.Width + 2, wY)
                        txtNum2.Size = New Size(101, 20)
                        txtNum2.TabIndex = wSeq
                        If gFunMostra(rsSQL, "Comp", 0) > 0 Then
                            txtNum2.DecimalPlaces = gFunMostra(rsSQL, "Comp", 0)
                        Else
                            txtNum2.DecimalPlaces = 0
                        End If
                        txtNum2.Maximum = 999999999
                        txtNum2.Minimum = -999999999
                        txtNum2.CausesValidation = False
                        txtNum2.Visible = False
                        Me.pnlFixoExt.Controls.Add(txtNum2)

                        wSeq = wSeq + 1

                    ' A check field carries its caption on the checkbox itself at wX, so it has no
                    ' separate label. It keeps the default CheckBox size.
                    Case "Check"

                        Dim CheckBox As New CheckBox
                        CheckBox.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        CheckBox.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo
                        CheckBox.Location = New Point(wX, wY)
                        CheckBox.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        CheckBox.TabIndex = wSeq
                        AddHandler CheckBox.CheckedChanged, AddressOf EXT_CampoExtChk_CheckedChanged
                        Me.pnlFixoExt.Controls.Add(CheckBox)

                    Case "Combo"

                        Dim Label As New Label

                        Label.AutoSize = False
                        Label.Size = New Size(84, vAltCtrl)
                        Label.Location = New Point(wX, wY)
                        Label.Text = Trim(gFunMostra(rsSQL, "Descricao", "")) & " "
                        Label.TextAlign = ContentAlignment.MiddleRight
                        Me.pnlFixoExt.Controls.Add(Label)

                        ' Combo fields use LansavanCombo30. The next lines give it its own
                        ' connection string, a query, and the Descricao and SeqReg columns of
                        ' TabExtend as its search and code fields.
                        Dim CboX As New LansavanCombo30

                        CboX.Name = "Ext_Txt_" & mCampoExt(UBound(mCampoExt) - 1).Campo
                        CboX.AccessibleName = mCampoExt(UBound(mCampoExt) - 1).Campo
                        CboX.Location = New Point(Label.Left + Label.Width + 1, wY)

                        CboX.Connect = gConnectSys
                        ' Single quotes in the field name are doubled before the name is placed in
                        ' the SQL text, so a name such as O'X becomes the literal 'O''X'.
                        CboX.SQL = "SELECT * FROM TabExtend WHERE NomCampo = '" & Replace(mCampoExt(UBound(mCampoExt) - 1).Campo, "'", "''") & "' "
                        CboX.CampoPesquisa = "Descricao"
                        CboX.CampoCodigo = "SeqReg"

                        ' FlaNoMatch follows what gFunPegaHabilitacao returns for "TABEXT", so it
                        ' can differ between runs without any change to this code.
                        If gFunPegaHabilitacao("TABEXT", 0) = True Then 'Sim
                            CboX.FlaNoMatch = True
                        Else
                            CboX.FlaNoMatch = False
                        End If
                        CboX.TabIndex = wSeq

                        ' Combo changes go to EXT_CampoExtCbo_Change through the control's Change
                        ' event.
                        AddHandler CboX.Change, AddressOf EXT_CampoExtCbo_Change

                        Me.pnlFixoExt.Controls.Add(CboX)

                End Select

                ' Every record, whatever its type, moves down one row of height vAltCtrl and one
                ' tab index. The nth row (counting from 0) has its top at 3 + n * vAltCtrl.
                wY = wY + vAltCtrl
                wSeq = wSeq + 1

            Loop

            ' The reader is closed inside the If, because it is only open when gSubOpenDynaset
            ' succeeded, and it is closed before the connection below.
            rsSQL.Close()

        End If

        ' Reached whether or not the query succeeded, so the connection opened above is closed on
        ' both paths.
        cnSQL.Close()

    End Sub

#End Region


End Class
