''' <summary>
''' Lets the user pick a campaign from a list and reports the outcome through mnCancel and the
''' list's selection. mSubMostraTela fills the list before the form is shown: two fixed entries
''' first, then up to 100 campaigns, newest first. Selecting a real campaign (positive value)
''' enables the send button, which opens the detail form for that campaign.
''' </summary>
Public Class frmPRTCampanha

    ''' <summary>
    ''' True after Cancel, False after a confirmed OK; the caller reads it once the form hides.
    ''' </summary>
    Public mnCancel As Boolean

    Public Sub mSubMostraTela()
        Dim mdbsTmp As SqlClient.SqlDataReader = Nothing
        Dim mvListItems As ArrayList
        Dim mstrSQL As String

        ' Unbind before clearing, since Items cannot be cleared while a DataSource is set.
        lstCampanha.DataSource = Nothing
        lstCampanha.Items.Clear()

        mvListItems = New ArrayList
        mvListItems.Add(New ListItem("<<NENHUMA>>", 0))
        ' Sentinel values: 0 means none and -1 means create a new campaign; real SeqReg values are
        ' expected to be positive.
        mvListItems.Add(New ListItem("<<NOVA CAMPANHA>>", -1))

        mstrSQL = ""
        mstrSQL &= "SELECT TOP 100 "
        mstrSQL &= "   SeqReg , "
        mstrSQL &= "   Descricao , "
        mstrSQL &= "   DATA "
        mstrSQL &= "FROM "
        mstrSQL &= "   SysCampanha "
        mstrSQL &= "ORDER BY "
        mstrSQL &= "   SeqReg DESC "
        If gSubOpenDynaset(gdbsys, mstrSQL, mdbsTmp, 0) Then
            Do While mdbsTmp.Read
                mvListItems.Add(New ListItem(gFunMostra(mdbsTmp, "Descricao", ""), gFunMostra(mdbsTmp, "SeqReg", 0)))
            Loop
            mdbsTmp.Close()
        End If

        ' Set the member names before DataSource so the binding picks them up.
        lstCampanha.DisplayMember = "Tipo"
        lstCampanha.ValueMember = "Codigo"
        lstCampanha.DataSource = mvListItems
    End Sub

    Private Sub cmdCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancela.Click
        ' Cancel da Caixa de dialogo com destino
        ' sets flag e oculta formulário.
        mnCancel = True
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' valida se escolheu algum destino
        If lstCampanha.SelectedIndex < 0 Then
            MsgBox("Campanha não selecionada")
        Else
            mnCancel = False
            Me.Hide()
        End If

    End Sub

    Private Sub cmdEnvio_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnvio.Click

        If lstCampanha.SelectedIndex >= 0 Then
            frmPRTCampDet.mSubMostraTela(CLng(lstCampanha.SelectedValue))
            frmPRTCampDet.ShowDialog()
        End If

    End Sub

    Private Sub lstCampanha_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCampanha.SelectedIndexChanged
        ' For example, <<NOVA CAMPANHA>> (-1) and <<NENHUMA>> (0) both disable sending; only a
        ' stored campaign enables it.
        If lstCampanha.SelectedValue > 0 Then
            cmdEnvio.Enabled = True
        Else
            cmdEnvio.Enabled = False
        End If
    End Sub

    Private Sub frmPRTCampanha_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdCancela.Image = My.Resources.btn_cancel_16
        cmdOk.Image = My.Resources.btn_ok_16
    End Sub
End Class
