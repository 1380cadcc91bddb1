' Supports the client registration form by counting visible clients and contacts into labels,
' checking the state registration for company-sized tax numbers, stripping leading zeros, and
' pairing date pickers with checkboxes that mark them empty. In each pairing, the checkbox's Tag
' names its picker within the same parent. The picker's own Tag keeps its display format while the
' blank format is shown, so the handler must run before a value is assigned.
Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    Public Sub mSubRecount()

        ' Both counts share one connection; if opening it fails, the message is shown and neither
        ' label changes.
        Dim vCn As New SqlClient.SqlConnection
        Dim vRs As SqlClient.SqlDataReader = Nothing
        Dim vSQL As String

        Try
            vCn = New SqlClient.SqlConnection(gConnectSys)
            vCn.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        vSQL = "SELECT Count(*) AS Qtde FROM StCliente "
        ' If client locking is off or the user holds CLIALL, every client is counted; otherwise
        ' only clients where the user is any of the three sellers, with nulls treated as 0.
        If gParLockClienteVend = 0 Or gFunPegaHabilitacao("CLIALL", 0) Then
        Else
            vSQL = vSQL & "WHERE "
            vSQL = vSQL & "  ("
            vSQL = vSQL & "    COALESCE(SeqVend,0) = " & Trim(gnUserID) & " OR "
            vSQL = vSQL & "    COALESCE(SeqVend1,0) = " & Trim(gnUserID) & " OR "
            vSQL = vSQL & "    COALESCE(SeqVend2,0) = " & Trim(gnUserID)
            vSQL = vSQL & "  )"
        End If

        If gSubOpenDynaset(vCn, vSQL, vRs, 0) Then
            If vRs.Read Then
                lblRecTot.Text = Trim(gFunMostra(vRs, "Qtde", 0))
            Else
                lblRecTot.Text = Trim(0)
            End If
            vRs.Close()
        End If

        vSQL = "SELECT Count(*) AS Qtde FROM StContato "
        If gParLockClienteVend = 0 Or gFunPegaHabilitacao("CLIALL", 0) Then
        Else
            vSQL = vSQL & "WHERE "
            ' Contacts are limited through their owning client, using the same three-seller rule
            ' as the client count.
            vSQL = vSQL & "  EXISTS (SELECT * FROM StCliente WHERE StCliente.SeqReg = StContato.SeqCli AND "
            vSQL = vSQL & "  ("
            vSQL = vSQL & "    COALESCE(SeqVend,0) = " & Trim(gnUserID) & " OR "
            vSQL = vSQL & "    COALESCE(SeqVend1,0) = " & Trim(gnUserID) & " OR "
            vSQL = vSQL & "    COALESCE(SeqVend2,0) = " & Trim(gnUserID)
            vSQL = vSQL & "  )"
            vSQL = vSQL & "  )"
        End If

        If gSubOpenDynaset(vCn, vSQL, vRs, 0) Then
            If vRs.Read Then
                lblRecTotCon.Text = Trim(gFunMostra(vRs, "Qtde", 0))
            Else
                lblRecTotCon.Text = Trim(0)
            End If
            vRs.Close()
        End If
        vCn.Close()

    End Sub


    Public Function mFunVerificaIE() As Boolean

        Dim vMsg As String = ""
        Dim vOK As Boolean

        If gParCodigoClienteCGC Then
            ' Only values longer than 11 characters, such as a 14-digit CNPJ rather than an
            ' 11-digit CPF, get the state registration check; shorter ones pass.
            If Len(Trim(gFunGetValor_masked(txtCodCli))) > 11 Then
                vOK = True
            Else
                vOK = False
            End If
        Else
            If Len(Trim(gFunGetValor_masked(txtCodCgcCpf))) > 11 Then
                vOK = True
            Else
                vOK = False
            End If
        End If

        If vOK Then
            If gFunCheckIE(txtEndUF.Text, txtCodReg.Text, vMsg) Then
            Else
                MsgBox(vMsg, MsgBoxStyle.Exclamation, "SydeVik - Nota Fiscal Eletrônica")
                Return False
            End If
        End If

        Return True

    End Function

    Public Function mFunSemZero(ByVal vTexto) As String
        Dim vI, vPos As Integer

        ' For "00123" the first non-zero is at position 3, giving "123"; an all-zero or empty text
        ' leaves vPos at 0 and is returned unchanged.
        For vI = 1 To Len(vTexto)
            If Mid(vTexto, vI, 1) <> 0 Then
                vPos = vI
                Exit For
            End If
        Next
        If vPos Then
            mFunSemZero = Mid(vTexto, vPos)
        Else
            mFunSemZero = vTexto
        End If

    End Function


    Public Sub gFunPreencheDatePicker(ByVal vDatePicker As DateTimePicker, ByVal vCheckNull As CheckBox, ByVal vValor As Object)

        If VarType(vValor) = vbNull Then
            vCheckNull.Checked = False
            ' The handler is called directly so the picker's format is restored before its value
            ' is set.
            CheckDateNull_CheckedChanged(vCheckNull, New EventArgs)
        Else
            vCheckNull.Checked = True
            CheckDateNull_CheckedChanged(vCheckNull, New EventArgs)
            vDatePicker.Value = vValor
        End If

    End Sub

    Private Sub CheckDateNull_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs)

        With CType(sender.parent.Controls(sender.tag), DateTimePicker)
            ' The real format is saved to Tag only once, before the blank " " format hides the
            ' date, so a recheck can restore it.
            If .CustomFormat <> " " And .Tag = "" Then .Tag = .CustomFormat
            If Not sender.checked Then
                .Format = DateTimePickerFormat.Custom
                .CustomFormat = " "
                .Value = Date.FromOADate(0)
                .Enabled = False
                .Checked = False
            Else
                .Format = DateTimePickerFormat.Custom
                .CustomFormat = .Tag
                ' A restored picker is editable only while the form is in edit mode.
                If mnModoEdt Then
                    .Enabled = True
                Else
                    .Enabled = False
                End If
                .Checked = True
            End If

        End With

    End Sub

End Class
