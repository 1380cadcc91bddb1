Imports System.Data.SqlClient
Imports System.Net
Imports System.ServiceProcess

Partial Public Class frmMainNFE
    Inherits System.Windows.Forms.Form

    ' Downloads the SQL Server installer when this machine has none (myWebClient_Download*).
    Private myWebClient As WebClient

    ''' <summary>
    ''' The start of the program: splash, SQL Server on this machine (else its download and
    ''' install), login, database open, company and licence, menus; tmrEspera then hides the
    ''' splash. Called again by myWebClient_DownloadFileCompleted after the database is attached.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lcIni As String = My.Application.Info.DirectoryPath & "\" & My.Application.Info.Title & ".ini"
        Dim lcBuff As String
        Dim lcServer As String
        Dim lcURL As String

        frmEntra.Show()
        frmEntra.lblStatus.Text = "Verificando o SQL Server"
        frmEntra.lblStatus.Refresh()

        If gMachineName = "" Then gMachineName = gFunGetCurrentMachineName()
        If gMacAddress = "" Then gMacAddress = gFunGetmacAdress()

        ' The same test as a failed open in gFunAbreFechaBase: no SQL Server service here and a
        ' server named after this machine.
        gFlaTemSQLExp = mFunTemSQLServer()
        lcBuff = Space(255)
        lcServer = Mid(lcBuff, 1, GetPrivateProfileString("DataBase", "Server", ".\sydevik", lcBuff, Len(lcBuff), lcIni))
        If Not gFlaTemSQLExp And gMachineName = Mid(lcServer, 1, Len(gMachineName)) Then
            ' The installer's address is the INI setting [DataBase] SQLSetup.
            lcBuff = Space(255)
            lcURL = Mid(lcBuff, 1, GetPrivateProfileString("DataBase", "SQLSetup", "", lcBuff, Len(lcBuff), lcIni))
            If lcURL <> "" Then
                MenuStrip.Enabled = False
                msPATH = System.IO.Path.GetTempPath().TrimEnd("\"c, "/"c)
                vCMD = System.IO.Path.GetFileName(New Uri(lcURL).LocalPath)
                myWebClient = New WebClient
                AddHandler myWebClient.DownloadFileCompleted, AddressOf myWebClient_DownloadFileCompleted
                AddHandler myWebClient.DownloadProgressChanged, AddressOf myWebClient_DownloadProgressChanged
                frmEntra.lblStatus.Text = "downloado do SQL Server"
                frmEntra.lblStatus.Refresh()
                myWebClient.DownloadFileAsync(New Uri(lcURL), msPATH & "\" & vCMD)
                Exit Sub
            End If
        End If

        frmEntra.lblStatus.Text = "Login"
        frmEntra.lblStatus.Refresh()
        frmUSULogin.ShowDialog()

        'Abre a Base GERAL
        If gFunAbreFechaBase(True, False) = False Then
            End
        End If

        frmEntra.lblStatus.Text = "Lendo os dados da empresa"
        frmEntra.lblStatus.Refresh()
        mSubCarregaEmpresa()

        frmEntra.lblStatus.Text = "Carregando o menu"
        frmEntra.lblStatus.Refresh()
        gSubCarregaMenu()
        mSubCarregaListagem()
        MenuStrip.Enabled = True

        tmrEspera.Enabled = True
    End Sub

    ''' <summary>True when this machine has a SQL Server service (MSSQLSERVER or MSSQL$instance).</summary>
    Private Function mFunTemSQLServer() As Boolean
        Try
            For Each lcServico As ServiceController In ServiceController.GetServices()
                If lcServico.ServiceName.ToUpper.StartsWith("MSSQL") Then Return True
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The company (first SysEmpresa row) and its licence key, checked by the rules of
    ''' mnuTabEmpresa_Click: without a valid key for this CNPJ the program works in limited mode
    ''' (gnLicVencida).
    ''' </summary>
    Private Sub mSubCarregaEmpresa()
        Dim lrsEmp As SqlDataReader = Nothing
        Dim lcDataVencida As Date
        Dim lcCNPJLic As String = ""
        Dim lfLimpaChave As Boolean = False

        If gSubOpenDynaset(gdbsys, "SELECT SeqReg, DocCGC, ChaveProd FROM SysEmpresa ORDER BY SeqReg", lrsEmp, 0) Then
            If lrsEmp.Read Then
                gnSeqEmp = gFunMostra(lrsEmp, "SeqReg", 0)
                gsCNPJEmp = gFunMostra(lrsEmp, "DocCGC", "")
                gsChaveProd = gFunMostra(lrsEmp, "ChaveProd", "")
            End If
            lrsEmp.Close()
        End If

        gnLicVencida = False
        If gsChaveProd = "" Then
            gnLicVencida = True
            MsgBox("Você não tem licença para usar este software, ele trabalhará de forma limitada")
        ElseIf gFunGetTrataSerial(gsChaveProd, lcDataVencida, lcCNPJLic) Then
            If gsCNPJEmp <> lcCNPJLic Then
                gnLicVencida = True
                MsgBox("Você não tem licença para usar este software, ele trabalhará de forma limitada")
                lfLimpaChave = True
            End If
            If lcDataVencida <= DateAdd(DateInterval.Day, 15, Now()) And lcDataVencida >= DateAdd(DateInterval.Day, -1, Now()) Then
                MsgBox("Versão demo, você tem " + Trim(DateDiff(DateInterval.Day, Now(), lcDataVencida) + 1) + " dias para ativar seu produto")
            ElseIf lcDataVencida < DateAdd(DateInterval.Day, 1, Now()) Then
                gnLicVencida = True
                MsgBox("Prazo de testes vencida, caso quiser adquirir o produto, entre em contato com a Exemplo Sistemas")
            End If
        Else
            gnLicVencida = True
            lfLimpaChave = True
            MsgBox("Você não tem licença para usar este software, ele trabalhará de forma limitada")
        End If

        If lfLimpaChave Then
            Try
                Using lcCmd As New SqlCommand("UPDATE SysEmpresa SET ChaveProd = '' WHERE SeqReg = @SeqReg", gdbsys)
                    lcCmd.Parameters.AddWithValue("@SeqReg", gnSeqEmp)
                    lcCmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Listagens menu: one item a report of SysListagem, Tag = its SeqReg for
    ''' mnuListaConf_Click, enabled by the user's right on the report's TAG.
    ''' </summary>
    Private Sub mSubCarregaListagem()
        Dim lrsLis As SqlDataReader = Nothing
        Dim lcItem As ToolStripMenuItem
        Dim lcSQL As String

        mnuLista.DropDownItems.Clear()
        lcSQL = "SELECT SeqReg, TAG, Descricao FROM SysListagem ORDER BY Seq"
        If gSubOpenDynaset(gdbsys, lcSQL, lrsLis, 0) Then
            While lrsLis.Read
                lcItem = New ToolStripMenuItem(CStr(gFunMostra(lrsLis, "Descricao", "")))
                lcItem.Tag = Trim(Str(gFunMostra(lrsLis, "SeqReg", 0)))
                lcItem.Enabled = gFunPegaHabilitacao(gFunMostra(lrsLis, "TAG", ""), 0)
                AddHandler lcItem.Click, AddressOf mnuListaConf_Click
                mnuLista.DropDownItems.Add(lcItem)
            End While
            lrsLis.Close()
        End If
        mnuLista.Visible = mnuLista.DropDownItems.Count > 0
    End Sub

End Class
