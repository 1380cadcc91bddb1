''' <summary>
''' Registration of a fiscal class (SysClasFiscal), opened by the generic list frmTALGenerico
''' through ShowListaForm: the list sets mnFormLista and mnChamadoPelaLista, calls gSubMostraTela
''' with the key ("" for a new class) and shows the form. After a save the list row is refreshed.
''' </summary>
Public Class frmTABClaFiscal
    ''' <summary>
    ''' mnAddRec = -1 means OK inserts a new row; mnAddRec = 0 with mnEdtRec = -1 means OK updates
    ''' the loaded one. Both become 0 after a successful save.
    ''' </summary>
    Dim mnAddRec As Integer
    Dim mnEdtRec As Integer
    ''' <summary>
    ''' Code the record had when loaded; it goes into grid column 0 (the list's key).
    ''' </summary>
    Dim mnCodClas As String

    Public mnFormLista As frmTALGenerico
    Public mnCancel As Integer
    Public mnChamadoPelaLista As Integer

    ''' <summary>
    ''' An empty code prepares a new class; any other code loads that class for editing.
    ''' </summary>
    Public Sub gSubMostraTela(ByVal vCodigo As String)
        Dim dbsPos As SqlClient.SqlDataReader = Nothing

        txtCodClas.Text = ""
        txtCodClasExt.Text = ""
        txtComp.Text = ""
        txtAliIPI.Text = ""
        txtVlrMVA.Text = ""
        txtCSTIPI.Text = ""
        txtcEnqIPI.Text = ""
        txtCEST.Text = ""

        If Trim(vCodigo) = "" Then
            txtCodClas.ReadOnly = False
            txtCodClas.BackColor = Color.White
            mnAddRec = -1
            mnEdtRec = -1
            mnCodClas = ""
        Else
            Try
                Dim lcCmd As New SqlClient.SqlCommand("SELECT * FROM SysClasFiscal WHERE CodClas = @CodClas", gdbsys)
                lcCmd.Parameters.AddWithValue("@CodClas", Trim(vCodigo))
                dbsPos = lcCmd.ExecuteReader()
                If dbsPos.Read Then
                    txtCodClas.Text = gFunMostra(dbsPos, "CodClas", "")
                    txtCodClasExt.Text = gFunMostra(dbsPos, "CodClasExt", "")
                    txtComp.Text = gFunMostra(dbsPos, "Comp", "")
                    ' A NULL rate leaves the box empty, so saving writes NULL back instead of 0.
                    If Not IsDBNull(dbsPos!AliIPI) Then txtAliIPI.Text = gFunMostra(dbsPos, "AliIPI", 0)
                    If Not IsDBNull(dbsPos!VlrMVA) Then txtVlrMVA.Text = gFunMostra(dbsPos, "VlrMVA", 0)
                    txtCSTIPI.Text = gFunMostra(dbsPos, "CSTIPI", "")
                    txtcEnqIPI.Text = gFunMostra(dbsPos, "cEnqIPI", "")
                    txtCEST.Text = gFunMostra(dbsPos, "CEST", "")
                End If
                dbsPos.Close()
            Catch ex As Exception
                If Not IsNothing(dbsPos) Then dbsPos.Close()
                MsgBox("Erro:" & ex.Message)
            End Try
            ' Existing record: the code is the key and stays locked; OK runs an UPDATE.
            txtCodClas.ReadOnly = True
            txtCodClas.BackColor = BackColor
            mnAddRec = 0
            mnEdtRec = -1
            mnCodClas = vCodigo
        End If
    End Sub

    Private Sub BotCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        ' The caller reads mnCancel: -1 when closed without saving, 0 after a save.
        mnCancel = -1
        Close()
    End Sub

    Private Sub BotOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim SQL As String
        Dim lcCmd As SqlClient.SqlCommand

        If Trim(txtCodClas.Text) = "" Then
            MsgBox("Codigo invalido")
            Exit Sub
        End If

        Try
            If (mnAddRec = -1) Then
                ' A duplicate code shows a message and keeps the form open with nothing written.
                lcCmd = New SqlClient.SqlCommand("SELECT count(*) FROM SysClasFiscal WHERE CodClas = @CodClas", gdbsys)
                lcCmd.Parameters.AddWithValue("@CodClas", Trim(txtCodClas.Text))
                If lcCmd.ExecuteScalar() > 0 Then
                    MsgBox("Código já existente")
                    Exit Sub
                End If
                SQL = "INSERT INTO SysClasFiscal (CodClas, CodClasExt, Comp, AliIPI, VlrMVA, CSTIPI, cEnqIPI, CEST) " & _
                      "VALUES (@CodClas, @CodClasExt, @Comp, @AliIPI, @VlrMVA, @CSTIPI, @cEnqIPI, @CEST)"
            ElseIf (mnEdtRec = -1) Then
                SQL = "UPDATE SysClasFiscal SET CodClasExt = @CodClasExt, Comp = @Comp, AliIPI = @AliIPI, VlrMVA = @VlrMVA, " & _
                      "CSTIPI = @CSTIPI, cEnqIPI = @cEnqIPI, CEST = @CEST WHERE CodClas = @CodClas"
            Else
                SQL = ""
            End If

            If SQL <> "" Then
                lcCmd = New SqlClient.SqlCommand(SQL, gdbsys)
                lcCmd.Parameters.AddWithValue("@CodClas", Trim(txtCodClas.Text))
                lcCmd.Parameters.AddWithValue("@CodClasExt", Trim(txtCodClasExt.Text))
                lcCmd.Parameters.AddWithValue("@Comp", Trim(txtComp.Text))
                lcCmd.Parameters.AddWithValue("@AliIPI", mFunValor(txtAliIPI))
                lcCmd.Parameters.AddWithValue("@VlrMVA", mFunValor(txtVlrMVA))
                lcCmd.Parameters.AddWithValue("@CSTIPI", Trim(txtCSTIPI.Text))
                lcCmd.Parameters.AddWithValue("@cEnqIPI", Trim(txtcEnqIPI.Text))
                lcCmd.Parameters.AddWithValue("@CEST", Trim(txtCEST.Text))
                lcCmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            MsgBox("Erro:" & ex.Message)
            Exit Sub
        End Try

        If (mnAddRec = -1) Then
            mnCodClas = Trim(txtCodClas.Text)
            ' A new grid row is added and made current, so the block below fills that row.
            If (mnChamadoPelaLista) Then
                mnFormLista.Grid1.Rows.Add()
                mnFormLista.Grid1.CurrentCell = mnFormLista.Grid1(1, mnFormLista.Grid1.RowCount() - 1)
            End If
        End If
        mnAddRec = 0
        mnEdtRec = 0

        ' Same columns as the list query: key, CodClas, CodClasExt, Comp, AliIPI, VlrMVA.
        If (mnChamadoPelaLista) Then
            Dim vRow As Int32
            vRow = mnFormLista.Grid1.SelectedCells(0).RowIndex
            mnFormLista.Grid1.Item(0, vRow).Value = mnCodClas
            mnFormLista.Grid1.Item(1, vRow).Value = Trim(txtCodClas.Text)
            mnFormLista.Grid1.Item(2, vRow).Value = Trim(txtCodClasExt.Text)
            mnFormLista.Grid1.Item(3, vRow).Value = Trim(txtComp.Text)
            mnFormLista.Grid1.Item(4, vRow).Value = Format(If(txtAliIPI.Text = "", 0D, txtAliIPI.Value), "#,##0.00")
            mnFormLista.Grid1.Item(5, vRow).Value = Format(If(txtVlrMVA.Text = "", 0D, txtVlrMVA.Value), "#,##0.00")
        End If

        mnCancel = 0
        Close()
    End Sub

    ''' <summary>
    ''' An empty value box is stored as NULL, not zero. Value is read only when the box has text:
    ''' reading it on an empty box would put the previous number back.
    ''' </summary>
    Private Function mFunValor(ByVal vCampo As NumericUpDown) As Object
        If vCampo.Text = "" Then Return DBNull.Value
        Return vCampo.Value
    End Function

    Private Sub frmTABClaFiscal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub
End Class
