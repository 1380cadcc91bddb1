' Handles the main window's administration, security and exit menu items, mostly by handing work
' to other forms or library objects through connection globals set elsewhere. The backup handler
' prompts for a folder and runs a SQL-DMO backup through a temporary backup device, removing the
' device again after success or failure. Logout closes the other forms and closes the database,
' shows a new login, reopens the database, then reloads the menu and listing.
Partial Public Class frmMainNFE
    Inherits System.Windows.Forms.Form

    Private Sub mnuAdmImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdmImp.Click
        Dim objEst As New NorreRen.modEnvia
        objEst = New NorreRen.modEnvia
        objEst.mSubImportaNFe(gServerName, gDtabaseName, gsUserId, gsSenhaUsuario, "")
        objEst = Nothing
    End Sub

    Private Sub mnuSegAltSenha_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSegAltSenha.Click
        frmUSUAlteraSenha.ShowDialog()
    End Sub

    Private Sub mnuTabUsu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTabUsu.Click
        ' Setting MdiParent before Show opens the user table as a child window inside this main
        ' form.
        frmTALUsuario.MdiParent = Me
        frmTALUsuario.Show()
        frmTALUsuario.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub mnuAdmBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdmBackup.Click
        Dim rsBackup As New SQLDMO.Backup2    'Objeto de Backup
        Dim oServer As New SQLDMO.SQLServer2   'Objeto referente ao servidor

        Dim mpBackupDevice As SQLDMO.BackupDevice  'Objeto referente ao Destino do Backup
        Dim sLocal As String 'Local do Banco de Dados
        Dim sArquivo As String


        ' The prompt is prefilled with the last folder kept in the application settings; the
        ' folder is saved again only after a successful backup.
        sLocal = GetSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Backup", "")
        sLocal = InputBox("Digite o local do Backup", "Backup", sLocal)

        If sLocal = "" OrElse Dir(sLocal, vbDirectory) = "" Then
            MsgBox("Diretorio inválido")
            Exit Sub
        Else
            ' A trailing backslash is stripped so the file name below can add its own separator;
            ' e.g. C:\Bak\ becomes C:\Bak.
            If Microsoft.VisualBasic.Right$(sLocal, 1) = "\" Then
                sLocal = Mid$(sLocal, 1, Len(sLocal) - 1)
            End If
        End If


        ' The name uses only the day of the month, so a backup on the 7th writes BACKUP07.bak, and
        ' on the 7th of a later month that file is deleted and rewritten.
        sArquivo = sLocal + "\BACKUP" + Format(Now, "dd") + ".bak"
        If Dir(sArquivo, vbNormal) <> "" Then
            Kill(sArquivo)
        End If


        ' From here on errors do not stop the handler; success or failure is judged only from Err
        ' after SQLBackup.
        On Error Resume Next

        mpBackupDevice = New SQLDMO.BackupDevice
        With mpBackupDevice
            .Type = SQLDMO.SQLDMO_DEVICE_TYPE.SQLDMODevice_DiskDump
            ' The device is registered under the database name plus "Bak", and the backup and the
            ' later Remove calls refer to it by that same name.
            .Name = gDtabaseName & "Bak"
            .PhysicalLocation = sArquivo
        End With

        'Definindo os atributos do objeto de Backup
        'ao objeto do Backup
        oServer.Connect(gServerName, gsUserId, gsSenhaUsuario)
        oServer.BackupDevices.Add(mpBackupDevice)
        rsBackup.Action = SQLDMO.SQLDMO_BACKUP_TYPE.SQLDMOBackup_Database
        rsBackup.Database = gDtabaseName
        rsBackup.Devices = gDtabaseName & "Bak"
        rsBackup.BackupSetDescription = "Full BackUp"
        rsBackup.BackupSetName = "By Sydevik"

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'Iniciando o Backup
        rsBackup.SQLBackup(oServer)

        If Err().Number = 0 Then
            Err().Number = 0
            oServer.BackupDevices.Remove(gDtabaseName & "Bak")
            oServer.BackupDevices.Refresh()
            SaveSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Backup", sLocal)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("Backup efetuado com sucesso")
        Else
            'Pasta selecionada invalida para Backup.
            If Err().Number = -2147218303 Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ' A length of 2 means only a drive such as D: was entered, once the trailing
                ' backslash was stripped, so the message asks for a folder inside it.
                If Len(sLocal) = 2 Then
                    MsgBox("Não se pode gravar na unidade " & sLocal & " selecione uma pasta dentro dele ou outra unidade de Backup.")
                Else
                    MsgBox("Local inválido para se efetuar o Backup, selecione outro local.")
                End If

                oServer.BackupDevices.Remove(gDtabaseName & "Bak")
                oServer.BackupDevices.Refresh()
                'Caso haja algum outro erro, de Out of memory por exemplo.
            Else
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox("Erro " & Err().Description)
                oServer.BackupDevices.Remove(gDtabaseName & "Bak")
                oServer.BackupDevices.Refresh()
            End If
        End If

        oServer.Close()

        Exit Sub
    End Sub
    Private Sub AutoupdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoupdateToolStripMenuItem.Click
        Dim objAupdt As New AutoUpdate
        ' When al returns True the application stops at once with End.
        If objAupdt.al(CommandLine) Then
            End
        End If

    End Sub

    Private Sub MnuFimSim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFimSim.Click
        Dim nResp As Boolean
        '.... fechar o Banco de Dados

        nResp = gFunAbreFechaBase(False, False)
        End
    End Sub

    Private Sub mnuFimLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFimLogout.Click
        Dim sExcept As Exception

        Try
            Dim oForm As Form
            ' The open forms are copied to an array first because each Close removes a form from
            ' the collection being looped over.
            For Each oForm In My.Application.OpenForms.Cast(Of Form).ToArray()
                If oForm IsNot Me Then oForm.Close()
            Next
        Catch sExcept
            'erro ao tentar fechar todas as telas
        End Try

        gFunAbreFechaBase(False, False)

        'executa a tela de login
        frmUSULogin.ShowDialog()
        ' The company table menu is shown only in multi-company mode when the new user's number is
        ' 0; this handler never hides it.
        If gMultiEmpresa Then
            If gnSeqUsu = 0 Then
                mnuTabEmpresa.Visible = True
                mnuTabEmpresa.Enabled = True
            End If
        End If

        'Abre a Base GERAL
        If gFunAbreFechaBase(True, False) = False Then
            End
        End If

        gSubCarregaMenu()
        mSubCarregaListagem()

    End Sub

    Private Sub munMovGeraArqLote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles munMovGeraArqLote.Click
        If gnLicVencida Then
            MsgBox("Operação não permitida, licença de uso vencida!")
            Exit Sub
        End If
        frmGerRemessa.ShowDialog()
    End Sub

    Private Sub mnuAdmResCertificado_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdmResCertificado.Click
        NorreRen.modGL.gFunGravaRegistro("cert", "", gnSeqEmp)

    End Sub
    Private Sub mnuMovLimNFe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMovLimNFe.Click
        If MsgBox("Atenção! Esta rotina ira compactar e excluir as NFe's de 3 meses atrás, confirma a operação?", vbYesNo) = MsgBoxResult.Yes Then
            Dim oNFe As New NorreRen.modEnvia

            oNFe.mSubLimpaDiretorio(True, gnSeqEmp, 0)

            MsgBox("Limpeza efetuada com sucesso!!!!")
        End If
    End Sub


End Class
