''' <summary>
''' Product registration (StCadPro), opened by frmMATLista. Add: the list calls gSubLimpaTela, sets
''' mnAddRec and mnModoAdd and shows the form. Edit or view: mSubHabTela(True/False), then
''' gSubMostraTela(CodPrd). After ShowDialog the list reloads from msCodPrd unless mnCancel.
''' </summary>
Public Class frmMATCadProduto

    Public mnChamadoPeloSpread As Boolean
    ''' <summary>
    ''' True while the product on screen is not in the table yet (the save inserts it).
    ''' </summary>
    Public mnAddRec As Boolean
    ''' <summary>
    ''' True when opened by "Adiciona": cmdSalvaSai then saves and clears the screen for the next
    ''' product instead of closing.
    ''' </summary>
    Public mnModoAdd As Boolean
    ''' <summary>
    ''' True until something is saved in this opening of the form.
    ''' </summary>
    Public mnCancel As Boolean
    ''' <summary>
    ''' Code of the last product saved (or loaded).
    ''' </summary>
    Public msCodPrd As String
    ''' <summary>
    ''' Sale price as loaded, so an edit that changes it also stamps DtPreco_Vend.
    ''' </summary>
    Dim mnPrecoOld As Decimal

    ''' <summary>
    ''' Clears the screen for a new product and proposes the next numeric code (highest numeric
    ''' CodPrd + 1, as many digits as gParCodigoMaterialFormato, e.g. "000042").
    ''' </summary>
    Public Sub gSubLimpaTela()
        mSubCarregaClasFis("")
        mSubHabTela(True)

        txtCodPrd.Text = ""
        Try
            Dim lcCmd As New SqlClient.SqlCommand("SELECT max(Convert(int, CodPrd)) FROM StCadPro WHERE ISNUMERIC(CodPrd) = 1", gdbsys)
            Dim lcMax As Object = lcCmd.ExecuteScalar()
            txtCodPrd.Text = Format(IIf(IsDBNull(lcMax) Or IsNothing(lcMax), 0, lcMax) + 1, New String("0", Len(gParCodigoMaterialFormato)))
        Catch ex As Exception
        End Try
        txtCodPrd.ReadOnly = False
        txtCodPrd.BackColor = Color.White

        txtCodInt.Text = ""
        txtDescricao.Text = ""
        txtUN.Text = "UN"
        txtSitTrib.Text = ""
        txtPreco_Vend.Text = ""
        txtPesoUnit.Text = ""
        txtCodEAN.Text = ""
        mnPrecoOld = 0

        mnAddRec = True
        mnCancel = True
    End Sub

    ''' <summary>
    ''' Loads product vCodPrd for editing; its code is the key and stays locked.
    ''' </summary>
    Public Sub gSubMostraTela(ByVal vCodPrd As String)
        Dim dbsPos As SqlClient.SqlDataReader = Nothing
        Dim lcClasFis As String = ""

        mnCancel = True
        msCodPrd = Trim(vCodPrd)
        Try
            Dim lcCmd As New SqlClient.SqlCommand("SELECT * FROM StCadPro WHERE CodPrd = @CodPrd", gdbsys)
            lcCmd.Parameters.AddWithValue("@CodPrd", Trim(vCodPrd))
            dbsPos = lcCmd.ExecuteReader()
            If dbsPos.Read Then
                txtCodPrd.Text = gFunMostra(dbsPos, "CodPrd", "")
                txtCodInt.Text = gFunMostra(dbsPos, "CodInt", "")
                txtDescricao.Text = gFunMostra(dbsPos, "Descricao", "")
                txtUN.Text = gFunMostra(dbsPos, "UN", "")
                lcClasFis = gFunMostra(dbsPos, "ClasFis", "")
                txtSitTrib.Text = gFunMostra(dbsPos, "SitTrib", "")
                txtPreco_Vend.Text = ""
                txtPesoUnit.Text = ""
                If Not IsDBNull(dbsPos!Preco_Vend) Then txtPreco_Vend.Text = gFunMostra(dbsPos, "Preco_Vend", 0)
                If Not IsDBNull(dbsPos!PesoUnit) Then txtPesoUnit.Text = gFunMostra(dbsPos, "PesoUnit", 0)
                mnPrecoOld = gFunMostra(dbsPos, "Preco_Vend", 0)
                txtCodEAN.Text = gFunMostra(dbsPos, "CodEAN", "")
            End If
            dbsPos.Close()
        Catch ex As Exception
            If Not IsNothing(dbsPos) Then dbsPos.Close()
            MsgBox("Erro:" & ex.Message)
        End Try
        mSubCarregaClasFis(lcClasFis)

        txtCodPrd.ReadOnly = True
        txtCodPrd.BackColor = BackColor
        mnAddRec = False
    End Sub

    ''' <summary>
    ''' False shows the product read-only (user without the MATALT right); True allows editing.
    ''' </summary>
    Public Sub mSubHabTela(ByVal vFlag As Boolean)
        pnlDados.Enabled = vFlag
        cmdOk.Enabled = vFlag
        cmdSalvaSai.Enabled = vFlag
    End Sub

    ''' <summary>
    ''' Fills the fiscal-class list from SysClasFiscal ("CodClas - NCM description") and selects
    ''' vCodClas; the first entry, empty, means no class.
    ''' </summary>
    Private Sub mSubCarregaClasFis(ByVal vCodClas As String)
        Dim dbsPos As SqlClient.SqlDataReader = Nothing

        cboClasFis.Items.Clear()
        cboClasFis.Items.Add("")
        cboClasFis.SelectedIndex = 0
        If gSubOpenDynaset(gdbsys, "SELECT CodClas, CodClasExt, Comp FROM SysClasFiscal ORDER BY CodClas", dbsPos, 0) Then
            Do While dbsPos.Read
                cboClasFis.Items.Add(gFunMostra(dbsPos, "CodClas", "") & " - " & gFunMostra(dbsPos, "CodClasExt", "") & " " & gFunMostra(dbsPos, "Comp", ""))
                If Trim(vCodClas) <> "" And gFunMostra(dbsPos, "CodClas", "") = Trim(vCodClas) Then
                    cboClasFis.SelectedIndex = cboClasFis.Items.Count - 1
                End If
            Loop
            dbsPos.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the screen to StCadPro (INSERT in add mode, UPDATE otherwise) and logs it. Returns
    ''' False, with a message, when nothing was written.
    ''' </summary>
    Private Function mFunGrava() As Boolean
        Dim SQL As String
        Dim lcCmd As SqlClient.SqlCommand

        mFunGrava = False
        If Trim(txtCodPrd.Text) = "" Then
            MsgBox("Codigo invalido")
            txtCodPrd.Focus()
            Exit Function
        End If
        If Trim(txtDescricao.Text) = "" Then
            MsgBox("Informe a descrição do produto")
            txtDescricao.Focus()
            Exit Function
        End If

        Try
            If mnAddRec Then
                ' A duplicate code shows a message and keeps the form open with nothing written.
                lcCmd = New SqlClient.SqlCommand("SELECT count(*) FROM StCadPro WHERE CodPrd = @CodPrd", gdbsys)
                lcCmd.Parameters.AddWithValue("@CodPrd", Trim(txtCodPrd.Text))
                If lcCmd.ExecuteScalar() > 0 Then
                    MsgBox("Código já existente")
                    Exit Function
                End If
                SQL = "INSERT INTO StCadPro (CodPrd, CodInt, Descricao, UN, ClasFis, SitTrib, Preco_Vend, PesoUnit, CodEAN, " & _
                      "FlaNaoMov, FlaComPreco, FlaInt, DT_INC, DtPreco_Vend) " & _
                      "VALUES (@CodPrd, @CodInt, @Descricao, @UN, @ClasFis, @SitTrib, @Preco_Vend, @PesoUnit, @CodEAN, " & _
                      "0, 0, 0, GETDATE(), GETDATE())"
            Else
                SQL = "UPDATE StCadPro SET CodInt = @CodInt, Descricao = @Descricao, UN = @UN, ClasFis = @ClasFis, " & _
                      "SitTrib = @SitTrib, Preco_Vend = @Preco_Vend, PesoUnit = @PesoUnit, CodEAN = @CodEAN"
                If mFunValor(txtPreco_Vend) IsNot DBNull.Value AndAlso txtPreco_Vend.Value <> mnPrecoOld Then
                    SQL = SQL & ", DtPreco_Vend = GETDATE()"
                End If
                SQL = SQL & " WHERE CodPrd = @CodPrd"
            End If

            lcCmd = New SqlClient.SqlCommand(SQL, gdbsys)
            lcCmd.Parameters.AddWithValue("@CodPrd", Trim(txtCodPrd.Text))
            ' Without an internal code the NF-e uses CodPrd (COALESCE(CodInt, CodMat)).
            lcCmd.Parameters.AddWithValue("@CodInt", IIf(Trim(txtCodInt.Text) = "", DBNull.Value, Trim(txtCodInt.Text)))
            lcCmd.Parameters.AddWithValue("@Descricao", Trim(txtDescricao.Text))
            lcCmd.Parameters.AddWithValue("@UN", Trim(txtUN.Text))
            lcCmd.Parameters.AddWithValue("@ClasFis", Trim(Split(cboClasFis.Text, " - ")(0)))
            lcCmd.Parameters.AddWithValue("@SitTrib", Trim(txtSitTrib.Text))
            lcCmd.Parameters.AddWithValue("@Preco_Vend", mFunValor(txtPreco_Vend))
            lcCmd.Parameters.AddWithValue("@PesoUnit", mFunValor(txtPesoUnit))
            lcCmd.Parameters.AddWithValue("@CodEAN", Trim(txtCodEAN.Text))
            lcCmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro:" & ex.Message)
            Exit Function
        End Try

        If mnAddRec Then
            Call mSubGravaLog("StCadPro", "INC", "Incluido o produto " + Trim(txtDescricao.Text), Trim(txtCodPrd.Text), 0, "", "", "")
        Else
            Call mSubGravaLog("StCadPro", "ALT", "Alterado o produto " + Trim(txtDescricao.Text), Trim(txtCodPrd.Text), 0, "", "", "")
        End If

        ' From here on the product is in the table: a further save updates it.
        msCodPrd = Trim(txtCodPrd.Text)
        mnPrecoOld = If(txtPreco_Vend.Text = "", 0D, txtPreco_Vend.Value)
        mnAddRec = False
        txtCodPrd.ReadOnly = True
        txtCodPrd.BackColor = BackColor
        mnCancel = False
        mFunGrava = True
    End Function

    ''' <summary>
    ''' An empty value box is stored as NULL, not zero. Value is read only when the box has text:
    ''' reading it on an empty box would put the previous number back.
    ''' </summary>
    Private Function mFunValor(ByVal vCampo As NumericUpDown) As Object
        If vCampo.Text = "" Then Return DBNull.Value
        Return vCampo.Value
    End Function

    ''' <summary>
    ''' "Salvar": saves and keeps the product on screen.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        mFunGrava()
    End Sub

    ''' <summary>
    ''' "Salva e Inclui" in add mode (saves and clears for the next product); otherwise "Salvar e
    ''' sair".
    ''' </summary>
    Private Sub cmdSalvaSai_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalvaSai.Click
        If Not mFunGrava() Then Exit Sub
        If mnModoAdd Then
            Dim lcCodPrd As String = msCodPrd
            gSubLimpaTela()
            ' Something was saved in this opening, so the list still reloads at that product.
            msCodPrd = lcCodPrd
            mnCancel = False
            txtDescricao.Focus()
        Else
            Close()
        End If
    End Sub

    Private Sub BotCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        Close()
    End Sub

    Private Sub frmMATCadProduto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
        cmdSalvaSai.Image = My.Resources.btn_saveexit_16
        ' The internal code is shown only where the program works with it (gParCodMatInt).
        txtCodInt.Visible = (gParCodMatInt <> 0)
        Label2.Visible = (gParCodMatInt <> 0)
        txtPreco_Vend.DecimalPlaces = gParMatCasaDecVend
    End Sub
End Class
