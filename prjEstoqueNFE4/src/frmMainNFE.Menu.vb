' Handles the main window's menu actions and the database setup that follows an asynchronous
' download. When the download completes, the downloaded SQL Server installer runs silently. If it
' succeeds, InstallDatabase.exe attaches a database the user names, the name is saved to settings
' and frmMain_Load runs again, while progress and status are shown on the splash form frmEntra.
' gSubCarregaMenu enables or disables menu items by their Tag. Other handlers open MDI children,
' dialogs or ShowListaForm grids built from SQL and a column layout string. The company handler
' re-checks the product key and sets gnLicVencida, which the inutilization handler checks before
' calling the NFe component and recording the numbers in stMovNotaVda.
Imports ixdeZa.sysmag
Imports ixdeZa.sysmag.clsLocal
Imports System.Data.SqlClient
Imports System.Net
Imports System.Threading

Imports System.Web.Services

Partial Public Class frmMainNFE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the asynchronous download ends. On success it starts the installer at msPATH\vCMD
    ''' and polls it while animating the status label. On exit code 0 it asks for a database name
    ''' and runs InstallDatabase.exe to attach it. Every failure path (download error, nonzero
    ''' installer or attach exit code, or cancelling the name dialog) shows a message and terminates
    ''' the application with End.
    ''' </summary>
    Private Sub myWebClient_DownloadFileCompleted(ByVal sender As Object, _
                                                    ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

        If IsNothing(e.Error) Then
            Dim nCont As Integer
            Dim nErro As Boolean
            nCont = 0
            frmEntra.Focus()
            frmEntra.lblStatus.Text = "Download completo"
            frmEntra.lblStatus.Refresh()
            frmEntra.lblStatus.Text = "Instalando o SQL Server...."
            frmEntra.lblStatus.Refresh()
            ' nErro becomes True only when the installer exits with code 0, and that value gates
            ' the attach step further down.
            nErro = False
            Dim newProc As Process

            ' The arguments ask for a quiet, console-less install of the SQL feature as a named
            ' instance, with SQL authentication, the current user as administrator and TCP
            ' enabled.
            newProc = Process.Start(msPATH + "\" + vCMD, "/QS /HIDECONSOLE /ACTION=Install /FEATURES=SQL /INSTANCENAME=""SYDEVIK"" /SECURITYMODE=""SQL"" /SAPWD=""<sa-password>"" /ENABLERANU=1 /SQLSVCACCOUNT=""NT AUTHORITY\SYSTEM"" /AddCurrentUserAsSqlAdmin /skiprules=RebootRequiredCheck /IAcceptSQLServerLicenseTerms /TCPENABLED=1")


            ' WaitForExit(1000) returns False after each second the installer is still running, so
            ' the body runs about once a second. The explicit label Refresh calls repaint on this
            ' thread while it is blocked here.
            Do While Not newProc.WaitForExit(1000)

                If nCont = 0 Then
                    frmEntra.lblStatus.Text = "Instalando SQL Server."
                    frmEntra.lblStatus.Refresh()
                ElseIf nCont = 1 Then
                    frmEntra.lblStatus.Text = "Instalando SQL Server.."
                    frmEntra.lblStatus.Refresh()
                ElseIf nCont = 2 Then
                    frmEntra.lblStatus.Text = "Instalando SQL Server..."
                    frmEntra.lblStatus.Refresh()
                End If
                ' nCont cycles 0, 1, 2, 0, giving one, two, then three dots. On the fourth tick
                ' the label is back to one dot.
                If nCont = 2 Then nCont = 0 Else nCont += 1
                newProc.Refresh()
            Loop

            If newProc.ExitCode = 0 Then
                frmEntra.Focus()
                frmEntra.lblStatus.Text = "SQL Server instalado com sucesso"
                gWebGravaLog("SQL Install: OK")
                nErro = True
            Else
                ' Str puts a leading space before non-negative numbers, so an exit code of 1
                ' appears as "( 1".
                MsgBox("Erro na Instalação !(" + Str(newProc.ExitCode), MsgBoxStyle.OkOnly)
                gWebGravaLog("SQL Install Erro: (" + Str(newProc.ExitCode) + ")")
                End
            End If

            If nErro Then

                ' The default instance of frmDBInstaceName is used, so its mnCancel flag and
                ' txtDatabase text are still readable after ShowDialog returns.
                frmDBInstaceName.ShowDialog()

                If Not frmDBInstaceName.mnCancel Then
                    ' The single argument string is pipe-separated in this order: MAC address,
                    ' CNPJ, app version, machine name, the literal ATTACH, then the database name
                    ' typed in the dialog.
                    Dim lcParam As String = gMacAddress + "|" + gCNPJ + "|" + gVersaoApp + "|" + gMachineName + "|" + "ATTACH" + "|" + frmDBInstaceName.txtDatabase.Text

                    Dim procInstall As Process = Nothing
                    procInstall = Process.Start("InstallDatabase.exe", lcParam)

                    ' Waits for the attach tool to finish without updating the UI, polling once
                    ' per second.
                    Do While Not procInstall.WaitForExit(1000)
                        procInstall.Refresh()
                    Loop
                    If procInstall.ExitCode = 0 Then
                        ' Both keys receive the same database name under the application title.
                        ' The section name is computed by gFunGetPath from the application folder.
                        SaveSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Database_Vinc", frmDBInstaceName.txtDatabase.Text)
                        SaveSetting(My.Application.Info.Title, gFunGetPath(My.Application.Info.DirectoryPath), "Database", frmDBInstaceName.txtDatabase.Text)

                        MsgBox("Banco de dados anexado com sucesso!", MsgBoxStyle.OkOnly)

                        ' Flags the next login as a first login under the fixed name prjEstoqueNFE
                        ' rather than the application title used above. It then re-runs
                        ' frmMain_Load so the form reloads against the newly attached database.
                        SaveSetting("prjEstoqueNFE", "Login", "PriLogin", "S")
                        frmMain_Load(Me, New System.EventArgs)
                    Else
                        MsgBox("Erro Attach !(" + Str(procInstall.ExitCode), MsgBoxStyle.OkOnly)
                        gWebGravaLog("Erro Attach: (" + Str(procInstall.ExitCode) + ")")
                        End
                    End If
                Else
                    MsgBox("Operação Attach cancelado", MsgBoxStyle.OkOnly)
                    gWebGravaLog("Operação Attach cancelado pelo usuário")
                    End
                End If

            End If

        Else
            MsgBox("Erro:  " & e.Error.Message, MsgBoxStyle.OkOnly)
            End
        End If
    End Sub

    ''' <summary>
    ''' Raised repeatedly during the download. ProgressPercentage is an integer from 0 to 100, and
    ''' it is trimmed into the splash label text.
    ''' </summary>
    Private Sub myWebClient_DownloadProgressChanged(ByVal sender As Object, _
                       ByVal e As System.Net.DownloadProgressChangedEventArgs)
        frmEntra.lblStatus.Text = "downloado do SQL Server (" & Trim(e.ProgressPercentage) & "%)"
        frmEntra.lblStatus.Refresh()
        frmEntra.Focus()

    End Sub
    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached with AddHandler. The clicked item's
    ''' Tag, read late-bound, is passed to gSubImprimeConfDB together with gdbsys.
    ''' </summary>
    Private Sub mnuListaConf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ModImprime_PRT.gSubImprimeConfDB(gdbsys, sender.TAG, "")
    End Sub
    ''' <summary>
    ''' Sets Enabled on top-level menus, their items and one more level of sub-items, using
    ''' gFunPegaHabilitacao(Tag, 0) for each. Items with an empty Tag keep their current state, and
    ''' levels below the third are not visited.
    ''' </summary>
    Public Sub gSubCarregaMenu()

        'Personalizar conforme usuario
        '
        Dim sysMdiObj As Object
        Dim menuItObj As Object
        Dim mnusubItObj As Object
        Dim lbHabilita As Boolean

        ' The loop variables are Object, so TAG, Enabled and DropDownItems are resolved at run
        ' time. With Resume Next, a statement that fails is skipped and execution carries on.
        On Error Resume Next

        For Each sysMdiObj In Me.MenuStrip.Items
            ' Top-level items are not type-tested, while the two inner levels test for
            ' ToolStripMenuItem before touching Tag or DropDownItems.
            If sysMdiObj.TAG <> "" Then
                lbHabilita = False
                lbHabilita = gFunPegaHabilitacao(sysMdiObj.TAG, Val("0"))
                If lbHabilita Then
                    sysMdiObj.Enabled = True
                Else
                    sysMdiObj.Enabled = False
                End If
            End If
            For Each menuItObj In sysMdiObj.DropDownItems
                If TypeOf menuItObj Is ToolStripMenuItem Then
                    If Not menuItObj.TAG = "" Then
                        lbHabilita = False
                        lbHabilita = gFunPegaHabilitacao(menuItObj.TAG, Val("0"))
                        If lbHabilita Then
                            menuItObj.Enabled = True
                        Else
                            menuItObj.Enabled = False
                        End If
                    End If
                    For Each mnusubItObj In menuItObj.DropDownItems
                        If TypeOf mnusubItObj Is ToolStripMenuItem Then
                            If Not mnusubItObj.TAG = "" Then
                                lbHabilita = False
                                lbHabilita = gFunPegaHabilitacao(mnusubItObj.TAG, Val("0"))
                                If lbHabilita Then
                                    mnusubItObj.Enabled = True
                                Else
                                    mnusubItObj.Enabled = False
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Disabling the timer first makes it one-shot, so the splash form is hidden once.
    ''' </summary>
    Private Sub tmrEspera_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrEspera.Tick

        tmrEspera.Enabled = False
        frmEntra.Hide()
    End Sub
    ''' <summary>
    ''' Uses the default form instance, so repeated clicks reactivate the same child window
    ''' maximized inside this MDI parent.
    ''' </summary>
    Private Sub mnuMovNotVenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMovNotVenda.Click
        frmMatCadNotaVenda.MdiParent = Me
        frmMatCadNotaVenda.Show()
        frmMatCadNotaVenda.WindowState = FormWindowState.Maximized
    End Sub
    ''' <summary>
    ''' After the company dialog is confirmed, the product key gsChaveProd is checked again. An
    ''' empty key, a key gFunGetTrataSerial rejects, or a licensed CNPJ that differs from gsCNPJEmp
    ''' sets gnLicVencida. The last two also blank ChaveProd in SysEmpresa for the current company.
    ''' </summary>
    Private Sub mnuTabEmpresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabEmpresa.Click

        Dim lcLicenca As String
        Dim lcDataVencida As Date
        Dim lcCNPJLic As String

        frmTABEmpresa.gSubMostraTela(1)
        frmTABEmpresa.ShowDialog()

        If Not frmTABEmpresa.mnCancel Then
            If gsChaveProd = "" Then
                gnLicVencida = True
                MsgBox("Você não tem licença para usar este software, ele trabalhará de forma limitada")
            Else
                lcLicenca = Decrypt(gsChaveProd, gWordCrypt)

                ' The expiry date and licensed CNPJ are read from lcDataVencida and lcCNPJLic
                ' after this call returns True.
                If gFunGetTrataSerial(gsChaveProd, lcDataVencida, lcCNPJLic) Then
                    'Verifcar se achinou o CNPJ, pode ter trocado o arquivo SYSEMP
                    If gsCNPJEmp <> lcCNPJLic Then
                        gnLicVencida = True
                        MsgBox("Você não tem licença para usar este software, ele trabalhará de forma limitada")
                        Dim lcSQL As String = "UPDATE SysEmpresa SET ChaveProd  = '' WHERE SeqReg = " + Trim(gnSeqEmp) + " "
                        Call gFunExecutaSQL(lcSQL, False, "")
                    End If
                    ' An expiry from yesterday up to 15 days ahead gives a countdown warning. For
                    ' example, an expiry ten calendar days ahead gives a DateDiff of 10 and the
                    ' message says 11 days. An expiry earlier than yesterday falls through to the
                    ' expired branch. An expiry more than 15 days ahead shows nothing.
                    If lcDataVencida <= DateAdd(DateInterval.Day, 15, Now()) And lcDataVencida >= DateAdd(DateInterval.Day, -1, Now()) Then
                        MsgBox("Versão demo, você tem " + Trim(DateDiff(DateInterval.Day, Now(), lcDataVencida) + 1) + " dias para ativar seu produto")
                    ElseIf lcDataVencida < DateAdd(DateInterval.Day, 1, Now()) Then
                        gnLicVencida = True
                        MsgBox("Prazo de testes vencida, caso quiser adquirir o produto, entre em contato com a Exemplo Sistemas")
                    End If
                Else
                    gnLicVencida = True
                    Dim lcSQL As String = "UPDATE SysEmpresa SET ChaveProd  = '' WHERE SeqReg = " + Trim(gnSeqEmp) + " "
                    Call gFunExecutaSQL(lcSQL, False, "")
                    MsgBox("Você não tem licença para usar este software, ele trabalhará de forma limitada")
                End If
            End If
        End If
    End Sub
    Private Sub mnuAdmParNFe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdmParNFe.Click
        ' The NFe component is created late-bound as Object, so mSubCriaParametros is resolved at
        ' run time, and the reference is released right after.
        Dim lobjLansavan As Object = New NorreRen.modEnvia
        Call lobjLansavan.mSubCriaParametros()
        lobjLansavan = Nothing
    End Sub
    Private Sub mnuTabClaFis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabClaFis.Click

        ' The layout string holds five header;type;width triples for six selected columns, the
        ' first being CodClas repeated. The transport list below follows the same pattern with
        ' three columns and two triples.
        Call ShowListaForm("Classificacao Fiscal", 800, 400, _
            "SELECT CodClas, CodClas, CodClasExt, Comp, AliIPI, VlrMVA FROM SysClasFiscal", "SysClasFiscal", _
            "Cod;A;2;Classif.;A;20;Descrição;A;25;IPI;N;12;MVA;N;12", frmTABClaFiscal)
    End Sub
    Private Sub mnuTabNatOpr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabNatOpr.Click
        Dim lcSQL As String = ""

        lcSQL += "SELECT "
        lcSQL += "   CodCfo, "
        lcSQL += "   CASE "
        ' Where the trimmed code's DATALENGTH is 6, for example varchar 510201, it shows as
        ' 5.102-01. Any other length, for example 5102, is cut as 1, 2-3 and 4, giving 5.10-2.
        lcSQL += "      WHEN DATALENGTH (RTRIM(CodCfo)) = 6 THEN substring(CodCfo,1,1)+'.'+substring(CodCfo,2,3)+'-'+substring(CodCfo,5,2) "
        lcSQL += "      ELSE substring(CodCfo,1,1)+'.'+substring(CodCfo,2,2)+'-'+substring(CodCfo,4,1) "
        lcSQL += "   END AS CodCfoExt, "
        lcSQL += "   RTRIM(COALESCE(NomCfo ,'')) + '-' + RTRIM(COALESCE(ComNat , '')) AS NomNat, "
        lcSQL += "   AliICMS, "
        lcSQL += "   CST, "
        lcSQL += "   RedICMS, "
        lcSQL += "   CASE "
        lcSQL += "      WHEN COALESCE(FlaModoVenda,0)=2 THEN 'Industria'"
        lcSQL += "      WHEN COALESCE(FlaModoVenda,0)=1 THEN 'Revenda'"
        lcSQL += "      ELSE 'Consumidor'"
        lcSQL += "   END AS ModoCons, "
        lcSQL += "   CASE "
        lcSQL += "      WHEN COALESCE(FlaRegTrib,0)=0 THEN 'Normal'"
        lcSQL += "      WHEN COALESCE(FlaRegTrib,0)=1 THEN 'Não Contribuinte'"
        lcSQL += "      WHEN COALESCE(FlaRegTrib,0)=2 THEN 'Zona Franca'"
        lcSQL += "      WHEN COALESCE(FlaRegTrib,0)=3 THEN 'Simples Nacional'"
        ' FlaRegTrib values other than 0 to 3 match no branch and give NULL.
        lcSQL += "   END AS ModoRegime, "
        lcSQL += "   CASE "
        lcSQL += "      WHEN COALESCE(FlaPadrao,0)=1 THEN 'Padrão'"
        lcSQL += "      ELSE ''"
        lcSQL += "   END AS FlaPadrao "
        lcSQL += "FROM "
        lcSQL += "   SysNatOperacao "
        lcSQL += "ORDER BY "
        ' Longer codes sort first, then codes of equal length sort by value.
        lcSQL += "   DATALENGTH(RTRIM(CodCfo)) DESC, "
        lcSQL += "   CodCfo "
        '
        Call ShowListaForm("Natureza de operação", 800, 400, _
                           lcSQL, "SysNatOperacao", _
            "CFO;A;10;Nat. Operação;A;37;ICMS;N;12;ST;A;4;Red.ICMS;N;12;Modo;A;18;Reg.Trib;A;18;Padrão;A;10", frmTABNatureza)

    End Sub
    Private Sub mnuCadProduto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCadProduto.Click
        frmMATLista.MdiParent = Me
        frmMATLista.Show()
        frmMATLista.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub mnuTabImpIBPT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabImpIBPT.Click
        frmTABImportaIBPT.ShowDialog()
    End Sub
    Private Sub mnuTabTransp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabTransp.Click
        'Ajuste da apresentacao da tabela
        '
        Call ShowListaForm("Transportadora", 400, 400, _
            "SELECT CodFre,CodFre, FreNom FROM SysFrete", "SysFrete", _
            "Codigo;A;5;Transportadora;A;37", frmTABFrete)
    End Sub
    Private Sub mnuTabCliente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabCliente.Click
        frmCLICadastraMDI.MdiParent = Me
        frmCLICadastraMDI.Show()
        frmCLICadastraMDI.WindowState = FormWindowState.Maximized
    End Sub

    '**************************************************************************************
    'Menu Sobre
    '**************************************************************************************

    Private Sub SobreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SobreToolStripMenuItem.Click
        'Chamada do form sobre.
        frmAbout.ShowDialog()
    End Sub
    Private Sub LicençaDeUsoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicençaDeUsoToolStripMenuItem.Click
        'Chamada do form licenca.
        frmLicenca.ShowDialog()
    End Sub
    ''' <summary>
    ''' Blocked while gnLicVencida is set. After the range dialog, it asks the NFe component to
    ''' inutilize the range, and only if that returns True does it write one stMovNotaVda row per
    ''' number.
    ''' </summary>
    Private Sub mnuMovInuNFe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMovInuNFe.Click
        Dim lcMsg As String
        Dim lcSerie As String, lcSerieEmp As String, lcAno As String, lcModelo As String
        Dim lcNFIni As String, lcNFFim As String, lcMotivo As String
        Dim mySQLInut As String
        Dim lobjValvoRio As Object
        Dim lcSQL As String
        Dim lrsEmp As SqlDataReader
        Dim lcCodUltNot, lcCodSerie As String, lnCodLoj As Integer

        If gnLicVencida Then
            MsgBox("Operação não permitida")
            Exit Sub
        Else
        End If

        '
        'Primeira tela de leitura para inicio da Inutilização
        '
        frmMatCadNotaVdaInu.ShowDialog()
        If frmMatCadNotaVdaInu.mnCancel Then
            Exit Sub
        End If
        mySQLInut = "1"

        '
        'Aqui chamada uniica para inutilizar uma PRIMEIRA NFe no SEFAZ
        '
        If gDbFileName = "" Then
            ' The database argument for the component is gDbFileName when set, otherwise
            ' gDtabaseName.
            lcSerieEmp = gDtabaseName
        Else
            lcSerieEmp = gDbFileName
        End If
        lobjValvoRio = New NorreRen.modEnvia
        '
        'Passagem  de parametros
        lcAno = frmMatCadNotaVdaInu.txtAno.Text
        ' Val followed by Trim normalizes the numeric fields. For example, " 007" becomes "7" and
        ' non-numeric text becomes "0", while the year is passed as typed.
        lcModelo = Trim(Val(frmMatCadNotaVdaInu.txtModelo.Text))
        lcSerie = Trim(Val(frmMatCadNotaVdaInu.txtSerie.Text))
        lcNFIni = Trim(Val(frmMatCadNotaVdaInu.txtNFIni.Text))
        lcNFFim = Trim(Val(frmMatCadNotaVdaInu.txtNFFim.Text))
        lcMotivo = frmMatCadNotaVdaInu.txtMotivo.Text
        ' On False, lcMsg is shown and nothing is recorded locally.
        If Not lobjValvoRio.gFunInutilizaNFE(gServerName, lcSerieEmp, gsUserId, gsSenhaUsuario, gVersaoApp, lcAno, lcModelo, lcSerie, lcNFIni, lcNFFim, lcMotivo, lcMsg) Then
            lobjValvoRio = Nothing
            MsgBox(lcMsg)
            Exit Sub
        End If

        lrsEmp = Nothing

        lobjValvoRio = Nothing

        'Inclusao tabela de saida
        Dim connSERIE As New SqlConnection()

        Try
            ' Replaces the connection created at declaration, and the handler stops if it cannot
            ' open.
            connSERIE = New SqlConnection(gConnectSys)
            connSERIE.Open()
        Catch Ex As Exception
            MsgBox(Ex.Message)
            Exit Sub
        End Try
        '
        ' Selecionar a seria NFe da Empresa para gerar o cadastro
        '
        lcSQL = ""
        lcSQL += "SELECT "
        lcSQL += "   CodUltNot, "
        lcSQL += "   CodSerie, "
        lcSQL += "   SeqCtaPri "
        lcSQL += "FROM "
        lcSQL += "   SysEmpresa "
        lcSQL += "WHERE "
        lcSQL += "   SeqReg = " + Str(gnSeqEmp) + " "
        ' If the query fails or finds no row, lcCodUltNot stays Nothing. Trim then yields "", and
        ' no movement rows are written.
        If gSubOpenDynaset(connSERIE, lcSQL, lrsEmp, 0) Then
            If lrsEmp.Read Then
                lcCodUltNot = gFunMostra(lrsEmp, "CodUltNot", "")
                lcCodSerie = gFunMostra(lrsEmp, "CodSerie", "")
                lnCodLoj = gFunMostra(lrsEmp, "SeqCtaPri", 0)

            End If
            lrsEmp.Close()
        End If

        ' gerando movimento
        If Trim(lcCodUltNot) <> "" Then   ' se a empresa tem nota configurada
            ' Each number is padded to the width of CodUltNot. For example, range 15 to 17 with a
            ' stored 000123 gives 000015, 000016 and 000017. If the start exceeds the end, the
            ' loop does not run.
            For lnCont As Double = Val(lcNFIni) To Val(lcNFFim)
                Dim lcCodNot As String = Format(lnCont, New String("0"c, Len(lcCodUltNot)))

                Dim lcSérieFM As String
                If lcCodSerie = "" Then
                    lcSérieFM = ""
                Else
                    ' The series is padded to the width of CodSerie, or left empty when the
                    ' company has no series.
                    lcSérieFM = Format(Val(lcSerie), New String("0"c, Len(lcCodSerie)))
                End If


                ' inclusao do movimento de nota de venda com flag cancelada e inutilizada
                lcSQL = ""
                lcSQL += "DECLARE @CodDoc Integer  "
                ' For a new note and series, it inserts a row with CodMov one above the current
                ' maximum for that company and store, starting at 1 when none exist, flagged
                ' inutilized and cancelled. An existing row only has FlaDisp cleared and both
                ' flags set.
                lcSQL += "IF NOT EXISTS (SELECT * FROM stMovNotaVda WHERE CodNot = '" + lcCodNot + "' AND CodSerie = '" + lcSérieFM + "' AND SeqEmp = " + Str(gnSeqEmp) + " AND CodLoj = " + Str(lnCodLoj) + ") "
                lcSQL += "   BEGIN "
                lcSQL += "   SELECT @CodDoc = max(CodMov) FROM stMovNotaVda "
                lcSQL += "   WHERE "
                lcSQL += "      SeqEmp = " + Str(gnSeqEmp) + " AND "
                lcSQL += "      CodLoj = " + Str(lnCodLoj) + " "
                lcSQL += "   IF @CodDoc IS NULL "
                lcSQL += "      SELECT @CodDoc = 0 "
                lcSQL += "   SELECT @CodDoc = @CodDoc + 1 "
                lcSQL += "   INSERT INTO stMovNotaVda "
                lcSQL += "      (SeqEmp, CodLoj, CodMov, CodSerie, CodNot, DtaEnt, DtaSai, DtaEdt, UserID, FlaDisp, FlaInut, FlaCanc) "
                lcSQL += "   VALUES "
                lcSQL += "      (" + Str(gnSeqEmp) + ", " + Str(lnCodLoj) + ", @CodDoc, '" + lcSérieFM + "', '" + lcCodNot + "', GETDATE(), GETDATE(), GETDATE(), '" + Replace(gsUserId, "'", "''") + "', 0, 1, 1) "
                lcSQL += "   END "
                lcSQL += "ELSE "
                lcSQL += "   UPDATE "
                lcSQL += "      stMovNotaVda "
                lcSQL += "   SET "
                lcSQL += "      FlaDisp = 0, "
                lcSQL += "      FlaInut = 1, "
                lcSQL += "      FlaCanc = 1 "
                lcSQL += "   WHERE "
                lcSQL += "      CodNot   = '" + lcCodNot + "' AND "
                lcSQL += "      CodSerie = '" + lcSérieFM + "' AND "
                lcSQL += "      SeqEmp   =  " + Str(gnSeqEmp) + " AND "
                lcSQL += "      CodLoj   =  " + Str(lnCodLoj) + " "
                ' Each batch runs on the connection opened above, which stays open for the whole
                ' loop.
                Call gFunExeSQL(connSERIE, lcSQL, False, "")

            Next
        End If
        ' Closed only after the last number in the range has been written.
        connSERIE.Close()

    End Sub

End Class
