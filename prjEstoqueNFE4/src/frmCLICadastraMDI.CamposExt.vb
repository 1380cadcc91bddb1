' Fills, shows and saves the extra fields of this form. Each field is described in mCampoExt by a
' Tipo and a Campo column name, and its controls sit in pnlFixoExt under names built from a prefix
' plus Campo. EXT_LimpaCampo and EXT_MostraCampo fill those controls, from blanks or from the
' current reader row. EXT_HabilitaCampo switches them between edit and view, EXT_HabFiltro shows
' the upper-range controls used for filtering, and EXT_UpdateSQL turns the current values back
' into SQL assignment fragments. The change handlers raise the shared vFlaAlt flag, and the combo
' handler can insert a new TabExtend description and keep its id in the control's Tag. The rest of
' the file keeps the date filter checkboxes and their summary texts in step.
Imports System.Data.SqlClient
Imports ixdeZa
Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Text
Imports System.Linq

Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

#Region "Extensao cadastro"

    ''' <summary>
    ''' Switches every control placed directly in pnlFixoExt between edit mode (vHab True) and view
    ''' mode. It goes by control type, not by mCampoExt, so companion controls such as the date
    ''' checkboxes and range pickers are switched too.
    ''' </summary>
    Sub EXT_HabilitaCampo(ByVal vHab As Boolean)
        '******************************************************
        ' Função Habilita os campos fora do Frame Fixo
        '******************************************************

        Dim objControl As Control
        For Each objControl In pnlFixoExt.Controls
            If TypeOf (objControl) Is DateTimePicker Then
                With CType(objControl, DateTimePicker)
                    If vHab Then
                        ' The OLE-automation zero date is the "no date" marker throughout this
                        ' file. In edit mode such a picker is shown blank and left disabled and
                        ' unchecked, while a real date is shown as yyyy-MM-dd and enabled.
                        If .Value = Date.FromOADate(0) Then
                            .Format = DateTimePickerFormat.Custom
                            .CustomFormat = " "
                            .Enabled = False
                            .Checked = False
                        Else
                            .Format = DateTimePickerFormat.Custom
                            .CustomFormat = "yyyy-MM-dd"
                            .Enabled = True
                            .Checked = True
                        End If
                    Else
                        ' Leaving edit mode only disables the picker; its format is left as it
                        ' was.
                        .Enabled = False
                        .BackColor = pnlFixoExt.BackColor
                    End If

                End With

                'Mesma coisa que a outros campos
            ElseIf TypeOf (objControl) Is TextBox Then

                With CType(objControl, TextBox)
                    .ReadOnly = Not vHab
                    ' Text and numeric boxes become ReadOnly, whereas checkboxes and combos are
                    ' disabled. IIf returns Object, so the Color reaches BackColor through late
                    ' conversion.
                    .BackColor = IIf(vHab, Color.White, pnlFixoExt.BackColor)
                End With

            ElseIf TypeOf (objControl) Is NumericUpDown Then

                With CType(objControl, NumericUpDown)
                    .ReadOnly = Not vHab
                    .BackColor = IIf(vHab, Color.White, pnlFixoExt.BackColor)
                End With

            ElseIf TypeOf (objControl) Is CheckBox Then

                With CType(objControl, CheckBox)
                    .Enabled = vHab
                    .BackColor = IIf(vHab, Color.White, pnlFixoExt.BackColor)
                End With
            ElseIf TypeOf (objControl) Is ComboBox Then

                With CType(objControl, ComboBox)
                    .Enabled = vHab
                    .BackColor = IIf(vHab, Color.White, pnlFixoExt.BackColor)
                End With

            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads each extended field from the current row of rsQuery, so the caller must already have
    ''' positioned the reader with Read. The control is found by "Ext_Txt_" plus the column name,
    ''' and a missing control makes the With block fail on Nothing.
    ''' </summary>
    Sub EXT_MostraCampo(ByVal rsQuery As SqlDataReader)
        '******************************************************
        ' Função Mostra campo
        '******************************************************

        Dim vCont As Integer
        ' The bound stops one short of UBound, so the last slot of mCampoExt is not visited: with
        ' UBound 4, indexes 0 to 3 are read. Every loop over mCampoExt in this file uses the same
        ' bound.
        For vCont = 0 To UBound(mCampoExt) - 1
            If mCampoExt(vCont).Tipo = "Texto" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), TextBox)
                    .Text = gFunMostra(rsQuery, mCampoExt(vCont).Campo, "")
                End With

            ElseIf mCampoExt(vCont).Tipo = "Data" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    ' All three date kinds pass the same helper the picker, its "Ext_Chq_Dta_"
                    ' checkbox and the raw column value, which may be DBNull. The kinds differ
                    ' only when written back in EXT_UpdateSQL.
                    gFunPreencheDatePicker(CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker), CType(pnlFixoExt.Controls("Ext_Chq_Dta_" & mCampoExt(vCont).Campo), CheckBox), rsQuery(mCampoExt(vCont).Campo))
                End With

            ElseIf mCampoExt(vCont).Tipo = "dd/mm" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    gFunPreencheDatePicker(CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker), CType(pnlFixoExt.Controls("Ext_Chq_Dta_" & mCampoExt(vCont).Campo), CheckBox), rsQuery(mCampoExt(vCont).Campo))

                End With

            ElseIf mCampoExt(vCont).Tipo = "mm/aaaa" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    gFunPreencheDatePicker(CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker), CType(pnlFixoExt.Controls("Ext_Chq_Dta_" & mCampoExt(vCont).Campo), CheckBox), rsQuery(mCampoExt(vCont).Campo))

                End With
            ElseIf mCampoExt(vCont).Tipo = "Numero" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), NumericUpDown)
                    ' NumericUpDown throws on a value outside its Minimum..Maximum, so the stored
                    ' number must fit the control's range.
                    .Value = gFunMostra(rsQuery, mCampoExt(vCont).Campo, 0)
                End With

            ElseIf mCampoExt(vCont).Tipo = "Check" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), CheckBox)
                    ' Only a stored 1 checks the box; 0, the null default and any other number
                    ' leave it unchecked.
                    If gFunMostra(rsQuery, mCampoExt(vCont).Campo, 0) = 1 Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With

            ElseIf mCampoExt(vCont).Tipo = "Combo" Then
                ' Each Combo field opens its own connection to gConnectSys and closes it after the
                ' lookup.
                Dim vSql As String
                Dim rsQuery1 As SqlDataReader = Nothing
                Dim rsCombo As SqlConnection = New SqlConnection
                Try
                    rsCombo = New SqlConnection(gConnectSys)
                    rsCombo.Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    ' A failed connection shows the message and leaves the loop, so this field and
                    ' all later ones keep their previous contents.
                    Exit For
                End Try
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), LansavanCombo30)
                    ' Tag keeps the stored id as read. Str in the query adds a leading space, so
                    ' id 7 yields "WHERE SeqReg =  7 ".
                    .Tag = gFunMostra(rsQuery, mCampoExt(vCont).Campo, 0)
                    vSql = "SELECT Descricao FROM TabExtend " & _
                            "WHERE SeqReg = " & Str(gFunMostra(rsQuery, mCampoExt(vCont).Campo, 0)) & " "
                    If gSubOpenDynaset(rsCombo, vSql, rsQuery1, 0) Then
                        If rsQuery1.Read Then
                            .Text = gFunMostra(rsQuery1, "Descricao", "")
                        Else
                            ' An id with no TabExtend row, such as the default 0, leaves the combo
                            ' text empty.
                            .Text = ""
                        End If
                        rsQuery1.Close()
                    End If
                    rsCombo.Close()
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets every extended field to its empty value. Combo fields lose their text and their Tag
    ''' is set to " 0".
    ''' </summary>
    Sub EXT_LimpaCampo()
        '******************************************************
        ' Função Limpa o campo
        '******************************************************
        Dim vCont As Integer
        For vCont = 0 To UBound(mCampoExt) - 1
            If mCampoExt(vCont).Tipo = "Texto" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), TextBox)
                    .Text = ""
                End With
            ElseIf mCampoExt(vCont).Tipo = "Data" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    ' Date fields are cleared by passing the vbNull constant, in place of a column
                    ' value, to the same helper EXT_MostraCampo uses.
                    gFunPreencheDatePicker(CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker), CType(pnlFixoExt.Controls("Ext_Chq_Dta_" & mCampoExt(vCont).Campo), CheckBox), vbNull)

                End With

            ElseIf mCampoExt(vCont).Tipo = "dd/mm" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    gFunPreencheDatePicker(CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker), CType(pnlFixoExt.Controls("Ext_Chq_Dta_" & mCampoExt(vCont).Campo), CheckBox), vbNull)

                End With

            ElseIf mCampoExt(vCont).Tipo = "mm/aaaa" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    gFunPreencheDatePicker(CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker), CType(pnlFixoExt.Controls("Ext_Chq_Dta_" & mCampoExt(vCont).Campo), CheckBox), vbNull)

                End With
            ElseIf mCampoExt(vCont).Tipo = "Numero" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), NumericUpDown)
                    .Value = CDec(0)
                End With

            ElseIf mCampoExt(vCont).Tipo = "Check" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), CheckBox)
                    .Checked = False
                End With
            ElseIf mCampoExt(vCont).Tipo = "Combo" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), LansavanCombo30)
                    .Text = ""
                    .Tag = Str(0)
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows or hides the "Ext_Txt_ate_" upper-bound control and its "Ext_Lbl_Ate_" label for date
    ''' and numeric fields, turning one value into a from–to range for filtering. Texto, Check and
    ''' Combo fields have no range controls and are skipped.
    ''' </summary>
    Sub EXT_HabFiltro(ByVal vHab As Boolean)
        '******************************************************
        ' Função Mostra ou oculta os campos de faixa do filtro
        '******************************************************
        Dim vCont As Integer
        For vCont = 0 To UBound(mCampoExt) - 1
            If mCampoExt(vCont).Tipo = "Data" Or mCampoExt(vCont).Tipo = "dd/mm" Or mCampoExt(vCont).Tipo = "mm/aaaa" Then

                CType(pnlFixoExt.Controls("Ext_Lbl_Ate_" & mCampoExt(vCont).Campo), Label).Visible = vHab
                CType(pnlFixoExt.Controls("Ext_Txt_ate_" & mCampoExt(vCont).Campo), DateTimePicker).Visible = vHab
                'Mesma coisa que a outros campos
                If mCampoExt(vCont).Tipo = "Data" Then
                    ' Only the plain Data kind has the extra "Ext_Btn_for_" button, and only its
                    ' two pickers are reset when the range is hidden.
                    CType(pnlFixoExt.Controls("Ext_Btn_for_" & mCampoExt(vCont).Campo), Button).Visible = vHab
                    If Not vHab Then
                        With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                            ' A CustomFormat of a single space marks a blank picker, so it stays
                            ' blank; otherwise the display returns to dd/MM/yyyy. Tag stores the
                            ' same pattern, matching how chkDtaNull_CheckedChanged takes a
                            ' picker's display format from its Tag.
                            If .CustomFormat <> " " Then
                                .CustomFormat = "dd/MM/yyyy"
                            End If
                            .Tag = "dd/MM/yyyy"
                        End With
                        With CType(pnlFixoExt.Controls("Ext_Txt_ate_" & mCampoExt(vCont).Campo), DateTimePicker)
                            If .CustomFormat <> " " Then
                                .CustomFormat = "dd/MM/yyyy"
                            End If
                            .Tag = "dd/MM/yyyy"
                        End With
                    End If

                End If

            ElseIf mCampoExt(vCont).Tipo = "Numero" Then
                CType(pnlFixoExt.Controls("Ext_Txt_ate_" & mCampoExt(vCont).Campo), NumericUpDown).Visible = vHab
                'mesma coisa que os outros campos do lado
                CType(pnlFixoExt.Controls("Ext_Lbl_Ate_" & mCampoExt(vCont).Campo), Label).Visible = vHab
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one assignment fragment per extended field from the values on screen and returns them
    ''' joined, or an empty string when no field is visited. Each fragment ends in " ;", Chr(0) and
    ''' two spaces; for example, a Texto field Obs holding it's gives " Obs     = 'it''s' ;".
    ''' </summary>
    Function EXT_UpdateSQL() As String
        '******************************************************
        ' Monta SQL para os campos extendidos
        '******************************************************
        Dim vSql As String = ""
        Dim vCont As Integer
        For vCont = 0 To UBound(mCampoExt) - 1
            If mCampoExt(vCont).Tipo = "Texto" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), TextBox)
                    ' Single quotes are doubled so the text stays inside its SQL literal.
                    vSql &= " " & mCampoExt(vCont).Campo & "     = '" & Replace(.Text, "'", "''") & "' ;" & Chr(0) & "  "
                End With
            ElseIf mCampoExt(vCont).Tipo = "Data" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    ' The zero-date marker is written as SQL null. Other dates become digit
                    ' strings in the kind's pattern: yyyyMMdd for Data, ddMM for dd/mm and MMyyyy
                    ' for mm/aaaa.
                    If .Value = Date.FromOADate(0) Then
                        vSql &= " " & mCampoExt(vCont).Campo & "     = null ;" & Chr(0) & "  "
                    Else
                        vSql &= " " & mCampoExt(vCont).Campo & "     = '" & Format(.Value, "yyyyMMdd") & "' ;" & Chr(0) & "  "
                    End If
                End With

            ElseIf mCampoExt(vCont).Tipo = "dd/mm" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    If .Value = Date.FromOADate(0) Then
                        vSql &= " " & mCampoExt(vCont).Campo & "     = null ;" & Chr(0) & "  "
                    Else
                        vSql &= " " & mCampoExt(vCont).Campo & "     = '" & Format(.Value, "ddMM") & "' ;" & Chr(0) & "  "
                    End If
                End With
            ElseIf mCampoExt(vCont).Tipo = "mm/aaaa" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), DateTimePicker)
                    If .Value = Date.FromOADate(0) Then
                        vSql &= " " & mCampoExt(vCont).Campo & "     = null ;" & Chr(0) & "  "
                    Else
                        vSql &= " " & mCampoExt(vCont).Campo & "     = '" & Format(.Value, "MMyyyy") & "' ;" & Chr(0) & "  "
                    End If
                End With
            ElseIf mCampoExt(vCont).Tipo = "Numero" Then
                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), NumericUpDown)
                    ' Str always uses a period as decimal separator and puts a leading space
                    ' before non-negative values, so 12.5 becomes " 12.5" whatever the regional
                    ' settings.
                    vSql &= " " & mCampoExt(vCont).Campo & "     = " & Str(.Value) & " ;" & Chr(0) & "  "
                End With
            ElseIf mCampoExt(vCont).Tipo = "Check" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), CheckBox)
                    vSql &= " " & mCampoExt(vCont).Campo & "     = " & IIf(.Checked, "1", "0") & " ;" & Chr(0) & "  "
                End With
            ElseIf mCampoExt(vCont).Tipo = "Combo" Then

                With CType(pnlFixoExt.Controls("Ext_Txt_" & mCampoExt(vCont).Campo), LansavanCombo30)
                    ' Val reads the numeric start of the Tag text, so " 7" gives 7, and an empty
                    ' or non-numeric text gives 0, written as " 0".
                    vSql &= " " & mCampoExt(vCont).Campo & "     = " & Str(Val(.Tag)) & " ;" & Chr(0) & "  "
                End With
            End If
        Next
        EXT_UpdateSQL = vSql

    End Function

    ''' <summary>
    ''' Runs for an extended combo with Retorno, whose numeric value becomes the Tag, and NoMatch,
    ''' which flags text that matched no entry. The field name is the control name after its first
    ''' eight characters, the length of the "Ext_Txt_" prefix.
    ''' </summary>
    Private Sub EXT_CampoExtCbo_Change(ByVal sender As Object, ByVal Retorno As Object _
                                       , ByVal Cancel As Boolean, ByVal NoMatch As Boolean _
                                       , ByVal vRet1 As Object, ByVal vRet2 As Object _
                                       , ByVal vRet3 As Object)
        '******************************************************
        ' Eventos dos campos extendidos
        '******************************************************
        Dim rsCombo As SqlConnection = New SqlConnection
        Dim vSql As String
        Dim rsQuery As SqlDataReader = Nothing
        Dim vNomCampo As String = Mid(sender.Name, 9)
        ' The form is marked as changed before the connection opens, so even a failed connection
        ' leaves vFlaAlt set.
        vFlaAlt = True
        Try
            rsCombo = New SqlConnection(gConnectSys)
            rsCombo.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        ' And does not short-circuit, so gFunPegaHabilitacao is called on every change. Without
        ' the TABEXT permission, unmatched text falls to the Else branch and Tag takes
        ' Val(Retorno).
        If NoMatch And gFunPegaHabilitacao("TABEXT", 0) Then
            If MsgBox("Descricao inexistente, deseja incluir ?", vbYesNo) = vbYes Then
                vSql = ""
                vSql &= "INSERT INTO TabExtend "
                vSql &= "("
                vSql &= "   NomCampo, "

                vSql &= "   Descricao "
                vSql &= ") VALUES ("
                vSql &= "   '" & Replace(vNomCampo, "'", "''") & "' , "
                vSql &= "   '" & Replace(Trim(sender.Text), "'", "''") & "' "
                vSql &= ") "
                ' The insert and GravaControle run in one batch so @@IDENTITY still holds the new
                ' TabExtend id. The next query finds that id in SysControle by @@SPID, which
                ' depends on using this same open connection.
                vSql &= "EXEC GravaControle @Identidade = @@IDENTITY "
                If gFunExeSQL(rsCombo, vSql, False, "") Then
                    vSql = "Select identidade FROM SysControle WHERE SPID = @@SPID "

                    If gSubOpenDynaset(rsCombo, vSql, rsQuery, 0) Then
                        If rsQuery.Read Then
                            ' The new row's id becomes the Tag, and the typed text stays as the
                            ' description.
                            sender.TAG = rsQuery("identidade")
                        Else
                            ' A missing SysControle row, a failed insert or a declined prompt all
                            ' clear the text and reset Tag to " 0", the state EXT_LimpaCampo also
                            ' produces.
                            sender.Text = ""
                            sender.TAG = Str(0)
                        End If
                        rsQuery.Close()
                    End If
                Else
                    sender.Text = ""
                    sender.TAG = Str(0)

                End If
            Else
                sender.Text = ""
                sender.TAG = Str(0)


            End If
        Else
            sender.TAG = Str(Val(Retorno))
        End If
        rsCombo.Close()
    End Sub
    ''' <summary>
    ''' These four handlers only raise vFlaAlt, the form's change flag; none carries a Handles
    ''' clause here.
    ''' </summary>
    Private Sub EXT_CampoExtChk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        vFlaAlt = True
    End Sub
    Private Sub EXT_CampoExtDat_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        vFlaAlt = True
    End Sub
    Private Sub EXT_CampoExtNum__ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        vFlaAlt = True
    End Sub
    Private Sub EXT_CampoExtTxt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        vFlaAlt = True
    End Sub
#End Region
    ''' <summary>
    ''' Each date checkbox keeps, in AccessibleName, the name of the DateTimePicker it drives in the
    ''' same parent. Checking shows the current time in the format stored in the picker's Tag;
    ''' unchecking blanks the display and sets the zero date, which this file treats as no date.
    ''' </summary>
    Private Sub chkDtaNull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkDtaAltIni.CheckedChanged, chkDtaAltFim.CheckedChanged, chkDtaCriFim.CheckedChanged, chkDtaCriIni.CheckedChanged
        With CType(sender.Parent.Controls(sender.accessiblename), DateTimePicker)
            If sender.checked Then
                .Format = DateTimePickerFormat.Custom
                .CustomFormat = .Tag
                .Value = Now
                .Enabled = True
                .Checked = True
            Else
                .Format = DateTimePickerFormat.Custom
                .CustomFormat = " "
                .Value = Date.FromOADate(0)
                .Enabled = False
                .Checked = False
            End If
        End With

    End Sub

    ''' <summary>
    ''' Within this file, only a cboUsuAdt selection change and a txtDtaAltIni text change refresh
    ''' the filter summaries.
    ''' </summary>
    Private Sub cboUsuAdt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUsuAdt.SelectedIndexChanged
        mSubFormaTxtFiltro_Data()
    End Sub

    Private Sub txtDtaAltIni_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDtaAltIni.TextChanged
        mSubFormaTxtFiltro_Data()

    End Sub
    ''' <summary>
    ''' Rebuilds two summary texts: txtDtaAdt from cboUsuAdt plus the txtDtaCri range, and txtDtaEdt
    ''' from cboUsuEdt plus the txtDtaAlt range. Index 0 of a user combo means no user and zero-date
    ''' pickers are skipped, so user Admin with only a start date gives "Admin -  de:" and a
    ''' dd/MM/yy date.
    ''' </summary>
    Sub mSubFormaTxtFiltro_Data()
        Dim Filtro As String = ""
        If cboUsuAdt.SelectedIndex > 0 Then
            Filtro = cboUsuAdt.Text & " - "
        End If
        If txtDtaCriIni.Value <> Date.FromOADate(0) Then
            Filtro &= " de:" & Format(txtDtaCriIni.Value, "dd/MM/yy")
        End If
        If txtDtaCriFim.Value <> Date.FromOADate(0) Then
            Filtro &= " até:" & Format(txtDtaCriFim.Value, "dd/MM/yy")
        End If
        txtDtaAdt.Text = Filtro

        Filtro = ""
        If cboUsuEdt.SelectedIndex > 0 Then
            Filtro = cboUsuEdt.Text & " - "
        End If
        If txtDtaAltIni.Value <> Date.FromOADate(0) Then
            Filtro &= " de:" & Format(txtDtaAltIni.Value, "dd/MM/yy")
        End If
        If txtDtaAltFim.Value <> Date.FromOADate(0) Then
            Filtro &= " até:" & Format(txtDtaAltFim.Value, "dd/MM/yy")
        End If
        txtDtaEdt.Text = Filtro

    End Sub
    ''' <summary>
    ''' Both buttons reload the data through gSubCarregaExtrato.
    ''' </summary>
    Private Sub cmdRefaz_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefaz_2.Click, cmdRecalc.Click
        gSubCarregaExtrato()
    End Sub


End Class
