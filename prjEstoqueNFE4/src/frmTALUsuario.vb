''' <summary>
''' Users and their rights (MDI child). A user is a SQL Server login with a user in this database
''' (role Operador), as sp_helpuser lists them; its SysFuncionario row (USERID = database user id)
''' holds the full name; its rights are SegHabilitacao rows (SeqUsu = user id, SeqSer =
''' SegAtividade.SeqReg, SeqEmp 0 = every company), which gFunPegaHabilitacao reads.
''' </summary>
Public Class frmTALUsuario

    ''' <summary>
    ''' Database user id (sysusers uid) of the user on screen; 0 while none is selected.
    ''' </summary>
    Dim mnSeqUsu As Integer
    ''' <summary>
    ''' True while a new user is being typed (Salvar creates the login first).
    ''' </summary>
    Dim mnAddRec As Boolean
    Dim mnCarregando As Boolean

    Private Sub frmTALUsuario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dbsPos As SqlClient.SqlDataReader = Nothing

        cmdAdic.Image = My.Resources.cmd_add_16
        cmdApaga.Image = My.Resources.btn_delete_16
        cmdOk.Image = My.Resources.btn_ok_16
        cmdFim.Image = My.Resources.ico_sair_16

        ' Every activity the menus and screens check, in the order of SegAtividade (sub-items
        ' follow their group, indented in NomAtv).
        sprAtividade.Rows.Clear()
        If gSubOpenDynaset(gdbsys, "SELECT SeqReg, NomAtv, CodAtv FROM SegAtividade ORDER BY SeqReg", dbsPos, 0) Then
            Do While dbsPos.Read
                sprAtividade.Rows.Add(gFunMostra(dbsPos, "SeqReg", 0), False, gFunMostra(dbsPos, "NomAtv", ""), gFunMostra(dbsPos, "CodAtv", ""))
            Loop
            dbsPos.Close()
        End If

        mSubCarregaUsuarios("")
    End Sub

    ''' <summary>
    ''' Lists the users (one row per database user with a login; dbo is the administrator) with
    ''' their full names and shows the one whose login is vIdeUsu, or the first.
    ''' </summary>
    Private Sub mSubCarregaUsuarios(ByVal vIdeUsu As String)
        Dim dbsPos As SqlClient.SqlDataReader = Nothing
        Dim lnRow As Integer = -1
        Dim vRow As DataGridViewRow

        mnCarregando = True
        sprUsuario.Rows.Clear()
        If gSubOpenDynaset(gdbsys, "sp_helpuser", dbsPos, 0) Then
            Do While dbsPos.Read
                Dim lcLogin As String = gFunMostra(dbsPos, "LoginName", "")
                Dim lcUser As String = gFunMostra(dbsPos, "UserName", "")
                Dim lnUid As Integer = gFunMostra(dbsPos, "UserID", 0)
                Dim lbExiste As Boolean = False
                ' sp_helpuser gives one row per role of the user.
                For Each vRow In sprUsuario.Rows
                    If vRow.Cells(0).Value = lnUid Then lbExiste = True
                Next
                If lcLogin <> "" And LCase(lcUser) <> "dbo" And Not lbExiste Then
                    sprUsuario.Rows(sprUsuario.Rows.Add(lnUid, lcLogin, "")).Tag = lcUser
                End If
            Loop
            dbsPos.Close()
        End If
        If gSubOpenDynaset(gdbsys, "SELECT USERID, NomeComp FROM SysFuncionario WHERE USERID IS NOT NULL", dbsPos, 0) Then
            Do While dbsPos.Read
                For Each vRow In sprUsuario.Rows
                    If vRow.Cells(0).Value = gFunMostra(dbsPos, "USERID", 0) Then vRow.Cells(2).Value = gFunMostra(dbsPos, "NomeComp", "")
                Next
            Loop
            dbsPos.Close()
        End If

        For Each vRow In sprUsuario.Rows
            If UCase(vRow.Cells(1).Value) = UCase(Trim(vIdeUsu)) Then lnRow = vRow.Index
        Next
        If lnRow = -1 And sprUsuario.Rows.Count > 0 Then lnRow = 0
        If lnRow >= 0 Then
            sprUsuario.CurrentCell = sprUsuario.Item(1, lnRow)
            mnCarregando = False
            mSubMostraUsuario(lnRow)
        Else
            mnCarregando = False
            mSubLimpaTela()
        End If
    End Sub

    ''' <summary>
    ''' Shows the user of grid row vRow and checks the activities it is enabled for.
    ''' </summary>
    Private Sub mSubMostraUsuario(ByVal vRow As Integer)
        Dim dbsPos As SqlClient.SqlDataReader = Nothing
        Dim lcHab As New List(Of Integer)

        mnAddRec = False
        mnSeqUsu = sprUsuario.Item(0, vRow).Value
        txtIdeUsu.Text = sprUsuario.Item(1, vRow).Value
        txtIdeUsu.ReadOnly = True
        txtNomeComp.Text = sprUsuario.Item(2, vRow).Value & ""
        txtSenha.Text = ""

        Try
            Dim lcCmd As New SqlClient.SqlCommand("SELECT SeqSer FROM SegHabilitacao WHERE SeqUsu = @SeqUsu", gdbsys)
            lcCmd.Parameters.AddWithValue("@SeqUsu", mnSeqUsu)
            dbsPos = lcCmd.ExecuteReader()
            Do While dbsPos.Read
                lcHab.Add(gFunMostra(dbsPos, "SeqSer", 0))
            Loop
            dbsPos.Close()
        Catch ex As Exception
            If Not IsNothing(dbsPos) Then dbsPos.Close()
            MsgBox("Erro:" & ex.Message)
        End Try
        For Each vLinha As DataGridViewRow In sprAtividade.Rows
            vLinha.Cells(1).Value = lcHab.Contains(vLinha.Cells(0).Value)
        Next
    End Sub

    ''' <summary>
    ''' Empty screen for a new user: login, full name and password are typed, rights checked.
    ''' </summary>
    Private Sub mSubLimpaTela()
        mnAddRec = True
        mnSeqUsu = 0
        txtIdeUsu.ReadOnly = False
        txtIdeUsu.Text = ""
        txtNomeComp.Text = ""
        txtSenha.Text = ""
        For Each vLinha As DataGridViewRow In sprAtividade.Rows
            vLinha.Cells(1).Value = False
        Next
    End Sub

    ''' <summary>
    ''' Runs vSQL on gdbsys with the values as @p0, @p1, ...; shows the error and returns False when
    ''' it fails.
    ''' </summary>
    Private Function mFunExecuta(ByVal vSQL As String, ByVal ParamArray vValor() As Object) As Boolean
        Dim lcCmd As New SqlClient.SqlCommand(vSQL, gdbsys)
        For lnInd As Integer = 0 To UBound(vValor)
            lcCmd.Parameters.AddWithValue("@p" & lnInd, vValor(lnInd))
        Next
        Try
            lcCmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            MsgBox("Erro:" & ex.Message)
            Return False
        End Try
    End Function

    Private Sub sprUsuario_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sprUsuario.SelectionChanged
        If mnCarregando Or sprUsuario.CurrentRow Is Nothing Then Exit Sub
        mSubMostraUsuario(sprUsuario.CurrentRow.Index)
    End Sub

    Private Sub cmdAdic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdic.Click
        mnCarregando = True
        sprUsuario.ClearSelection()
        mnCarregando = False
        mSubLimpaTela()
        txtIdeUsu.Focus()
    End Sub

    ''' <summary>
    ''' Saves the user on screen: a new one gets its login and database user first (role
    ''' Operador); a password typed for an existing user replaces its password. Then the full name
    ''' (SysFuncionario) and the checked rights (SegHabilitacao) are written.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim dbsPos As SqlClient.SqlDataReader = Nothing
        Dim lcIdeUsu As String = Trim(txtIdeUsu.Text)
        Dim SQL As String

        ' A check box still being edited counts too.
        sprAtividade.EndEdit()
        If lcIdeUsu = "" Then
            MsgBox("Informe o usuário")
            txtIdeUsu.Focus()
            Exit Sub
        End If

        If mnAddRec Then
            If Not mFunExecuta("EXEC sp_addlogin @p0, @p1, @p2", lcIdeUsu, txtSenha.Text, gDtabaseName) Then Exit Sub
            If Not mFunExecuta("EXEC sp_adduser @p0, @p0, 'Operador'", lcIdeUsu) Then Exit Sub
            Try
                Dim lcCmd As New SqlClient.SqlCommand("EXEC sp_helpuser @p0", gdbsys)
                lcCmd.Parameters.AddWithValue("@p0", lcIdeUsu)
                dbsPos = lcCmd.ExecuteReader()
                If dbsPos.Read Then mnSeqUsu = gFunMostra(dbsPos, "UserID", 0)
                dbsPos.Close()
            Catch ex As Exception
                If Not IsNothing(dbsPos) Then dbsPos.Close()
                MsgBox("Erro:" & ex.Message)
                Exit Sub
            End Try
        ElseIf mnSeqUsu = 0 Then
            Exit Sub
        ElseIf txtSenha.Text <> "" Then
            If Not mFunExecuta("EXEC sp_password NULL, @p0, @p1", txtSenha.Text, lcIdeUsu) Then Exit Sub
        End If

        Dim lcCmdHab As New SqlClient.SqlCommand("", gdbsys)
        SQL = ""
        SQL = SQL & "IF EXISTS (SELECT * FROM SysFuncionario WHERE USERID = @SeqUsu) "
        SQL = SQL & "   UPDATE SysFuncionario SET NomeComp = @NomeComp WHERE USERID = @SeqUsu "
        SQL = SQL & "ELSE "
        SQL = SQL & "   INSERT INTO SysFuncionario (CodFunc, NomFunc, NomeComp, USERID) VALUES (@IdeUsu, @IdeUsu, @NomeComp, @SeqUsu) "
        SQL = SQL & "DELETE FROM SegHabilitacao WHERE SeqUsu = @SeqUsu "
        For Each vLinha As DataGridViewRow In sprAtividade.Rows
            If vLinha.Cells(1).Value = True Then
                SQL = SQL & "INSERT INTO SegHabilitacao (SeqUsu, SeqSer, SeqEmp) VALUES (@SeqUsu, @Ser" & vLinha.Index & ", 0) "
                lcCmdHab.Parameters.AddWithValue("@Ser" & vLinha.Index, vLinha.Cells(0).Value)
            End If
        Next
        lcCmdHab.CommandText = SQL
        lcCmdHab.Parameters.AddWithValue("@SeqUsu", mnSeqUsu)
        lcCmdHab.Parameters.AddWithValue("@IdeUsu", lcIdeUsu)
        lcCmdHab.Parameters.AddWithValue("@NomeComp", Trim(txtNomeComp.Text))
        Try
            lcCmdHab.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro:" & ex.Message)
            Exit Sub
        End Try

        mSubCarregaUsuarios(lcIdeUsu)
    End Sub

    ''' <summary>
    ''' Removes the user on screen: its rights, the link of its SysFuncionario row, its database
    ''' user and its login.
    ''' </summary>
    Private Sub cmdApaga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApaga.Click
        If mnAddRec Or mnSeqUsu = 0 Or sprUsuario.CurrentRow Is Nothing Then Exit Sub

        If MsgBox("Confirma a exclusão do usuário " & txtIdeUsu.Text & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        If Not mFunExecuta("DELETE FROM SegHabilitacao WHERE SeqUsu = @p0 UPDATE SysFuncionario SET USERID = NULL WHERE USERID = @p0", mnSeqUsu) Then Exit Sub
        If Not mFunExecuta("EXEC sp_dropuser @p0", sprUsuario.CurrentRow.Tag) Then Exit Sub
        mFunExecuta("EXEC sp_droplogin @p0", Trim(txtIdeUsu.Text))

        mSubCarregaUsuarios("")
    End Sub

    Private Sub cmdFim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFim.Click
        Me.Close()
    End Sub

    Private Sub pnlComando_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlComando.Paint
        Dim objSender As Control = CType(sender, Control)
        Dim rBrush As Rectangle = New Rectangle(0, 0, objSender.Width, objSender.Height)
        Dim orangeBrush As Brush = New Drawing2D.LinearGradientBrush(rBrush, Color.FromArgb(255, 232, 187), Color.FromArgb(253, 202, 64), Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(orangeBrush, rBrush)
        orangeBrush.Dispose()
    End Sub
End Class
