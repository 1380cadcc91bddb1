''' <summary>
''' A dialog for editing two observation text boxes that reports how it was closed through a public
''' flag. OK and Cancel only set mnCancel and hide the form, so after ShowDialog the caller reads
''' mnCancel and the text boxes. The two insert buttons open frmGenSelCampo, build a field token
''' from its selection, and splice it, wrapped in &lt;&lt; &gt;&gt;, over the selection of the text
''' box chosen by the button's Tag.
''' </summary>
Public Class frmTABNatUF

    ''' <summary>
    ''' True after Cancel, False after OK; hiding instead of closing keeps the entered text
    ''' readable.
    ''' </summary>
    Public mnCancel As Boolean
    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        mnCancel = False
        Me.Hide()
    End Sub

    Private Sub cmdInsField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsField_0.Click, cmdInsField_1.Click
        Dim I As Integer
        Dim Vlr As String
        Dim sCampo As String
        Dim sFormato As String
        Dim sLabel As String
        Dim sMostra As String

        ' Tag 0 targets txtObsNota; any other value targets txtObsCorp.
        I = CInt(Val(sender.tag))

        frmGenSelCampo.ShowDialog()
        If Not frmGenSelCampo.mnCancel Then
            If frmGenSelCampo.msCampo <> "" Then
                sFormato = frmGenSelCampo.msFormato
                sLabel = frmGenSelCampo.msLabel
                sMostra = frmGenSelCampo.msMostra

                If Trim(frmGenSelCampo.msTabela) <> "" And frmGenSelCampo.msCampo <> "" Then
                    sCampo = frmGenSelCampo.msTabela & "." & frmGenSelCampo.msCampo
                Else
                    sCampo = frmGenSelCampo.msCampo
                End If

                ' The token becomes field|format|label|show; with no format, type "$" gets
                ' "#,##0.00", type "D" gets "dd/MM/yyyy", and any other type gets an empty format.
                If sFormato <> "" Then
                    sCampo = sCampo & "|" & sFormato
                Else
                    If frmGenSelCampo.msTipo = "$" Then
                        sCampo = sCampo & "|#,##0.00"
                    ElseIf frmGenSelCampo.msTipo = "D" Then
                        sCampo = sCampo & "|dd/MM/yyyy"
                    Else
                        sCampo = sCampo & "|"
                    End If
                End If

                If sLabel <> "" Then
                    sCampo = sCampo & "|" & sLabel
                Else
                    ' With no label, the field name plus a colon is used.
                    sCampo = sCampo & "|" & frmGenSelCampo.msCampo & ":"
                End If

                sCampo = sCampo & "|" & sMostra

                If I = 0 Then
                    If txtObsNota.SelectionStart > 0 Then
                        ' Mid is 1-based: for "abcdef" with SelectionStart 2 and SelectionLength
                        ' 1, this keeps "ab" and resumes at position 4 ("def"), so the token
                        ' replaces "c".
                        Vlr = Mid(txtObsNota.Text, 1, txtObsNota.SelectionStart) & "<<" & sCampo & ">>" & Mid(txtObsNota.Text, (txtObsNota.SelectionStart + txtObsNota.SelectionLength) + 1)
                    Else
                        ' At position 0, the selected characters are dropped and the token goes
                        ' first.
                        Vlr = "<<" & sCampo & ">>" & Mid(txtObsNota.Text, txtObsNota.SelectionLength + 1)
                    End If

                    txtObsNota.Text = Vlr

                Else
                    If txtObsCorp.SelectionStart > 0 Then
                        Vlr = Mid(txtObsCorp.Text, 1, txtObsCorp.SelectionStart) & "<<" & sCampo & ">>" & Mid(txtObsCorp.Text, (txtObsCorp.SelectionStart + txtObsCorp.SelectionLength) + 1)
                    Else
                        Vlr = "<<" & sCampo & ">>" & Mid(txtObsCorp.Text, txtObsCorp.SelectionLength + 1)
                    End If

                    txtObsCorp.Text = Vlr

                End If

            End If
        End If
    End Sub

    Private Sub frmTABNatUF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub

End Class
