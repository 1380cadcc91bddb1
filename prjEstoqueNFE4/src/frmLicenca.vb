' Lets the user view and renew the program licence for the current company. On load and after each
' key change, gFunGetTrataSerial decodes a product key into an expiry date and a company id, and
' PreencheData shows that date and sets the shared gnLicVencida flag. A key comes either from a
' remote web service request or from manual entry after the serial box is unlocked. In both cases
' it is saved to SysEmpresa for the row gnSeqEmp and kept in gsChaveProd.
Imports System.Drawing.Drawing2D

Public Class frmLicenca

    Private Sub lblEMail_Click(sender As Object, e As EventArgs) Handles lblEMail.Click
        System.Diagnostics.Process.Start("mailto:contato@nortec.example")
    End Sub

    Private Sub frmLicenca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersao.Text = "Versão: " + gsVersionExt
        txtCodCgcCpf.Text = gsCNPJEmp

        ' The expired label follows the flag as it stood before this form ran; PreencheData below
        ' may change the flag but does not update this label.
        If gnLicVencida Then
            lblLicencaVencida.Visible = True
        Else
            lblLicencaVencida.Visible = False
        End If

        Dim vvencimento As Date
        Dim vEmpresa As String = Nothing
        If gFunGetTrataSerial(gsChaveProd, vvencimento, vEmpresa) Then

            txtNumSerie.Text = gsChaveProd

            Call PreencheData(vvencimento)
        End If

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint
        Dim Ctrl As Control = CType(sender, Control)
        Dim rect As New Rectangle(0, 0, Ctrl.Width, Ctrl.Height)

        ' Each repaint fills the whole panel with a diagonal dark-to-light green gradient, and
        ' Using disposes the brush afterwards.
        Using brush As System.Drawing.Brush = New LinearGradientBrush(rect, Color.FromArgb(0, 103, 52), Color.FromArgb(0, 215, 107), LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(brush, rect)
        End Using
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim sSql As String
        Dim sRetorno As String = ""

        ' Any error, including a failed service call, sets Err and execution carries on, so the
        ' Err.Number test below skips every update when the request failed.
        On Error Resume Next

        ' TLS 1.2 is set for the whole process before the service call.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Dim vLicenca As New br.com.sydevik.www2.validaempresa

        sRetorno = vLicenca.GeraChaveProduto(gsCNPJEmp)

        If Err.Number = 0 Then

            If IsNothing(sRetorno) Then
                gsChaveProd = ""
            Else
                ' A reply starting with "00:" means success and the rest is the key, so "00:ABC"
                ' gives "ABC". Any other reply clears the in-memory key.
                If Mid(sRetorno, 1, 3) = "00:" Then
                    gsChaveProd = Mid(sRetorno, 4)
                Else
                    gsChaveProd = ""

                End If
            End If

            'atualizar base com a chave
            If gsChaveProd <> "" Then
                sSql = "UPDATE SysEmpresa SET ChaveProd  = '" & Replace(gsChaveProd, "'", "''") & "' WHERE SeqReg = " & Trim(gnSeqEmp) & " "
                gFunExecutaSQL(sSql, False, "")
            End If


            Dim vvencimento As Date
            Dim vEmpresa As String = Nothing

            If gFunGetTrataSerial(gsChaveProd, vvencimento, vEmpresa) Then

                txtNumSerie.Text = gsChaveProd

                Call PreencheData(vvencimento)
            End If

        End If

        On Error GoTo 0

    End Sub

    Private Sub CmdFechar_Click(sender As Object, e As EventArgs) Handles CmdFechar.Click
        ' Hides rather than closes, so the form instance and its field values stay available.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Double-clicking this label unlocks the serial box. The Validating handler does nothing while
    ''' the box is read-only.
    ''' </summary>
    Private Sub Label6_DoubleClick(sender As Object, e As EventArgs) Handles Label6.DoubleClick
        txtNumSerie.ReadOnly = False
    End Sub

    Private Sub txtNumSerie_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtNumSerie.Validating
        Dim sSql As String
        If txtNumSerie.ReadOnly Then Exit Sub

        Dim vsSerie As String = txtNumSerie.Text

        Dim vvencimento As Date
        Dim vEmpresa As String = Nothing

        If gFunGetTrataSerial(vsSerie, vvencimento, vEmpresa) Then

            ' A key that decodes but belongs to a different company id is rejected and not saved.
            If gsCNPJEmp <> vEmpresa Then
                MsgBox("Número de série Incorreto")
                txtNumSerie.Text = ""
                Exit Sub
            End If

            Call PreencheData(vvencimento)

            sSql = ""

            sSql = "UPDATE SysEmpresa SET ChaveProd  = '" & Replace(vsSerie, "'", "''") & "' WHERE SeqReg = " & Trim(gnSeqEmp) & " "
            gFunExecutaSQL(sSql, False, "")

            gsChaveProd = vsSerie

            MsgBox("Serial Adicionada com exito")

        Else
            txtNumSerie.Text = ""
        End If

    End Sub

    Public Sub PreencheData(vDtaVen As Date)

        txtDtaVenc.Text = Format(vDtaVen, "dd/MM/yyyy")

        ' An expiry from one day ago up to 15 days ahead still counts as usable. The count shown
        ' is whole days left plus one, so an expiry exactly 5 days after Now shows 6.
        If vDtaVen <= DateAdd(DateInterval.Day, 15, Now) And vDtaVen >= DateAdd(DateInterval.Day, -1, Now) Then

            'dias de uso
            gnLicVencida = False
            txtDtaVenc.ForeColor = Color.FromArgb(255, 255, 192)
            txtDtaVenc.BackColor = Color.FromArgb(83, 198, 140)
            txtDtaVenc.Text = Format(vDtaVen, "dd/MM/yyyy") + " (" & Trim(DateDiff(DateInterval.Day, Now, vDtaVen) + 1) & ") dias de uso"

        ElseIf vDtaVen < DateAdd(DateInterval.Day, 1, Now) Then
            gnLicVencida = True
            txtDtaVenc.Text = Format(vDtaVen, "dd/MM/yyyy") & " Licença vencida"
            txtDtaVenc.ForeColor = Color.Black
            txtDtaVenc.BackColor = Color.Red

        Else
            ' Expiry is more than 15 days ahead.
            gnLicVencida = False
            txtDtaVenc.Text = Format(vDtaVen, "dd/MM/yyyy")
            txtDtaVenc.ForeColor = Color.Black
            txtDtaVenc.BackColor = Color.FromArgb(83, 198, 140)
        End If

    End Sub


End Class
