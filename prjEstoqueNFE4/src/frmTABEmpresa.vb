''' <summary>
''' Company registration (SysEmpresa): names, CNPJ, IE, tax regime, address, NF-e series and next
''' number, and the licence key (ChaveProd). frmMainNFE calls gSubMostraTela(SeqReg), shows the
''' form and, unless mnCancel, checks the licence key again from gsChaveProd.
''' </summary>
Public Class frmTABEmpresa

    ''' <summary>
    ''' True when closed without saving; False after a save.
    ''' </summary>
    Public mnCancel As Boolean
    ''' <summary>
    ''' Key of the company shown. BotOK_Click uses it in the WHERE of its UPDATE, so OK always
    ''' writes back to the row that gSubMostraTela loaded.
    ''' </summary>
    Dim mnSeqReg As Integer

    ''' <summary>
    ''' Loads company vSeqReg into the fields.
    ''' </summary>
    Public Sub gSubMostraTela(ByVal vSeqReg As Integer)
        Dim dbsPos As SqlClient.SqlDataReader = Nothing

        mnSeqReg = vSeqReg
        ' Starts as cancelled on every load. Only a successful BotOK_Click sets it to False, so
        ' closing the window any other way reports a cancel.
        mnCancel = True

        ' CodCRT as the NF-e reads it: 1 Simples Nacional, 2 Simples (excesso de sublimite),
        ' 3 regime normal (also what a NULL means).
        cboCodCRT.Items.Clear()
        cboCodCRT.Items.Add("1 - Simples Nacional")
        cboCodCRT.Items.Add("2 - Simples Nacional (excesso)")
        cboCodCRT.Items.Add("3 - Regime normal")
        ' Index 2 ("3 - Regime normal") is the default and stays selected when no row is found or
        ' the read fails.
        cboCodCRT.SelectedIndex = 2

        Try
            Dim lcCmd As New SqlClient.SqlCommand("SELECT * FROM SysEmpresa WHERE SeqReg = @SeqReg", gdbsys)
            lcCmd.Parameters.AddWithValue("@SeqReg", vSeqReg)
            dbsPos = lcCmd.ExecuteReader()
            If dbsPos.Read Then
                txtNomEmp.Text = gFunMostra(dbsPos, "NomEmp", "")
                txtRazSoc.Text = gFunMostra(dbsPos, "RazSoc", "")
                txtDocCGC.Text = gFunMostra(dbsPos, "DocCGC", "")
                txtDocIES.Text = gFunMostra(dbsPos, "DocIES", "")
                ' The stored code is clamped to 1..3 and shifted to a 0-based index. Stored 1
                ' gives index 0, and 3 gives index 2. The fallback 3 also gives index 2, 0 is
                ' raised to 1 and gives index 0, and 7 is lowered to 3 and gives index 2.
                cboCodCRT.SelectedIndex = Math.Min(Math.Max(Val(gFunMostra(dbsPos, "CodCRT", 3)), 1), 3) - 1
                txtEndNom.Text = gFunMostra(dbsPos, "EndNom", "")
                txtEndNum.Text = gFunMostra(dbsPos, "EndNum", "")
                txtEndCpl.Text = gFunMostra(dbsPos, "EndCpl", "")
                txtEndBai.Text = gFunMostra(dbsPos, "EndBai", "")
                txtEndCid.Text = gFunMostra(dbsPos, "EndCid", "")
                txtEndUFE.Text = gFunMostra(dbsPos, "EndUFE", "")
                txtEndCEP.Text = gFunMostra(dbsPos, "EndCEP", "")
                txtNumTelEmp.Text = gFunMostra(dbsPos, "NumTelEmp", "")
                txtEMailNFe.Text = gFunMostra(dbsPos, "EMailNFe", "")
                txtCodSerie.Text = gFunMostra(dbsPos, "CodSerie", "")
                txtCodUltNot.Text = gFunMostra(dbsPos, "CodUltNot", "")
                txtChaveProd.Text = gFunMostra(dbsPos, "ChaveProd", "")
            End If
            ' The reader is closed on both the success and the error path.
            dbsPos.Close()
        Catch ex As Exception
            If Not IsNothing(dbsPos) Then dbsPos.Close()
            MsgBox("Erro:" & ex.Message)
        End Try
    End Sub

    Private Sub BotCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        mnCancel = True
        Close()
    End Sub

    Private Sub BotOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim SQL As String

        ' The mask leaves only the digits in Text; the CNPJ is kept as 14 digits.
        If Len(txtDocCGC.Text) <> 14 Then
            MsgBox("CNPJ inválido")
            txtDocCGC.Focus()
            Exit Sub
        End If

        ' Only an UPDATE is built, with no INSERT. If no SysEmpresa row has mnSeqReg,
        ' ExecuteNonQuery changes nothing, but the session values below are still set.
        SQL = ""
        SQL = SQL & "UPDATE "
        SQL = SQL & "   SysEmpresa "
        SQL = SQL & "SET "
        SQL = SQL & "   NomEmp    = @NomEmp, "
        SQL = SQL & "   RazSoc    = @RazSoc, "
        SQL = SQL & "   DocCGC    = @DocCGC, "
        SQL = SQL & "   DocIES    = @DocIES, "
        SQL = SQL & "   CodCRT    = @CodCRT, "
        SQL = SQL & "   EndNom    = @EndNom, "
        SQL = SQL & "   EndNum    = @EndNum, "
        SQL = SQL & "   EndCpl    = @EndCpl, "
        SQL = SQL & "   EndBai    = @EndBai, "
        SQL = SQL & "   EndCid    = @EndCid, "
        SQL = SQL & "   EndUFE    = @EndUFE, "
        SQL = SQL & "   EndCEP    = @EndCEP, "
        SQL = SQL & "   NumTelEmp = @NumTelEmp, "
        SQL = SQL & "   EMailNFe  = @EMailNFe, "
        SQL = SQL & "   CodSerie  = @CodSerie, "
        SQL = SQL & "   CodUltNot = @CodUltNot, "
        SQL = SQL & "   ChaveProd = @ChaveProd "
        SQL = SQL & "WHERE "
        SQL = SQL & "   SeqReg = @SeqReg "
        Try
            Dim lcCmd As New SqlClient.SqlCommand(SQL, gdbsys)
            lcCmd.Parameters.AddWithValue("@NomEmp", Trim(txtNomEmp.Text))
            lcCmd.Parameters.AddWithValue("@RazSoc", Trim(txtRazSoc.Text))
            ' CNPJ and CEP go in as they are, without Trim, unlike the other text fields.
            lcCmd.Parameters.AddWithValue("@DocCGC", txtDocCGC.Text)
            lcCmd.Parameters.AddWithValue("@DocIES", Trim(txtDocIES.Text))
            ' Index 0..2 is written back as 1..3, the reverse of the mapping used when loading.
            lcCmd.Parameters.AddWithValue("@CodCRT", cboCodCRT.SelectedIndex + 1)
            lcCmd.Parameters.AddWithValue("@EndNom", Trim(txtEndNom.Text))
            lcCmd.Parameters.AddWithValue("@EndNum", Trim(txtEndNum.Text))
            lcCmd.Parameters.AddWithValue("@EndCpl", Trim(txtEndCpl.Text))
            lcCmd.Parameters.AddWithValue("@EndBai", Trim(txtEndBai.Text))
            lcCmd.Parameters.AddWithValue("@EndCid", Trim(txtEndCid.Text))
            lcCmd.Parameters.AddWithValue("@EndUFE", Trim(txtEndUFE.Text))
            lcCmd.Parameters.AddWithValue("@EndCEP", txtEndCEP.Text)
            lcCmd.Parameters.AddWithValue("@NumTelEmp", Trim(txtNumTelEmp.Text))
            lcCmd.Parameters.AddWithValue("@EMailNFe", Trim(txtEMailNFe.Text))
            lcCmd.Parameters.AddWithValue("@CodSerie", Trim(txtCodSerie.Text))
            lcCmd.Parameters.AddWithValue("@CodUltNot", Trim(txtCodUltNot.Text))
            lcCmd.Parameters.AddWithValue("@ChaveProd", Trim(txtChaveProd.Text))
            lcCmd.Parameters.AddWithValue("@SeqReg", mnSeqReg)
            lcCmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro:" & ex.Message)
            ' After an error the form stays open, mnCancel stays True and the session globals
            ' below keep their old values.
            Exit Sub
        End Try

        ' The session uses the saved company from now on; the caller checks the key next.
        gsCNPJEmp = txtDocCGC.Text
        gCNPJ = txtDocCGC.Text
        gsChaveProd = Trim(txtChaveProd.Text)

        ' The only place that reports success to the caller.
        mnCancel = False
        Close()
    End Sub

    Private Sub frmTABEmpresa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub
End Class
