Public Class AutoUpdate
    ' Function: abre Dialogo modal para atualizar versão
    ' Parm: CommandLine - Comandos extras passados como 
    ' Return: True - atualização foi iniciada, False - sistema não será atualizado
    Public Function al(ByRef CommandLine As String) As Boolean
        Dim ComandoAutoUpdate As String = "&**#@!"
        Dim NomeArqServidor As String = "update.dat"
        Dim strNomeExe As String = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
        Dim strAddrRepositorioServidor As String = "ftp://ftp.sydevik.com.br/"
        Dim strAddrRepositorioServidorReal As String = strAddrRepositorioServidor

        ' Isolate Command Line arguments passed to the autoupdater
        CommandLine = Replace(Microsoft.VisualBasic.Command(), ComandoAutoUpdate, "") ' CmdLine - Linha de comando recebida

        ' IF Command line already has auto updater command, THEN it is an autoupdate consequent call
        ' Retorna falso se nao precisa ser atualizado
        If InStr(Microsoft.VisualBasic.Command(), ComandoAutoUpdate) > 0 Then
            Try

            Catch exE As Exception

            End Try

            ' Already autoupdated, do not autoupdate again otherwise, there will be a loop
            Return False
        End If
        Dim fVar As Boolean = False
        ' Else, just check updates
        ' Tests if there are any new version in the web server
        Try
            ' Get the latest version number from the server
            Dim vAppNew As String = ""
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            Dim ws As New prjEstoqueNFE4.br.com.sydevik.www2.validaempresa
            If Not ws.VerificaUpdate(gsCNPJEmp, gsVersionExt, vAppNew) Then
                MsgBox(vAppNew)
            Else
                AutoUpdateShowAlt.WebBrowser1.Url = New Uri("http://www.sydevik.com.br/NFe4/frmMostraDifVersao.aspx?versao=" & gsVersionExt)
                AutoUpdateShowAlt.ShowDialog()
                If Not AutoUpdateShowAlt.mnCancel Then
                    Dim args As String = System.Windows.Forms.Application.ExecutablePath & "|" & strAddrRepositorioServidorReal & "|" & vAppNew & "|" & ComandoAutoUpdate & "|" & Command()
                    Process.Start(Application.StartupPath & "\autoupdate.exe", args)
                    fVar = True
                End If
            End If
        Catch ex As Exception
            MsgBox("Não foi possivel acessar o servidor remoto, erro:" & ex.Message)
        End Try
        Return fVar
    End Function

End Class
