' Login dialog that gathers user id, password, database and server, prefilling them from registry
' settings, an INI file beside the executable and globals kept from an earlier display. OK trims
' the four fields into globals and only hides the form, so the caller reads those globals
' afterwards and a later display starts from them. Cancel ends the whole application.
Option Strict Off
Option Explicit On
Public Class frmUSULogin

    ''' <summary>
    ''' Fills the fields with fallback connection values, but keeps a database name the user has
    ''' already typed.
    ''' </summary>
    Private Sub cmdDefault_Click() Handles cmdDefault.Click
        Dim ls_path As String
        ls_path = GetSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Database_Vinc", "sydevikdb")
        txtIdeUsu.Text = "sa"
        txtSenha.Text = "<DEFAULT_PASSWORD>"
        If txtDatabase.Text = "" Then txtDatabase.Text = ls_path
        txtServer.Text = ".\SYDEVIK"
    End Sub

    Private Sub cmdSobre_Click()
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' Focus goes to the password on every activation, because the user id is normally already
    ''' filled in.
    ''' </summary>
    Private Sub frmUsuLogin_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtSenha.Focus()
    End Sub

    Private Sub frmUsuLogin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' An alpha of 150 out of 255 makes the panel background partly transparent.
        pnlLogin.BackColor = Color.FromArgb(150, 144, 238, 144)
        Dim ls_DataBase As String
        Dim ls_DataBase_Alt As String
        Dim li_Tamanho As Integer
        Dim ls_Maquina = gFunGetCurrentMachineName()

        lblTitulo.Text = "Login (" & gsVersionExt & ")"
        cmdCancela.Image = My.Resources.Resources.btn_cancel_16
        cmdOK.Image = My.Resources.Resources.btn_ok_16
        cmdDet.Image = My.Resources.Resources.ico_edit_16
        cmdDefault.Image = My.Resources.Resources.bot_Home_16
        cmdSobre.Image = My.Resources.Resources.btn_info_16
        cmdDefault.Visible = True
        cmdSobre.Visible = True


        ' The flag defaults to "S" when absent, so only the first load writes "N" and prefills
        ' both credentials; later loads prefill only the user id.
        If GetSetting("prjEstoqueNFE", "Login", "PriLogin", "S") = "S" Then
            SaveSetting("prjEstoqueNFE", "Login", "PriLogin", "N")
            txtIdeUsu.Text = "sa"
            txtSenha.Text = "<DEFAULT_PASSWORD>"
        Else
            txtIdeUsu.Text = "sa"
        End If

        ' A database name already held in the global, such as one set by an earlier OK, takes
        ' priority over the registry value.
        If gDtabaseName = "" Then
            ls_DataBase = GetSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Database", "sydevikdb")
        Else
            ls_DataBase = gDtabaseName
        End If

        ' The API writes into this 255-character buffer and returns how many characters it copied;
        ' longer INI values are cut off, and Mid keeps only the returned count, e.g. 8 characters
        ' of a 255-space buffer.
        ls_DataBase_Alt = Space(255)
        li_Tamanho = GetPrivateProfileString("DataBase", "Server", ".\sydevik", ls_DataBase_Alt, Len(ls_DataBase_Alt), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
        If li_Tamanho > 0 Then
            ' If the key is missing the API returns the default text, so the length is nonzero and
            ' the default becomes the server name.
            gServerName = Mid(ls_DataBase_Alt, 1, li_Tamanho)
        End If

        ls_DataBase_Alt = Space(255)
        ' Users are a semicolon-separated list; with the empty default nothing is read and no
        ' autocomplete source is set.
        li_Tamanho = GetPrivateProfileString("DataBase", "Users", "", ls_DataBase_Alt, Len(ls_DataBase_Alt), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
        If li_Tamanho > 0 Then
            Dim ls_string As String = Mid(ls_DataBase_Alt, 1, li_Tamanho)
            Dim x As New AutoCompleteStringCollection()
            ' The loop ends only when the call shortens ls_string to empty, so each call must
            ' remove the word it returns.
            Do While ls_string <> ""
                x.Add(gFunPegaPalDelimitado(ls_string, ";"))
            Loop
            txtIdeUsu.AutoCompleteCustomSource = x
        End If


        ls_DataBase_Alt = Space(255)
        li_Tamanho = GetPrivateProfileString("DataBase", "DataBases", "", ls_DataBase_Alt, Len(ls_DataBase_Alt), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
        If li_Tamanho > 0 Then
            Dim ls_string As String = Mid(ls_DataBase_Alt, 1, li_Tamanho)
            Dim x As New AutoCompleteStringCollection()
            Do While ls_string <> ""
                x.Add(gFunPegaPalDelimitado(ls_string, ";"))

            Loop
            txtDatabase.AutoCompleteCustomSource = x
        End If

        ls_DataBase_Alt = Space(255)
        ' The catalog value goes only into the global and is not shown on this form.
        li_Tamanho = GetPrivateProfileString("DataBase", "Catalogo", ".\sydevik", ls_DataBase_Alt, Len(ls_DataBase_Alt), My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini")
        If li_Tamanho > 0 Then
            gDtabaseAlt = Mid(ls_DataBase_Alt, 1, li_Tamanho)
        End If


        On Error GoTo 0
        txtDatabase.Text = ls_DataBase
        ' The server box shows gServerName, which keeps its earlier value if the INI read returned
        ' zero characters.
        txtServer.Text = gServerName

        If ls_Maquina = "sydeviki5" Then
            txtIdeUsu.Text = "sa"
        End If


    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        gsUserId = Trim(txtIdeUsu.Text)
        gsSenhaUsuario = Trim(txtSenha.Text)
        gDtabaseName = Trim(txtDatabase.Text)
        gServerName = Trim(txtServer.Text)
        ' Hiding rather than closing keeps this default instance alive for the next display.
        Me.Hide()
    End Sub

    Private Sub cmdCancela_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancela.Click
        End
    End Sub

    Private Sub cmdDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDet.Click
        ' The server is edited in the frmDBName dialog and copied back only when that dialog
        ' reports it was not cancelled.
        frmDBName.txtServer.Text = txtServer.Text
        frmDBName.ShowDialog()
        If frmDBName.mnCancel = False Then
            txtServer.Text = frmDBName.txtServer.Text
        End If
    End Sub

    Private Sub txtIdeUsu_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtIdeUsu.GotFocus
        ' Selecting all text lets the user overwrite the prefilled value by typing.
        txtIdeUsu.SelectAll()
    End Sub

    Private Sub txtSenha_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSenha.GotFocus
        txtSenha.SelectAll()
    End Sub

    Private Sub txtDatabase_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabase.GotFocus
        txtDatabase.SelectAll()
    End Sub

    Private Sub cmdSobre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSobre.Click
        frmAbout.ShowDialog()
    End Sub


End Class
