Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' NF-e settings of the company gnSeqEmp. Each field's Tag is "key|default" ("key|default|value
''' when checked" for check boxes); the value is read with gFunPegaRegistro and saved with
''' gFunGravaRegistro.
''' </summary>
Public Class frmParametro

    ' Keys the library reads per company (gnSeqEmp); the others are read for company 1.
    Private Const mcChavesEmp As String = ";Path;cert;cert_NFCe;EMAIL_FROM;SMTP_SERVER;SMTP_PORT;SMTP_LOGIN;SMTP_SENHA;SMTP_SSL;SMTP_Outlook;"

    Private Function mFunSeqEmp(ByVal vChave As String) As Integer
        If InStr(mcChavesEmp, ";" & vChave & ";") > 0 And gnSeqEmp > 1 Then Return gnSeqEmp
        Return 1
    End Function

    ' Every field of the tab pages, in tab order.
    Private Function mFunCampos() As List(Of Control)
        Dim vLista As New List(Of Control)
        For Each vPag As TabPage In TabControl1.TabPages
            For Each vCtl As Control In vPag.Controls
                If vCtl.Tag IsNot Nothing AndAlso CStr(vCtl.Tag) <> "" Then vLista.Add(vCtl)
            Next
        Next
        Return vLista
    End Function

    Private Sub frmParametro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If gnSeqEmp > 1 Then Me.Text = Me.Text & " - Empresa " & Format(gnSeqEmp, "000")

        ' The certificates installed for the user, as "serial - subject".
        Dim vStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Try
            vStore.Open(OpenFlags.ReadOnly)
            For Each vCert As X509Certificate2 In vStore.Certificates
                cboCert.Items.Add(vCert.SerialNumber & " - " & vCert.GetNameInfo(X509NameType.SimpleName, False))
                cboCert_NFCe.Items.Add(vCert.SerialNumber & " - " & vCert.GetNameInfo(X509NameType.SimpleName, False))
            Next
            vStore.Close()
        Catch ex As Exception
        End Try

        For Each vCtl As Control In mFunCampos()
            Dim vTag() As String = Split(CStr(vCtl.Tag), "|")
            Dim vValor As String = gFunPegaRegistro(vTag(0), vTag(1), mFunSeqEmp(vTag(0)))

            If TypeOf vCtl Is CheckBox Then
                CType(vCtl, CheckBox).Checked = (vValor = vTag(2))
            Else
                vCtl.Text = vValor
            End If
        Next
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        For Each vCtl As Control In mFunCampos()
            Dim vTag() As String = Split(CStr(vCtl.Tag), "|")
            Dim vValor As String

            If TypeOf vCtl Is CheckBox Then
                ' Unchecked is "0" for the 0/1 flags and "" for the "S" flags.
                If CType(vCtl, CheckBox).Checked Then
                    vValor = vTag(2)
                ElseIf vTag(2) = "1" Then
                    vValor = "0"
                Else
                    vValor = ""
                End If
            ElseIf vCtl Is cboCert Or vCtl Is cboCert_NFCe Then
                ' Only the serial of a "serial - subject" entry is kept.
                vValor = Trim(Split(vCtl.Text, " - ")(0))
            Else
                vValor = Trim(vCtl.Text)
            End If
            gFunGravaRegistro(vTag(0), vValor, mFunSeqEmp(vTag(0)))
        Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
